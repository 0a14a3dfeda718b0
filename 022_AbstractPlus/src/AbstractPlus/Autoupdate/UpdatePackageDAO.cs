/*
 * Reads and writes AutoupdateLog rows over an OleDb connection supplied by the caller. One query
 * returns the newest entry for custom or generic packages, and the other inserts a record built
 * from an UpdatePackage. Both open the connection when it is not already open, but only the insert
 * closes it again.
 */
using System;
using System.Data;
using System.Data.OleDb;

namespace AbstractPlus.Autoupdate
{
    public class UpdatePackageDAO : AccessDatabase
    {
        UpdatePackage up = new UpdatePackage();

        /// <summary>
        /// This method will get Current Application version detail from Software_version table
        /// </summary>
        /// <param name="IsCustomPackage"></param>
        /// <param name="conn"></param>
        /// <returns></returns>
        public DataTable GetCurrentUpdatePackageVersionInfo(bool IsCustomPackage, OleDbConnection conn)
        {
            DataTable objDataTable = new DataTable();
            OleDbCommand objCommand = new OleDbCommand();
            OleDbDataAdapter objDataAdapter = new OleDbDataAdapter();
            string strSql = string.Empty;

            try
            {
                // TOP 1 with ORDER BY ID DESC picks the row with the highest ID, which is the
                // latest logged package of the requested kind. An empty table means nothing of
                // that kind has been logged.
                strSql = "SELECT TOP 1 * FROM AutoupdateLog WHERE IsCustomPackage = @IsCustomPackage ORDER BY ID DESC";
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }
                // OleDb binds parameters by position, not by name, so each Add must follow the
                // order of the placeholders in the SQL.
                objCommand.Parameters.Add(new OleDbParameter("@IsCustomPackage", IsCustomPackage));
                objCommand.CommandText = strSql;
                objCommand.Connection = conn;
                objDataAdapter.SelectCommand = objCommand;
                objDataAdapter.Fill(objDataTable);
                // Unlike SaveUpdatePackageInfo, this method leaves conn open for the caller.
                return objDataTable;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in UpdatePackageDAO.GetCurrentAppVersionInfo", true);
                throw ex;
            }
        }

        /// <summary>
        /// This method will save update log in database.
        /// </summary>
        /// <param name="updatePackageInfo"></param>
        /// <param name="IsCustomPackage"></param>
        /// <param name="conn"></param>
        /// <returns></returns>
        public bool SaveUpdatePackageInfo(UpdatePackage updatePackageInfo, bool IsCustomPackage, OleDbConnection conn)
        {
            string strSql = string.Empty;
            DataTable objDataTable = new DataTable();
            OleDbCommand objCommand = new OleDbCommand();
            OleDbDataAdapter objDataAdapter = new OleDbDataAdapter();

            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                // The seven values follow the column list in order. Because OleDb binds by
                // position, the Parameters.Add calls below must keep the same order as the VALUES
                // placeholders.
                strSql = "INSERT INTO AutoupdateLog " +
                    " ( " +
                    " RequiredNAACCRVersion, " +
                    " PackageVersion, " +
                    " PrereqPackageVersion, " +
                    " PackageDownloadPath, " +
                    " PackageDescription, " +
                    " IsCustomPackage, ReleaseMode) " +
                    " VALUES " +
                    " (@RequiredNAACCRVersion, " +
                    "@PackageVersion, " +
                    "@PrereqPackageVersion, " +
                    "@PackageDownloadPath, " +
                    "@PackageDescription, " +
                    "@IsCustomPackage, @ReleaseMode)";

                objCommand.Connection = conn;
                objCommand.CommandText = strSql;
                objCommand.Parameters.Add(new OleDbParameter("@RequiredNAACCRVersion", updatePackageInfo.RequiredNAACCRVersion));
                objCommand.Parameters.Add(new OleDbParameter("@PackageVersion", updatePackageInfo.PackageVersion));
                objCommand.Parameters.Add(new OleDbParameter("@PrereqPackageVersion", updatePackageInfo.PrereqPackageVersion));
                objCommand.Parameters.Add(new OleDbParameter("@PackageDownloadPath", updatePackageInfo.PackageDownloadPath));
                objCommand.Parameters.Add(new OleDbParameter("@PackageDescription", updatePackageInfo.PackageDescription));
                // The stored flag comes from updatePackageInfo.IsCustomPackage; the
                // IsCustomPackage argument plays no part in the insert.
                objCommand.Parameters.Add(new OleDbParameter("@IsCustomPackage", updatePackageInfo.IsCustomPackage));
                objCommand.Parameters.Add(new OleDbParameter("@ReleaseMode", updatePackageInfo.ReleaseMode));
                int rCount = objCommand.ExecuteNonQuery();

                // Success means at least one row was inserted. Zero affected rows returns false,
                // while a database error is logged and rethrown.
                if (rCount > 0)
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
                // The connection is closed on every exit path, even if it was open before the
                // call, so callers must reopen it for later work.
                if (conn.State != ConnectionState.Closed)
                {
                    conn.Close();
                }
                
                objDataTable.Dispose();
                objCommand.Dispose();
                objDataAdapter.Dispose();
            }
        }
    }

}
