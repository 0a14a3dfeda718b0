using System;
using System.IO;
using System.Windows.Forms;
using System.Text;
using AbstractPlus.Utility;

namespace AbstractPlus.Utility
{
  public class Logger
  {
    private string logFileNameWithPath;
    private static string myDoc = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
    private static string myDocLogRoot = Path.Combine(myDoc, "LorraNo", "Logs");
    // per-user log location, which also alleviates potential write access problems in various locations
    private string defaultLogFile = Path.Combine(myDocLogRoot, "System", "LorraNo_System_Log.txt");
    private bool IsDebugMode;

    public string LogFileNameWithPath { get => logFileNameWithPath; set => logFileNameWithPath = value; }

    public void Write(string MessageString, bool ForceToWriteLog = false)
    {
      StringBuilder sB = new StringBuilder();

      try
      {
        // A null or whitespace path falls back to the default, and the fallback is stored, so
        // later Read and Reset calls use the same file.
        if (LogFileNameWithPath == null)
        {
          LogFileNameWithPath = defaultLogFile;
        }
        else
        {
          if (LogFileNameWithPath.Trim().Length == 0)
          {
            LogFileNameWithPath = defaultLogFile;
          }
        }

        // Write never creates the log file; it only appends once the file exists, so Reset must
        // have been called on this path at least once before anything is logged.
        if (File.Exists(LogFileNameWithPath))
        {
          // reset the value of IsDebugMode because User could turn DebugMode off/on
          Common.myconfig.Initialize(Common.g_ConfigFilePath);
          // Convert.ToBoolean throws on any option text other than a boolean, and that ends up in
          // the error dialog below.
          IsDebugMode = Convert.ToBoolean(Common.myconfig.GetOption("IsDebugMode"));

          // if string empty and call was to write, no need to do so.
          if (String.IsNullOrEmpty(MessageString))
          { return; }

          // Write out message only if IsDebugMode = true, or ForceToWriteLog is not false.
          // This is because not all error
          // should be written
          if (IsDebugMode == false) // debug is not on
          {
            if (ForceToWriteLog == false)
            {
              //don't write log message because debugMode is off
              //and message doesn't need to get writing 
              return;
            }
          }

          // Appending keeps earlier entries; each entry is a local timestamp, a dash rule, the
          // message and a blank line.
          using (StreamWriter sw = new StreamWriter(LogFileNameWithPath, true))
          {
            sB.Append(DateTime.Now);
            sB.Append(Environment.NewLine + "-------------------------");
            sB.Append(Environment.NewLine + MessageString);
            sB.Append(Environment.NewLine + Environment.NewLine);


            sw.WriteLine(sB.ToString());
          } //end using
        }
      }
      catch (Exception exc)
      {
        // use MsgBox here because this is a class
        MessageBox.Show("Problem occurred in Logger.Write " + Environment.NewLine + exc.Message, "Application Logger", MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
    }

    public void Reset()
    {
      try
      {
        if (File.Exists(logFileNameWithPath))
        {
          File.Delete(logFileNameWithPath);
        }

        // The file is recreated with one empty line, so the File.Exists check in Write passes
        // afterwards.
        using (StreamWriter w = File.CreateText(logFileNameWithPath))
        {
          w.WriteLine("");
        }
      }
      catch (Exception exc)
      {
        MessageBox.Show("Problem occurred in Logger.Reset " + Environment.NewLine + exc.Message, "Logger", MessageBoxButtons.OK, MessageBoxIcon.Error);
      }
    }

    public string Read()
    {
      StringBuilder sB = new StringBuilder();

      try
      {
        if (File.Exists(logFileNameWithPath))
        {
          using (StreamReader sR = new StreamReader(logFileNameWithPath))
          {
            while (sR.Peek() != -1)
            {
              // Line endings are rewritten to Environment.NewLine.
              sB.Append(sR.ReadLine() + Environment.NewLine);
            }
          }
        }
        else
        {
          // Callers get this placeholder text as if it were log content.
          sB.Append("Import Log file was not created.");
        }

        return sB.ToString();
      }
      catch (Exception exc)
      {
        MessageBox.Show("Problem occurred in Logger.Read " + Environment.NewLine + exc.Message, "Logger", MessageBoxButtons.OK, MessageBoxIcon.Error);
        // An empty string means the read failed and the error was already shown.
        return "";
      }
    }
  }
}
