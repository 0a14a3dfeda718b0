using System;
using System.Data;
using System.IO;
using System.Linq;
using AbstractPlus.Common;
using AbstractPlus.XMLAbstract;
using Xunit;

namespace AbstractPlus.Tests
{
    /// <summary>NAACCR abstracts in part 003 (Common) and 013 (XMLAbstract): flat and XML files, validation, v18 to v21.</summary>
    public class CommonTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "CommonTests" + Guid.NewGuid().ToString("N"));

        private static readonly string Databases = TestDatabases.Create();

        static CommonTests()
        {
            // The program reads MyConfig.cfg before anything else; the Common classes rely on it.
            MyConfig.Initialize(Path.Combine(Databases, "MyConfig.cfg"));
            MyConfig.SetOption("AccessDatabasePath", Databases);
        }

        public CommonTests()
        {
            Directory.CreateDirectory(Path.Combine(folder, "System"));
            // The dictionary builder keeps the connections of the first databases read in the
            // process (another test's, maybe deleted since): it is given this class's.
            MyConfig.SetOption("AccessDatabasePath", Databases);
            typeof(NAACCRDictionary).GetField("dbConnection", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).SetValue(null, new DBConnection());
            string dictionaries = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data_Dictionary");
            NAACCRDictionary.BaseDictPreviousFilename = Path.Combine(dictionaries, "naaccr-dictionary-180.xml");
            NAACCRDictionary.BaseDictCurrentFilename = Path.Combine(dictionaries, "naaccr-dictionary-210.xml");
            NAACCRDictionary.UserDictPreviousFilename = "";
            NAACCRDictionary.UserDictCurrentFilename = "";
            NAACCRDictionary.RegistryPlusDictionaryFilename = "";
            FileFolderPath.LogFolderPath = folder;
            NAACCRDictionary.ControlTableName = "NCCRV210";
            NAACCRDictionary.LayoutName = "NAACCR 21";
            NAACCRDictionary.MetaFileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EDITS", "NAACCR21.smf");
        }

        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        /// <summary>A v18 type A record (24194 columns) with a few items at their places in the v18 dictionary.</summary>
        private static string V18Record()
        {
            var v18 = new XMLExchangePlus.NAACCRDictionary();
            v18.LoadDictionary(NAACCRDictionary.BaseDictPreviousFilename, true);
            char[] record = new string(' ', 24194).ToCharArray();
            Action<string, string> put = (id, value) => value.CopyTo(0, record, v18._dictionaryItems[id].ColumnStart - 1, value.Length);
            put("recordType", "A"); put("registryType", "1"); put("naaccrRecordVersion", "180"); put("registryId", "0000001234");
            put("patientIdNumber", "00000042"); put("dateOfDiagnosis", "20210315"); put("primarySite", "C509");
            put("histologicTypeIcdO3", "8500"); put("nameLast", "SMITH"); put("nameFirst", "JANE"); put("socialSecurityNumber", "123456789");
            return new string(record);
        }

        private string NaaccrXml(string dateOfDiagnosis, string firstSite = "C619")
        {
            string file = Path.Combine(folder, "abstracts.xml");
            File.WriteAllText(file,
                "<?xml version=\"1.0\"?>\n<NaaccrData baseDictionaryUri=\"http://naaccr.org/naaccrxml/naaccr-dictionary-210.xml\" recordType=\"A\" xmlns=\"http://naaccr.org/naaccrxml\">\n" +
                " <Patient><Item naaccrId=\"patientIdNumber\">00000042</Item>\n" +
                "  <Tumor><Item naaccrId=\"primarySite\">" + firstSite + "</Item></Tumor>\n" +
                "  <Tumor><Item naaccrId=\"primarySite\">C509</Item><Item naaccrId=\"dateOfDiagnosis\">" + dateOfDiagnosis + "</Item></Tumor>\n" +
                " </Patient>\n</NaaccrData>\n");
            return file;
        }

        [Fact]
        public void FlatRecordWrittenToNaaccrXmlReadsBack()
        {
            string flat = Path.Combine(folder, "v18.txt"), xml = Path.Combine(folder, "v21.xml");
            File.WriteAllText(flat, V18Record() + "\r\n");

            DataTable written = new Version180("210", "", "").ImportAbstract(flat, xml, "A", "1");
            DataTable read = new Version210("210", "", "").ImportAbstract(xml);

            Assert.NotNull(written);
            Func<string, string> value = id => read.Select("XML_NAACCR_ID = '" + id + "'").Single()["FieldValue"].ToString();
            Assert.Equal("C509", value("primarySite"));
            Assert.Equal("20210315", value("dateOfDiagnosis"));
            Assert.Equal("SMITH", value("nameLast"));
            Assert.Equal("0000001234", value("registryId"));
            Assert.Equal("", value("laterality"));
            Assert.All(read.Rows.Cast<DataRow>(), r => Assert.Equal(1, r["RecordID"]));
        }

        [Fact]
        public void ValidationReportsABadValueAndCountsAGoodFile()
        {
            string message = "";
            Assert.False(XMLFile.IsValidXMLAbstract(NaaccrXml("20211340"), "", ref message));
            Assert.StartsWith("dateOfDiagnosis | Error", message);
            Assert.Throws<Exception>(() => AbstractFile.GetXMLAbstractInfo(NaaccrXml("20211340")));

            // The bad value is on the patient's first tumor, the last one is clean.
            Assert.False(XMLFile.IsValidXMLAbstract(NaaccrXml("20210315", "C61999"), "", ref message));
            Assert.Throws<Exception>(() => AbstractFile.GetXMLAbstractInfo(NaaccrXml("20210315", "C61999")));

            message = "";
            Assert.True(XMLFile.IsValidXMLAbstract(NaaccrXml("20210315"), "", ref message));
            // The log holds this run's entries alone, not the tail of the earlier run's error.
            Assert.DoesNotContain("Error found", File.ReadAllText(Path.Combine(FileFolderPath.LogFolderPath, "System", "XMLValidationErrors.txt")));
            AbstractFile info = AbstractFile.GetXMLAbstractInfo(NaaccrXml("20210315"));
            Assert.Equal("210", info.NAACCRVersion);
            Assert.Equal("A", info.RecordType);
            Assert.Equal(1, info.TotalPatient);
            Assert.Equal(2, info.TotalTumorAbstract);
        }

        [Fact]
        public void V18RecordConvertsToV21Items()
        {
            var converter = new nconv21.NorthCon21();
            Assert.True(converter.InitializeForRecordConversion(NAACCRDictionary.BaseDictPreviousFilename, "", NAACCRDictionary.BaseDictCurrentFilename, ""));

            var v21 = new Version180("180", "", "").ConvertFromV180ToV210(V18Record(), converter);

            Assert.Equal("SMITH", v21[2230].DataValue);
            Assert.Equal("123456789", v21[2320].DataValue);
            Assert.Equal("C509", v21[400].DataValue);
            Assert.Equal(554, v21[400].ColumnStart);
            Assert.Equal("", v21[2158].DataValue);
            Assert.Equal("180", v21[50].DataValue);
        }

        [Fact]
        public void StartupControlTableTakesColumnsFromTheXmlDictionary()
        {
            NAACCRDictionary.UserDictCurrentFilename = Path.Combine(Path.GetDirectoryName(NAACCRDictionary.BaseDictCurrentFilename), "user-defined-naaccr-dictionary-210.xml");
            var dictionary = new DataTable();
            dictionary.Columns.Add("FieldNumber", typeof(int));
            dictionary.Rows.Add(10);
            dictionary.Rows.Add(400);

            DataTable control = NAACCRDictionary.GetNAACCRDictionary(ref dictionary);

            Func<int, DataRow> item = number => control.Select("FieldNumber = " + number).Single();
            Assert.Equal("554", item(400)["FieldStart"]);
            Assert.Equal(1, item(400)["FieldIndex"]);
            Assert.Equal("4049", item(2230)["FieldStart"]);
            Assert.Equal(-1, item(2230)["FieldIndex"]);
            Assert.Equal("605", item(10000)["FieldStart"]);
        }

        [Fact]
        public void FlatFileDetailIsReadForV18Only()
        {
            string flat = Path.Combine(folder, "v18.txt");
            File.WriteAllText(flat, V18Record() + "\r\n" + V18Record() + "\r\n");
            AbstractFile detail = AbstractFile.GetFlatAbstractDetail(flat);
            Assert.Equal("180", detail.NAACCRVersion);
            Assert.Equal("A", detail.RecordType);
            Assert.Equal(2, detail.TotalTumorAbstract);

            string v21 = Path.Combine(folder, "v21.txt");
            File.WriteAllText(v21, V18Record().Substring(0, 16) + "210" + V18Record().Substring(19) + "\r\n");
            Assert.Null(AbstractFile.GetFlatAbstractDetail(v21));
        }

        [Fact]
        public void MyConfigOptionIsStoredAndReadAgain()
        {
            string file = Path.Combine(folder, "MyConfig.cfg");
            File.WriteAllText(file, "<ConfigOpt><ConfigValues><OptionName>IsDebugMode</OptionName><OptionValue>False</OptionValue></ConfigValues></ConfigOpt>");
            MyConfig.Initialize(file);

            MyConfig.SetOption("IsDebugMode", "True");
            MyConfig.SetOption("TempFolderPath", folder);
            MyConfig.Store();

            var stored = new AbstractPlus.Utility.Configuration();
            stored.Initialize(file);
            Assert.Equal("True", stored.GetOption("IsDebugMode"));
            Assert.Equal(folder, stored.GetOption("TempFolderPath"));
            Assert.Equal("", MyConfig.GetOption("NoSuchOption"));
        }
    }
}
