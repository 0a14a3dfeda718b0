/*
 * Extends AccessDatabase with two plain get/set string properties holding a package group name and
 * a package category.
 */
namespace AbstractPlus.Autoupdate
{
    public class CustomInfo: AccessDatabase
    {
        private string packageGroupName;
        private string packageCategory;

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
