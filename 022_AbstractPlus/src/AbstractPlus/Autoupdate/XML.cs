/*
 * Reads an auto-update manifest rooted at RegistryPlusApplications, always inside the Application
 * element named ABSTRACTPLUS. The file-based methods load it through LoadXPathDocument and select
 * GenericPackage, CustomPackage or Region nodes by XPath. They then either copy values into
 * DataTables or return the matching XML as text, and GetXMLSegment wraps that text in a
 * PackageInfo element. GetAvailableUpdateInfo takes two XML strings and reads them by node
 * position into a single row. Most methods log errors through Common.objLogger and rethrow them.
 */
using System;
using System.Text;
using System.Xml;
using System.Xml.XPath;
using System.IO;
using System.Data;

namespace AbstractPlus.Autoupdate
{
    /// <summary>
    /// Has no fields: each method works only from its arguments, plus Common.objLogger and, in one
    /// branch, Common.objCustomInfo.
    /// </summary>
    public class XML
    {
        /// <summary>
        /// Loads an XPath document without processing DTDs or resolving external entities
        /// </summary>
        private static XPathDocument LoadXPathDocument(string xmlPath)
        {
            XmlReaderSettings settings = new XmlReaderSettings();
            // Prohibit does more than skip a DOCTYPE: reading such a file throws XmlException, and
            // that exception reaches the caller.
            settings.DtdProcessing = DtdProcessing.Prohibit;
            settings.XmlResolver = null;
            // XPathDocument reads the whole input while it is built, so the reader and its file
            // can be released before the document is used.
            using (XmlReader reader = XmlReader.Create(xmlPath, settings))
            {
                return new XPathDocument(reader);
            }
        }

        /// <summary>
        /// This function is used to get generic package information
        /// </summary>
        /// <param name="xmlDocPath">contains xml document path</param>
        /// <returns>returns generic package information</returns>
        public DataTable GetGenericUpdatePackageInfo(string xmlDocPath)
        {
            // This name is spliced into the XPath below, so only the Application element whose
            // Name attribute equals this text is searched.
            string applicationName = "ABSTRACTPLUS";
            // This load sits outside the try, so a missing or malformed file throws straight to
            // the caller without the log entry written by the catch.
            XPathDocument xPathDoc = LoadXPathDocument(xmlDocPath);
            int genPackVersion = 0;
            string genPackDownloadPath = string.Empty;
            int genPrerequisitePackageVersion = 0;
            string packageDescription = string.Empty;
            string requiredNAACCRVersion = string.Empty;
            bool isCustomPackage = false;
            string releaseMode = string.Empty;

            // Column order matters, because Rows.Add below passes its seven values by position in
            // exactly this order.
            DataTable originalretdt = new DataTable("GenericPackage");
            originalretdt.Columns.Add("Version", typeof(int));
            originalretdt.Columns.Add("DownloadPath", typeof(string));
            originalretdt.Columns.Add("PrerequisitePackageVersion", typeof(int));
            originalretdt.Columns.Add("PackageDescription", typeof(string));
            originalretdt.Columns.Add("RequiredNAACCRVersion", typeof(string));
            originalretdt.Columns.Add("IsCustomPackage", typeof(bool));
            originalretdt.Columns.Add("ReleaseMode", typeof(string));


            XPathExpression expr = null;
            XPathNavigator nav = null;
            XPathNavigator xmlChildDoc = null;
            XPathNodeIterator nodeItr = null;
            XmlDocument xmlDoc = new XmlDocument();
            string childGenerXmlStr = string.Empty;
            XmlNodeList xmlNodeList = null;

            try
            {
                nav = xPathDoc.CreateNavigator();
                // Matches each GenericPackage that is a direct child of the ABSTRACTPLUS
                // Application, in document order. If none match, the loop is skipped and the empty
                // table with these columns is returned.
                expr = nav.Compile("/RegistryPlusApplications/Application[@Name='" + applicationName + "']/GenericPackage");
                nodeItr = nav.Select(expr);


                while (nodeItr.MoveNext())
                {
                    // Each match is serialized and reloaded into xmlDoc, replacing the previous
                    // content. SelectNodes("GenericPackage") from the document node then finds
                    // just that one root element.
                    xmlChildDoc = nodeItr.Current.Clone();
                    childGenerXmlStr = xmlChildDoc.OuterXml;
                    

                    xmlDoc.LoadXml(childGenerXmlStr);
                    xmlNodeList = xmlDoc.SelectNodes("GenericPackage");

                    foreach (XmlNode node in xmlNodeList)
                    {
                        // Values are taken by child position, not by element name: children 0 to 5
                        // are version, download path, prerequisite version, description, required
                        // NAACCR version and release mode. A comment node among them shifts every
                        // later read. A missing child or a non-numeric version throws, and the
                        // catch logs and rethrows it.
                        genPackVersion = int.Parse(node.ChildNodes[0].InnerText);
                        genPackDownloadPath = node.ChildNodes[1].InnerText;
                        genPrerequisitePackageVersion = int.Parse(node.ChildNodes[2].InnerText);
                        packageDescription = node.ChildNodes[3].InnerText;
                        requiredNAACCRVersion = node.ChildNodes[4].InnerText;
                        // Rows from this reader always carry false here, while
                        // GetCustomUpdatePackageInfo writes true in the same column.
                        isCustomPackage = false;
                        releaseMode = node.ChildNodes[5].InnerText;

                        // Adds exactly one row per match, because each reloaded document has a
                        // single GenericPackage root.
                        originalretdt.Rows.Add(genPackVersion, genPackDownloadPath, genPrerequisitePackageVersion, packageDescription, requiredNAACCRVersion, isCustomPackage, releaseMode);

                    }

                    
                }
                return originalretdt;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetByApplicationName" + ex.Message, true);
                throw ex;
            }            
        }


        /// <summary>
        /// This function is used to get custom package information of a package group
        /// </summary>
        /// <param name="customPackageGroup">contains package group name</param>
        /// <param name="xmlDocPath">contains xml document path</param>
        /// <returns>returns custom package information</returns>
        public DataTable GetCustomUpdatePackageInfo(string customPackageGroup, string xmlDocPath)
        {
            string applicationName = "ABSTRACTPLUS";
            // As in the generic reader, this load is outside the try, so its failures are not
            // logged here.
            XPathDocument xPathDoc = LoadXPathDocument(xmlDocPath);
            int genPackVersion = 0;
            string genPackDownloadPath = string.Empty;
            int genPrerequisitePackageVersion = 0;
            string packageDescription = string.Empty;
            string requiredNAACCRVersion = string.Empty;
            bool isCustomPackage = false;
            string releaseMode = string.Empty;

            // Uses the same seven columns, names and types as the generic table. Only the table
            // name and the IsCustomPackage value differ.
            DataTable originalretdt = new DataTable("CustomPackage");
            originalretdt.Columns.Add("Version", typeof(int));
            originalretdt.Columns.Add("DownloadPath", typeof(string));
            originalretdt.Columns.Add("PrerequisitePackageVersion", typeof(int));
            originalretdt.Columns.Add("PackageDescription", typeof(string));
            originalretdt.Columns.Add("RequiredNAACCRVersion", typeof(string));
            originalretdt.Columns.Add("IsCustomPackage", typeof(bool));
            originalretdt.Columns.Add("ReleaseMode", typeof(string));


            XPathExpression expr = null;
            XPathNavigator nav = null;
            XPathNavigator xmlChildDoc = null;
            XPathNodeIterator nodeItr = null;
            XmlDocument xmlDoc = new XmlDocument();
            string childGenerXmlStr = string.Empty;
            XmlNodeList xmlNodeList = null;

            try
            {
                nav = xPathDoc.CreateNavigator();
                // For example, with customPackageGroup East this selects the CustomPackage
                // children of PackageGroup[@Name='East'] under the ABSTRACTPLUS Application.
                // Packages of other groups are not read.
                expr = nav.Compile("/RegistryPlusApplications/Application[@Name='" + applicationName + "']/PackageGroup[@Name='"+customPackageGroup+"']/CustomPackage");
                nodeItr = nav.Select(expr);


                while (nodeItr.MoveNext())
                {
                    xmlChildDoc = nodeItr.Current.Clone();
                    childGenerXmlStr = xmlChildDoc.OuterXml;


                    xmlDoc.LoadXml(childGenerXmlStr);
                    xmlNodeList = xmlDoc.SelectNodes("CustomPackage");

                    // Reads the six children by position, as the generic reader does, but sets
                    // IsCustomPackage to true.
                    foreach (XmlNode node in xmlNodeList)
                    {
                        genPackVersion = int.Parse(node.ChildNodes[0].InnerText);
                        genPackDownloadPath = node.ChildNodes[1].InnerText;
                        genPrerequisitePackageVersion = int.Parse(node.ChildNodes[2].InnerText);
                        packageDescription = node.ChildNodes[3].InnerText;
                        requiredNAACCRVersion = node.ChildNodes[4].InnerText;
                        isCustomPackage = true;
                        releaseMode = node.ChildNodes[5].InnerText;

                        originalretdt.Rows.Add(genPackVersion, genPackDownloadPath, genPrerequisitePackageVersion, packageDescription, requiredNAACCRVersion, isCustomPackage, releaseMode);

                    }


                }
                return originalretdt;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetByApplicationName" + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// This function is used to get the generic package node of the application
        /// </summary>
        public string GetGenericUpdateInfoByApplicationName(string applicationName, XPathDocument xPathDoc)
        {
            int genPackVersion = 0;
            string genPackDownloadPath = "";
            int genPrerequisitePackageVersion = 0;
            string packageDescription = "";
            string requiredNAACCRVersion = "";

            DataTable originalretdt = new DataTable("GenericPackage");
            originalretdt.Columns.Add("Version", typeof(int));
            originalretdt.Columns.Add("DownloadPath", typeof(string));
            originalretdt.Columns.Add("PrerequisitePackageVersion", typeof(int));
            originalretdt.Columns.Add("PackageDescription", typeof(string));
            originalretdt.Columns.Add("RequiredNAACCRVersion", typeof(string));

            XPathExpression expr = null;
            XPathNavigator nav = null;
            XPathNavigator xmlChildDoc = null;
            XPathNodeIterator nodeItr = null;
            string childGenerXmlStr = string.Empty;

            try
            {
                nav = xPathDoc.CreateNavigator();
                expr = nav.Compile("/RegistryPlusApplications/Application[@Name='ABSTRACTPLUS']/GenericPackage");
                nodeItr = nav.Select(expr);

                // Each match overwrites childGenerXmlStr, so the XML of the last GenericPackage is
                // returned. With no match, the result is an empty string.
                while (nodeItr.MoveNext())
                {
                    xmlChildDoc = nodeItr.Current.Clone();
                    // OuterXml includes the GenericPackage element itself with its attributes, not
                    // just its children.
                    childGenerXmlStr = xmlChildDoc.OuterXml;
                    genPackVersion = 0;
                    genPackDownloadPath = "";
                    genPrerequisitePackageVersion = 0;
                    packageDescription = "";
                    requiredNAACCRVersion = "";

                    originalretdt.Rows.Add(genPackVersion, genPackDownloadPath, genPrerequisitePackageVersion, packageDescription, requiredNAACCRVersion);
                }
                
                return childGenerXmlStr;
            }
            catch (Exception ex) 
            {
                Common.objLogger.Write("Problem occurred in XML.GetByApplicationName" + ex.Message, true);
                throw ex;
            }            
        }

        /// <summary>
        /// This function is used to get the region node content of the application
        /// </summary>
        public string GetCustomUpdateInfoByApplicationName(string applicationName, XPathDocument xPathDoc)
        {
            XPathExpression expr = null;
            XPathNavigator nav = null;
            XPathNavigator xmlChildDoc = null;
            XPathNodeIterator nodeItr = null;
            string childGenerXmlStr = string.Empty;

            try
            {
                nav = xPathDoc.CreateNavigator();
                expr = nav.Compile("/RegistryPlusApplications/Application[@Name='ABSTRACTPLUS']/Region[@Name='AL']");
                nodeItr = nav.Select(expr);

                while (nodeItr.MoveNext())
                {
                    xmlChildDoc = nodeItr.Current.Clone();
                    // InnerXml leaves out the Region tag and returns only its content as text,
                    // which may be several sibling elements. The last match wins, and no match
                    // gives an empty string.
                    childGenerXmlStr = xmlChildDoc.InnerXml;
                }
                return childGenerXmlStr;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetByApplicationName" + ex.Message, true);
                throw ex;
            }
        }

        /// <summary>
        /// This function is used to just get the application node
        /// </summary>
        /// <returns>returns application node as string</returns>
        public string GetXMLSegment(string xmlSouceFilelocation, bool isGeneric)
        {
            DataTable originalretdt = new DataTable();
            string chileprodXMLInfo;
            try
            {
                XPathDocument xPathDoc = LoadXPathDocument(xmlSouceFilelocation);
                if (isGeneric)
                {
                    chileprodXMLInfo = GetGenericUpdateInfoByApplicationName("ABSTRACTPLUS", xPathDoc);
                }
                else
                {
                    chileprodXMLInfo = GetCustomUpdateInfoByApplicationName("ABSTRACTPLUS", xPathDoc);
                }
                
                // The PackageInfo wrapper gives the fragment a single root, even when the region
                // content holds several siblings or nothing at all. An empty fragment yields an
                // empty PackageInfo element.
                return "<PackageInfo>" + chileprodXMLInfo + "</PackageInfo>";
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in XML.GetPackageVersionInfo", true);
                throw ex;
            }
        }

        /// <summary>
        /// This function is used to get versioning and download path of packages
        /// </summary>
        public DataTable GetPackageVersionInfo(string packageName, string xmlSouceFilelocation, bool isGeneric)
        {
            string chileprodXMLInfo;
            DataTable originalretdt = new DataTable();

            try
            {
                // Loading here first means an unreadable file, or one with a DOCTYPE, throws
                // before either branch runs and is logged by the catch.
                XPathDocument xPathDoc = LoadXPathDocument(xmlSouceFilelocation);
                if (isGeneric)
                {
                    chileprodXMLInfo = GetGenericUpdateInfoByApplicationName("ABSTRACTPLUS", xPathDoc);
                    // The two branches return different shapes. The generic one gives the
                    // two-column table of GetGenericUpdateInfo, which loads the file again itself.
                    // The custom one gives the seven-column CustomPackage table for the group
                    // named by Common.objCustomInfo.PackageGroupName.
                    originalretdt = GetGenericUpdateInfo(xmlSouceFilelocation);
                }
                else
                {
                    originalretdt = GetCustomUpdatePackageInfo(Common.objCustomInfo.PackageGroupName, xmlSouceFilelocation);
                }
                

                return originalretdt;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem found in XML.GetPackageVersionInfo", true);
                throw ex;
            }
        }

        public DataTable GetGenericUpdateInfo(string xmlSouceFilelocation)
        {
            int genPackVersion = 0;
            string genPackDownloadPath = string.Empty;
            // Has two columns only, unlike the seven-column tables of the package readers.
            DataTable originalretdt = new DataTable();
            originalretdt.Columns.Add("GenericPackageVersion", typeof(int));
            originalretdt.Columns.Add("GenericPackageDownloadPath", typeof(string));

            string childGenerXmlStr = string.Empty;
            try
            {
                XPathDocument xPathDoc = LoadXPathDocument(xmlSouceFilelocation);
                XPathNavigator nav = xPathDoc.CreateNavigator();
                XPathExpression expr = nav.Compile("/RegistryPlusApplications/Application[@Name='ABSTRACTPLUS']/GenericPackage");
                XPathNodeIterator nodeItr = nav.Select(expr);

                // Each match overwrites childGenerXmlStr, so only the last GenericPackage reaches
                // the table.
                while (nodeItr.MoveNext())
                {
                    XPathNavigator xmlChildDoc = nodeItr.Current.Clone();
                    childGenerXmlStr = xmlChildDoc.OuterXml;
                }

               // Wrapping guarantees LoadXml a root element. With no match it loads an empty
               // PackageInfo, and the table comes back with no rows.
               childGenerXmlStr = "<PackageInfo>" + childGenerXmlStr + "</PackageInfo>";

                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.LoadXml(childGenerXmlStr);
            

                // ChildNodes[0] is the PackageInfo root, because the string begins with it and has
                // no declaration, so its children are the copied package elements.
                XmlNodeList xmlNodeList = xmlDoc.ChildNodes;
                xmlNodeList = xmlNodeList[0].ChildNodes;

                foreach (XmlNode node in xmlNodeList)
                {
                    if (node.Name == "GenericPackage")
                    {
                        // Version and DownloadPath are read as attributes here, while
                        // GetGenericUpdatePackageInfo reads child elements. A missing attribute or
                        // a non-numeric Version throws and is logged by the catch.
                        genPackVersion = int.Parse(node.Attributes["Version"].Value.ToString());
                        genPackDownloadPath = node.Attributes["DownloadPath"].Value.ToString();
                    }
                    originalretdt.Rows.Add(genPackVersion, genPackDownloadPath);
                }
                
                       

                return originalretdt;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetGenericUpdateInfo" + ex.Message, true);
                throw ex;
            }
        }

        public void TestingXMLParser(string xmlString)
        {
            // Create the string to store our results.
            
            try
            {
                // Rebuilds the input node by node into sb as XML.
                StringBuilder sb = new StringBuilder();
                // Create the Xml text reader.
                using (XmlReader reader = XmlReader.Create(new StringReader(xmlString)))
                {
                    // Create the text writer to write out the results.
                    XmlWriterSettings settings = new XmlWriterSettings();
                    // Indent makes the writer put nested elements on their own indented lines.
                    settings.Indent = true;

                    using (XmlWriter writer = XmlWriter.Create(sb, settings))
                    {
                        while (reader.Read())
                        {
                            // Only the node types listed are copied. Attributes are not written,
                            // because WriteStartElement gets just the name, and CDATA and other
                            // node types are dropped.
                            switch (reader.NodeType)
                            {
                                case XmlNodeType.Element:
                                    writer.WriteStartElement(reader.Name);
                                    break;
                                case XmlNodeType.Text:
                                    writer.WriteString(reader.Value);
                                    break;
                                // A declaration is passed on as a processing instruction named
                                // xml.
                                case XmlNodeType.XmlDeclaration:
                                case XmlNodeType.ProcessingInstruction:
                                    writer.WriteProcessingInstruction(reader.Name, reader.Value);
                                    break;
                                case XmlNodeType.Comment:
                                    writer.WriteComment(reader.Value);
                                    break;
                                case XmlNodeType.EndElement:
                                    // WriteFullEndElement always writes a separate closing tag
                                    // instead of the short self-closing form.
                                    writer.WriteFullEndElement();
                                    break;
                            }
                        }
                    }
                }

                string results = sb.ToString();
            }

            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.TestingXMLParser" + ex.Message, true);
                throw ex;
            }
        }

        
        public DataTable GetAvailableUpdateInfo(string xmlGenericString, string xmlCustomString)
        {
            int genPackVersion = 0;
            int genericPreqPackVer = 0;
            string genPackDownloadPath = string.Empty;
            string prerequisitePackageId = string.Empty;
            string packageId = string.Empty;
            XmlNodeList xmlNodeList = null;
            int customPackVersion = 0;
            int customPreqPackVer = 0;
            string customPackDownloadPath = string.Empty;
            string customPrerequisitePackageId = string.Empty;
            string customPackageId = string.Empty;
            string customprereqPackageId = string.Empty;

            // Builds one row from two parsed strings: the G columns come from the generic string
            // and the C columns from the custom string. The two prerequisite version columns are
            // typed string, so the int values put in them are stored as text.
            DataTable originalretdt = new DataTable("UpdateInfo");
            originalretdt.Columns.Add("RequiredNAACCRVersion", typeof(string));
            originalretdt.Columns.Add("GPackageVersion", typeof(int));
            originalretdt.Columns.Add("GPrerequisitePackageVersion", typeof(string));
            originalretdt.Columns.Add("GPackageDownloadPath", typeof(string));
            originalretdt.Columns.Add("GPackageDescription", typeof(string));
            originalretdt.Columns.Add("GReleaseMode", typeof(string));
            originalretdt.Columns.Add("CPackageVersion", typeof(int));
            originalretdt.Columns.Add("CPrerequisitePackageVersion", typeof(string));
            originalretdt.Columns.Add("CPackageDownloadPath", typeof(string));
            originalretdt.Columns.Add("CPackageDescription", typeof(string));
            originalretdt.Columns.Add("CReleaseMode", typeof(string));

            string packageDescription = string.Empty;
            string customPackageDescription = string.Empty;
            string releaseMode = string.Empty;
            string customReleaseMode = string.Empty;
            string requiredNAACCRVersion = string.Empty;
            XmlDocument xmlDoc;
            XmlDocument xmlCustDoc;
            
            try
            {
                xmlDoc = new XmlDocument();
                // A null resolver keeps LoadXml from fetching any external DTD or entity that the
                // string refers to.
                xmlDoc.XmlResolver = null;
                xmlDoc.LoadXml(xmlGenericString);
                // ChildNodes[0] must be the root element, so a leading declaration or comment
                // would move every positional read below onto the wrong node. The root's first
                // child is the package element, and its Version and DownloadPath attributes are
                // read.
                xmlNodeList = xmlDoc.ChildNodes;
                xmlNodeList = xmlNodeList[0].ChildNodes;
                genPackVersion = int.Parse(xmlNodeList[0].Attributes["Version"].Value);
                genPackDownloadPath = xmlNodeList[0].Attributes["DownloadPath"].Value;
            
                // For example, suppose the package's three children carry Version 6, then
                // PackageDescription d with ReleaseMode m, then Version 9. The row then gets
                // GPrerequisitePackageVersion 6, GPackageDescription d, GReleaseMode m and
                // RequiredNAACCRVersion 9.
                genericPreqPackVer = int.Parse(xmlNodeList[0].ChildNodes[0].Attributes["Version"].Value);
                // Attribute-value normalization turns literal line breaks and tabs into spaces, so
                // this only matches when they are written as character references. For example,
                // "A&#13;&#10;&#9;B" becomes "A", a newline, then "B".
                packageDescription = xmlNodeList[0].ChildNodes[1].Attributes["PackageDescription"].Value.Replace("\r\n\t", Environment.NewLine);
            
                // The third child's Version is kept as text and lands in the RequiredNAACCRVersion
                // column, since it is the first value passed to Rows.Add.
                prerequisitePackageId = xmlNodeList[0].ChildNodes[2].Attributes["Version"].Value;
                releaseMode = xmlNodeList[0].ChildNodes[1].Attributes["ReleaseMode"].Value;


                // The custom string is read the same way, but only through the package's first two
                // children: the first gives the prerequisite version, and the second gives the
                // description and release mode. An empty or malformed string makes LoadXml throw,
                // so both strings are required.
                xmlCustDoc = new XmlDocument();
                xmlCustDoc.XmlResolver = null;
                xmlCustDoc.LoadXml(xmlCustomString);
                XmlNodeList xmlCustNodeList = xmlCustDoc.ChildNodes;
                customPackVersion = int.Parse(xmlCustDoc.ChildNodes[0].ChildNodes[0].Attributes["Version"].Value);
                customPreqPackVer = int.Parse(xmlCustDoc.ChildNodes[0].ChildNodes[0].ChildNodes[0].Attributes["Version"].Value);

                customPackDownloadPath = xmlCustDoc.ChildNodes[0].ChildNodes[0].Attributes["DownloadPath"].Value;
                // Applies the same newline replacement as the generic description above.
                customPackageDescription = xmlCustDoc.ChildNodes[0].ChildNodes[0].ChildNodes[1].Attributes["PackageDescription"].Value.Replace("\r\n\t", Environment.NewLine);
                customReleaseMode = xmlCustDoc.ChildNodes[0].ChildNodes[0].ChildNodes[1].Attributes["ReleaseMode"].Value;


                // Values fill the columns by position: first the NAACCR text, then the generic
                // version, prerequisite, download path, description and release mode, then the
                // five custom values in the same order.
                originalretdt.Rows.Add(prerequisitePackageId, genPackVersion, genericPreqPackVer, genPackDownloadPath, packageDescription, releaseMode, customPackVersion, customPreqPackVer, customPackDownloadPath, customPackageDescription, customReleaseMode);

                return originalretdt;
            }
            catch (Exception ex)
            {
                Common.objLogger.Write("Problem occurred in XML.GetUpdateInfo" + ex.Message, true);
                throw ex;
            }
        }
    }
}
