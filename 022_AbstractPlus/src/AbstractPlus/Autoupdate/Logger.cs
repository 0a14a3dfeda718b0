/*
 * Appends timestamped messages to a text file, and can clear that file or read it back. Write
 * skips empty messages, and skips the rest unless debug mode is on or the caller forces the write.
 * When no path has been set, Write uses AbstractPlusLog.txt in the Personal folder and stores that
 * path in fileNameWithPath. Reset and Read use the same field, so they see the default file only
 * after a Write has stored it or a path was assigned. File errors come back as a new Exception
 * that carries the original message.
 */
using System;
using System.IO;
using System.Text;

namespace AbstractPlus.Autoupdate
{
    public class Logger
    {
        public Logger()
        {

        }

        string fileNameWithPath;
        /// <summary>
        /// Personal resolves to the user's documents folder. This path is copied into
        /// fileNameWithPath only when Write finds that field null.
        /// </summary>
        string defaultLogFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "AbstractPlusLog.txt");
        public string FileNameWithPath
        {
            get
            {
                return fileNameWithPath;
            }
            set
            {
                fileNameWithPath = value;
            }
        }

        bool isEnableDebugMode;
        public bool IsEnableDebugMode
        {
            get
            {
                return isEnableDebugMode;
            }
            set
            {
                isEnableDebugMode = value;
            }
        }
        /// <summary>
        /// This function is used to record logs
        /// </summary>
        /// <param name="MessageString">message to record</param>
        /// <param name="ForceToEnableDebugWrite">writes even when debug mode is off</param>
        public void Write(string MessageString, bool ForceToEnableDebugWrite = false)
        {
            StringBuilder strBuilder = new StringBuilder();

            if (string.IsNullOrEmpty(MessageString))
            {
                return;
            }

            // For example, with IsEnableDebugMode false, Write("x") returns here, while Write("x",
            // true) still reaches the file.
            if (!(IsEnableDebugMode) && !(ForceToEnableDebugWrite))
            {
                return;
            }

            try
            {
                if (fileNameWithPath == null)
                { fileNameWithPath = defaultLogFile; }
                StreamWriter sw = new StreamWriter(fileNameWithPath, true);
                // Each entry holds the current date and time, a dashed line, the message and a
                // blank line, and WriteLine adds one more line break after them.
                strBuilder.Append(DateTime.Now);
                strBuilder.Append(Environment.NewLine + "-------------------------");
                strBuilder.Append(Environment.NewLine + MessageString);
                strBuilder.Append(Environment.NewLine + Environment.NewLine);

                sw.WriteLine(strBuilder.ToString());
                sw.Flush();
                sw.Close();
            }
            catch (Exception ex)
            {
                throw new Exception("Problem found in Common.objLogger " + ex.Message.ToString());
            }
        }

        /// <summary>
        /// This function is used to reset the log file
        /// </summary>
        public void Reset()
        {
            StreamWriter sw = null;
            FileInfo fileinfo = null;
            try
            {
                fileinfo = new FileInfo(fileNameWithPath);
                if (fileinfo.Exists)
                {
                    // The file is deleted and then re-created, so a reset leaves only a single
                    // empty line behind.
                    File.Delete(fileNameWithPath);
                }

                sw = new StreamWriter(File.Open(fileNameWithPath, FileMode.OpenOrCreate));
                sw.WriteLine("");
            }
            catch (Exception ex)
            {
                throw new Exception("Problem found in Logger.Reset " + ex.Message.ToString());
            }
            finally
            {
                if (sw != null)
                {
                    sw.Dispose();
                }
            }
        }

        /// <summary>
        /// This function is used to read the log file
        /// </summary>
        /// <returns>returns the log file content</returns>
        public string Read()
        {
            StringBuilder strBuilder = new StringBuilder();
            try
            {
                if (File.Exists(fileNameWithPath))
                {
                    StreamReader sr = new StreamReader(fileNameWithPath);
                    // Peek returns -1 at the end of the stream. Every line is copied with
                    // Environment.NewLine appended, including the last one.
                    while (sr.Peek() != -1)
                    {
                        strBuilder.Append(sr.ReadLine() + Environment.NewLine);
                    }
                    sr.Close();
                }
                else
                {
                    // A missing file is reported as this text instead of as an exception. This
                    // also happens when no path is known yet.
                    strBuilder.Append("Import Log file was not created.");
                }
                return strBuilder.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("Problem found in Logger.Read " + ex.Message);
            }
        }
    }
}
