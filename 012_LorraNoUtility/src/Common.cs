using System;
using System.IO;

namespace AbstractPlus.Utility
{
  /// <summary>
  /// What the library's Logger and Configuration share: the program's MyConfig.cfg beside it, its
  /// option reader and the library's own logger.
  /// </summary>
  public static class Common
  {
    public static string g_ConfigFilePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MyConfig.cfg");
    public static Configuration myconfig = new Configuration();
    public static Logger objLogger = new Logger();
    internal static MyConfig objMyConfig = new MyConfig();
  }
}
