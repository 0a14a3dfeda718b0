/*
 * Mutable record for one update package: version and prerequisite version, download path,
 * description, release mode and date, required NAACCR and application versions, category, and
 * custom-package and app-upgrade flags. Every property is a plain get/set over its private field
 * with no checks, so ints start at 0, bools at false, DateTimes at DateTime.MinValue and strings
 * at null. Seven of its properties map one-to-one onto the AutoupdateLog columns that
 * UpdatePackageDAO.SaveUpdatePackageInfo inserts.
 */
namespace AbstractPlus.Autoupdate
{
    using System;

    public class UpdatePackage
    {
        private int uniqueID = default(int);
        public int UniqueID
        {
            get { return this.uniqueID; }
            set { this.uniqueID = value; }
        }

        private bool isAppUpgrade = default(bool);
        public bool IsAppUpgrade
        {
            get { return this.isAppUpgrade; }
            set { this.isAppUpgrade = value; }
        }

        private String packageCategory;
        public String PackageCategory
        {
            get { return this.packageCategory; }
            set { this.packageCategory = value; }
        }

        private String requiredAppVersion;
        public String RequiredAppVersion
        {
            get { return this.requiredAppVersion; }
            set { this.requiredAppVersion = value; }
        }

        private DateTime updatedOn = default(DateTime);
        public DateTime UpdatedOn
        {
            get { return this.updatedOn; }
            set { this.updatedOn = value; }
        }

        private int packageVersion = default(int);
        public int PackageVersion
        {
            get { return this.packageVersion; }
            set { this.packageVersion = value; }
        }

        private bool isCustomPackage = default(bool);
        public bool IsCustomPackage
        {
            get { return this.isCustomPackage; }
            set { this.isCustomPackage = value; }
        }

        private string releaseMode;
        public string ReleaseMode
        {
            get { return this.releaseMode; }
            set { this.releaseMode = value; }
        }
        private DateTime releaseDate = default(DateTime);
        public DateTime ReleaseDate
        {
            get { return this.releaseDate; }
            set { this.releaseDate = value; }
        }

        private int prereqPackageVersion = default(int);
        public int PrereqPackageVersion
        {
            get { return this.prereqPackageVersion; }
            set { this.prereqPackageVersion = value; }
        }

        /// <summary>
        /// SaveUpdatePackageInfo calls ToString on this value, so leaving it null makes the save
        /// throw a NullReferenceException.
        /// </summary>
        private string packageDescription;
        public string PackageDescription
        {
            get { return this.packageDescription; }
            set { this.packageDescription = value; }
        }

        private string requiredNAACCRVersion;
        public string RequiredNAACCRVersion
        {
            get { return this.requiredNAACCRVersion; }
            set { this.requiredNAACCRVersion = value; }
        }

        private string packageDownloadPath;
        public string PackageDownloadPath
        {
            get { return this.packageDownloadPath; }
            set { this.packageDownloadPath = value; }
        }

        private int autoupdateMethod = default(int);
        public int AutoupdateMethod
        {
            get { return this.autoupdateMethod; }
            set { this.autoupdateMethod = value; }
        }

    }
}
