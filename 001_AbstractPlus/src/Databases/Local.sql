-- Local.mdb: the tables and columns the program names, and the seed rows it needs to start.
-- SQLite dialect; an .mdb here is an SQLite file opened through the Jet stand-in (stubs/Jet).
-- Column types carry Jet's names (TEXT(n), MEMO, LONG, SHORT, YESNO, DATETIME, DOUBLE,
-- CURRENCY; INTEGER PRIMARY KEY AUTOINCREMENT for COUNTER) so the stand-in returns the .NET
-- types the code reads. Yes/No columns hold -1 (True) or 0 (False), as in Jet.
-- The build writes bin/Data/<name>.mdb from this script when the file is missing.

BEGIN TRANSACTION;

CREATE TABLE [DoctorQuery] (
  [DOCID] TEXT(8) COLLATE NOCASE,
  [LASTNAME] TEXT(35) COLLATE NOCASE,
  [FIRSTNAME] TEXT(25) COLLATE NOCASE,
  [ADDRESS1] TEXT(60) COLLATE NOCASE,
  [ADDRESS2] TEXT(60) COLLATE NOCASE,
  [ADDRESSNAME] TEXT(60) COLLATE NOCASE,
  [CITY] TEXT(50) COLLATE NOCASE,
  [STATE] TEXT(2) COLLATE NOCASE,
  [ZIPCODE] TEXT(9) COLLATE NOCASE,
  [PHONE] TEXT(10) COLLATE NOCASE,
  [SPECIALTY] TEXT(50) COLLATE NOCASE,
  [PRACTICE] TEXT(60) COLLATE NOCASE,
  [PATHLOC] TEXT(10) COLLATE NOCASE,
  [SUPRESSLET] YESNO NOT NULL DEFAULT 0,
  [NPICode] TEXT(10) COLLATE NOCASE
);
CREATE TRIGGER [DoctorQuery_yesno_insert] AFTER INSERT ON [DoctorQuery] BEGIN UPDATE [DoctorQuery] SET [SUPRESSLET] = CASE WHEN [SUPRESSLET] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [DoctorQuery_yesno_update] AFTER UPDATE ON [DoctorQuery] BEGIN UPDATE [DoctorQuery] SET [SUPRESSLET] = CASE WHEN [SUPRESSLET] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

CREATE TABLE [HospCodes] (
  [Value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(100) COLLATE NOCASE,
  [Etiqueta] TEXT(100) COLLATE NOCASE,
  [NPICode] TEXT(10) COLLATE NOCASE,
  [ContactName] TEXT(50) COLLATE NOCASE,
  [Phone] TEXT(10) COLLATE NOCASE
);

CREATE TABLE [tblcontrol] (
  [table_name] TEXT(50) COLLATE NOCASE,
  [sort] TEXT(50) COLLATE NOCASE
);

INSERT INTO [tblcontrol] ([table_name], [sort]) VALUES ('BehaviorTab', 'CODE');
INSERT INTO [tblcontrol] ([table_name], [sort]) VALUES ('ClassCaseTab', 'CODE');
INSERT INTO [tblcontrol] ([table_name], [sort]) VALUES ('DxConfirmTab', 'CODE');
INSERT INTO [tblcontrol] ([table_name], [sort]) VALUES ('HispanicTab', 'CODE');
INSERT INTO [tblcontrol] ([table_name], [sort]) VALUES ('LateralityTab', 'CODE');
INSERT INTO [tblcontrol] ([table_name], [sort]) VALUES ('MaritalTab', 'CODE');
INSERT INTO [tblcontrol] ([table_name], [sort]) VALUES ('RaceTab', 'CODE');
INSERT INTO [tblcontrol] ([table_name], [sort]) VALUES ('SexTab', 'CODE');
INSERT INTO [tblcontrol] ([table_name], [sort]) VALUES ('VitalStatusTab', 'CODE');

COMMIT;
