/*
 * Holds the update-check URL that Initialize reads from Master.mdb, as a plain get and set
 * property with no validation.
 */
using System.Windows.Forms;
namespace AbstractPlus.Autoupdate
{
    public class UpdateResourceSource : AccessDatabase 
    {

        private string autoupdatecheckURL;
        public string AutoupdatecheckURL
        {
            get
            {
                return this.autoupdatecheckURL;
            }

            set
            {
                this.autoupdatecheckURL = value;
            }
        }
    }
}
