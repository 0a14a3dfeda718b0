/*
 * Decides whether a generic update package listed in an XML file fits the installed application,
 * and installs it. getValidUpdateGenericPackage fills one UpdatePackage per row and stops at the
 * first row that IsValidUpdatePackage accepts. IsValidUpdate runs the same checks against
 * Common.ObjNewUpdateGenericPackageInfo. ApplyUpdate downloads or copies the package zip into
 * Common.gGenericUpdatePackageDir and unzips it through PrepareUpdatePackage. It then hands the
 * folder to ApplyApplicationUpdate and, when the zip contained one, hands update.mdb to
 * ApplyDatabaseUpdate. All release-mode, version, category and path data comes from static Common
 * fields, so Initialize and LoadAppConfiguration must have filled them first.
 */
using System;
using System.IO;
using System.Data;
using System.IO.Compression;
using System.Windows.Forms;
using System.Reflection;


namespace AbstractPlus.Autoupdate
{
    public class GenericUpdate : Update
    
    {
        /// <summary>
        /// Used only on the online path of ApplyUpdate, where it downloads the package URL into the
        /// generic update folder.
        /// </summary>
        UpdateResource updateResource = new UpdateResource();


      

        public GenericUpdate()
        {
            // The column receives the FileInfo of every zip that PrepareUpdatePackage extracts.
            donotMoveFilelistDT.Columns.Add("Filename");
        }


        /// <summary>
        /// isAppUpgrade, packageGroupName and message are not read or set here. The result and
        /// newGenericPkgInfo come entirely from scanning Common.gAvailableUpdateInfoFilename.
        /// </summary>
        public bool IsUpdateAvailable(ref bool isAppUpgrade, string packageGroupName, ref string message, ref UpdatePackage newGenericPkgInfo)
        {
            try
            {
               return   getValidUpdateGenericPackage(Common.gAvailableUpdateInfoFilename, ref newGenericPkgInfo);
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.IsUpdateAvailable " + Environment.NewLine + exp.Message, true);
              
                throw exp;
            }
        }
         

        /// <summary>
        /// A single UpdatePackage object is overwritten for every row. On success,
        /// newGenericPkgInfo holds the first accepted row. If no row is accepted, it holds the last
        /// row read. With no rows at all, it gets an unfilled UpdatePackage and the method returns
        /// false. Any row with a non-numeric version, a non-boolean IsAppUpgrade or an unparsable
        /// ReleaseDate throws and ends the scan.
        /// </summary>
        bool getValidUpdateGenericPackage(string xmlFile, ref UpdatePackage newGenericPkgInfo)
        {
            bool isValid = false;
            string relaseMode = string .Empty ;
            string currentAppVersion = string.Empty;
            try
            {
                DataTable dtPackageGroup = new DataTable();
                DataTable dtGenericPackageInfo = new DataTable();

                XML objXML = new XML();
                DataTable dt = objXML.GetGenericUpdatePackageInfo(xmlFile);


                UpdatePackage objUpdatePackage = new UpdatePackage();

                relaseMode = Common.objAppConfig.ReleaseMode;
                currentAppVersion = Common.objCurrentApplicationGenericInfo.PackageVersion.ToString();
                string message = string.Empty;

                foreach (DataRow row in dt.Rows)
                {


                    objUpdatePackage.PackageVersion = int.Parse(row["Version"].ToString());
                    objUpdatePackage.PrereqPackageVersion= int.Parse(row["PrerequisitePackageVersion"].ToString());

                    objUpdatePackage.IsAppUpgrade = bool.Parse(row["IsAppUpgrade"].ToString()) ;
                    objUpdatePackage.PackageCategory = row["PackageCategory"].ToString();
                    objUpdatePackage.ReleaseMode = row["ReleaseMode"].ToString();
                    objUpdatePackage.RequiredAppVersion = row["RequiredAppVersion"].ToString();
                    objUpdatePackage.RequiredNAACCRVersion = row["RequiredNAACCRVersion"].ToString();
                    objUpdatePackage.PackageDownloadPath= row["DownloadPath"].ToString();
                    // DateTime.Parse uses the current culture, so the XML date format must match
                    // the machine's regional settings.
                    objUpdatePackage.ReleaseDate = DateTime.Parse(row["ReleaseDate"].ToString());
                    objUpdatePackage.PackageDescription = row["PackageDescription"].ToString();


                    // Each row's message is overwritten by the next and is not returned. A thrown
                    // exception, such as an empty release mode, ends the loop for all remaining
                    // rows.
                    isValid = IsValidUpdatePackage(objUpdatePackage, Common.objCurrentApplicationGenericInfo, ref  message);
                    if (isValid)
                    {
                        break;
                    }
               
                }
                newGenericPkgInfo = objUpdatePackage;

                return isValid;
            }
            catch (Exception exp)
            {
                throw exp;

            }
        }        

    /// <summary>
    /// The checks run in a fixed order, and the first failure returns false with its reason in
    /// message: release mode (where an empty value throws instead), required application version,
    /// package category, NAACCR version, package version greater than the current one, prerequisite
    /// version equal to the current one, then NAACCR again. For example, with current package
    /// version 5, a package 6 needing 5 passes. A package 7 needing 6 fails, so packages must be
    /// applied one step at a time.
    /// </summary>
    public bool IsValidUpdatePackage(UpdatePackage newGenericUpdatePkg, UpdatePackage currentAppInfo,   ref string message)
        {


            string  cAppReleaseMode = string.Empty;
            string  nAppReleaseMode= string.Empty;
            string packageCategory = string.Empty;

            int currentGerneidVersion = 0;
            int newGenericVersion = 0;
            int prerequisiteGenericVersion = -1;
            string currenetNAACCRVersionFormatted = string.Empty;
            string newExpectedNAACCRVersionFormatted = string .Empty;
            string newAppRequiredVersion = string.Empty;
            string currentAppVersion = string.Empty;

            try
            {
                
               
                cAppReleaseMode = Common.objAppConfig.ReleaseMode;
                nAppReleaseMode = newGenericUpdatePkg.ReleaseMode;
                packageCategory = newGenericUpdatePkg.PackageCategory;
                currentGerneidVersion = currentAppInfo.PackageVersion;
                newGenericVersion = newGenericUpdatePkg.PackageVersion;
                prerequisiteGenericVersion = newGenericUpdatePkg.PrereqPackageVersion;
               
                  

                // Dots are removed before comparing, so "18.0" and "180" are treated as the same
                // NAACCR version.
                currenetNAACCRVersionFormatted = currentAppInfo.RequiredNAACCRVersion.Replace(".", string.Empty);
                newExpectedNAACCRVersionFormatted = newGenericUpdatePkg.RequiredNAACCRVersion.Replace(".", string.Empty);
                newAppRequiredVersion = newGenericUpdatePkg.RequiredAppVersion;
                

                AssemblyName an = AssemblyName.GetAssemblyName("AbstractPlus.exe");
                currentAppVersion = an.Version.ToString();


                // Both sides of every comparison are logged before any check runs, so the log
                // shows why a package was rejected.
                Common.objLogger.Write("Generic Auto-update Package" + Environment.NewLine +
                    "Package Info: " + newGenericUpdatePkg.PackageDownloadPath+ Environment.NewLine + "=======================================================================" + Environment.NewLine +
                    "Verifying against available update package" + Environment.NewLine + "Release Mode \t\t\t\t " + nAppReleaseMode + "\t\t Current App Mode\t\t\t" + cAppReleaseMode + Environment.NewLine + 
                    "Package Version \t\t\t\t" + newGenericVersion +  "\t\t Current Package Version\t" +  currentGerneidVersion + Environment.NewLine + 
                    "Prerequisite Package Version\t" + prerequisiteGenericVersion + Environment.NewLine +  
                    "Prerequisite NAACCR  Version\t" +  newExpectedNAACCRVersionFormatted + "\t\t Current NAACCR Version\t\t" +  currenetNAACCRVersionFormatted + Environment.NewLine
                    
                    
                    + "Prerequisite App Version\t\t" + newAppRequiredVersion + "\t Current App Version\t\t" + currentAppVersion + Environment.NewLine, false);

               

                // check release mode
                if (cAppReleaseMode.Trim().Length == 0 || nAppReleaseMode.Trim().Length ==0)
                {
                    message = "Release mode cannot be emptry" + Environment.NewLine + " Release Mode " + nAppReleaseMode + " Applicaiton Mode " + cAppReleaseMode;
                    Common.objLogger.Write(message, false);
                    // message is set before the throw, so a caller holding the ref value still
                    // sees the reason after catching.
                    throw new Exception("Release mode cannot be emptry" + Environment.NewLine + " Release Mode " + nAppReleaseMode + " Applicaiton Mode " + cAppReleaseMode);
                }
                // The release mode comparison ignores case, so "Production" and "PRODUCTION"
                // match.
                if (string.Compare(cAppReleaseMode, nAppReleaseMode, true) == 0)
                {
                    message = "Application mode matched";
                }
                else
                {

                    message = "Applicaton mode does not match. Cannot proceed further";
                    return false;
                }
                if (string.Compare(newAppRequiredVersion, currentAppVersion, true) == 0)
                {
                    message = "Prerequisite Abstract Plus version and current Abstract Plus version matched.";
                }
                else
                {
                    message = "Prerequisite Abstract Plus version and current Abstract Plus version not match." + Environment.NewLine + " Prerequisite Abstract Plus Version " + newAppRequiredVersion + " Current Abstract Plus Version " + currentAppVersion;
                    return false;
                }


                // The package category must equal the one that GetCustomInfo gave
                // Common.objCustomInfo during Initialize, either "CER" or "NonCER" when it was
                // derived.
                if (string.Compare(packageCategory, Common.objCustomInfo.PackageCategory , true) == 0)
                {
                    message = "Package-Category matched";
                }
                else
                {
                    message = "Prerequisite Package-Category and current Package-Category doesn't match. " + Environment.NewLine + " Prerequisite Package-Category " + newAppRequiredVersion + " Package-Category " + packageCategory;
                    return false;
                }





                if (string.Compare (newExpectedNAACCRVersionFormatted, currenetNAACCRVersionFormatted, true) == 0)
                {
                    message = "Matched current NAACCR version and required NAACCR Version for update";
                }
                else
                {
                    message = "Current NAACCR version and required version do not match. Cannot apply update";
                    return false;
                }
                // An equal version means the installed package is already current. A lower version
                // means the installed package is newer than the one offered. Both return false.
                if (newGenericVersion == currentGerneidVersion)
                {
                    message = "Generic package is up-to-date. ";
                    return false;
                }
                if (newGenericVersion < currentGerneidVersion)
                {
                    message = "Current Generic package version is newer than avilable generic Package version";
                    return false;
                }
                if (newGenericVersion > currentGerneidVersion)
                {
                    message = "Found Generic Update Package to apply";
                    
                }
                else
                {
                    message = "There is no new Generic Update Package to apply";

                    return false;
                }
                
                // Check the prerequisite version
                message = "Verifying for prerequisite version for Generic Package";
                // The prerequisite must equal the installed version exactly. A package built on
                // version 4 is refused on version 5, even though 5 is newer.
                if (prerequisiteGenericVersion == currentGerneidVersion)
                {
                    message = "Prerequisite version verified";
                }
                else if (prerequisiteGenericVersion != currentGerneidVersion)
                {
                    message = "New Generic Package Version  " + newGenericVersion + " requires " + prerequisiteGenericVersion + ". Failed to apply update";
                    return false;
                }


                   message = "Verifying for prerequisite NAACCR Version";
                // This repeats the NAACCR check, but case-sensitively. Versions that differ only
                // in letter case pass the earlier check and stop here.
                if (string.Compare(newExpectedNAACCRVersionFormatted, currenetNAACCRVersionFormatted) == 0)
                    {

                    message = "Found Generic Update Package to apply";
                }
                else
                {
                    message = "Current NAACCR version and required version do not match. Cannot apply update";
                    return false;
                }
                return true ;
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.IsUpdateAvailable " + Environment.NewLine + exp.Message, true);

                throw exp;
            }
        }

        /// <summary>
        /// Runs the same acceptance rules as IsValidUpdatePackage on the package stored in
        /// Common.ObjNewUpdateGenericPackageInfo, but checks the application version before the
        /// release mode. It also writes the version outcomes to the log. A true result means the
        /// stored package can go to ApplyUpdate.
        /// </summary>
        public bool IsValidUpdate(ref bool isAppUpgrade, ref string msg)
        {
            bool isValid = false;

            string cAppReleaseMode = string.Empty;
            string nAppReleaseMode = string.Empty;
            string packageCategory = string.Empty;
            int cAppGenericPackageVersion = 0;
            int nAppGenericpackageVersion = 0;
            int nPrereqAppGenericpackageVersion = -1;
            string cAppNaacrrVersion = string.Empty;
            string nAppNaacrrVersion = string.Empty;
            string nAppRequiredVersion = string.Empty;
            string cAppVersion = string.Empty;

            
            try
            {

                // Set at entry so the caller receives the package's upgrade flag even when a later
                // check returns false or throws.
                isAppUpgrade = Common.ObjNewUpdateGenericPackageInfo.IsAppUpgrade;
                cAppReleaseMode = Common.objAppConfig.ReleaseMode;
                nAppReleaseMode = Common.ObjNewUpdateGenericPackageInfo.ReleaseMode;
                packageCategory = Common.ObjNewUpdateGenericPackageInfo.PackageCategory;
                cAppGenericPackageVersion = Common.objCurrentApplicationGenericInfo.PackageVersion;
                nAppGenericpackageVersion = Common.ObjNewUpdateGenericPackageInfo.PackageVersion;
                nPrereqAppGenericpackageVersion =Common.ObjNewUpdateGenericPackageInfo.PrereqPackageVersion;
               
                cAppNaacrrVersion = Common.objCurrentApplicationGenericInfo.RequiredNAACCRVersion.Replace(".", string.Empty);;
                nAppNaacrrVersion = Common.ObjNewUpdateGenericPackageInfo.RequiredNAACCRVersion.Replace(".", string.Empty);
                nAppRequiredVersion = Common.ObjNewUpdateGenericPackageInfo.RequiredAppVersion;

                // Same four-part assembly version rule as in IsValidUpdatePackage:
                // RequiredAppVersion must match it character for character, ignoring case.
                AssemblyName an = AssemblyName.GetAssemblyName("AbstractPlus.exe");
                cAppVersion = an.Version.ToString();



                // check release mode
                if (cAppReleaseMode.Trim().Length == 0 || nAppReleaseMode.Trim().Length == 0)
                {
                    msg = "Release mode cannot be emptry" + Environment.NewLine + " Release Mode " + nAppReleaseMode + " Applicaiton Mode " + cAppReleaseMode;
                    throw new Exception("Release mode cannot be emptry" + Environment.NewLine + " Release Mode " + nAppReleaseMode + " Applicaiton Mode " + cAppReleaseMode);
                }

                // Check if required app version for the new package matchs current version
                if (string.Compare(nAppRequiredVersion, cAppVersion, true) == 0)
                {
                    msg = "Prerequisite App version and current App version matched.";
                    isValid = true;
                }
                else
                {
                    msg = "Prerequisite App version and current App version do not match." + Environment.NewLine + 
                        " Prerequisite Abstract Plus Version " + nAppRequiredVersion + 
                        " Current App Version " + cAppVersion;
                    return false;
                }

                if (string.Compare(cAppReleaseMode, nAppReleaseMode, true) == 0)
                {
                    msg = "Application mode matched";
                    isValid = true;
                }
                else
                {

                    msg = "Applicaton mode does not match. Cannot proceed further";
                    return false;
                }

                if (string.Compare(packageCategory, Common.objCustomInfo.PackageCategory, true) == 0)
                {
                    msg = "Matched category";
                    isValid = true;
                }
                else
                {
                    msg = "Category doesn't match. Cannot apply update";
                    
                    
                    return false;
                }
               
                    if (string.Compare(nAppNaacrrVersion, cAppNaacrrVersion, true) == 0)
                    {
                        msg = "Matched current NAACCR version and required NAACCR Version for update";
                        isValid = true;
                    }
                    else
                    {
                        msg = "Current NAACCR version and required version do not match. Cannot apply update";
                        return false;
                    }


                // Package Version verification
                   
                if (nAppGenericpackageVersion == cAppGenericPackageVersion)
                {
                    msg = "Generic package is up-to-date. ";
                    Common.objLogger.Write(msg, false);
                    return false;
                }
                // Every earlier check either set isValid to true or returned, so this block and
                // the two below always run once execution gets here.
                if (isValid)
                {
                    if (nAppGenericpackageVersion < cAppGenericPackageVersion)
                    {
                        // Only this outcome is logged with the error flag, because the offered
                        // package is older than the one installed.
                        msg = "Problem found in Generic Package version tracking in centralized server. Please report issue to software distributer. ";
                        Common.objLogger.Write(msg, true);
                        return false;
                    }
                    if (nAppGenericpackageVersion > cAppGenericPackageVersion)
                    {
                        msg = "Found Generic Update Package to apply";
                        Common.objLogger.Write(msg, false);
                        isValid = true;

                    }
                    else
                    {
                        msg = "There is no new Generic Update Package to apply";
                        Common.objLogger.Write(msg, false);
                        return false;
                    }
                }
                if (isValid)
                {
                        // Check the prerequisite version
                        msg = "Verifying for prerequisite version for Generic Package";
                        // The prerequisite must be exactly the installed package version. For
                        // example, installed 5, offered 7 and needing 6 is rejected here.
                        if (nPrereqAppGenericpackageVersion == cAppGenericPackageVersion)
                        {
                            isValid = true;
                            msg = "Prerequisite version verified";
                            Common.objLogger.Write(msg, false);
                        }
                        else if (nPrereqAppGenericpackageVersion != cAppGenericPackageVersion)
                        {
                            msg = "New Generic Package Version  " + nAppGenericpackageVersion + " requires " + nPrereqAppGenericpackageVersion + ". Failed to apply update";
                            Common.objLogger.Write(msg, false);
                            return false;
                        }

                }

                if (isValid)
                {
                    msg = "Verifying for prerequisite NAACCR Version";
                    // A case-sensitive repeat of the NAACCR comparison made above with case
                    // ignored.
                    if (string.Compare(nAppNaacrrVersion, cAppNaacrrVersion) == 0)
                    {

                        msg = "Found Generic Update Package to apply";
                        Common.objLogger.Write(msg, false);

                        isValid = true;
                    }
                    else
                    {
                        msg = "Current NAACCR version and required version do not match. Cannot apply update";
                        Common.objLogger.Write(msg, false);

                        return false;
                    }
                }


                // Returns the package's upgrade flag again, along with the final result.
                isAppUpgrade = Common.ObjNewUpdateGenericPackageInfo.IsAppUpgrade;
                return isValid;
                
                
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.IsUpdateAvailable " + Environment.NewLine + exp.Message, true);

                throw exp;
            }
        }
        /// <summary>
        /// The package URL must be an absolute URI, or the Uri constructor throws before anything
        /// is copied. The local package path joins offlineUpatePackagePath with the file name of
        /// the URL path. For example, a URL ending in /pkgs/Generic_7.zip with the offline path
        /// D:\Updates gives D:\Updates\Generic_7.zip. The isOffline argument is not consulted; the
        /// source is chosen by the configured update method.
        /// </summary>
        public bool ApplyUpdate(UpdatePackage newGenericUpdatePkg, bool isOffline, ref string msg, string offlineUpatePackagePath = "")
        {
            string url = newGenericUpdatePkg.PackageDownloadPath.Trim();

            FileFolder fso = new FileFolder();
            bool success = false;
            string updatePackageName = string.Empty;
            string filename = string.Empty;
            string downloadPath = string.Empty;
            string updatedPackage = string.Empty;
            try
            {


                Uri uri = new Uri(url);
                updatedPackage = Path.Combine(offlineUpatePackagePath, Path.GetFileName(uri.LocalPath));
                String extractFolderPath = Common.gGenericUpdatePackageDir;
                string databasePath = Common.objMyConfig.DatabasePath;

                DirectoryInfo di = new DirectoryInfo(extractFolderPath);

                // AutoupdateMethod comes from AbsPlus.mdb through LoadAppConfiguration. Any value
                // other than 1 copies the package from the offline path instead of downloading it.
                if (Common.objAppConfig.AutoupdateMethod   == 1) // 1 == online
                {
                    success = updateResource.DownloadFile(url, Common.gGenericUpdatePackageDir);
                    if (success)
                    {
                        msg = updatedPackage + " downloaded successfully";
                        Common.objLogger.Write(msg, false);
                    }
                    else
                    {
                        msg =  "Failed to download " + updatedPackage;
                        Common.objLogger.Write(msg, false);
                    }
                }
                else
                {
                    success = fso.CopyFile(updatedPackage, (Common.gGenericUpdatePackageDir), true);
                    if (success)
                    {
                        msg = "Copied package " + updatedPackage + " to " + (Common.gGenericUpdatePackageDir) + " successfully";
                        Common.objLogger.Write(msg, false);
                    }
                    else
                    {
                        msg = "Failed to copy package " + updatedPackage + " to " + (Common.gGenericUpdatePackageDir);
                        Common.objLogger.Write(msg, false);
                    }
                }
               
                // A failed download or copy throws here. The catch below logs and rethrows it, so
                // the caller sees an exception rather than false for this stage.
                if (success)
                {

                    // Source and target are the same folder, so the zips are extracted beside the
                    // downloaded package.
                    success = PrepareUpdatePackage(Common.gGenericUpdatePackageDir, Common.gGenericUpdatePackageDir);
                    if (success)
                    {
                        msg = "Package " + updatedPackage + " prepared sucessfully";
                        Common.objLogger.Write(msg, false);
                    }
                    else
                    {
                        msg = "Failed to prepare package " + updatedPackage;
                        Common.objLogger.Write(msg, false);
                    }
                }
                else
                {
                    throw  new Exception("Failed to prepare update package"); 
                }




                if (success)
                {
                    // A failed application update sets success to false, but the database update
                    // below is still attempted.
                    if (ApplyApplicationUpdate(di))
                    {
                        msg = "Applied generic application update successfully";
                        Common.objLogger.Write(msg, false);
                    }
                    else
                    {
                        msg = "Failed to appy generic application update";
                        Common.objLogger.Write(msg, false);
                        success = false;
                    }

                  
                   


                    // update.mdb is optional. A package without it updates only the application
                    // files.
                    updatePackageName = Path.Combine((Common.gGenericUpdatePackageDir), @"update.mdb");

                    if (ffu.IsFileOrFolderExists(updatePackageName))
                    {
                        if (ApplyDatabaseUpdate(updatePackageName))
                        {
                            msg = "Applied generic database update successfully";
                            Common.objLogger.Write(msg, false);
                        }
                        else
                        {
                            msg = "Failed to apply generic database update";
                            Common.objLogger.Write(msg, false);
                            success = false;
                        }
                    }

                    

                }
               
                
                // True only if every step succeeded. A failure in either install step turns it
                // false even if the other step worked.
                return success;
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.ApplyUpdate " + Environment.NewLine + exp.Message, true);
                throw exp;
            }
        }
        /// <summary>
        /// Extracts every file matching Generic*.ZIP in sourceFolder into targetFolder, in the
        /// order GetFiles returns them. It records each zip in donotMoveFilelistDT. If no zip is
        /// found it still returns true, and any extraction error is logged and rethrown, so it
        /// never returns false.
        /// </summary>
        public bool PrepareUpdatePackage(string sourceFolder, string targetFolder)
        {


            try
            {
                string downloadPath = Path.GetDirectoryName( sourceFolder);
                DirectoryInfo di = new DirectoryInfo(sourceFolder);

                foreach (FileInfo file in di.GetFiles("Generic*.ZIP"))
                {
                    // Recording the zip in this list marks it as not to be moved as an application
                    // file during the install step.
                    donotMoveFilelistDT.Rows.Add(new object[] { file });
                    ffu.UncompressFIle(file.FullName, targetFolder);
                }
                string msg = "Unzipped package files into " + Path.Combine(Environment.SpecialFolder.Personal.ToString(), "AbstractPlusUpdate");
                Common.objLogger.Write(msg, false);

            
                return true;
            }
            catch (Exception exp)
            {
                Common.objLogger.Write("Problem occurred in GenericUpdate.PrepareUpdatePackage " + Environment.NewLine + exp.Message, true);

                throw exp;

            }



        }
    }
}
