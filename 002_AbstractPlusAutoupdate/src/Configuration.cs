/*
 * Keeps option name/value pairs in a DataSet that is loaded from and saved to an XML file.
 * Initialize must run first: it remembers the file name and loads the file, or, when the file is
 * missing, adds an empty ConfigValues table and then throws. GetOption and SetOption work on the
 * ConfigValues table in memory, and nothing reaches disk until Store is called. Every method logs
 * a failure and throws a new Exception carrying the same message with a method prefix.
 */
using System;
using System.Data;
using System.IO;

namespace AbstractPlus.Autoupdate
{

    public class Configuration
    {

        /// <summary>
        /// Holds whatever tables the XML file defines. The option methods expect one named
        /// ConfigValues with OptionName and OptionValue columns.
        /// </summary>
        private DataSet DSoptions = new DataSet("ConfigOpt");
        private string mConfigFileName;

        public string ConfigFileName
        {
            get { return mConfigFileName; }
        }

        //This method is used for initializing the configuration file.
        public DataTable Initialize(string ConfigFile)
        {
            try
            {
                // The name is kept even if loading fails, so a later Store() writes to this path.
                mConfigFileName = ConfigFile;
                if (File.Exists(ConfigFile))
                {
                    DSoptions.ReadXml(ConfigFile);
                }
                else
                {
                    System.Data.DataTable dtbl = new DataTable("ConfigValues");
                    dtbl.Columns.Add("OptionName", Type.GetType("System.String"));
                    dtbl.Columns.Add("OptionValue", Type.GetType("System.String"));
                    DSoptions.Tables.Add(dtbl);
                    // The empty table is added before the throw, so a caller that catches the
                    // exception can still set options and call Store to create the file.
                    throw new Exception("Could not find Configuration file");
                }

                // Returns the first table read from the file, which is the ConfigValues table only
                // if the file lists it first.
                return DSoptions.Tables[0];
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Configuration.Initialize " + Environment.NewLine + ex.Message.ToString(), true);
                throw new Exception("Problem occurred in Configuration.Initialize " + Environment.NewLine + ex.Message.ToString());
            }
        }

        //This method is used to store the configuration file.
        public void Store()
        {
            try
            {
                // Writes to the name from the last Initialize or Store(string) call.
                Store(mConfigFileName);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Configuration.Store " + Environment.NewLine + ex.Message.ToString(), true);
                throw new Exception("Problem occurred in Configuration.Store " + Environment.NewLine + ex.Message.ToString());
            }
        }

        //This method is used to store the configuration file in a particular directory.
        public void Store(string ConfigFile)
        {
            try
            {
                // The new path replaces the remembered one, so later Store() calls also write
                // here.
                mConfigFileName = ConfigFile;
                DSoptions.WriteXml(ConfigFile);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Configuration.Store " + Environment.NewLine + ex.Message.ToString(), true);
                throw new Exception("Problem occurred in Configuration.Store " + Environment.NewLine + ex.Message.ToString());
            }
        }

        //This method is used to get the option values from the configuration file.
        public string GetOption(string OptionName)
        {
            string strOptionValue = string.Empty;
            System.Data.DataView dtvw = new DataView();

            try
            {
                dtvw = DSoptions.Tables["ConfigValues"].DefaultView;
                // The filter is set on the table's shared DefaultView, so it stays in place after
                // the call. The name is placed inside single quotes in the filter expression.
                dtvw.RowFilter = "OptionName='" + OptionName + "'";

                if (dtvw.Count > 0)
                {
                    // The first matching row wins. A null OptionValue converts to an empty string,
                    // which is the same result as a missing option.
                    strOptionValue = Convert.ToString(dtvw[0]["OptionValue"]);
                }
                else
                {
                    strOptionValue = "";
                }
                return strOptionValue;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Configuration.GetOption " + Environment.NewLine + ex.Message.ToString(), true);
                throw new Exception("Problem occurred in Configuration.GetOption " + Environment.NewLine + ex.Message.ToString());
            }
        }

        //This method is used to set the option values in the configuration file.
        public void SetOption(string OptionName, string OptionValue)
        {
            try
            {
                DataView dtvw = DSoptions.Tables["ConfigValues"].DefaultView;
                dtvw.RowFilter = "OptionName='" + OptionName + "'";
                // An existing option is updated in place, and only the first match is changed if
                // names repeat. Otherwise a new row is appended. Either change stays in memory
                // until Store is called.
                if (dtvw.Count > 0)
                {
                    dtvw[0]["OptionValue"] = OptionValue;
                }
                else
                {
                    DataRow dtr = DSoptions.Tables["ConfigValues"].NewRow();
                    dtr["OptionName"] = OptionName;
                    dtr["OptionValue"] = OptionValue;
                    DSoptions.Tables["ConfigValues"].Rows.Add(dtr);
                }
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Configuration.SetOption " + Environment.NewLine + ex.Message.ToString(), true);
                throw new Exception("Problem occurred in Configuration.SetOption " + Environment.NewLine + ex.Message.ToString());
            }
        }
    }
}
