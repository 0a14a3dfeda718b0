/*
 * Keeps application options as name/value rows in a DataSet that is loaded from and saved to an
 * XML file. Initialize must be called first: it records the file name and loads the file, or, when
 * the file is missing, adds an empty ConfigValues table before failing. GetOption and SetOption
 * then read and change the ConfigValues table in memory, and Store writes the whole DataSet back,
 * either to the remembered file or to a new one. Every failure is logged and rethrown as a new
 * exception whose message starts with the method name.
 */
using System;
using System.Data;
using System.IO;
using System.Configuration;
using System.Xml;

namespace AbstractPlus.Utility
{
    public class Configuration
    {
       
        /// <summary>
        /// Last file loaded or stored. Store() without arguments writes here, so it is null until
        /// Initialize or Store(string) runs.
        /// </summary>
        private string mConfigFileName;

        private DataSet DSoptions = new DataSet("ConfigOpt");
        
        public string ConfigFileName
        {
            get { return mConfigFileName; }
        }

        public System.Data.DataTable Initialize(string ConfigFile)
        {
            try
            {
                mConfigFileName = ConfigFile;


                if (File.Exists(ConfigFile))
            {
                //open the file if it exists.
                    XmlReaderSettings settings = new XmlReaderSettings();
                    // DTDs are ignored and no resolver is set, so reading the file does not fetch
                    // external entities.
                    settings.DtdProcessing = DtdProcessing.Ignore;
                    settings.XmlResolver = null;
                    using (XmlReader reader = XmlReader.Create(ConfigFile, settings))
                    {
                        DSoptions.ReadXml(reader);
                    }
                   

                }
                else 
            {
               
                DataTable dtConfigValues = new DataTable("ConfigValues");
                dtConfigValues.Columns.Add("OptionName", Type.GetType("System.String"));
                dtConfigValues.Columns.Add("OptionValue", Type.GetType("System.String"));
                // The empty table is added before the throw, so a caller that catches the error
                // can still call SetOption and Store to create the file.
                DSoptions.Tables.Add(dtConfigValues);
                throw new Exception("Could not find Configuration file");
            

                }
            
                // Returns the first table; GetOption and SetOption look up ConfigValues by name
                // instead.
                return DSoptions.Tables[0];
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Configuration.Initialize " + Environment.NewLine + ex.Message.ToString(), true);
                throw new Exception("Problem occurred in Configuration.Initialize " + Environment.NewLine + ex.Message.ToString());
            }
        }

        public void Store()
        {
            try
            {
                Store(mConfigFileName);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Configuration.Store " + Environment.NewLine + ex.Message.ToString(), true);
                throw new Exception("Problem occurred in Configuration.Store " + Environment.NewLine + ex.Message.ToString());
            }
        }

        public void Store(string ConfigFile)
        {
            try
            {
                mConfigFileName = ConfigFile;
                // Writes the whole DataSet, with every table, not only ConfigValues.
                DSoptions.WriteXml(ConfigFile);
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Configuration.Store " + Environment.NewLine + ex.Message.ToString(), true);
                throw new Exception("Problem occurred in Configuration.Store " + Environment.NewLine + ex.Message.ToString());
            }
        }


        public string GetOption(string OptionName)
        {
            string oOut = string.Empty;
              DataView dv = new DataView();
            try
            {
                dv = DSoptions.Tables["ConfigValues"].DefaultView;
              // The filter is set on the table's shared DefaultView, so it stays applied after the
              // call. Example: GetOption("Path") filters on OptionName='Path' and returns the
              // first match's value.
              dv.RowFilter = "OptionName='" + OptionName + "'";
                if (dv.Count > 0)
                {
                  oOut = Convert.ToString(dv[0]["OptionValue"]);
                }
                else
                {
                    // A missing option gives an empty string, not an exception.
                    oOut = "";
                }
                return oOut;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in Configuration.GetOption " + Environment.NewLine 
                   
                    + ex.Message.ToString(), true);
                throw new Exception("Problem occurred in Configuration.GetOption " + Environment.NewLine 
                    
                    + ex.Message.ToString());
            }
        }

        public void SetOption(string OptionName, string OptionValue)
        {
            try
            {
                DataView dv = DSoptions.Tables["ConfigValues"].DefaultView;
                dv.RowFilter = "OptionName='" + OptionName + "'";
                // For an existing name only the first matching row is updated; a new name appends
                // a row. Either way the change stays in memory until Store is called.
                if (dv.Count > 0)
                {
                    dv[0]["OptionValue"] = OptionValue;   
                }
                else
                {
                    System.Data.DataRow dr = DSoptions.Tables["ConfigValues"].NewRow();
                    dr["OptionName"] = OptionName;
                    dr["OptionValue"] = OptionValue;
                    DSoptions.Tables["ConfigValues"].Rows.Add(dr);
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
