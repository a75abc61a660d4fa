-- Cams_Material2: the materials of the cam calculator's material dialog (ID = position in its list;
-- 0 is the user's own material and has no row): modulus of elasticity E (MPa) and Poisson's ratio Nu.
CREATE TABLE Cams_Material2 (ID INTEGER PRIMARY KEY, Name TEXT NOT NULL, E REAL NOT NULL, Nu REAL NOT NULL);
INSERT INTO Cams_Material2 (ID, Name, E, Nu) VALUES
 (1,'Carbon steel',205000,0.3),
 (2,'Alloy steel, hardened',210000,0.3),
 (3,'Grey cast iron',110000,0.26),
 (4,'Nodular cast iron',169000,0.275),
 (5,'Stainless steel',193000,0.29),
 (6,'Tin bronze',110000,0.34),
 (7,'Aluminium alloy',71000,0.33),
 (8,'Polyamide',2800,0.39);
