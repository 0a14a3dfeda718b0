/*
 * Reads the default display id from the Preferences table over the shared Custom connection and
 * keeps it in the static DisplayID so other code can read it later.
 */
using System;
using System.Data.OleDb;
using AbstractPlus.Logger;

namespace AbstractPlus.Common
{
    public static class Preference
    {
        #region Properties

        /// <summary>
        /// Its Custom connection is opened here when closed, and it is left open afterwards.
        /// </summary>
        private static DBConnection dbConnection = new DBConnection();

        /// <summary>
        /// Gets or sets the display ID.
        /// </summary>
        /// <value>
        /// The display ID.
        /// </value>
        public static int DisplayID { get; set; }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Gets the default display ID.
        /// </summary>
        /// <returns></returns>
        public static int GetDefaultDisplayID()
        {
            OleDbConnection conn = new OleDbConnection();
            try
            {
                conn = dbConnection.Custom;
                if (conn.State == System.Data.ConnectionState.Closed) conn.Open();
                if (dbConnection.Custom.State == System.Data.ConnectionState.Closed) dbConnection.Custom.Open();
                // ExecuteScalar gives the first column of the first matching row, so the id must
                // be the first column of Preferences. When no row has APDefault equal to -1, the
                // scalar is null and Convert.ToInt32 gives 0. A DBNull value there throws instead.
                var oleDbCommand = new OleDbCommand
                {
                    CommandText = "SELECT * FROM Preferences WHERE APDefault=-1",
                    Connection = conn
                };
                oleDbCommand.ExecuteScalar();
                // DisplayID is set only when the conversion succeeds; on failure it keeps its
                // earlier value and the error is logged and rethrown.
                DisplayID = Convert.ToInt32(oleDbCommand.ExecuteScalar());
                return DisplayID;
            }
            catch (Exception error)
            {
                Log.Write("AbstractPlus.Common\\Preference.GetDefaultDisplayID ", error.Message, true);
                throw;
            }
        }

        #endregion Methods
    }
}
