// Stand-in for XMLExchangePlus.FlatToXmlConverter (NAACCR XML exchange library): writes flat
// records, given as data buffers of items, into a NAACCR XML file (NaaccrData, Patient, Tumor,
// Item naaccrId).
using System.Collections.Generic;
using System.Xml;

namespace XMLExchangePlus
{
    public class FlatToXmlConverter
    {
        private readonly NAACCRDictionary dictionary;
        private XmlWriter writer;
        private bool patientOpen;

        public FlatToXmlConverter(NAACCRDictionary dictionary, string recordType, string naaccrVersion)
        {
            this.dictionary = dictionary;
            RecordType = recordType;
            NAACCRVersion = naaccrVersion;
            WriteEmptyElement = true;
        }

        public bool WriteEmptyElement { get; set; }
        public string RegistryId { get; set; }
        public string RegistryType { get; set; }
        public string RecordType { get; set; }
        public string NAACCRVersion { get; set; }

        public void StartDocument(string fileName)
        {
            writer = XmlWriter.Create(fileName, new XmlWriterSettings { Indent = true });
            writer.WriteStartDocument();
            writer.WriteStartElement("NaaccrData", NAACCRDictionary.NaaccrNamespace);
            writer.WriteAttributeString("baseDictionaryUri", "http://naaccr.org/naaccrxml/naaccr-dictionary-" + NAACCRVersion + ".xml");
            writer.WriteAttributeString("recordType", RecordType);
            writer.WriteAttributeString("specificationVersion", "1.4");
            WriteItem("registryType", RegistryType);
            WriteItem("registryId", RegistryId);
        }

        public void WritePatient(Dictionary<int, NAACCRItem> buffer)
        {
            if (patientOpen) writer.WriteEndElement();
            writer.WriteStartElement("Patient", NAACCRDictionary.NaaccrNamespace);
            patientOpen = true;
            WriteItems(buffer, "Patient");
        }

        public void WriteTumor(Dictionary<int, NAACCRItem> buffer)
        {
            writer.WriteStartElement("Tumor", NAACCRDictionary.NaaccrNamespace);
            WriteItems(buffer, "Tumor");
            writer.WriteEndElement();
        }

        public void CloseDocument()
        {
            if (writer == null) return;
            if (patientOpen) writer.WriteEndElement();
            patientOpen = false;
            writer.WriteEndElement();
            writer.WriteEndDocument();
            writer.Close();
            writer = null;
        }

        /// <summary>Writes the buffer's selected items whose dictionary parent is the given element.</summary>
        private void WriteItems(Dictionary<int, NAACCRItem> buffer, string parent)
        {
            foreach (NAACCRItem value in buffer.Values)
            {
                NAACCRItem item;
                if (value.NaaccrId == null || !dictionary._dictionaryItems.TryGetValue(value.NaaccrId, out item)) continue;
                if (!item.Selected || item.ParentXmlElement != parent) continue;
                WriteItem(item.NaaccrId, value.DataValue);
            }
        }

        private void WriteItem(string naaccrId, string value)
        {
            value = (value ?? "").Trim();
            if (value.Length == 0 && !WriteEmptyElement) return;
            NAACCRItem item;
            writer.WriteStartElement("Item", NAACCRDictionary.NaaccrNamespace);
            writer.WriteAttributeString("naaccrId", naaccrId);
            if (dictionary._dictionaryItems.TryGetValue(naaccrId, out item) && item.ItemNumber > 0)
                writer.WriteAttributeString("naaccrNum", item.ItemNumber.ToString());
            writer.WriteString(value);
            writer.WriteEndElement();
        }
    }
}
