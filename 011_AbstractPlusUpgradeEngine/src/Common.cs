/*
 * Holds process-wide state as static fields that other classes use directly: the database
 * password, path settings, shared configuration and update-package objects, the help provider, and
 * the Logger used by the data classes' catch blocks. The initializers run once, before any field
 * is first used, and every caller shares the same instances.
 */
using System;
using System.Windows.Forms;

namespace AbstractPlus.UpgradeEngine
{
    /// <summary>
    /// Static class holding shared application state
    /// </summary>
    internal static class Common
    {
        //General
        internal static string gDatabasePassword = "YOUR_DATABASE_PASSWORD";

        internal static string gApplicationPath = AppDomain.CurrentDomain.BaseDirectory;

        internal static string gConfigFilePath = AppDomain.CurrentDomain.BaseDirectory + "\\MyConfig.cfg";

        internal static string gAccessDatabasePath;

        /// <summary>
        /// Personal resolves to the current user's documents folder.
        /// </summary>
        internal static string gWritableFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

        internal static string workbenchDir = string.Empty;

        internal static string updatePackageDir = string.Empty;

        internal static string gGenericUpdatePackageDir = string.Empty;

        internal static string gCustomUpdatePackageDir = string.Empty;

        /// <summary>
        /// Supplies DatabasePath, which callers combine with .mdb file names to build the paths
        /// they connect to.
        /// </summary>
        internal static MyConfig objMyConfig = new MyConfig();

        internal static string AutoupdateInfoFileName = "AvailableUpdateInfo.xml";

        internal static string gAvailableUpdateInfoFilename = string.Empty;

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
        /// The single Logger instance written to by every catch block in AccessDatabase and
        /// AppConfigurationDAO before the error is rethrown.
        /// </summary>
        internal static Logger objLogger = new Logger();

        internal static AppConfiguration objAppConfig = new AppConfiguration();

        internal static FileFolder objFileFolder = new FileFolder();
    }
}
