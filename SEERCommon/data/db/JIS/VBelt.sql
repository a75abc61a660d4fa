-- V-belt tables of the JIS standard (4), which the engine (019 VBelts_Cal, getBeltType and
-- JIS_PulleyParameters) reads under the section names M, A, B, C, D, E (classical belts, groove profile
-- 1) and 3, 5, 8 (narrow belts 3V, 5V, 8V, groove profile 2; lengths in columns "3", "5", "8", their
-- correction factors in "3V_cor", "5V_cor", "8V_cor"). Built on the ISO tables of Common/VBelt.sql:
-- each JIS section takes the groove, datum lengths, length correction factors and power tables of the
-- ISO section whose belt constants and length limit the engine gives it (M as Z, A-E as A-E, 3V as
-- SPZ, 5V as SPB, 8V as SPC).
UPDATE VBelts_GrooveDimensions SET "Belt_ID" = CAST("Belt_ID" AS INTEGER) - 1 WHERE "Belt_Type" IN ('A', 'B', 'C', 'D', 'E');
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = 'M', "Belt_ID" = '11' WHERE "Belt_Type" = 'Z';
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = '3', "Belt_ID" = '21' WHERE "Belt_Type" = 'SPZ';
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = '5', "Belt_ID" = '22' WHERE "Belt_Type" = 'SPB';
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = '8', "Belt_ID" = '23' WHERE "Belt_Type" = 'SPC';
DELETE FROM VBelts_GrooveDimensions WHERE "Belt_Type" IN ('Y', 'SPA');
CREATE TABLE VBelts_BeltLenghtsJIS ("IndexNumber" INTEGER, "M" REAL, "M_cor" REAL, "A" REAL, "A_cor" REAL, "B" REAL, "B_cor" REAL, "C" REAL, "C_cor" REAL, "D" REAL, "D_cor" REAL, "E" REAL, "E_cor" REAL, "3" REAL, "3V_cor" REAL, "5" REAL, "5V_cor" REAL, "8" REAL, "8V_cor" REAL);
INSERT INTO VBelts_BeltLenghtsJIS SELECT "IndexNumber", "Z", "Z_cor", "A", "A_cor", "B", "B_cor", "C", "C_cor", "D", "D_cor", "E", "E_cor", "SPZ", "SPZ_cor", "SPB", "SPB_cor", "SPC", "SPC_cor" FROM VBelts_BeltLenghts ORDER BY "IndexNumber";
DROP TABLE VBelts_BeltLenghts;
ALTER TABLE VBelts_BeltLenghtsJIS RENAME TO VBelts_BeltLenghts;
-- Datum diameters offered: the R40 series of the ISO lists from the least datum diameter the engine
-- gives each section (0 where none).
CREATE TABLE VBelts_PitchDiametersJIS ("M" REAL, "A" REAL, "B" REAL, "C" REAL, "D" REAL, "E" REAL, "3" REAL, "5" REAL, "8" REAL);
INSERT INTO VBelts_PitchDiametersJIS SELECT "Z", "A", "B", "C", "D", "E", CASE WHEN "SPZ" >= 67 THEN "SPZ" ELSE 0 END, CASE WHEN "SPB" >= 180 THEN "SPB" ELSE 0 END, CASE WHEN "SPC" >= 315 THEN "SPC" ELSE 0 END FROM VBelts_PitchDiameters ORDER BY rowid;
DROP TABLE VBelts_PitchDiameters;
ALTER TABLE VBelts_PitchDiametersJIS RENAME TO VBelts_PitchDiameters;
CREATE TABLE VBelts_PowerRating_M AS SELECT * FROM VBelts_PowerRating_Z;
CREATE TABLE VBelts_PowerIncrement_M AS SELECT * FROM VBelts_PowerIncrement_Z;
CREATE TABLE VBelts_PowerRating_3V AS SELECT * FROM VBelts_PowerRating_SPZ;
CREATE TABLE VBelts_PowerIncrement_3V AS SELECT * FROM VBelts_PowerIncrement_SPZ;
CREATE TABLE VBelts_PowerRating_5V AS SELECT * FROM VBelts_PowerRating_SPB;
CREATE TABLE VBelts_PowerIncrement_5V AS SELECT * FROM VBelts_PowerIncrement_SPB;
CREATE TABLE VBelts_PowerRating_8V AS SELECT * FROM VBelts_PowerRating_SPC;
CREATE TABLE VBelts_PowerIncrement_8V AS SELECT * FROM VBelts_PowerIncrement_SPC;
