/*
 * Reads and updates the autoloader's XML manifests. TraverseManifest walks a loaded manifest
 * depth-first and passes every element to ProcessNode. ProcessNode switches on the element name
 * and records versions, status flags and download lists in fields of the partial class, handing
 * some sections to ProcessDatabaseNode, ProcessZipFileNode and
 * ProcessCentralizedFilteringRuleNode. Because that state is shared and filled in document order,
 * an earlier element can change how a later one is read: ConvertCenterpointDB before
 * CenterpointDB, or Files before its File children. The other methods close a Database entry's
 * status after its update, write a secondary manifest of open files, re-key the local SQL CE
 * database, and look for a configurator with a fixed ID.
 */
using System;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml;
using System.Collections;
using ZALDETIA.AutoloaderLib;
using System.IO;
using System.Data.SqlServerCe;
using System.Linq;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Globalization;
using System.Text;
using System.Data.SQLite;
using ZALDETIA.AutoloaderLib.Resources;
using ZALDETIA.AutoloaderLib.Shared;

namespace ZALDETIA.Autoloader
{
	public partial class Autoloader
	{
        #region update manifest methods
        /// <summary>
        /// update the manifest xml file as the database is being updated.  
        /// this is to keep track of the SQL transferred updates.
        /// </summary>
        /// <param name="databaseName">the database being updated</param>
        private void UpdateManifestNodeForDatabaseUpdate(string databaseName, string manifestFile, NodeTypes updateType)
        {
            // Any failure, such as a missing or malformed manifest file, is caught below and only
            // logged, so the caller never sees an exception from this method.
            try
            {
                // Set once at least one matching entry has been closed; the file is saved only
                // then, so an unmatched name leaves the file on disk untouched.
                bool bUpdatedNode = false;

                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.Load(manifestFile);

                // Selects the Database elements of the section that GetNodeName gives for
                // updateType; every entry carrying the name is closed, not only the first one.
                XmlNodeList xmlNodeList = xmlDoc.SelectNodes("/AutoloaderManifest/" + GetNodeName(updateType) + "/Database ");
                foreach (XmlNode node in xmlNodeList)
                {
                    // Attributes are read in document order and only those after the name match
                    // are tested. Example: with databaseName A, <Database name="A" status="open"/>
                    // gets status closed, but if status is written before name it is seen while
                    // this flag is still false and stays open.
                    bool bDatabaseMatch = false;
                    foreach (System.Xml.XmlAttribute attr in node.Attributes)
                    {
                        // The attribute name is compared ignoring case, while the database name
                        // must match exactly.
                        if (!string.IsNullOrEmpty(attr.Name) && attr.Name.ToLower() == "name" && attr.Value == databaseName)
                            bDatabaseMatch = true; // this is the correct node !!
                        // The test is on the value, not on the attribute being called status: once
                        // the name has matched, any later attribute whose value is open in any
                        // case is rewritten as closed.
                        if (!string.IsNullOrEmpty(attr.Value) && attr.Value.ToLower() == "open" && bDatabaseMatch)
                        {
                            bUpdatedNode = true;
                            attr.Value = "closed";
                        }
                    }
                }
                // Without a match the failure is only logged, and the manifest is written back
                // only when something changed.
                if (!bUpdatedNode)
                    oAutoloaderLib.PostMessageToLogFile("Failed to update status for file " + databaseName, "Autoloader.UpdateManifestNodeForDatabaseUpdate", false);
                else
                    xmlDoc.Save(manifestFile);
            }
            catch (Exception exception)
            {
                // The message carries the manifest path and the exception text; processing of the
                // update goes on.
                oAutoloaderLib.PostMessageToLogFile(string.Format("Ignoring non-critical issue updating {0}: {1}", manifestFile, exception.Message), "Autoloader.UpdateManifestNodeForDatabaseUpdate", false);
            }
        }

        /// <summary>
        /// Re-keys a local SQL CE database to the password the server reports and stores that
        /// password in the password file. The status text is shown and the cancel button disabled
        /// before the work, and the finally block re-enables the button whatever happens.
        /// Exceptions from the password lookup or the compaction are not caught here, so they reach
        /// the caller after the finally block runs.
        /// </summary>
        private void ChangeDatabasePassword(string directory, string passwordFileName, string databaseFileName, bool forMainCenterpointDB)
        {
            RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateStatus, string.Format(Strings.UpdatingLocalDatabase, Path.GetFileName(databaseFileName)));
            RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDDisableCancelBtn, null);

            try
            {
                // The new password comes from the server through the shared library; the old one
                // is read from the file at directory\passwordFileName, the path built by joining
                // with a backslash.
                string sNewDBPassword = ZALDETIA.AutoloaderLib.AutoloaderLib.ObtainCenterpointPasswordFromServer(oAutoloaderLib, m_lAutoloaderUpdateRecords, databaseFileName);
                string sOldDBPassword = LocalDatabaseHelper.GetCenterpointLocalDBPasswordFromFile(directory + "\\" + passwordFileName);

                // do the DB change password thing!
                string sError = string.Empty;
                // Compaction with old and new passwords happens only when they differ, so a repeat
                // call with an unchanged password does no database work; sError then stays empty,
                // and that empty message is still posted to the log.
                if (sOldDBPassword != sNewDBPassword)
                    DBFactory.CompactDatabase(DataProviderType.SQLCE, directory + "\\" + databaseFileName, sOldDBPassword, sNewDBPassword, out sError);
                oAutoloaderLib.PostMessageToLogFile(sError, "ChangeDatabasePassword", false);

                // The password file is rewritten after the compaction so it holds the password the
                // database now uses; this happens even when the password did not change.
                oAutoloaderLib.CreateCenterpointDatFile(directory, passwordFileName, sNewDBPassword);
                // Only the main database leads to UpdateDataProviderType being called, with false.
                if (forMainCenterpointDB)
                    oAutoloaderLib.UpdateDataProviderType(false);
            }
            finally
            {
                try { RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDEnableCancelBtn, null); }
                catch { } // swallow this when the app is closed and the control is no longer on the thread.  Can't crash.
            }
        }

        /// <summary>
        /// update the manifest xml file as the database is being updated.  
        /// this is to keep track of the SQL transferred updates.
        /// </summary>
        /// <param name="dbUpdated">the database being updated</param>
        private void UpdateSqlToAccessManifest(string dbUpdated, string manifestFile)
        {
            // Same status-closing walk as UpdateManifestNodeForDatabaseUpdate, but fixed to the
            // SqlToAccess section. Both the attribute name and the open value are compared
            // case-sensitively, so Name or Open will not match here.
            try
            {
                bool bUpdatedNode = false;

                XmlDocument xmlDoc = new XmlDocument();
                xmlDoc.Load(manifestFile);

                XmlNodeList xmlNodeList = xmlDoc.SelectNodes("/AutoloaderManifest/SqlToAccess/Database ");
                foreach (XmlNode node in xmlNodeList)
                {
                    bool bDBName = false;
                    foreach (XmlAttribute attr in node.Attributes)
                    {
                        // As in the other method, the name attribute must come before the open
                        // status in the element, since only attributes after the match are tested.
                        if (attr.Name == "name" && attr.Value == dbUpdated)
                            bDBName = true;
                        if (attr.Value == "open" && bDBName)
                        {
                            bUpdatedNode = true;
                            attr.Value = "closed";
                        }
                    }
                }
                // Saving only after a change leaves the file untouched when dbUpdated has no open
                // entry.
                if (!bUpdatedNode)
                    oAutoloaderLib.PostMessageToLogFile("Failed to update status for file " + dbUpdated, "Autoloader.UpdateSqlToAccessManifest", false);
                else
                    xmlDoc.Save(manifestFile);
            }
            catch (Exception exception)
            {
                oAutoloaderLib.PostMessageToLogFile(string.Format("Ignoring non-critical issue updating {0}: {1}", manifestFile, exception.Message), "Autoloader.UpdateSqlToAccessManifest", false);
            }
        }
        #endregion 
        /// <summary>
        /// Writes a fresh manifest at RootDirectory\manifestFileName that lists every entry of
        /// alFiles as a File element with status open, using the element and attribute names that
        /// ProcessNode's File case reads back. A file with that name is overwritten, and errors are
        /// logged and swallowed.
        /// </summary>
        private void SaveSecondaryManifest(string manifestFileName, FileStructList alFiles)
        {
            try
            {
                // UTF8Encoding(false) writes no byte-order mark; since WriteStartDocument is never
                // called, no XML declaration is written either.
                using (XmlTextWriter writer = new XmlTextWriter(RootDirectory + "\\" + manifestFileName, new UTF8Encoding(false)))
                {
                    writer.Formatting = Formatting.Indented;
                    writer.WriteStartElement("AutoloaderManifest");
                    writer.WriteAttributeString("version", "1.0");
                    writer.WriteStartElement("Files");
                    foreach (FileStruct oFile in alFiles)
                    {
                        // Each File gets only name, status and filesize; other FileStruct fields
                        // such as basepath or chunk data are not written.
                        writer.WriteStartElement("File");
                        writer.WriteAttributeString("name", oFile.FileName);
                        writer.WriteAttributeString("status", "open");
                        writer.WriteAttributeString("filesize", oFile.FileSize.ToString());
                        writer.WriteEndElement();
                    }
                    // The two end calls close Files and then the AutoloaderManifest root, matching
                    // the two start calls above.
                    writer.WriteEndElement();
                    writer.WriteEndElement();
                    writer.Flush();
                }
            }
            catch (Exception exception)
            {
                oAutoloaderLib.PostMessageToLogFile(string.Format("Ignoring non-critical issue updating {0}: {1}", manifestFileName, exception.Message), "Autoloader.SaveSecondaryManifest", false);
            }
        }

        #region Configurator Nodes

        /// <summary>
        /// Returns true as soon as any entry's ConfiguratorID equals the fixed GUID below, and
        /// false for an empty list. The foreach casts every entry to ConfiguratorStruct, so the
        /// ArrayList must hold only that type.
        /// </summary>
        private bool HaveParadigmPlusUpdate(ArrayList configurators)
        {
            foreach (ConfiguratorStruct s in configurators)
            {
                if (s.ConfiguratorID == new Guid("201891C3-47B7-4B32-926F-68FA57E4834F"))
                {
                    return true;
                }
            }

            return false;
        }

        #endregion


        #region manifest methods
        /// <summary>
        /// step through the manifest file nodes
        /// </summary>
        /// <param name="node">current node being inspected</param>
        private void TraverseManifest(XmlNode node)
        {
            // Pre-order depth-first walk: a node is processed before its children, and children in
            // document order, so a flag a parent sets, such as the download type from Files, is
            // already in place when its children are handled.
            if (node != null)
                ProcessNode(node);

            if (node.HasChildNodes)
            {
                // node is reused as the cursor over the children. A return inside ProcessNode only
                // ends that node's own handling, so the children of a section whose status is not
                // open are still visited.
                node = node.FirstChild;
                while (node != null)
                {
                    TraverseManifest(node);
                    node = node.NextSibling;
                }
            }
        }

        /// <summary>
        /// process the xml node, decide if it is an update required 
        /// or just data required for an update
        /// </summary>
        /// <param name="node">current node</param>
        private void ProcessNode(XmlNode node)
        {
            // Only elements are handled; text, comments and other node kinds fall through. Names
            // are matched case-sensitively, and elements with no case here are ignored.
            if (node.NodeType == XmlNodeType.Element)
            {
                string elementName = node.Name;

                switch (elementName)
                {
                    #region Server
                    case "UpdateServer":
                        // InnerXml keeps any markup or entity escapes as raw XML text.
                        UpdateServer = node.InnerXml;
                        break;
                    #endregion

                    #region Configurator
                    case "ConfiguratorID":
                        // new Guid throws FormatException when the text is not a GUID.
                        ConfiguratorID = new Guid(node.InnerText);
                        break;
                    // Both versions are reset to 0 before the attributes are read, so a missing
                    // attribute yields 0 instead of a value left by an earlier Configurator
                    // element. The update flag is not reset: without a status attribute it keeps
                    // its previous value.
                    case "Configurator":

                        // Set and clear local versions
                        localConfiguratorVersion = 0;
                        ConfiguratorVersion = 0;

                        foreach (XmlAttribute attr in node.Attributes)
                        {
                            // Convert.ToInt32 throws FormatException for a non-numeric version.
                            if (attr.Name == "newversion")
                                ConfiguratorVersion = Convert.ToInt32(attr.Value);
                            else if (attr.Name == "currentversion")
                                localConfiguratorVersion = Convert.ToInt32(attr.Value);
                            else if (attr.Name == "status")
                            {
                                // Any status other than exactly open, including Open, clears the
                                // flag.
                                if (attr.Value == "open")
                                    bUpdateConfigurator = true;
                                else
                                    bUpdateConfigurator = false;
                            }
                        }
                        break;
                    #endregion

                    #region Product Knowledge
                    case "ProductKnowledge":
                        // Set and clear local versions
                        ProductKnowledgeVersion = 0;
                        // Versions are reset as for Configurator, and bUpdatePK likewise keeps its
                        // old value when status is missing. Convert.ToBoolean for
                        // UserHasAccessToAllBrands accepts true or false in any case.
                        localPKVersion = 0;

                        foreach (XmlAttribute attr in node.Attributes)
                        {
                            if (attr.Name == "currentversion")
                                localPKVersion = Convert.ToInt32(attr.Value);
                            else if (attr.Name == "newversion")
                                ProductKnowledgeVersion = Convert.ToInt32(attr.Value);
                            else if (attr.Name == "UserHasAccessToAllBrands")
                                oAutoloaderLib.UserHasAccessToAllBrands = Convert.ToBoolean(attr.Value);
                            else if (attr.Name == "status")
                            {
                                if (attr.Value == "open")
                                    bUpdatePK = true;
                                else
                                    bUpdatePK = false;
                            }
                        }
                        break;
                    case "UserBrands":
                        // Collects the ID of each direct UserBrand child; a UserBrand with no ID
                        // adds nothing. When no ID is found, the library's earlier UserBrands stay
                        // as they were.
                        List<int> userBrands = new List<int>();

                        // Parse IDs from nodes.
                        foreach (XmlNode brandNode in node.SelectNodes("UserBrand"))
                            foreach (XmlAttribute attr in brandNode.Attributes)
                                if (attr.Name == "ID")
                                    userBrands.Add(Convert.ToInt32(attr.Value));

                        // Save the user's brands.
                        if(userBrands.Count > 0)
                            oAutoloaderLib.UserBrands = userBrands.ToArray();
                        break;
                    #endregion

                    #region CenterpointDB
                    case "CenterpointDB":
                        // Set the local version return default for db updater's validity; so, when localversion = highversion.
                        m_bDBSchemaUpdaterIsValid = true;

                        // Status is kept in this local, so it affects only the sets of this
                        // element.
                        bool bUpdateCenterpointDB = false;
                        foreach (XmlAttribute attr in node.Attributes)
                        {
                            if (attr.Name == "isvalid")
                            {
                                // isvalid defaults to true when missing; Boolean.Parse throws on
                                // anything other than true or false.
                                m_bDBSchemaUpdaterIsValid = Boolean.Parse(attr.Value);
                            }
                            else if (attr.Name == "status")
                            {
                                bUpdateCenterpointDB = attr.Value == "open" ;
                            }
                            else if (attr.Name == "setzeroversion")
                            {
                                // setzeroversion is read with int.Parse and left unchanged when
                                // the attribute is absent.
                                m_iSetZeroLocalVersion = int.Parse(attr.Value);
                            }
                        }

                        // Process any update sets that may exist for Centerpoint DB
                        m_oCenterpointDatabaseUpdateSets = null;
                        // The set list was cleared just above and stays null when no set
                        // qualifies, so callers see null, not an empty list.
                        foreach (XmlNode setNode in node.ChildNodes)
                        {
                            XmlElement setElement = setNode as XmlElement;
                            // Non-element children such as comments or whitespace are skipped.
                            if (setElement == null) continue;

                            // -1 marks an attribute that the set element does not carry.
                            int highVersion = -1;
                            int localVersion = -1;
                            int setNumber = -1;
                            // parse the nodes of the set
                            foreach (XmlAttribute attr in setElement.Attributes)
                            {
                                if (attr.Name == "localversion")
                                {
                                    localVersion = Convert.ToInt32(attr.Value);
                                }
                                else if (attr.Name == "highversion")
                                {
                                    highVersion = Convert.ToInt32(attr.Value);
                                }
                                else if (attr.Name == "number")
                                {
                                    setNumber = Convert.ToInt32(attr.Value);
                                }
                            }

                            // Determine if any action needs to be done when updating each set.
                            if (bUpdateCenterpointDB || (m_bConvertCenterpointDB && setNumber > 7))
                            {
                                // A set is kept when the section status is open, or when
                                // conversion is requested and its number is above 7. Example:
                                // status closed, conversion open, sets 7 and 8 give a list holding
                                // only set 8; with status open both are kept.
                                VersionsSet set = new VersionsSet();
                                set.HighestCurrentVersion = highVersion;
                                set.LocalCurrentVersion = localVersion;
                                set.SetNumber = setNumber;
                                // The list is created on the first qualifying set.
                                if (m_oCenterpointDatabaseUpdateSets == null)
                                {
                                    m_oCenterpointDatabaseUpdateSets = new VersionsSetList();
                                }
                                m_oCenterpointDatabaseUpdateSets.Add(set);
                            }

                            // because individual sets may have been updated previously, the update may work on a set basis...
                            // previously, this was all or nothing
                            if (bUpdateCenterpointDB)
                            {
                                // IsUpdateCenterpointDB is only set to true here, never cleared,
                                // and only when at least one element child exists; an open
                                // CenterpointDB with no sets leaves it as it was.
                                this.IsUpdateCenterpointDB = true;
                            }
                        }
                        
                        break;
                    #endregion

                    #region PK Vendor Clients DB
                    case "PKVendorClientDBs":
                        // The list is replaced on every PKVendorClientDBs element, and it is empty
                        // rather than null when no vendor is open.
                        m_oPKVendorClientsDBUpdateInformation = new List<PKVendorAutoloaderInformation>();
                        // go through each of the PK Vendor sections
                        foreach (XmlNode pkVendorInformationNode in node.SelectNodes("PKVendorClientDB"))
                        {
                            bool statusOpen = false; // will clear each time through loop
                            string dbBackendName = null;
                            bool deleteDB = false;

                            foreach (XmlAttribute pkVendorInformationNodeAttributes in pkVendorInformationNode.Attributes)
                            {
                                string attributeName = pkVendorInformationNodeAttributes.Name;
                                string attributeValue = pkVendorInformationNodeAttributes.Value;
                                if (attributeName == "backendname")
                                {
                                    dbBackendName = attributeValue;
                                }
                                else if (attributeName == "status")
                                {
                                    statusOpen = attributeValue == "open";
                                }
                                else if (attributeName == "deletelocalclientsdb")
                                {
                                    // Convert.ToBoolean accepts true or false in any case and
                                    // throws on other text.
                                    deleteDB = Convert.ToBoolean(attributeValue);
                                }
                            }

                            // A vendor is recorded only when its status is open and it has a
                            // backendname; closed vendors are left out of the list entirely.
                            if (statusOpen && dbBackendName != null)
                            {
                                PKVendorAutoloaderInformation info = new PKVendorAutoloaderInformation(new PKVendor() { BackendName = dbBackendName });
                                info.DeleteLocalPKVendorClientsDB = deleteDB;
                                info.LocalDBVersionInformation = new VersionsSetList();
                                // Every recorded vendor is flagged as needing an update, whether
                                // it is to be deleted or updated.
                                info.NeedsAnyKindOfUpdate = true;

                                // A vendor marked for deletion keeps an empty set list; its set
                                // children are not read.
                                if (!deleteDB)
                                {
                                    // parse this DB's set info
                                    foreach (XmlNode setNode in pkVendorInformationNode.SelectNodes("set"))
                                    {
                                        // Set attributes may appear in any order, and one that is
                                        // missing leaves that property as the new VersionsSet was
                                        // created.
                                        VersionsSet set = new VersionsSet();

                                        foreach (XmlAttribute setAttr in setNode.Attributes)
                                        {
                                            if (setAttr.Name == "localversion")
                                            {
                                                set.LocalCurrentVersion = Convert.ToInt32(setAttr.Value);
                                            }
                                            else if (setAttr.Name == "highversion")
                                            {
                                                set.HighestCurrentVersion = Convert.ToInt32(setAttr.Value);
                                            }
                                            else if (setAttr.Name == "number")
                                            {
                                                set.SetNumber = Convert.ToInt32(setAttr.Value);
                                            }
                                        }
                                        info.LocalDBVersionInformation.Add(set);
                                    }
                                }
                                m_oPKVendorClientsDBUpdateInformation.Add(info);
                            }

                        }
                        break;
                    #endregion

					#region ConvertCenterpointDB
					case "ConvertCenterpointDB":
					// Must appear before CenterpointDB in the manifest to affect which sets that
					// case keeps, since the walk follows document order. Without a status
					// attribute the flag keeps its previous value.
					foreach (XmlAttribute attr in node.Attributes)
                    {
                        if (attr.Name == "status")
                        {
                            if (attr.Value == "open")
                                m_bConvertCenterpointDB = true;
                            else
                                m_bConvertCenterpointDB = false;
                        }
                    }
                    break;
					#endregion

					#region ChangeCenterpointDBPassword
					case "ChangeCenterpointDBPassword":
					// Same status rule as ConvertCenterpointDB: open sets the flag, any other
					// value clears it, and no status leaves it unchanged.
					foreach (XmlAttribute attr in node.Attributes)
                    {
                        if (attr.Name == "status")
                        {
                            if (attr.Value == "open")
                                m_bChangeCenterpointDBPassword = true;
                            else
                                m_bChangeCenterpointDBPassword = false;
                        }
                    }
                    break;
					#endregion

					#region ReportingDB
					case "ReportingDB":
					// Set and clear local versions
					ReportingDBVersion = 0;
					// Versions and release date are reset first, so DateTime.MinValue means this
					// element gave no releasedate.
					localReportingDBVersion = 0;
					ReportingDBReleaseDate = DateTime.MinValue;

					// releasedate must match the fixed pattern exactly under the invariant
					// culture, or ParseExact throws FormatException.
					foreach (XmlAttribute attr in node.Attributes)
					{
						if (attr.Name == "currentversion")
							localReportingDBVersion = Convert.ToInt32(attr.Value);
						else if (attr.Name == "newversion")
							ReportingDBVersion = Convert.ToInt32(attr.Value);
						else if (attr.Name == "releasedate")
							ReportingDBReleaseDate = DateTime.ParseExact(attr.Value, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
						else if (attr.Name == "status")
						{
							if (attr.Value == "open")
								bUpdateReportingDB = true;
							else
								bUpdateReportingDB = false;
						}
					}

					break;
					#endregion

					#region Configurators
					case "Configurators":
					// The whole Configurators element goes to ProcessConfiguratorsNode, with no
					// status read here.
					ProcessConfiguratorsNode(node);
					break;
					#endregion

					#region DBIntegration
					case "DBIntegration":
					// A DBIntegration element without status keeps the previous flag and is then
					// parsed or skipped on that value.
					foreach (XmlAttribute attr in node.Attributes)
					{
						if (attr.Name == "status")
						{
							if (attr.Value == "open")
								bUpdateDBIntegration = true;
							else
								bUpdateDBIntegration = false;
						}
					}
					// return rather than break skips parsing, but TraverseManifest still walks
					// this element's children afterwards.
					if (!bUpdateDBIntegration) return;

					// arDBIntegration is replaced only when at least one database is open, and
					// alDBIntegrationXml is appended to.
					ProcessDatabaseNode(node, ref arDBIntegration, ref alDBIntegrationXml);
					break;
					#endregion

					#region Branded Databases
					case "BrandedDatabases":
					foreach (XmlAttribute attr in node.Attributes)
					{
						if (attr.Name == "status")
						{
							if (attr.Value == "open")
								bUpdateBrandedDatabases = true;
							else
								bUpdateBrandedDatabases = false;
						}
					}
					if (!bUpdateBrandedDatabases) return;

					// Same handling as DBIntegration, filling BrandedDatabases and appending to
					// BrandedDatabasesXml.
					ProcessDatabaseNode(node, ref BrandedDatabases, ref BrandedDatabasesXml);
					break;
					#endregion

					#region SqlToAccessDatabase
					case "SqlToAccess":

					foreach (XmlAttribute attr in node.Attributes)
					{
						if (attr.Name == "status")
						{
							if (attr.Value == "open")
								bUpdateSqlToAccessDatabases = true;
							else
								bUpdateSqlToAccessDatabases = false;
						}
					}
					if (!bUpdateSqlToAccessDatabases)
						return;

					// Reached only when the SqlToAccess status is open; the parsing itself is in
					// ProcessSqlToAccessNode.
					ProcessSqlToAccessNode(node);
					break;
					#endregion

					#region ZipFiles
					case "ZipFiles":

					foreach (XmlAttribute attr in node.Attributes)
					{
						if (attr.Name == "status")
						{
							if (attr.Value == "open")
								bUpdateZipFiles = true;
							else
								bUpdateZipFiles = false;
						}
					}
					if (!bUpdateZipFiles)
						return;

					// Reached only when the ZipFiles status is open; ProcessZipFileNode replaces
					// the zip download list.
					ProcessZipFileNode(node);
					break;
					#endregion

                    #region CentralizedProductFilterRuleVersionsFiles

                    case "CentralizedProductFilterRuleVersionsFiles":

                        // Parsed with no status check, so every child is read each time this
                        // element appears.
                        ProcessCentralizedFilteringRuleNode(node);
                        break;

                    #endregion

                    #region Zip
                    case "Files":
					// The first zipped attribute decides the download type: a value that does not
					// parse counts as false, and with no zipped attribute DownloadType keeps its
					// earlier value.
					foreach (XmlAttribute attr in node.Attributes)
					{
						if (attr.Name == "zipped")
						{
							bool isZipped = false;
							bool.TryParse(attr.Value, out isZipped);
							if (isZipped)
								alFiles.DownloadType = DownloadType.ChunkedNZipped;
							else
								alFiles.DownloadType = DownloadType.ChunkedNCompressed;
							// This break ends the attribute loop only; the case ends with the
							// break below.
							break;
						}
					}
					break;
					#endregion

					#region File
					case "File":

					// A new FileStruct for each File element, filled from the attributes in
					// whatever order they appear.
					FileStruct file = new FileStruct();
					bool bOpen = false;
					bool bCheckServerFlag = false;

					foreach (XmlAttribute attr in node.Attributes)
					{
						if (attr.Name == "name")
						{
							file.FileName = attr.Value;
							// the check.ontheserver marker is flagged here and not added to the file list
							if (file.FileName.ToLower() == "\\check.ontheserver")
							{
								// The marker is matched ignoring case, and break stops reading
								// attributes, so nothing after name, status included, is seen.
								// Only an open status placed before name gets past the bOpen check
								// below, and even then the marker is kept out of alFiles.
								bCheckServerFlag = true;
								break;
							}
							// continue only moves on to the next attribute.
							continue;
						}
						else if (attr.Name == "basepath")
							file.BasePath = attr.Value;
						else if (attr.Name == "status")
						{
							if (attr.Value == "open")
								bOpen = true;
							else
								bOpen = false;
						}
						else if (attr.Name == "filesize")
							file.FileSize = Int64.Parse(attr.Value);
						else if (attr.Name == "filechunk")
						{
							file.FileChunk = int.Parse(attr.Value);
							// m_nTotalChunks grows as soon as filechunk is read, before status
							// decides whether the file is kept, so closed files add to it too.
							m_nTotalChunks += file.FileChunk;
						}
						else if (attr.Name == "filechunksize")
							file.FileChunkSize = Int64.Parse(attr.Value);
						else if (attr.Name == "version")
							file.Version = attr.Value;
						else if (attr.Name == "zip")
							file.ZipType = (ZipTypes)Int32.Parse(attr.Value);
						else if (attr.Name == "unversioned")
							file.UnversionedFile = Boolean.Parse(attr.Value);
						else if (attr.Name == "fileexistsonlocalmachine")
							file.FileExistsOnLocalMachine = Boolean.Parse(attr.Value);
						// The time value is written in a fixed, culture-independent UTC format.
						else if (attr.Name == "time")
							file.TimeStamp = DateTime.ParseExact(attr.Value, "yyyy-MM-dd HH:mm:ssZ", CultureInfo.InvariantCulture).ToUniversalTime();
					}
					// A closed or status-less file is dropped here, and return ends ProcessNode
					// for this element.
					if (!bOpen)
						return;

					// Only open, non-marker files reach alFiles, in document order.
					if (!bCheckServerFlag)
						alFiles.Add(file);
					else
						bCheckServerFlag = false;

					break;
					#endregion

					#region ApplicationInstalls
					case "Installs":
					foreach (XmlAttribute attr in node.Attributes)
					{
						// Acted on only when status has a value. ApplicationInstalls is recreated
						// and loaded from InnerXml whatever that value is, so closed installs are
						// still parsed, with m_bUpdateApplicationInstalls left false.
						if (attr.Name == "status" && !string.IsNullOrEmpty(attr.Value))
						{
							m_bUpdateApplicationInstalls = attr.Value == "open";
							m_lApplicationInstalls = new ApplicationInstalls();

							// The autoloader XML file contains installs serialized as XML in the InnerText property.
							// Deserialize.
							m_lApplicationInstalls.LoadSerialization(node.InnerXml);
						}
					}
					break;
					#endregion
				}
            }
		}

        /// <summary>
        /// process the database node in the xml tree, determine the 
        /// databases involved and the available xml packages for 
        /// each database
        /// </summary>
        /// <param name="node">current xml node being inspected</param>
        /// <param name="databases">array of database structures that
        ///                         this method populates</param>
        /// <param name="xmlPatches">array list of xml files that holds
        ///                         all the patches for the above 
        ///                         databases</param>
        private void ProcessDatabaseNode(XmlNode node, ref DBStruct[] databases, ref ArrayList xmlPatches)
        {
            // Two passes over the children: the first counts the open databases to size the array,
            // and the second fills it in order through index.
            int index = 0;
            int databaseCount = 0;

            foreach (XmlNode databaseNode in node.ChildNodes)
            {
                foreach (XmlAttribute databaseNodeAttributes in databaseNode.Attributes)
                {
                    // Counting stops at the first status attribute of each database, and the value
                    // must be exactly open.
                    if (databaseNodeAttributes.Name == "status")
                    {
                        if (databaseNodeAttributes.Value != "open")
                            continue;
                        else
                        {
                            databaseCount++;
                            break;
                        }
                    }
                }
            }

            // With no open database the method returns before touching databases or xmlPatches, so
            // the caller's earlier array stays in place.
            if (databaseCount == 0)
                return;

            // databases is passed by ref because this new array replaces the caller's.
            databases = new DBStruct[databaseCount];    // create the number of databases that exist

            foreach (XmlNode databaseNode in node.ChildNodes)
            {
                bool statusOpen = false;
                DBStruct oDBStruct = new DBStruct();
                oDBStruct.alTables = new ArrayList();

                foreach (XmlAttribute databaseNodeAttributes in databaseNode.Attributes)
                {
                    // Attribute names are lowercased so they match in any case; values are kept as
                    // written.
                    string attributeName = databaseNodeAttributes.Name.ToLower();

                    switch (attributeName)
                    {
                        case "name":
                            oDBStruct.DBName = databaseNodeAttributes.Value.ToString();
                            break;
                        case "path":
                            oDBStruct.DBPath = databaseNodeAttributes.Value.ToString();
                            break;
                        case "download":
                            // TryParse leaves DownloadNewDB false when the value does not parse.
                            bool.TryParse(databaseNodeAttributes.Value, out oDBStruct.DownloadNewDB);
                            break;
                        case "version":
                            oDBStruct.DBVersion = databaseNodeAttributes.Value;
                            break;
                        case "manifest":
                            oDBStruct.SupportManifestName = databaseNodeAttributes.Value;
                            break;
                        case "status":
                            // continue here applies to the attribute loop, so a closed status just
                            // moves on to the next attribute with statusOpen still false.
                            if (databaseNodeAttributes.Value != "open")
                                continue;
                            else
                            {
                                statusOpen = true;
                                break;
                            }
						case "forcachepopulation":
							bool.TryParse(databaseNodeAttributes.Value, out oDBStruct.ForCachePopulation);
							break;
                    }
                }

                // A closed database is skipped after its attributes are read: its tables are not
                // parsed and it takes no array slot.
                if (!statusOpen)
                    continue;

                // Each child of a database is a table, and each child of a table is one XML
                // package.
                foreach (XmlNode databaseTableNode in databaseNode.ChildNodes)
                {
                    DBTable oDBTable = new DBTable();
                    oDBTable.alXMLFiles = new ArrayList();

                    foreach (XmlAttribute tableAttribute in databaseTableNode.Attributes)
                    {
                        string attributeName = tableAttribute.Name.ToLower(); ;
                        switch (attributeName)
                        {
                            case "name":
                                oDBTable.TableName = tableAttribute.Value.ToString();
                                break;
                            case "currentversion":
                                oDBTable.CurrentVersion = tableAttribute.Value;
                                break;
                            case "newversion":
                                // TryParse leaves NewVersion at 0 when the value is not an
                                // integer.
                                Int32.TryParse(tableAttribute.Value,out oDBTable.NewVersion);
                                break;
                            case "guid":
                                // new Guid throws FormatException for a malformed guid attribute.
                                oDBTable.GUID = new Guid(tableAttribute.Value.ToString());
                                break;
                        }
                    }

                    foreach (XmlNode tableXmlNode in databaseTableNode.ChildNodes)
                    {
                        // The name must hold at least three backslash-separated parts, since the
                        // third part is read below; a package without a name attribute keeps an
                        // empty name.
                        string packageName = "";

                        foreach (XmlAttribute xmlNodeAttributes in tableXmlNode.Attributes)
                        {
                            if (xmlNodeAttributes.Name.ToLower() == "name")
                            {
                                packageName = xmlNodeAttributes.Value.ToString();
                                break;
                            }
                        }
                        // The full package path is kept on the table as well as in xmlPatches.
                        oDBTable.alXMLFiles.Add(packageName);
                        string filename = "";
                        // Start for autoloader xml packages generated in 5.17.0.x or greater versions
                        string[] splitArray = packageName.Split('\\');
						// Example: x\y\Tbl_5_6_7.xml gives third part Tbl_5_6_7.xml, which splits
						// into four pieces, so filename is Tbl_5_6.xml; x\y\Tbl_5.xml splits into
						// two, so filename stays Tbl_5.xml.
						string[] fileArray = splitArray[2].Split('_');
                        if(fileArray.Length > 3)
                            filename = fileArray[0] + "_" + fileArray[1] + "_" + fileArray[2] + ".xml";
						
                        // End for autoloader xml packages generated in 5.17.0.x or greater versions
                        else
                            filename = splitArray[2];

                        //Save both patches and file names into an Array and send it the DBSchemaUpdater
                        xmlPatches.Add(packageName + '|' + filename);
                    }
                    // Each table is added with all its package names before the next table is
                    // read.
                    oDBStruct.alTables.Add(oDBTable);
                }
                // Open databases fill the array in the order they appear under the node.
                databases[index++] = oDBStruct;
            }
        }

        /// <summary>
        /// Process the zip file node from autoloader node tree.  this
        /// will determin if there are any zip files that need to be
        /// downloaded from the server and updated clientside.
        /// </summary>
        /// <param name="node"></param>
        private void ProcessZipFileNode(XmlNode node)
        {
            // Replaced on each ZipFiles element. Every child must carry name, basepath, filesize,
            // filechunk, version and status, since they are read through the indexer without a
            // null check; fullrelease and allowbrand are optional.
            m_alZipFileDownloads = new List<ZipFileStruct>();

            // step through all the zipfile download node
            foreach (XmlNode zipNode in node.ChildNodes)
            {
                string zipName = zipNode.Attributes["name"].Value;
                ZipFileStruct oZipNode = new ZipFileStruct();
                oZipNode.FileName = zipName;
                oZipNode.BasePath = zipNode.Attributes["basepath"].Value;
                oZipNode.FileSize = long.Parse(zipNode.Attributes["filesize"].Value);
                oZipNode.FileChunk = int.Parse(zipNode.Attributes["filechunk"].Value);
                oZipNode.Version = int.Parse(zipNode.Attributes["version"].Value);
                // fullrelease is read only when present; bool.Parse accepts true or false in any
                // case.
                if (zipNode.Attributes["fullrelease"] != null)
                    oZipNode.FullRelease = bool.Parse(zipNode.Attributes["fullrelease"].Value);

                // Centralized Product Filtering
                oZipNode.Open = zipNode.Attributes["status"].Value == "open";
                // Brand access is granted only when allowbrand is exactly lowercase true; a
                // missing attribute means no access.
                oZipNode.CurrentUserHasAccessToBrand = zipNode.Attributes["allowbrand"] != null && zipNode.Attributes["allowbrand"].Value == "true";

                // Closed entries are kept with Open false, unlike File elements, which are dropped
                // when closed.
                m_alZipFileDownloads.Add(oZipNode);
                // One log line for each zip, giving its name and whether it is open.
                oAutoloaderLib.PostMessageToLogFile("Zip File: " + zipName + " Update: " + (oZipNode.Open ? "true" : "false"), "Autoloader.ProcessZipFileNode", false);
            }
        }

        private void ProcessCentralizedFilteringRuleNode(XmlNode node)
        {
            // Replaced on each CentralizedProductFilterRuleVersionsFiles element. Children need
            // the same attributes as zip entries, minus status, plus brandid; since status is not
            // read, Open stays as the new struct was created, and nothing is logged.
            m_alCentralizedFilteringRuleDownloads = new List<ZipFileStruct>();

            // step through all the zipfile download node
            foreach (XmlNode zipNode in node.ChildNodes)
            {
                ZipFileStruct oZipNode = new ZipFileStruct();
                oZipNode.FileName = zipNode.Attributes["name"].Value;
                oZipNode.BasePath = zipNode.Attributes["basepath"].Value;
                oZipNode.FileSize = long.Parse(zipNode.Attributes["filesize"].Value);
                oZipNode.FileChunk = int.Parse(zipNode.Attributes["filechunk"].Value);
                oZipNode.Version = int.Parse(zipNode.Attributes["version"].Value);

                // Centralized Product Filtering
                oZipNode.CurrentUserHasAccessToBrand = zipNode.Attributes["allowbrand"] != null && zipNode.Attributes["allowbrand"].Value == "true";
                // Both flags are optional and count only when the value is exactly lowercase true.
                oZipNode.AddVersionToBasePath = zipNode.Attributes["addversiontobasepath"] != null && zipNode.Attributes["addversiontobasepath"].Value == "true";
                oZipNode.SkipRuleUpdate = zipNode.Attributes["skipruleupdate"] != null && zipNode.Attributes["skipruleupdate"].Value == "true";
                // brandid is required; int.Parse throws when it is missing or not numeric.
                oZipNode.BrandID = int.Parse(zipNode.Attributes["brandid"].Value);

                m_alCentralizedFilteringRuleDownloads.Add(oZipNode);
            }
        }
        #endregion

	}
}
