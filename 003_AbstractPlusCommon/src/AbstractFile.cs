/*
 * Reads summary facts from a NAACCR abstract file in one of two layouts and returns them as a new
 * AbstractFile. GetXMLAbstractInfo walks an XML file patient by patient and tumor by tumor through
 * RegistryPlusXmlNavigator. It validates each tumor and writes a per-patient error report under
 * the log folder. GetFlatAbstractDetail reads only the first line and the size of a fixed-length
 * flat file. Both methods log any exception and throw it again. The XML report goes into the
 * System subfolder of FileFolderPath.LogFolderPath, and CriticalFolder.CreateLogFolder sets that
 * path and creates that folder, so that call must come first.
 */
using AbstractPlus.Logger;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using XMLExchangePlus;

namespace AbstractPlus.Common
{
    public class AbstractFile
    {
        /// <summary>
        /// GetXMLAbstractInfo sets these counts only after every patient has been read.
        /// GetFlatAbstractDetail sets both to the same record count.
        /// </summary>
        public int TotalPatient { get; set; }
        public int TotalTumorAbstract { get; set; }
        public string NAACCRVersion { get; set; }
        public string RecordType { get; set; }
        public string RegistryType { get; set; }

        public int RecordLength { get; set; }
        public bool IsUsingCrLf { get; set; }

        /// <summary>
        /// Returns totals only when no patient has a non-warning error. At the first patient with
        /// one, it writes that patient's report lines and then throws. Example: two clean patients
        /// with 2 and 3 tumors give TotalPatient 2 and TotalTumorAbstract 5.
        /// </summary>
        public static AbstractFile GetXMLAbstractInfo(string fileName)
        {
            AbstractFile iFile = new AbstractFile();
            XMLExchangePlus.NAACCRDictionary aDictionary = new XMLExchangePlus.NAACCRDictionary();
            RegistryPlusXmlNavigator aNav;
            List<ValidationError> lstVE = new List<ValidationError>();
            int tmpltcnt = 0, fltktotalcnt = 0, pcount = 0;
            string globalFile;
            FileStream aFileStream = null;
            try
            {
                string[] UDFile = new string[] { NAACCRDictionary.UserDictCurrentFilename, NAACCRDictionary.RegistryPlusDictionaryFilename };
                globalFile = FileFolderPath.LogFolderPath;
                aFileStream = new FileStream(Path.Combine(globalFile, "System", @"XMLAbstractInfo.txt"), FileMode.OpenOrCreate);

                // Loads the base dictionary together with the user and Registry Plus dictionaries,
                // then marks every loaded item Selected before the navigator is built on it.
                aDictionary.LoadDictionary(NAACCRDictionary.BaseDictCurrentFilename, true, UDFile);
                foreach (var item in aDictionary._dictionaryItems)
                {
                    item.Value.Selected = true;
                }
                aNav = new RegistryPlusXmlNavigator(aDictionary, fileName);

                iFile.NAACCRVersion = aNav.NaaccrVersion;
                iFile.RecordType = aNav.RecordType;
                iFile.RegistryType = "";
                // leaveOpen is false, so disposing the writer also closes aFileStream and flushes
                // the lines already written, including those of a patient that triggers the throw
                // below; the finally block covers a failure before the writer exists.
                using (StreamWriter aSw = new StreamWriter(aFileStream, Encoding.UTF8, 512, false))
                {
                    while (aNav.NextPatient())
                    {
                        // tmpltcnt restarts for each patient, while fltktotalcnt keeps the running
                        // total across patients.
                        tmpltcnt = 0;
                        // The list collects the errors of every tumor of the patient.
                        lstVE = new List<ValidationError>();
                        pcount++;
                        while (aNav.NextTumor())
                        {
                            tmpltcnt++;
                            lstVE.AddRange(aNav.Validate());
                        }
                        fltktotalcnt = fltktotalcnt + tmpltcnt;

                        // The literals contain \\t, so the report gets a backslash followed by t
                        // rather than a tab. The Tumor Index value is the number of tumors just
                        // read for this patient, not a position.
                        aSw.WriteLine("Patient Index: " + pcount.ToString() + "\\t Tumor Index: " + tmpltcnt.ToString());
                        int j = 0;
                        foreach (ValidationError ve in lstVE)
                        {
                            // Warnings are left out of both the report and j, so a patient with
                            // only warnings does not stop the run.
                            if (ve.ErrorType != ErrType.Warning)
                            {
                                j++;
                                string tmpmsg = j.ToString() + "\\t NAACCR ID: " + ve.Item.NaaccrId + " | Error Type: " + ve.ErrorType.ToString() + " | Error Message: " + ve.Message;
                                aSw.WriteLine(tmpmsg);
                            }
                        }
                        // Any counted error ends the whole scan here, so later patients are
                        // neither checked nor counted.
                        if (j > 0)
                        {
                            throw new Exception("XML Abstracts has errrors. Please read Error log file" + Environment.NewLine + Path.Combine(globalFile, @"XMLValidationErrors.txt"));
                        }
                    }
                    iFile.TotalPatient = pcount;
                    iFile.TotalTumorAbstract = fltktotalcnt;
                }

                return iFile;
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Common\\AbstractFile.GetXMLAbstractInfo ", exp.Message, true);
                throw exp;
            }
            finally
            {
                if (aFileStream != null) aFileStream.Dispose();
            }
        }

        /// <summary>
        /// Accepts only files whose first line carries version 180, and returns null for any other
        /// version. Both totals are the file size divided by a record length picked from the record
        /// type, so a trailing partial record is not counted.
        /// </summary>
        public static AbstractFile GetFlatAbstractDetail(string fileName)
        {
            AbstractFile iFile = new AbstractFile();
            iFile.TotalTumorAbstract = 0;
            iFile.NAACCRVersion = "210";
            char[] buffer = new char[50];
            int FileSize;
            string version = string.Empty;
            string reclen = string.Empty;
            try
            {
                int OFFSET_NAACCR_VERSION = 17;
                int fltktotalcnt, RecordLength;

                FileInfo f = new FileInfo(fileName);
                using (StreamReader s = File.OpenText(fileName))
                {
                    FileSize = (int)f.Length;
                    s.ReadBlock(buffer, 0, 50);
                    string HeaderInformation = Convert.ToString(buffer);
                }

                if (version == "210")
                {
                    RecordLength = 24194;
                }
                else
                {
                    RecordLength = 24194;
                }

                #region Determine NAACCR Version and Record Type and Registry Type
                iFile.RecordLength = RecordLength;
                using (StreamReader sr = new StreamReader(fileName))
                {
                    string firstLine = sr.ReadLine();
                    // OFFSET_NAACCR_VERSION is 1-based, so Substring(16, 3) takes columns 17 to
                    // 19. A first line shorter than 19 characters throws, and an empty file gives
                    // a null line and a NullReferenceException; both are logged and rethrown.
                    iFile.NAACCRVersion = firstLine.Substring(OFFSET_NAACCR_VERSION - 1, 3);
                    iFile.RecordType = firstLine.Substring(0, 1);
                    iFile.RegistryType = firstLine.Substring(1, 1);

                    if (iFile.NAACCRVersion == "180")
                    {
                        if (iFile.RecordType == "A" || iFile.RecordType == "M")
                        {
                            RecordLength = 24196;
                        }
                        else if (iFile.RecordType == "C")
                        {
                            RecordLength = 6156;
                        }
                        else if (iFile.RecordType == "I")
                        {
                            RecordLength = 4050;
                        }
                    }
                    else
                    {
                        return null;
                    }
                    iFile.IsUsingCrLf = true;
                }
                #endregion

                // Integer division, for example a 48,400-byte type A file gives 48400 / 24196 = 2.
                // The same figure goes to both totals, which counts one patient per record.
                fltktotalcnt = (FileSize / RecordLength);
                iFile.TotalTumorAbstract = fltktotalcnt;
                iFile.TotalPatient = fltktotalcnt;

                return iFile;
            }
            catch (Exception exp)
            {
                Log.Write("AbstractPlus.Common\\AbstractFile.GetFlatAbstractDetail", exp.Message, true);
                throw exp;
            }
        }
    }
}
