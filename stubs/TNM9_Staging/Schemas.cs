// Stand-in for the schema model of the 2018+ staging library TNM9_Staging (Schema, SchemaTable,
// SchemaTableColumn, DataItem, ErrorCode, AjccVersion), with the members AbstractPlus calls, and
// the reader of the schema data file TNM9Schemas.txt that the stand-in ships beside itself.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace TNM9_Staging
{
    /// <summary>Error codes of the staging calls; the numbers are the ones the program switches on.</summary>
    public enum ErrorCode
    {
        Success = 0,
        eErrSystemInit = 1,
        eErrSystem = 2,
        eErrSystemException = 3,
        eErrInvalidAlgorithm = 4,
        eErrInvalidSchemaIndex = 5,
        eErrInvalidSchemaID = 6,
        eErrInvalidSite = 7,
        eErrInvalidHist = 8,
        eErrInvalidBehavior = 9,
        eErrInvalidSex = 10,
        eErrInvalidYear = 11,
        eErrSchemaDisc1Missing = 12,
        eErrSchemaDisc2Missing = 13,
        eErrInvalidIndex = 14,
        eErrInvalidTableIndex = 15,
        eErrSchemaNotApplicable = 16,
        eErrVerifySchemaDisc1 = 17,
        eErrVerifySchemaDisc2 = 18,
        eErrTableNotFound = 22,
        eErrStageGroupNotDefined = 23,
        eErrStageGroupNotReportable = 24,
        eErrStageGroupError = 25,
        eErrStageGroupNotFound = 26,
        eErrStagingElementMissing = 27
    }

    /// <summary>A data item by its NAACCR item number.</summary>
    public enum DataItem
    {
        SchemaDiscriminator1 = 3926,
        SchemaDiscriminator2 = 3927
    }

    public class AjccVersion
    {
        public string AJCCApiVersionBase { get; set; }
        public string SchemaIdVersionCurrent { get; set; }
        public string AJCCCancerSurvApiVersionCurrent { get; set; }
    }

    public class SchemaTableColumn
    {
        public string Title { get; set; }
    }

    public class SchemaTable
    {
        public string Title { get; set; }
        public DataItem DataItem { get; set; }
        public string DefaultValue { get; set; }
        public List<string> Notes { get; set; } = new List<string>();
        public List<SchemaTableColumn> Columns { get; set; } = new List<SchemaTableColumn>();
        public List<List<string>> Data { get; set; } = new List<List<string>>();

        /// <summary>The program keeps a table where it wants text: its title.</summary>
        public static implicit operator string(SchemaTable table) => table?.Title;
    }

    public class Schema
    {
        public string ID { get; set; }
        public string Title { get; set; }
        public string ChapterNumber { get; set; }
        public List<SchemaTable> Tables { get; set; } = new List<SchemaTable>();
        public List<DataItem> SSDIs { get; set; } = new List<DataItem>();

        public SchemaTable GetTableByDataItem(DataItem item) => Tables.FirstOrDefault(t => t.DataItem == item);
    }

    /// <summary>One schema of the data file, for both algorithms: "eod" knows it by SchemaId,
    /// "tnm" by AjccId.</summary>
    internal class SchemaDefinition
    {
        public string SchemaId, AjccId, Title, Chapter, Sites, Hists, Disc1, Disc2, Edition;
        public List<int> SSDIs = new List<int>();
        public List<SchemaTable> Tables = new List<SchemaTable>();

        public string IdFor(string algorithm) => Schemas.IsTnm(algorithm) ? AjccId : SchemaId;

        public Schema ToSchema(string algorithm) => new Schema
        {
            ID = IdFor(algorithm),
            Title = Title,
            ChapterNumber = Chapter,
            Tables = Tables,
            SSDIs = SSDIs.Select(i => (DataItem)i).ToList()
        };
    }

    /// <summary>The data file TNM9Schemas.txt: VERSION, then SCHEMA lines each followed by its
    /// SSDI list and TABLE / NOTE / ROW lines (fields split by '|').</summary>
    internal static class Schemas
    {
        public static string LibraryVersion = "", BaseVersion = "", AjccVersion = "", SeerVersion = "";
        public static readonly List<SchemaDefinition> All = Load();

        public static bool IsTnm(string algorithm) => string.Equals(algorithm, "tnm", StringComparison.OrdinalIgnoreCase);

        public static bool IsAlgorithm(string algorithm) =>
            IsTnm(algorithm) || string.Equals(algorithm, "eod", StringComparison.OrdinalIgnoreCase);

        public static SchemaDefinition ById(string algorithm, string id) =>
            All.FirstOrDefault(s => s.IdFor(algorithm) == (id ?? "").Trim());

        private static List<SchemaDefinition> Load()
        {
            var list = new List<SchemaDefinition>();
            string file = Path.Combine(Path.GetDirectoryName(typeof(Schemas).Assembly.Location), "TNM9Schemas.txt");
            SchemaDefinition schema = null;
            SchemaTable table = null;
            foreach (string raw in File.ReadAllLines(file))
            {
                if (raw.Length == 0 || raw[0] == '#') continue;
                string[] f = raw.Split('|');
                switch (f[0])
                {
                    case "VERSION":
                        LibraryVersion = f[1]; BaseVersion = f[2]; AjccVersion = f[3]; SeerVersion = f[4];
                        break;
                    case "SCHEMA":
                        schema = new SchemaDefinition
                        {
                            SchemaId = f[1], AjccId = f[2], Title = f[3], Chapter = f[4], Sites = f[5],
                            Hists = f[6], Disc1 = f[7], Disc2 = f[8], Edition = f[9]
                        };
                        list.Add(schema);
                        break;
                    case "SSDI":
                        schema.SSDIs.AddRange(f.Skip(1).Select(int.Parse));
                        break;
                    case "TABLE":
                        table = new SchemaTable { DataItem = (DataItem)int.Parse(f[1]), Title = f[2], DefaultValue = f[3] };
                        table.Columns.AddRange(f[4].Split(';').Select(c => new SchemaTableColumn { Title = c }));
                        schema.Tables.Add(table);
                        break;
                    case "NOTE":
                        table.Notes.Add(f[1]);
                        break;
                    case "ROW":
                        table.Data.Add(f.Skip(1).ToList());
                        break;
                }
            }
            return list;
        }

        /// <summary>Is code in a list of codes and ranges like "C500-C509,C619"?</summary>
        public static bool InList(string list, string code)
        {
            code = (code ?? "").Trim();
            if (code.Length == 0 || string.IsNullOrEmpty(list)) return false;
            foreach (string part in list.Split(','))
            {
                string[] range = part.Split('-');
                if (range.Length == 2 && range[0].Length == code.Length && range[1].Length == code.Length)
                {
                    if (string.CompareOrdinal(code, range[0]) >= 0 && string.CompareOrdinal(code, range[1]) <= 0) return true;
                }
                else if (part == code) return true;
            }
            return false;
        }

        /// <summary>Chooses the schema of a case. On a discriminator error the first schema that
        /// the discriminator would choose between is returned, so its discriminator table can be
        /// shown.</summary>
        public static SchemaDefinition Find(string year, string site, string hist, string behavior, string sex,
            string disc1, string disc2, out ErrorCode error)
        {
            error = ErrorCode.Success;
            if (!int.TryParse((year ?? "").Trim(), out int y) || y < 2018) { error = ErrorCode.eErrInvalidYear; return null; }
            if (!InList("0-3", (behavior ?? "").Trim())) { error = ErrorCode.eErrInvalidBehavior; return null; }
            if (!string.IsNullOrWhiteSpace(sex) && !InList("1-6,9", sex.Trim())) { error = ErrorCode.eErrInvalidSex; return null; }
            var atSite = All.Where(s => InList(s.Sites, site)).ToList();
            if (atSite.Count == 0) { error = ErrorCode.eErrInvalidSite; return null; }
            var candidates = atSite.Where(s => InList(s.Hists, hist)).ToList();
            if (candidates.Count == 0) { error = ErrorCode.eErrInvalidHist; return null; }
            if (candidates.Count > 1)
            {
                if (string.IsNullOrWhiteSpace(disc1)) { error = ErrorCode.eErrSchemaDisc1Missing; return candidates[0]; }
                var chosen = candidates.Where(s => InList(s.Disc1, disc1)).ToList();
                if (chosen.Count == 0) { error = ErrorCode.eErrVerifySchemaDisc1; return candidates[0]; }
                candidates = chosen;
            }
            if (candidates.Count > 1)
            {
                if (string.IsNullOrWhiteSpace(disc2)) { error = ErrorCode.eErrSchemaDisc2Missing; return candidates[0]; }
                var chosen = candidates.Where(s => InList(s.Disc2, disc2)).ToList();
                if (chosen.Count == 0) { error = ErrorCode.eErrVerifySchemaDisc2; return candidates[0]; }
                candidates = chosen;
            }
            return candidates[0];
        }
    }
}
