-- The EDITS metafile the program opens (bin/Edits/NAACCR21.smf, named by NAACCRParameters.
-- NAACCRMETAFILE), made by the build with sqlite3. It stands in for a published EDITS 5.0
-- metafile and holds the EE_* tables that 016's EditsEngine queries: the fields of the NAACCR v21
-- layout that the edits read, one record layout, one edit set of a handful of edits. An edit is a
-- plain rule (RuleType, RuleValue) that the edits50 stand-in applies to each of its fields:
-- NOTBLANK, PATTERN (a GLOB pattern on the field as it stands in the record) or CODES (the
-- trimmed value is one of a comma-separated list).

CREATE TABLE EE_Fields (
  PKey INTEGER PRIMARY KEY,
  FieldNumber INTEGER NOT NULL,
  FieldName TEXT NOT NULL,
  DisplayName TEXT,
  DataType TEXT NOT NULL DEFAULT 'mixed',
  Length INTEGER NOT NULL
);

CREATE TABLE EE_Layouts (
  PKey INTEGER PRIMARY KEY,
  LayoutTag TEXT NOT NULL,
  LayoutName TEXT NOT NULL,
  Description TEXT,
  RecordLength INTEGER
);

CREATE TABLE EE_LayoutFieldsPivot (
  LayoutPKey INTEGER NOT NULL REFERENCES EE_Layouts(PKey),
  FieldPKey INTEGER NOT NULL REFERENCES EE_Fields(PKey),
  StartPos INTEGER NOT NULL,
  Length INTEGER NOT NULL
);

CREATE TABLE EE_Edits (
  PKey INTEGER PRIMARY KEY,
  EditTag TEXT NOT NULL,
  EditName TEXT NOT NULL,
  Description TEXT,
  AdminCode TEXT,
  IsMultiField INTEGER NOT NULL DEFAULT 0,
  ErrorType TEXT NOT NULL DEFAULT 'Error',
  Message TEXT NOT NULL,
  RuleType TEXT NOT NULL,
  RuleValue TEXT
);

CREATE TABLE EE_EditFieldsPivot (
  EditPKey INTEGER NOT NULL REFERENCES EE_Edits(PKey),
  FieldPKey INTEGER NOT NULL REFERENCES EE_Fields(PKey),
  FieldOrder INTEGER NOT NULL DEFAULT 1
);

CREATE TABLE EE_EditSets (
  PKey INTEGER PRIMARY KEY,
  EditSetTag TEXT NOT NULL,
  EditSetName TEXT NOT NULL,
  Description TEXT
);

CREATE TABLE EE_EditSetEditsPivot (
  EditSetPKey INTEGER NOT NULL REFERENCES EE_EditSets(PKey),
  EditPKey INTEGER NOT NULL REFERENCES EE_Edits(PKey),
  EditOrder INTEGER NOT NULL
);

-- NAACCR v21 items, with their columns in the v21 record.
INSERT INTO EE_Fields (PKey, FieldNumber, FieldName, DisplayName, DataType, Length) VALUES
  (1, 390, 'Date of Diagnosis', 'Date of Diagnosis', 'date', 8),
  (2, 400, 'Primary Site', 'Primary Site', 'mixed', 4),
  (3, 410, 'Laterality', 'Laterality', 'digits', 1),
  (4, 522, 'Histologic Type ICD-O-3', 'Histology (ICD-O-3)', 'digits', 4),
  (5, 523, 'Behavior Code ICD-O-3', 'Behavior (ICD-O-3)', 'digits', 1);

INSERT INTO EE_Layouts (PKey, LayoutTag, LayoutName, Description, RecordLength) VALUES
  (1, 'NAACCR21', 'NAACCR 21', 'NAACCR v21 data exchange record', 24194);

INSERT INTO EE_LayoutFieldsPivot (LayoutPKey, FieldPKey, StartPos, Length) VALUES
  (1, 1, 544, 8),
  (1, 2, 554, 4),
  (1, 3, 558, 1),
  (1, 4, 564, 4),
  (1, 5, 568, 1);

INSERT INTO EE_Edits (PKey, EditTag, EditName, Description, AdminCode, IsMultiField, ErrorType, Message, RuleType, RuleValue) VALUES
  (1, 'N0001', 'Date of Diagnosis (NAACCR)', 'Date of Diagnosis must not be blank.', 'NAACCR', 0, 'Error', 'Date of Diagnosis is blank', 'NOTBLANK', NULL),
  (2, 'N0002', 'Primary Site (NAACCR)', 'Primary Site must be an ICD-O-3 topography code: C followed by three digits.', 'NAACCR', 0, 'Error', 'Primary Site is not a valid ICD-O-3 topography code', 'PATTERN', 'C[0-9][0-9][0-9]'),
  (3, 'N0003', 'Histologic Type ICD-O-3 (NAACCR)', 'Histologic Type ICD-O-3 must be four digits from 8000 to 9999.', 'NAACCR', 0, 'Error', 'Histologic Type ICD-O-3 is not a valid code', 'PATTERN', '[89][0-9][0-9][0-9]'),
  (4, 'N0004', 'Behavior Code ICD-O-3 (NAACCR)', 'Behavior Code ICD-O-3 must be 0, 1, 2 or 3.', 'NAACCR', 0, 'Error', 'Behavior Code ICD-O-3 is not a valid code', 'CODES', '0,1,2,3'),
  (5, 'N0005', 'Laterality (NAACCR)', 'Laterality must be 0, 1, 2, 3, 4, 5 or 9.', 'NAACCR', 0, 'Warning', 'Laterality is not a valid code', 'CODES', '0,1,2,3,4,5,9');

INSERT INTO EE_EditFieldsPivot (EditPKey, FieldPKey, FieldOrder) VALUES
  (1, 1, 1),
  (2, 2, 1),
  (3, 4, 1),
  (4, 5, 1),
  (5, 3, 1);

INSERT INTO EE_EditSets (PKey, EditSetTag, EditSetName, Description) VALUES
  (1, 'ES0001', 'Hospital Reporting', 'Edits run on a hospital abstract');

INSERT INTO EE_EditSetEditsPivot (EditSetPKey, EditPKey, EditOrder) VALUES
  (1, 1, 1),
  (1, 2, 2),
  (1, 3, 3),
  (1, 4, 4),
  (1, 5, 5);
