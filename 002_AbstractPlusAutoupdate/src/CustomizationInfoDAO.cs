/*
 * Reads the customization record from an Access database over OLE DB and returns it as a
 * DataTable. When the table has no PackageCategory column, GetCustomInfo adds one and fills it for
 * the first row from the IsCER flag, so callers can read PackageCategory either way.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.OleDb;
namespace AbstractPlus.Autoupdate
{
    public class CustomizationInfoDAO : AccessDatabase 
    {

        public DataTable GetCustomInfo(OleDbConnection conn  )
        {
            

            OleDbDataAdapter objda = new OleDbDataAdapter();
            OleDbCommand objcomm = new OleDbCommand();
            DataTable dt = new DataTable();


            try
            {
                if (conn.State != ConnectionState.Open)
                {
                    conn.Open();
                }

                objcomm.Connection = conn;
                objcomm.CommandText = "SELECT * FROM CUSTOMIZATIONINFO";
                objda.SelectCommand = objcomm;

                objda.Fill(dt);

                // Only the first row gets a derived category. If IsCER parses as true it gets
                // "CER", and any other parsed value gets "NonCER". An empty result makes Rows[0]
                // throw, and that exception is logged and rethrown by the catch below.
                if (!dt.Columns.Contains("PackageCategory"))
                {
                    dt.Columns.Add("PackageCategory",typeof (string));
                    if (bool.Parse( dt.Rows[0]["IsCER"].ToString()))
                    {
                            dt.Rows[0]["PackageCategory"] = "CER";

                    }else{
                            dt.Rows[0]["PackageCategory"] = "NonCER";

                    }

                }


                return dt;
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred  in CustomInfoDAO.GetCustomInfo" + Environment.NewLine + exp.Message, true);
               throw exp;

            }
            finally
            {
                // The caller's connection is disposed here whenever it is still open, so the
                // caller must not reuse it after this call. Initialize passes in a fresh
                // connection for that reason.
                if (conn.State == ConnectionState.Open)
                {
                    conn.Dispose();
                }
                objcomm.Dispose();
                objda.Dispose();
                dt.Dispose();
            }

        }
    }
}
