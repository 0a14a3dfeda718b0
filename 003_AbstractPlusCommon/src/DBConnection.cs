/*
 * Supplies OLE DB connections to five Access database files, Absplus, Custom, Master, Local and
 * Audit, which share one folder taken from MyConfig's AccessDatabasePath. The connection strings
 * are built once per instance when its field initializers run. MyConfig must therefore be
 * initialized before any instance is created. A later change to that option only affects instances
 * made afterwards.
 */
using System;
using System.Data.OleDb;

namespace AbstractPlus.Common
{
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
        /// setter keeps the given connection's connection string for later reads.
        /// </summary>
        public OleDbConnection AbsPlus { get { return new OleDbConnection() { ConnectionString = AbsPlusConnString.Trim() }; } set { AbsPlusConnString = value.ConnectionString; } }

        /// <summary>
        /// Custom, Master, Local and Audit follow the same get and set rule as AbsPlus, each over
        /// its own file. LoadAppConfig reads Custom and AbsPlus, and SaveAppConfiguration writes
        /// through AbsPlus. Passing null to any setter throws, because the setter reads
        /// value.ConnectionString.
        /// </summary>
        public OleDbConnection Custom { get { return new OleDbConnection() { ConnectionString = CustomConnString.Trim() }; } set { CustomConnString = value.ConnectionString; } }

        public OleDbConnection Master { get { return new OleDbConnection() { ConnectionString = MasterConnString.Trim() }; } set { MasterConnString = value.ConnectionString; } }

        public OleDbConnection Local { get { return new OleDbConnection() { ConnectionString = LocalConnString.Trim() }; } set { LocalConnString = value.ConnectionString; } }

        public OleDbConnection Audit { get { return new OleDbConnection() { ConnectionString = AuditConnString.Trim() }; } set { AuditConnString = value.ConnectionString; } }
    }
}
