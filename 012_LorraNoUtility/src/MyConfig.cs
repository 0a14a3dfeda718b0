namespace AbstractPlus.Utility
{
    /// <summary>
    /// 将 config 配置文件里的数据，映射到实体类 MyConfig 的字段上
    /// 例如 IsDebugMode = bool.Parse(ConfigurationManager.AppSettings["IsDebugMode"]);
    /// </summary>
    internal class MyConfig
    {
        /// <summary>
        /// 是否调试模式
        /// </summary>
        private bool _IsDebugMode;
        /// <summary>
        /// 是否调试模式
        /// </summary>
        public bool IsDebugMode
        {
            get { return _IsDebugMode; }
            set { _IsDebugMode = value; }
        }

        /// <summary>
        /// 数据库文件的路径
        /// </summary>
        private string _DatabasePath;
        /// <summary>
        /// 数据库文件的路径
        /// </summary>
        public string DatabasePath
        {
            // Stored as given; nothing here checks that the path exists, and it is null until set.
            get { return _DatabasePath; }
            set { _DatabasePath = value; }
        }

        /// <summary>
        /// 新服务器配置
        /// </summary>
        private string _SQLServerConnString;
        /// <summary>
        /// 新服务器配置
        /// </summary>
        public string SQLServerConnString
        {
            // Stored as given; nothing here checks its format, and it is null until set.
            get { return _SQLServerConnString; }
            set { _SQLServerConnString = value; }
        }
    }
}
