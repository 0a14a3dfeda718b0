using System;
using System.Linq;
using System.Data;
using System.Data.OleDb;

namespace AbstractPlus.Autoupdate
{
    public class CustomizationInfoDAO : AccessDatabase
    {
        #region Method : GetCustomInfo
        /// <summary>
        ///    Method Name: GetCustomInfo
        /// Description: This method will fetch records from Customization info.
        /// ReturnType: DataTable
        /// Pass Paramters: OleDbConnection conn
        /// </summary>
        public DataTable GetCustomInfo(OleDbConnection conn)
        {
            OleDbDataAdapter da = new OleDbDataAdapter();
            OleDbCommand cmd = new OleDbCommand();
            DataTable dt = new DataTable();
            try
            {
                if (conn.State != ConnectionState.Open) conn.Open();
                //Assign command and database info
                cmd.Connection = conn;
                //SQL to fecth data
                cmd.CommandText = "SELECT * FROM CUSTOMIZATIONINFO";
                //set data adapter command
                da.SelectCommand = cmd;
                //fill the data table
                da.Fill(dt);
                return dt;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred  in CustomInfoDAO.GetAppInfo" + Environment.NewLine + ex.Message, true);
                throw ex;
            }
            finally
            {
                if (conn.State != ConnectionState.Closed) conn.Close();
                cmd.Dispose();
                da.Dispose();
                dt.Dispose();
            }
        }
        #endregion
    }
}
