/*
 * Holds one record's values in its own copy of the layout items, so setting a value never changes
 * the layout or another record. Split and Read fill ItemValue from a fixed-width line, and Join
 * and Write build a line from the values. Update, GetItemByName and GetItemByItemNumber reach
 * single items. Copy gives an independent record with the same values, and Empty clears values in
 * place.
 */
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;
using AbstractPlus.NAACCRLayout.Constants;

namespace AbstractPlus.NAACCRLayout
{
    /// <summary>
    /// Contians a Dictionary of Naaccr Item Objects
    /// </summary>
    public class NaaccrRecord : IEnumerable
    {
        #region Properties
        public int ID { get; set; }
        /// <summary>
        /// Join uses its integer value as the width of the line it builds.
        /// </summary>
        public RecordLength Size { get; set; }
        public Dictionary<int, NAACCRDictionaryItem> NAACCRItems { get; set; }
        #endregion Properties

        #region Constructor
        /// <summary>
        /// Copies every metadata field from each source item except ItemStop and sets ItemValue to
        /// "" whatever the source held; the new dictionary keeps the same keys.
        /// </summary>
        public NaaccrRecord(Dictionary<int, NAACCRDictionaryItem> NaaccrItems, RecordLength size)
        {
            Size = size;
            Dictionary<int, NAACCRDictionaryItem> items = new Dictionary<int, NAACCRDictionaryItem>();
            NAACCRDictionaryItem nitem;
            foreach (KeyValuePair<int, NAACCRDictionaryItem> kvp in NaaccrItems)
            {
                nitem = new NAACCRDictionaryItem();
                nitem.ItemNumber = kvp.Value.ItemNumber;
                nitem.ItemLongName = kvp.Value.ItemLongName;
                nitem.ItemShortName = kvp.Value.ItemShortName;
                nitem.ItemStart = kvp.Value.ItemStart;
                nitem.ItemLength = kvp.Value.ItemLength;
                nitem.ItemAbstractTable = kvp.Value.ItemAbstractTable;
                nitem.ItemMedicalTable = kvp.Value.ItemMedicalTable;
                nitem.ItemPatientTable = kvp.Value.ItemPatientTable;
                nitem.ItemInvisible = kvp.Value.ItemInvisible;
                nitem.ItemPromptType = kvp.Value.ItemPromptType;
                nitem.ItemPromptValue = kvp.Value.ItemPromptValue;
                nitem.ItemProtected = kvp.Value.ItemProtected;
                nitem.ItemUserPrompt = kvp.Value.ItemUserPrompt;
                nitem.ItemJustification = kvp.Value.ItemJustification;
                nitem.ItemUnknownValue = kvp.Value.ItemUnknownValue;
                nitem.ItemValue = "";
                items.Add(nitem.ItemNumber, nitem);
            }
            NAACCRItems = items;
        }
        #endregion Constructor

        #region Iterator
        /// <summary>
        /// Yields each entry as a boxed KeyValuePair&lt;int, NAACCRDictionaryItem&gt;, so callers
        /// cast to that pair rather than to the item.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            foreach (KeyValuePair<int, NAACCRDictionaryItem> kvp in NAACCRItems)
            {
                object element = kvp;
                if (element == null)
                {
                    break;
                }
                yield return element;
            }
        }
        #endregion Iterator

        #region Methods
        /// <summary>
        /// Seeks RecordNumber * RecordLength from the start, so RecordNumber is 0-based and
        /// RecordLength must include the terminator: record 2 of 3341-wide records starts at 6682.
        /// Values keep their spaces, unlike Split.
        /// </summary>
        public void Read(string FileName, int RecordNumber, int RecordLength)
        {
            BinaryReader reader = new BinaryReader(File.Open(FileName, FileMode.Open));
            reader.BaseStream.Seek(RecordNumber * RecordLength, SeekOrigin.Begin);
            // ReadChars counts characters under BinaryReader's default UTF-8 decoding, which
            // matches bytes only for single-byte text.
            string record = new string(reader.ReadChars(RecordLength));
            foreach (KeyValuePair<int, NAACCRDictionaryItem> kvp in NAACCRItems)
            {
                kvp.Value.ItemValue = record.Substring(kvp.Value.ItemStart - 1, kvp.Value.ItemLength);
            }
            reader.Close();
        }
        public void Write(string FileName, int RecordLength)
        {
            StreamWriter sr = new StreamWriter(FileName, true);
            // Starts as RecordLength spaces, so columns that no item covers stay blank.
            StringBuilder sb = new StringBuilder(new string(' ', RecordLength));

            foreach (NAACCRDictionaryItem item in NAACCRItems.Values) 
            {
                // A field that ends exactly at the last column gives start + length = RecordLength
                // + 1, so that field is still written.
                if (item.ItemStart + item.ItemLength - 1 <= RecordLength)
                {
                    sb.Remove(item.ItemStart - 1, item.ItemLength);
                    // A value longer than ItemLength is inserted whole, which lengthens the line
                    // and shifts later columns right.
                    sb.Insert(item.ItemStart - 1, item.ItemValue.PadRight(item.ItemLength));
                }
            }

            sr.WriteLine(sb.ToString());
            sr.Flush();
            sr.Close();
        }

        /// <summary>
        /// The constructor copies metadata and blanks the values, so the loop then copies each
        /// value across. Both records share keys, so the indexer finds every entry.
        /// </summary>
        public NaaccrRecord Copy()
        {
            NaaccrRecord newRecord = new NaaccrRecord(this.NAACCRItems, this.Size);
            foreach (KeyValuePair<int, NAACCRDictionaryItem> kvp in this.NAACCRItems)
            {
                newRecord.NAACCRItems[kvp.Key].ItemValue = kvp.Value.ItemValue;
            }
            return newRecord;
        }

        /// <summary>
        /// Changes this record in place and returns it; no new record is made.
        /// </summary>
        public NaaccrRecord Empty()
        {
            foreach (KeyValuePair<int, NAACCRDictionaryItem> kvp in NAACCRItems)
            {
                kvp.Value.ItemValue = "";
            }
            return this;
        }

        /// <summary>
        /// Matches on ItemNumber, the same value as the key; an unknown number changes nothing and
        /// reports nothing.
        /// </summary>
        public void Update(int Item, string Value)
        {
            foreach (KeyValuePair<int, NAACCRDictionaryItem> kvp in NAACCRItems)
            {
                if (kvp.Value.ItemNumber == Item)
                {
                    kvp.Value.ItemValue = Value;
                    break;
                }
            }
        }
        /// <summary>
        /// Compares names ignoring case and surrounding spaces, and returns the first match in
        /// dictionary order, or null when none matches.
        /// </summary>
        public NAACCRDictionaryItem GetItemByName(string FieldName)
        {
            NAACCRDictionaryItem item = null;
            foreach (KeyValuePair<int, NAACCRDictionaryItem> kvp in NAACCRItems)
            {
                if (kvp.Value.ItemShortName.ToLower().Trim() == FieldName.ToLower().Trim())
                {
                    item =  kvp.Value;
                    break;
                }
            }
            return item;
        }
        public NAACCRDictionaryItem GetItemByItemNumber(int ItemNumber)
        {
            // Throws KeyNotFoundException for a missing number, unlike Update, which ignores it.
            return NAACCRItems[ItemNumber];
        }

        public void Split(string record)
        {
            foreach (KeyValuePair<int, NAACCRDictionaryItem> kvp in NAACCRItems)
            {
                // Values are trimmed, so "  12" in a 4-wide field becomes "12"; a record too short
                // for an item makes Substring throw.
                kvp.Value.ItemValue = record.Substring(kvp.Value.ItemStart - 1, kvp.Value.ItemLength).Trim();
            }
        }

        public string Join()
        {
            // There is no column bound check here, unlike in Write, so an item ending past Size
            // makes Remove throw.
            StringBuilder builder = new StringBuilder(new string(' ', (int)Size));
            
            
            // Items are applied in dictionary order; where items overlap, the later item's text
            // replaces the earlier.
            foreach (KeyValuePair<int, NAACCRDictionaryItem> kvp in NAACCRItems)
            {
                builder.Remove(kvp.Value.ItemStart - 1, kvp.Value.ItemLength);
                // Y pads with leading zeros, R with leading spaces, and any other value pads on
                // the right: a 3-wide "7" becomes "007", "  7" or "7  ".
                if (kvp.Value.ItemJustification == "Y")
                {
                    builder.Insert(kvp.Value.ItemStart - 1, kvp.Value.ItemValue.PadLeft(kvp.Value.ItemLength, '0'));
                }
                else if (kvp.Value.ItemJustification == "B")
                {
                    // This tests the item's value. An empty value puts the removed columns back
                    // as blanks.
                    if (kvp.Value.ItemValue.Trim().Length > 0)
                    {
                        builder.Insert(kvp.Value.ItemStart - 1, kvp.Value.ItemValue.PadLeft(kvp.Value.ItemLength, '0'));
                    }
                    else
                    {
                        builder.Insert(kvp.Value.ItemStart - 1, new string(' ', kvp.Value.ItemLength));
                    }
                }
                else if (kvp.Value.ItemJustification == "R")
                {
                    builder.Insert(kvp.Value.ItemStart - 1, kvp.Value.ItemValue.PadLeft(kvp.Value.ItemLength));
                }
              
                else
                {
                    builder.Insert(kvp.Value.ItemStart - 1, kvp.Value.ItemValue.PadRight(kvp.Value.ItemLength));
                }
            }

            return builder.ToString();
        }

        #endregion Methods
    }
}
