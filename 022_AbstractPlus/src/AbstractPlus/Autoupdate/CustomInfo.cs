/*
 * A plain data holder built on AccessDatabase that carries a package group name and the IsCER
 * flag. Its properties read and write their backing fields without any checks.
 */
namespace AbstractPlus.Autoupdate
{
    public class CustomInfo: AccessDatabase
    {
        private string packageGroupName;
        private bool isCER;

        public string PackageGroupName
        {
            get
            {
                return this.packageGroupName;
            }
            set
            {
                this.packageGroupName = value;
            }
        }

        public bool IsCER
        {
            get
            {
                return this.isCER;
            }
            set
            {
                this.isCER = value;

            }
        }
    }
}
