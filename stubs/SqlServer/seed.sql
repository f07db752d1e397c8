-- Seed of the SQL Server stand-in: the tables the project's SQL names, with a few rows.
CREATE TABLE DBS (ID TEXT PRIMARY KEY, FirstName TEXT, MiddleName TEXT, Surname TEXT, EnableRecord INTEGER, DBSImage TEXT);
CREATE TABLE ScanInfo (ScanID TEXT PRIMARY KEY, SystemID TEXT, ScanType TEXT);
CREATE TABLE DoorSolutionUser (DoorSolutionUserId INTEGER, NorletraUserId TEXT);
CREATE TABLE PaxtonUserIDs (NorletraUserId TEXT, PaxtonUserId TEXT);
CREATE TABLE DoorAccessControlUser (DoorAccessControlUserId INTEGER, InventryUserId TEXT);
CREATE TABLE DoorAccessUserAssociation (ID TEXT PRIMARY KEY, DoorAccessId INTEGER, UserId TEXT, DoorType TEXT, UserType TEXT, StartDate TEXT);

INSERT INTO DBS VALUES ('6f1e2d3c-0001-4a5b-8c9d-000000004023', 'Sam', NULL, 'Tester', 1, NULL);
INSERT INTO DBS VALUES ('6f1e2d3c-0002-4a5b-8c9d-000000000002', 'Pat', 'Lee', 'Newcomer', 1, NULL);
INSERT INTO DBS VALUES ('6f1e2d3c-0003-4a5b-8c9d-000000004086', 'Jo', 'Ann', 'Bloggs', 1, NULL);
INSERT INTO DBS VALUES ('6f1e2d3c-0004-4a5b-8c9d-000000005120', 'Lee', NULL, 'Former', 0, NULL);
INSERT INTO DBS VALUES ('6f1e2d3c-0005-4a5b-8c9d-000000000005', 'Alex', NULL, 'Noscan', 1, NULL);

INSERT INTO ScanInfo VALUES ('base111122', '6f1e2d3c-0001-4a5b-8c9d-000000004023', 'Card');
INSERT INTO ScanInfo VALUES ('base111155', '6f1e2d3c-0002-4a5b-8c9d-000000000002', 'Card');
INSERT INTO ScanInfo VALUES ('base111133', '6f1e2d3c-0003-4a5b-8c9d-000000004086', 'Card');
INSERT INTO ScanInfo VALUES ('base111144', '6f1e2d3c-0004-4a5b-8c9d-000000005120', 'Card');

INSERT INTO DoorSolutionUser VALUES (4023, '6f1e2d3c-0001-4a5b-8c9d-000000004023');
INSERT INTO DoorSolutionUser VALUES (4086, '6f1e2d3c-0003-4a5b-8c9d-000000004086');
INSERT INTO DoorSolutionUser VALUES (5120, '6f1e2d3c-0004-4a5b-8c9d-000000005120');

INSERT INTO PaxtonUserIDs VALUES ('6f1e2d3c-0001-4a5b-8c9d-000000004023', '4023');
INSERT INTO PaxtonUserIDs VALUES ('6f1e2d3c-0003-4a5b-8c9d-000000004086', '4086');

INSERT INTO DoorAccessControlUser VALUES (4023, '6f1e2d3c-0001-4a5b-8c9d-000000004023');

INSERT INTO DoorAccessUserAssociation VALUES ('0d1c2b3a-4958-4a6b-9c8d-7e6f5a4b3c2d', 4086, '6f1e2d3c-0003-4a5b-8c9d-000000004086', 'Paxton_Net2', 'S', '19000101');
