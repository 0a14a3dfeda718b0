// Part of the XMLExchangePlus stand-in (NAACCR XML exchange library): walks the
// NaaccrData/Patient/Tumor/Item elements of a NAACCR XML data file for the navigator and the
// XML-to-flat converter.
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;

namespace XMLExchangePlus
{
    internal class NaaccrXmlFile
    {
        private readonly List<XElement> patients;
        private List<XElement> tumors = new List<XElement>();
        private int patientIndex = -1;
        private int tumorIndex = -1;

        public XElement Root { get; }
        public XElement Patient { get { return patientIndex >= 0 && patientIndex < patients.Count ? patients[patientIndex] : null; } }
        public XElement Tumor { get { return tumorIndex >= 0 && tumorIndex < tumors.Count ? tumors[tumorIndex] : null; } }

        public NaaccrXmlFile(string fileName)
        {
            Root = XDocument.Load(FilePath.Resolve(fileName)).Root;
            patients = Children(Root, "Patient").ToList();
        }

        public static IEnumerable<XElement> Children(XElement parent, string name)
        {
            return parent == null ? Enumerable.Empty<XElement>() : parent.Elements().Where(e => e.Name.LocalName == name);
        }

        public static int CountTumors(string fileName)
        {
            return new NaaccrXmlFile(fileName).patients.Sum(p => Children(p, "Tumor").Count());
        }

        /// <summary>The record version named by baseDictionaryUri ("...naaccr-dictionary-210.xml" gives "210").</summary>
        public string NaaccrVersion
        {
            get
            {
                Match m = Regex.Match((string)Root.Attribute("baseDictionaryUri") ?? "", @"(\d{3})\.xml$");
                return m.Success ? m.Groups[1].Value : "";
            }
        }

        public string RecordType { get { return (string)Root.Attribute("recordType") ?? ""; } }

        public bool NextPatient()
        {
            if (patientIndex < patients.Count) patientIndex++;
            tumors = Children(Patient, "Tumor").ToList();
            tumorIndex = -1;
            return Patient != null;
        }

        public bool NextTumor()
        {
            if (tumorIndex < tumors.Count) tumorIndex++;
            return Tumor != null;
        }

        /// <summary>The Item elements of the file header, the current patient and the current tumor.</summary>
        public IEnumerable<XElement> CurrentItems()
        {
            return Children(Root, "Item").Concat(Children(Patient, "Item")).Concat(Children(Tumor, "Item"));
        }
    }
}
