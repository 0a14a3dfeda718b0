/*
 * Wraps a native staging library (TNM9_Interop), mostly through the algorithm strings "tnm" and
 * "eod", and turns its pointer-and-count answers into managed Schema and SSDI objects. TNMEdition
 * is the edition argument for nearly every native query; only the schema-ID calculation uses
 * DXYear. The index lookups search the TNMSchemas or EODSchemas lists, which callers must assign
 * first. The SSDI lookups go from schema index to item count, then to each item's NAACCR number,
 * its table index and its table title. The SSDI class doubles as the result item: the instances it
 * returns carry only Title and NAACCRItemNumber.
 */
using AbstractPlus.Logger;
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using TNM9_Staging;

namespace AbstractPlus.TNM9
{
    public class SSDI
    {
        private TNM9_Stage TNM9Stage = new TNM9_Stage();

        /// <summary>
        /// Set only on instances built by GetTNMSSDIs or GetEODSSDIs, where it holds the native
        /// table title for the item.
        /// </summary>
        public string Title { get; set; }
        public int NAACCRItemNumber { get; set; }

        /// <summary>
        /// Passed as the edition to every native query in this class except the two schema-ID
        /// calculations.
        /// </summary>
        public string TNMEdition { get; set; }
        public string DXYear { get; set; }

        /// <summary>
        /// Must be assigned before GetTNMSchemaIndex runs, because a null list makes its foreach
        /// throw.
        /// </summary>
        public List<Schema> TNMSchemas { get; set; }

        public List<Schema> EODSchemas { get; set; }

        public int GetTNMSchemaIndex(string schemaId)
        {
            // x trails the loop by one, so on a match it is raised to the zero-based position. For
            // IDs ["a", "b"] and schemaId "b": "a" fails (x becomes 0), "b" matches (x becomes 1),
            // and 1 is returned.
            int x = -1;

            foreach (Schema s in this.TNMSchemas)
            {
                // string.Equals here is ordinal and case-sensitive, and it is called on the stored
                // ID, so each stored ID must be non-null.
                if (s.ID.Equals(schemaId))
                {
                    x++;
                    return x;
                }
                x++;
            }

            // Reached when nothing matches, including when the list is empty.
            return -1;
        }

        /// <summary>
        /// Same positional search as GetTNMSchemaIndex, run over EODSchemas.
        /// </summary>
        public int GetEODSchemaIndex(string schemaId)
        {
            int x = -1;

            foreach (Schema s in this.EODSchemas)
            {
                if (s.ID.Equals(schemaId))
                {
                    x++;
                    return x;
                }
                x++;
            }

            return -1;
        }

        public string GetTNMSchemaID(
            String site, String histology, String behavior, String sex, String age,
            String discriminator1, String discriminator2, IntPtr editionBuffer, int bufferSize, ref int Error)
        {
            // The schema is worked out from the diagnosis year plus site, histology, behavior,
            // sex, age and the two discriminators. editionBuffer, bufferSize and Error are passed
            // straight to the native call.
            IntPtr s = TNM9_Interop.TNM_CalculateSchemaID("tnm", this.DXYear, site, histology, behavior, sex, age,
                discriminator1, discriminator2, editionBuffer, bufferSize, ref Error);

            // Copies the native ANSI string into a managed string; a null pointer gives null.
            return Marshal.PtrToStringAnsi(s);
        }

        public string GetEODSchemaID(
            String site, String histology, String behavior, String sex, String age,
            String discriminator1, String discriminator2, IntPtr editionBuffer, int bufferSize, ref int Error)
        {
            // Identical to GetTNMSchemaID except that the algorithm is "eod".
            IntPtr s = TNM9_Interop.TNM_CalculateSchemaID("eod", this.DXYear, site, histology, behavior, sex, age,
                discriminator1, discriminator2, editionBuffer, bufferSize, ref Error);

            return Marshal.PtrToStringAnsi(s);
        }

        public int GetTNMTableIndex(int SchemaIndex, int NAACCRItemNo)
        {
            int outError = 0;
            // The native error code is discarded and only the index reaches the caller.
            // GetTNMSSDIs treats a negative index from this same call as "no table".
            int schemaTableIndex =
                TNM9_Interop.TNM_GetTableIndexByDataItem("tnm", this.TNMEdition, SchemaIndex, NAACCRItemNo, ref outError);

            return schemaTableIndex;
        }

        public List<SSDI> GetTNMSSDIs(int schemaIndex)
        {
            int outError = 0;
            // With a count of zero or less the loop does not run, and an empty list is returned.
            int ssdiCount = TNM9_Interop.TNM_GetNumSSDIs("tnm", this.TNMEdition, schemaIndex, ref outError);

            List<SSDI> ssdiList = new List<SSDI>();

            for (int i = 0; i < ssdiCount; i++)
            {
                // i is the item's position within the schema; the return value is that item's
                // NAACCR item number.
                int ssdiNAACCRItemNo = TNM9_Interop.TNM_GetSSDI("tnm", this.TNMEdition, schemaIndex, i, ref outError);

                // outError is passed by ref to every call, so this check sees whatever the last
                // call left in it. A value of zero or less counts as success, and a positive value
                // skips only this item.
                if (outError <= 0)
                {
                    // Maps the item number to the index of its table within the same schema.
                    int ssdiTableIndex =
                        TNM9_Interop.TNM_GetTableIndexByDataItem("tnm", this.TNMEdition, schemaIndex, ssdiNAACCRItemNo, ref outError);

                    // A negative index skips the item, so the result can be shorter than
                    // ssdiCount.
                    if (ssdiTableIndex >= 0)
                    {
                        IntPtr s = TNM9_Interop.TNM_GetTableTitle("tnm", this.TNMEdition, schemaIndex, ssdiTableIndex, ref outError);
                        string Title = Marshal.PtrToStringAnsi(s);

                        // The new instance gets only a title and an item number; its edition, year
                        // and schema lists stay unset.
                        SSDI ssdi = new SSDI();


                        ssdi.Title = Title;
                        ssdi.NAACCRItemNumber = ssdiNAACCRItemNo;

                        ssdiList.Add(ssdi);
                    }
                }
            }

            return ssdiList;
        }
        /// <summary>
        /// Mirrors GetTNMSSDIs with the "eod" algorithm, but still passes TNMEdition, and it logs
        /// failures before rethrowing.
        /// </summary>
        public List<SSDI> GetEODSSDIs(int schemaIndex)
        {
            try
            {
                int outError = 0;
                int ssdiCount = TNM9_Interop.TNM_GetNumSSDIs("eod", this.TNMEdition, schemaIndex, ref outError);

                List<SSDI> ssdiList = new List<SSDI>();

                for (int i = 0; i < ssdiCount; i++)
                {
                    int ssdiNAACCRItemNo = TNM9_Interop.TNM_GetSSDI("eod", this.TNMEdition, schemaIndex, i, ref outError);

                    if (outError <= 0)
                    {
                        int ssdiTableIndex =
                            TNM9_Interop.TNM_GetTableIndexByDataItem("eod", this.TNMEdition, schemaIndex, ssdiNAACCRItemNo, ref outError);

                        if (ssdiTableIndex >= 0)
                        {
                            IntPtr s = TNM9_Interop.TNM_GetTableTitle("eod", this.TNMEdition, schemaIndex, ssdiTableIndex, ref outError);
                            string Title = Marshal.PtrToStringAnsi(s);

                            SSDI ssdi = new SSDI();


                            ssdi.Title = Title;
                            ssdi.NAACCRItemNumber = ssdiNAACCRItemNo;

                            ssdiList.Add(ssdi);
                        }
                    }
                }

                return ssdiList;
            }
            catch (Exception exc)
            {
                // After logging, the exception is rethrown, so callers still see the failure.
                Log.Write("LorraNo.TNM9\\StagingHelper.GetEODSSDIs", exc.Message, true);
                throw exc;
            }
        }

        /// <summary>
        /// Reads the complete EOD schema tree from the native library: each schema, its tables,
        /// each table's notes and column titles, and every cell. Each cell is a separate native
        /// call.
        /// </summary>
        private List<Schema> GetEODSchemas()
        {
            List<Schema> schemaList = new List<Schema>();

            try
            {
                int outError = 0;

                // This count call takes no error argument.
                int numSchemas =
                    TNM9_Interop.TNM_NumSchemas("eod", this.TNMEdition);

                // s is passed as the native schema index and schemas are appended in order, so a
                // list position equals the native index. That is why GetEODSchemaIndex results can
                // be handed back to native calls.
                for (int s = 0; s < numSchemas; s++)
                {
                    Schema schemaObj = new Schema();

                    IntPtr sid = TNM9_Interop.TNM_GetSchemaID("eod", this.TNMEdition, s, ref outError);
                    schemaObj.ID = Marshal.PtrToStringAnsi(sid);

                    IntPtr st = TNM9_Interop.TNM_GetSchemaTitle("eod", this.TNMEdition, s, ref outError);
                    schemaObj.Title = Marshal.PtrToStringAnsi(st);

                    IntPtr scn = TNM9_Interop.TNM_GetSchemaChapterNumber("eod", this.TNMEdition, s, ref outError);
                    schemaObj.ChapterNumber = Marshal.PtrToStringAnsi(scn);

                    // outError is shared across all calls in this method and is never checked, so
                    // counts are used as returned.
                    int numTables =
                        TNM9_Interop.TNM_GetNumSchemaTables("eod", this.TNMEdition, s, ref outError);

                    for (int t = 0; t < numTables; t++)
                    {
                        SchemaTable table = new SchemaTable();

                        IntPtr tt = TNM9_Interop.TNM_GetTableTitle("eod", this.TNMEdition, s, t, ref outError);

                        table.Title = Marshal.PtrToStringAnsi(tt);

                        int numNotes
                        = TNM9_Interop.TNM_NumTableNotes("eod", this.TNMEdition, s, t, ref outError);

                        for (int n = 0; n < numNotes; n++)
                        {
                            IntPtr tn
                                = TNM9_Interop.TNM_GetTableNote("eod", this.TNMEdition, s, t, n, ref outError);

                            table.Notes.Add(Marshal.PtrToStringAnsi(tn));
                        }

                        // Both counts are read before either loop runs. Column titles are filled
                        // first, then the data, row by row. For example, 3 rows by 2 columns makes
                        // 6 TNM_GetTableCode calls and leaves Data with 3 lists of 2 strings each.
                        int numRows =
                            TNM9_Interop.TNM_NumTableRows("eod", this.TNMEdition, s, t, ref outError);
                        int numCols =
                            TNM9_Interop.TNM_NumTableColumns("eod", this.TNMEdition, s, t, ref outError);

                        for (int c = 0; c < numCols; c++)
                        {
                            IntPtr ct =
                                TNM9_Interop.TNM_GetTableColumnTitle("eod", this.TNMEdition, s, t, c, ref outError);

                            String colTitle = Marshal.PtrToStringAnsi(ct);

                            SchemaTableColumn schemaColumn = new SchemaTableColumn();
                            schemaColumn.Title = colTitle;

                            table.Columns.Add(schemaColumn);
                        }

                        for (int row = 0; row < numRows; row++)
                        {
                            List<string> newRow = new List<string>();

                            // Cells are read in column order, so newRow[col] lines up with
                            // Columns[col].
                            for (int col = 0; col < numCols; col++)
                            {
                                IntPtr cell =
                                    TNM9_Interop.TNM_GetTableCode("eod", this.TNMEdition, s, t, row, col, ref outError);

                                String codeString = Marshal.PtrToStringAnsi(cell);

                                newRow.Add(codeString);
                            }

                            table.Data.Add(newRow);
                        }


                        // Tables are appended in native index order, so Tables[t] matches native
                        // table index t.
                        schemaObj.Tables.Add(table);
                    }

                    schemaList.Add(schemaObj);
                }

                return schemaList;
            }
            catch (Exception exc)
            {
                Log.Write("LorraNo.TNM9\\StagingHelper.GetEODSchemas", exc.Message, true);
                throw exc;
            }
        }

        /// <summary>
        /// Same traversal as GetEODSchemas, using the "tnm" algorithm.
        /// </summary>
        private List<Schema> GetTNMSchemas()
        {
            List<Schema> schemaList = new List<Schema>();

            schemaList.Clear();

            try
            {
                int outError = 0;

                int numSchemas =
                    TNM9_Interop.TNM_NumSchemas("tnm", this.TNMEdition);

                for (int s = 0; s < numSchemas; s++)
                {
                    Schema schemaObj = new Schema();

                    IntPtr sid = TNM9_Interop.TNM_GetSchemaID("tnm", this.TNMEdition, s, ref outError);
                    schemaObj.ID = Marshal.PtrToStringAnsi(sid);

                    IntPtr st = TNM9_Interop.TNM_GetSchemaTitle("tnm", this.TNMEdition, s, ref outError);
                    schemaObj.Title = Marshal.PtrToStringAnsi(st);

                    IntPtr scn = TNM9_Interop.TNM_GetSchemaChapterNumber("tnm", this.TNMEdition, s, ref outError);
                    schemaObj.ChapterNumber = Marshal.PtrToStringAnsi(scn);

                    int numTables =
                        TNM9_Interop.TNM_GetNumSchemaTables("tnm", this.TNMEdition, s, ref outError);

                    for (int t = 0; t < numTables; t++)
                    {
                        SchemaTable table = new SchemaTable();

                        IntPtr tt = TNM9_Interop.TNM_GetTableTitle("tnm", this.TNMEdition, s, t, ref outError);

                        table.Title = Marshal.PtrToStringAnsi(tt);

                        int numNotes
                        = TNM9_Interop.TNM_NumTableNotes("tnm", this.TNMEdition, s, t, ref outError);

                        for (int n = 0; n < numNotes; n++)
                        {
                            IntPtr tn
                                = TNM9_Interop.TNM_GetTableNote("tnm", this.TNMEdition, s, t, n, ref outError);

                            table.Notes.Add(Marshal.PtrToStringAnsi(tn));
                        }

                        int numRows =
                            TNM9_Interop.TNM_NumTableRows("tnm", this.TNMEdition, s, t, ref outError);
                        int numCols =
                            TNM9_Interop.TNM_NumTableColumns("tnm", this.TNMEdition, s, t, ref outError);

                        for (int c = 0; c < numCols; c++)
                        {
                            IntPtr ct =
                                TNM9_Interop.TNM_GetTableColumnTitle("tnm", this.TNMEdition, s, t, c, ref outError);

                            String colTitle = Marshal.PtrToStringAnsi(ct);

                            SchemaTableColumn schemaColumn = new SchemaTableColumn();
                            schemaColumn.Title = colTitle;

                            table.Columns.Add(schemaColumn);
                        }

                        for (int row = 0; row < numRows; row++)
                        {
                            List<string> newRow = new List<string>();

                            for (int col = 0; col < numCols; col++)
                            {
                                IntPtr cell =
                                    TNM9_Interop.TNM_GetTableCode("tnm", this.TNMEdition, s, t, row, col, ref outError);

                                String codeString = Marshal.PtrToStringAnsi(cell);

                                newRow.Add(codeString);
                            }

                            table.Data.Add(newRow);
                        }


                        schemaObj.Tables.Add(table);
                    }

                    schemaList.Add(schemaObj);
                }

                return schemaList;
            }
            catch (Exception exc)
            {
                // Logs under the helper's name, then rethrows to the caller.
                Log.Write("LorraNo.TNM9\\StagingHelper.GetTNMSchemas", exc.Message, true);
                throw exc;
            }
        }
    }
}
