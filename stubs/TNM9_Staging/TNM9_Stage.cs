// Stand-in for the 2018+ staging library TNM9_Staging: the managed TNM9_Stage object and the
// TNM9_Interop calls (which hand strings back as pointers to ANSI text, as a native library
// would), with the members AbstractPlus calls. Schemas come from the data file TNM9Schemas.txt.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace TNM9_Staging
{
    public class TNM9_Stage
    {
        public int NumSchemas(string algorithm, string edition) => Schemas.IsAlgorithm(algorithm) ? Schemas.All.Count : 0;

        public Schema GetSchema(string algorithm, string edition, int index) =>
            Schemas.IsAlgorithm(algorithm) && index >= 0 && index < Schemas.All.Count ? Schemas.All[index].ToSchema(algorithm) : null;

        public Schema GetSchemaByID(string algorithm, string edition, string schemaId) =>
            Schemas.IsAlgorithm(algorithm) ? Schemas.ById(algorithm, schemaId)?.ToSchema(algorithm) : null;

        /// <summary>The schema id ("eod") or AJCC id ("tnm") of a case; the edition of the schema
        /// found comes back in edition.</summary>
        public string GetSchemaID(string algorithm, string dxYear, string site, string histology, string behavior,
            string sex, string age, string discriminator1, string discriminator2, ref string edition, ref ErrorCode error)
        {
            if (!Schemas.IsAlgorithm(algorithm)) { error = ErrorCode.eErrInvalidAlgorithm; return null; }
            var schema = Schemas.Find(dxYear, site, histology, behavior, sex, discriminator1, discriminator2, out error);
            if (schema == null) return null;
            edition = schema.Edition;
            return schema.IdFor(algorithm);
        }

        public SchemaTable GetTableByDataItem(string algorithm, string edition, string schemaId, int naaccrItem) =>
            GetSchemaByID(algorithm, edition, schemaId)?.GetTableByDataItem((DataItem)naaccrItem);

        public List<DataItem> GetSSDIs(string algorithm, string edition, string schemaId) =>
            GetSchemaByID(algorithm, edition, schemaId)?.SSDIs ?? new List<DataItem>();

        public int TNM_GetSchemaIndexBySchemaID(string algorithm, string schemaId, ref ErrorCode error)
        {
            int errorCode = 0;
            int index = TNM9_Interop.TNM_GetSchemaIndexBySchemaID(algorithm, null, schemaId, ref errorCode);
            error = (ErrorCode)errorCode;
            return index;
        }

        public void GetVersion(out string libraryVersion, out string baseVersion)
        {
            libraryVersion = Schemas.LibraryVersion;
            baseVersion = Schemas.BaseVersion;
        }

        public string GetAJCCVersion() => Schemas.AjccVersion;

        public string GetSEERVersion() => Schemas.SeerVersion;
    }

    public static class TNM9_Interop
    {
        private static readonly Dictionary<string, IntPtr> texts = new Dictionary<string, IntPtr>();

        /// <summary>Text as the native library returns it: a pointer that stays valid.</summary>
        private static IntPtr Text(string s)
        {
            if (s == null) return IntPtr.Zero;
            lock (texts)
            {
                if (!texts.TryGetValue(s, out IntPtr p)) texts[s] = p = Marshal.StringToHGlobalAnsi(s);
                return p;
            }
        }

        private static SchemaDefinition At(string algorithm, int schema, ref int error)
        {
            if (!Schemas.IsAlgorithm(algorithm)) { error = (int)ErrorCode.eErrInvalidAlgorithm; return null; }
            if (schema < 0 || schema >= Schemas.All.Count) { error = (int)ErrorCode.eErrInvalidSchemaIndex; return null; }
            error = 0;
            return Schemas.All[schema];
        }

        private static SchemaTable At(string algorithm, int schema, int table, ref int error)
        {
            var s = At(algorithm, schema, ref error);
            if (s == null) return null;
            if (table < 0 || table >= s.Tables.Count) { error = (int)ErrorCode.eErrInvalidTableIndex; return null; }
            return s.Tables[table];
        }

        public static IntPtr TNM_CalculateSchemaID(string algorithm, string dxYear, string site, string histology,
            string behavior, string sex, string age, string discriminator1, string discriminator2,
            IntPtr editionBuffer, int bufferSize, ref int error)
        {
            if (!Schemas.IsAlgorithm(algorithm)) { error = (int)ErrorCode.eErrInvalidAlgorithm; return IntPtr.Zero; }
            var schema = Schemas.Find(dxYear, site, histology, behavior, sex, discriminator1, discriminator2, out ErrorCode e);
            error = (int)e;
            if (schema == null) return IntPtr.Zero;
            if (editionBuffer != IntPtr.Zero && bufferSize > 0)
            {
                byte[] bytes = System.Text.Encoding.ASCII.GetBytes(schema.Edition);
                int n = Math.Min(bytes.Length, bufferSize - 1);
                Marshal.Copy(bytes, 0, editionBuffer, n);
                Marshal.WriteByte(editionBuffer, n, 0);
            }
            return Text(schema.IdFor(algorithm));
        }

        public static int TNM_NumSchemas(string algorithm, string edition) => Schemas.IsAlgorithm(algorithm) ? Schemas.All.Count : 0;

        public static int TNM_GetSchemaIndexBySchemaID(string algorithm, string edition, string schemaId, ref int error)
        {
            var s = Schemas.IsAlgorithm(algorithm) ? Schemas.ById(algorithm, schemaId) : null;
            error = s == null ? (int)ErrorCode.eErrInvalidSchemaID : 0;
            return s == null ? -1 : Schemas.All.IndexOf(s);
        }

        public static IntPtr TNM_GetSchemaID(string algorithm, string edition, int schema, ref int error) =>
            Text(At(algorithm, schema, ref error)?.IdFor(algorithm));

        public static IntPtr TNM_GetSchemaTitle(string algorithm, string edition, int schema, ref int error) =>
            Text(At(algorithm, schema, ref error)?.Title);

        public static IntPtr TNM_GetSchemaChapterNumber(string algorithm, string edition, int schema, ref int error) =>
            Text(At(algorithm, schema, ref error)?.Chapter);

        public static int TNM_GetNumSchemaTables(string algorithm, string edition, int schema, ref int error) =>
            At(algorithm, schema, ref error)?.Tables.Count ?? 0;

        public static IntPtr TNM_GetTableTitle(string algorithm, string edition, int schema, int table, ref int error) =>
            Text(At(algorithm, schema, table, ref error)?.Title);

        public static int TNM_NumTableNotes(string algorithm, string edition, int schema, int table, ref int error) =>
            At(algorithm, schema, table, ref error)?.Notes.Count ?? 0;

        public static int TNM_NumTableRows(string algorithm, string edition, int schema, int table, ref int error) =>
            At(algorithm, schema, table, ref error)?.Data.Count ?? 0;

        public static int TNM_NumTableColumns(string algorithm, string edition, int schema, int table, ref int error) =>
            At(algorithm, schema, table, ref error)?.Columns.Count ?? 0;

        public static IntPtr TNM_GetTableNote(string algorithm, string edition, int schema, int table, int note, ref int error)
        {
            var t = At(algorithm, schema, table, ref error);
            return t != null && note >= 0 && note < t.Notes.Count ? Text(t.Notes[note]) : IntPtr.Zero;
        }

        public static IntPtr TNM_GetTableColumnTitle(string algorithm, string edition, int schema, int table, int column, ref int error)
        {
            var t = At(algorithm, schema, table, ref error);
            return t != null && column >= 0 && column < t.Columns.Count ? Text(t.Columns[column].Title) : IntPtr.Zero;
        }

        public static IntPtr TNM_GetTableCode(string algorithm, string edition, int schema, int table, int row, int column, ref int error)
        {
            var t = At(algorithm, schema, table, ref error);
            if (t == null || row < 0 || row >= t.Data.Count || column < 0 || column >= t.Data[row].Count) return IntPtr.Zero;
            return Text(t.Data[row][column]);
        }

        public static int TNM_GetTableIndexByDataItem(string algorithm, string edition, int schema, int naaccrItem, ref int error)
        {
            var s = At(algorithm, schema, ref error);
            if (s == null) return -1;
            int index = s.Tables.FindIndex(t => (int)t.DataItem == naaccrItem);
            if (index < 0) error = (int)ErrorCode.eErrTableNotFound;
            return index;
        }

        public static int TNM_GetNumSSDIs(string algorithm, string edition, int schema, ref int error) =>
            At(algorithm, schema, ref error)?.SSDIs.Count ?? 0;

        public static int TNM_GetSSDI(string algorithm, string edition, int schema, int index, ref int error)
        {
            var s = At(algorithm, schema, ref error);
            if (s == null) return 0;
            if (index < 0 || index >= s.SSDIs.Count) { error = (int)ErrorCode.eErrInvalidIndex; return 0; }
            return s.SSDIs[index];
        }
    }
}
