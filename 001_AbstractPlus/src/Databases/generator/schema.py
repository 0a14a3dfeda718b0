# The tables and seed rows of the five databases (run by gen.py, which defines table, insert, T, ITEMS, IDS).
HEADER = """-- %s.mdb: the tables and columns the program names, and the seed rows it needs to start.
-- SQLite dialect; an .mdb here is an SQLite file opened through the Jet stand-in (stubs/Jet).
-- Column types carry Jet's names (TEXT(n), MEMO, LONG, SHORT, YESNO, DATETIME, DOUBLE,
-- CURRENCY; INTEGER PRIMARY KEY AUTOINCREMENT for COUNTER) so the stand-in returns the .NET
-- types the code reads. Yes/No columns hold -1 (True) or 0 (False), as in Jet.
-- The build writes bin/Data/<name>.mdb from this script when the file is missing.

"""
L = 'LONG'; Y = 'YESNO'; D = 'DATETIME'; M = 'MEMO'; C = 'COUNTER'; S = 'SHORT'; F = 'DOUBLE'

# ---------------------------------------------------------------- layout (Custom: NCCRV210, NCCRV180)
LAYOUT_COLS = [('NAACCR_Item_No', L), ('FieldName', T(50)), ('Description', T(100)), ('XML_NAACCR_ID', T(50)),
    ('ColumnStart', L), ('ColumnStop', L), ('FieldLength', L), ('Justification', T(1)), ('Prompting', T(1)),
    ('PromptingValue', T(100)), ('AuditPromptValue', T(100)), ('APAbsTable', L), ('CRSAbsTable', L), ('PatTable', L),
    ('MedTable', L), ('Protected', Y), ('Alias', T(50)), ('ctl_array_ap', L), ('ctl_array_crs', Y),
    ('EntrySequence', L), ('UnknownValues', T(50)), ('Active', Y)]
TABLEFLAG = {1: 1, 2: 2, 3: 4, 4: 8, 5: 16, 6: 32}
# lookups shown as drop-down lists ("T": PromptingValue names the table in Master)
TLOOKUP = {220: 'SexTab', 150: 'MaritalTab', 160: 'RaceTab', 161: 'RaceTab', 162: 'RaceTab', 163: 'RaceTab',
    164: 'RaceTab', 190: 'HispanicTab', 410: 'LateralityTab', 523: 'BehaviorTab', 490: 'DxConfirmTab',
    1760: 'VitalStatusTab', 610: 'ClassCaseTab'}
FLOOKUP = {400: 'SpecialGeneric(RPSites)', 522: 'SpecialGeneric(Histology3)', 420: 'SpecialGeneric(Histology2)', 90: 'SpecialGeneric(CountyTab)', 1840: 'SpecialGeneric(CountyTab)'}
RJUST = {230: 'Y', 560: 'Y', 380: 'Y', 820: 'Y', 830: 'Y', 2800: 'Y', 2810: 'Y', 2830: 'Y', 550: 'Y'}
def layout_rows(items, version):
    rows = []
    seq = 0
    for (num, name, desc, start, length, tab) in sorted(items, key=lambda x: x[3]):
        seq += 1
        rows.append((num, name, desc, IDS.get(num), start, start + length - 1, length, RJUST.get(num, 'L'),
            'T' if num in TLOOKUP else ('F' if num in FLOOKUP else None), TLOOKUP.get(num, FLOOKUP.get(num)), TLOOKUP.get(num, FLOOKUP.get(num)), TABLEFLAG[tab], TABLEFLAG[tab],
            None, None, num in (10, 50), None, seq, True, seq, None, True))
    # the program's own project flags (user-defined items 10021-10040, PROJECT1..PROJECT20 in Abstracts),
    # kept in the record after its abstract key
    for i in range(1, 21):
        rows.append((10020 + i, 'PROJECT%d' % i, 'PROJECT %d' % i, 'project%d' % i, 614 + i, 614 + i, 1, 'L', None, None, None, 1, 1,
                     None, None, False, None, 1, True, 1000 + i, None, True))
    # key rows the layout manager always keeps
    rows.append((10000, 'absrefid', 'Abstract Reference ID', 'absRefId', 605, 614, 10, 'Y', 'X', None, None, 31, 31, None, None, True, None, 1, False, 0, None, True))
    rows.append((10001, 'medrefid', 'Medical Reference ID', 'medRefId', 0, 0, 0, 'L', 'X', None, None, 1, 1, None, None, True, None, 0, False, 0, None, True))
    return rows

# ---------------------------------------------------------------- Custom.mdb
custom = []
custom.append(table('CUSTOMIZATIONINFO', [('PackageGroup', T(50)), ('IsCER', Y), ('CancerRegistryName', T(100))]))
custom.append(insert('CUSTOMIZATIONINFO', ['PackageGroup', 'IsCER', 'CancerRegistryName'], [('Generic', False, 'Hospital Cancer Registry')]))

DBOPTION = [('AdminPassword', T(255)), ('AuditorPassword', T(255)), ('AutoFillAbstractor', Y), ('AutoFillAge', L),
    ('AutoFillVendor', Y), ('AutoUpgrade', Y), ('CopyDx', Y), ('ChangeDtCaseCompleted', Y), ('PID', Y),
    ('DefaultExportFormat', T(20)), ('EnforceStrongPasswords', Y), ('ExportAllAbstracts', L),
    ('DefaultPolicyDesc', M), ('DefaultExpression', M), ('KeepPswdHistory', L), ('PasswordExpires', L),
    ('PolicyDesc', M), ('RegularExpression', M), ('ChallengeQuestions', L), ('TotalChallengeQuestions', L),
    ('ShowEDITSErrors', Y), ('ShowFieldMsg', Y), ('ReportState', T(2)), ('ReportDateFormat', T(10)), ('ID', C)]
custom.append(table('DBOption', DBOPTION))
custom.append(insert('DBOption', [c for c, t in DBOPTION], [(
    '', '', True, 1, True, False, True, False, False, 'Flat', False, 0,
    'At least 8 characters, with an upper-case letter, a lower-case letter and a digit.',
    '^(?=.*[a-z])(?=.*[A-Z])(?=.*[0-9]).{8,}$', 5, 90,
    'At least 8 characters, with an upper-case letter, a lower-case letter and a digit.',
    '^(?=.*[a-z])(?=.*[A-Z])(?=.*[0-9]).{8,}$', 2, 5, True, True, 'MT', 'MMDDYYYY', 1)]))

NP = [('current', L), ('NAACCRVersion', T(10)), ('iNAACCRVersion', L), ('ControlTableName', T(50)),
    ('NAACCRMETAFILE', T(100)), ('NAACCRDATAEXCHG', T(100)), ('BaseDictionary', T(100)), ('UserDictionary', T(100)),
    ('RegistryPlusDictionary', T(100)), ('ColVersionID', L), ('LenAbstract', L), ('LenConfidential', L), ('LenIncidence', L)]
custom.append(table('NAACCRParameters', NP))
custom.append(insert('NAACCRParameters', [c for c, t in NP], [
    (1, '210', 210, 'NCCRV210', 'NAACCR21.smf', 'NAACCR 21', 'naaccr-dictionary-210.xml',
     'user-defined-naaccr-dictionary-210.xml', None, 17, 24194, 6154, 4048),
    (2, '180', 180, 'NCCRV180', 'NAACCR18.smf', 'NAACCR 18', 'naaccr-dictionary-180.xml',
     'user-defined-naaccr-dictionary-180.xml', None, 17, 24194, 6154, 4048)]))

custom.append(table('NCCRV210', LAYOUT_COLS, pk=['NAACCR_Item_No']))
custom.append(insert('NCCRV210', [c for c, t in LAYOUT_COLS], layout_rows(ITEMS, 210)))
# the items that came with v21 (neoadjuvant therapy, yc grade, the AJCC cancer surveillance API versions) are not in v18
V18 = [i for i in ITEMS if i[0] not in (1068, 1632, 1633, 1634, 2158, 2159)]
custom.append(table('NCCRV180', LAYOUT_COLS, pk=['NAACCR_Item_No']))
custom.append(insert('NCCRV180', [c for c, t in LAYOUT_COLS], layout_rows(V18, 180)))

PREF = [('displayid', L), ('DisplayType', L), ('apdefault', Y), ('ppdefault', Y), ('DisplayName', T(50)), ('desc', T(255)),
    ('cscalculation', L), ('editsetname', T(100)), ('runmulti', Y), ('runonmove', Y), ('runonopen', Y), ('runonsave', Y),
    ('runsingle', Y), ('skipempty', Y), ('skipfail', Y), ('suppresswarn', Y), ('SuppressInit', Y), ('BlindAudit', Y),
    ('BlindAuditText', Y), ('StagingLibrary', T(50))]
custom.append(table('Preferences', PREF, pk=['displayid']))
PREF_ROWS = [
    (1, 1, True, False, 'Standard', 'Standard abstracting display', 2, 'Hospital Reporting', False, False, True, True,
     False, False, True, False, False, True, True, 'TNM9'),
    (2, 2, True, False, 'Standard Audit', 'Reabstracting and recoding audits', 2, 'Hospital Reporting', False, False, True, True,
     False, False, True, False, False, False, False, 'TNM9')]
custom.append(insert('Preferences', [c for c, t in PREF], PREF_ROWS))

SECTIONS = [('Demographics', 1), ('Cancer Identification', 2), ('Stage', 3), ('SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', 4), ('Treatment', 4), ('Follow-up', 5), ('Administration', 6), ('Text Fields', 7)]
SECT = [('Number', C), ('SectionName', T(50)), ('SectionID', L), ('SectionOrder', L)]
SECT_TRIGGER = 'CREATE TRIGGER [Sections_id] AFTER INSERT ON [Sections] WHEN NEW.SectionID IS NULL BEGIN UPDATE [Sections] SET SectionID = NEW.Number WHERE rowid = NEW.rowid; END;\n'
custom.append(table('Sections', SECT) + SECT_TRIGGER)
custom.append(insert('Sections', ['SectionName', 'SectionOrder'], SECTIONS))

DF = [('DisplayID', L), ('NAACCR_Item_No', L), ('FieldSequence', L), ('Protected', Y), ('DefaultVal', T(100)),
    ('Invisible', Y), ('SectionName', T(50)), ('DisplayLabel', T(100)), ('AuditField', Y), ('AuditComments', Y),
    ('AuditDiscrepancy', Y)]
custom.append(table('DisplayFields', DF, pk=['DisplayID', 'NAACCR_Item_No']))
DISPLAY = [
 ('Demographics', [2230, 2240, 2300, 2320, 220, 240, 230, 160, 190, 150, 70, 80, 100, 90, 102]),
 ('Cancer Identification', [390, 400, 410, 522, 523, 440, 490, 380, 560, 550]),
 ('Stage', [3800, 3926, 3927, 995, 1001, 1002, 1003, 1004, 1011, 1012, 1013, 1014, 3843, 3844, 764, 772, 774, 776, 820, 830]),
 ('SSDI - SITE SPECIFIC DATA ITEMS, 2018 AND FORWARD', [3827, 3915, 3855, 3882, 3922, 3937, 3939, 3829]),
 ('Treatment', [1200, 1290, 1220, 1390, 1400, 1632, 1633, 1634]),
 ('Follow-up', [1750, 1760]),
 ('Text Fields', [2580, 2590, 2520, 2570, 2600, 2610, 2640, 2680]),
 ('Administration', [10, 50, 540, 570, 580, 610, 2085, 2090, 2100, 2170])]
CONF = {2230: ('LastName', 'Name--Last', 40), 2240: ('FirstName', 'Name--First', 40), 2300: ('MedRecNum', 'Medical Record Number', 11),
        2320: ('SocSec', 'Social Security Number', 9)}
rows = []; seq = 0
for sec, nums in DISPLAY:
    for n in nums:
        seq += 1
        for d in (1, 2):
            rows.append((d, n, seq, n in (10, 50, 2100), None, False, sec, None, True, True, True))
DF_ROWS = rows
custom.append(insert('DisplayFields', [c for c, t in DF], DF_ROWS))
custom.append(table('CriticalFields', [('DisplayID', L), ('NAACCR_Item_No', L)], pk=['DisplayID', 'NAACCR_Item_No']))
CF_ROWS = [(d, n) for d in (1, 2) for n in (220, 390, 400, 522, 523, 540, 570)]
custom.append(insert('CriticalFields', ['DisplayID', 'NAACCR_Item_No'], CF_ROWS))
custom.append(table('EditConfigExceptions', [('DisplayID', L), ('EditName', T(100)), ('NoSkip', Y), ('SkipEmpty', Y),
    ('SkipFail', Y), ('Suppress', Y), ('SuppressWarn', Y)]))
custom.append(table('ExtractFields', [('ExtractID', L), ('Field', L), ('ExtractName', T(50)), ('seq', L)]))
# the DAL sets SuppressInit here (Custom); the versions themselves are read from Master
custom.append(table('Database_Version', [('NorthConVersion', T(20)), ('CSVersion', T(20)), ('EDITS_Version', T(20)), ('DBVersion', T(20)), ('SuppressInit', Y)]))
custom.append(insert('Database_Version', ['NorthConVersion', 'CSVersion', 'EDITS_Version', 'DBVersion', 'SuppressInit'], [('2.1', '020550', '21D', '21.0', False)]))
custom.append(table('PACKAGEINFO', [('PackageCategory', T(20))]))
custom.append(insert('PACKAGEINFO', ['PackageCategory'], [('NonCER',)]))
custom.append(table('FieldCapitalization', [('NAACCR_ITEM_NO', L), ('Capitalization', T(1))]))
custom.append(insert('FieldCapitalization', ['NAACCR_ITEM_NO', 'Capitalization'], [(2230, 'U'), (2240, 'U'), (2250, 'U')]))
custom.append(table('Field_Exclusion_DynamicSSDI', [('ID', C), ('NAACCRItemNumber', L), ('IsActive', Y)]))
custom.append(table('Field_Value_Clear', [('ID', C), ('NAACCRItemNumber', L), ('IsActive', Y)]))
custom.append(insert('Field_Value_Clear', ['NAACCRItemNumber', 'IsActive'], [(3827, True), (3915, True), (3855, True)]))

# ---------------------------------------------------------------- AbsPlus.mdb
absplus = []
AC = [('ID', C), ('LastUpdatedOn', D), ('EnableAutoApplicationUpdate', Y), ('AutoupdateCheckInterval', L),
    ('ExportPath', T(255)), ('ImportPath', T(255)), ('AuditDatabasePath', T(255)), ('ReportTempaltePath', T(255)),
    ('DataBaseBackupPath', T(255)), ('HematopoieticDataBasePath', T(255)), ('HelpFilePath', T(255)), ('LogFilePath', T(255)),
    ('ReleaseMode', T(20)), ('LastUpdateChecked', D), ('AutoupdateMethod', L), ('OfflineUpdatePackageLocation', T(255)),
    ('AutoSaveInterval', L), ('EnableCSFor2016', Y), ('IsOptDatabaseFolder', Y)]
absplus.append(table('AppConfiguration', AC))
absplus.append(insert('AppConfiguration', [c for c, t in AC][1:], [(
    '2021-01-01 00:00:00', False, 0, '', '', '', '', '', '', '', '', 'Production', '2021-01-01 00:00:00', 1, '', 0, False, False)]))
AUL = [('ID', C), ('UpdatedOn', D), ('PackageVersion', T(50)), ('IsCustomPackage', Y), ('PrereqPackageVersion', T(50)),
    ('PackageDescription', M), ('RequiredNAACCRVersion', T(10)), ('PackageDownloadPath', T(255)), ('ReleaseMode', T(20))]
absplus.append(table('AutoupdateLog', AUL).replace('[UpdatedOn] DATETIME', "[UpdatedOn] DATETIME DEFAULT (datetime('now', 'localtime'))"))
absplus.append(insert('AutoupdateLog', [c for c, t in AUL][1:], [
    ('2021-01-01 00:00:00', '21.0.0', False, '', 'Initial installation', '210', '', 'Production')]))
USERS = [('Name', T(50)), ('Password', T(255)), ('UserID', T(50)), ('Initials', T(3)), ('Salt', T(255)), ('PasswordReset', D),
    ('ForceSetChallenge', Y)]
PWH = [('Order', C), ('UserID', T(50)), ('Passwordx', T(255))]
absplus.append(table('Users', USERS, pk=['UserID']))
absplus.append(table('PasswordHistory', PWH))
absplus.append(table('AbsBaseID', [('BaseID', L)]))
absplus.append(insert('AbsBaseID', ['BaseID'], [(0,)]))

def abstract_cols(tab, extra):
    cols = [('AbsRefID', L)]
    for (num, name, desc, start, length, t) in ITEMS:
        if t == tab: cols.append((name, T(length) if length <= 255 else M))
    return cols + extra
EXTRA = {
 1: [('NameX', T(100))] + [('PROJECT%d' % i, T(1)) for i in range(1, 21)] + [ ('Completed', T(1)), ('DateCaseInitiated', T(8)),
     ('DateCreated', D), ('DateOffLoaded', D), ('AuditAbsRefID', L), ('AuditErrorCount', L), ('CaseFound', L), ('CaseSource', T(50)),
     ('AuditorComment', M), ('ReconcileComment', M), ('CountAsNotReported', Y), ('grpSite1', T(5)), ('grpSite2', T(5)), ('grpSite3', T(5)), ('MedRefID', T(10))],
 2: [('VendorName', T(10))] +
    [('CSSSF%dFlag' % i, Y) for i in range(1, 26)],
 3: [('DateFacUpdated', D)],
 4: [],
 5: [('PARRISH', T(7))],
 6: [],
}
for tab in range(1, 7):
    name = 'Abstracts' if tab == 1 else 'Abstracts_%d' % tab
    absplus.append(table(name, abstract_cols(tab, EXTRA[tab]), pk=['AbsRefID']))
for tab in range(1, 7):
    name = 'Audit' if tab == 1 else 'Audit_%d' % tab
    absplus.append(table(name, abstract_cols(tab, EXTRA[tab]), pk=['AbsRefID']))
# one row per audited abstract in each: the auditor's comments, classifications, discrepancies,
# reconciliation comments, types and errors, field by field (the columns of the abstract tables)
for fam in ('AuditorComments', 'Classifications', 'Discrepancys', 'Reconcile_Comments', 'Types', 'AuditErrors'):
    for tab in range(1, 7):
        name = fam if tab == 1 else '%s_%d' % (fam, tab)
        absplus.append(table(name, [(c, M if t.startswith('TEXT') and fam in ('AuditorComments', 'Reconcile_Comments') else t)
                                    for c, t in abstract_cols(tab, [])], pk=['AbsRefID']))
absplus.append(table('Projects', [('ProjectID', L), ('ProjectName', T(50))]))
absplus.append(table('AuditDatabases', [('AuditDBName', T(255)), ('DisplayID', L)]))
absplus.append(table('ChallengeQuestions', [('ID', C), ('Question', T(255))]))
absplus.append(insert('ChallengeQuestions', ['Question'], [('What is the name of the street you grew up on?',),
    ('What was the name of your first pet?',), ('In what city were you born?',), ('What was the make of your first car?',),
    ('What is the middle name of your oldest sibling?',)]))
absplus.append(table('ChallengeAnswers', [('UserID', T(50)), ('ChallengeID', L), ('Answer', T(255))]))
absplus.append(table('UserPreference', [('UserID', T(50)), ('PreferenceID', L)]))
absplus.append(table('AbstractLock', [('AbsRefID', L), ('UserID', T(50)), ('DateTimeStamp', D)]))
absplus.append(table('MType_Record', [('AbsRefID', L)]))
absplus.append(table('MType_Record_ExportLog', [('ID', C), ('AbsRefID', L)]))
absplus.append(table('MType_Record_Field', [('FieldName', T(50)), ('NAACCR_Item_No', L)]))
absplus.append(table('MType_ChangeLog', [('ID', C), ('FieldName', T(50)), ('FieldNumber', L), ('FieldOldValue', M),
    ('FieldNewValue', M), ('UserID', T(50)), ('DateRecorded', D), ('GroupID', L), ('AbsRefID', L)]))
PRT = [('AbsRefID', L), ('Label', T(100)), ('Name', T(100)), ('num', L), ('RepHosp', T(10)), ('Section', T(50)), ('Value', M), ('seq', L)]
absplus.append(table('PrtFile', PRT))
absplus.append(table('AuditPrintFile', PRT + [('Audit', T(10)), ('Error', T(10)), ('AuditComment', M), ('Classification', T(100)),
    ('Discrepancy', T(100)), ('Type', T(100)), ('ReconcileComment', M), ('SSN', T(11)), ('MRN', T(11)), ('Auditor', T(50))]))
absplus.append(table('AuditDataQualityPrt', [('FieldName', T(100)), ('MinorCount', L), ('MajorCount', L), ('Percents', F),
    ('Section', T(50)), ('FieldOrder', L), ('SectionOrder', L)]))
absplus.append(table('AuditCasefindingResults', [('Caption', T(100)), ('Total', L), ('Percents', F)]))
absplus.append(table('ImportLog', [('ID', C), ('ImportDate', D), ('UserID', T(50)), ('FileName', T(255)), ('TotalRecords', L),
    ('RecordsImported', L)]))
absplus.append(table('ExportLog', [('ExportLogID', C), ('DateExported', D), ('UserID', T(50)), ('Type', T(20)), ('ExportFieldsID', L),
    ('RecordCount', L), ('FileName', T(255)), ('SQLtext', M), ('RegIDs', M), ('Comments', M)]))
DISC = [('Classification', 'Classifications', ['Major', 'Minor', 'No error']),
        ('Discrepancy', 'Discrepancies', ['Coding error', 'Missing information', 'Transcription error']),
        ('Discrepancy_CS', 'Collaborative Stage discrepancies', ['CS extension', 'CS lymph nodes', 'CS site-specific factor']),
        ('Discrepancy_Date', 'Date discrepancies', ['Date of diagnosis', 'Date of first contact']),
        ('Discrepancy_Hist', 'Histology discrepancies', ['Behavior', 'Grade', 'Histologic type']),
        ('Discrepancy_Psite', 'Primary site discrepancies', ['Laterality', 'Subsite']),
        ('Discrepancy_RX', 'Treatment discrepancies', ['Chemotherapy', 'Radiation', 'Surgery'])]
absplus.append(table('AuditDiscrepancyTables', [('TableName', T(50)), ('TableDescription', T(100))]))
absplus.append(insert('AuditDiscrepancyTables', ['TableName', 'TableDescription'], [(t, d) for t, d, v in DISC] + [('CaseSource', 'Case sources')]))
# the audit-table screen edits the case sources here (on AbsPlus) before copying Master's into the audit databases
absplus.append(table('CaseSource', [('ID', C), ('Label', T(100))]))
absplus.append(insert('CaseSource', ['Label'], [('Pathology reports',), ('Disease index',), ('Radiation oncology log',)]))
for t, d, v in DISC:
    absplus.append(table(t, [('ID', C), ('Label', T(100))]))
    absplus.append(insert(t, ['Label'], [(x,) for x in v]))


# ---------------------------------------------------------------- Master.mdb
master = []
DV = [('NorthConVersion', T(20)), ('CSVersion', T(20)), ('EDITS_Version', T(20)), ('DBVersion', T(20))]
master.append(table('Database_Version', DV))
master.append(insert('Database_Version', [c for c, t in DV], [('2.1', '020550', '21D', '21.0')]))
HF = [('ContextSensitiveHelp', T(255)), ('LocalDataDictionary', T(255)), ('MainHelp', T(255)), ('NAACCRDataDictionary', T(255)), ('ReportHelp', T(255))]
master.append(table('HelpFile', HF))
master.append(insert('HelpFile', [c for c, t in HF], [('AbstractPlus.chm', 'DataDictionary.chm', 'AbstractPlus.chm', 'NAACCR_DataDictionary.pdf', 'Reports.chm')]))
master.append(table('AutoupdateSource', [('ID', C), ('UpdateCheckURL', T(255))]))
master.append(insert('AutoupdateSource', ['UpdateCheckURL'], [('http://127.0.0.1:8765/AvailableUpdateInfo.xml',)]))
master.append(table('NAACCR Versions', [('VersionID', T(10)), ('ColVersionID', L), ('LenAbstract', L), ('LenConfidential', L), ('LenIncidence', L)]))
master.append(insert('NAACCR Versions', ['VersionID', 'ColVersionID', 'LenAbstract', 'LenConfidential', 'LenIncidence'],
    [('180', 17, 24194, 6154, 4048), ('210', 17, 24194, 6154, 4048)]))
master.append(table('FieldMessages', [('MsgID', L), ('NAACCR_ITEM_NO', L), ('Message', M)]))
master.append(insert('FieldMessages', ['MsgID', 'NAACCR_ITEM_NO', 'Message'], [
    (1, 390, 'Date of Diagnosis: the date of the first diagnosis of this cancer, as YYYYMMDD.'),
    (2, 400, 'Primary Site: the ICD-O-3 topography code of the site of origin.'),
    (3, 522, 'Histologic Type ICD-O-3: the four-digit morphology code of the tumor.')]))
master.append(table('CountyTab', [('CountyState', T(2)), ('CountyNum', T(3)), ('CountyName', T(50))]))
master.append(insert('CountyTab', ['CountyState', 'CountyNum', 'CountyName'], [
    ('NY', '001', 'Albany'), ('NY', '005', 'Bronx'), ('NY', '047', 'Kings'), ('NY', '061', 'New York'), ('CA', '037', 'Los Angeles')]))
def lookup(name, rows):
    master.append(table(name, [('value', T(10)), ('Label', T(255)), ('preferred', Y)]))
    master.append(insert(name, ['value', 'Label', 'preferred'], [(v, l, True) for v, l in rows]))
lookup('RPSites', [('C180', 'Cecum'), ('C341', 'Upper lobe, lung'), ('C500', 'Nipple'), ('C504', 'Upper-outer quadrant of breast'), ('C619', 'Prostate gland')])
# histology with behavior: value + '/' + strHistologyBehaviour is the code the grids show
HIST = [('id', C), ('value', T(4)), ('strHistologyBehaviour', T(1)), ('Label', T(255)), ('preferred', Y)]
for t, rows in (('Histology2', [('8000', '3', 'Neoplasm, malignant'), ('8140', '2', 'Adenocarcinoma in situ'), ('8140', '3', 'Adenocarcinoma, NOS'),
                                ('8500', '2', 'Intraductal carcinoma, noninfiltrating, NOS'), ('8500', '3', 'Infiltrating duct carcinoma')]),
                ('Histology3', [('8000', '3', 'Neoplasm, malignant'), ('8070', '3', 'Squamous cell carcinoma, NOS'), ('8140', '2', 'Adenocarcinoma in situ, NOS'),
                                ('8140', '3', 'Adenocarcinoma, NOS'), ('8500', '2', 'Ductal carcinoma in situ, NOS'), ('8500', '3', 'Infiltrating duct carcinoma, NOS')])):
    master.append(table(t, HIST))
    master.append(insert(t, ['value', 'strHistologyBehaviour', 'Label', 'preferred'], [r + (True,) for r in rows]))
lookup('SexTab', [('1', 'Male'), ('2', 'Female'), ('3', 'Other (intersex, disorders of sexual development/DSD)'), ('4', 'Transsexual, NOS'), ('9', 'Not stated/Unknown')])
lookup('MaritalTab', [('1', 'Single (never married)'), ('2', 'Married'), ('3', 'Separated'), ('4', 'Divorced'), ('5', 'Widowed'), ('9', 'Unknown')])
lookup('RaceTab', [('01', 'White'), ('02', 'Black'), ('03', 'American Indian, Aleutian, or Eskimo'), ('04', 'Chinese'), ('99', 'Unknown')])
lookup('HispanicTab', [('0', 'Non-Spanish; non-Hispanic'), ('1', 'Mexican'), ('2', 'Puerto Rican'), ('3', 'Cuban'), ('9', 'Unknown whether Spanish or not')])
lookup('LateralityTab', [('0', 'Not a paired site'), ('1', 'Right: origin of primary'), ('2', 'Left: origin of primary'), ('9', 'Paired site, but no information concerning laterality')])
lookup('BehaviorTab', [('0', 'Benign'), ('1', 'Uncertain whether benign or malignant'), ('2', 'Carcinoma in situ'), ('3', 'Malignant, primary site')])
lookup('DxConfirmTab', [('1', 'Positive histology'), ('2', 'Positive cytology'), ('8', 'Clinical diagnosis only'), ('9', 'Unknown whether microscopically confirmed')])
lookup('VitalStatusTab', [('0', 'Dead'), ('1', 'Alive')])
lookup('ClassCaseTab', [('00', 'Initial diagnosis at reporting facility AND all treatment or a decision not to treat was done elsewhere'),
    ('10', 'Initial diagnosis at the reporting facility or in a staff physician office AND part or all of first course treatment'),
    ('14', 'Initial diagnosis at the reporting facility AND all first course treatment'), ('99', 'Nonanalytic case of unknown relationship to facility')])
lookup('Place_BirthTab', [('USA', 'United States'), ('CAN', 'Canada'), ('MEX', 'Mexico'), ('ZZU', 'Unknown')])
lookup('Place_DeathTab', [('USA', 'United States'), ('CAN', 'Canada'), ('MEX', 'Mexico'), ('ZZU', 'Unknown')])
master.append(table('tblcontrol', [('table_name', T(50)), ('sort', T(50))]))
TBLCONTROL = [(t, 'CODE') for t in sorted(set(TLOOKUP.values()))]
master.append(insert('tblcontrol', ['table_name', 'sort'], TBLCONTROL))
master.append(table('CaseSource', [('value', T(10)), ('Label', T(100))]))
CASESOURCES = [('PATH', 'Pathology reports'), ('DIS', 'Disease index'), ('RAD', 'Radiation oncology log')]
master.append(insert('CaseSource', ['value', 'Label'], CASESOURCES))
master.append(table('Derived_Field', [('ID', C), ('Derived_Fields', T(10)), ('Derived_Type', T(20))]))
master.append(insert('Derived_Field', ['Derived_Fields', 'Derived_Type'], [('3650', 'NPCR'), ('3655', 'NPCR')]))
master.append(table('DataItemCopyMap', [('ID', C), ('NAACCRItemNumber1', L), ('NAACCRItemNumber2', L)]))
# a value keyed into the first item (RX Hosp--Surg Prim Site) is copied into the second (RX Summ--Surg Prim Site)
master.append(insert('DataItemCopyMap', ['NAACCRItemNumber1', 'NAACCRItemNumber2'], [(670, 1290)]))
master.append(table('datamove', [('naaccr_item_no', L), ('FieldStart', L), ('FieldStop', L)]))
for t in ('SurgeryText', 'NeoadjuvantText'):
    master.append(table(t, [('TableName', T(50)), ('TextType', T(20)), ('TextValue', M), ('Seq', L)]))
for t in ('SurgeryLookup', 'NeoadjuvantLookup'):
    master.append(table(t, [('TableName', T(50)), ('Code', T(10)), ('Description', T(255)), ('Seq', L)]))
master.append(table('PARRISHTab', [('value', T(10)), ('Label', T(255)), ('preferred', Y)]))
master.append(table('Naaccrrecvertab', [('Value', T(3)), ('Label', T(50))]))
master.append(insert('Naaccrrecvertab', ['Value', 'Label'], [('210', 'NAACCR version 21'), ('180', 'NAACCR version 18')]))

# ---------------------------------------------------------------- Local.mdb
local = []
DOC = [('DOCID', T(8)), ('LASTNAME', T(35)), ('FIRSTNAME', T(25)), ('ADDRESS1', T(60)), ('ADDRESS2', T(60)), ('ADDRESSNAME', T(60)),
    ('CITY', T(50)), ('STATE', T(2)), ('ZIPCODE', T(9)), ('PHONE', T(10)), ('SPECIALTY', T(50)), ('PRACTICE', T(60)), ('PATHLOC', T(10)),
    ('SUPRESSLET', Y), ('NPICode', T(10))]
local.append(table('DoctorQuery', DOC))
HOSP = [('Value', T(10)), ('Label', T(100)), ('Etiqueta', T(100)), ('NPICode', T(10)), ('ContactName', T(50)), ('Phone', T(10))]
local.append(table('HospCodes', HOSP))
# the lookups read their sort order (CODE or DESC) here, on the Local connection
local.append(table('tblcontrol', [('table_name', T(50)), ('sort', T(50))]))
local.append(insert('tblcontrol', ['table_name', 'sort'], TBLCONTROL))

# ---------------------------------------------------------------- Audit.mdb (template)
audit = []
for name in ('Preferences', 'DisplayFields', 'CriticalFields', 'EditConfigExceptions', 'Sections'):
    pass
audit.append(table('Preferences', PREF, pk=['displayid']))
audit.append(insert('Preferences', [c for c, t in PREF], [r for r in PREF_ROWS if r[1] == 2]))
audit.append(table('DisplayFields', DF, pk=['DisplayID', 'NAACCR_Item_No']))
audit.append(insert('DisplayFields', [c for c, t in DF], [r for r in DF_ROWS if r[0] == 2]))
audit.append(table('CriticalFields', [('DisplayID', L), ('NAACCR_Item_No', L)], pk=['DisplayID', 'NAACCR_Item_No']))
audit.append(insert('CriticalFields', ['DisplayID', 'NAACCR_Item_No'], [r for r in CF_ROWS if r[0] == 2]))
audit.append(table('EditConfigExceptions', [('DisplayID', L), ('EditName', T(100)), ('NoSkip', Y), ('SkipEmpty', Y),
    ('SkipFail', Y), ('Suppress', Y), ('SuppressWarn', Y)]))
audit.append(table('Sections', SECT) + SECT_TRIGGER)
audit.append(insert('Sections', ['SectionName', 'SectionOrder'], SECTIONS))
audit.append(table('FieldMessages', [('MsgID', L), ('NAACCR_ITEM_NO', L), ('Message', M)]))
audit.append(table('CaseSource', [('value', T(10)), ('Label', T(100))]))
audit.append(insert('CaseSource', ['value', 'Label'], CASESOURCES))
audit.append(table('HospCodes', HOSP))
audit.append(table('Projects', [('ProjectID', L), ('ProjectName', T(50))]))
audit.append(table('AuditDatabases', [('AuditDBName', T(255)), ('DisplayID', L)]))
audit.append(table('ExtractFields', [('ExtractID', L), ('Field', L), ('ExtractName', T(50)), ('seq', L)]))
audit.append(table('AuditDiscrepancyTables', [('TableName', T(50)), ('TableDescription', T(100))]))
for t, d, v in DISC:
    audit.append(table(t, [('ID', C), ('Label', T(100))]))
audit.append(table('Users', USERS))
audit.append(table('PasswordHistory', PWH))
audit.append(table('ChallengeQuestions', [('ID', C), ('Question', T(255))]))
audit.append(table('ChallengeAnswers', [('UserID', T(50)), ('ChallengeID', L), ('Answer', T(255))]))

DBS = {'AbsPlus': absplus, 'Custom': custom, 'Master': master, 'Local': local, 'Audit': audit}
