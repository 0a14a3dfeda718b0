// Stand-in for XMLExchangePlus.RegistryPlusXmlNavigator (NAACCR XML exchange library): steps
// through the patients and tumors of a NAACCR XML file and checks the current record's items
// against the dictionary (known item, right element, length, data type).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;

namespace XMLExchangePlus
{
    public class RegistryPlusXmlNavigator
    {
        private readonly NAACCRDictionary dictionary;
        private readonly NaaccrXmlFile file;

        public RegistryPlusXmlNavigator(NAACCRDictionary dictionary, string fileName)
        {
            this.dictionary = dictionary;
            file = new NaaccrXmlFile(fileName);
        }

        public string NaaccrVersion { get { return file.NaaccrVersion; } }

        public string RecordType { get { return file.RecordType; } }

        public bool NextPatient() { return file.NextPatient(); }

        public bool NextTumor() { return file.NextTumor(); }

        /// <summary>Checks the items of the file header, the current patient and the current tumor.</summary>
        public List<ValidationError> Validate()
        {
            var errors = new List<ValidationError>();
            foreach (XElement element in file.CurrentItems())
            {
                string id = (string)element.Attribute("naaccrId");
                string value = element.Value;
                NAACCRItem item;
                if (string.IsNullOrEmpty(id))
                {
                    errors.Add(new ValidationError { ErrorType = ErrType.Error, Message = "Item element without a naaccrId" });
                    continue;
                }
                if (!dictionary._dictionaryItems.TryGetValue(id, out item))
                {
                    errors.Add(new ValidationError { ErrorType = ErrType.Error, Item = new NAACCRItem { NaaccrId = id, DataValue = value }, Message = "Unknown item '" + id + "'" });
                    continue;
                }
                if (!item.Selected) continue;
                item = item.Copy();
                item.DataValue = value;
                string parent = element.Parent.Name.LocalName;
                if (parent != item.ParentXmlElement)
                    errors.Add(new ValidationError { ErrorType = ErrType.Error, Item = item, Message = "Item '" + id + "' belongs in " + item.ParentXmlElement + ", not in " + parent });
                else if (item.Length > 0 && value.Length > item.Length)
                    errors.Add(new ValidationError { ErrorType = ErrType.Error, Item = item, Message = "Value '" + value + "' is longer than " + item.Length });
                else if (!IsOfType(value, item.DataType))
                    errors.Add(new ValidationError { ErrorType = ErrType.Error, Item = item, Message = "Value '" + value + "' is not valid for data type " + item.DataType });
                else if (value.Trim() != value)
                    errors.Add(new ValidationError { ErrorType = ErrType.Warning, Item = item, Message = "Value '" + value + "' has leading or trailing blanks" });
            }
            return errors;
        }

        private static bool IsOfType(string value, string dataType)
        {
            if (value.Length == 0) return true;
            switch (dataType)
            {
                case "digits": return Regex.IsMatch(value, "^[0-9]+$");
                case "alpha": return Regex.IsMatch(value, "^[A-Z]+$");
                case "mixed": return Regex.IsMatch(value, "^[A-Z0-9]+$");
                case "numeric": return Regex.IsMatch(value, @"^-?[0-9]+(\.[0-9]+)?$");
                case "date":
                    DateTime d;
                    return Regex.IsMatch(value, "^[0-9]{4}([0-9]{2}([0-9]{2})?)?$")
                        && DateTime.TryParseExact(value.Substring(0, 4) + (value.Length >= 6 ? value.Substring(4, 2) : "01") + (value.Length == 8 ? value.Substring(6) : "01"),
                                                  "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out d);
                default: return true;
            }
        }
    }
}
