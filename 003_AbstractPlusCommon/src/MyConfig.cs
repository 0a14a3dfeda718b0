/*
 * Keeps the program's options as name and value rows in a ConfigValues table of an in-memory
 * DataSet read from an XML file. Initialize loads the file and remembers its name. GetOption and
 * SetOption look up rows by filtering the table's shared DefaultView, and Store writes the whole
 * set back. Initialize must run before the other members and before DBConnection or CriticalFolder
 * read their options. Without it the ConfigValues table does not exist and lookups throw.
 */
using AbstractPlus.Logger;
using System;
using System.Data;
using System.IO;

namespace AbstractPlus.Common
{
    public static class MyConfig
    {
        static DataSet DSoptions = new DataSet("ConfigOpt");

        static string mConfigFileName;

        public static string ConfigFileName
        {
            get { return mConfigFileName; }
        }

        public static DataTable Initialize(string ConfigFile)
        {
            try
            {

                // The name is kept even when the file is missing, so a later Store() creates the
                // file there.
                mConfigFileName = ConfigFile;
                if (File.Exists(ConfigFile))
                {
                    DSoptions.ReadXml(ConfigFile);
                }
                else
                {
                    // The empty table is added before the throw, so a caller that catches the
                    // exception can still use SetOption and GetOption; GetOption then returns an
                    // empty string for every name.
                    DataTable AppConfig = new DataTable("ConfigValues");
                    AppConfig.Columns.Add("OptionName", Type.GetType("System.String"));
                    AppConfig.Columns.Add("OptionValue", Type.GetType("System.String"));
                    DSoptions.Tables.Add(AppConfig);

                    throw new Exception("Could not find Configuration file");
                }
                // Returns the first table read, which GetOption expects to be the one named
                // ConfigValues.
                return DSoptions.Tables[0];
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Utility\\Configuration.Initialize", exp.Message, true);
                throw exp;
            }
        }

        public static void Store()
        {
            try
            {
                // Throws when neither Initialize nor Store(string) has set a file name yet.
                Store(mConfigFileName);
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Utility\\Configuration.Store", exp.Message, true);
                throw exp;
            }
        }

        public static void Store(string ConfigFile)
        {
            try
            {
                // Also replaces the remembered name, so later calls to Store() write to this file.
                mConfigFileName = ConfigFile;
                DSoptions.WriteXml(ConfigFile);
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Utility\\Configuration.Store", exp.Message, true);
                throw exp;
            }
        }

        public static string GetOption(string OptionName)
        {
            string ret = string.Empty;
            DataView t = new DataView();
            try
            {
                t = DSoptions.Tables["ConfigValues"].DefaultView;
                // The name is matched exactly inside a quoted filter string. With several matching
                // rows, the first one in table order wins, and an unknown name returns an empty
                // string. The filter stays set on the shared DefaultView after the call.
                t.RowFilter = "OptionName='" + OptionName + "'";
                if (t.Count > 0)
                    ret = Convert.ToString(t[0]["OptionValue"]);
                else
                    ret = "";
                return ret;
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Utility\\Configuration.GetOption", exp.Message, true);
                throw exp;
            }
        }

        public static void SetOption(string OptionName, string OptionValue)
        {
            try
            {
                DataView t;
                DataRow r;
                t = DSoptions.Tables["ConfigValues"].DefaultView;
                t.RowFilter = "OptionName='" + OptionName + "'";
                // Changes stay in memory until Store is called.
                if (t.Count > 0)
                    t[0]["OptionValue"] = OptionValue;
                else
                {
                    r = DSoptions.Tables["ConfigValues"].NewRow();
                    r["OptionName"] = OptionName;
                    r["OptionValue"] = OptionValue;
                    DSoptions.Tables["ConfigValues"].Rows.Add(r);
                }
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Utility\\Configuration.SetOption", exp.Message, true);
                throw exp;
            }
        }
    }
}
