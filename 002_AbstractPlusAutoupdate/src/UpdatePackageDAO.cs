/*
 * Reads and writes the AutoupdateLog table through an OleDb connection that the caller passes in.
 * GetCurrentUpdatePackageVersionInfo returns the newest log row for either generic or custom
 * packages, with its release mode replaced by the one held in AppConfiguration.
 * SaveUpdatePackageInfo appends one row built from an UpdatePackage. Each method opens the
 * connection if it is closed and disposes it in its finally block when it is open, so the
 * connection passed in is closed once the call ends, whether it succeeds or fails. Exceptions are
 * logged through Common.objLogger and rethrown.
 */
namespace AbstractPlus.Autoupdate
{
    using ADODB;
    using System;
    using System.Data;

    public class UpdatePackageDAO : AccessDatabase
    {
        UpdatePackage up = new UpdatePackage();

        /// <summary>
        /// Returns at most one row: the highest-ID AutoupdateLog entry whose IsCustomPackage
        /// matches the argument, with its ReleaseMode column replaced by the trimmed value read
        /// from AppConfiguration.
        /// </summary>
        public DataTable GetCurrentUpdatePackageVersionInfo(bool IsCustomPackage, OleDbConnection conn)
        {
            // define vars and instantiate our objects
            DataTable dtRecords = new DataTable();
            OleDbCommand sqlCMD = new OleDbCommand();
            OleDbDataAdapter sqlDA = new OleDbDataAdapter();

            try
            {
                // Define Query String
                string sqlQuery = string.Empty;
                string releaseModeFromDB = string.Empty;

                sqlQuery = "SELECT TOP 1 * FROM AutoupdateLog WHERE IsCustomPackage = @IsCustomPackage ORDER BY ID DESC";

                // check and see if the connection is open or closed. If closed opened it.
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                // OleDb binds parameters by position, not by name, so the order of Parameters.Add
                // calls must follow the placeholders in the SQL text.
                sqlCMD.Parameters.Add(new OleDbParameter("@IsCustomPackage", IsCustomPackage));
                sqlCMD.CommandText = sqlQuery;
                sqlCMD.Connection = conn;
                sqlDA.SelectCommand = sqlCMD;
                // Fill the dataset and return resulting datatable object
                sqlDA.Fill(dtRecords);

                sqlCMD.CommandText = "SELECT ReleaseMode FROM AppConfiguration";
                sqlCMD.Connection = conn;
                // ExecuteScalar gives the first column of the first AppConfiguration row. With no
                // rows it returns null, so ToString throws, and the exception is logged and
                // rethrown.
                releaseModeFromDB = sqlCMD.ExecuteScalar().ToString();


                // No package of this kind applied yet (no custom package at a new install): the
                // callers read an empty table as version 0.
                if (dtRecords.Rows.Count > 0)
                    dtRecords.Rows[0]["ReleaseMode"] = releaseModeFromDB.Trim();


                // DataTable.Dispose in the finally block does not clear the rows, so the caller
                // can still read the returned table.
                return dtRecords;

            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in UpdatePackageDAO.GetCurrentAppVersionInfo", true);
                throw ex;
            }
            finally
            {
                // This for new .NET 4.0 connection object
                if (conn.State == ConnectionState.Open)
                {
                    conn.Dispose();
                }

                dtRecords.Dispose();
                sqlCMD.Dispose();
                sqlDA.Dispose();
            }
        }

        /// <summary>
        /// Inserts one AutoupdateLog row from updatePackageInfo. Returns true when ExecuteNonQuery
        /// reports at least one affected row and false otherwise; a successful single-row INSERT
        /// gives 1.
        /// </summary>
        public bool SaveUpdatePackageInfo(UpdatePackage updatePackageInfo, bool IsCustomPackage, OleDbConnection conn)
        {
            //  define and instantiate variables and objects
            string insertSQL = string.Empty;
            int returnValue = 0;

            DataTable dtRecord = new DataTable();
            OleDbCommand sqlCMD = new OleDbCommand();
            OleDbDataAdapter sqlDA = new OleDbDataAdapter();
            try
            {
                // check and see if the connection is open or closed. If closed opened it.
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                // INSERT INTO statement
                insertSQL = "INSERT INTO AutoupdateLog  ( "
                    + " RequiredNAACCRVersion,  "
                    + " PackageVersion,  "
                    + " PrereqPackageVersion,  "
                    + " PackageDownloadPath,  "
                    + " PackageDescription, IsCustomPackage, ReleaseMode) "
                    + "VALUES  "
                    + " (@RequiredNAACCRVersion, "
                    + "@PackageVersion, "
                    + "@PrereqPackageVersion, "
                    + "@PackageDownloadPath, "
                    + "@PackageDescription, @IsCustomPackage, @ReleaseMode)";

                sqlCMD.Connection = conn;
                sqlCMD.CommandText = insertSQL;
                // These seven adds follow the column and placeholder order of insertSQL, as
                // positional OleDb binding requires.
                sqlCMD.Parameters.Add(new OleDbParameter("@RequiredNAACCRVersion", updatePackageInfo.RequiredNAACCRVersion));
                sqlCMD.Parameters.Add(new OleDbParameter("@PackageVersion", updatePackageInfo.PackageVersion));
                sqlCMD.Parameters.Add(new OleDbParameter("@PrereqPackageVersion", updatePackageInfo.PrereqPackageVersion));
                sqlCMD.Parameters.Add(new OleDbParameter("@PackageDownloadPath", updatePackageInfo.PackageDownloadPath));
                // A null PackageDescription throws here, before anything is written.
                sqlCMD.Parameters.Add(new OleDbParameter("@PackageDescription", updatePackageInfo.PackageDescription.ToString()));
                sqlCMD.Parameters.Add(new OleDbParameter("@IsCustomPackage", updatePackageInfo.IsCustomPackage));
                sqlCMD.Parameters.Add(new OleDbParameter("@ReleaseMode", updatePackageInfo.ReleaseMode));

                returnValue = sqlCMD.ExecuteNonQuery();

                if (returnValue > 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }

            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in UpdatePackageDAO.GetCurrentAppVersionInfo", true);
                throw ex;
            }
            finally
            {
                // This for new .NET 4.0 connection object
                if (conn.State == ConnectionState.Open)
                {
                    conn.Dispose();
                }

                dtRecord.Dispose();
                sqlCMD.Dispose();
                sqlDA.Dispose();
            }
        }
    }
}
