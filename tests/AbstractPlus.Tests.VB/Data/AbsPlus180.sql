-- Test data for the v18 -> v21 conversion: three abstracts stored at NAACCR record version 180
-- in the shipped AbsPlus schema (001_AbstractPlus/src/Databases/AbsPlus.sql). Abstracts 1 and 2
-- are diagnosed in 2018 and later and go through the record converter; abstract 3 (2016) only
-- gets its record version raised. Abstracts_6.StateItem1 holds the registry's own item 9510
-- (Custom180.sql).
BEGIN;
ALTER TABLE [Abstracts_6] ADD COLUMN [StateItem1] TEXT(10) COLLATE NOCASE;
INSERT INTO [Abstracts] ([AbsRefID], [Sex], [BirthDate], [SeqNumCentral], [DxDate], [PSite], [Lateral], [HistTypeICDO3], [BehaviorICDO3], [RepHosp], [AccNumHosp], [SeqNumHosp], [Abstractor], [DateLastContact], [VitalStatus], [LastName], [FirstName], [SocSec], [NameX], [Completed]) VALUES
  (1, '2', '19560312', '00', '20190415', 'C504', '1', '8500', '3', '0000012345', '201900001', '00', 'ABC', '20200110', '1', 'SMITH', 'MARY', '123456789', 'SMITH, MARY', '1'),
  (2, '1', '19480720', '01', '20200902', 'C619', '0', '8140', '3', '0000012345', '202000017', '01', 'ABC', '20201201', '1', 'JONES', 'PETER', '987654321', 'JONES, PETER', '0'),
  (3, '1', '19400105', '00', '20160623', 'C187', '0', '8140', '3', '0000012345', '201600042', '00', 'ABC', '20170301', '0', 'BROWN', 'JAMES', '555443333', 'BROWN, JAMES', '1');
INSERT INTO [Abstracts_2] ([AbsRefID], [RecType], [NAACCRRecVer], [PatIDNum]) VALUES
  (1, 'A', '180', '00000101'),
  (2, 'A', '180', '00000102'),
  (3, 'A', '180', '00000103');
INSERT INTO [Abstracts_3] ([AbsRefID], [DxCity], [DxState], [DxPostalZip], [ClassCase]) VALUES
  (1, 'ALBANY', 'NY', '12207', '10'),
  (2, 'TROY', 'NY', '12180', '14'),
  (3, 'ALBANY', 'NY', '12208', '00');
INSERT INTO [Abstracts_4] ([AbsRefID]) VALUES (1), (2), (3);
INSERT INTO [Abstracts_5] ([AbsRefID]) VALUES (1), (2), (3);
INSERT INTO [Abstracts_6] ([AbsRefID], [SchemaID], [AJCCAPIVerCur], [AJCCAPIVerOrig], [StateItem1]) VALUES
  (1, '00480', '01.05.00 ', '01.05.00 ', 'NY004'),
  (2, '00580', '01.05.00 ', '01.05.00 ', 'NY12345678'),
  (3, NULL, NULL, NULL, NULL);
UPDATE [AbsBaseID] SET [BaseID] = 3;
COMMIT;
