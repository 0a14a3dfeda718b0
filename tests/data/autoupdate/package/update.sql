-- update.mdb of generic package 2 (Generic2.ZIP): each table <Db>_<Table> replaces table <Table>
-- of <Db>.mdb (Update.ApplyDatabaseUpdate). Made into the package by make-package.sh.
CREATE TABLE [Master_HelpFile] (
  [ContextSensitiveHelp] TEXT(255) COLLATE NOCASE,
  [LocalDataDictionary] TEXT(255) COLLATE NOCASE,
  [MainHelp] TEXT(255) COLLATE NOCASE,
  [NAACCRDataDictionary] TEXT(255) COLLATE NOCASE,
  [ReportHelp] TEXT(255) COLLATE NOCASE
);
INSERT INTO [Master_HelpFile] ([ContextSensitiveHelp], [LocalDataDictionary], [MainHelp], [NAACCRDataDictionary], [ReportHelp]) VALUES ('AbstractPlus.chm', 'DataDictionary.chm', 'AbstractPlus.chm', 'NAACCR_DataDictionary.pdf', 'Reports21.chm');
