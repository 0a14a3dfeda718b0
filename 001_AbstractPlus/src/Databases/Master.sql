-- Master.mdb: the tables and columns the program names, and the seed rows it needs to start.
-- SQLite dialect; an .mdb here is an SQLite file opened through the Jet stand-in (stubs/Jet).
-- Column types carry Jet's names (TEXT(n), MEMO, LONG, SHORT, YESNO, DATETIME, DOUBLE,
-- CURRENCY; INTEGER PRIMARY KEY AUTOINCREMENT for COUNTER) so the stand-in returns the .NET
-- types the code reads. Yes/No columns hold -1 (True) or 0 (False), as in Jet.
-- The build writes bin/Data/<name>.mdb from this script when the file is missing.

BEGIN TRANSACTION;

CREATE TABLE [Database_Version] (
  [NorthConVersion] TEXT(20) COLLATE NOCASE,
  [CSVersion] TEXT(20) COLLATE NOCASE,
  [EDITS_Version] TEXT(20) COLLATE NOCASE,
  [DBVersion] TEXT(20) COLLATE NOCASE
);

INSERT INTO [Database_Version] ([NorthConVersion], [CSVersion], [EDITS_Version], [DBVersion]) VALUES ('2.1', '020550', '21D', '21.0');

CREATE TABLE [ExtractFields] (
  [ExtractID] LONG,
  [Field] LONG,
  [ExtractName] TEXT(50) COLLATE NOCASE,
  [seq] LONG
);

CREATE TABLE [HelpFile] (
  [ContextSensitiveHelp] TEXT(255) COLLATE NOCASE,
  [LocalDataDictionary] TEXT(255) COLLATE NOCASE,
  [MainHelp] TEXT(255) COLLATE NOCASE,
  [NAACCRDataDictionary] TEXT(255) COLLATE NOCASE,
  [ReportHelp] TEXT(255) COLLATE NOCASE
);

INSERT INTO [HelpFile] ([ContextSensitiveHelp], [LocalDataDictionary], [MainHelp], [NAACCRDataDictionary], [ReportHelp]) VALUES ('AbstractPlus.chm', 'DataDictionary.chm', 'AbstractPlus.chm', 'NAACCR_DataDictionary.pdf', 'Reports.chm');

CREATE TABLE [AutoupdateSource] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [UpdateCheckURL] TEXT(255) COLLATE NOCASE
);

INSERT INTO [AutoupdateSource] ([UpdateCheckURL]) VALUES ('http://127.0.0.1:8765/AvailableUpdateInfo.xml');

CREATE TABLE [NAACCR Versions] (
  [VersionID] TEXT(10) COLLATE NOCASE,
  [ColVersionID] LONG,
  [LenAbstract] LONG,
  [LenConfidential] LONG,
  [LenIncidence] LONG
);

INSERT INTO [NAACCR Versions] ([VersionID], [ColVersionID], [LenAbstract], [LenConfidential], [LenIncidence]) VALUES ('180', 17, 24194, 6154, 4048);
INSERT INTO [NAACCR Versions] ([VersionID], [ColVersionID], [LenAbstract], [LenConfidential], [LenIncidence]) VALUES ('210', 17, 24194, 6154, 4048);

CREATE TABLE [FieldMessages] (
  [MsgID] LONG,
  [NAACCR_ITEM_NO] LONG,
  [Message] MEMO COLLATE NOCASE
);

INSERT INTO [FieldMessages] ([MsgID], [NAACCR_ITEM_NO], [Message]) VALUES (1, 390, 'Date of Diagnosis: the date of the first diagnosis of this cancer, as YYYYMMDD.');
INSERT INTO [FieldMessages] ([MsgID], [NAACCR_ITEM_NO], [Message]) VALUES (2, 400, 'Primary Site: the ICD-O-3 topography code of the site of origin.');
INSERT INTO [FieldMessages] ([MsgID], [NAACCR_ITEM_NO], [Message]) VALUES (3, 522, 'Histologic Type ICD-O-3: the four-digit morphology code of the tumor.');

CREATE TABLE [CountyTab] (
  [CountyState] TEXT(2) COLLATE NOCASE,
  [CountyNum] TEXT(3) COLLATE NOCASE,
  [CountyName] TEXT(50) COLLATE NOCASE
);

INSERT INTO [CountyTab] ([CountyState], [CountyNum], [CountyName]) VALUES ('NY', '001', 'Albany');
INSERT INTO [CountyTab] ([CountyState], [CountyNum], [CountyName]) VALUES ('NY', '005', 'Bronx');
INSERT INTO [CountyTab] ([CountyState], [CountyNum], [CountyName]) VALUES ('NY', '047', 'Kings');
INSERT INTO [CountyTab] ([CountyState], [CountyNum], [CountyName]) VALUES ('NY', '061', 'New York');
INSERT INTO [CountyTab] ([CountyState], [CountyNum], [CountyName]) VALUES ('CA', '037', 'Los Angeles');

CREATE TABLE [RPSites] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [RPSites_yesno_insert] AFTER INSERT ON [RPSites] BEGIN UPDATE [RPSites] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [RPSites_yesno_update] AFTER UPDATE ON [RPSites] BEGIN UPDATE [RPSites] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [RPSites] ([value], [Label], [preferred]) VALUES ('C180', 'Cecum', -1);
INSERT INTO [RPSites] ([value], [Label], [preferred]) VALUES ('C341', 'Upper lobe, lung', -1);
INSERT INTO [RPSites] ([value], [Label], [preferred]) VALUES ('C500', 'Nipple', -1);
INSERT INTO [RPSites] ([value], [Label], [preferred]) VALUES ('C504', 'Upper-outer quadrant of breast', -1);
INSERT INTO [RPSites] ([value], [Label], [preferred]) VALUES ('C619', 'Prostate gland', -1);

CREATE TABLE [Histology2] (
  [id] INTEGER PRIMARY KEY AUTOINCREMENT,
  [value] TEXT(4) COLLATE NOCASE,
  [strHistologyBehaviour] TEXT(1) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [Histology2_yesno_insert] AFTER INSERT ON [Histology2] BEGIN UPDATE [Histology2] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [Histology2_yesno_update] AFTER UPDATE ON [Histology2] BEGIN UPDATE [Histology2] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [Histology2] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8000', '3', 'Neoplasm, malignant', -1);
INSERT INTO [Histology2] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8140', '2', 'Adenocarcinoma in situ', -1);
INSERT INTO [Histology2] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8140', '3', 'Adenocarcinoma, NOS', -1);
INSERT INTO [Histology2] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8500', '2', 'Intraductal carcinoma, noninfiltrating, NOS', -1);
INSERT INTO [Histology2] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8500', '3', 'Infiltrating duct carcinoma', -1);

CREATE TABLE [Histology3] (
  [id] INTEGER PRIMARY KEY AUTOINCREMENT,
  [value] TEXT(4) COLLATE NOCASE,
  [strHistologyBehaviour] TEXT(1) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [Histology3_yesno_insert] AFTER INSERT ON [Histology3] BEGIN UPDATE [Histology3] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [Histology3_yesno_update] AFTER UPDATE ON [Histology3] BEGIN UPDATE [Histology3] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [Histology3] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8000', '3', 'Neoplasm, malignant', -1);
INSERT INTO [Histology3] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8070', '3', 'Squamous cell carcinoma, NOS', -1);
INSERT INTO [Histology3] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8140', '2', 'Adenocarcinoma in situ, NOS', -1);
INSERT INTO [Histology3] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8140', '3', 'Adenocarcinoma, NOS', -1);
INSERT INTO [Histology3] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8500', '2', 'Ductal carcinoma in situ, NOS', -1);
INSERT INTO [Histology3] ([value], [strHistologyBehaviour], [Label], [preferred]) VALUES ('8500', '3', 'Infiltrating duct carcinoma, NOS', -1);

CREATE TABLE [SexTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [SexTab_yesno_insert] AFTER INSERT ON [SexTab] BEGIN UPDATE [SexTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [SexTab_yesno_update] AFTER UPDATE ON [SexTab] BEGIN UPDATE [SexTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [SexTab] ([value], [Label], [preferred]) VALUES ('1', 'Male', -1);
INSERT INTO [SexTab] ([value], [Label], [preferred]) VALUES ('2', 'Female', -1);
INSERT INTO [SexTab] ([value], [Label], [preferred]) VALUES ('3', 'Other (intersex, disorders of sexual development/DSD)', -1);
INSERT INTO [SexTab] ([value], [Label], [preferred]) VALUES ('4', 'Transsexual, NOS', -1);
INSERT INTO [SexTab] ([value], [Label], [preferred]) VALUES ('9', 'Not stated/Unknown', -1);

CREATE TABLE [MaritalTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [MaritalTab_yesno_insert] AFTER INSERT ON [MaritalTab] BEGIN UPDATE [MaritalTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [MaritalTab_yesno_update] AFTER UPDATE ON [MaritalTab] BEGIN UPDATE [MaritalTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [MaritalTab] ([value], [Label], [preferred]) VALUES ('1', 'Single (never married)', -1);
INSERT INTO [MaritalTab] ([value], [Label], [preferred]) VALUES ('2', 'Married', -1);
INSERT INTO [MaritalTab] ([value], [Label], [preferred]) VALUES ('3', 'Separated', -1);
INSERT INTO [MaritalTab] ([value], [Label], [preferred]) VALUES ('4', 'Divorced', -1);
INSERT INTO [MaritalTab] ([value], [Label], [preferred]) VALUES ('5', 'Widowed', -1);
INSERT INTO [MaritalTab] ([value], [Label], [preferred]) VALUES ('9', 'Unknown', -1);

CREATE TABLE [RaceTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [RaceTab_yesno_insert] AFTER INSERT ON [RaceTab] BEGIN UPDATE [RaceTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [RaceTab_yesno_update] AFTER UPDATE ON [RaceTab] BEGIN UPDATE [RaceTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [RaceTab] ([value], [Label], [preferred]) VALUES ('01', 'White', -1);
INSERT INTO [RaceTab] ([value], [Label], [preferred]) VALUES ('02', 'Black', -1);
INSERT INTO [RaceTab] ([value], [Label], [preferred]) VALUES ('03', 'American Indian, Aleutian, or Eskimo', -1);
INSERT INTO [RaceTab] ([value], [Label], [preferred]) VALUES ('04', 'Chinese', -1);
INSERT INTO [RaceTab] ([value], [Label], [preferred]) VALUES ('99', 'Unknown', -1);

CREATE TABLE [HispanicTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [HispanicTab_yesno_insert] AFTER INSERT ON [HispanicTab] BEGIN UPDATE [HispanicTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [HispanicTab_yesno_update] AFTER UPDATE ON [HispanicTab] BEGIN UPDATE [HispanicTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [HispanicTab] ([value], [Label], [preferred]) VALUES ('0', 'Non-Spanish; non-Hispanic', -1);
INSERT INTO [HispanicTab] ([value], [Label], [preferred]) VALUES ('1', 'Mexican', -1);
INSERT INTO [HispanicTab] ([value], [Label], [preferred]) VALUES ('2', 'Puerto Rican', -1);
INSERT INTO [HispanicTab] ([value], [Label], [preferred]) VALUES ('3', 'Cuban', -1);
INSERT INTO [HispanicTab] ([value], [Label], [preferred]) VALUES ('9', 'Unknown whether Spanish or not', -1);

CREATE TABLE [LateralityTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [LateralityTab_yesno_insert] AFTER INSERT ON [LateralityTab] BEGIN UPDATE [LateralityTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [LateralityTab_yesno_update] AFTER UPDATE ON [LateralityTab] BEGIN UPDATE [LateralityTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [LateralityTab] ([value], [Label], [preferred]) VALUES ('0', 'Not a paired site', -1);
INSERT INTO [LateralityTab] ([value], [Label], [preferred]) VALUES ('1', 'Right: origin of primary', -1);
INSERT INTO [LateralityTab] ([value], [Label], [preferred]) VALUES ('2', 'Left: origin of primary', -1);
INSERT INTO [LateralityTab] ([value], [Label], [preferred]) VALUES ('9', 'Paired site, but no information concerning laterality', -1);

CREATE TABLE [BehaviorTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [BehaviorTab_yesno_insert] AFTER INSERT ON [BehaviorTab] BEGIN UPDATE [BehaviorTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [BehaviorTab_yesno_update] AFTER UPDATE ON [BehaviorTab] BEGIN UPDATE [BehaviorTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [BehaviorTab] ([value], [Label], [preferred]) VALUES ('0', 'Benign', -1);
INSERT INTO [BehaviorTab] ([value], [Label], [preferred]) VALUES ('1', 'Uncertain whether benign or malignant', -1);
INSERT INTO [BehaviorTab] ([value], [Label], [preferred]) VALUES ('2', 'Carcinoma in situ', -1);
INSERT INTO [BehaviorTab] ([value], [Label], [preferred]) VALUES ('3', 'Malignant, primary site', -1);

CREATE TABLE [DxConfirmTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [DxConfirmTab_yesno_insert] AFTER INSERT ON [DxConfirmTab] BEGIN UPDATE [DxConfirmTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [DxConfirmTab_yesno_update] AFTER UPDATE ON [DxConfirmTab] BEGIN UPDATE [DxConfirmTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [DxConfirmTab] ([value], [Label], [preferred]) VALUES ('1', 'Positive histology', -1);
INSERT INTO [DxConfirmTab] ([value], [Label], [preferred]) VALUES ('2', 'Positive cytology', -1);
INSERT INTO [DxConfirmTab] ([value], [Label], [preferred]) VALUES ('8', 'Clinical diagnosis only', -1);
INSERT INTO [DxConfirmTab] ([value], [Label], [preferred]) VALUES ('9', 'Unknown whether microscopically confirmed', -1);

CREATE TABLE [VitalStatusTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [VitalStatusTab_yesno_insert] AFTER INSERT ON [VitalStatusTab] BEGIN UPDATE [VitalStatusTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [VitalStatusTab_yesno_update] AFTER UPDATE ON [VitalStatusTab] BEGIN UPDATE [VitalStatusTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [VitalStatusTab] ([value], [Label], [preferred]) VALUES ('0', 'Dead', -1);
INSERT INTO [VitalStatusTab] ([value], [Label], [preferred]) VALUES ('1', 'Alive', -1);

CREATE TABLE [ClassCaseTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [ClassCaseTab_yesno_insert] AFTER INSERT ON [ClassCaseTab] BEGIN UPDATE [ClassCaseTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [ClassCaseTab_yesno_update] AFTER UPDATE ON [ClassCaseTab] BEGIN UPDATE [ClassCaseTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [ClassCaseTab] ([value], [Label], [preferred]) VALUES ('00', 'Initial diagnosis at reporting facility AND all treatment or a decision not to treat was done elsewhere', -1);
INSERT INTO [ClassCaseTab] ([value], [Label], [preferred]) VALUES ('10', 'Initial diagnosis at the reporting facility or in a staff physician office AND part or all of first course treatment', -1);
INSERT INTO [ClassCaseTab] ([value], [Label], [preferred]) VALUES ('14', 'Initial diagnosis at the reporting facility AND all first course treatment', -1);
INSERT INTO [ClassCaseTab] ([value], [Label], [preferred]) VALUES ('99', 'Nonanalytic case of unknown relationship to facility', -1);

CREATE TABLE [Place_BirthTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [Place_BirthTab_yesno_insert] AFTER INSERT ON [Place_BirthTab] BEGIN UPDATE [Place_BirthTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [Place_BirthTab_yesno_update] AFTER UPDATE ON [Place_BirthTab] BEGIN UPDATE [Place_BirthTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [Place_BirthTab] ([value], [Label], [preferred]) VALUES ('USA', 'United States', -1);
INSERT INTO [Place_BirthTab] ([value], [Label], [preferred]) VALUES ('CAN', 'Canada', -1);
INSERT INTO [Place_BirthTab] ([value], [Label], [preferred]) VALUES ('MEX', 'Mexico', -1);
INSERT INTO [Place_BirthTab] ([value], [Label], [preferred]) VALUES ('ZZU', 'Unknown', -1);

CREATE TABLE [Place_DeathTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [Place_DeathTab_yesno_insert] AFTER INSERT ON [Place_DeathTab] BEGIN UPDATE [Place_DeathTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [Place_DeathTab_yesno_update] AFTER UPDATE ON [Place_DeathTab] BEGIN UPDATE [Place_DeathTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [Place_DeathTab] ([value], [Label], [preferred]) VALUES ('USA', 'United States', -1);
INSERT INTO [Place_DeathTab] ([value], [Label], [preferred]) VALUES ('CAN', 'Canada', -1);
INSERT INTO [Place_DeathTab] ([value], [Label], [preferred]) VALUES ('MEX', 'Mexico', -1);
INSERT INTO [Place_DeathTab] ([value], [Label], [preferred]) VALUES ('ZZU', 'Unknown', -1);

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

CREATE TABLE [CaseSource] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(100) COLLATE NOCASE
);

INSERT INTO [CaseSource] ([value], [Label]) VALUES ('PATH', 'Pathology reports');
INSERT INTO [CaseSource] ([value], [Label]) VALUES ('DIS', 'Disease index');
INSERT INTO [CaseSource] ([value], [Label]) VALUES ('RAD', 'Radiation oncology log');

CREATE TABLE [Derived_Field] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Derived_Fields] TEXT(10) COLLATE NOCASE,
  [Derived_Type] TEXT(20) COLLATE NOCASE
);

INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3650', 'NPCR');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3655', 'NPCR');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('2940', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('2950', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('2960', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('2970', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('2980', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('2990', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3000', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3010', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3020', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3030', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3040', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3050', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3400', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3402', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3410', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3412', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3420', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3422', 'CS');
INSERT INTO [Derived_Field] ([Derived_Fields], [Derived_Type]) VALUES ('3430', 'CS');

CREATE TABLE [DataItemCopyMap] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [NAACCRItemNumber1] LONG,
  [NAACCRItemNumber2] LONG
);

INSERT INTO [DataItemCopyMap] ([NAACCRItemNumber1], [NAACCRItemNumber2]) VALUES (670, 1290);

CREATE TABLE [datamove] (
  [naaccr_item_no] LONG,
  [FieldStart] LONG,
  [FieldStop] LONG
);

CREATE TABLE [SurgeryText] (
  [TableName] TEXT(50) COLLATE NOCASE,
  [TextType] TEXT(20) COLLATE NOCASE,
  [TextValue] MEMO COLLATE NOCASE,
  [Seq] LONG
);

CREATE TABLE [NeoadjuvantText] (
  [TableName] TEXT(50) COLLATE NOCASE,
  [TextType] TEXT(20) COLLATE NOCASE,
  [TextValue] MEMO COLLATE NOCASE,
  [Seq] LONG
);

CREATE TABLE [SurgeryLookup] (
  [TableName] TEXT(50) COLLATE NOCASE,
  [Code] TEXT(10) COLLATE NOCASE,
  [Description] TEXT(255) COLLATE NOCASE,
  [Seq] LONG
);
INSERT INTO [SurgeryText] ([TableName], [TextType], [TextValue], [Seq]) VALUES ('Surgery_BREAST', 'Title', 'Surgery of Primary Site: Breast (C500-C509)', 1);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '00', 'None; no surgery of primary site; autopsy only', 1);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '19', 'Local tumor destruction, NOS', 2);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '20', 'Partial mastectomy, NOS; less than total mastectomy, NOS', 3);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '30', 'Subcutaneous mastectomy', 4);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '40', 'Total (simple) mastectomy, NOS', 5);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '50', 'Modified radical mastectomy', 6);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '60', 'Radical mastectomy, NOS', 7);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '70', 'Extended radical mastectomy', 8);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '80', 'Mastectomy, NOS', 9);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '90', 'Surgery, NOS', 10);
INSERT INTO [SurgeryLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('Surgery_BREAST', '99', 'Unknown if surgery performed; death certificate only', 11);

CREATE TABLE [NeoadjuvantLookup] (
  [TableName] TEXT(50) COLLATE NOCASE,
  [Code] TEXT(10) COLLATE NOCASE,
  [Description] TEXT(255) COLLATE NOCASE,
  [Seq] LONG
);
INSERT INTO [NeoadjuvantText] ([TableName], [TextType], [TextValue], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', 'Title', 'Neoadjuvant Therapy--Treatment Effect: Breast', 1);
INSERT INTO [NeoadjuvantText] ([TableName], [TextType], [TextValue], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', 'Note', 'Code the effect of neoadjuvant therapy as documented in the pathology report of the surgical resection.', 1);
INSERT INTO [NeoadjuvantLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', '0', 'No neoadjuvant therapy', 1);
INSERT INTO [NeoadjuvantLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', '1', 'Complete pathologic response (ypT0/ypTis ypN0)', 2);
INSERT INTO [NeoadjuvantLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', '2', 'Partial response', 3);
INSERT INTO [NeoadjuvantLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', '3', 'No response or progressive disease', 4);
INSERT INTO [NeoadjuvantLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', '4', 'Response to treatment, not documented as complete or partial', 5);
INSERT INTO [NeoadjuvantLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', '6', 'Neoadjuvant therapy completed and surgical resection performed, response to treatment not known', 6);
INSERT INTO [NeoadjuvantLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', '7', 'Neoadjuvant therapy completed, planned surgical resection not performed', 7);
INSERT INTO [NeoadjuvantLookup] ([TableName], [Code], [Description], [Seq]) VALUES ('neoadjuvTherapyRxEffect_Breast', '9', 'Unknown if neoadjuvant therapy given; not documented', 8);

CREATE TABLE [PARRISHTab] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(255) COLLATE NOCASE,
  [preferred] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [PARRISHTab_yesno_insert] AFTER INSERT ON [PARRISHTab] BEGIN UPDATE [PARRISHTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [PARRISHTab_yesno_update] AFTER UPDATE ON [PARRISHTab] BEGIN UPDATE [PARRISHTab] SET [preferred] = CASE WHEN [preferred] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

CREATE TABLE [Naaccrrecvertab] (
  [Value] TEXT(3) COLLATE NOCASE,
  [Label] TEXT(50) COLLATE NOCASE
);

INSERT INTO [Naaccrrecvertab] ([Value], [Label]) VALUES ('210', 'NAACCR version 21');
INSERT INTO [Naaccrrecvertab] ([Value], [Label]) VALUES ('180', 'NAACCR version 18');

COMMIT;
