using System;
using System.Data.OleDb;

namespace AbstractPlus.Common
{
    /// <summary>
    /// Builds connection strings for the five Access databases in the folder named by the
    /// AccessDatabasePath option, read when the instance is created.
    /// </summary>
    public class DBConnection
    {
        private const string _Provider = "Provider=Microsoft.Jet.OLEDB.4.0";
        private const string _DatabasePassword = "DATABASE_PASSWORD_PLACEHOLDER";

        private string AbsPlusConnString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + MyConfig.GetOption("AccessDatabasePath") + "\\Absplus.mdb; Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;";

        private string CustomConnString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + MyConfig.GetOption("AccessDatabasePath") + "\\Custom.mdb; Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;";

        private string MasterConnString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + MyConfig.GetOption("AccessDatabasePath") + "\\Master.mdb; Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;";

        private string LocalConnString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + MyConfig.GetOption("AccessDatabasePath") + "\\Local.mdb; Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;";

        private string AuditConnString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" + MyConfig.GetOption("AccessDatabasePath") + "\\Audit.mdb; Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;";

        /// <summary>
        /// Every read returns a new, closed connection that the caller must open and close. The
        /// setter assigns to this same property and recurses without end, as do the other setters.
        /// </summary>
        public OleDbConnection AbsPlus { get { return new OleDbConnection() { ConnectionString = AbsPlusConnString.Trim() }; } set { AbsPlus = value; } }

        public OleDbConnection Custom { get { return new OleDbConnection() { ConnectionString = CustomConnString.Trim() }; } set { AbsPlus = value; } }

        public OleDbConnection Master { get { return new OleDbConnection() { ConnectionString = MasterConnString.Trim() }; } set { AbsPlus = value; } }

        public OleDbConnection Local { get { return new OleDbConnection() { ConnectionString = LocalConnString.Trim() }; } set { AbsPlus = value; } }

        public OleDbConnection Audit { get { return new OleDbConnection() { ConnectionString = AuditConnString.Trim() }; } set { AbsPlus = value; } }
    }
}
