-- Materials of the shaft and beam calculators (012 Shaft and Beam, frmMaterial): Material_ID is
-- the position of the material in the calculator's list (0 is typed in by hand). The dialogs read
-- the columns by position: 2 modulus of elasticity and 3 modulus of rigidity (MPa), 5 specific
-- mass (kg/m3).
CREATE TABLE Shafts_Material (Material_ID INTEGER PRIMARY KEY, Name TEXT NOT NULL,
 ModulusOfElasticity REAL NOT NULL, ModulusOfRigidity REAL NOT NULL, PoissonRatio REAL NOT NULL,
 SpecificMass REAL NOT NULL);
INSERT INTO Shafts_Material (Material_ID, Name, ModulusOfElasticity, ModulusOfRigidity, PoissonRatio, SpecificMass) VALUES
 (1, 'Structural steel S235', 210000, 81000, 0.3, 7850),
 (2, 'Structural steel S355', 210000, 81000, 0.3, 7850),
 (3, 'Carbon steel C45', 210000, 81000, 0.3, 7850),
 (4, 'Alloy steel 42CrMo4', 210000, 81000, 0.3, 7850),
 (5, 'Stainless steel 304', 193000, 74000, 0.29, 8000),
 (6, 'Grey cast iron', 110000, 44000, 0.26, 7200),
 (7, 'Nodular cast iron', 169000, 65000, 0.28, 7100),
 (8, 'Aluminium alloy 6061-T6', 69000, 26000, 0.33, 2700),
 (9, 'Brass', 100000, 37000, 0.34, 8500),
 (10, 'Bronze', 110000, 41000, 0.34, 8800),
 (11, 'Titanium alloy Ti-6Al-4V', 114000, 44000, 0.34, 4430);
