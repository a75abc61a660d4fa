-- V-belt tables of the DIN standard (3), which the engine (019 VBelts_Cal, getBeltType and
-- DIN_PulleyParameters) reads under the section names P5, P6, P8, P20, P25, P32, P40 (classical belts
-- of DIN 2215 by top width, groove profile 1) and P10, P13, P17, P22 (narrow belts of DIN 7753-1,
-- SPZ, SPA, SPB, SPC, groove profile 2). Built on the ISO tables of Common/VBelt.sql: each DIN section
-- takes the datum lengths, length correction factors and power tables of the ISO section whose belt
-- constants and length limit the engine gives it (P5 and P6 as Y, P8 as Z for its lengths and SPZ for
-- its power, P20 as C for its lengths and SPC for its power, P25 and P32 as D, P40 as E, P10-P22 as
-- SPZ-SPC); the sections 6, 32, 40 and 10-22 are those ISO sections, so their grooves are kept.
-- Grooves of the DIN-only sections (DIN 2215 belt top width, height, datum width; DIN 2217-1 groove
-- pitch e, face distance f, height c above the datum line, depth below it t - c):
--   5: 5 x 3, bd 4.2, e 6, f 5, c 1.3, t 6;  8: 8 x 5, bd 6.7, e 10, f 7, c 2.0, t 9;
--   20: 20 x 12.5, bd 17, e 23, f 15, c 5.1, t 22;  25: 25 x 16, bd 21, e 29, f 19, c 6.3, t 27;
-- least datum diameters as the engine's (20, 40, 160, 250).
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = 'P6', "Belt_ID" = '12' WHERE "Belt_Type" = 'Y';
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = 'P32', "Belt_ID" = '16' WHERE "Belt_Type" = 'D';
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = 'P40', "Belt_ID" = '17' WHERE "Belt_Type" = 'E';
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = 'P10' WHERE "Belt_Type" = 'SPZ';
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = 'P13' WHERE "Belt_Type" = 'SPA';
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = 'P17' WHERE "Belt_Type" = 'SPB';
UPDATE VBelts_GrooveDimensions SET "Belt_Type" = 'P22' WHERE "Belt_Type" = 'SPC';
DELETE FROM VBelts_GrooveDimensions WHERE "Belt_Type" IN ('Z', 'A', 'B', 'C');
INSERT INTO VBelts_GrooveDimensions ("Belt_Type", "BeltWidth", "BeltHeight", "BeltPitchWidth", "BeltAngle", "GroovePitch", "FaceDistance", "PitchWidth", "MinPitchDiameter", "GrooveHeight", "GrooveDepth", "Belt_ID", "Ending_Belt_Length") VALUES
 ('P5', 5, 3, 4.2, 40, 6, 5, 4.2, 20, 1.3, 4.7, '11', 9),
 ('P8', 8, 5, 6.7, 40, 10, 7, 6.7, 40, 2.0, 7.0, '13', 11),
 ('P20', 20, 12.5, 17, 40, 23, 15, 17, 160, 5.1, 16.9, '14', 17),
 ('P25', 25, 16, 21, 40, 29, 19, 21, 250, 6.3, 20.7, '15', 15);
-- The dialog lists the sections in table order and looks them up by Belt_ID: rows in Belt_ID order.
CREATE TABLE VBelts_GrooveDimensionsDIN AS SELECT * FROM VBelts_GrooveDimensions ORDER BY "Belt_ID";
DROP TABLE VBelts_GrooveDimensions;
ALTER TABLE VBelts_GrooveDimensionsDIN RENAME TO VBelts_GrooveDimensions;
CREATE TABLE VBelts_BeltLenghtsDIN ("IndexNumber" INTEGER, "P5" REAL, "5_cor" REAL, "P6" REAL, "6_cor" REAL, "P8" REAL, "8_cor" REAL, "P20" REAL, "20_cor" REAL, "P25" REAL, "25_cor" REAL, "P32" REAL, "32_cor" REAL, "P40" REAL, "40_cor" REAL, "P10" REAL, "10_cor" REAL, "P13" REAL, "13_cor" REAL, "P17" REAL, "17_cor" REAL, "P22" REAL, "22_cor" REAL);
INSERT INTO VBelts_BeltLenghtsDIN SELECT "IndexNumber", "Y", "Y_cor", "Y", "Y_cor", "Z", "Z_cor", "C", "C_cor", "D", "D_cor", "D", "D_cor", "E", "E_cor", "SPZ", "SPZ_cor", "SPA", "SPA_cor", "SPB", "SPB_cor", "SPC", "SPC_cor" FROM VBelts_BeltLenghts ORDER BY "IndexNumber";
DROP TABLE VBelts_BeltLenghts;
ALTER TABLE VBelts_BeltLenghtsDIN RENAME TO VBelts_BeltLenghts;
-- Datum diameters offered: the R40 series of the ISO lists from the least datum diameter of each
-- section to the largest the engine takes (0 where none).
CREATE TABLE VBelts_PitchDiametersDIN ("P5" REAL, "P6" REAL, "P8" REAL, "P20" REAL, "P25" REAL, "P32" REAL, "P40" REAL, "P10" REAL, "P13" REAL, "P17" REAL, "P22" REAL);
INSERT INTO VBelts_PitchDiametersDIN SELECT CASE WHEN "Y" <= 80 THEN "Y" ELSE 0 END, CASE WHEN "Y" >= 28 THEN "Y" ELSE 0 END, CASE WHEN "Y" >= 40 THEN "Y" ELSE 0 END, CASE WHEN "SPB" >= 160 THEN "SPB" ELSE 0 END, CASE WHEN "SPC" >= 250 THEN "SPC" ELSE 0 END, "D", "E", "SPZ", "SPA", "SPB", "SPC" FROM VBelts_PitchDiameters ORDER BY rowid;
DROP TABLE VBelts_PitchDiameters;
ALTER TABLE VBelts_PitchDiametersDIN RENAME TO VBelts_PitchDiameters;
CREATE TABLE VBelts_PowerRating_5 AS SELECT * FROM VBelts_PowerRating_Y;
CREATE TABLE VBelts_PowerIncrement_5 AS SELECT * FROM VBelts_PowerIncrement_Y;
CREATE TABLE VBelts_PowerRating_6 AS SELECT * FROM VBelts_PowerRating_Y;
CREATE TABLE VBelts_PowerIncrement_6 AS SELECT * FROM VBelts_PowerIncrement_Y;
CREATE TABLE VBelts_PowerRating_8 AS SELECT * FROM VBelts_PowerRating_SPZ;
CREATE TABLE VBelts_PowerIncrement_8 AS SELECT * FROM VBelts_PowerIncrement_SPZ;
CREATE TABLE VBelts_PowerRating_20 AS SELECT * FROM VBelts_PowerRating_SPC;
CREATE TABLE VBelts_PowerIncrement_20 AS SELECT * FROM VBelts_PowerIncrement_SPC;
CREATE TABLE VBelts_PowerRating_25 AS SELECT * FROM VBelts_PowerRating_D;
CREATE TABLE VBelts_PowerIncrement_25 AS SELECT * FROM VBelts_PowerIncrement_D;
CREATE TABLE VBelts_PowerRating_32 AS SELECT * FROM VBelts_PowerRating_D;
CREATE TABLE VBelts_PowerIncrement_32 AS SELECT * FROM VBelts_PowerIncrement_D;
CREATE TABLE VBelts_PowerRating_40 AS SELECT * FROM VBelts_PowerRating_E;
CREATE TABLE VBelts_PowerIncrement_40 AS SELECT * FROM VBelts_PowerIncrement_E;
CREATE TABLE VBelts_PowerRating_10 AS SELECT * FROM VBelts_PowerRating_SPZ;
CREATE TABLE VBelts_PowerIncrement_10 AS SELECT * FROM VBelts_PowerIncrement_SPZ;
CREATE TABLE VBelts_PowerRating_13 AS SELECT * FROM VBelts_PowerRating_SPA;
CREATE TABLE VBelts_PowerIncrement_13 AS SELECT * FROM VBelts_PowerIncrement_SPA;
CREATE TABLE VBelts_PowerRating_17 AS SELECT * FROM VBelts_PowerRating_SPB;
CREATE TABLE VBelts_PowerIncrement_17 AS SELECT * FROM VBelts_PowerIncrement_SPB;
CREATE TABLE VBelts_PowerRating_22 AS SELECT * FROM VBelts_PowerRating_SPC;
CREATE TABLE VBelts_PowerIncrement_22 AS SELECT * FROM VBelts_PowerIncrement_SPC;
