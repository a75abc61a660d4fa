-- Tables of the timing belt calculator (012 SyncBelt) and its engine (019 clsSyncBeltsC): the
-- trapezoidal inch-pitch belts MXL, XXL, XL, L, H, XH, XXH (ISO 5296) in the order of the engine's
-- section numbers 0-23 (MXL012 ... XXH500).
-- SyncBelt_BeltDimensions: B_Des (series and width code), belt pitch (mm), table load (allowable
-- tension of the base width of the series, N), tooth root fillet radius (twice; the engine picks the
-- second for some tooth counts), tooth top fillet radius, tooth height, tooth top width (twice), total
-- belt height (mm), tooth angle (degrees, twice), density of the belt material (kg/m^3), Belt_Type
-- (the name the dialog lists).
CREATE TABLE SyncBelt_BeltDimensions ("B_Des" TEXT, "BeltPitch" REAL, "TableLoad" REAL, "RootFilletRadius" REAL, "RootFilletRadius2" REAL, "TopFilletRadius" REAL, "ToothHeight" REAL, "ToothTopWidth" REAL, "ToothTopWidth2" REAL, "TotalHeight" REAL, "ToothAngle" REAL, "ToothAngle2" REAL, "Density" REAL, "Belt_Type" TEXT);
INSERT INTO SyncBelt_BeltDimensions ("B_Des", "BeltPitch", "TableLoad", "RootFilletRadius", "RootFilletRadius2", "TopFilletRadius", "ToothHeight", "ToothTopWidth", "ToothTopWidth2", "TotalHeight", "ToothAngle", "ToothAngle2", "Density", "Belt_Type") VALUES
 ('MXL012', 2.032, 27.0, 0.13, 0.13, 0.13, 0.51, 1.14, 1.14, 1.14, 40, 40, 1250.0, 'MXL 012 (3.0 mm)'),
 ('MXL019', 2.032, 27.0, 0.13, 0.13, 0.13, 0.51, 1.14, 1.14, 1.14, 40, 40, 1250.0, 'MXL 019 (4.8 mm)'),
 ('MXL025', 2.032, 27.0, 0.13, 0.13, 0.13, 0.51, 1.14, 1.14, 1.14, 40, 40, 1250.0, 'MXL 025 (6.4 mm)'),
 ('XXL012', 3.175, 31.0, 0.2, 0.2, 0.3, 0.76, 1.73, 1.73, 1.52, 50, 50, 1250.0, 'XXL 012 (3.2 mm)'),
 ('XXL019', 3.175, 31.0, 0.2, 0.2, 0.3, 0.76, 1.73, 1.73, 1.52, 50, 50, 1250.0, 'XXL 019 (4.8 mm)'),
 ('XXL025', 3.175, 31.0, 0.2, 0.2, 0.3, 0.76, 1.73, 1.73, 1.52, 50, 50, 1250.0, 'XXL 025 (6.4 mm)');
INSERT INTO SyncBelt_BeltDimensions ("B_Des", "BeltPitch", "TableLoad", "RootFilletRadius", "RootFilletRadius2", "TopFilletRadius", "ToothHeight", "ToothTopWidth", "ToothTopWidth2", "TotalHeight", "ToothAngle", "ToothAngle2", "Density", "Belt_Type") VALUES
 ('XL025', 5.08, 50.17, 0.38, 0.38, 0.38, 1.27, 2.57, 2.57, 2.3, 50, 50, 1250.0, 'XL 025 (6.4 mm)'),
 ('XL031', 5.08, 50.17, 0.38, 0.38, 0.38, 1.27, 2.57, 2.57, 2.3, 50, 50, 1250.0, 'XL 031 (7.9 mm)'),
 ('XL037', 5.08, 50.17, 0.38, 0.38, 0.38, 1.27, 2.57, 2.57, 2.3, 50, 50, 1250.0, 'XL 037 (9.5 mm)'),
 ('L050', 9.525, 244.46, 0.51, 0.51, 0.51, 1.91, 4.65, 4.65, 3.6, 40, 40, 1250.0, 'L 050 (12.7 mm)'),
 ('L075', 9.525, 244.46, 0.51, 0.51, 0.51, 1.91, 4.65, 4.65, 3.6, 40, 40, 1250.0, 'L 075 (19.1 mm)'),
 ('L100', 9.525, 244.46, 0.51, 0.51, 0.51, 1.91, 4.65, 4.65, 3.6, 40, 40, 1250.0, 'L 100 (25.4 mm)');
INSERT INTO SyncBelt_BeltDimensions ("B_Des", "BeltPitch", "TableLoad", "RootFilletRadius", "RootFilletRadius2", "TopFilletRadius", "ToothHeight", "ToothTopWidth", "ToothTopWidth2", "TotalHeight", "ToothAngle", "ToothAngle2", "Density", "Belt_Type") VALUES
 ('H075', 12.7, 2100.85, 1.02, 1.02, 1.02, 2.29, 6.12, 6.12, 4.3, 40, 40, 1250.0, 'H 075 (19.1 mm)'),
 ('H100', 12.7, 2100.85, 1.02, 1.02, 1.02, 2.29, 6.12, 6.12, 4.3, 40, 40, 1250.0, 'H 100 (25.4 mm)'),
 ('H150', 12.7, 2100.85, 1.02, 1.02, 1.02, 2.29, 6.12, 6.12, 4.3, 40, 40, 1250.0, 'H 150 (38.1 mm)'),
 ('H200', 12.7, 2100.85, 1.02, 1.02, 1.02, 2.29, 6.12, 6.12, 4.3, 40, 40, 1250.0, 'H 200 (50.8 mm)'),
 ('H300', 12.7, 2100.85, 1.02, 1.02, 1.02, 2.29, 6.12, 6.12, 4.3, 40, 40, 1250.0, 'H 300 (76.2 mm)'),
 ('XH200', 22.225, 4048.01, 1.57, 1.57, 1.19, 6.35, 12.57, 12.57, 11.2, 40, 40, 1250.0, 'XH 200 (50.8 mm)');
INSERT INTO SyncBelt_BeltDimensions ("B_Des", "BeltPitch", "TableLoad", "RootFilletRadius", "RootFilletRadius2", "TopFilletRadius", "ToothHeight", "ToothTopWidth", "ToothTopWidth2", "TotalHeight", "ToothAngle", "ToothAngle2", "Density", "Belt_Type") VALUES
 ('XH300', 22.225, 4048.01, 1.57, 1.57, 1.19, 6.35, 12.57, 12.57, 11.2, 40, 40, 1250.0, 'XH 300 (76.2 mm)'),
 ('XH400', 22.225, 4048.01, 1.57, 1.57, 1.19, 6.35, 12.57, 12.57, 11.2, 40, 40, 1250.0, 'XH 400 (101.6 mm)'),
 ('XXH200', 31.75, 6398.35, 2.29, 2.29, 1.52, 9.53, 19.05, 19.05, 15.7, 40, 40, 1250.0, 'XXH 200 (50.8 mm)'),
 ('XXH300', 31.75, 6398.35, 2.29, 2.29, 1.52, 9.53, 19.05, 19.05, 15.7, 40, 40, 1250.0, 'XXH 300 (76.2 mm)'),
 ('XXH400', 31.75, 6398.35, 2.29, 2.29, 1.52, 9.53, 19.05, 19.05, 15.7, 40, 40, 1250.0, 'XXH 400 (101.6 mm)'),
 ('XXH500', 31.75, 6398.35, 2.29, 2.29, 1.52, 9.53, 19.05, 19.05, 15.7, 40, 40, 1250.0, 'XXH 500 (127.0 mm)');
-- SyncBelt_PulleyDimensions: B_Des, pulley groove inside and outside root radius, groove bottom
-- width, groove depth (mm), groove angle (degrees), pitch line differential 2a (outside diameter =
-- pitch diameter - 2a), nominal, flanged and unflanged pulley width (mm).
CREATE TABLE SyncBelt_PulleyDimensions ("B_Des" TEXT, "InsideRootRadius" REAL, "OutsideRootRadius" REAL, "GrooveBottomWidth" REAL, "GrooveDepth" REAL, "GrooveAngle" REAL, "PitchLineDifferential" REAL, "NominalWidth" REAL, "FlangedWidth" REAL, "UnflangedWidth" REAL);
INSERT INTO SyncBelt_PulleyDimensions ("B_Des", "InsideRootRadius", "OutsideRootRadius", "GrooveBottomWidth", "GrooveDepth", "GrooveAngle", "PitchLineDifferential", "NominalWidth", "FlangedWidth", "UnflangedWidth") VALUES
 ('MXL012', 0.25, 0.13, 0.84, 0.69, 40, 0.508, 3.0, 4.3, 6.3),
 ('MXL019', 0.25, 0.13, 0.84, 0.69, 40, 0.508, 4.8, 6.1, 8.1),
 ('MXL025', 0.25, 0.13, 0.84, 0.69, 40, 0.508, 6.4, 7.7, 9.7),
 ('XXL012', 0.3, 0.28, 0.96, 0.84, 50, 0.508, 3.2, 4.5, 6.5),
 ('XXL019', 0.3, 0.28, 0.96, 0.84, 50, 0.508, 4.8, 6.1, 8.1),
 ('XXL025', 0.3, 0.28, 0.96, 0.84, 50, 0.508, 6.4, 7.7, 9.7);
INSERT INTO SyncBelt_PulleyDimensions ("B_Des", "InsideRootRadius", "OutsideRootRadius", "GrooveBottomWidth", "GrooveDepth", "GrooveAngle", "PitchLineDifferential", "NominalWidth", "FlangedWidth", "UnflangedWidth") VALUES
 ('XL025', 0.41, 0.61, 1.32, 1.65, 50, 0.508, 6.4, 7.7, 9.7),
 ('XL031', 0.41, 0.61, 1.32, 1.65, 50, 0.508, 7.9, 9.2, 11.2),
 ('XL037', 0.41, 0.61, 1.32, 1.65, 50, 0.508, 9.5, 10.8, 12.8),
 ('L050', 1.19, 1.17, 3.05, 2.67, 40, 0.762, 12.7, 14.0, 16.0),
 ('L075', 1.19, 1.17, 3.05, 2.67, 40, 0.762, 19.1, 20.4, 22.4),
 ('L100', 1.19, 1.17, 3.05, 2.67, 40, 0.762, 25.4, 27.4, 30.4);
INSERT INTO SyncBelt_PulleyDimensions ("B_Des", "InsideRootRadius", "OutsideRootRadius", "GrooveBottomWidth", "GrooveDepth", "GrooveAngle", "PitchLineDifferential", "NominalWidth", "FlangedWidth", "UnflangedWidth") VALUES
 ('H075', 1.6, 1.6, 4.19, 3.05, 40, 1.372, 19.1, 20.4, 22.4),
 ('H100', 1.6, 1.6, 4.19, 3.05, 40, 1.372, 25.4, 27.4, 30.4),
 ('H150', 1.6, 1.6, 4.19, 3.05, 40, 1.372, 38.1, 40.1, 43.1),
 ('H200', 1.6, 1.6, 4.19, 3.05, 40, 1.372, 50.8, 52.8, 55.8),
 ('H300', 1.6, 1.6, 4.19, 3.05, 40, 1.372, 76.2, 78.2, 81.2),
 ('XH200', 1.98, 2.39, 7.9, 7.14, 40, 2.794, 50.8, 52.8, 55.8);
INSERT INTO SyncBelt_PulleyDimensions ("B_Des", "InsideRootRadius", "OutsideRootRadius", "GrooveBottomWidth", "GrooveDepth", "GrooveAngle", "PitchLineDifferential", "NominalWidth", "FlangedWidth", "UnflangedWidth") VALUES
 ('XH300', 1.98, 2.39, 7.9, 7.14, 40, 2.794, 76.2, 78.2, 81.2),
 ('XH400', 1.98, 2.39, 7.9, 7.14, 40, 2.794, 101.6, 103.6, 106.6),
 ('XXH200', 3.96, 3.18, 12.17, 10.31, 40, 3.048, 50.8, 52.8, 55.8),
 ('XXH300', 3.96, 3.18, 12.17, 10.31, 40, 3.048, 76.2, 78.2, 81.2),
 ('XXH400', 3.96, 3.18, 12.17, 10.31, 40, 3.048, 101.6, 103.6, 106.6),
 ('XXH500', 3.96, 3.18, 12.17, 10.31, 40, 3.048, 127.0, 129.0, 132.0);
-- SynBelt_teeth: per series, the standard numbers of belt teeth (MXL_BT ... XXH_BT), of pulley teeth
-- (MXL_PT ... XXH_PT) and the belt length designations (MXL_DES ... XXH_DES, tenths of an inch,
-- teeth x pitch / 2.54 rounded); a list ends at its first 0.
CREATE TABLE SynBelt_teeth ("MXL_BT" INTEGER, "XXL_BT" INTEGER, "XL_BT" INTEGER, "L_BT" INTEGER, "H_BT" INTEGER, "XH_BT" INTEGER, "XXH_BT" INTEGER, "MXL_PT" INTEGER, "XXL_PT" INTEGER, "XL_PT" INTEGER, "L_PT" INTEGER, "H_PT" INTEGER, "XH_PT" INTEGER, "XXH_PT" INTEGER, "MXL_DES" INTEGER, "XXL_DES" INTEGER, "XL_DES" INTEGER, "L_DES" INTEGER, "H_DES" INTEGER, "XH_DES" INTEGER, "XXH_DES" INTEGER);
INSERT INTO SynBelt_teeth ("MXL_BT", "XXL_BT", "XL_BT", "L_BT", "H_BT", "XH_BT", "XXH_BT", "MXL_PT", "XXL_PT", "XL_PT", "L_PT", "H_PT", "XH_PT", "XXH_PT", "MXL_DES", "XXL_DES", "XL_DES", "L_DES", "H_DES", "XH_DES", "XXH_DES") VALUES
 (45, 50, 30, 33, 48, 58, 56, 10, 10, 10, 10, 14, 18, 18, 36, 62, 60, 124, 240, 508, 700),
 (50, 55, 35, 40, 54, 64, 64, 11, 11, 11, 11, 15, 19, 19, 40, 69, 70, 150, 270, 560, 800),
 (55, 60, 40, 50, 60, 72, 72, 12, 12, 12, 12, 16, 20, 20, 44, 75, 80, 188, 300, 630, 900),
 (60, 65, 45, 56, 66, 80, 80, 13, 13, 13, 13, 17, 21, 22, 48, 81, 90, 210, 330, 700, 1000),
 (65, 70, 50, 60, 72, 88, 96, 14, 14, 14, 14, 18, 22, 24, 52, 88, 100, 225, 360, 770, 1200),
 (70, 75, 55, 64, 78, 96, 112, 15, 15, 15, 15, 19, 23, 25, 56, 94, 110, 240, 390, 840, 1400);
INSERT INTO SynBelt_teeth ("MXL_BT", "XXL_BT", "XL_BT", "L_BT", "H_BT", "XH_BT", "XXH_BT", "MXL_PT", "XXL_PT", "XL_PT", "L_PT", "H_PT", "XH_PT", "XXH_PT", "MXL_DES", "XXL_DES", "XL_DES", "L_DES", "H_DES", "XH_DES", "XXH_DES") VALUES
 (75, 80, 60, 68, 84, 112, 128, 16, 16, 16, 16, 20, 24, 26, 60, 100, 120, 255, 420, 980, 1600),
 (80, 85, 65, 72, 90, 128, 144, 17, 17, 17, 17, 21, 25, 27, 64, 106, 130, 270, 450, 1120, 1800),
 (85, 90, 70, 76, 96, 144, 0, 18, 18, 18, 18, 22, 26, 28, 68, 112, 140, 285, 480, 1260, 0),
 (90, 95, 75, 80, 102, 160, 0, 19, 19, 19, 19, 24, 27, 29, 72, 119, 150, 300, 510, 1400, 0),
 (100, 100, 80, 86, 108, 176, 0, 20, 20, 20, 20, 25, 28, 30, 80, 125, 160, 322, 540, 1540, 0),
 (110, 105, 85, 92, 114, 200, 0, 21, 21, 21, 21, 26, 29, 34, 88, 131, 170, 345, 570, 1750, 0);
INSERT INTO SynBelt_teeth ("MXL_BT", "XXL_BT", "XL_BT", "L_BT", "H_BT", "XH_BT", "XXH_BT", "MXL_PT", "XXL_PT", "XL_PT", "L_PT", "H_PT", "XH_PT", "XXH_PT", "MXL_DES", "XXL_DES", "XL_DES", "L_DES", "H_DES", "XH_DES", "XXH_DES") VALUES
 (120, 110, 90, 98, 120, 0, 0, 22, 22, 22, 22, 27, 30, 40, 96, 138, 180, 368, 600, 0, 0),
 (130, 115, 95, 104, 126, 0, 0, 23, 23, 23, 24, 28, 32, 48, 104, 144, 190, 390, 630, 0, 0),
 (140, 120, 100, 112, 132, 0, 0, 24, 24, 24, 25, 30, 40, 60, 112, 150, 200, 420, 660, 0, 0),
 (150, 125, 105, 120, 140, 0, 0, 25, 25, 25, 26, 32, 48, 72, 120, 156, 210, 450, 700, 0, 0),
 (160, 130, 110, 128, 150, 0, 0, 26, 26, 26, 27, 36, 60, 90, 128, 162, 220, 480, 750, 0, 0),
 (180, 0, 115, 136, 160, 0, 0, 27, 27, 27, 28, 40, 72, 0, 144, 0, 230, 510, 800, 0, 0);
INSERT INTO SynBelt_teeth ("MXL_BT", "XXL_BT", "XL_BT", "L_BT", "H_BT", "XH_BT", "XXH_BT", "MXL_PT", "XXL_PT", "XL_PT", "L_PT", "H_PT", "XH_PT", "XXH_PT", "MXL_DES", "XXL_DES", "XL_DES", "L_DES", "H_DES", "XH_DES", "XXH_DES") VALUES
 (200, 0, 120, 144, 170, 0, 0, 28, 28, 28, 30, 44, 84, 0, 160, 0, 240, 540, 850, 0, 0),
 (220, 0, 125, 160, 180, 0, 0, 29, 29, 29, 32, 48, 96, 0, 176, 0, 250, 600, 900, 0, 0),
 (250, 0, 130, 0, 200, 0, 0, 30, 30, 30, 36, 60, 120, 0, 200, 0, 260, 0, 1000, 0, 0),
 (0, 0, 140, 0, 220, 0, 0, 32, 32, 32, 40, 72, 156, 0, 0, 0, 280, 0, 1100, 0, 0),
 (0, 0, 150, 0, 250, 0, 0, 36, 36, 36, 44, 84, 0, 0, 0, 0, 300, 0, 1250, 0, 0),
 (0, 0, 160, 0, 280, 0, 0, 40, 40, 40, 48, 96, 0, 0, 0, 0, 320, 0, 1400, 0, 0);
INSERT INTO SynBelt_teeth ("MXL_BT", "XXL_BT", "XL_BT", "L_BT", "H_BT", "XH_BT", "XXH_BT", "MXL_PT", "XXL_PT", "XL_PT", "L_PT", "H_PT", "XH_PT", "XXH_PT", "MXL_DES", "XXL_DES", "XL_DES", "L_DES", "H_DES", "XH_DES", "XXH_DES") VALUES
 (0, 0, 0, 0, 340, 0, 0, 44, 44, 42, 60, 120, 0, 0, 0, 0, 0, 0, 1700, 0, 0),
 (0, 0, 0, 0, 0, 0, 0, 48, 48, 44, 72, 156, 0, 0, 0, 0, 0, 0, 0, 0, 0),
 (0, 0, 0, 0, 0, 0, 0, 60, 60, 48, 84, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0),
 (0, 0, 0, 0, 0, 0, 0, 72, 72, 60, 96, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0),
 (0, 0, 0, 0, 0, 0, 0, 0, 0, 72, 120, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0),
 (0, 0, 0, 0, 0, 0, 0, 0, 0, 84, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0);
INSERT INTO SynBelt_teeth ("MXL_BT", "XXL_BT", "XL_BT", "L_BT", "H_BT", "XH_BT", "XXH_BT", "MXL_PT", "XXL_PT", "XL_PT", "L_PT", "H_PT", "XH_PT", "XXH_PT", "MXL_DES", "XXL_DES", "XL_DES", "L_DES", "H_DES", "XH_DES", "XXH_DES") VALUES
 (0, 0, 0, 0, 0, 0, 0, 0, 0, 96, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0),
 (0, 0, 0, 0, 0, 0, 0, 0, 0, 120, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0);
