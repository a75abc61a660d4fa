-- Materials of the column calculator (012 Column, frmMaterial): Material_ID is the position of
-- the material in the list of Columns.drx (ids 98-127; 0 is typed in by hand). Yield strength and
-- modulus of elasticity in MPa, specific mass in kg/m3.
CREATE TABLE Columns_Material (Material_ID INTEGER PRIMARY KEY, YieldStrength REAL NOT NULL,
 ModulusOfElasticity REAL NOT NULL, PoissonRatio REAL NOT NULL, SpecificMass REAL NOT NULL);
INSERT INTO Columns_Material (Material_ID, YieldStrength, ModulusOfElasticity, PoissonRatio, SpecificMass) VALUES
 (1, 235, 210000, 0.3, 7850),
 (2, 275, 210000, 0.3, 7850),
 (3, 355, 210000, 0.3, 7850),
 (4, 240, 69000, 0.33, 2700),
 (5, 130, 110000, 0.26, 7200),
 (6, 215, 193000, 0.29, 8000);
