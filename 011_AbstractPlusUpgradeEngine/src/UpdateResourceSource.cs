using System.Data.OleDb;
using AbstractPlus;

namespace AbstractPlus.UpgradeEngine
{
   /// <summary>
   /// UpdateResourceSource object
   /// </summary>
    public class UpdateResourceSource : AccessDatabase
   {
        /// <summary>
        /// Updated Check URL
        /// </summary>
        private string autoupdatecheckURL;
        /// <summary>
        /// Updated check url
        /// </summary>
        public string AutoupdatecheckURL
        {
            // Holds whatever the caller sets; the class itself does no URL checking.
            get { return autoupdatecheckURL; }
            set { autoupdatecheckURL = value; }
        }
        
    }
}
