// Stand-in for XMLExchangePlus.XmlToFlatConverter (NAACCR XML exchange library): reads the
// tumors of a NAACCR XML file as flat records, one data buffer of dictionary items a tumor.
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;

namespace XMLExchangePlus
{
    public class XmlToFlatConverter
    {
        private readonly NAACCRDictionary dictionary;
        private readonly string xmlFileName;
        private NaaccrXmlFile file;

        public XmlToFlatConverter(NAACCRDictionary dictionary, string xmlFileName)
        {
            this.dictionary = dictionary;
            this.xmlFileName = xmlFileName;
        }

        public string LayoutName { get; private set; }
        public string MetaFileName { get; private set; }

        /// <summary>
        /// Takes the EDITS layout name and metafile the flat records are meant for; the columns
        /// themselves come from the dictionary. A missing metafile fails here.
        /// </summary>
        public bool ReadEditsLayout(string layoutName, string metaFileName)
        {
            metaFileName = FilePath.Resolve(metaFileName);
            if (!File.Exists(metaFileName)) throw new FileNotFoundException("EDITS metafile not found", metaFileName);
            LayoutName = layoutName;
            MetaFileName = metaFileName;
            return true;
        }

        public int GetRecordsCount(string fileName)
        {
            return NaaccrXmlFile.CountTumors(fileName);
        }

        public bool NextPatient()
        {
            if (file == null) file = new NaaccrXmlFile(xmlFileName);
            return file.NextPatient();
        }

        public bool NextTumor()
        {
            return file != null && file.NextTumor();
        }

        /// <summary>
        /// The selected dictionary items, keyed by item number, each holding its value from the
        /// root element's attributes, the file header, the current patient or the current tumor
        /// ("" when absent).
        /// </summary>
        public Dictionary<int, NAACCRItem> GetDataBuffer()
        {
            // The record type and version are attributes of the root element, not Item elements.
            var values = new Dictionary<string, string> { { "recordType", file.RecordType }, { "naaccrRecordVersion", file.NaaccrVersion } };
            foreach (XElement element in file.CurrentItems())
                values[(string)element.Attribute("naaccrId") ?? ""] = element.Value;

            var buffer = new Dictionary<int, NAACCRItem>();
            foreach (NAACCRItem item in dictionary._dictionaryItems.Values)
            {
                if (!item.Selected) continue;
                NAACCRItem copy = item.Copy();
                string value;
                copy.DataValue = values.TryGetValue(item.NaaccrId, out value) ? value : "";
                buffer[copy.ItemNumber] = copy;
            }
            return buffer;
        }
    }
}
