-- Tables of the chain drive calculator (012 Chain) and its engine (019 clsChainsC).
-- Chain_Dimensions (ANSI/DIN numbers), Chain_DimensionsA, _AH, _B (ISO 606 A, heavy A, B series; B is
-- also the table the dialog names Chain_Dimensionsb): ID (1-based, the list position + 1), ChainNo,
-- pitch p, roller diameter d1 max, width between inner plates b1 min, pin diameter d2 max, bush bore
-- d3 min, chain path depth h1 min, inner plate depth h2 max, transverse pitch pt, width over inner link
-- b2 max, width between outer plates b3 min (mm), least tensile strength for 1, 2, 3 strands (kN) and
-- weight per length for 1, 2, 3 strands (N/m: the mass in kg/m times 9.81). The heavy series takes the
-- A series dimensions with plates 1.6 mm wider over the links and 13 % more strength.
CREATE TABLE Chain_Dimensions ("ID" INTEGER, "ChainNo" TEXT, "Pitch" REAL, "RollerDiameter" REAL, "WidthInnerPlate" REAL, "BearingPinDiameter" REAL, "BushBore" REAL, "ChainPathDepth" REAL, "InnerPlateDepth" REAL, "TransversePitch" REAL, "WidthInnerLink" REAL, "WidthOuterPlate" REAL, "TensileForce1" REAL, "TensileForce2" REAL, "TensileForce3" REAL, "Weight1" REAL, "Weight2" REAL, "Weight3" REAL);
INSERT INTO Chain_Dimensions ("ID", "ChainNo", "Pitch", "RollerDiameter", "WidthInnerPlate", "BearingPinDiameter", "BushBore", "ChainPathDepth", "InnerPlateDepth", "TransversePitch", "WidthInnerLink", "WidthOuterPlate", "TensileForce1", "TensileForce2", "TensileForce3", "Weight1", "Weight2", "Weight3") VALUES
 (1, '40', 12.7, 7.92, 7.85, 3.98, 4.0, 12.33, 12.07, 14.38, 11.17, 11.31, 13.9, 27.8, 41.7, 5.886, 11.772, 17.658),
 (2, '50', 15.875, 10.16, 9.4, 5.09, 5.12, 15.35, 15.09, 18.11, 13.84, 13.97, 21.8, 43.6, 65.4, 9.81, 19.62, 29.43),
 (3, '60', 19.05, 11.91, 12.57, 5.96, 5.98, 18.34, 18.1, 22.78, 17.75, 17.88, 31.3, 62.6, 93.9, 14.715, 28.449, 43.164),
 (4, '80', 25.4, 15.88, 15.75, 7.94, 7.96, 24.39, 24.13, 29.29, 22.6, 22.74, 55.6, 111.2, 166.8, 25.506, 49.05, 73.575),
 (5, '100', 31.75, 19.05, 18.9, 9.54, 9.56, 30.48, 30.17, 35.76, 27.45, 27.59, 87.0, 174.0, 261.0, 37.278, 74.556, 110.853),
 (6, '120', 38.1, 22.23, 25.22, 11.11, 11.14, 36.55, 36.2, 45.44, 35.45, 35.59, 125.0, 250.0, 375.0, 54.936, 108.891, 162.846);
CREATE TABLE Chain_DimensionsA ("ID" INTEGER, "ChainNo" TEXT, "Pitch" REAL, "RollerDiameter" REAL, "WidthInnerPlate" REAL, "BearingPinDiameter" REAL, "BushBore" REAL, "ChainPathDepth" REAL, "InnerPlateDepth" REAL, "TransversePitch" REAL, "WidthInnerLink" REAL, "WidthOuterPlate" REAL, "TensileForce1" REAL, "TensileForce2" REAL, "TensileForce3" REAL, "Weight1" REAL, "Weight2" REAL, "Weight3" REAL);
INSERT INTO Chain_DimensionsA ("ID", "ChainNo", "Pitch", "RollerDiameter", "WidthInnerPlate", "BearingPinDiameter", "BushBore", "ChainPathDepth", "InnerPlateDepth", "TransversePitch", "WidthInnerLink", "WidthOuterPlate", "TensileForce1", "TensileForce2", "TensileForce3", "Weight1", "Weight2", "Weight3") VALUES
 (1, '08A', 12.7, 7.92, 7.85, 3.98, 4.0, 12.33, 12.07, 14.38, 11.17, 11.31, 13.9, 27.8, 41.7, 5.886, 11.772, 17.658),
 (2, '10A', 15.875, 10.16, 9.4, 5.09, 5.12, 15.35, 15.09, 18.11, 13.84, 13.97, 21.8, 43.6, 65.4, 9.81, 19.62, 29.43),
 (3, '12A', 19.05, 11.91, 12.57, 5.96, 5.98, 18.34, 18.1, 22.78, 17.75, 17.88, 31.3, 62.6, 93.9, 14.715, 28.449, 43.164),
 (4, '16A', 25.4, 15.88, 15.75, 7.94, 7.96, 24.39, 24.13, 29.29, 22.6, 22.74, 55.6, 111.2, 166.8, 25.506, 49.05, 73.575),
 (5, '20A', 31.75, 19.05, 18.9, 9.54, 9.56, 30.48, 30.17, 35.76, 27.45, 27.59, 87.0, 174.0, 261.0, 37.278, 74.556, 110.853),
 (6, '24A', 38.1, 22.23, 25.22, 11.11, 11.14, 36.55, 36.2, 45.44, 35.45, 35.59, 125.0, 250.0, 375.0, 54.936, 108.891, 162.846);
CREATE TABLE Chain_DimensionsAH ("ID" INTEGER, "ChainNo" TEXT, "Pitch" REAL, "RollerDiameter" REAL, "WidthInnerPlate" REAL, "BearingPinDiameter" REAL, "BushBore" REAL, "ChainPathDepth" REAL, "InnerPlateDepth" REAL, "TransversePitch" REAL, "WidthInnerLink" REAL, "WidthOuterPlate" REAL, "TensileForce1" REAL, "TensileForce2" REAL, "TensileForce3" REAL, "Weight1" REAL, "Weight2" REAL, "Weight3" REAL);
INSERT INTO Chain_DimensionsAH ("ID", "ChainNo", "Pitch", "RollerDiameter", "WidthInnerPlate", "BearingPinDiameter", "BushBore", "ChainPathDepth", "InnerPlateDepth", "TransversePitch", "WidthInnerLink", "WidthOuterPlate", "TensileForce1", "TensileForce2", "TensileForce3", "Weight1", "Weight2", "Weight3") VALUES
 (1, '08AH', 12.7, 7.92, 7.85, 3.98, 4.0, 12.33, 12.07, 15.88, 12.77, 12.91, 15.707, 31.414, 47.121, 6.7689, 13.5378, 20.3067),
 (2, '10AH', 15.875, 10.16, 9.4, 5.09, 5.12, 15.35, 15.09, 19.61, 15.44, 15.57, 24.634, 49.268, 73.902, 11.2815, 22.563, 33.8445),
 (3, '12AH', 19.05, 11.91, 12.57, 5.96, 5.98, 18.34, 18.1, 24.28, 19.35, 19.48, 35.369, 70.738, 106.107, 16.9223, 32.7163, 49.6386),
 (4, '16AH', 25.4, 15.88, 15.75, 7.94, 7.96, 24.39, 24.13, 30.79, 24.2, 24.34, 62.828, 125.656, 188.484, 29.3319, 56.4075, 84.6112),
 (5, '20AH', 31.75, 19.05, 18.9, 9.54, 9.56, 30.48, 30.17, 37.26, 29.05, 29.19, 98.31, 196.62, 294.93, 42.8697, 85.7394, 127.4809),
 (6, '24AH', 38.1, 22.23, 25.22, 11.11, 11.14, 36.55, 36.2, 46.94, 37.05, 37.19, 141.25, 282.5, 423.75, 63.1764, 125.2247, 187.2729);
CREATE TABLE Chain_DimensionsB ("ID" INTEGER, "ChainNo" TEXT, "Pitch" REAL, "RollerDiameter" REAL, "WidthInnerPlate" REAL, "BearingPinDiameter" REAL, "BushBore" REAL, "ChainPathDepth" REAL, "InnerPlateDepth" REAL, "TransversePitch" REAL, "WidthInnerLink" REAL, "WidthOuterPlate" REAL, "TensileForce1" REAL, "TensileForce2" REAL, "TensileForce3" REAL, "Weight1" REAL, "Weight2" REAL, "Weight3" REAL);
INSERT INTO Chain_DimensionsB ("ID", "ChainNo", "Pitch", "RollerDiameter", "WidthInnerPlate", "BearingPinDiameter", "BushBore", "ChainPathDepth", "InnerPlateDepth", "TransversePitch", "WidthInnerLink", "WidthOuterPlate", "TensileForce1", "TensileForce2", "TensileForce3", "Weight1", "Weight2", "Weight3") VALUES
 (1, '06B', 9.525, 6.35, 5.72, 3.28, 3.33, 8.52, 8.26, 10.24, 8.53, 8.66, 9.0, 16.9, 24.9, 4.0221, 7.6518, 11.5758),
 (2, '08B', 12.7, 8.51, 7.75, 4.45, 4.5, 12.07, 11.81, 13.92, 11.3, 11.43, 18.0, 31.1, 44.5, 6.867, 13.2435, 19.62),
 (3, '10B', 15.875, 10.16, 9.65, 5.08, 5.13, 14.99, 14.73, 16.59, 13.28, 13.41, 22.4, 44.5, 66.7, 9.3195, 18.1485, 27.468),
 (4, '12B', 19.05, 12.07, 11.68, 5.72, 5.77, 16.39, 16.13, 19.46, 15.62, 15.75, 29.0, 57.8, 86.7, 12.2625, 24.525, 37.278),
 (5, '16B', 25.4, 15.88, 17.02, 8.28, 8.33, 21.34, 21.08, 31.88, 25.45, 25.58, 60.0, 106.0, 160.0, 26.487, 52.974, 78.48),
 (6, '20B', 31.75, 19.05, 19.56, 10.19, 10.24, 26.68, 26.42, 36.45, 29.01, 29.14, 95.0, 170.0, 250.0, 35.316, 70.632, 105.948);
-- Chain_PowerRating, _A, _AH, _B: power rating of one strand on a 19-tooth small sprocket by speed
-- (RPM, rev/min), one column per chain (the column after RPM is chain ID 1, and so on), in hp (the
-- calculation of every standard converts with 0.746); from the ANSI link-plate and roller-bush formulas,
-- the smaller of the two: 0.004 z^1.08 n^0.9 p^(3 - 0.07 p) and 17000 z^1.5 p^0.8 / n^1.5 (p in inches,
-- result in hp). The ISO tables are written in kW and put in hp after them.
CREATE TABLE Chain_PowerRating ("RPM" REAL, "40" REAL, "50" REAL, "60" REAL, "80" REAL, "100" REAL, "120" REAL);
INSERT INTO Chain_PowerRating ("RPM", "40", "50", "60", "80", "100", "120") VALUES
 (50, 0.4165, 0.8105, 1.3929, 3.2523, 6.2293, 10.5189),
 (100, 0.7772, 1.5125, 2.5993, 6.069, 11.6242, 19.629),
 (200, 1.4504, 2.8224, 4.8505, 11.3251, 21.6916, 36.629),
 (300, 2.0891, 4.0653, 6.9866, 16.3126, 31.2445, 52.7603),
 (500, 3.3085, 6.4381, 11.0645, 25.8337, 49.4809, 83.5547),
 (700, 4.4787, 8.7151, 14.9777, 34.9705, 66.9811, 105.149);
INSERT INTO Chain_PowerRating ("RPM", "40", "50", "60", "80", "100", "120") VALUES
 (900, 5.6154, 10.927, 18.7791, 43.8462, 62.3367, 72.1255),
 (1200, 7.2748, 14.1562, 24.3288, 33.8694, 40.4889, 46.8469),
 (1500, 8.8929, 16.6397, 19.2527, 24.235, 28.9715, 33.5209),
 (1800, 10.4786, 12.6583, 14.646, 18.4362, 22.0393, 25.5002),
 (2100, 8.4028, 10.0451, 11.6225, 14.6302, 17.4895, 20.2359),
 (2500, 6.4691, 7.7335, 8.9478, 11.2634, 13.4647, 15.5791);
INSERT INTO Chain_PowerRating ("RPM", "40", "50", "60", "80", "100", "120") VALUES
 (3000, 4.9212, 5.883, 6.8069, 8.5684, 10.243, 11.8514);
CREATE TABLE Chain_PowerRatingA ("RPM" REAL, "08A" REAL, "10A" REAL, "12A" REAL, "16A" REAL, "20A" REAL, "24A" REAL);
INSERT INTO Chain_PowerRatingA ("RPM", "08A", "10A", "12A", "16A", "20A", "24A") VALUES
 (50, 0.3107, 0.6046, 1.0391, 2.4262, 4.647, 7.8471),
 (100, 0.5798, 1.1283, 1.9391, 4.5274, 8.6717, 14.6432),
 (200, 1.082, 2.1055, 3.6185, 8.4485, 16.1819, 27.3252),
 (300, 1.5585, 3.0327, 5.212, 12.1692, 23.3084, 39.3592),
 (500, 2.4682, 4.8028, 8.2541, 19.272, 36.9127, 62.3318),
 (700, 3.3411, 6.5015, 11.1734, 26.088, 49.9679, 78.4412);
INSERT INTO Chain_PowerRatingA ("RPM", "08A", "10A", "12A", "16A", "20A", "24A") VALUES
 (900, 4.1891, 8.1516, 14.0092, 32.7093, 46.5032, 53.8056),
 (1200, 5.427, 10.5605, 18.1493, 25.2666, 30.2047, 34.9478),
 (1500, 6.6341, 12.4132, 14.3625, 18.0793, 21.6127, 25.0066),
 (1800, 7.8171, 9.4431, 10.9259, 13.7534, 16.4413, 19.0231),
 (2100, 6.2685, 7.4936, 8.6704, 10.9141, 13.0472, 15.096),
 (2500, 4.826, 5.7692, 6.6751, 8.4025, 10.0447, 11.622);
INSERT INTO Chain_PowerRatingA ("RPM", "08A", "10A", "12A", "16A", "20A", "24A") VALUES
 (3000, 3.6712, 4.3887, 5.0779, 6.392, 7.6412, 8.8412);
CREATE TABLE Chain_PowerRatingAH ("RPM" REAL, "08AH" REAL, "10AH" REAL, "12AH" REAL, "16AH" REAL, "20AH" REAL, "24AH" REAL);
INSERT INTO Chain_PowerRatingAH ("RPM", "08AH", "10AH", "12AH", "16AH", "20AH", "24AH") VALUES
 (50, 0.3107, 0.6046, 1.0391, 2.4262, 4.647, 7.8471),
 (100, 0.5798, 1.1283, 1.9391, 4.5274, 8.6717, 14.6432),
 (200, 1.082, 2.1055, 3.6185, 8.4485, 16.1819, 27.3252),
 (300, 1.5585, 3.0327, 5.212, 12.1692, 23.3084, 39.3592),
 (500, 2.4682, 4.8028, 8.2541, 19.272, 36.9127, 62.3318),
 (700, 3.3411, 6.5015, 11.1734, 26.088, 49.9679, 78.4412);
INSERT INTO Chain_PowerRatingAH ("RPM", "08AH", "10AH", "12AH", "16AH", "20AH", "24AH") VALUES
 (900, 4.1891, 8.1516, 14.0092, 32.7093, 46.5032, 53.8056),
 (1200, 5.427, 10.5605, 18.1493, 25.2666, 30.2047, 34.9478),
 (1500, 6.6341, 12.4132, 14.3625, 18.0793, 21.6127, 25.0066),
 (1800, 7.8171, 9.4431, 10.9259, 13.7534, 16.4413, 19.0231),
 (2100, 6.2685, 7.4936, 8.6704, 10.9141, 13.0472, 15.096),
 (2500, 4.826, 5.7692, 6.6751, 8.4025, 10.0447, 11.622);
INSERT INTO Chain_PowerRatingAH ("RPM", "08AH", "10AH", "12AH", "16AH", "20AH", "24AH") VALUES
 (3000, 3.6712, 4.3887, 5.0779, 6.392, 7.6412, 8.8412);
CREATE TABLE Chain_PowerRatingB ("RPM" REAL, "06B" REAL, "08B" REAL, "10B" REAL, "12B" REAL, "16B" REAL, "20B" REAL);
INSERT INTO Chain_PowerRatingB ("RPM", "06B", "08B", "10B", "12B", "16B", "20B") VALUES
 (50, 0.1313, 0.3107, 0.6046, 1.0391, 2.4262, 4.647),
 (100, 0.245, 0.5798, 1.1283, 1.9391, 4.5274, 8.6717),
 (200, 0.4571, 1.082, 2.1055, 3.6185, 8.4485, 16.1819),
 (300, 0.6585, 1.5585, 3.0327, 5.212, 12.1692, 23.3084),
 (500, 1.0428, 2.4682, 4.8028, 8.2541, 19.272, 36.9127),
 (700, 1.4116, 3.3411, 6.5015, 11.1734, 26.088, 49.9679);
INSERT INTO Chain_PowerRatingB ("RPM", "06B", "08B", "10B", "12B", "16B", "20B") VALUES
 (900, 1.7699, 4.1891, 8.1516, 14.0092, 32.7093, 46.5032),
 (1200, 2.2929, 5.427, 10.5605, 18.1493, 25.2666, 30.2047),
 (1500, 2.8029, 6.6341, 12.4132, 14.3625, 18.0793, 21.6127),
 (1800, 3.3027, 7.8171, 9.4431, 10.9259, 13.7534, 16.4413),
 (2100, 3.7942, 6.2685, 7.4936, 8.6704, 10.9141, 13.0472),
 (2500, 3.8338, 4.826, 5.7692, 6.6751, 8.4025, 10.0447);
INSERT INTO Chain_PowerRatingB ("RPM", "06B", "08B", "10B", "12B", "16B", "20B") VALUES
 (3000, 2.9165, 3.6712, 4.3887, 5.0779, 6.392, 7.6412);
UPDATE Chain_PowerRatingA SET "08A" = ROUND("08A" / 0.746, 4), "10A" = ROUND("10A" / 0.746, 4), "12A" = ROUND("12A" / 0.746, 4), "16A" = ROUND("16A" / 0.746, 4), "20A" = ROUND("20A" / 0.746, 4), "24A" = ROUND("24A" / 0.746, 4);
UPDATE Chain_PowerRatingAH SET "08AH" = ROUND("08AH" / 0.746, 4), "10AH" = ROUND("10AH" / 0.746, 4), "12AH" = ROUND("12AH" / 0.746, 4), "16AH" = ROUND("16AH" / 0.746, 4), "20AH" = ROUND("20AH" / 0.746, 4), "24AH" = ROUND("24AH" / 0.746, 4);
UPDATE Chain_PowerRatingB SET "06B" = ROUND("06B" / 0.746, 4), "08B" = ROUND("08B" / 0.746, 4), "10B" = ROUND("10B" / 0.746, 4), "12B" = ROUND("12B" / 0.746, 4), "16B" = ROUND("16B" / 0.746, 4), "20B" = ROUND("20B" / 0.746, 4);
-- Chain_ToothFactor: the correction of the power rating for a small sprocket of other than 19 teeth,
-- (z / 19)^1.08.
CREATE TABLE Chain_ToothFactor ("Teeth" REAL, "Factor" REAL);
INSERT INTO Chain_ToothFactor ("Teeth", "Factor") VALUES
 (9, 0.4462),
 (11, 0.5542),
 (13, 0.6638),
 (15, 0.7747),
 (17, 0.8868),
 (19, 1.0);
INSERT INTO Chain_ToothFactor ("Teeth", "Factor") VALUES
 (21, 1.1141),
 (23, 1.2292),
 (25, 1.345),
 (30, 1.6377),
 (35, 1.9344),
 (40, 2.2345);
INSERT INTO Chain_ToothFactor ("Teeth", "Factor") VALUES
 (45, 2.5376),
 (50, 2.8434),
 (57, 3.2756),
 (76, 4.4691);
-- Chain_StaticCoefficient (by chain velocity, m/s) and Chain_DynamicCoefficient (by speed, rev/min): the
-- least safety of the breaking load over the total chain force, one column per pitch (mm); the
-- static least value is 7 at rest and rises with speed and pitch: 7 + 0.25 v (1 + p / 25.4); the dynamic
-- one is 5 + n p / 6000 / 25.4.
CREATE TABLE Chain_StaticCoefficient ("Velocity" REAL, "9.525" REAL, "12.7" REAL, "15.875" REAL, "19.05" REAL, "25.4" REAL, "31.75" REAL, "38.1" REAL);
INSERT INTO Chain_StaticCoefficient ("Velocity", "9.525", "12.7", "15.875", "19.05", "25.4", "31.75", "38.1") VALUES
 (0.1, 7.0344, 7.0375, 7.0406, 7.0438, 7.05, 7.0563, 7.0625),
 (1, 7.3438, 7.375, 7.4062, 7.4375, 7.5, 7.5625, 7.625),
 (2, 7.6875, 7.75, 7.8125, 7.875, 8.0, 8.125, 8.25),
 (4, 8.375, 8.5, 8.625, 8.75, 9.0, 9.25, 9.5),
 (6, 9.0625, 9.25, 9.4375, 9.625, 10.0, 10.375, 10.75),
 (8, 9.75, 10.0, 10.25, 10.5, 11.0, 11.5, 12.0);
INSERT INTO Chain_StaticCoefficient ("Velocity", "9.525", "12.7", "15.875", "19.05", "25.4", "31.75", "38.1") VALUES
 (10, 10.4375, 10.75, 11.0625, 11.375, 12.0, 12.625, 13.25),
 (12, 11.125, 11.5, 11.875, 12.25, 13.0, 13.75, 14.5),
 (15, 12.1562, 12.625, 13.0938, 13.5625, 14.5, 15.4375, 16.375),
 (20, 13.875, 14.5, 15.125, 15.75, 17.0, 18.25, 19.5),
 (25, 15.5938, 16.375, 17.1562, 17.9375, 19.5, 21.0625, 22.625);
CREATE TABLE Chain_DynamicCoefficient ("RPM" REAL, "9.525" REAL, "12.7" REAL, "15.875" REAL, "19.05" REAL, "25.4" REAL, "31.75" REAL, "38.1" REAL);
INSERT INTO Chain_DynamicCoefficient ("RPM", "9.525", "12.7", "15.875", "19.05", "25.4", "31.75", "38.1") VALUES
 (50, 5.0031, 5.0042, 5.0052, 5.0062, 5.0083, 5.0104, 5.0125),
 (100, 5.0062, 5.0083, 5.0104, 5.0125, 5.0167, 5.0208, 5.025),
 (200, 5.0125, 5.0167, 5.0208, 5.025, 5.0333, 5.0417, 5.05),
 (300, 5.0187, 5.025, 5.0312, 5.0375, 5.05, 5.0625, 5.075),
 (500, 5.0312, 5.0417, 5.0521, 5.0625, 5.0833, 5.1042, 5.125),
 (700, 5.0438, 5.0583, 5.0729, 5.0875, 5.1167, 5.1458, 5.175);
INSERT INTO Chain_DynamicCoefficient ("RPM", "9.525", "12.7", "15.875", "19.05", "25.4", "31.75", "38.1") VALUES
 (900, 5.0563, 5.075, 5.0938, 5.1125, 5.15, 5.1875, 5.225),
 (1200, 5.075, 5.1, 5.125, 5.15, 5.2, 5.25, 5.3),
 (1500, 5.0938, 5.125, 5.1562, 5.1875, 5.25, 5.3125, 5.375),
 (1800, 5.1125, 5.15, 5.1875, 5.225, 5.3, 5.375, 5.45),
 (2100, 5.1312, 5.175, 5.2188, 5.2625, 5.35, 5.4375, 5.525),
 (2500, 5.1562, 5.2083, 5.2604, 5.3125, 5.4167, 5.5208, 5.625);
INSERT INTO Chain_DynamicCoefficient ("RPM", "9.525", "12.7", "15.875", "19.05", "25.4", "31.75", "38.1") VALUES
 (3000, 5.1875, 5.25, 5.3125, 5.375, 5.5, 5.625, 5.75);
-- Chain_SpecificPressure: the allowable joint pressure (N/mm^2) by chain velocity (m/s), one column per
-- number of teeth of the small sprocket: 35 N/mm^2 at low speed falling with velocity, 35 (z / 19)^0.2 / (1 + v / 8).
CREATE TABLE Chain_SpecificPressure ("Velocity" REAL, "11" REAL, "15" REAL, "19" REAL, "25" REAL, "30" REAL, "40" REAL, "57" REAL);
INSERT INTO Chain_SpecificPressure ("Velocity", "11", "15", "19", "25", "30", "40", "57") VALUES
 (0.1, 30.9885, 32.9716, 34.5679, 36.5183, 37.8745, 40.1175, 43.0623),
 (1, 27.8897, 29.6745, 31.1111, 32.8665, 34.087, 36.1058, 38.7561),
 (2, 25.1007, 26.707, 28.0, 29.5798, 30.6783, 32.4952, 34.8805),
 (4, 20.9173, 22.2559, 23.3333, 24.6498, 25.5653, 27.0793, 29.0671),
 (6, 17.9291, 19.0764, 20.0, 21.1284, 21.9131, 23.2109, 24.9146),
 (8, 15.6879, 16.6919, 17.5, 18.4874, 19.1739, 20.3095, 21.8003);
INSERT INTO Chain_SpecificPressure ("Velocity", "11", "15", "19", "25", "30", "40", "57") VALUES
 (10, 13.9448, 14.8372, 15.5556, 16.4332, 17.0435, 18.0529, 19.378),
 (12, 12.5504, 13.3535, 14.0, 14.7899, 15.3392, 16.2476, 17.4402),
 (15, 10.9133, 11.6118, 12.1739, 12.8608, 13.3384, 14.1284, 15.1654),
 (20, 8.9645, 9.5382, 10.0, 10.5642, 10.9565, 11.6054, 12.4573),
 (25, 7.6063, 8.093, 8.4848, 8.9636, 9.2965, 9.847, 10.5698);
-- Chain_FrictionCoefficient: the factor of the allowable joint pressure for the centre distance in
-- pitches (CP_Ratio) and the transmission ratio (columns): 1 at 40 pitches and ratio 1, less for short
-- drives and high ratios: (a / 40)^0.2 / ratio^0.1 (a in pitches).
CREATE TABLE Chain_FrictionCoefficient ("CP_Ratio" REAL, "1" REAL, "2" REAL, "3" REAL, "5" REAL, "7" REAL);
INSERT INTO Chain_FrictionCoefficient ("CP_Ratio", "1", "2", "3", "5", "7") VALUES
 (4, 0.631, 0.5887, 0.5653, 0.5372, 0.5194),
 (10, 0.7579, 0.7071, 0.679, 0.6452, 0.6238),
 (20, 0.8706, 0.8123, 0.78, 0.7411, 0.7166),
 (30, 0.9441, 0.8809, 0.8459, 0.8037, 0.7771),
 (40, 1.0, 0.933, 0.896, 0.8513, 0.8232),
 (50, 1.0456, 0.9756, 0.9368, 0.8902, 0.8607);
INSERT INTO Chain_FrictionCoefficient ("CP_Ratio", "1", "2", "3", "5", "7") VALUES
 (60, 1.0845, 1.0118, 0.9716, 0.9233, 0.8927),
 (80, 1.1487, 1.0718, 1.0292, 0.9779, 0.9456),
 (100, 1.2011, 1.1207, 1.0762, 1.0226, 0.9887),
 (120, 1.2457, 1.1623, 1.1161, 1.0605, 1.0254),
 (150, 1.3026, 1.2154, 1.1671, 1.1089, 1.0723);
