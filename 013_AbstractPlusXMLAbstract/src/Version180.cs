/*
 * Converts a file of fixed-width NAACCR version 18 records to version 21, writing the result both
 * to an XML document and to a DataTable of item values. ImportAbstract first initializes the
 * version 18 and version 21 dictionaries together with the shared nconv21 converter. It then reads
 * the input one line at a time. Each line goes through nconv21.PopulateOutputBuffer, which returns
 * the converted items keyed by integer. Those items become table rows tagged with the line's
 * ordinal and are also passed to the FlatToXmlConverter, which is started on the first line and
 * closed after the last one.
 */
using AbstractPlus.Logger;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using XMLExchangePlus;

namespace AbstractPlus.XMLAbstract
{
    /// <summary>
    /// The Version180 class holds code used to support the conversion of NAACCR records from NAACCR version 18 to version 21
    /// </summary>
    public class Version180
    {
        /// <summary>
        /// These constructor values are kept for the life of the instance; ImportAbstract hands
        /// naaccrVersion to the XML writer in two places.
        /// </summary>
        private string naaccrVersion;
        private string layout;
        private string metafile;
        /// <summary>
        /// A single converter instance is shared by every ImportAbstract call on this object, and
        /// its buffers are reset at the start of each import.
        /// </summary>
        private nconv21.NorthCon21 nconv21 = new nconv21.NorthCon21();

        public Version180(string currNAACCRVersion, string layoutName, string metafileName)
        {
            naaccrVersion = currNAACCRVersion;
            layout = layoutName;
            metafile = metafileName;
        }

        /// <summary>
        /// Returns the filled table on success, an empty table that has only the schema when
        /// dictionary setup fails, and null when any exception is caught, so callers have to tell
        /// these three results apart.
        /// </summary>
        public DataTable ImportAbstract(string inputDataFile, string outputFile, string sRecordType, string sRegistryType)
        {
            DataTable dataTable = new DataTable();

            // RecordID holds the 1-based line number of the input line a row came from, so all
            // rows from one line share the same RecordID.
            dataTable.Columns.Add("RecordID", typeof(int));
            dataTable.Columns.Add("NAACCRItemNumber", typeof(int));
            dataTable.Columns.Add("XML_NAACCR_ID", typeof(string));
            dataTable.Columns.Add("FieldValue", typeof(string));
            dataTable.Columns.Add("FieldLength", typeof(string));
            dataTable.Columns.Add("FieldAbstractTable", typeof(string));
            dataTable.Columns.Add("Padding", typeof(string));
            dataTable.Columns.Add("FieldJustify", typeof(string));
            int counter = 0;

            try
            {
                NAACCRDictionary dictionaryV180 = new NAACCRDictionary();
                NAACCRDictionary dictionaryV210 = new NAACCRDictionary();
                // The shared helper fills both dictionaries and initializes the converter through
                // ref arguments; if it fails, the method returns before the input file is opened
                // or the output is created.
                if (!AbstractPlus.Common.NAACCRDictionary.InitializeDictionary(ref dictionaryV180, ref dictionaryV210, ref nconv21))
                {
                    MessageBox.Show("Failed to initilize Dictionaries");
                    return dataTable;
                }

                // Sets Selected on every version 21 dictionary item before that dictionary is
                // given to the XML writer.
                foreach (KeyValuePair<string, NAACCRItem> item in dictionaryV210._dictionaryItems)
                {
                    item.Value.Selected = true;
                }

                FlatToXmlConverter flatToXmlConverterV210 = new FlatToXmlConverter(dictionaryV210, sRecordType, naaccrVersion);
                flatToXmlConverterV210.WriteEmptyElement = false;

                // DoEvents lets the WinForms message loop handle pending events, here and on each
                // line, so the window can still update while a long import runs.
                Application.DoEvents();
                StreamReader sr = new StreamReader(inputDataFile);

                    // Clears converter state left over from any earlier import on this instance
                    // before the first record is converted.
                    nconv21.ClearManualReview();
                    // Prepare Input and Output Buffers
                    nconv21.ClearBuffers();
                    nconv21.InitializeBuffers();

                    while (!sr.EndOfStream)
                    {
                        Application.DoEvents();
                        counter++;
                        string v180Buffer = sr.ReadLine();
                        // The registry ID is read from the 10 characters starting at zero-based
                        // offset 29; a line shorter than 39 characters, for example one of 20
                        // characters, makes Substring throw, which ends the import in the catch
                        // block with a null result.
                        string registryId = v180Buffer.Substring(29, 10);
                        // The document header is set up only from the first line, so the registry
                        // ID of every later line is read but not used.
                        if (counter == 1)
                        {
                            flatToXmlConverterV210.RegistryId = registryId;
                            flatToXmlConverterV210.RegistryType = sRegistryType;
                            flatToXmlConverterV210.RecordType = sRecordType;
                            flatToXmlConverterV210.NAACCRVersion = naaccrVersion;
                            flatToXmlConverterV210.StartDocument(outputFile);
                        }

                        // populate naaccrV210 dictionary
                        Dictionary<int, NAACCRItem> naaccrValueItemsForConversion = nconv21.PopulateOutputBuffer(v180Buffer);

                        // Each converted item yields one row, so a line that converts to 500 items
                        // adds 500 rows with the same RecordID.
                        foreach (KeyValuePair<int, NAACCRItem> naaccrItem in naaccrValueItemsForConversion)
                        {
                            NAACCRItem currentNaaccrItem = naaccrItem.Value;
                            // Each row fills the columns in order, leaving FieldAbstractTable and
                            // FieldJustify null.
                            dataTable.Rows.Add(new object[] {
                            counter,
                            currentNaaccrItem.ItemNumber,
                            currentNaaccrItem.NaaccrId,
                            currentNaaccrItem.DataValue,
                            currentNaaccrItem.Length,
                            null,
                            currentNaaccrItem.Padding
                            });
                        }
                        // Both writer calls get the same converted item set for each input line.
                        flatToXmlConverterV210.WritePatient(naaccrValueItemsForConversion);
                        flatToXmlConverterV210.WriteTumor(naaccrValueItemsForConversion);
                    }

                    // The XML document is closed only after every line has been read; an exception
                    // before this point leaves it unclosed.
                    flatToXmlConverterV210.CloseDocument();
                    sr.Close();

                return dataTable;
            }
            catch (Exception ex)
            {
                // The error is both logged and shown to the user, and the rows gathered so far are
                // discarded.
                Log.Write("AbstractPlus.XMLAbstract\\Version180.ImportAbstract", ex.Message, true);
                MessageBox.Show("Problem found converting NAACCR Record in AbstractPlus.XMLAbstract\\Version180.ImportAbstract" + System.Environment.NewLine + ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Converts a single version 18 buffer by using the converter passed as a parameter, which
        /// hides the field of the same name; an exception is logged, shown and returned as null.
        /// </summary>
        public Dictionary<int, NAACCRItem> ConvertFromV180ToV210(String v180AbstractBuffer, nconv21.NorthCon21  nconv21)
        {
            try
            {
                // determine naaccr fieldNumber
                int naaccrNum;
                // TryParse leaves naaccrNum at 0 for non-numeric text, but Substring throws for a
                // buffer shorter than 614 characters, and that exception sends control to the
                // catch block.
                Int32.TryParse(v180AbstractBuffer.Substring(604, 10), out naaccrNum);

                // setup v210 dictionary to accept all values for conversion - for conversion we want all values accepted
                NAACCRDictionary dictionaryV210 = new NAACCRDictionary();
                // once v210 dictionary is loaded - manage the selections to accept all values for conversion - for conversion we want all values accepted
                foreach(KeyValuePair<string, NAACCRItem> item in dictionaryV210._dictionaryItems)
                {
                    item.Value.Selected = true;   // accept all item regardless of valid codes
                }
                // populate naaccrV210 dictionary
                return nconv21.PopulateOutputBuffer(v180AbstractBuffer);
            }
            catch (Exception ex)
            {
                Log.Write("AbstractPlus.XMLAbstract\\Version180.ConvertFromV180ToV210", ex.Message, true);
                MessageBox.Show("Problem found converting NAACCR Record in AbstractPlus.XMLAbstract\\Version180.ConvertFromV180ToV210" + System.Environment.NewLine + ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Loads each dictionary with its add-on list when the matching user dictionary file
        /// exists, and on its own otherwise, then initializes nconv21 with the four dictionary file
        /// names; a false result is shown to the user and returned, and exceptions are logged and
        /// rethrown.
        /// </summary>
        private bool InitializeDictionary(ref NAACCRDictionary V180, ref NAACCRDictionary V210)
        {
            string[] addDictionariesFileNames = new string[2];
            string[] edits210 = new string[2];

            try
            {
                // A null file name becomes an empty string in these arrays; the previous-version
                // list pairs the base previous dictionary with the registry dictionary, and the
                // current list pairs the user current dictionary with it.
                addDictionariesFileNames[0] = (AbstractPlus.Common.NAACCRDictionary.BaseDictPreviousFilename) ?? "";
                addDictionariesFileNames[1] = (AbstractPlus.Common.NAACCRDictionary.RegistryPlusDictionaryFilename) ?? "";
                edits210[0] = (AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename) ?? "";
                edits210[1] = (AbstractPlus.Common.NAACCRDictionary.RegistryPlusDictionaryFilename) ?? "";

                // load dictionary files
                if (File.Exists(AbstractPlus.Common.NAACCRDictionary.UserDictPreviousFilename))
                {
                    V180.LoadDictionary(AbstractPlus.Common.NAACCRDictionary.BaseDictPreviousFilename, true, addDictionariesFileNames);
                }
                else
                {
                    V180.LoadDictionary(AbstractPlus.Common.NAACCRDictionary.BaseDictPreviousFilename, "", false);
                }

                if (File.Exists(AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename))
                {
                    V210.LoadDictionary(AbstractPlus.Common.NAACCRDictionary.BaseDictCurrentFilename, true, edits210);
                }
                else
                {
                    V210.LoadDictionary(AbstractPlus.Common.NAACCRDictionary.BaseDictCurrentFilename, "", false);
                }

                bool retval = nconv21.Initialize(AbstractPlus.Common.NAACCRDictionary.BaseDictPreviousFilename, AbstractPlus.Common.NAACCRDictionary.BaseDictCurrentFilename,
                    AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename, AbstractPlus.Common.NAACCRDictionary.UserDictPreviousFilename);

                if (retval == false) MessageBox.Show("Failed to initilize Dictionaries");
                return retval;
            }
            catch (Exception ex)
            {
                Log.Write("AbstractPlus.XMLAbstract\\Version180.InitializeDictionary", ex.Message, true);
                throw ex;
            }
        }
    }
}
