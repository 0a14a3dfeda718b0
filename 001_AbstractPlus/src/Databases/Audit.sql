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
  [StagingLibrary] TEXT(50) COLLATE NOCASE,
  PRIMARY KEY ([displayid])
);
CREATE TRIGGER [Preferences_yesno_insert] AFTER INSERT ON [Preferences] BEGIN UPDATE [Preferences] SET [apdefault] = CASE WHEN [apdefault] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [ppdefault] = CASE WHEN [ppdefault] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runmulti] = CASE WHEN [runmulti] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonmove] = CASE WHEN [runonmove] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonopen] = CASE WHEN [runonopen] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonsave] = CASE WHEN [runonsave] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runsingle] = CASE WHEN [runsingle] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [skipempty] = CASE WHEN [skipempty] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [skipfail] = CASE WHEN [skipfail] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [suppresswarn] = CASE WHEN [suppresswarn] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SuppressInit] = CASE WHEN [SuppressInit] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [BlindAudit] = CASE WHEN [BlindAudit] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [BlindAuditText] = CASE WHEN [BlindAuditText] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;
CREATE TRIGGER [Preferences_yesno_update] AFTER UPDATE ON [Preferences] BEGIN UPDATE [Preferences] SET [apdefault] = CASE WHEN [apdefault] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [ppdefault] = CASE WHEN [ppdefault] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runmulti] = CASE WHEN [runmulti] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonmove] = CASE WHEN [runonmove] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonopen] = CASE WHEN [runonopen] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runonsave] = CASE WHEN [runonsave] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [runsingle] = CASE WHEN [runsingle] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [skipempty] = CASE WHEN [skipempty] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [skipfail] = CASE WHEN [skipfail] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [suppresswarn] = CASE WHEN [suppresswarn] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [SuppressInit] = CASE WHEN [SuppressInit] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [BlindAudit] = CASE WHEN [BlindAudit] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END, [BlindAuditText] = CASE WHEN [BlindAuditText] IN (0, '0', 'False', 'false') THEN 0 ELSE -1 END WHERE rowid = NEW.rowid; END;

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

CREATE TABLE [CriticalFields] (
  [DisplayID] LONG,
  [NAACCR_Item_No] LONG,
  PRIMARY KEY ([DisplayID], [NAACCR_Item_No])
);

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

CREATE TABLE [FieldMessages] (
  [MsgID] LONG,
  [NAACCR_ITEM_NO] LONG,
  [Message] MEMO COLLATE NOCASE
);

CREATE TABLE [CaseSource] (
  [value] TEXT(10) COLLATE NOCASE,
  [Label] TEXT(100) COLLATE NOCASE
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
