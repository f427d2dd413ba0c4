/*
 * Decides which parts of a local installation need updating and, if any do, describes them as an
 * XML manifest string. Its single method first runs a fixed series of checks: Centerpoint schema
 * sets, PK vendor client databases, configurators, Product Knowledge, reporting DB, integration
 * and branded databases, SQL-to-Access, zip files, filtering rules and installs. The results are
 * kept in local flags and lists. Some checks also update the ref parameters DownloadsAvailable,
 * ErrorMessages, FailedSections and cacheValidationErrors, which the caller reads back. Only when
 * at least one check reports work is the XML written into an in-memory ASCII writer, in the same
 * order as the checks. The Centerpoint, vendor DB, configurator and install parts run only when
 * RunningFromService is false.
 */
using System;
using System.Xml;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using System.IO;

using ZALDETIA.Autoloader;
using ZALDETIA.Autoloader.Shared;


namespace ZALDETIA.AutoloaderLib
{
    public partial class AutoloaderLib
    {
        /// <summary>
        /// Returns the manifest text, or an empty string when no check found anything to update.
        /// alChanges is read as a list of FileStruct entries, each becoming a File element. A
        /// non-empty alChanges also counts as a reason to rebuild the vendor client DB sets. The
        /// ref results build up across the checks: DownloadsAvailable can be set to true and is
        /// also read when choosing the PK source, ErrorMessages is appended to, and FailedSections
        /// gets bits OR'ed in. The fields m_bUserHasAccessToAllBrands and m_iUserBrands are reset
        /// and refilled on each call.
        /// </summary>
        public string CreateAutoloaderManifest(string remoteCenterpointManifest, ArrayList alChanges, bool skipAutoloaderUpdater, bool skipPKUpdate, AutoloaderLib oAutoloaderLib, ref bool DownloadsAvailable, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors, ref AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords)
        {
            MemoryStream memStream;
            XmlTextWriter xTextWriter;
            // Stays empty unless the manifest is written. An empty return therefore means no
            // update of any kind was detected.
            string strLocalManifestData = "";
            bool bPKDirFileUpdate = false;
            bool bConfiguratorDirFileUpdate = false;
            bool bCenterpointDBUpdate = false;
            bool bReportingDBUpdate = false;
            bool bChangeCenterpointDBPassword = false;
            bool bDBIntegrationUpdate = false;
            bool bSQLToAccessUpdate = false;
            bool bZipFilesOpen = false;
            bool bBrandedDatabaseUpdate = false;
            bool bCentralizedFilteringRulesUpdate = false;
            string sPKNotesURL = "";
            int iDBVersion = 0;
            int iCurrentConfiguratorVersion = 0;
            int iCurrentPKVersion = 0;
            int iNewPKVersion = 0;
            int iCurrentReportingDBVersion = 0;
            int iPKType = 0;
            bool bFoundVersionFile = false;
            VersionsSetList cpVersionsListToCompare = null;
            // A value of -1 means no schema set numbered 0 was read. It is passed to
            // GetLocalConfigurators and written as the setzeroversion attribute, so readers of the
            // manifest see -1 in that case.
            int setZeroCpVersion = -1;
            VersionsSetList[] pkClientDBsVersions = null;
            bool bCheckForPKClientDBUpdates = false;
            ArrayList alConfiguratorChanges = new ArrayList();
            ArrayList alServerConfigurators = new ArrayList();
            ArrayList alConfiguratorList = new ArrayList();
            bool zippedManifest = false;
            // Conversion takes precedence. The password check only runs when no conversion is
            // pending, so at most one of these two flags is true.
            bool checkForCPDBConversion = CheckForCenterpointDBConversion();
            bool checkForCPDBPasswordChanged = checkForCPDBConversion ? false : CheckForCenterpointDBPasswordChanged();

            bool bReportingDBVersionFound;
            bool bPKVendorsFound;
            string[] pkClientDBs;
            // A single call gives both the newest reporting DB version (iDBVersion, used only when
            // bReportingDBVersionFound is true) and the names of the PK vendor client databases
            // (used only when bPKVendorsFound is true).
            GetMostRecentReportingDBVersionAndPKVendors(out bReportingDBVersionFound, out iDBVersion, out bPKVendorsFound, out pkClientDBs);

            if (RunningFromService == false)
            {
                // Holds the highest schema version of each set as read from the updater XML. The
                // local Centerpoint DB and every vendor client DB are compared against it.
                VersionsSetList cpVersionsList;

                // The file is looked for directly under RootDirectory. When it is missing,
                // bFoundVersionFile stays false and the else branch below forces a schema update
                // instead.
                cpVersionsList = ReadHighestVersionFromDBSchemaUpdaterXML(out bFoundVersionFile, RootDirectory + @"\DBSchemaUpdater.xml");
                setZeroCpVersion = -1;
                if (bFoundVersionFile)
                {
                    // Pairs each set's highest version with the version found in the database at
                    // DatabaseLocation. This gives each set its LocalCurrentVersion and
                    // IsLocalOutOfDate values.
                    cpVersionsListToCompare = GetLocalCenterpointDatabaseSchemaVersions(cpVersionsList, DatabaseLocation);

                    if (cpVersionsListToCompare != null)
                    {
                        // Any single out-of-date set is enough to open the CenterpointDB section.
                        // The loop still runs to the end so that set 0's local version is captured
                        // even when it comes after an out-of-date set.
                        foreach (VersionsSet set in cpVersionsListToCompare)
                        {
                            //find zero version
                            if (set.SetNumber == 0)
                                setZeroCpVersion = set.LocalCurrentVersion;

                            if (set.IsLocalOutOfDate)
                            {
                                oLogUtil.PostMessage("Centerpoint DB schema update detected for set " + set.SetNumber + ". Highest version: " +
                                                                set.HighestCurrentVersion + ", local version was " + set.LocalCurrentVersion,
                                                                "AutoloaderLib.CreateAutoloaderManifest");
                                bCenterpointDBUpdate = true;
                            }
                        }
                    }

                    // check PK Vendor Client DB
                    if (bPKVendorsFound)
                    {
                        // Indexed in step with pkClientDBs. The writer later uses the same index
                        // to pair each version list with its backendname.
                        pkClientDBsVersions = new VersionsSetList[pkClientDBs.Length];

                        for (int i = 0; i < pkClientDBs.Length; i++)
                        {
                            string absolutePath = GetPKVendorClientDBLocation(m_eDataProviderType, pkClientDBs[i]);
                            // The vendor database may be recreated before its versions are read,
                            // so the version read below sees the database as it stands after that
                            // step.
                            CheckAndReCreateVenderDB(absolutePath, cpVersionsList, oAutoloaderLib, ref obtainCenterpointPasswordRecords);

                            // Same comparison as for the main database, but against the vendor
                            // client file at absolutePath.
                            pkClientDBsVersions[i] = GetLocalCenterpointDatabaseSchemaVersions(cpVersionsList, absolutePath, null);

                            //find if one of the sets for this database is out of date
                            foreach (VersionsSet thisSet in pkClientDBsVersions[i])
                            {
                                // The vendor DBs need rebuilding when one of their sets is behind,
                                // or when a conversion, a password change or any file change is
                                // pending. This flag is only set inside a set loop, so a vendor
                                // database with no sets never raises it by itself.
                                if (thisSet.IsLocalOutOfDate)
                                {
                                    oLogUtil.PostMessage(pkClientDBs[i] + " PK Vendor client mdb update detected for set " + thisSet.SetNumber + ". Highest version: " +
                                                         thisSet.HighestCurrentVersion + ", local version was " + thisSet.LocalCurrentVersion,
                                                         "AutoloaderLib.CreateAutoloaderManifest");

                                    // Because this flag is only set here, it can be true only
                                    // after pkClientDBsVersions was built. The writing loop
                                    // further down relies on that.
                                    bCheckForPKClientDBUpdates = true;
                                }
                                else if (checkForCPDBConversion == true || checkForCPDBPasswordChanged == true || alChanges.Count > 0)
                                    bCheckForPKClientDBUpdates = true;
                            }
                        }
                    }
                }
                else
                {
                    //The version file was not found, just go ahead and update the CPDB schema
                    bCenterpointDBUpdate = true;
                }

                // check configurators
                if (skipPKUpdate == false && GetLocalConfigurators(alConfiguratorList, setZeroCpVersion) && GetServerConfigurators(alServerConfigurators, new Guid(UserID)))
                {
                    // Runs only when PK updates aren't skipped and both the local and the server
                    // configurator lists loaded. Thanks to && short-circuiting, the server list is
                    // not fetched at all if the local load fails. Every server configurator is
                    // looked up in the local list by ID.
                    for (int i = 0; i < alServerConfigurators.Count; i++)
                    {
                        bool bFound = false;
                        // Each server entry ends up either matched and classified, or added as
                        // New. Local configurators that the server does not list are never
                        // reported.
                        ConfiguratorStruct serverConfigurator = (ConfiguratorStruct)alServerConfigurators[i];

                        for (int j = 0; j < alConfiguratorList.Count; j++)
                        {
                            ConfiguratorStruct localConfigurator = (ConfiguratorStruct)alConfiguratorList[j];

                            // Matching is by ConfiguratorID alone. Names are compared afterwards,
                            // only to decide the action.
                            if (localConfigurator.ConfiguratorID == serverConfigurator.ConfiguratorID)
                            {
                                bFound = true;
                                ConfiguratorStruct changedConfigurator = new ConfiguratorStruct();

                                // A name difference outranks a version difference. If the
                                // secondary name differs and the version is also newer, the action
                                // is still Edit. Trim makes leading or trailing spaces irrelevant
                                // to the comparison.
                                if (localConfigurator.ConfiguratorName.Trim() != serverConfigurator.ConfiguratorName.Trim() ||
                                    localConfigurator.SecondaryConfiguratorName.Trim() != serverConfigurator.SecondaryConfiguratorName.Trim() ||
                                    localConfigurator.SecondaryClassName.Trim() != serverConfigurator.SecondaryClassName.Trim())
                                {
                                    changedConfigurator.Action = ConfiguratorAction.Edit;
                                }
                                else if (localConfigurator.ConfiguratorVersion < serverConfigurator.ConfiguratorNewVersion || localConfigurator.PKVersion < serverConfigurator.PKNewVersion)
                                {
                                    changedConfigurator.Action = ConfiguratorAction.UpdateVersion;
                                }
                                else
                                {
                                    changedConfigurator.Action = ConfiguratorAction.None;
                                }

                                // Current versions are taken from the local entry and new versions
                                // from the server entry. The Version and PKVersion elements
                                // compare exactly these pairs when setting their status.
                                changedConfigurator.ConfiguratorID = serverConfigurator.ConfiguratorID;
                                changedConfigurator.ConfiguratorName = serverConfigurator.ConfiguratorName;
                                changedConfigurator.ConfiguratorVersion = localConfigurator.ConfiguratorVersion;
                                changedConfigurator.ConfiguratorNewVersion = serverConfigurator.ConfiguratorNewVersion;
                                changedConfigurator.ConfiguratorVersionID = serverConfigurator.ConfiguratorVersionID;
                                changedConfigurator.PKVersion = localConfigurator.PKVersion;
                                changedConfigurator.PKNewVersion = serverConfigurator.PKNewVersion;
                                changedConfigurator.WorkingPath = serverConfigurator.WorkingPath;
                                changedConfigurator.SecondaryConfiguratorName = serverConfigurator.SecondaryConfiguratorName;
                                changedConfigurator.SecondaryClassName = serverConfigurator.SecondaryClassName;

                                // Entries whose action is None are dropped, so only real changes
                                // reach the Configurators element.
                                if (changedConfigurator.Action != ConfiguratorAction.None)
                                {
                                    alConfiguratorChanges.Add(changedConfigurator);
                                }
                                // Stops at the first local entry with this ID. Any further local
                                // entries sharing the ID are not examined.
                                break;
                            }
                        }

                        // A server configurator missing locally is added as New. Its current
                        // versions are 0, so any new version above 0 later gives an open status.
                        if (!bFound)
                        {
                            ConfiguratorStruct newConfigurator = new ConfiguratorStruct();
                            newConfigurator.Action = ConfiguratorAction.New;
                            newConfigurator.ConfiguratorID = serverConfigurator.ConfiguratorID;
                            newConfigurator.ConfiguratorName = serverConfigurator.ConfiguratorName;
                            newConfigurator.ConfiguratorVersion = 0;
                            newConfigurator.ConfiguratorVersionID = serverConfigurator.ConfiguratorVersionID;
                            newConfigurator.ConfiguratorNewVersion = serverConfigurator.ConfiguratorNewVersion;
                            newConfigurator.PKVersion = 0;
                            newConfigurator.PKNewVersion = serverConfigurator.PKNewVersion;
                            newConfigurator.WorkingPath = serverConfigurator.WorkingPath;
                            newConfigurator.SecondaryConfiguratorName = serverConfigurator.SecondaryConfiguratorName;
                            newConfigurator.SecondaryClassName = serverConfigurator.SecondaryClassName;
                            alConfiguratorChanges.Add(newConfigurator);
                        }
                    }
                }
            }

            // check Product Knowledge
            m_bUserHasAccessToAllBrands = false;
            // Both brand fields are cleared before the lookup, so a failed lookup leaves no brand
            // data from an earlier call in the manifest.
            m_iUserBrands = null;
            // Fills iPKType, the notes URL, the newest PK version and the user's brand access.
            // When the lookup fails, the configurator and PK versions stay 0 and the PK section
            // stays closed.
            if (GetMostRecentConfiguratorPKInformation(ref iPKType, ref sPKNotesURL, ref iNewPKVersion, ref m_bUserHasAccessToAllBrands, ref m_iUserBrands, ConfiguratorID, new Guid(UserID)))
            {
                // Read only after a successful lookup. Otherwise they stay 0 in the Configurator
                // and ProductKnowledge attributes.
                iCurrentConfiguratorVersion = GetCurrentConfiguratorVer();
                iCurrentPKVersion = GetCurrentPKVer();

                // check configurator
                if (iCurrentConfiguratorVersion < iPKType && RunningFromService == false)
                {
                    // iPKType serves as the newest configurator version here, and the Configurator
                    // element writes it as newversion. A service run never opens this section.
                    oLogUtil.PostMessage("New configurator detected; new version: " + iPKType.ToString() + ", old version: " + iCurrentConfiguratorVersion.ToString(), "AutoloaderLib.CreateAutoloaderManifest");
                    bConfiguratorDirFileUpdate = true;
                }

                if (skipPKUpdate == false)
                {//Begin branch PK update not skipped
                    Boolean bCheckForPKUpdate;
                    Boolean bUpdateUsingPKFromServer;

                    // An update is needed when the local PK is behind. For example, current 5 and
                    // new 6 gives true, while current 7 and new 6 gives false and nothing further
                    // is checked.
                    bCheckForPKUpdate = iCurrentPKVersion < iNewPKVersion;
                    //If the version numbers are the same, check if PK is complete locally.
                    //Continue if PK isn't complete locally, in which case the PK update didn't fully succeed before.
                    if (!bCheckForPKUpdate && iCurrentPKVersion == iNewPKVersion)
                    {
                        BrandVersionList dummy1;
                        // With equal versions, a locally incomplete PK still counts as needing an
                        // update, so an earlier interrupted PK update is retried. The brand
                        // version list from IsPKExist is not used.
                        bCheckForPKUpdate =
                            !IsPKExist(sPKNotesURL,
                                  iNewPKVersion,
                                  GetLocalBrandVersions(GetConfiguratorType(ConfiguratorID), iNewPKVersion),
                                  out dummy1,
                                  null);
                    }

                    // Serve PK from the server cache when the role is full cache population.
                    // Otherwise do so only when an update is needed, cache checks are allowed, and
                    // the run is a service run, has no downloads available yet, or the role is
                    // cache-only.
                    bUpdateUsingPKFromServer = (
                        m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache ||
                        (
                            bCheckForPKUpdate == true &&
                            //...and we are allowed to check cache
                            SkipManifestCacheCheck == false &&
                            (
                                RunningFromService ||
                                DownloadsAvailable == false ||
                                m_oCacheRole == CacheRoles.UpdateFromCacheOnly
                            )
                        )
                    );
                    // Reset here so that only the branches below decide whether the PK section
                    // opens.
                    bPKDirFileUpdate = false;

                    if (bUpdateUsingPKFromServer)
                    {
                        // The block runs only when the cache check returns false. The fifth
                        // argument asks for full cache population only under the full-cache role.
                        if (!CheckCacheForPkDataNew(
                            iNewPKVersion,
                            iPKType,
                            sPKNotesURL,
                            new Guid(this.UserID),
                            m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache,
                            -1,
                            ref cacheValidationErrors))
                        {
                            // On a client run a needed PK update marks downloads as available,
                            // which the caller sees through the ref parameter.
                            if (RunningFromService == false)
                            {
                                if (bCheckForPKUpdate == true)
                                {
                                    DownloadsAvailable = true;
                                }
                            }

                            // The full-cache role opens the PK section whenever the cache check
                            // fails. A service run opens it only when the PK is actually behind or
                            // incomplete.
                            if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache || (RunningFromService == true && bCheckForPKUpdate == true))
                            {
                                bPKDirFileUpdate = true;
                            }

                            // In cache-only mode a missing PK cannot be fetched, so it is recorded
                            // as a failure. For iNewPKVersion 7 the line appended is the PKFiles
                            // section number, then ":pk7", then a newline.
                            if (m_oCacheRole == CacheRoles.UpdateFromCacheOnly)
                            {
                                if (bCheckForPKUpdate == true)
                                {
                                    // PK file chunks not in the cache, add to errors found
                                    ErrorMessages += ((int)AutoloaderSectionsThatCanFail.PKFiles).ToString() + ":pk" + iNewPKVersion + '\n';
                                    FailedSections |= AutoloaderSectionsThatCanFail.PKFiles;
                                }
                            }
                        }
                    }

                    // On a client run a needed update always opens the PK section, whatever the
                    // cache check above returned.
                    if (RunningFromService == false)
                    {
                        if (bCheckForPKUpdate == true)
                        {
                            bPKDirFileUpdate = true;
                        }
                    }
                }//end branch PK not skipped
            }

            // Only checked when an installed reporting DB version was found. Otherwise the
            // ReportingDB element shows the version as currentversion 0 and status closed.
            if (bReportingDBVersionFound)
            {
                bReportingDBUpdate = CheckForReportingDatabaseUpdate(iDBVersion, ref iCurrentReportingDBVersion, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors);
            }

            List<DBStruct> dbList = null;
            // The first pass runs without the cache-population flag. dbList is passed by ref, so
            // the Database elements written later come from whatever the calls leave in it.
            bDBIntegrationUpdate = CheckDatabaseUpdate(ref dbList, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, false, ref cacheValidationErrors);
            if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache)
            {
                // The full-cache role makes a second pass with the cache-population flag set. The
                // |= keeps the section open if either pass found work.
                bDBIntegrationUpdate |= CheckDatabaseUpdate(ref dbList, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, true, ref cacheValidationErrors);
            }

            List<DBStruct> brandedDBList = null;
            // Same two-pass pattern as the integration check, with the result kept in its own list
            // for the BrandedDatabases element.
            bBrandedDatabaseUpdate = CheckBrandedDatabaseUpdate(ref brandedDBList, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, false, ref cacheValidationErrors);
            if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache)
            {
                bBrandedDatabaseUpdate |= CheckBrandedDatabaseUpdate(ref brandedDBList, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, true, ref cacheValidationErrors);
            }

            List<DBStruct> sqlToAccessDBList = null;
            // A single pass only, with no cache-population variant.
            bSQLToAccessUpdate = CheckSQLToAccessUpdate(ref sqlToAccessDBList, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors);

            //check for zip files
            List<ZipFileStruct> zipFiles = null;
            // zipFiles is filled by this call and written out later as ZipFile entries.
            bZipFilesOpen = CheckForZipFileUpdate(ref zipFiles, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors);

            List<ZipFileStruct> zipCPRuleVersionFiles;
            // Always assigns the rule file list through its out parameter. The list gets its own
            // element only when it is non-empty.
            bCentralizedFilteringRulesUpdate = CheckForCentralizedFilteringRulesUpdate(out zipCPRuleVersionFiles, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors);

            //check for installs
            ApplicationInstalls installHistory = null;
            bool bApplicationInstalls = false;
            // Install history is only checked on client runs. On service runs installHistory stays
            // null and the Installs element is written empty and closed.
            if (RunningFromService == false)
                bApplicationInstalls = CheckApplicationInstalls(ref installHistory);

            // The manifest is written only if at least one of these conditions holds. Otherwise
            // strLocalManifestData stays empty and is returned as is.
            if (alChanges.Count > 0 || bDBIntegrationUpdate == true || bSQLToAccessUpdate == true || bConfiguratorDirFileUpdate == true ||
                bPKDirFileUpdate == true || bCenterpointDBUpdate == true || bReportingDBUpdate == true || alConfiguratorChanges.Count > 0 ||
                bChangeCenterpointDBPassword == true || bZipFilesOpen == true || bBrandedDatabaseUpdate == true ||
                bApplicationInstalls == true || bCheckForPKClientDBUpdates || checkForCPDBConversion || checkForCPDBPasswordChanged ||
                bCentralizedFilteringRulesUpdate)
            {
                // Beginning of manifest creation
                memStream = new MemoryStream();
                // The writer and the final decode both use ASCII encoding. WriteStartDocument is
                // never called, so the output begins directly with the AutoloaderManifest element
                // and has no XML declaration.
                xTextWriter = new XmlTextWriter(memStream, System.Text.Encoding.ASCII);
                xTextWriter.Formatting = System.Xml.Formatting.Indented;

                xTextWriter.WriteStartElement("AutoloaderManifest");
                xTextWriter.WriteElementString("SkipAutoloaderNextLogin", false.ToString());
                // DateTime.Now.ToString() follows the current culture, so the date format depends
                // on the machine's settings.
                xTextWriter.WriteElementString("DateCreated", DateTime.Now.ToString());
                xTextWriter.WriteElementString("RootDirectory", RootDirectory);
                xTextWriter.WriteElementString("UpdateServer", this.UpdateServer);
                xTextWriter.WriteElementString("ConfiguratorID", ConfiguratorID.ToString());

                // The element exists only when backups are enabled, so inside this branch the
                // value written is always "true".
                if (m_bIsBackupCreateEnabled)
                {
                    xTextWriter.WriteStartElement("CreateClientBackup");
                    xTextWriter.WriteValue(m_bIsBackupCreateEnabled ? "true" : "false");
                    xTextWriter.WriteEndElement();
                }

                // configurator
                xTextWriter.WriteStartElement("Configurator");
                // newversion holds iPKType, which is the value compared against the current
                // configurator version earlier.
                xTextWriter.WriteAttributeString("newversion", iPKType.ToString());
                xTextWriter.WriteAttributeString("currentversion", iCurrentConfiguratorVersion.ToString());

                // Open only when a client run found a newer configurator.
                if (bConfiguratorDirFileUpdate)
                    xTextWriter.WriteAttributeString("status", "open");
                else
                    xTextWriter.WriteAttributeString("status", "closed");

                xTextWriter.WriteEndElement();

                // PK
                xTextWriter.WriteStartElement("ProductKnowledge");
                // Both versions stay 0 when the PK lookup failed.
                xTextWriter.WriteAttributeString("newversion", iNewPKVersion.ToString());
                xTextWriter.WriteAttributeString("currentversion", iCurrentPKVersion.ToString());
                // bool.ToString() writes "True" or "False" here, capitalised, unlike the
                // lowercased attributes in the zip sections.
                xTextWriter.WriteAttributeString("UserHasAccessToAllBrands", m_bUserHasAccessToAllBrands.ToString());

                if (bPKDirFileUpdate)
                    xTextWriter.WriteAttributeString("status", "open");
                else
                    xTextWriter.WriteAttributeString("status", "closed");

                // UserBrands is omitted when the user has no brand list or an empty one.
                if (m_iUserBrands != null && m_iUserBrands.Length > 0)
                {
                    xTextWriter.WriteStartElement("UserBrands");
                    foreach (int i in m_iUserBrands)
                    {
                        xTextWriter.WriteStartElement("UserBrand");
                        xTextWriter.WriteAttributeString("ID", i.ToString());
                        xTextWriter.WriteEndElement();
                    }
                    xTextWriter.WriteEndElement();
                }

                xTextWriter.WriteEndElement();

                // Service runs skip this element entirely, matching the skipped schema checks.
                if (RunningFromService == false)
                {
                    // centerpointdb
                    xTextWriter.WriteStartElement("CenterpointDB");
                    // isvalid shows whether the schema version file was found. When it was not,
                    // the status is still open because that case forces an update.
                    xTextWriter.WriteAttributeString("status", bCenterpointDBUpdate ? "open" : "closed");
                    xTextWriter.WriteAttributeString("isvalid", bFoundVersionFile.ToString());
                    xTextWriter.WriteAttributeString("setzeroversion", setZeroCpVersion.ToString());

                    // Only out-of-date sets are listed. Each set element gives the local and the
                    // highest version.
                    if (cpVersionsListToCompare != null)
                    {
                        foreach (VersionsSet set in cpVersionsListToCompare)
                        {
                            if (set.IsLocalOutOfDate)
                            {
                                xTextWriter.WriteStartElement("set");
                                xTextWriter.WriteAttributeString("number", set.SetNumber.ToString());
                                xTextWriter.WriteAttributeString("localversion", set.LocalCurrentVersion.ToString());
                                xTextWriter.WriteAttributeString("highversion", set.HighestCurrentVersion.ToString());
                                xTextWriter.WriteEndElement();
                            }
                        }
                    }

                    xTextWriter.WriteEndElement();
                }

                // PK vendor mdb
                if (RunningFromService == false)
                {
                    // The element is written when a vendor DB needs work, or when a conversion,
                    // password change or file change is pending and at least one vendor DB was
                    // read. In both cases pkClientDBsVersions is non-null, as required by the
                    // loop.
                    if (bCheckForPKClientDBUpdates == true ||
                        ((checkForCPDBPasswordChanged == true || checkForCPDBConversion == true || alChanges.Count > 0)
                        && pkClientDBsVersions != null && pkClientDBsVersions.Length > 0))
                    {
                        xTextWriter.WriteStartElement("PKVendorClientDBs");

                        // One PKVendorClientDB element is written per vendor database, in the same
                        // order as pkClientDBs.
                        for (int vendorDb = 0; vendorDb < pkClientDBsVersions.Length; vendorDb++)
                        {
                            //so if any table in a client db is outofdate it adds all version sets for that client db
                            bool allOutOfDate = false;

                            // A conversion, password change or any file change opens every vendor
                            // database, whatever its set versions are.
                            if (checkForCPDBPasswordChanged == true || checkForCPDBConversion == true || alChanges.Count > 0)
                            {
                                allOutOfDate = true;
                            }
                            else
                            {
                                //find if one of the sets for this database is out of date
                                foreach (VersionsSet thisSet in pkClientDBsVersions[vendorDb])
                                {
                                    if (thisSet.IsLocalOutOfDate)
                                    {
                                        allOutOfDate = true;
                                        break;
                                    }
                                }
                            }

                            xTextWriter.WriteStartElement("PKVendorClientDB");
                            xTextWriter.WriteAttributeString("status", allOutOfDate ? "open" : "closed");
                            xTextWriter.WriteAttributeString("backendname", pkClientDBs[vendorDb]);

                            foreach (VersionsSet set in pkClientDBsVersions[vendorDb])
                            {
                                // During a conversion every set is listed. A password change or
                                // file change opens the database but lists only the sets that are
                                // out of date, so the element can be open with no set children.
                                if (set.IsLocalOutOfDate || checkForCPDBConversion == true)
                                {
                                    xTextWriter.WriteStartElement("set");
                                    xTextWriter.WriteAttributeString("number", set.SetNumber.ToString());
                                    xTextWriter.WriteAttributeString("localversion", set.LocalCurrentVersion.ToString());
                                    xTextWriter.WriteAttributeString("highversion", set.HighestCurrentVersion.ToString());
                                    xTextWriter.WriteEndElement();
                                }
                            }

                            xTextWriter.WriteEndElement();
                        }

                        xTextWriter.WriteEndElement();
                    }
                }

                // reporting db
                xTextWriter.WriteStartElement("ReportingDB");
                // newversion is iDBVersion, which is 0 when no reporting DB version was found.
                xTextWriter.WriteAttributeString("newversion", iDBVersion.ToString());
                xTextWriter.WriteAttributeString("currentversion", iCurrentReportingDBVersion.ToString());

                if (bReportingDBUpdate)
                    xTextWriter.WriteAttributeString("status", "open");
                else
                    xTextWriter.WriteAttributeString("status", "closed");

                xTextWriter.WriteEndElement();

                // Mirrors checkForCPDBConversion. This flag alone is enough to trigger writing the
                // manifest.
                xTextWriter.WriteStartElement("ConvertCenterpointDB");
                if (checkForCPDBConversion == true)
                {
                    xTextWriter.WriteAttributeString("status", "open");
                }
                else
                {
                    xTextWriter.WriteAttributeString("status", "closed");
                }
                xTextWriter.WriteEndElement();

                // Mirrors checkForCPDBPasswordChanged, which can only be true when no conversion
                // is pending.
                xTextWriter.WriteStartElement("ChangeCenterpointDBPassword");
                if (checkForCPDBPasswordChanged == true)
                {
                    xTextWriter.WriteAttributeString("status", "open");
                }
                else
                {
                    xTextWriter.WriteAttributeString("status", "closed");
                }
                xTextWriter.WriteEndElement();

                // configurators
                if (RunningFromService == false)
                {
                    // Written on every client run, with no children when there are no configurator
                    // changes.
                    xTextWriter.WriteStartElement("Configurators");
                    if (alConfiguratorChanges != null)
                    {
                        if (alConfiguratorChanges.Count > 0)
                        {
                            for (int i = 0; i < alConfiguratorChanges.Count; i++)
                            {
                                ConfiguratorStruct configStruct = (ConfiguratorStruct)alConfiguratorChanges[i];

                                xTextWriter.WriteStartElement("ConfiguratorType");
                                xTextWriter.WriteAttributeString("id", configStruct.ConfiguratorID.ToString());
                                xTextWriter.WriteAttributeString("name", configStruct.ConfiguratorName);
                                // The action is written by enum name, such as New, Edit or
                                // UpdateVersion.
                                xTextWriter.WriteAttributeString("action", configStruct.Action.ToString());
                                xTextWriter.WriteAttributeString("secondaryconfiguratorname", configStruct.SecondaryConfiguratorName);
                                xTextWriter.WriteAttributeString("secondaryclassname", configStruct.SecondaryClassName);

                                xTextWriter.WriteStartElement("Version");
                                xTextWriter.WriteAttributeString("currentversion", configStruct.ConfiguratorVersion.ToString());
                                xTextWriter.WriteAttributeString("newversion", configStruct.ConfiguratorNewVersion.ToString());
                                xTextWriter.WriteAttributeString("workingpath", configStruct.WorkingPath);
                                // The status comes from comparing the numbers, not from the
                                // action. An Edit with equal versions writes closed here, while a
                                // New entry with a new version above 0 writes open.
                                if (configStruct.ConfiguratorVersion < configStruct.ConfiguratorNewVersion)
                                {
                                    xTextWriter.WriteAttributeString("status", "open");
                                }
                                else
                                {
                                    xTextWriter.WriteAttributeString("status", "closed");
                                }
                                xTextWriter.WriteEndElement();

                                xTextWriter.WriteStartElement("PKVersion");
                                xTextWriter.WriteAttributeString("currentversion", configStruct.PKVersion.ToString());
                                xTextWriter.WriteAttributeString("newversion", configStruct.PKNewVersion.ToString());
                                // Judged on its own, so a configurator can have its Version closed
                                // and its PKVersion open.
                                if (configStruct.PKVersion < configStruct.PKNewVersion)
                                {
                                    xTextWriter.WriteAttributeString("status", "open");
                                }
                                else
                                {
                                    xTextWriter.WriteAttributeString("status", "closed");
                                }
                                xTextWriter.WriteEndElement();

                                xTextWriter.WriteEndElement();
                            }
                        }
                    }
                    xTextWriter.WriteEndElement();
                }

                // integration mdb
                xTextWriter.WriteStartElement("DBIntegration");
                // The section status comes from the check results. Each listed Database is always
                // written as open.
                if (bDBIntegrationUpdate)
                    xTextWriter.WriteAttributeString("status", "open");
                else
                    xTextWriter.WriteAttributeString("status", "closed");

                if (dbList != null)
                {
                    foreach (DBStruct db in dbList)
                    {
                        xTextWriter.WriteStartElement("Database");
                        xTextWriter.WriteAttributeString("name", db.DBName);
                        xTextWriter.WriteAttributeString("status", "open");
                        xTextWriter.WriteAttributeString("path", db.DBPath);
                        // download is written as "True" or "False" and decides below which tables
                        // appear.
                        xTextWriter.WriteAttributeString("download", db.DownloadNewDB.ToString());
                        xTextWriter.WriteAttributeString("version", db.DBVersion.ToString());
                        // The manifest attribute is left out when the database has no support
                        // manifest name.
                        if (!string.IsNullOrEmpty(db.SupportManifestName))
                        {
                            xTextWriter.WriteAttributeString("manifest", db.SupportManifestName);
                        }
                        xTextWriter.WriteAttributeString("forcachepopulation", db.ForCachePopulation.ToString());

                        foreach (DBTable table in db.alTables)
                        {
                            // If a whole new database is downloaded, only tables carrying a GUID
                            // are listed. Otherwise every table is listed. For example, with
                            // download True, a table with Guid.Empty is skipped.
                            if (table.GUID != Guid.Empty || db.DownloadNewDB == false)
                            {
                                xTextWriter.WriteStartElement("Table");
                                xTextWriter.WriteAttributeString("name", table.TableName);
                                xTextWriter.WriteAttributeString("currentversion", table.CurrentVersion.ToString());
                                xTextWriter.WriteAttributeString("newversion", table.NewVersion.ToString());
                                // The GUID attribute is written only for a non-empty GUID, which
                                // can happen when download is False.
                                if (table.GUID != Guid.Empty)
                                {
                                    xTextWriter.WriteAttributeString("GUID", table.GUID.ToString());
                                }

                                // Each table lists its XML files as XMLFile children, by name
                                // only.
                                foreach (string xmlFile in table.alXMLFiles)
                                {
                                    xTextWriter.WriteStartElement("XMLFile");
                                    xTextWriter.WriteAttributeString("name", xmlFile);
                                    xTextWriter.WriteEndElement(); // end of XMLFile element
                                }

                                xTextWriter.WriteEndElement(); // end of Table element
                            }
                        }

                        xTextWriter.WriteEndElement(); // end of Database element
                    }
                }

                xTextWriter.WriteEndElement(); // end of DBIntegration element

                // branded dbs
                xTextWriter.WriteStartElement("BrandedDatabases");
                // Same layout as DBIntegration, filled from the branded database check.
                if (bBrandedDatabaseUpdate)
                    xTextWriter.WriteAttributeString("status", "open");
                else
                    xTextWriter.WriteAttributeString("status", "closed");

                if (brandedDBList != null)
                {
                    foreach (DBStruct db in brandedDBList)
                    {
                        xTextWriter.WriteStartElement("Database");
                        xTextWriter.WriteAttributeString("name", db.DBName);
                        xTextWriter.WriteAttributeString("status", "open");
                        xTextWriter.WriteAttributeString("path", db.DBPath);
                        xTextWriter.WriteAttributeString("download", db.DownloadNewDB.ToString());
                        xTextWriter.WriteAttributeString("version", db.DBVersion.ToString());
                        if (!string.IsNullOrEmpty(db.SupportManifestName))
                        {
                            xTextWriter.WriteAttributeString("manifest", db.SupportManifestName);
                        }
                        xTextWriter.WriteAttributeString("forcachepopulation", db.ForCachePopulation.ToString());

                        foreach (DBTable table in db.alTables)
                        {
                            // Same table filter as in the integration section: with a whole new
                            // download, only tables with a GUID are listed.
                            if (table.GUID != Guid.Empty || db.DownloadNewDB == false)
                            {
                                xTextWriter.WriteStartElement("Table");
                                xTextWriter.WriteAttributeString("name", table.TableName);
                                xTextWriter.WriteAttributeString("currentversion", table.CurrentVersion.ToString());
                                xTextWriter.WriteAttributeString("newversion", table.NewVersion.ToString());
                                if (table.GUID != Guid.Empty)
                                {
                                    xTextWriter.WriteAttributeString("GUID", table.GUID.ToString());
                                }

                                foreach (string xmlFile in table.alXMLFiles)
                                {
                                    xTextWriter.WriteStartElement("XMLFile");
                                    xTextWriter.WriteAttributeString("name", xmlFile);
                                    xTextWriter.WriteEndElement(); // end of XMLFile element
                                }

                                xTextWriter.WriteEndElement(); // end of Table element
                            }
                        }

                        xTextWriter.WriteEndElement(); // end of Database element
                    }
                }

                xTextWriter.WriteEndElement(); // end of BrandedDatabase element

                // ZipFiles
                xTextWriter.WriteStartElement("ZipFiles");
                // The section status and each ZipFile's status are separate. Each file carries its
                // own Open flag.
                if (bZipFilesOpen == true)
                    xTextWriter.WriteAttributeString("status", "open");
                else
                    xTextWriter.WriteAttributeString("status", "closed");

                // Every entry produced by the zip check is written, including closed ones.
                foreach (ZipFileStruct zipFile in zipFiles)
                {
                    xTextWriter.WriteStartElement("ZipFile");
                    xTextWriter.WriteAttributeString("name", zipFile.FileName);
                    xTextWriter.WriteAttributeString("basepath", zipFile.BasePath);
                    xTextWriter.WriteAttributeString("status", zipFile.Open ? "open" : "closed");
                    xTextWriter.WriteAttributeString("filesize", zipFile.FileSize.ToString());
                    xTextWriter.WriteAttributeString("filechunk", zipFile.FileChunk.ToString());
                    xTextWriter.WriteAttributeString("version", zipFile.Version.ToString());
                    xTextWriter.WriteAttributeString("fullrelease", zipFile.FullRelease.ToString());
                    // Lowercased so the value is "true" or "false", unlike bool.ToString()'s
                    // "True" or "False".
                    xTextWriter.WriteAttributeString("allowbrand", zipFile.CurrentUserHasAccessToBrand.ToString().ToLower());

                    xTextWriter.WriteEndElement(); // end of ZipFile element
                }

                xTextWriter.WriteEndElement(); // end of ZipFiles element

                // The whole element is left out when no rule version files were returned.
                if (zipCPRuleVersionFiles != null && zipCPRuleVersionFiles.Count > 0)
                {
                    xTextWriter.WriteStartElement("CentralizedProductFilterRuleVersionsFiles");

                    foreach (ZipFileStruct zipCPRuleVersionFile in zipCPRuleVersionFiles)
                    {
                        xTextWriter.WriteStartElement("CentralizedProductFilterRuleVersionsFile");
                        xTextWriter.WriteAttributeString("name", zipCPRuleVersionFile.FileName);
                        xTextWriter.WriteAttributeString("basepath", zipCPRuleVersionFile.BasePath);
                        xTextWriter.WriteAttributeString("filesize", zipCPRuleVersionFile.FileSize.ToString());
                        xTextWriter.WriteAttributeString("filechunk", zipCPRuleVersionFile.FileChunk.ToString());
                        xTextWriter.WriteAttributeString("version", zipCPRuleVersionFile.Version.ToString());
                        xTextWriter.WriteAttributeString("brandid", zipCPRuleVersionFile.BrandID.ToString());
                        xTextWriter.WriteAttributeString("allowbrand", zipCPRuleVersionFile.CurrentUserHasAccessToBrand.ToString().ToLower());
                        // The three boolean attributes are lowercased, as for allowbrand in the
                        // ZipFiles section.
                        xTextWriter.WriteAttributeString("addversiontobasepath", zipCPRuleVersionFile.AddVersionToBasePath.ToString().ToLower());
                        xTextWriter.WriteAttributeString("skipruleupdate", zipCPRuleVersionFile.SkipRuleUpdate.ToString().ToLower());

                        xTextWriter.WriteEndElement(); // end of ZipFile element
                    }

                    xTextWriter.WriteEndElement(); // end of ZipFiles element
                }

                //SQLToAccess
                xTextWriter.WriteStartElement("SqlToAccess");
                // Database entries follow the integration layout. In addition they carry
                // table-level data and filter attributes.
                if (bSQLToAccessUpdate == true)
                    xTextWriter.WriteAttributeString("status", "open");
                else
                    xTextWriter.WriteAttributeString("status", "closed");

                if (sqlToAccessDBList != null)
                {
                    foreach (DBStruct db in sqlToAccessDBList)
                    {
                        xTextWriter.WriteStartElement("Database");
                        xTextWriter.WriteAttributeString("name", db.DBName);
                        xTextWriter.WriteAttributeString("status", "open");
                        xTextWriter.WriteAttributeString("path", db.DBPath);
                        xTextWriter.WriteAttributeString("download", db.DownloadNewDB.ToString());
                        xTextWriter.WriteAttributeString("version", db.DBVersion.ToString());
                        xTextWriter.WriteAttributeString("forcachepopulation", db.ForCachePopulation.ToString());

                        // Each of the two attributes is written only when its value is non-empty,
                        // so either can be missing on its own.
                        if (!string.IsNullOrEmpty(db.Password))
                        {
                            xTextWriter.WriteAttributeString("databaseinfo1", db.Password);
                        }

                        if (!string.IsNullOrEmpty(db.PasswordAccessKey))
                        {
                            xTextWriter.WriteAttributeString("databaseinfo2", db.PasswordAccessKey);
                        }

                        // Numbers the tld attributes of this Database element in sequence across
                        // all its tables. For example, table A with parents and vendors gives
                        // tld1="A-.-parents" and tld2="A-.-vendors", and a following table B with
                        // vendors only gives tld3="B-.-vendors".
                        int clientIndex = 0;
                        TableLevelData currentTableLevelData;

                        foreach (KeyValuePair<string, TableLevelData> tableLevelData in db.AllTableLevelData)
                        {
                            // Keys are uppercased before writing. The lookup further down also
                            // uppercases the table name, so both sides match regardless of case.
                            string tablename = tableLevelData.Key.ToUpper();
                            currentTableLevelData = tableLevelData.Value;

                            if (currentTableLevelData.IncludeParentClients == true)
                            {
                                clientIndex++;
                                xTextWriter.WriteAttributeString("tld" + clientIndex.ToString(), tablename + "-.-parents");
                            }

                            if (currentTableLevelData.IncludeVendorClients == true)
                            {
                                clientIndex++;
                                xTextWriter.WriteAttributeString("tld" + clientIndex.ToString(), tablename + "-.-vendors");
                            }
                        }

                        // Same table filter as the other sections: tables without a GUID are
                        // skipped when the whole database is downloaded.
                        foreach (DBTable table in db.alTables)
                        {
                            if (table.GUID != Guid.Empty || db.DownloadNewDB == false)
                            {
                                xTextWriter.WriteStartElement("Table");
                                xTextWriter.WriteAttributeString("name", table.TableName);
                                xTextWriter.WriteAttributeString("currentversion", table.CurrentVersion.ToString());
                                xTextWriter.WriteAttributeString("newversion", table.NewVersion.ToString());

                                if (table.GUID != Guid.Empty)
                                {
                                    xTextWriter.WriteAttributeString("GUID", table.GUID.ToString());
                                }

                                // Tables with filter type None get no subtabledata attribute.
                                SQLToAccessFilterType templateCode = table.FilterType;

                                if (templateCode != SQLToAccessFilterType.None)
                                {
                                    // When the table has no entry, TryGetValue leaves
                                    // currentTableLevelData at its default. The null check below
                                    // then treats the table as having no vendor clients.
                                    db.AllTableLevelData.TryGetValue(table.TableName.ToUpper(), out currentTableLevelData);

                                    string subTableData = null;

                                    // A Client filter gives UserOrVendorClient if the table
                                    // includes vendor clients, and UserClients otherwise. Every
                                    // other non-None filter type gives ClientGroupings.
                                    switch (templateCode)
                                    {
                                        case SQLToAccessFilterType.Client:
                                            if (currentTableLevelData != null && currentTableLevelData.IncludeVendorClients == true)
                                            {
                                                subTableData = "UserOrVendorClient";
                                            }
                                            else
                                            {
                                                subTableData = "UserClients";
                                            }
                                            break;
                                        default:
                                            subTableData = "ClientGroupings";
                                            break;
                                    }
                                    xTextWriter.WriteAttributeString("subtabledata", subTableData);
                                }

                                xTextWriter.WriteEndElement(); // end of Table element
                            }
                        }

                        xTextWriter.WriteEndElement(); // end of Database element
                    }
                }

                xTextWriter.WriteEndElement(); // end of SqlToAccess element

                //Files
                xTextWriter.WriteStartElement("Files");
                // The zipped attribute is written only when the check succeeds. Its value is
                // whatever the check set in zippedManifest.
                if (CheckIfManifestFilesWereZipped(remoteCenterpointManifest, ref zippedManifest))
                {
                    xTextWriter.WriteAttributeString("zipped", zippedManifest.ToString());
                }
                bool bAutoloaderChanges = false;
                //Make sure not to include any changes that involve the Autoloader.exe, because
                //it can't be overwritten, cant be zipped and also because we need to restart
                //and run the autoloader.exe like we did in the initial steps of the update
                foreach (FileStruct chg in alChanges)
                {
                    // With skipAutoloaderUpdater true, every change is written as a File,
                    // including autoloader files, and the AutoloaderUpdates section stays closed.
                    if (skipAutoloaderUpdater == true)
                    {
                        xTextWriter.WriteStartElement("File");
                        xTextWriter.WriteAttributeString("name", chg.FileName);
                        xTextWriter.WriteAttributeString("basepath", chg.BasePath);
                        xTextWriter.WriteAttributeString("status", "open");
                        xTextWriter.WriteAttributeString("filesize", chg.FileSize.ToString());
                        xTextWriter.WriteAttributeString("filechunk", chg.FileChunk.ToString());

                        // filechunksize is written only when the nullable chunk size has a value.
                        if (chg.FileChunkSize != null)
                        {
                            xTextWriter.WriteAttributeString("filechunksize", chg.FileChunkSize.Value.ToString());
                        }

                        xTextWriter.WriteAttributeString("version", chg.Version);
                        // ZipType is written as its integer value, not its name.
                        xTextWriter.WriteAttributeString("zip", ((int)chg.ZipType).ToString());
                        xTextWriter.WriteAttributeString("unversioned", chg.UnversionedFile.ToString());
                        xTextWriter.WriteAttributeString("fileexistsonlocalmachine", chg.FileExistsOnLocalMachine.ToString());
                        xTextWriter.WriteEndElement();
                    }
                    else if (AutoloaderFiles.Contains(chg.FileName.ToUpper()))
                    {
                        //Do not add changes to the autoloader.exe file if skipAutoloaderUpdater == false
                        bAutoloaderChanges = true;
                        continue;
                    }
                    else
                    {
                        // Writes the same attributes as the branch for skipAutoloaderUpdater true.
                        xTextWriter.WriteStartElement("File");
                        xTextWriter.WriteAttributeString("name", chg.FileName);
                        xTextWriter.WriteAttributeString("basepath", chg.BasePath);
                        xTextWriter.WriteAttributeString("status", "open");
                        xTextWriter.WriteAttributeString("filesize", chg.FileSize.ToString());
                        xTextWriter.WriteAttributeString("filechunk", chg.FileChunk.ToString());

                        if (chg.FileChunkSize != null)
                        {
                            xTextWriter.WriteAttributeString("filechunksize", chg.FileChunkSize.Value.ToString());
                        }

                        xTextWriter.WriteAttributeString("version", chg.Version);
                        xTextWriter.WriteAttributeString("zip", ((int)chg.ZipType).ToString());
                        xTextWriter.WriteAttributeString("unversioned", chg.UnversionedFile.ToString());
                        xTextWriter.WriteAttributeString("fileexistsonlocalmachine", chg.FileExistsOnLocalMachine.ToString());
                        xTextWriter.WriteEndElement();
                    }

                }

                xTextWriter.WriteEndElement();//end of files element

                xTextWriter.WriteStartElement("AutoloaderUpdates");
                // Open only when at least one change was held back because it belongs to the
                // autoloader.
                if (bAutoloaderChanges == true)
                {
                    xTextWriter.WriteAttributeString("status", "open");
                }
                else
                {
                    xTextWriter.WriteAttributeString("status", "closed");
                }
                xTextWriter.WriteEndElement();

                //Installs
                xTextWriter.WriteStartElement("Installs");
                // The status comes from the install check. The child nodes are added separately
                // below.
                if (bApplicationInstalls == true)
                    xTextWriter.WriteAttributeString("status", "open");
                else
                    xTextWriter.WriteAttributeString("status", "closed");
                // WriteRaw inserts the serialized install history exactly as returned, without
                // escaping, as the children of Installs.
                if (installHistory != null)
                {
                    // write out the nodes for each install
                    xTextWriter.WriteRaw(installHistory.GetSerialization());
                }
                xTextWriter.WriteEndElement();

                xTextWriter.WriteEndElement(); // end of AutoloaderManifest element

                // Flush moves any text still buffered in the writer into memStream. Without it the
                // bytes read below could be incomplete.
                xTextWriter.Flush();
                // The writer leaves the position at the end of the stream, so it is rewound before
                // reading.
                memStream.Seek(0, System.IO.SeekOrigin.Begin);

                byte[] bytes = new byte[memStream.Length];
                // Reads the whole stream in one call. The (int) cast limits this to streams under
                // 2 GB.
                memStream.Read(bytes, 0, (int)memStream.Length);

                // Convert byte[] to string
                strLocalManifestData = System.Text.Encoding.ASCII.GetString(bytes);
                // Only the stream is closed. The text has already been decoded from the byte copy.
                memStream.Close();
            }
            // Either the ASCII manifest XML or the empty string set at the start.
            return strLocalManifestData;

        }
    }
}
