// Stand-in for the TNM 7th edition staging library TNM_Staging: the TNM_Stage object that
// AbstractPlus creates with New and calls late-bound, with the members it calls. Schemas, their
// required data items and their tables (codes of T, N, M and the stage groups) come from the data
// file TNM7Schemas.txt beside this assembly; CalculateStage finds the stage group row that the
// card's T, N, M (and any other column's data element) match.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace TNM_Staging
{
    public class TNM_Stage
    {
        private class SchemaDefinition
        {
            public TNMSchema Schema;
            public string Sites, Hists, Discriminator;
            public List<TableInfo> Required = new List<TableInfo>();
        }

        private static readonly List<SchemaDefinition> schemas = Load();

        private static List<SchemaDefinition> Load()
        {
            // SCHEMA|title|sites|histologies|SSF25 codes that choose it (blank: none needed)
            // REQUIRED|NAACCR item|data element
            // TABLE|data element|title|subtitle|columns as Title=DataElement or Title=* (the
            //   description) or Title (a code), split by ';'   then ROW|cells
            var list = new List<SchemaDefinition>();
            string file = Path.Combine(Path.GetDirectoryName(typeof(TNM_Stage).Assembly.Location), "TNM7Schemas.txt");
            SchemaDefinition s = null;
            TNMTable t = null;
            foreach (string raw in File.ReadAllLines(file))
            {
                if (raw.Length == 0 || raw[0] == '#') continue;
                string[] f = raw.Split('|');
                switch (f[0])
                {
                    case "SCHEMA":
                        s = new SchemaDefinition
                        {
                            Schema = new TNMSchema { SchemaNumber = list.Count + 1, Title = f[1] },
                            Sites = f[2], Hists = f[3], Discriminator = f[4]
                        };
                        list.Add(s);
                        break;
                    case "REQUIRED":
                        s.Required.Add(new TableInfo { naaccrItemNumber = int.Parse(f[1]), dataElement = Element(f[2]) });
                        break;
                    case "TABLE":
                        t = new TNMTable { DataElement = Element(f[1]), Title = f[2], Subtitle = f[3] };
                        foreach (string c in f[4].Split(';'))
                        {
                            string[] p = c.Split('=');
                            t.Columns.Add(new TNMTableColumn
                            {
                                Title = p[0],
                                ColumnName = p.Length > 1 && p[1] != "*" ? p[1] : p[0],
                                IsDescription = p.Length > 1 && p[1] == "*"
                            });
                        }
                        s.Schema.Tables.Add(t);
                        break;
                    case "ROW":
                        t.AddRow().Codes = f.Skip(1).ToList();
                        break;
                }
            }
            return list;
        }

        private static DataElement Element(string name) => (DataElement)Enum.Parse(typeof(DataElement), name);

        /// <summary>Is code in a list of codes and ranges like "C500-C509,C619"; "*" is any.</summary>
        private static bool InList(string list, string code)
        {
            code = (code ?? "").Trim().ToUpperInvariant();
            if (list == "*") return true;
            if (code.Length == 0) return false;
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

        private static SchemaDefinition At(int schemaNumber) =>
            schemaNumber >= 1 && schemaNumber <= schemas.Count ? schemas[schemaNumber - 1] : null;

        /// <summary>The schema of the card's site and histology; when several share them, its
        /// SSF25 chooses, and without it the discriminator element is named.</summary>
        public ErrorCode GetSchemaNumber(Datacard card, ref int schemaNumber, ref DataElement discriminator)
        {
            schemaNumber = 0;
            var atSite = schemas.Where(s => InList(s.Sites, card.site)).ToList();
            var candidates = atSite.Where(s => InList(s.Hists, card.histology)).ToList();
            if (candidates.Count == 0) return ErrorCode.SITE_HISTOLOGY_IS_NOT_STAGED;
            if (candidates.Count > 1)
            {
                discriminator = DataElement.SiteSpecificFactor25;
                var chosen = candidates.Where(s => InList(s.Discriminator, card.ssf25)).ToList();
                if (chosen.Count == 0)
                {
                    schemaNumber = candidates[0].Schema.SchemaNumber;
                    return ErrorCode.DISCRIMINATOR_INFO_MISSING;
                }
                candidates = chosen;
            }
            schemaNumber = candidates[0].Schema.SchemaNumber;
            return ErrorCode.NONE;
        }

        public ErrorCode GetSchema(int schemaNumber, ref TNMSchema schema)
        {
            schema = At(schemaNumber)?.Schema;
            return schema == null ? ErrorCode.Error : ErrorCode.Success;
        }

        public List<TableInfo> GetRequiredDataItems(int schemaNumber) => At(schemaNumber)?.Required ?? new List<TableInfo>();

        public ErrorCode GetTableByRole(int schemaNumber, TNMTableRole role, ref TNMTable table) =>
            GetTableByDataElement(schemaNumber, (DataElement)role, ref table);

        public ErrorCode GetTableByDataElement(int schemaNumber, DataElement element, ref TNMTable table)
        {
            table = At(schemaNumber)?.Schema.Tables.FirstOrDefault(t => t.DataElement == element);
            return table == null ? ErrorCode.NoDataInSourceTable : ErrorCode.Success;
        }

        /// <summary>Derives the clinical and the pathologic stage group of the card; each side's
        /// error comes back in its own argument. A pathologic M left blank takes the clinical M.</summary>
        public ErrorCode CalculateStage(Datacard card, ref ErrorCode clinicalError, ref ErrorCode pathologicError)
        {
            int number = 0;
            DataElement discriminator = (DataElement)(-1);
            ErrorCode e = GetSchemaNumber(card, ref number, ref discriminator);
            if (e != ErrorCode.NONE) return e == ErrorCode.DISCRIMINATOR_INFO_MISSING ? ErrorCode.NoSchemaTypeSelected : ErrorCode.SchemaNotFound;
            var schema = At(number).Schema;
            string pathM = card.path_M;
            if (string.IsNullOrWhiteSpace(pathM)) card.path_M = card.clinical_M;
            try
            {
                card.derived_clinical_stage = Stage(schema, DataElement.ClinicalStage, card, out clinicalError);
                card.derived_path_stage = Stage(schema, DataElement.PathologicStage, card, out pathologicError);
            }
            finally
            {
                card.path_M = pathM;
            }
            return ErrorCode.NoError;
        }

        private static string Stage(TNMSchema schema, DataElement stage, Datacard card, out ErrorCode error)
        {
            error = ErrorCode.NoStageGroup;
            var table = schema.Tables.FirstOrDefault(t => t.DataElement == stage);
            if (table == null) return "";
            var inputs = table.Columns.Take(table.Columns.Count - 1).Select(c => (DataElement)Enum.Parse(typeof(DataElement), c.ColumnName)).ToList();
            foreach (DataElement input in inputs)
            {
                if (!string.IsNullOrWhiteSpace(card.Value(input))) continue;
                switch (input)
                {
                    case DataElement.ClinicalT: case DataElement.PathologicT: error = ErrorCode.NoDefaultTFound; break;
                    case DataElement.ClinicalN: case DataElement.PathologicN: error = ErrorCode.NoDefaultNFound; break;
                    case DataElement.ClinicalM: case DataElement.PathologicM: error = ErrorCode.NoDefaultMFound; break;
                    default: error = ErrorCode.NoSiteSpecificFactor; break;
                }
                return "";
            }
            foreach (TNMTableRow row in table.Rows)
            {
                bool match = true;
                for (int i = 0; i < inputs.Count && match; i++) match = InList(row.Codes[i], card.Value(inputs[i]));
                if (match)
                {
                    error = ErrorCode.NoError;
                    return row.Codes[inputs.Count];
                }
            }
            error = ErrorCode.NoStageFound;
            return "";
        }

        private static readonly Dictionary<ErrorCode, string> messages = new Dictionary<ErrorCode, string>
        {
            { ErrorCode.NoError, "No error" },
            { ErrorCode.Error, "Error" },
            { ErrorCode.SchemaNotFound, "No TNM schema for this site and histology" },
            { ErrorCode.NoSchemaTypeSelected, "A schema discriminator (SSF25) is needed to choose the schema" },
            { ErrorCode.NoDefaultTFound, "The T category is missing" },
            { ErrorCode.NoDefaultNFound, "The N category is missing" },
            { ErrorCode.NoDefaultMFound, "The M category is missing" },
            { ErrorCode.NoSiteSpecificFactor, "A site-specific factor the stage group needs is missing" },
            { ErrorCode.NoStageFound, "No stage group for this combination of T, N, M and factors" },
            { ErrorCode.NoStageGroup, "The schema has no stage group table" },
            { ErrorCode.NoDataInSourceTable, "The schema has no such table" },
        };

        public string FormatErrorCode(ErrorCode code) =>
            string.Format("{0} ({1}): {2}", code, (int)code, messages.TryGetValue(code, out string m) ? m : code.ToString().Replace("_", " "));
    }
}
