/*
 * Holds the autoupdate program's shared static state: one instance each of the config, help,
 * logger, file/folder and update-source helpers, four UpdatePackage records pairing the installed
 * and the newly offered package for both the generic and the custom kind, and a set of path
 * strings. Static initializers fill the application, config-file and writable-folder paths when
 * the class is first touched. The package directories and the available-update file name start
 * empty, and gAccessDatabasePath starts null.
 */
namespace AbstractPlus.Autoupdate
{
    using System;
    using System.Windows.Forms;

    internal static class Common
    {
        // Common path
        internal static string gAccessDatabasePath;
        internal static MyConfig objMyConfig = new MyConfig();
        internal static String AutoupdateInfoFileName = "AvailableUpdateInfo.xml";
        internal static HelpFile objHelpFile = new HelpFile();
        internal static HelpProvider ghpContextSensitiveHelpProvider = new HelpProvider();
        internal static string gCurrentNAACCRVersion = string.Empty;
        internal static string gMessage = string.Empty;

        internal static UpdatePackage objCurrentApplicationGenericInfo = new UpdatePackage();
        internal static UpdatePackage objCurrentApplicationCustomInfo = new UpdatePackage();

        internal static UpdatePackage ObjNewUpdateGenericPackageInfo = new UpdatePackage();
        internal static UpdatePackage ObjNewUpdateCustomPackageInfo = new UpdatePackage();

        internal static CustomInfo objCustomInfo = new CustomInfo();

        internal static UpdateResourceSource objUpdateResourceSource = new UpdateResourceSource();

        /// <summary>
        /// Shared logger: UpdatePackageDAO, UpdateResource and XML write their error messages
        /// through it before rethrowing.
        /// </summary>
        internal static Logger objLogger = new Logger();

        internal static AppConfiguration objAppConfig = new AppConfiguration();

        internal static FileFolder objFileFolder = new FileFolder();

        internal static string gDatabasePassword = "<database-password>";
        internal static string gApplicationPath = AppDomain.CurrentDomain.BaseDirectory;

        internal static string gConfigFilePath = AppDomain.CurrentDomain.BaseDirectory + "\\MyConfig.cfg";
        /// <summary>
        /// Environment.SpecialFolder.Personal resolves to the current user's Documents folder.
        /// </summary>
        internal static string gWritableFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);

        internal static string workbenchDir = string.Empty;
        internal static string updatePackageDir = string.Empty;
        internal static string gGenericUpdatePackageDir = string.Empty;
        internal static string gCustomUpdatePackageDir = string.Empty;

        internal static string gAvailableUpdateInfoFilename = string.Empty;

    }
}
