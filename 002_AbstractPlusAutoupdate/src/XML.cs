/*
 * Reads the update manifest: locates the Application element named ABSTRACTPLUS under
 * RegistryPlusApplications and turns its GenericPackage children, or the CustomPackage children of
 * a named PackageGroup, into DataTables or XML strings. GetGenericUpdatePackageInfo and
 * GetCustomUpdatePackageInfo read each package's fields from its child elements, by position, into
 * an eleven-column table, and GetPackageVersionInfo picks the generic or the custom route.
 * GetXMLSegment wraps a fetched fragment in a PackageInfo element, and GetAvailableUpdateInfo
 * reads two such fragments, this time from attributes, into a one-row summary. Exceptions raised
 * inside the try blocks are logged through Common.objLogger and rethrown.
 */
namespace AbstractPlus.Autoupdate
{
    using System;
    using System.IO;
    using System.Data;
    using System.Xml;
    using System.Xml.XPath;
    using System.Text;

    // selectSingleNode selects the first instance of the specified node
    // selectNodes selects all instances of the specified node
    public class XML
    {
        /// <summary>
        /// Adds one row per GenericPackage, reading its child elements by position rather than by
        /// name: 0 version, 1 download path, 2 prerequisite version, 3 description, 4 NAACCR
        /// version, 5 release mode, 6 app-upgrade flag, 7 required app version, 8 category, 9
        /// release date. IsCustomPackage is always false here. A comment node or a reordered child
        /// shifts every index, and a package with fewer than ten children throws.
        /// </summary>
        public DataTable GetGenericUpdatePackageInfo(string xmlDocPath)
        {
            string applicationName = "ABSTRACTPLUS";
            // The XPathDocument is built outside the try, so a missing or malformed file throws
            // without being logged.
            XPathDocument xPathDoc = new XPathDocument(xmlDocPath);
            int packageVersion = 0;
            string packageDownloadPath = string.Empty;
            int prereqPackageVersion = 0;
            string packageDesc = string.Empty;
            string requiredNAACCRVersion = string.Empty;
            Boolean IsCustomPackage = false;
            string releaseMode = string.Empty;
            Boolean IsAppUpgrade = false;
            string requiredAppVersion = string.Empty;
            string packageCategory = string.Empty;
            DateTime releaseDate;

            DataTable dtPackageInfo = new System.Data.DataTable("GenericPackage");
            dtPackageInfo.Columns.Add("Version", typeof(int));
            dtPackageInfo.Columns.Add("DownloadPath", typeof(string));
            dtPackageInfo.Columns.Add("PrerequisitePackageVersion", typeof(int));
            dtPackageInfo.Columns.Add("PackageDescription", typeof(string));
            dtPackageInfo.Columns.Add("RequiredNAACCRVersion", typeof(string));
            dtPackageInfo.Columns.Add("IsCustomPackage", typeof(bool));
            dtPackageInfo.Columns.Add("ReleaseMode", typeof(string));
            dtPackageInfo.Columns.Add("IsAppUpgrade", typeof(bool));
            dtPackageInfo.Columns.Add("RequiredAppVersion", typeof(string));
            dtPackageInfo.Columns.Add("PackageCategory", typeof(string));
            dtPackageInfo.Columns.Add("ReleaseDate", typeof(DateTime));


            XPathExpression xPathExp = null;
            XPathNodeIterator xPathNodeIterator;

            XmlDocument xmlDoc = new XmlDocument();

            string outerXML = String.Empty;

            try
            {
                XPathNavigator xPathNav = xPathDoc.CreateNavigator();

                // Matches every GenericPackage directly under the Application element named
                // ABSTRACTPLUS; package elements anywhere else are ignored.
                xPathExp = xPathNav.Compile("/RegistryPlusApplications/Application[@Name='" + applicationName + "']/GenericPackage");

                xPathNodeIterator = xPathNav.Select(xPathExp);

                while (xPathNodeIterator.MoveNext())
                {
                    // Each match is reloaded into xmlDoc, replacing its previous content, so
                    // SelectNodes finds just that root and each matched GenericPackage adds
                    // exactly one row.
                    outerXML = xPathNodeIterator.Current.Clone().OuterXml;

                    xmlDoc.LoadXml(outerXML);
                    XmlNodeList xmlNodes;

                    xmlNodes = xmlDoc.SelectNodes("GenericPackage");
                    foreach (XmlNode node in xmlNodes)
                    {
                        // int.Parse throws a FormatException on text such as "2.1" or on an empty
                        // element.
                        packageVersion = int.Parse(node.ChildNodes[0].InnerText);

                        packageDownloadPath = node.ChildNodes[1].InnerText;

                        prereqPackageVersion = int.Parse(node.ChildNodes[2].InnerText);

                        packageDesc = node.ChildNodes[3].InnerText;

                        requiredNAACCRVersion = node.ChildNodes[4].InnerText;

                        releaseMode = node.ChildNodes[5].InnerText;
                        requiredAppVersion = node.ChildNodes[7].InnerText;
                        // DateTime.Parse uses the current culture, so the day and month order of
                        // the text is read according to the machine's settings.
                        releaseDate = DateTime.Parse(node.ChildNodes[9].InnerText);
                        IsCustomPackage = false;
                        // Boolean.Parse accepts only true or false, in any case and with
                        // surrounding whitespace; "1" or "yes" throws.
                        IsAppUpgrade = Boolean.Parse(node.ChildNodes[6].InnerText);
                        packageCategory = node.ChildNodes[8].InnerText;

                        // The values must follow the column order added above, with ReleaseDate
                        // last even though it is parsed earlier.
                        dtPackageInfo.Rows.Add(new object[] { packageVersion, packageDownloadPath, prereqPackageVersion, packageDesc, requiredNAACCRVersion, IsCustomPackage, releaseMode, IsAppUpgrade, requiredAppVersion, packageCategory, releaseDate });
                    }
                }
                // An Application with no GenericPackage returns the table with its columns and no
                // rows.
                return dtPackageInfo;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetByApplicationName" + ex.Message, true);
                throw ex;
            }
        }


        /// <summary>
        /// Uses the same positional layout and row building as GetGenericUpdatePackageInfo, but for
        /// CustomPackage elements inside the PackageGroup whose Name equals customPackageGroup, and
        /// with IsCustomPackage always true. A group with no packages gives an empty table, and a
        /// null group name matches only a PackageGroup whose Name is empty.
        /// </summary>
        public DataTable GetCustomUpdatePackageInfo(string xmlDocPath, string customPackageGroup)
        {
            string applicationName = "ABSTRACTPLUS";
            XPathDocument xPathDoc = new XPathDocument(xmlDocPath);
            int packageVersion = 0;
            string packageDownloadPath = string.Empty;
            int prereqPackageVersion = 0;
            string packageDesc = string.Empty;
            string requiredNAACCRVersion = string.Empty;
            Boolean IsCustomPackage = false;
            string releaseMode = string.Empty;
            Boolean IsAppUpgrade = false;
            string requiredAppVersion = string.Empty;
            string packageCategory = string.Empty;
            DateTime releaseDate;

            DataTable dtPackageInfo = new System.Data.DataTable("CustomPackage");
            dtPackageInfo.Columns.Add("Version", typeof(int));
            dtPackageInfo.Columns.Add("DownloadPath", typeof(string));
            dtPackageInfo.Columns.Add("PrerequisitePackageVersion", typeof(int));
            dtPackageInfo.Columns.Add("PackageDescription", typeof(string));
            dtPackageInfo.Columns.Add("RequiredNAACCRVersion", typeof(string));
            dtPackageInfo.Columns.Add("IsCustomPackage", typeof(bool));
            dtPackageInfo.Columns.Add("ReleaseMode", typeof(string));
            dtPackageInfo.Columns.Add("IsAppUpgrade", typeof(bool));
            dtPackageInfo.Columns.Add("RequiredAppVersion", typeof(string));
            dtPackageInfo.Columns.Add("PackageCategory", typeof(string));
            dtPackageInfo.Columns.Add("ReleaseDate", typeof(DateTime));

            XPathExpression xPathExp = null;
            XPathNavigator xPathNav = null;
            XPathNodeIterator xPathNodeIterator;

            XmlDocument xmlDoc = new XmlDocument();

            string outerXML = String.Empty;

            try
            {
                xPathNav = xPathDoc.CreateNavigator();

                // The group name is spliced between single quotes, so a name containing an
                // apostrophe breaks the expression and Compile throws an XPathException.
                xPathExp = xPathNav.Compile("/RegistryPlusApplications/Application[@Name='" + applicationName + "']/PackageGroup[@Name='" + customPackageGroup + "']/CustomPackage");

                xPathNodeIterator = xPathNav.Select(xPathExp);

                while (xPathNodeIterator.MoveNext())
                {
                    outerXML = xPathNodeIterator.Current.Clone().OuterXml;

                    xmlDoc.LoadXml(outerXML);
                    XmlNodeList xmlNodes;

                    xmlNodes = xmlDoc.SelectNodes("CustomPackage");
                    foreach (XmlNode node in xmlNodes)
                    {
                        node.SelectSingleNode("DownloadPath");

                        packageVersion = int.Parse(node.ChildNodes[0].InnerText);

                        packageDownloadPath = node.ChildNodes[1].InnerText;

                        prereqPackageVersion = int.Parse(node.ChildNodes[2].InnerText);

                        packageDesc = node.ChildNodes[3].InnerText;

                        requiredNAACCRVersion = node.ChildNodes[4].InnerText;

                        releaseMode = node.ChildNodes[5].InnerText;
                        requiredAppVersion = node.ChildNodes[7].InnerText;
                        releaseDate = DateTime.Parse(node.ChildNodes[9].InnerText);
                        IsCustomPackage = true;
                        IsAppUpgrade = Boolean.Parse(node.ChildNodes[6].InnerText);
                        packageCategory = node.ChildNodes[8].InnerText;

                        dtPackageInfo.Rows.Add(new object[] { packageVersion, packageDownloadPath, prereqPackageVersion, packageDesc, requiredNAACCRVersion, IsCustomPackage, releaseMode, IsAppUpgrade, requiredAppVersion, packageCategory, releaseDate });
                    }
                }
                return dtPackageInfo;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetByApplicationName" + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Returns the OuterXml of the last GenericPackage under the ABSTRACTPLUS Application, or
        /// an empty string when there is none. With two packages, the second one's markup is
        /// returned.
        /// </summary>
        public string GetGenericUpdateInfoByApplicationName(string applicationName, XPathDocument xPathDoc)
        {
            int packageVersion = 0;
            string packageDownloadPath = string.Empty;
            int prereqPackageVersion = 0;
            string packageDesc = string.Empty;
            string requiredNAACCRVersion = string.Empty;

            System.Data.DataTable dtPackageInfo = new System.Data.DataTable("GenericPackage");
            dtPackageInfo.Columns.Add("Version", typeof(int));
            dtPackageInfo.Columns.Add("DownloadPath", typeof(string));
            dtPackageInfo.Columns.Add("PrerequisitePackageVersion", typeof(int));
            dtPackageInfo.Columns.Add("PackageDescription", typeof(string));
            dtPackageInfo.Columns.Add("RequiredNAACCRVersion", typeof(string));

            XPathExpression xPathExp = null;
            XPathNodeIterator xPathNodeIterator;

            string outerXML = String.Empty;

            try
            {
                XPathNavigator xPathNav = xPathDoc.CreateNavigator();

                xPathExp = xPathNav.Compile("/RegistryPlusApplications/Application[@Name='ABSTRACTPLUS']/GenericPackage");

                xPathNodeIterator = xPathNav.Select(xPathExp);

                while (xPathNodeIterator.MoveNext())
                {
                    outerXML = xPathNodeIterator.Current.Clone().OuterXml;

                    packageVersion = 0;

                    packageDownloadPath = "";

                    prereqPackageVersion = 0;

                    packageDesc = "";

                    requiredNAACCRVersion = "";

                    // optional
                    // add the above xml info to a datatable
                    dtPackageInfo.Rows.Add(new object[] { packageVersion, packageDownloadPath, prereqPackageVersion, packageDesc, requiredNAACCRVersion });
                }
                return outerXML;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetByApplicationName" + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Returns the InnerXml (the children, without the enclosing tag) of the last Region named
        /// AL under the ABSTRACTPLUS Application, or an empty string when there is none.
        /// </summary>
        public string GetCustomUpdateInfoByApplicationName(string applicationName, XPathDocument xPathDoc)
        {
            XPathExpression xPathExp = null;
            XPathNodeIterator xPathNodeIterator;

            string outerXML = String.Empty;

            try
            {
                XPathNavigator xPathNav = xPathDoc.CreateNavigator();

                xPathExp = xPathNav.Compile("/RegistryPlusApplications/Application[@Name='ABSTRACTPLUS']/Region[@Name='AL']");

                xPathNodeIterator = xPathNav.Select(xPathExp);

                while (xPathNodeIterator.MoveNext())
                {
                    // Each pass overwrites outerXML, so only the last matching Region survives the
                    // loop.
                    outerXML = xPathNodeIterator.Current.Clone().InnerXml;
                }
                return outerXML;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetByApplicationName" + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Wraps the fragment in a PackageInfo element, so &lt;GenericPackage .../&gt; becomes
        /// &lt;PackageInfo&gt;&lt;GenericPackage .../&gt;&lt;/PackageInfo&gt;, and no match gives
        /// an empty &lt;PackageInfo&gt;&lt;/PackageInfo&gt;. In the custom branch the Region's
        /// children sit directly under PackageInfo. This is the shape GetAvailableUpdateInfo reads.
        /// </summary>
        public string GetXMLSegment(string xmlSourceFilelocation, bool isGeneric)
        {
            DataTable dtXMLSegment = new DataTable();

            string packageXMLSegment = string.Empty;
            try
            {
                XPathDocument xPathDoc = new XPathDocument(xmlSourceFilelocation);

                // Fetch the respective application node segment from the source xml
                if (isGeneric)
                {
                    packageXMLSegment = GetGenericUpdateInfoByApplicationName("ABSTRACTPLUS", xPathDoc);
                }
                else
                {
                    packageXMLSegment = GetCustomUpdateInfoByApplicationName("ABSTRACTPLUS", xPathDoc);
                }

                // Make a proper xml segment with the pre and post node appended and inserted
                packageXMLSegment = @"<PackageInfo>" + packageXMLSegment + @"</PackageInfo>";
                return packageXMLSegment;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in XML.GetPackageVersionInfo", true);
                throw ex;
            }
        }

        /// <summary>
        /// The two branches return tables of different shapes: the generic one has the two columns
        /// from GetGenericUpdateInfo and the custom one the eleven from GetCustomUpdatePackageInfo,
        /// so callers must read columns according to isGeneric.
        /// </summary>
        public DataTable GetPackageVersionInfo(string packageName, string xmlSourceFilelocation, bool isGeneric)
        {
            string packageXMLSegment;
            DataTable dtPackageInfo = new DataTable();
            try
            {
                XPathDocument xPathDoc = new XPathDocument(xmlSourceFilelocation);

                // Fetch the respective package node segment from the source xml
                if (isGeneric)
                {
                    packageXMLSegment = GetGenericUpdateInfoByApplicationName("ABSTRACTPLUS", xPathDoc);
                    dtPackageInfo = GetGenericUpdateInfo(xmlSourceFilelocation);
                }
                else
                {
                    // Common.objCustomInfo.PackageGroupName selects the group, so it must be set
                    // before the custom branch runs.
                    dtPackageInfo = GetCustomUpdatePackageInfo(xmlSourceFilelocation, Common.objCustomInfo.PackageGroupName);
                }
                return dtPackageInfo;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in XML.GetPackageVersionInfo", true);
                throw ex;
            }
        }

        /// <summary>
        /// Builds a two-column table from the Version and DownloadPath attributes of the last
        /// GenericPackage element. It reads attributes, unlike GetGenericUpdatePackageInfo, which
        /// reads child elements.
        /// </summary>
        public DataTable GetGenericUpdateInfo(string xmlSourceFilelocation)
        {
            // initialize variables
            int GenericpackageVersion = 0;
            string GenericpackageDownloadPath = string.Empty;

            DataTable dtGenericPackageInfo = new DataTable();
            dtGenericPackageInfo.Columns.Add("GenericPackageVersion", typeof(int));
            dtGenericPackageInfo.Columns.Add("GenericPackageDownloadPath", typeof(string));

            string xmlPackageInfo = string.Empty;

            XPathExpression xPathExp = null;

            // Logic to get information from xml
            try
            {
                XPathDocument xPathDoc = new XPathDocument(xmlSourceFilelocation);
                XPathNavigator xPathNav = xPathDoc.CreateNavigator();

                xPathExp = xPathNav.Compile("/RegistryPlusApplications/Application[@Name='ABSTRACTPLUS']/GenericPackage");
                XPathNodeIterator xPathNodeIterator = xPathNav.Select(xPathExp);

                // Each pass overwrites xmlPackageInfo, so only the last GenericPackage is used.
                while (xPathNodeIterator.MoveNext())
                {
                    xmlPackageInfo = xPathNodeIterator.Current.Clone().OuterXml;
                }

                // With no match the string is just <PackageInfo></PackageInfo>, which has no
                // children, so the table comes back empty. Otherwise it holds exactly one row.
                xmlPackageInfo = @"<PackageInfo>" + xmlPackageInfo + @"</PackageInfo>";
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(xmlPackageInfo);

                // ChildNodes[0] is the PackageInfo root, since the built string has no declaration
                // in front of it.
                XmlNodeList nl = xmlDoc.ChildNodes[0].ChildNodes;

                foreach (XmlNode node in nl)
                {
                    if (node.Name == "GenericPackage")
                    {
                        // A missing Version or DownloadPath attribute gives a null lookup and a
                        // NullReferenceException; a non-numeric Version throws a FormatException.
                        GenericpackageVersion = Int32.Parse(node.Attributes["Version"].Value);
                        GenericpackageDownloadPath = node.Attributes["DownloadPath"].Value;
                    }

                    dtGenericPackageInfo.Rows.Add(new object[] { GenericpackageVersion, GenericpackageDownloadPath });
                }

                return dtGenericPackageInfo;

            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetGenericUpdateInfo" + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Reads xmlString node by node and writes its elements, text, declarations, processing
        /// instructions, comments and end tags into an indented StringBuilder. Attributes, CDATA
        /// and whitespace nodes are not copied. Malformed input makes the reader throw, and the
        /// exception is logged and rethrown.
        /// </summary>
        public void TestingXMLParser(string xmlString)
        {
            try
            {
                StringBuilder sb = new StringBuilder();

                using (XmlReader reader = XmlReader.Create(new StringReader(xmlString)))
                {
                    XmlWriterSettings xmlSetting = new XmlWriterSettings();
                    xmlSetting.Indent = true;
                    using (XmlWriter writer = XmlWriter.Create(sb, xmlSetting))
                    {
                        // Parse the file and display each of the nodes.
                        // Read end elements.
                        while (reader.Read())
                        {
                            switch (reader.NodeType)
                            {
                                case XmlNodeType.Element:
                                    writer.WriteStartElement(reader.Name);
                                    break;
                                case XmlNodeType.Text:
                                    writer.WriteString(reader.Value);
                                    break;
                                case XmlNodeType.XmlDeclaration:
                                case XmlNodeType.ProcessingInstruction:
                                    writer.WriteProcessingInstruction(reader.Name, reader.Value);
                                    break;
                                case XmlNodeType.Comment:
                                    writer.WriteComment(reader.Value);
                                    break;
                                case XmlNodeType.EndElement:
                                    writer.WriteFullEndElement();
                                    break;
                            }
                        }
                    }
                }
                sb.ToString();
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.TestingXMLParser" + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// Combines a generic and a custom fragment, each shaped like GetXMLSegment output, into a
        /// one-row table. From each fragment's first package element it reads the Version and
        /// DownloadPath attributes, the first child's Version as the prerequisite, and the second
        /// child's PackageDescription and ReleaseMode. The required NAACCR version comes from the
        /// generic package's third child.
        /// </summary>
        public DataTable GetAvailableUpdateInfo(string xmlGenericString, string xmlCustomString)
        {
            int GenericpackageVersion = 0;
            int GenericPrereqPackageVersion = 0;
            string GenericpackageDownloadPath = string.Empty;
            string GenericpackageDescription = string.Empty;
            string RequiredNAACCRVersion = string.Empty;
            string GenericReleaseMode = string.Empty;
            int CustompackageVersion = 0;
            int CustomPrereqPackageVersion = 0;
            string CustompackageDownloadPath = string.Empty;
            string CustompackageDescription = string.Empty;
            string CustomReleaseMode = string.Empty;

            try
            {
                // Build a datatable
                DataTable dtPackageInfo = new System.Data.DataTable("UpdateInfo");
                dtPackageInfo.Columns.Add("RequiredNAACCRVersion", typeof(string));
                dtPackageInfo.Columns.Add("GPackageVersion", typeof(int));
                // The prerequisite columns are typed string, so the int values are converted on
                // Rows.Add; 7, for example, is stored as "7".
                dtPackageInfo.Columns.Add("GPrerequisitePackageVersion", typeof(string));
                dtPackageInfo.Columns.Add("GPackageDownloadPath", typeof(string));
                dtPackageInfo.Columns.Add("GPackageDescription", typeof(string));
                dtPackageInfo.Columns.Add("GReleaseMode", typeof(string));
                dtPackageInfo.Columns.Add("CPackageVersion", typeof(int));
                dtPackageInfo.Columns.Add("CPrerequisitePackageVersion", typeof(string));
                dtPackageInfo.Columns.Add("CPackageDownloadPath", typeof(string));
                dtPackageInfo.Columns.Add("CPackageDescription", typeof(string));
                dtPackageInfo.Columns.Add("CReleaseMode", typeof(string));

                // Fetch the data from Xml string variable through xmlDoc object
                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(xmlGenericString);
                // ChildNodes[0] is the root only when the string starts with it. A leading XML
                // declaration or comment takes index 0, and the lookups below then throw.
                XmlNodeList nlParentNodes = xmlDoc.ChildNodes[0].ChildNodes;

                // Load data from GENERIC news xml string
                GenericpackageVersion = int.Parse(nlParentNodes[0].Attributes["Version"].Value);
                GenericpackageDownloadPath = nlParentNodes[0].Attributes["DownloadPath"].Value;
                // Children 0, 1 and 2 are taken by position, so a comment node or a reordered
                // child in the fragment shifts every lookup.
                GenericPrereqPackageVersion = int.Parse(nlParentNodes[0].ChildNodes[0].Attributes["Version"].Value);
                // Only an exact CR, LF, tab run is converted, so "a\r\n\tb" becomes "a" + NewLine
                // + "b". XML parsing turns raw line breaks and tabs inside attribute values into
                // spaces, so such a run appears only when it is written as character references.
                GenericpackageDescription = nlParentNodes[0].ChildNodes[1].Attributes["PackageDescription"].Value.Replace("\r\n\t", System.Environment.NewLine);
                RequiredNAACCRVersion = nlParentNodes[0].ChildNodes[2].Attributes["Version"].Value;
                GenericReleaseMode = nlParentNodes[0].ChildNodes[1].Attributes["ReleaseMode"].Value;


                // Load data from CUSTOM news xml string
                XmlDocument xmlDocCustom = new XmlDocument();
                xmlDocCustom.LoadXml(xmlCustomString);
                // Only the first package element of the custom fragment is read; any further ones
                // are skipped.
                CustompackageVersion = int.Parse(xmlDocCustom.ChildNodes[0].ChildNodes[0].Attributes["Version"].Value);
                CustomPrereqPackageVersion = int.Parse(xmlDocCustom.ChildNodes[0].ChildNodes[0].ChildNodes[0].Attributes["Version"].Value);
                CustompackageDownloadPath = xmlDocCustom.ChildNodes[0].ChildNodes[0].Attributes["DownloadPath"].Value;
                CustompackageDescription = xmlDocCustom.ChildNodes[0].ChildNodes[0].ChildNodes[1].Attributes["PackageDescription"].Value.Replace("\r\n\t", System.Environment.NewLine);
                CustomReleaseMode = xmlDocCustom.ChildNodes[0].ChildNodes[0].ChildNodes[1].Attributes["ReleaseMode"].Value;

                // The value order follows the column order, starting with the NAACCR version taken
                // from the generic package.
                dtPackageInfo.Rows.Add(new object[] { RequiredNAACCRVersion, GenericpackageVersion, GenericPrereqPackageVersion, GenericpackageDownloadPath, GenericpackageDescription, GenericReleaseMode, CustompackageVersion, CustomPrereqPackageVersion, CustompackageDownloadPath, CustompackageDescription, CustomReleaseMode });

                return dtPackageInfo;

            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetUpdateInfo" + ex.Message, true);
                throw ex;
            }
        }
    }
}
