using System;
using System.IO;
using System.Text;
using AbstractPlus.Utility;

namespace AbstractPlus.Logger
{
  /// <summary>
  /// The program-wide log. Every part writes through it; the program names the file once
  /// (LogFilePath) and Reset starts it anew. A message is written when it is an error or when
  /// MyConfig.cfg has IsDebugMode on. To Visual Basic it is a module: a file that imports
  /// AbstractPlus.Logger calls Write unqualified.
  /// </summary>
  [Microsoft.VisualBasic.CompilerServices.StandardModule]
  public static class Log
  {
    private static string defaultLogFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs", "System", "AbstractPlus_System_Log.txt");

    public static string LogFilePath { get; set; }

    public static void Write(string source, string message, bool isErr = false)
    {
      if (String.IsNullOrEmpty(message) && String.IsNullOrEmpty(source)) return;
      if (!isErr && !IsDebugMode()) return;
      try
      {
        if (LogFilePath == null) LogFilePath = defaultLogFile;
        string folder = Path.GetDirectoryName(Path.GetFullPath(LogFilePath));
        if (!Directory.Exists(folder)) Directory.CreateDirectory(folder);

        StringBuilder builder = new StringBuilder();
        builder.AppendLine("------------------------------------------------------------------");
        builder.AppendLine(DateTime.Now.ToString());
        builder.AppendLine(source);
        builder.AppendLine(message);
        lock (defaultLogFile)
        {
          File.AppendAllText(LogFilePath, builder.ToString());
        }
      }
      catch (Exception)
      {
        // a log that cannot be written must not stop the caller
      }
    }

    public static void Write(string message, bool isErr = false, bool unused = false)
    {
      Write("", message, isErr);
    }

    public static void Reset()
    {
      if (LogFilePath == null) LogFilePath = defaultLogFile;
      if (File.Exists(LogFilePath)) File.Delete(LogFilePath);
      File.WriteAllText(LogFilePath, "");
    }

    private static bool IsDebugMode()
    {
      try
      {
        if (!File.Exists(Common.g_ConfigFilePath)) return false;
        Configuration config = new Configuration();
        config.Initialize(Common.g_ConfigFilePath);
        bool debug;
        return Boolean.TryParse(config.GetOption("IsDebugMode"), out debug) && debug;
      }
      catch (Exception)
      {
        return false;
      }
    }
  }
}
