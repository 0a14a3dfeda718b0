using System;

namespace AbstractPlus.Autoupdate
{
   public class UpdatePackage
    {
       private int uniqueID;
       /// <summary>
       /// Package update if, Even though it seems autoincreament we are storing in database for security purpose.
       /// </summary>
       public int UniqueID
       {
           get { return uniqueID; }
           set { uniqueID = value; }
       }
       private DateTime updatedOn;
       /// <summary>
       /// Package update, Add record in table so we can track when we have released the update package.
       /// </summary>
       public DateTime UpdatedOn
       {
           get { return updatedOn; }
           set { updatedOn = value; }
       }
       private int packageVersion;
       /// <summary>
       /// This is package version and unique ID to track the package. 
       /// </summary>
       public int PackageVersion
       {
           get { return packageVersion; }
           set { packageVersion = value; }
       }
       private string releaseMode;
       /// <summary>
       /// Release mode: Development/Testing/Release
       /// </summary>
       public string ReleaseMode
       {
           get { return releaseMode; }
           set { releaseMode = value; }
       }
       private int prereqPackageVersion;
       /// <summary>
       /// Package dependency 
       /// </summary>
       public int PrereqPackageVersion
       {
           get { return prereqPackageVersion; }
           set { prereqPackageVersion = value; }
       }
       private string packageDescription;
       /// <summary>
       /// Package description
       /// </summary>
       public string PackageDescription
       {
           get { return packageDescription; }
           set { packageDescription = value; }
       }
       private string requiredNAACCRVersion;
       /// <summary>
       /// We can check if Required NAACCR exists, We will have avalable function to check existence of this version of NAACCR
       /// </summary>
       public string RequiredNAACCRVersion
       {
           get { return requiredNAACCRVersion; }
           set { requiredNAACCRVersion = value; }
       }
       private string packageDownloadPath;
       /// <summary>
       /// This path is used to download the package path
       /// </summary>
       public string PackageDownloadPath
       {
           get { return packageDownloadPath; }
           set { packageDownloadPath = value; }
       }
       /// <summary>
       /// Is custom package
       /// </summary>
       public bool IsCustomPackage { get; set; }
       /// <summary>
       /// Autoupate method
       /// </summary>
       public int AutoupdateMethod { get; set; }
    }
}
