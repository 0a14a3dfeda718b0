// Stand-in for XMLExchangePlus.NAACCRDictionary (NAACCR XML exchange library): loads a NAACCR
// base dictionary and the user dictionaries layered on it (NaaccrDictionary/ItemDefs/ItemDef
// files of the NAACCR XML standard) into items keyed by naaccrId.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace XMLExchangePlus
{
    public class NAACCRDictionary
    {
        public const string NaaccrNamespace = "http://naaccr.org/naaccrxml";

        public Dictionary<string, NAACCRItem> _dictionaryItems = new Dictionary<string, NAACCRItem>();

        /// <summary>The naaccrVersion of the base dictionary, e.g. "210".</summary>
        public string NaaccrVersion { get; private set; }

        public Dictionary<string, NAACCRItem> LoadDictionary(string baseDictionary, string userDictionary, bool selectAll)
        {
            return LoadDictionary(baseDictionary, selectAll, userDictionary);
        }

        /// <summary>
        /// Loads the base dictionary, then each user dictionary in turn; an item of a later file
        /// replaces one of the same naaccrId. Blank names and folders are taken as no dictionary.
        /// Every item's Selected is set to selectAll.
        /// </summary>
        public Dictionary<string, NAACCRItem> LoadDictionary(string baseDictionary, bool selectAll, params string[] userDictionaries)
        {
            _dictionaryItems = new Dictionary<string, NAACCRItem>();
            NaaccrVersion = ReadFile(baseDictionary);
            foreach (string file in userDictionaries ?? new string[0])
            {
                if (string.IsNullOrWhiteSpace(file) || Directory.Exists(FilePath.Resolve(file))) continue;
                ReadFile(file);
            }
            foreach (NAACCRItem item in _dictionaryItems.Values) item.Selected = selectAll;
            return _dictionaryItems;
        }

        public NAACCRItem GetItemByNumber(int itemNumber)
        {
            return _dictionaryItems.Values.FirstOrDefault(i => i.ItemNumber == itemNumber);
        }

        private string ReadFile(string fileName)
        {
            XElement root = XDocument.Load(FilePath.Resolve(fileName)).Root;
            foreach (XElement def in root.Descendants().Where(e => e.Name.LocalName == "ItemDef"))
            {
                var item = new NAACCRItem
                {
                    NaaccrId = (string)def.Attribute("naaccrId"),
                    ItemNumber = (int?)def.Attribute("naaccrNum") ?? 0,
                    NaaccrName = (string)def.Attribute("naaccrName"),
                    ColumnStart = (int?)def.Attribute("startColumn") ?? 0,
                    Length = (int?)def.Attribute("length") ?? 0,
                    RecordTypes = (string)def.Attribute("recordTypes") ?? "A,M,C,I",
                    ParentXmlElement = (string)def.Attribute("parentXmlElement") ?? "Tumor",
                    DataType = (string)def.Attribute("dataType") ?? "text",
                    Padding = (string)def.Attribute("padding") ?? "rightBlank",
                    DataValue = ""
                };
                _dictionaryItems[item.NaaccrId] = item;
            }
            return (string)root.Attribute("naaccrVersion");
        }
    }
}
