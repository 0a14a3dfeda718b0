/*
 * Appends timestamped text entries to one log file under the user's Documents folder, reads that
 * file back, or empties it. Write drops empty messages, and drops any message that is not forced
 * while IsEnableDebugMode is false. Every method wraps I/O errors in a new Exception that carries
 * only the original message. Each instance starts with debug mode off and targets the same file
 * path.
 */
using System;
using System.Text;
using System.IO;
using System.Windows.Forms;

namespace AbstractPlus.Autoupdate 
{
    /// <summary>
    /// Provides basic logging functions.
    /// </summary>
    public class Logger
    {
        /// <summary>
        /// Environment.SpecialFolder.Personal is the user's Documents folder, so the log lives at
        /// Documents\AbstractPlus\Logs\System\AbstractPlus_Autoupdate_Log.txt.
        /// </summary>
        private static string MyDocFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "AbstractPlus");
        private string AutoUpdateRootDir = Path.Combine(MyDocFolder, "AbstractPlus", "Autoupdate");
        private string defaultLogFullName = Path.Combine(MyDocFolder, "Logs", "System", "AbstractPlus_Autoupdate_Log.txt");
        private bool isEnableDebugMode = false;

        /// <summary>
        /// Default Constructor.
        /// </summary>
        public Logger()
        {
        }

        public bool IsEnableDebugMode 
        {
            get { return this.isEnableDebugMode; }
            set { this.isEnableDebugMode = value; } 
        }

        /// <summary>
        /// Write to a log file.
        /// </summary>
        /// <param name="MessageString">The string to append to the end of the file.</param>
        public void Write(string MessageString, bool ForceToEnableDebugWrite = false)
        {
            StringBuilder sb = new StringBuilder();

            if (String.IsNullOrEmpty(MessageString)) return;
            // With debug mode off, messages are dropped unless ForceToEnableDebugWrite is true;
            // Impersonation passes true for its errors, so those are written regardless.
            if (!this.IsEnableDebugMode && !ForceToEnableDebugWrite) return;

            try
            {
                // Appends, and creates the file if it is missing, but the Logs\System folder must
                // already exist or StreamWriter throws; the using block closes the file after each
                // entry.
                using (StreamWriter objStreamWriter = new StreamWriter(this.defaultLogFullName, true))
                {
                    // Each entry is the timestamp in the current culture's format, then a dashed
                    // line, the message and blank lines.
                    sb.Append(DateTime.Now);
                    sb.Append(Environment.NewLine + "-------------------------");
                    sb.Append(Environment.NewLine + MessageString);
                    sb.Append(Environment.NewLine + Environment.NewLine);
                    objStreamWriter.WriteLine(sb.ToString());
                }
            }
            catch (Exception errRtn)
            {
                throw new Exception("Problem found in Logger.Write " + errRtn.Message.ToString());
            }
        }

        /// <summary>
        /// Resets contents of the log file, overwriting it.
        /// </summary>
        public void Reset()
        {
            StreamWriter objStreamWriter = null;
            try
            {

                FileInfo objFileInfo = new FileInfo(defaultLogFullName);
                if (objFileInfo.Exists)
                {
                    File.Delete(defaultLogFullName);
                }
                // After the delete, OpenOrCreate creates a new file, which ends up holding a
                // single line break.
                objStreamWriter = new StreamWriter(File.Open(defaultLogFullName, FileMode.OpenOrCreate));
                objStreamWriter.WriteLine("");

                return;
            }
            catch (Exception errRtn)
            {
                throw new Exception("Problem found in Logger.Reset " + errRtn.Message.ToString());
            }
            finally
            {
                if (objStreamWriter != null)
                    objStreamWriter.Dispose();
            }
        }

        /// <summary>
        /// Pulls the text of the log file.
        /// </summary>
        /// <returns>String containing the full text in the log file.</returns>
        public string Read()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();

            try
            {
                if (File.Exists(defaultLogFullName))
                {
                    using (StreamReader sr = new StreamReader(defaultLogFullName))
                    {
                        // Peek returns -1 at end of file; each line is re-terminated with
                        // Environment.NewLine, so the result ends with a line break.
                        while (sr.Peek() != -1)
                        {
                            sb.Append(sr.ReadLine() + Environment.NewLine);
                        }
                    }
                }
                else
                {
                    // A missing log yields this fixed text instead of an exception.
                    sb.Append("Import Log file was not created.");
                }
                return sb.ToString();
            }
            catch (Exception errRtn)
            {
                throw new Exception("Problem found in Logger.Read " + errRtn.Message);
            }
        }
    }
}
