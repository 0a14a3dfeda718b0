/*
 * Reads a NAACCR version 21 XML file into the same eight-column DataTable layout that the
 * fixed-width import fills. ImportAbstract loads the version 21 dictionary, with the user add-ons
 * when that file exists. It then walks the XML patient by patient and tumor by tumor. Each tumor's
 * items are flattened into rows that share a running record number.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using XMLExchangePlus;

namespace AbstractPlus.XMLAbstract
{
    public class Version210
    {
        private string naaccrVersion;
        private string layout;
        private string metafile;
        /// <summary>
        /// The executable's directory is worked out once, when the object is built.
        /// </summary>
        private string baseDir = Path.GetDirectoryName(Application.ExecutablePath);
        private nconv21.NorthCon21 nconv21 = new nconv21.NorthCon21();

        public Version210(string currNAACCRVersion, string layoutName, string metafileName)
        {
            naaccrVersion = currNAACCRVersion;
            layout = layoutName;
            metafile = metafileName;
        }

        /// <summary>
        /// Returns true whenever it completes; any load failure reaches the caller as an exception,
        /// because the catch block only rethrows.
        /// </summary>
        public bool LoadDictionary(ref NAACCRDictionary dictionaryV210)
        {
            try
            {
                string[] addDictionariesFileNames = new string[2];
                // Null file names become empty strings; the add-on list is used only when the user
                // current dictionary file exists.
                addDictionariesFileNames[0] = (AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename) ?? "";
                addDictionariesFileNames[1] = (AbstractPlus.Common.NAACCRDictionary.RegistryPlusDictionaryFilename) ?? "";

                if (File.Exists(AbstractPlus.Common.NAACCRDictionary.UserDictCurrentFilename))
                {
                    dictionaryV210.LoadDictionary(AbstractPlus.Common.NAACCRDictionary.BaseDictCurrentFilename, true, addDictionariesFileNames);
                }
                else
                {
                    // Unlike the previous-version loader, the fallback load here passes true as
                    // its third argument.
                    dictionaryV210.LoadDictionary(AbstractPlus.Common.NAACCRDictionary.BaseDictCurrentFilename, "", true);
                }

                return true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Exceptions are rethrown without being logged or shown, so the caller handles every
        /// failure here.
        /// </summary>
        public DataTable ImportAbstract(string xmlFileName)
        {
            DataTable dataTable = new DataTable();

            dataTable.Columns.Add("RecordID", typeof(int));
            dataTable.Columns.Add("NAACCRItemNumber", typeof(int));
            dataTable.Columns.Add("XML_NAACCR_ID", typeof(string));
            dataTable.Columns.Add("FieldValue", typeof(string));
            dataTable.Columns.Add("FieldLength", typeof(string));
            dataTable.Columns.Add("FieldAbstractTable", typeof(string));
            dataTable.Columns.Add("Padding", typeof(string));
            dataTable.Columns.Add("FieldJustify", typeof(string));
            int recordId = 0;
            try
            {
                NAACCRDictionary dictionaryV210 = new NAACCRDictionary();
                LoadDictionary(ref dictionaryV210);

                XmlToFlatConverter xmlToNaaccrV210Converter = new XmlToFlatConverter(dictionaryV210, xmlFileName);
                Dictionary<int, NAACCRItem>  naaccrValueItemsForConversion = new Dictionary<int, NAACCRItem>();

                Int32 recordCount = xmlToNaaccrV210Converter.GetRecordsCount(xmlFileName);
                // recordId counts tumors across all patients; for example, a patient with two
                // tumors followed by one with a single tumor gives record IDs 1, 2 and 3.
                while (xmlToNaaccrV210Converter.NextPatient())
                {
                    while (xmlToNaaccrV210Converter.NextTumor())
                    {
                        // The buffer holds the items of the current tumor, and each item becomes
                        // one row tagged with that tumor's recordId.
                        naaccrValueItemsForConversion = xmlToNaaccrV210Converter.GetDataBuffer();
                        recordId++;
                        foreach (KeyValuePair<int, NAACCRItem> naaccrItem in naaccrValueItemsForConversion)
                        {
                            NAACCRItem currentNaaccrItem = naaccrItem.Value;
                            // As in the fixed-width import, each row fills the columns in
                            // order, leaving FieldAbstractTable and FieldJustify null.
                            dataTable.Rows.Add(new object[] {
                            recordId,
                            currentNaaccrItem.ItemNumber,
                            currentNaaccrItem.NaaccrId,
                            currentNaaccrItem.DataValue,
                            currentNaaccrItem.Length,
                            null,
                            currentNaaccrItem.Padding
                            });
                        }
                    }
                }
                return dataTable;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

    }
}
