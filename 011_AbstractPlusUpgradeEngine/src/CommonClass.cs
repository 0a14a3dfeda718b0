/*
 * Logger appends timestamped messages to one fixed log file,
 * AbstractPlus\Logs\System\AbstractPlus_Autoupdate_Log.txt, under the user's Personal folder. It
 * can also reset that file or read it back. Write only writes when IsEnableDebugMode is set or the
 * caller forces it, so a caller that wants an entry in every mode passes true. Every Logger method
 * wraps any failure in a new Exception whose message names the method. MyConfig is a plain holder
 * for a debug flag, a database folder and a SQL Server connection string, and XMove reads its
 * DatabasePath through Common.objMyConfig.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace AbstractPlus.UpgradeEngine
{
    public class Logger
    {
        #region Properties

        private bool isEnableDebugMode;
        public bool IsEnableDebugMode
        {
            get { return isEnableDebugMode; }
            set { isEnableDebugMode = value; }
        }

        /// <summary>
        /// Static, so all Logger instances share one root: the Personal folder plus AbstractPlus.
        /// </summary>
        private static string MyDoc = Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal), "AbstractPlus");
        private string WorkbenchDir = Path.Combine(MyDoc, "AbstractPlus", "Autoupdate");

        /// <summary>
        /// Write, Reset and Read all use this path, and none of them creates its folders, so
        /// Logs\System must already exist; PrepareFolderToDownloadUpdate called with the Personal
        /// folder as root creates it.
        /// </summary>
        private string defaultLogFullName = Path.Combine(MyDoc, "Logs", "System", "AbstractPlus_Autoupdate_Log.txt");
        #endregion

        public Logger()
        {
        }

        /// <summary>
        /// Write string message to log message file
        /// </summary>
        /// <param name="MessageString">A string message to write to log file</param>
        /// <param name="ForceToEnableDebugWrite">Force to wirte message that wont be displaed in release mode</param>
        public void Write(string MessageString, bool ForceToEnableDebugWrite = false)
        {
            StringBuilder sb = new StringBuilder();

            // Null or empty messages are dropped before the debug check, whatever
            // ForceToEnableDebugWrite says.
            if (string.IsNullOrEmpty(MessageString))
                return;

            if (!IsEnableDebugMode && !ForceToEnableDebugWrite)
                return;
            
            try
            {
                // The second argument true appends, so entries pile up until Reset. An entry is
                // the timestamp in the current culture's format, a dashed line, the message and
                // two line breaks, and WriteLine adds one more.
                using (StreamWriter w = new StreamWriter(defaultLogFullName, true))
                {
                    sb.Append(System.DateTime.Now);
                    sb.Append(Environment.NewLine + "-------------------------");
                    sb.Append(Environment.NewLine + MessageString);
                    sb.Append(Environment.NewLine + Environment.NewLine);

                    w.WriteLine(sb.ToString());
                }
            }
            catch (System.Exception ex)
            {

                throw new System.Exception("Problem found in Logger.Write " + ex.Message.ToString());
            }
        }

        public void Reset()
        {
            // Deleting the file and then opening it with OpenOrCreate leaves a file holding only
            // one blank line; the writer is disposed in finally so the handle is released even
            // when writing fails.
            StreamWriter sw = null;
            try
            {
                FileInfo f = new FileInfo(defaultLogFullName);
                
                if (f.Exists)
                    File.Delete(defaultLogFullName);

                sw = new StreamWriter(File.Open(defaultLogFullName, FileMode.OpenOrCreate));
                sw.WriteLine("");
            }

            catch (System.Exception ex)
            {
                throw new System.Exception("Problem found in Logger.Reset " + ex.Message.ToString());
            }
            finally
            {
                if (sw != null)
                    sw.Dispose();
            }

        }

        public string  Read()
        {
            StringBuilder sb = new StringBuilder();

            try
            {
                if (File.Exists(defaultLogFullName))
                {

                    using (StreamReader r = new StreamReader(defaultLogFullName))
                    {
                        // Peek returns -1 at end of stream, so every line is copied with a newline
                        // added, the last line included; an empty file gives an empty string.
                        while (r.Peek() != -1)
                        {
                            sb.Append(r.ReadLine() + System.Environment.NewLine);
                        }
                    }
                }
                else
                {
                    // A missing file is not an error: the caller gets this text instead of log
                    // content.
                    sb.Append("Import Log file was not created."); 
                }

                return sb.ToString();
            }

            catch (System.Exception ex)
            {
                throw new System.Exception("Problem found in Logger.Read " + ex.Message);
            }
        }
    }


    /// <summary>
    /// Plain settings holder with no validation; until set, the flag is false and both strings are
    /// null.
    /// </summary>
    public class MyConfig
    {

        private bool _IsDebugMode ;
        private string _DatabasePath;
        private string _SQLServerConnString;
        public bool IsDebugMode
        {
            get
            {
                return _IsDebugMode;
            }
            set
            {
                _IsDebugMode = value;
            }
        }

        public string DatabasePath
        {
            get
            {
                return _DatabasePath;
            }
            set
            {
                _DatabasePath = value;
            }
        }

        public string SQLServerConnString
        {
            get
            {
                return _SQLServerConnString;
            }
            set
            {
                _SQLServerConnString = value;
            }
        }
    }
}
