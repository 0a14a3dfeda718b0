using System;
using System.Data;
using System.IO;
using System.Linq;
using AbstractPlus.Common;
using AbstractPlus.XMLAbstract;
using Xunit;

namespace AbstractPlus.Tests
{
    /// <summary>What the import rests on in 003 (Common) and 013 (XMLAbstract): the log folder the XML validation writes to, the records read from a NAACCR XML file.</summary>
    public class ImportExportTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "ImportExportTests" + Guid.NewGuid().ToString("N"));

        static ImportExportTests()
        {
            // The Common classes read MyConfig.cfg first, as the program does (a later read in the
            // process adds its rows behind those read first).
            MyConfig.Initialize(Path.Combine(TestDatabases.Create(), "MyConfig.cfg"));
        }

        public ImportExportTests()
        {
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        [Fact]
        public void LogFolderIsSetAlsoWhenItExistsAlready()
        {
            Directory.CreateDirectory(Path.Combine(folder, "Logs"));
            FileFolderPath.LogFolderPath = null;
            Assert.True(CriticalFolder.CreateLogFolder(folder));
            Assert.Equal(Path.Combine(folder, "Logs"), FileFolderPath.LogFolderPath);
            Assert.All(new[] { "System", "Imports", "Reviewable" }, d => Assert.True(Directory.Exists(Path.Combine(folder, "Logs", d))));
            Assert.False(CriticalFolder.CreateLogFolder(Path.Combine(folder, "missing")));
        }

        [Fact]
        public void XmlTumorsCarryTheRecordTypeAndVersionOfTheFile()
        {
            string dictionaries = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data_Dictionary");
            NAACCRDictionary.BaseDictCurrentFilename = Path.Combine(dictionaries, "naaccr-dictionary-210.xml");
            NAACCRDictionary.UserDictCurrentFilename = Path.Combine(dictionaries, "user-defined-naaccr-dictionary-210.xml");
            NAACCRDictionary.RegistryPlusDictionaryFilename = "";
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (!Directory.Exists(Path.Combine(dir.FullName, "tests", "data", "import"))) dir = dir.Parent;
            string file = Path.Combine(dir.FullName, "tests", "data", "import", "naaccr21.xml");

            DataTable items = new Version210("210", "NAACCR 21", "").ImportAbstract(file);
            Func<int, string[]> values = item => items.Select("NAACCRItemNumber = " + item, "RecordID").Select(r => r["FieldValue"].ToString()).ToArray();
            // Attributes of the root element, not Item elements: each tumor's record carries them.
            Assert.Equal(new[] { "A", "A" }, values(10));
            Assert.Equal(new[] { "210", "210" }, values(50));
            // Items of the header, the patient and the tumor.
            Assert.Equal(new[] { "0000012345", "0000012345" }, values(40));
            Assert.Equal(new[] { "SMITH", "JONES" }, values(2230));
            Assert.Equal(new[] { "C504", "C619" }, values(400));
        }
    }
}
