-- Chain tables of the DIN standard (3), which the dialog (012 FillArrayChainSelectionInput) and the
-- engine (019 DIN_ChainParameters, Cal_PowerRatingISO_DIN_JIS) read as Chain_Dimensions and
-- Chain_PowerRating: the roller chains of DIN 8187 (European series, the B series of ISO 606: IDs 1-6,
-- 06B-20B) and DIN 8188 (American series, the A series of ISO 606: IDs 7-12, 08A-24A), with the
-- dimensions of Common/Chain.sql. Chain_PowerRating keeps its unit (hp) and its column per chain ID:
-- the B ratings of Common/Chain.sql and the ANSI ratings of the chains of the same pitch (40-120) for
-- the A series.
DELETE FROM Chain_Dimensions;
INSERT INTO Chain_Dimensions SELECT * FROM Chain_DimensionsB ORDER BY "ID";
INSERT INTO Chain_Dimensions SELECT "ID" + 6, "ChainNo", "Pitch", "RollerDiameter", "WidthInnerPlate", "BearingPinDiameter", "BushBore", "ChainPathDepth", "InnerPlateDepth", "TransversePitch", "WidthInnerLink", "WidthOuterPlate", "TensileForce1", "TensileForce2", "TensileForce3", "Weight1", "Weight2", "Weight3" FROM Chain_DimensionsA ORDER BY "ID";
CREATE TABLE Chain_PowerRatingDIN ("RPM" REAL, "06B" REAL, "08B" REAL, "10B" REAL, "12B" REAL, "16B" REAL, "20B" REAL, "08A" REAL, "10A" REAL, "12A" REAL, "16A" REAL, "20A" REAL, "24A" REAL);
INSERT INTO Chain_PowerRatingDIN SELECT B."RPM", B."06B", B."08B", B."10B", B."12B", B."16B", B."20B", P."40", P."50", P."60", P."80", P."100", P."120" FROM Chain_PowerRatingB B JOIN Chain_PowerRating P ON P."RPM" = B."RPM" ORDER BY B."RPM";
DROP TABLE Chain_PowerRating;
ALTER TABLE Chain_PowerRatingDIN RENAME TO Chain_PowerRating;
