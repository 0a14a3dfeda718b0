/*
 * Checks XML abstract files. IsValidXMLAbstract walks each patient and tumor with a
 * RegistryPlusXmlNavigator built on the current NAACCR dictionaries and writes the first error of
 * each patient to a log file. IsXMLFile tests whether a file's first line holds an XML
 * declaration. The dictionary file names come from the static NAACCRDictionary settings, which
 * must be set beforehand. In both public methods, failures are logged and become a false result
 * rather than an exception.
 */
#region

using System;
using System.IO;
using System.Text;
using System.Xml.Schema;
using AbstractPlus.Logger;
using XMLExchangePlus;

#endregion

namespace AbstractPlus.Common
{
    /// <summary>
    ///     Class XMLFile.
    /// </summary>
    public static class XMLFile
    {
        #region Validation

        /// <summary>
        /// validationOutcome ends as the text of the last error written, or as the exception
        /// message on failure. It is left unchanged when nothing fails.
        /// </summary>
        public static bool IsValidXMLAbstract(string xmlFileName, string xsdFileName, ref string validationOutcome)
        {
            bool isValid = true;
            FileStream stream = null;
            try
            {
                string logFolderPath = Path.Combine(FileFolderPath.LogFolderPath, "System",
                    "XMLValidationErrors.txt");

                var dictionary = new XMLExchangePlus.NAACCRDictionary();

                // Create empties an existing file, so no text of an earlier run is left after this one's.
                stream = new FileStream(logFolderPath, FileMode.Create);

                // Both extra dictionaries are always passed, null names included, on top of the
                // current base dictionary, with true as the second argument.
                string[] dictionaries = new string[2];
                dictionaries[0] = NAACCRDictionary.UserDictCurrentFilename;
                dictionaries[1] = NAACCRDictionary.RegistryPlusDictionaryFilename;
                dictionary.LoadDictionary(NAACCRDictionary.BaseDictCurrentFilename, true, dictionaries);

                // Every dictionary item is marked Selected before the navigator is built on this
                // dictionary.
                foreach (var i in dictionary._dictionaryItems)
                {
                    i.Value.Selected = true;
                }

                RegistryPlusXmlNavigator regNav = new RegistryPlusXmlNavigator(dictionary, xmlFileName);

                System.Collections.Generic.List<ValidationError> errorList = new System.Collections.Generic.List<ValidationError>();
                int countTumors = 0, countPatients = 0;

                using (StreamWriter writer = new StreamWriter(stream, Encoding.UTF8, 512, false))
                {
                    while (regNav.NextPatient())
                    {
                        countPatients++;
                        // The tumor count restarts for each patient, so the Tumor Index written is
                        // the number of tumors that patient had, for example 3 for three tumors.
                        countTumors = 0;
                        errorList.Clear();
                        while (regNav.NextTumor())
                        {
                            countTumors++;
                            // Each call adds to the list, so the errors of every tumor of the
                            // patient are collected. The list starts empty for each patient.
                            errorList.AddRange(regNav.Validate());
                        }

                        writer.WriteLine("Patient Index: " + countPatients.ToString());
                        writer.WriteLine("Tumor Index: " + countTumors.ToString());

                        // Warnings are passed over. Only the first non-warning error of a patient
                        // is written, and then the walk moves on to the next patient. Once isValid
                        // is false, it stays false for the rest of the file.
                        foreach (var e in errorList)
                        {
                            if (e.ErrorType != ErrType.Warning)
                            {
                                validationOutcome = e.Item.NaaccrId + " | " + e.ErrorType.ToString() + " | " + e.Message;
                                writer.WriteLine(validationOutcome);
                                writer.WriteLine("Error found. There may be several errors. All error messages are not getting written here to save performance");
                                isValid = false;
                                break;
                            }
                        }
                        
                    }
                }

                // True only when no patient had an error other than a warning, which includes a
                // file with no patients.
                return isValid;
            }
            catch (Exception error)
            {
                // Any failure, such as a missing log folder or a dictionary that will not load,
                // reaches the caller only through this message and a false result.
                validationOutcome = error.Message;
                Log.Write("AbstractPlus.Common\\XMLFile.IsValidXMLAbstract ", error.Message, true);
                return false;
            }
            finally
            {
                if (stream != null) stream.Dispose();
            }
        }

        /// <summary>
        /// Validations the event handler.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="ValidationEventArgs" /> instance containing the event data.</param>
        /// <exception cref="System.Exception"></exception>
        private static void ValidationEventHandler(object sender, ValidationEventArgs e)
        {
            // TryParse of the literal "Error" always succeeds with XmlSeverityType.Error, so the
            // test holds on every call. Each event, whatever its severity, becomes an Exception
            // with its message, which is logged and rethrown.
            try
            {
                var warning = XmlSeverityType.Warning;
                if (Enum.TryParse("Error", out warning) && warning == XmlSeverityType.Error)
                {
                    throw new Exception(e.Message);
                }
            }
            catch (Exception error)
            {
                Log.Write("AbstractPlus.Common\\XMLFile.ValidationEventHandler ", error.Message, true);
                throw;
            }
        }

        #endregion Validation

        #region PrivateMethods

        /// <summary>
        /// Determines whether [is XML file] [the specified XML file].
        /// </summary>
        /// <param name="xmlFile">The XML file.</param>
        /// <returns></returns>
        public static bool IsXMLFile(string xmlFile)
        {
            try
            {
                // ReadLine gives null for an empty file, and the resulting NullReferenceException
                // is caught, so an empty file, like a missing or unreadable one, yields false.
                var sr = new StreamReader(xmlFile);
                var result = sr.ReadLine();
                // The declaration only has to appear somewhere on the first line, so a first line
                // with leading spaces before "<?xml" still counts, while a declaration on the
                // second line does not.
                if (result.IndexOf("<?xml", System.StringComparison.Ordinal) >= 0)
                {
                    return true;
                }

                return false;
            }
            catch (Exception error)
            {
                Log.Write("AbstractPlus.Common\\XMLFile.IsXMLFile ", error.Message, true);
                return false;
            }
         }

        #endregion PrivateMethods
    }
}
