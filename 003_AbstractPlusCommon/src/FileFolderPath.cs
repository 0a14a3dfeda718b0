namespace AbstractPlus.Common
{
    ///<summary>
    ///To Get and Store all major file folder path in global objects
    ///</summary>
    public static class FileFolderPath
    {
        /// <summary>
        /// Set by CriticalFolder; empty until its methods have run.
        /// </summary>
        public static string TempFolderPath { get; set; }
        public static string LogFolderPath { get; set; }
        public static string LogFilePath { get; set; }
    }
}
