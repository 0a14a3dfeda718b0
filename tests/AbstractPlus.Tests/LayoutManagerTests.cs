using System.Data;
using AbstractPlus.NAACCRLayout;
using Xunit;

namespace AbstractPlus.Tests
{
    public class LayoutManagerTests
    {
        private static DataTable ControlTable()
        {
            var t = new DataTable();
            foreach (var c in new[] { "FieldNumber", "FieldName", "FieldStart", "FieldStop", "FieldLength", "FieldAbstractTable",
                                      "FieldPatientTable", "FieldMedicalSumTable", "FieldDescription", "FieldPromptType", "FieldPromptIndex", "FieldJustify" })
                t.Columns.Add(c);
            t.Rows.Add("400", "PrimarySite", "554", "557", "4", "2", null, null, "Primary Site", "L", "RPSites", "L");
            t.Rows.Add("522", "Histology", "564", "567", "4", "8", "1", "4", "Histologic Type ICD-O-3", "L", "Histology3", "L");
            return t;
        }

        [Fact]
        public void LayoutIsBuiltFromTheControlTable()
        {
            var manager = new LayoutManager(ControlTable());
            Assert.Equal(2, manager.Layout.Count);
            var site = manager.Layout[400];
            Assert.Equal("PrimarySite", site.ItemShortName);
            Assert.Equal(554, site.ItemStart);
            Assert.Equal(4, site.ItemLength);
            Assert.Equal(0, site.ItemPatientTable);
            Assert.Equal("RPSites", site.ItemPromptValue);
        }

        [Fact]
        public void HighTableNumbersRaiseTheTableCounts()
        {
            var manager = new LayoutManager(ControlTable());
            Assert.Equal(4, manager.AbstractTables);
            Assert.Equal(3, manager.MedicalSumTables);
        }
    }
}
