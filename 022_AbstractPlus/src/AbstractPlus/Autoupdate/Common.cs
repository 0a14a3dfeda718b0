/*
 * Holds the static state that the autoupdate classes share for the whole process. This includes
 * the one logger that FileFolder, CustomizationInfoDAO and UpdateResource write to before they
 * rethrow, single instances of the configuration, file-helper and package-info objects, and paths
 * built from the application's base directory and the user's Personal folder. Every initializer
 * runs the first time the class is touched, so all callers see the same objects.
 */
using System;
using System.Windows.Forms;

namespace AbstractPlus.Autoupdate
{
    internal static class Common
    {
        //Support
        internal static string gAccessDatabasePath;
        internal static string AutoupdateInfoFileName = "AvailableUpdateInfo.xml";
        //support
        internal static HelpFile objHelpFile = new HelpFile();
        internal static HelpProvider ghpContextSensitiveHelpProvider = new HelpProvider();
        internal static string gMessage = string.Empty;

        //Objects
        internal static UpdatePackage objCurrentApplicationGenericInfo = new UpdatePackage();
        internal static UpdatePackage objCurrentApplicationCustomInfo = new UpdatePackage();
        internal static UpdatePackage ObjNewUpdateGenericPackageInfo = new UpdatePackage();
        internal static UpdatePackage ObjNewUpdateCustomPackageInfo = new UpdatePackage();
        internal static CustomInfo objCustomInfo = new CustomInfo();
        internal static UpdateResourceSource objUpdateResourceSource = new UpdateResourceSource();
        internal static Logger objLogger = new Logger();
        internal static Configuration objConfig = new Configuration();
        internal static AppConfiguration objAppConfig = new AppConfiguration();
        internal static FileFolder objFileFolder = new FileFolder();

        //string
        internal static string gDatabasePassword = "<DATABASE_PASSWORD>";
        internal static string gApplicationPath = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// This is BaseDirectory with a separator and MyConfig.cfg appended, so the file is looked
        /// for next to the executable.
        /// </summary>
        internal static string gConfigFilePath = AppDomain.CurrentDomain.BaseDirectory + "\\MyConfig.cfg";
        /// <summary>
        /// On Windows, SpecialFolder.Personal is the user's Documents folder.
        /// </summary>
        internal static string gWritableFolder = Environment.GetFolderPath(System.Environment.SpecialFolder.Personal);

        /// <summary>
        /// These five paths start empty and stay empty until code assigns them, so they should not
        /// be read before that.
        /// </summary>
        internal static string workbenchDir = string.Empty;
        internal static string updatePackageDir = string.Empty;
        internal static string gGenericUpdatePackageDir = string.Empty;
        internal static string gCustomUpdatePackageDir = string.Empty;
        internal static string gAvailableUpdateInfoFilename = string.Empty;
    }
}
