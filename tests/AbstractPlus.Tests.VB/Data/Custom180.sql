-- Test data for the v18 -> v21 conversion (beside AbsPlus180.sql): the registry's own item 9510
-- (Abstracts_6.StateItem1) in both layouts, and its user-defined dictionaries (the shipped ones
-- with item 9510, written by ConversionTests), in which v21 narrows the item from 10 characters
-- to 5, so the converter flags a longer value for review.
BEGIN;
INSERT INTO [NCCRV180] ([NAACCR_Item_No], [FieldName], [Description], [XML_NAACCR_ID], [ColumnStart], [ColumnStop], [FieldLength], [Justification], [APAbsTable], [CRSAbsTable], [Protected], [ctl_array_ap], [ctl_array_crs], [EntrySequence], [Active]) VALUES (9510, 'StateItem1', 'State Item 1', 'stateItem1', 2400, 2409, 10, 'L', 32, 32, 0, 9510, -1, 9510, -1);
INSERT INTO [NCCRV210] ([NAACCR_Item_No], [FieldName], [Description], [XML_NAACCR_ID], [ColumnStart], [ColumnStop], [FieldLength], [Justification], [APAbsTable], [CRSAbsTable], [Protected], [ctl_array_ap], [ctl_array_crs], [EntrySequence], [Active]) VALUES (9510, 'StateItem1', 'State Item 1', 'stateItem1', 2400, 2409, 10, 'L', 32, 32, 0, 9510, -1, 9510, -1);
UPDATE [NAACCRParameters] SET [UserDictionary] = 'conversion-user-dictionary-' || [NAACCRVersion] || '.xml';
COMMIT;
