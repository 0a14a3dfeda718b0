-- Audit.mdb: the tables and columns the program names, and the seed rows it needs to start.
-- SQLite dialect; an .mdb here is an SQLite file opened through the Jet stand-in (stubs/Jet).
-- Column types carry Jet's names (TEXT(n), MEMO, LONG, SHORT, YESNO, DATETIME, DOUBLE,
-- CURRENCY; INTEGER PRIMARY KEY AUTOINCREMENT for COUNTER) so the stand-in returns the .NET
-- types the code reads. Yes/No columns hold -1 (True) or 0 (False), as in Jet.
-- The build writes bin/Data/<name>.mdb from this script when the file is missing.

BEGIN TRANSACTION;

CREATE TABLE [Preferences] (
  [displayid] LONG,
  [DisplayType] LONG,
  [apdefault] YESNO NOT NULL DEFAULT 0,
  [ppdefault] YESNO NOT NULL DEFAULT 0,
  [DisplayName] TEXT(50) COLLATE NOCASE,
  [desc] TEXT(255) COLLATE NOCASE,
  [cscalculation] LONG,
  [editsetname] TEXT(100) COLLATE NOCASE,
  [runmulti] YESNO NOT NULL DEFAULT 0,
  [runonmove] YESNO NOT NULL DEFAULT 0,
  [runonopen] YESNO NOT NULL DEFAULT 0,
  [runonsave] YESNO NOT NULL DEFAULT 0,
  [runsingle] YESNO NOT NULL DEFAULT 0,
  [skipempty] YESNO NOT NULL DEFAULT 0,
  [skipfail] YESNO NOT NULL DEFAULT 0,
  [suppresswarn] YESNO NOT NULL DEFAULT 0,
  [SuppressInit] YESNO NOT NULL DEFAULT 0,
  [BlindAudit] YESNO NOT NULL DEFAULT 0,
  [BlindAuditText] YESNO NOT NULL DEFAULT 0,
  [StagingLibrary] YESNO NOT NULL DEFAULT 0,
  PRIMARY KEY ([displayid])
);
CREATE TRIGGER [Preferences_yesno_insert] AFTER INSERT ON [Preferences] BEGIN UPDATE [Preferences] SET [apdefault] = CASE WHEN [apdefault] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [ppdefault] = CASE WHEN [ppdefault] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runmulti] = CASE WHEN [runmulti] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonmove] = CASE WHEN [runonmove] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonopen] = CASE WHEN [runonopen] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonsave] = CASE WHEN [runonsave] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runsingle] = CASE WHEN [runsingle] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [skipempty] = CASE WHEN [skipempty] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [skipfail] = CASE WHEN [skipfail] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [suppresswarn] = CASE WHEN [suppresswarn] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SuppressInit] = CASE WHEN [SuppressInit] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [BlindAudit] = CASE WHEN [BlindAudit] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [BlindAuditText] = CASE WHEN [BlindAuditText] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [StagingLibrary] = CASE WHEN [StagingLibrary] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [Preferences_yesno_update] AFTER UPDATE ON [Preferences] BEGIN UPDATE [Preferences] SET [apdefault] = CASE WHEN [apdefault] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [ppdefault] = CASE WHEN [ppdefault] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runmulti] = CASE WHEN [runmulti] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonmove] = CASE WHEN [runonmove] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonopen] = CASE WHEN [runonopen] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonsave] = CASE WHEN [runonsave] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runsingle] = CASE WHEN [runsingle] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [skipempty] = CASE WHEN [skipempty] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [skipfail] = CASE WHEN [skipfail] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [suppresswarn] = CASE WHEN [suppresswarn] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SuppressInit] = CASE WHEN [SuppressInit] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [BlindAudit] = CASE WHEN [BlindAudit] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [BlindAuditText] = CASE WHEN [BlindAuditText] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [StagingLibrary] = CASE WHEN [StagingLibrary] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [Preferences] ([displayid], [DisplayType], [apdefault], [ppdefault], [DisplayName], [desc], [cscalculation], [editsetname], [runmulti], [runonmove], [runonopen], [runonsave], [runsingle], [skipempty], [skipfail], [suppresswarn], [SuppressInit], [BlindAudit], [BlindAuditText], [StagingLibrary]) VALUES (2, 2, -1, 0, 'Standard Audit', 'Reabstracting and recoding audits', 2, 'Hospital Reporting', 0, 0, -1, -1, 0, 0, -1, 0, 0, 0, 0, -1);

CREATE TABLE [DisplayFields] (
  [DisplayID] LONG,
  [NAACCR_Item_No] LONG,
  [FieldSequence] LONG,
  [Protected] YESNO NOT NULL DEFAULT 0,
  [DefaultVal] TEXT(100) COLLATE NOCASE,
  [Invisible] YESNO NOT NULL DEFAULT 0,
  [SectionName] TEXT(50) COLLATE NOCASE,
  [DisplayLabel] TEXT(100) COLLATE NOCASE,
  [AuditField] YESNO NOT NULL DEFAULT 0,
  [AuditComments] YESNO NOT NULL DEFAULT 0,
  [AuditDiscrepancy] YESNO NOT NULL DEFAULT 0,
  PRIMARY KEY ([DisplayID], [NAACCR_Item_No])
);
CREATE TRIGGER [DisplayFields_yesno_insert] AFTER INSERT ON [DisplayFields] BEGIN UPDATE [DisplayFields] SET [Protected] = CASE WHEN [Protected] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [Invisible] = CASE WHEN [Invisible] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [AuditField] = CASE WHEN [AuditField] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [AuditComments] = CASE WHEN [AuditComments] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [AuditDiscrepancy] = CASE WHEN [AuditDiscrepancy] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [DisplayFields_yesno_update] AFTER UPDATE ON [DisplayFields] BEGIN UPDATE [DisplayFields] SET [Protected] = CASE WHEN [Protected] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [Invisible] = CASE WHEN [Invisible] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [AuditField] = CASE WHEN [AuditField] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [AuditComments] = CASE WHEN [AuditComments] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [AuditDiscrepancy] = CASE WHEN [AuditDiscrepancy] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2230, 1, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2240, 2, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2300, 3, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2320, 4, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 220, 5, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 240, 6, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 230, 7, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 160, 8, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 190, 9, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 150, 10, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 70, 11, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 80, 12, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 100, 13, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 90, 14, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 102, 15, 0, NULL, 0, 'Demographics', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 390, 16, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 400, 17, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 410, 18, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 522, 19, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 523, 20, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 440, 21, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 490, 22, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 380, 23, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 560, 24, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 550, 25, 0, NULL, 0, 'Cancer Identification', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3800, 26, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3926, 27, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3927, 28, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 995, 29, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1001, 30, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1002, 31, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1003, 32, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1004, 33, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1011, 34, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1012, 35, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1013, 36, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1014, 37, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3843, 38, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3844, 39, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 764, 40, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 772, 41, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 774, 42, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 776, 43, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 820, 44, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 830, 45, 0, NULL, 0, 'Stage', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3827, 46, 0, NULL, 0, 'SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3915, 47, 0, NULL, 0, 'SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3855, 48, 0, NULL, 0, 'SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3882, 49, 0, NULL, 0, 'SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3922, 50, 0, NULL, 0, 'SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3937, 51, 0, NULL, 0, 'SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3939, 52, 0, NULL, 0, 'SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 3829, 53, 0, NULL, 0, 'SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1200, 54, 0, NULL, 0, 'Treatment', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1290, 55, 0, NULL, 0, 'Treatment', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1220, 56, 0, NULL, 0, 'Treatment', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1390, 57, 0, NULL, 0, 'Treatment', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1400, 58, 0, NULL, 0, 'Treatment', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1632, 59, 0, NULL, 0, 'Treatment', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1633, 60, 0, NULL, 0, 'Treatment', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1634, 61, 0, NULL, 0, 'Treatment', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1750, 62, 0, NULL, 0, 'Follow-up', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 1760, 63, 0, NULL, 0, 'Follow-up', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2580, 64, 0, NULL, 0, 'Text Fields', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2590, 65, 0, NULL, 0, 'Text Fields', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2520, 66, 0, NULL, 0, 'Text Fields', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2570, 67, 0, NULL, 0, 'Text Fields', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2600, 68, 0, NULL, 0, 'Text Fields', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2610, 69, 0, NULL, 0, 'Text Fields', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2640, 70, 0, NULL, 0, 'Text Fields', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2680, 71, 0, NULL, 0, 'Text Fields', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 10, 72, -1, NULL, 0, 'Administration', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 50, 73, -1, NULL, 0, 'Administration', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 540, 74, 0, NULL, 0, 'Administration', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 570, 75, 0, NULL, 0, 'Administration', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 580, 76, 0, NULL, 0, 'Administration', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 610, 77, 0, NULL, 0, 'Administration', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2085, 78, 0, NULL, 0, 'Administration', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2090, 79, 0, NULL, 0, 'Administration', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2100, 80, -1, NULL, 0, 'Administration', NULL, -1, -1, -1);
INSERT INTO [DisplayFields] ([DisplayID], [NAACCR_Item_No], [FieldSequence], [Protected], [DefaultVal], [Invisible], [SectionName], [DisplayLabel], [AuditField], [AuditComments], [AuditDiscrepancy]) VALUES (2, 2170, 81, 0, NULL, 0, 'Administration', NULL, -1, -1, -1);

CREATE TABLE [CriticalFields] (
  [DisplayID] LONG,
  [NAACCR_Item_No] LONG,
  PRIMARY KEY ([DisplayID], [NAACCR_Item_No])
);

INSERT INTO [CriticalFields] ([DisplayID], [NAACCR_Item_No]) VALUES (2, 220);
INSERT INTO [CriticalFields] ([DisplayID], [NAACCR_Item_No]) VALUES (2, 390);
INSERT INTO [CriticalFields] ([DisplayID], [NAACCR_Item_No]) VALUES (2, 400);
INSERT INTO [CriticalFields] ([DisplayID], [NAACCR_Item_No]) VALUES (2, 522);
INSERT INTO [CriticalFields] ([DisplayID], [NAACCR_Item_No]) VALUES (2, 523);
INSERT INTO [CriticalFields] ([DisplayID], [NAACCR_Item_No]) VALUES (2, 540);
INSERT INTO [CriticalFields] ([DisplayID], [NAACCR_Item_No]) VALUES (2, 570);

CREATE TABLE [EditConfigExceptions] (
  [DisplayID] LONG,
  [EditName] TEXT(100) COLLATE NOCASE,
  [NoSkip] YESNO NOT NULL DEFAULT 0,
  [SkipEmpty] YESNO NOT NULL DEFAULT 0,
  [SkipFail] YESNO NOT NULL DEFAULT 0,
  [Suppress] YESNO NOT NULL DEFAULT 0,
  [SuppressWarn] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [EditConfigExceptions_yesno_insert] AFTER INSERT ON [EditConfigExceptions] BEGIN UPDATE [EditConfigExceptions] SET [NoSkip] = CASE WHEN [NoSkip] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SkipEmpty] = CASE WHEN [SkipEmpty] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SkipFail] = CASE WHEN [SkipFail] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [Suppress] = CASE WHEN [Suppress] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SuppressWarn] = CASE WHEN [SuppressWarn] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [EditConfigExceptions_yesno_update] AFTER UPDATE ON [EditConfigExceptions] BEGIN UPDATE [EditConfigExceptions] SET [NoSkip] = CASE WHEN [NoSkip] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SkipEmpty] = CASE WHEN [SkipEmpty] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SkipFail] = CASE WHEN [SkipFail] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [Suppress] = CASE WHEN [Suppress] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SuppressWarn] = CASE WHEN [SuppressWarn] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

CREATE TABLE [Sections] (
  [Number] INTEGER PRIMARY KEY AUTOINCREMENT,
  [SectionName] TEXT(50) COLLATE NOCASE,
  [SectionID] LONG,
  [SectionOrder] LONG
);
CREATE TRIGGER [Sections_id] AFTER INSERT ON [Sections] WHEN NEW.SectionID IS NULL BEGIN UPDATE [Sections] SET SectionID = NEW.Number WHERE rowid = NEW.rowid; END;

INSERT INTO [Sections] ([SectionName], [SectionOrder]) VALUES ('Demographics', 1);
INSERT INTO [Sections] ([SectionName], [SectionOrder]) VALUES ('Cancer Identification', 2);
INSERT INTO [Sections] ([SectionName], [SectionOrder]) VALUES ('Stage', 3);
INSERT INTO [Sections] ([SectionName], [SectionOrder]) VALUES ('SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', 4);
INSERT INTO [Sections] ([SectionName], [SectionOrder]) VALUES ('Treatment', 4);
INSERT INTO [Sections] ([SectionName], [SectionOrder]) VALUES ('Follow-up', 5);
INSERT INTO [Sections] ([SectionName], [SectionOrder]) VALUES ('Administration', 6);
INSERT INTO [Sections] ([SectionName], [SectionOrder]) VALUES ('Text Fields', 7);

CREATE TABLE [FieldMessages] (
  [MsgID] LONG,
  [NAACCR_ITEM_NO] LONG,
  [Message] MEMO COLLATE NOCASE
);

CREATE TABLE [CaseSource] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(100) COLLATE NOCASE
);

INSERT INTO [CaseSource] ([value], [Label]) VALUES ('PATH', 'Pathology reports');
INSERT INTO [CaseSource] ([value], [Label]) VALUES ('DIS', 'Disease index');
INSERT INTO [CaseSource] ([value], [Label]) VALUES ('RAD', 'Radiation oncology log');

CREATE TABLE [HospCodes] (
  [Value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(100) COLLATE NOCASE,
  [Etiqueta] TEXT(100) COLLATE NOCASE,
  [NPICode] TEXT(10) COLLATE NOCASE,
  [ContactName] TEXT(50) COLLATE NOCASE,
  [Phone] TEXT(10) COLLATE NOCASE
);

CREATE TABLE [Projects] (
  [ProjectID] LONG,
  [ProjectName] TEXT(50) COLLATE NOCASE
);

CREATE TABLE [AuditDatabases] (
  [AuditDBName] TEXT(255) COLLATE NOCASE,
  [DisplayID] LONG
);

CREATE TABLE [ExtractFields] (
  [ExtractID] LONG,
  [Field] LONG,
  [ExtractName] TEXT(50) COLLATE NOCASE,
  [seq] LONG
);

CREATE TABLE [AuditDiscrepancyTables] (
  [TableName] TEXT(50) COLLATE NOCASE,
  [TableDescription] TEXT(100) COLLATE NOCASE
);

CREATE TABLE [Classification] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Label] TEXT(100) COLLATE NOCASE
);

CREATE TABLE [Discrepancy] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Label] TEXT(100) COLLATE NOCASE
);

CREATE TABLE [Discrepancy_CS] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Label] TEXT(100) COLLATE NOCASE
);

CREATE TABLE [Discrepancy_Date] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Label] TEXT(100) COLLATE NOCASE
);

CREATE TABLE [Discrepancy_Hist] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Label] TEXT(100) COLLATE NOCASE
);

CREATE TABLE [Discrepancy_Psite] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Label] TEXT(100) COLLATE NOCASE
);

CREATE TABLE [Discrepancy_RX] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Label] TEXT(100) COLLATE NOCASE
);

CREATE TABLE [Users] (
  [Name] TEXT(50) COLLATE NOCASE,
  [Password] TEXT(255) COLLATE NOCASE,
  [UserID] TEXT(50) COLLATE NOCASE,
  [Initials] TEXT(3) COLLATE NOCASE,
  [Salt] TEXT(255) COLLATE NOCASE,
  [PasswordReset] DATETIME,
  [ForceSetChallenge] YESNO NOT NULL DEFAULT 0
);
CREATE TRIGGER [Users_yesno_insert] AFTER INSERT ON [Users] BEGIN UPDATE [Users] SET [ForceSetChallenge] = CASE WHEN [ForceSetChallenge] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [Users_yesno_update] AFTER UPDATE ON [Users] BEGIN UPDATE [Users] SET [ForceSetChallenge] = CASE WHEN [ForceSetChallenge] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

CREATE TABLE [PasswordHistory] (
  [Order] INTEGER PRIMARY KEY AUTOINCREMENT,
  [UserID] TEXT(50) COLLATE NOCASE,
  [Passwordx] TEXT(255) COLLATE NOCASE
);

CREATE TABLE [ChallengeQuestions] (
  [ID] INTEGER PRIMARY KEY AUTOINCREMENT,
  [Question] TEXT(255) COLLATE NOCASE
);

CREATE TABLE [ChallengeAnswers] (
  [UserID] TEXT(50) COLLATE NOCASE,
  [ChallengeID] LONG,
  [Answer] TEXT(255) COLLATE NOCASE
);

COMMIT;
