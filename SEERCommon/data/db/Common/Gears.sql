-- Gear tables of the SEER engine (019): the same in every standard.
-- GearModules: the standard modules (mm), series I of ISO 54 / DIN 780, read by the spur gear
-- calculation in ascending order (select Module_1 from GearModules where Module_1 >= ...).
CREATE TABLE GearModules (ID INTEGER PRIMARY KEY, Module_1 REAL NOT NULL);
INSERT INTO GearModules (Module_1) VALUES
 (0.05),(0.06),(0.08),(0.1),(0.12),(0.15),(0.2),(0.25),(0.3),(0.4),(0.5),(0.6),(0.7),(0.8),(0.9),
 (1),(1.25),(1.5),(2),(2.5),(3),(4),(5),(6),(8),(10),(12),(16),(20),(25),(32),(40),(50);
-- BevelGears: the standard outer transverse modules (mm) offered for bevel gears, the same
-- series I (select TanModule from BevelGears where TanModule >= 0.5 ...).
CREATE TABLE BevelGears (ID INTEGER PRIMARY KEY, TanModule REAL NOT NULL);
INSERT INTO BevelGears (TanModule) VALUES
 (0.5),(0.6),(0.7),(0.8),(0.9),(1),(1.25),(1.5),(2),(2.5),(3),(4),(5),(6),(8),(10),(12),(16),
 (20),(25),(32),(40),(50);
