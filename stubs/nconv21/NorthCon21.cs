// Stand-in for nconv21.NorthCon21 (the NAACCR v18 -> v21 record converter): reads each item of a
// v18 flat record at its place in the v18 dictionaries and gives it at its place in the v21
// dictionaries. An item the v21 layout lacks is dropped; one v18 lacks comes out blank; a value
// longer than its v21 length is cut and noted for manual review. Until it is initialized it uses
// the NAACCR base dictionaries in Data_Dictionary beside it.
using System;
using System.Collections.Generic;
using System.IO;
using XMLExchangePlus;

namespace nconv21
{
    public class NorthCon21
    {
        private NAACCRDictionary previous;
        private NAACCRDictionary current;
        private Dictionary<int, NAACCRItem> outputBuffer = new Dictionary<int, NAACCRItem>();

        /// <summary>Items whose values could not be carried over whole, as "item: reason".</summary>
        public List<string> ManualReview { get; } = new List<string>();

        public bool Initialize(string basePrevious, string baseCurrent, string userCurrent, string userPrevious)
        {
            previous = new NAACCRDictionary();
            previous.LoadDictionary(basePrevious, true, Existing(userPrevious));
            current = new NAACCRDictionary();
            current.LoadDictionary(baseCurrent, true, Existing(userCurrent));
            return previous._dictionaryItems.Count > 0 && current._dictionaryItems.Count > 0;
        }

        public bool InitializeForRecordConversion(string basePrevious, string userPrevious, string baseCurrent, string userCurrent)
        {
            return Initialize(basePrevious, baseCurrent, userCurrent, userPrevious);
        }

        public void ClearManualReview()
        {
            ManualReview.Clear();
        }

        public void ClearBuffers()
        {
            outputBuffer = new Dictionary<int, NAACCRItem>();
        }

        public void InitializeBuffers()
        {
            ClearBuffers();
            if (current == null)
            {
                string folder = Path.Combine(Path.GetDirectoryName(typeof(NorthCon21).Assembly.Location), "Data_Dictionary");
                Initialize(Path.Combine(folder, "naaccr-dictionary-180.xml"), Path.Combine(folder, "naaccr-dictionary-210.xml"), "", "");
            }
            foreach (NAACCRItem item in current._dictionaryItems.Values)
            {
                NAACCRItem copy = item.Copy();
                copy.DataValue = "";
                outputBuffer[copy.ItemNumber] = copy;
            }
        }

        /// <summary>The v21 items, keyed by item number, filled from the v18 record.</summary>
        public Dictionary<int, NAACCRItem> PopulateOutputBuffer(string v180Buffer)
        {
            InitializeBuffers();
            foreach (NAACCRItem target in outputBuffer.Values)
            {
                NAACCRItem source = previous.GetItemByNumber(target.ItemNumber);
                if (source == null || source.ColumnStart < 1 || source.ColumnStart > v180Buffer.Length) continue;
                string value = v180Buffer.Substring(source.ColumnStart - 1, Math.Min(source.Length, v180Buffer.Length - source.ColumnStart + 1)).Trim();
                if (target.Length > 0 && value.Length > target.Length)
                {
                    ManualReview.Add(target.ItemNumber + ": value '" + value + "' cut to length " + target.Length);
                    value = value.Substring(0, target.Length);
                }
                target.DataValue = value;
            }
            return outputBuffer;
        }

        private static string[] Existing(string file)
        {
            return string.IsNullOrWhiteSpace(file) || !File.Exists(file) ? new string[0] : new[] { file };
        }
    }
}
