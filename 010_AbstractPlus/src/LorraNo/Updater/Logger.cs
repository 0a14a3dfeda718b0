/*
 * Appends timestamped messages to a text log, but only when debug mode is on or the caller forces
 * the write, and can also wipe the log or read it back as one string. Every file operation uses
 * the path in defaultLogFullName, which by default points to UpgradeLog.txt in a Logs folder under
 * the current directory. Write calls PrepareLogFolder first, but Reset and Read do not, so Reset
 * fails if that folder is missing. Each public method turns a failure into a plain Exception that
 * keeps only the original message.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace LorraNo.Updater
{
    public class Logger
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public Logger() { }

        /// <summary>
        /// 默认的日志路径和文件名，另外建议设置为当前程序目录下，不要目录或文件名变化
        /// </summary>
        private string defaultLogFullName = Path.Combine(Environment.CurrentDirectory, "Logs", "UpgradeLog.txt");

        /// <summary>
        /// 获取或者设置日志保存的路径+文件名
        /// </summary>
        public string LogFilePath
        {
            // Any value is accepted; a null path makes the next Write, Reset or Read fail inside
            // its try block, so it surfaces as the wrapped Exception.
            set { defaultLogFullName = value; }
            get { return defaultLogFullName; }
        }

        //*******写日志时控制是否调试，false时表示不输出日志

        // 是否允许是写日志时保存到文件
        // <注意，只有该值为true时候才可以写文件，为了节省磁盘空间，默认已经关闭日志>
        private bool isEnableDebugMode = false;

        public bool IsEnableDebugMode
        {
            set { isEnableDebugMode = value; }
            get { return isEnableDebugMode; }
        }

        /// <summary>
        ///  写日志，只有调试状态为true或者 ForceToEnableDebugWrite=true 时写日志
        /// </summary>
        /// <param name="MessageString">写入日志的字符串</param>
        /// <param name="ForceToEnableDebugWrite">强制写调试日志</param>
        public void Write(string MessageString, bool ForceToEnableDebugWrite = false)
        {
            var newLogMessage = new StringBuilder();

            // Empty messages are dropped before the debug check, so even a forced write of an
            // empty string writes nothing.
            if (string.IsNullOrEmpty(MessageString))
                return;

            if (!IsEnableDebugMode && !ForceToEnableDebugWrite) return;//Return, if not allowed to write into log.

            try
            {
                PrepareLogFolder();

                // The true argument opens the file in append mode and creates it if absent; the
                // writer is disposed after every entry, so no handle stays open between calls.
                using (var sw = new System.IO.StreamWriter(defaultLogFullName, true))
                {
                    // The entry starts with a newline and WriteLine adds another, so entries are
                    // separated by a blank line, for example "msg" becomes an empty line, then
                    // "<local time>  msg".
                    newLogMessage.Append(Environment.NewLine + DateTime.Now + "  " + MessageString);
                    sw.WriteLine(newLogMessage.ToString());
                }
            }
            catch (Exception ex)
            {
                // Only the message text is kept; the original exception type and stack trace are
                // lost to callers.
                throw new Exception("Problem found in Logger.Write " + ex.Message.ToString());
            }
        }

        /// <summary>
        /// 删除并重新创建一个空的日志文件
        /// </summary>
        public void Reset()
        {
            StreamWriter sw = null;
            FileInfo fi = null;

            try
            {
                fi = new FileInfo(defaultLogFullName);

                if (fi.Exists)
                {
                    File.Delete(defaultLogFullName);
                }

                // The file was just deleted, so OpenOrCreate creates it here, and writing an empty
                // line leaves only a line break in it.
                sw = new StreamWriter(File.Open(defaultLogFullName, FileMode.OpenOrCreate));

                //清空日志文件
                sw.WriteLine("");
            }
            catch (Exception ex)
            {
                throw new Exception("Problem found in Logger.Reset " + ex.Message.ToString());
            }
            finally
            {
                // Disposing the writer also closes the FileStream opened by File.Open, even when
                // the write failed.
                sw?.Dispose();
            }
        }

        /// <summary>
        /// 读取日志
        /// </summary>
        /// <returns>日志字符串</returns>
        public string Read()
        {
            //StringBuilder描述：代表可变字符串（string muable），直接修改当前实例；而String类型的对象是不可变的。
            var logMessage = new StringBuilder();

            try
            {
                if (File.Exists(defaultLogFullName))
                {
                    using (StreamReader sr = new StreamReader(defaultLogFullName))
                    {
                        // Peek returns -1 at end of stream; each line gets Environment.NewLine
                        // appended, so the result ends with a newline even if the file did not.
                        while (sr.Peek() != -1)
                        {
                            logMessage.Append(sr.ReadLine() + Environment.NewLine);
                        }
                    }
                }
                else
                {
                    // A missing file gives this fixed text instead of an empty string or an
                    // exception.
                    logMessage.Append("Import Log file was not created.");
                }

                return logMessage.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception("Problem found in Logger.Read " + ex.Message);
            }
        }

        /// <summary>
        /// 检查存储日志的文件夹是否存在，不存在则创建
        /// </summary>
        public bool PrepareLogFolder()
        {
            // This is always the Logs folder under the current directory, whatever LogFilePath has
            // been set to.
            var logFilePath = Path.Combine(Environment.CurrentDirectory, "Logs");

            try
            {
                if (!Directory.Exists(logFilePath))
                {
                    Directory.CreateDirectory(logFilePath);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }

            // Only true is ever returned; a failure is rethrown instead of being reported as
            // false.
            return true;
        }
    }
}
