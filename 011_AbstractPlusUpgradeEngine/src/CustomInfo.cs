namespace AbstractPlus.UpgradeEngine
{
    /// <summary>
    /// Class for holding details about custom update package
    /// </summary>
    public class CustomInfo : AccessDatabase
    {
        /// <summary>
        /// Inherits AccessDatabase only to hold these two package fields alongside its table
        /// operations.
        /// </summary>
        private string packageGroupName, packageCategory;

        public string PackageGroupName
        {
            get { return packageGroupName; }
            set { packageGroupName = value; }
        }

        public string PackageCategory
        {
            get { return packageCategory; }
            set { packageCategory = value; }
        }
    }
}
