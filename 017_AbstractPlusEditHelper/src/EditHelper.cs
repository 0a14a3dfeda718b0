/*
 * Wraps an edits engine opened on a metafile and keeps editset, edit and preference state for
 * running edits on records. The constructor reads every editset and its edits (tags, descriptions,
 * field lists) into Editset and Edit objects and hands that list back to the engine.
 * LoadConfiguration then picks one editset by the preference's name, makes it current, loads it
 * against the layout named by EditRecordlayout and sets per-edit options. RunEditsBatch and
 * GetEditIndex read CurrentEditset and CurrentPreference, so LoadConfiguration has to succeed
 * before either is called. GetEditsetPreference builds the preference from DBManager and
 * DisplayManager tables, and UpdateColumnPositionsFromMetafileLayout copies field start positions
 * from the metafile into a caller's table.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using AbstractPlus.DAL;
using AbstractPlus.NAACCRLayout;
using AbstractPlus.EDITS50Wrapper;
using AbstractPlus.Logger;

namespace AbstractPlus.EditHelper
{
    public class EditHelper
    {
        /// <summary>
        /// Engine created in the constructor and used by every method; all names are turned into
        /// tags through it before editsets are loaded or run.
        /// </summary>
        private EditsEngine eng;

        public SqlConnection DataConnection
        {
            get;
            set;
        }

        /// <summary>
        /// Handed to the engine as its NAACCRDictionary just before each batch run, so a caller
        /// must set it before RunEditsBatch.
        /// </summary>
        public Dictionary<int, NAACCRDictionaryItem> Recordlayout
        {
            get;
            set;
        }

        /// <summary>
        /// Layout name, resolved to a layout tag with GetLayoutTagByName whenever an editset is
        /// loaded or run.
        /// </summary>
        public string EditRecordlayout
        {
            get;
            set;
        }

        public List<EditsetException> Exceptions
        {
            get;
            set;
        }

        /// <summary>
        /// Set by LoadConfiguration to the same Editset object held in the engine's list, so
        /// changes made through it are seen by the engine too.
        /// </summary>
        public Editset CurrentEditset
        {
            get;
            set;
        }

        public EditsetPreference CurrentPreference
        {
            get;
            set;
        }

        public string Version
        {
            get;
            set;
        }

        /// <summary>
        /// Must be assigned by the caller before GetEditsetPreference, which reads the preference
        /// row through it.
        /// </summary>
        public DataManager DBManager
        {
            get;
            set;
        }

        /// <summary>
        /// Supplies display fields for SuppressInit and the exception rows for
        /// GetEditsetPreference; must be set before either path runs.
        /// </summary>
        public DisplayHandler DisplayManager
        {
            get;
            set;
        }

        public string MetafileName
        {
            get;
            set;
        }

        public EditHelper(string Filename, string EditRecordlayoutName)
        {
            try
            {
                Log.Write("AbstractPlus.EditHelper\\EditHelper.EditHelper", "File Name" + Environment.NewLine + "Edit Record layout Name" + EditRecordlayoutName);
                MetafileName = Filename;
                EditRecordlayout = EditRecordlayoutName;
                eng = new EditsEngine();
                eng.Initialize(Filename);
                Version = eng.Version;
                List<string> editSetNames = eng.GetEditsets();
                List<Editset> editsets = new List<Editset>();
                foreach (string item in editSetNames)
                {
                    Editset editset = new Editset();
                    editset.Name = item;
                    editset.Tag = eng.GetEditsetTagByName(item);
                    editset.Description = eng.GetEditsetDescriptionByName(item);
                    List<string> edits = eng.GetEdits(eng.GetEditsetTagByName(item));
                    Dictionary<string, Edit> editsByName = new Dictionary<string, Edit>();
                    int editCount = 0;
                    foreach (string editName in edits)
                    {
                        Edit edit = new Edit();
                        edit.EditName = editName;
                        edit.Tag = eng.GetEditTagByName(editName);
                        edit.Description = eng.GetEditDescriptionByName(editName);
                        // Index is the 0-based position in the order the engine listed the edits,
                        // so the third edit gets 2.
                        edit.Index = editCount;
                        editCount++;
                        // Every option starts at zero and EditOption at NoEdit; LoadConfiguration
                        // passes these values to the engine, so with no other changes each edit
                        // gets all-zero options.
                        edit.NoSkip = 0;
                        edit.SkipEmpty = 0;
                        edit.SkipFail = 0;
                        edit.Suppress = 0;
                        edit.EditOption = (int)EncodedEditOption.NoEdit;
                        edit.SuppressCondition = "";
                        edit.SuppressWarn = 0;
                        edit.Fields = eng.GetEditFields(edit.Tag);
                        // Dictionary.Add throws if one editset lists the same edit name twice; the
                        // catch logs it and construction fails.
                        editsByName.Add(editName, edit);
                    }
                    editset.Edits = editsByName;
                    editset.NumEdits = editCount;
                    editsets.Add(editset);
                }
                eng.Editsets = editsets;
            }
            catch (Exception ex)
            {
                Log.Write("AbstractPlus.EditHelper\\EditHelper.EditHelper", ex.Message, isErr: true);
                throw ex;
            }
        }

        public List<string> GetEditsetNamesList()
        {
            return eng.GetEditsets();
        }

        /// <summary>
        /// Loads each editset against the configured layout in turn and stops at the first negative
        /// result, so editsets loaded before it stay loaded.
        /// </summary>
        public void LoadAllEditsets()
        {
            List<string> editSetNames = eng.GetEditsets();
            string layoutTagByName = eng.GetLayoutTagByName(EditRecordlayout);
            foreach (string item in editSetNames)
            {
                string editsetTagByName = eng.GetEditsetTagByName(item);
                int loadResult = eng.LoadEditset(editsetTagByName, layoutTagByName);
                if (loadResult < 0)
                {
                    throw new Exception("Error loading editset - " + item);
                }
            }
        }

        /// <summary>
        /// Returns false when the engine load returns -1 or setting an edit's options throws, and
        /// throws when the preference's editset name is not in the metafile; on success edtset
        /// refers to the same object as CurrentEditset.
        /// </summary>
        public bool LoadConfiguration(ref Editset edtset, EditsetPreference currentPreference, bool CSOnly = false)
        {
            try
            {
                bool editsetFound = false;
                CurrentPreference = currentPreference;
                foreach (Editset editset in eng.Editsets)
                {
                    if (editset.Name == currentPreference.EditsetName)
                    {
                        editsetFound = true;
                        CurrentEditset = editset;
                        eng.CurrentEditset = editset;
                        CurrentEditset.EditsetExceptions = currentPreference.Exceptions;
                        edtset = CurrentEditset;
                        break;
                    }
                }
                if (!editsetFound)
                {
                    throw new Exception("Error in LoadConfiguration. Editset name: " + currentPreference.EditsetName + " not found in metafile.");
                }
                string editsConditionType = "";
                string editsetTagByName = eng.GetEditsetTagByName(currentPreference.EditsetName);
                if (currentPreference != null)
                {
                    CurrentEditset.Name = currentPreference.EditsetName;
                    CurrentEditset.SkipCondition = currentPreference.SkipCondition;
                    CurrentEditset.ExecuteOption = 0;
                }
                CurrentEditset.SkipCondition = editsConditionType;
                CurrentEditset.EditsetExceptions = currentPreference.Exceptions;
                string layoutTagByName = eng.GetLayoutTagByName(EditRecordlayout);
                eng.CurrentEditset = CurrentEditset;
                // Only -1 counts as failure here, while LoadAllEditsets rejects any negative
                // result.
                if (eng.LoadEditset(editsetTagByName, layoutTagByName) == -1)
                {
                    return false;
                }
                foreach (KeyValuePair<string, Edit> edit in CurrentEditset.Edits)
                {
                    string editTagByName = eng.GetEditTagByName(edit.Key);
                    try
                    {
                        // Options come from the Edit objects built in the constructor; a failure
                        // on any edit stops the loop and returns false, leaving earlier edits
                        // already set.
                        eng.SetEditOptions(editsetTagByName, editTagByName, edit.Value.Suppress, edit.Value.SkipEmpty, edit.Value.SkipFail, 0);
                    }
                    catch
                    {
                        return false;
                    }
                }
                // Exception edits whose names exist in this editset are reset to all-zero options;
                // names not found are skipped, and the exception's own flags are applied later by
                // RunEditsBatch.
                foreach (Edit exception in currentPreference.Exceptions)
                {
                    if (edtset.Edits.ContainsKey(exception.EditName))
                    {
                        eng.SetEditOptions(editsetTagByName, eng.GetEditTagByName(exception.EditName), 0, 0, 0, 0);
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                Log.Write("AbstractPlus.EditHelper\\EditHelper.LoadConfiguration", ex.Message, isErr: true);
                throw ex;
            }
        }

        /// <summary>
        /// True when the item number appears in the field list the engine reports for that edit
        /// tag.
        /// </summary>
        public bool IsFieldInEdit(string EditTag, int ItemNo)
        {
            try
            {
                if (eng.GetEditFields(EditTag).Contains(ItemNo))
                {
                    return true;
                }
                return false;
            }
            catch (Exception ex)
            {
                Log.Write("AbstractPlus.EditHelper\\EditHelper.IsFieldInEdit", ex.Message, isErr: true);
                throw ex;
            }
        }

        /// <summary>
        /// Returns null after logging and showing a message when the layout tag is blank; otherwise
        /// returns an empty string and replaces errors with the engine's result for this one
        /// record.
        /// </summary>
        public string RunEditsBatch(string record, ref List<EditError> errors, bool CSOnly)
        {
            string editName = "";
            string editTag = "";
            string editsetTag = "";
            string layoutTag = "";
            try
            {
                editsetTag = eng.GetEditsetTagByName(CurrentEditset.Name);
                layoutTag = eng.GetLayoutTagByName(EditRecordlayout);
                if (layoutTag.Trim() == "")
                {
                    Log.Write("AbstractPlus.EditHelper\\EditHelper.RunEditsBatch", "Edit Record layout " + EditRecordlayout + " not found in Edits meta file.", isErr: true);
                    MessageBox.Show("Edit Record layout " + EditRecordlayout + " not found in Edits meta file.");
                    return null;
                }
                eng.NAACCRDictionary = Recordlayout;
                string editsetTagByName = eng.GetEditsetTagByName(CurrentPreference.EditsetName);
                // With SuppressInit, each edit is first suppressed and then cleared again if any
                // of its fields are displayed for the config; for example fields {10, 20} against
                // displayed {20, 30} intersect once, so the edit is unsuppressed, while fields
                // {40} stay suppressed.
                if (CurrentPreference.SuppressInit)
                {
                    List<int> displayFields = DisplayManager.GetDisplayFields(CurrentPreference.ConfigID);
                    foreach (KeyValuePair<string, Edit> edit in CurrentEditset.Edits)
                    {
                        eng.SetEditOptions(editsetTagByName, edit.Value.Tag, 1, 0, 0, 0);
                        int count = (from i in edit.Value.Fields
                                     select i).Intersect(displayFields).Count();
                        if (count > 0)
                        {
                            eng.SetEditOptions(editsetTagByName, edit.Value.Tag, 0, 0, 0, 0);
                        }
                    }
                }
                // Exceptions are applied after the SuppressInit pass, so their Suppress, SkipEmpty
                // and SkipFail values override it for those edits.
                foreach (Edit editsetException in CurrentEditset.EditsetExceptions)
                {
                    int suppress = 0;
                    int skipEmpty = 0;
                    int skipFail = 0;
                    suppress = editsetException.Suppress;
                    skipEmpty = editsetException.SkipEmpty;
                    skipFail = editsetException.SkipFail;
                    editName = editsetException.EditName;
                    editTag = eng.GetEditTagByName(editName);
                    // The editset is loaded again before each exception's options are set.
                    eng.LoadEditset(editsetTag, layoutTag);
                    eng.SetEditOptions(editsetTag, editTag, suppress, skipEmpty, skipFail, 0);
                    // Cleared after each exception so the error log shows an edit tag only when
                    // the failure came from inside this loop.
                    editName = "";
                    editTag = "";
                }
                // ExecuteOption is the value LoadConfiguration set, which is 0.
                errors = eng.RunEditset(editsetTag, layoutTag, record, CurrentEditset.ExecuteOption);
                return "";
            }
            catch (Exception ex)
            {
                Log.Write("AbstractPlus.EditHelper\\EditHelper.RunEditsBatch", ex.Message + Environment.NewLine + "Edit Set Tag " + editsetTag + "Edit Tag " + editTag, isErr: true);
                throw ex;
            }
        }

        /// <summary>
        /// Counts positions while enumerating CurrentEditset.Edits and compares names ignoring
        /// case, unlike the dictionary's own key lookup; returns -1 when no name matches.
        /// </summary>
        public int GetEditIndex(string Editname)
        {
            int index = 0;
            try
            {
                foreach (KeyValuePair<string, Edit> edit in CurrentEditset.Edits)
                {
                    if (Editname.Equals(edit.Value.EditName, StringComparison.OrdinalIgnoreCase))
                    {
                        return index;
                    }
                    index++;
                }
                return -1;
            }
            catch (Exception ex)
            {
                Log.Write("AbstractPlus.EditHelper\\EditHelper.GetEditIndex", ex.Message, isErr: true);
                throw ex;
            }
        }

        public EditsetPreference GetEditsetPreference(int displayid)
        {
            try
            {
                DataTable preferenceTable = DBManager.GetEditsetPreference(displayid);
                List<Edit> exceptions = new List<Edit>();
                // Only the first row is read; an empty table makes Rows[0] throw, which the catch
                // logs and rethrows.
                DataRow dataRow = preferenceTable.Rows[0];
                EditsetPreference preference = new EditsetPreference();
                preference.ConfigID = displayid;
                preference.EditsetName = dataRow["EditsetName"].ToString();
                // bool.Parse accepts only true/false text in any case, so a null or other value in
                // any flag column throws FormatException.
                preference.SkipEmpty = bool.Parse(dataRow["skipempty"].ToString());
                preference.SkipFail = bool.Parse(dataRow["skipfail"].ToString());
                preference.SuppressWarning = bool.Parse(dataRow["suppresswarn"].ToString());
                preference.RunMulti = bool.Parse(dataRow["RunMulti"].ToString());
                preference.RunSingle = bool.Parse(dataRow["RunSingle"].ToString());
                preference.RunOnMove = bool.Parse(dataRow["RunOnMove"].ToString());
                preference.RunOnOpen = bool.Parse(dataRow["RunOnOpen"].ToString());
                preference.RunOnSave = bool.Parse(dataRow["RunOnSave"].ToString());
                preference.SuppressInit = bool.Parse(dataRow["SuppressInit"].ToString());
                DataTable editExceptions = DisplayManager.GetEditExceptions(displayid);
                foreach (DataRow item in editExceptions.Rows)
                {
                    Edit edit = new Edit();
                    edit.EditName = item["editname"].ToString();
                    // Convert.ToInt32 on a bool gives 1 or 0, so "True" becomes 1; these exception
                    // edits carry only a name and flags, with no tag or field list.
                    edit.NoSkip = Convert.ToInt32(bool.Parse(item["noskip"].ToString()));
                    edit.SkipEmpty = Convert.ToInt32(bool.Parse(item["skipempty"].ToString()));
                    edit.SkipFail = Convert.ToInt32(bool.Parse(item["skipfail"].ToString()));
                    edit.Suppress = Convert.ToInt32(bool.Parse(item["suppress"].ToString()));
                    edit.SuppressWarn = Convert.ToInt32(bool.Parse(item["suppresswarn"].ToString()));
                    exceptions.Add(edit);
                }
                preference.Exceptions = exceptions;
                return preference;
            }
            catch (Exception ex)
            {
                Log.Write("AbstractPlus.EditHelper\\EditHelper.GetEditsetPreference", ex.Message, isErr: true);
                throw ex;
            }
        }

        /// <summary>
        /// Sets FieldStart on each buffer row to the start position the metafile gives for that
        /// row's field number in the named layout; throws when the layout name has no tag.
        /// </summary>
        public void UpdateColumnPositionsFromMetafileLayout(string layout, DataTable dataBuffer)
        {
            string layoutTagByName = eng.GetLayoutTagByName(layout);
            if (layoutTagByName == "")
            {
                throw new Exception("Exception: Lauout tag for layout name = " + layout + " not found in the metafile");
            }
            // Joins the layout-field pivot to fields and layouts to get each field number's start
            // position in this layout; single quotes in the tag are doubled for the SQL literal.
            DataTable cursorData = eng.GetCursorData("select FieldNumber, StartPos from ee_layoutfieldspivot a join ee_fields b  on a.fieldpkey=b.pkey join ee_layouts c on a.layoutpkey=c.pkey where layouttag='" + (layoutTagByName ?? "").Replace("'", "''") + "'");
            foreach (DataRow row in dataBuffer.Rows)
            {
                // Rows with no matching field number keep their FieldStart; when several rows
                // match, the first one's StartPos is used, so field 390 with StartPos 553 sets
                // FieldStart to 553.
                if (cursorData.Select("FieldNumber='" + row["FieldNumber"].ToString() + "'").Length != 0)
                {
                    row["FieldStart"] = cursorData.Select("FieldNumber='" + row["FieldNumber"].ToString() + "'")[0]["StartPos"];
                }
            }
        }
    }
}
