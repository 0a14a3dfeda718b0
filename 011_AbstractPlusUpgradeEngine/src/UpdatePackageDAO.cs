/*
 * UpdatePackage carries the metadata of one update package. UpdatePackageDAO writes those records
 * to, and reads them from, the AutoupdateLog table of an OLE DB database through a connection the
 * caller supplies. GetCurrentUpdatePackageVersionInfo returns the newest AutoupdateLog row for
 * either custom or generic packages and overwrites its ReleaseMode with the value from
 * AppConfiguration; SaveUpdatePackageInfo inserts a new row. Each method opens the connection when
 * it is not open, and in finally it disposes the connection if it is still open, whether the call
 * succeeded or threw. Failures are logged in forced mode and rethrown.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Windows.Forms;

namespace AbstractPlus.UpgradeEngine
{
    /// <summary>
    /// A property bag with no validation; until set, the numbers are 0, the flags false, the
    /// strings null and the dates DateTime.MinValue. SaveUpdatePackageInfo stores seven of these
    /// properties: RequiredNAACCRVersion, PackageVersion, PrereqPackageVersion,
    /// PackageDownloadPath, PackageDescription, IsCustomPackage and ReleaseMode.
    /// </summary>
    public class UpdatePackage
    {
        int uniqueID;
        bool isAppUpgrade;
        string packageCategory;
        string requiredAppVersion;
        DateTime updatedOn;
        int packageVersion;
        string releaseMode;
        DateTime releaseDate;
        int prereqPackageVersion;
        string packageDescription;
        string requiredNAACCRVersion;
        string packageDownloadPath;

        public int UniqueID
        {
            get
            {
                return uniqueID;
            }
            set
            {
                uniqueID = value;
            }
        }

        public bool IsAppUpgrade
        {
            get
            {
                return isAppUpgrade;
            }

            set
            {
                isAppUpgrade = value;
            }
        }

        public string PackageCategory
        {
            get
            {
                return packageCategory;
            }

            set
            {
                packageCategory = value;
            }
        }

        public string RequiredAppVersion
        {
            get
            {
                return requiredAppVersion;
            }

            set
            {
                requiredAppVersion = value;
            }
        }

        public DateTime UpdatedOn
        {
            get
            {
                return updatedOn;
            }

            set
            {
                updatedOn = value;
            }
        }

        public int PackageVersion
        {
            get
            {
                return packageVersion;
            }

            set
            {
                packageVersion = value;
            }
        }

        public string ReleaseMode
        {
            get
            {
                return releaseMode;
            }

            set
            {
                releaseMode = value;
            }
        }

        public DateTime ReleaseDate
        {
            get
            {
                return releaseDate;
            }

            set
            {
                releaseDate = value;
            }
        }

        public int PrereqPackageVersion
        {
            get
            {
                return prereqPackageVersion;
            }

            set
            {
                prereqPackageVersion = value;
            }
        }

        public string PackageDescription
        {
            get
            {
                return packageDescription;
            }

            set
            {
                packageDescription = value;
            }
        }

        public string RequiredNAACCRVersion
        {
            get
            {
                return requiredNAACCRVersion;
            }

            set
            {
                requiredNAACCRVersion = value;
            }
        }

        public string PackageDownloadPath
        {
            get
            {
                return packageDownloadPath;
            }

            set
            {
                packageDownloadPath = value;
            }
        }

        public Boolean IsCustomPackage { get; set; }
        
        public int AutoupdateMethod { get; set; }
    }



    public class UpdatePackageDAO : AccessDatabase
    {
        UpdatePackage up = new UpdatePackage();

        /// <summary>
        /// Returns at most one row. When AutoupdateLog has no row for the given flag, the table is
        /// empty and the ReleaseMode overlay is skipped.
        /// </summary>
        public DataTable GetCurrentUpdatePackageVersionInfo(Boolean IsCustomPackage, OleDbConnection conn)
        {
            DataTable dtbl = new DataTable();
            OleDbCommand comm = new OleDbCommand();
            OleDbDataAdapter adapt = new OleDbDataAdapter();
            string sqlStatement = string.Empty;
            string releaseMode = string.Empty;


            try
            {
                // TOP 1 with ORDER BY ID DESC picks the row with the highest ID, and the
                // IsCustomPackage filter keeps custom and generic package histories apart.
                sqlStatement = "SELECT TOP 1 * FROM AutoupdateLog WHERE IsCustomPackage = @IsCustomPackage ORDER BY ID DESC";

                // The connection may arrive open or closed; either way it ends up disposed in
                // finally if it is open then.
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                // OLE DB binds parameters by position rather than by name, so this single
                // parameter fills the one placeholder in the query.
                comm.Parameters.Add(new OleDbParameter("@IsCustomPackage", IsCustomPackage));

                comm.CommandText = sqlStatement;
                comm.Connection = conn;
                adapt.SelectCommand = comm;
                // Fill uses the connection opened above and copies the selected row, if any, into
                // dtbl.
                adapt.Fill(dtbl);

                //Update release mode
                comm.CommandText = @"SELECT ReleaseMode FROM AppConfiguration";
                // The command is reused for the second query. Its parameter stays attached, but
                // the new text has no placeholder. ExecuteScalar gives the first column of the
                // first AppConfiguration row, so only one row there counts.
                comm.Connection = conn;

                // ExecuteScalar returns null when AppConfiguration has no rows, and ToString then
                // throws. When AutoupdateLog has no matching row, the empty table is returned.
                releaseMode = comm.ExecuteScalar().ToString();
                if (dtbl.Rows.Count > 0)
                {
                    // The trimmed configuration value replaces the logged one, so "Beta  " becomes
                    // "Beta" and callers see the current mode. The result must have a ReleaseMode
                    // column for this assignment to work.
                    dtbl.Rows[0]["ReleaseMode"] = releaseMode.Trim();
                }

                return dtbl;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in UpdatePackageDAO.GetCurrentAppVersionInfo", true);
                throw ex;
            }
            finally
            {
                // Only an open connection is disposed; one that failed to open is left as it came.
                if (conn.State == ConnectionState.Open)
                {
                    conn.Dispose();
                }

                dtbl.Dispose();
                comm.Dispose();
                adapt.Dispose();
            }
        }

        /// <summary>
        /// Returns true when the insert affects at least one row and false otherwise. The
        /// IsCustomPackage value stored comes from updatePackageInfo.
        /// </summary>
        public Boolean SaveUpdatePackageInfo(UpdatePackage updatePackageInfo, Boolean IsCustomPackage, OleDbConnection conn)
        {
            string sqlStatement = string.Empty;
            DataTable dt = new DataTable();
            OleDbCommand comm = new OleDbCommand();
            OleDbDataAdapter adapt = new OleDbDataAdapter();

            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                // The column list and the VALUES placeholders must stay in the same order as the
                // Parameters.Add calls below, since OLE DB binds them by position, not by name.
                sqlStatement = "INSERT INTO AutoupdateLog " +
                    " ( RequiredNAACCRVersion, " +
                    " PackageVersion, " +
                    " PrereqPackageVersion, " +
                    " PackageDownloadPath, " +
                    " PackageDescription," +
                    " IsCustomPackage," +
                    " ReleaseMode)" +
                    " VALUES " +
                    " (@RequiredNAACCRVersion," +
                    " @PackageVersion," +
                    " @PrereqPackageVersion," +
                    " @PackageDownloadPath," +
                    " @PackageDescription," +
                    " @IsCustomPackage," +
                    " @ReleaseMode)";

                comm.Connection = conn;
                comm.CommandText = sqlStatement;

                comm.Parameters.Add(new OleDbParameter("@RequiredNAACCRVersion", updatePackageInfo.RequiredNAACCRVersion));
                comm.Parameters.Add(new OleDbParameter("@PackageVersion", updatePackageInfo.PackageVersion));
                comm.Parameters.Add(new OleDbParameter("@PrereqPackageVersion", updatePackageInfo.PrereqPackageVersion));
                comm.Parameters.Add(new OleDbParameter("@PackageDownloadPath", updatePackageInfo.PackageDownloadPath));
                // ToString is called on PackageDescription, so a null description throws
                // NullReferenceException before the insert; that exception is logged and rethrown.
                comm.Parameters.Add(new OleDbParameter("@PackageDescription", updatePackageInfo.PackageDescription.ToString()));
                comm.Parameters.Add(new OleDbParameter("@IsCustomPackage", updatePackageInfo.IsCustomPackage));
                comm.Parameters.Add(new OleDbParameter("@ReleaseMode", updatePackageInfo.ReleaseMode));



                // ExecuteNonQuery returns the number of inserted rows, which is 1 for this
                // single-row INSERT when it succeeds.
                if (comm.ExecuteNonQuery() > 0)
                {
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in UpdatePackageDAO.GetCurrentAppVersionInfo", true);
                throw ex;
            }
            finally
            {
                if (conn.State == ConnectionState.Open)
                {
                    conn.Dispose();
                }

                dt.Dispose();
                comm.Dispose();
                adapt.Dispose();
            }
        }

    }

}
