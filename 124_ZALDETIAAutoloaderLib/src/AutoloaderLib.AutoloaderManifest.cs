/*
 * Decides which parts of an installation need updating and, when any do, writes those decisions as
 * an XML "AutoloaderManifest" string. The method first gathers state: Centerpoint schema set
 * versions, PK vendor client databases, configurators compared by ID between the local and server
 * lists, product knowledge and cache status, the reporting database, environment, branded,
 * SQL-to-Access and zip updates, filter-rule files and optional installs. The shared ref
 * parameters DownloadsAvailable, ErrorMessages, FailedSections and cacheValidationErrors pass
 * through most of the check helpers, which can change them. Only if at least one flag or list
 * shows a change is the XML built, with an open or closed status on each section. Otherwise the
 * method returns an empty string.
 */
using System;
using System.IO;
using System.Xml;
using System.Text;
using System.Xml.Serialization;
using System.IO.Compression;
using System.Drawing;
using System.ServiceModel;
using System.Net.NetworkInformation;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Collections;
using System.Collections.Generic;
using System.Web.Management;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using System.DirectoryServices;
using System.Management;
using System.ServiceModel.Description;
using System.Web;
using System.Web.Services;
using System.Web.SessionState;
using System.Globalization;
using System.Data.SqlServerCe;
using Ionic.Zip;
using System.Xml.XPath;
using System.Data.Common;
using System.Runtime.InteropServices;
using ZALDETIA.AutoloaderLib.Shared;

namespace ZALDETIA.AutoloaderLib
{
	public partial class AutoloaderLib
	{
		/// <summary>
		/// Returns the manifest XML as a UTF-8 string, or "" when nothing changed. alChanges holds
		/// FileStruct entries that become File elements, and any entry at all forces a manifest.
		/// skipPKUpdate turns off both the configurator comparison and the PK full-request and
		/// cache logic. The ref arguments are passed on to the check helpers and changed by them,
		/// and the caller reads the results afterwards. oAutoloaderLib and
		/// obtainCenterpointPasswordRecords are used only as arguments to ProcessPKVendor.
		/// </summary>
		private string CreateAutoloaderManifest(string remoteCenterpointManifest, ArrayList alChanges, bool skipPKUpdate, AutoloaderLib oAutoloaderLib, ref bool DownloadsAvailable, ref string ErrorMessages, ref AutoloaderSectionsThatCanFail FailedSections, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors, ref AutoloaderServerSideUpdateRecordList obtainCenterpointPasswordRecords)
		{
			// Stays empty unless the combined change test below passes, so an empty return means
			// there is nothing to update.
			string xmlString = "";

			// Set new in environments
			bool bChangeInEnvironments = false;
			// Sets the ProductKnowledge status attribute. Only the PK branch further down can set
			// it, and only when skipPKUpdate is false.
			bool bUpdateWebServicesDB = false;
			// Opens the Configurator element. It is set only on interactive runs whose local
			// configurator version is below iNewPKVersion.
			bool bChangeInConfigurator = false;

			// Configurator
			int newConfiguratorVersion = 0;
			// Filled by GetMostRecentConfiguratorPKInformation and then passed to IsPKExist and
			// CheckCacheForPkDataNew to identify the PK release.
			string sConfiguratorReleaseDate = "";

			// Product knowledge information
			int iNewPKVersion = 0;
			// Assigned through the out parameter of GetMostRecentReportingDBVersionAndPKVendors.
			// It is written to the manifest as the ReportingDB newversion.
			int iNewReportingDBVersion = 0;
			// The out parameter below always overwrites this starting value, because C# requires
			// the callee to assign it.
			DateTime dtPKReleaseDate = DateTime.MinValue;

			// Both local versions remain 0 in the manifest when the server PK information cannot
			// be read, because they are only read inside that branch.
			int iLocalConfiguratorVersion = 0;
			// Compared with newConfiguratorVersion to decide whether a full PK download is needed.
			int iLocalPKVersion = 0;

			// Reporting database
			int iLocalReportingDBVersion = 0;

			// Centerpoint database
			VersionsSetList newDBVersionInformation = null;
			// True only when DBSchemaUpdater.xml could be read. When false, the CenterpointDB
			// section is forced open and isvalid is written as False.
			bool isValidDatabaseSchemLocation = false;
			// -1 means no schema set 0 was found, or detection was skipped on a service run. The
			// value goes to GetLocalConfigurators and to the setzeroversion attribute.
			int zeroVersion = -1;
			// Opens the CenterpointDB element. It is set when any schema set is out of date or
			// when the schema file location is not valid.
			bool bDatabaseSchemaProgram = false;
			// Gets its value from CheckDatabaseUpdate and opens the DBIntegration element.
			bool bDatabaseInstallOrUpdateProgram = false;

			// PK vendor client databases
			bool bDesktopSchemaUpdateProgram = false;

			// Filtering rules file
			bool bCentralizedFilteringRulesProgram = false;

			// Local and server configurators are ConfiguratorStruct values boxed in ArrayLists.
			// They are matched by ConfiguratorID, and each match or server-only entry that needs
			// work goes into alConfiguratorsToProcess.
			ArrayList alLocalConfigurators = new ArrayList();
			// Filled by GetServerConfigurators for the current user. Its order sets the order of
			// the ConfiguratorType elements.
			ArrayList alServerConfigurators = new ArrayList();
			// Holds only entries whose action is not None, so unchanged configurators never reach
			// the manifest.
			ArrayList alConfiguratorsToProcess = new ArrayList();
			// Set by CheckIfManifestFilesWereZipped while the Files element is written. It becomes
			// that element's zipped attribute.
			bool bFileChunk = false;

			// Despite its name, this reports a SQL-to-Access update and opens the SqlToAccess
			// element.
			bool bArchiveDatabase = false;

			// The conversion check runs first. The password-change check runs only when no
			// conversion is pending, so at most one of the two flags is true.
			bool centerpointDBConversion = CheckForCenterpointDBConversion();
			bool centerpointDBPasswordChange = false;
			if (!centerpointDBConversion)
			{
				// When true, this opens ChangeCenterpointDBPassword. It also counts as new table
				// release data for vendor processing.
				centerpointDBPasswordChange = CheckForCenterpointDBPasswordChanged();
			}

			// Filled in place by the next call. It is reused later to write PKVendorClientDB
			// elements for the vendors that need updates.
			List<PKVendorAutoloaderInformation> pkVendorInformation = new List<PKVendorAutoloaderInformation>();

			// Returns the reporting DB version, the PK release date, whether the reporting DB
			// needs an update, and whether vendor information was received. The vendor list
			// arrives through the passed-in list.
			GetMostRecentReportingDBVersionAndPKVendors(out bool reportingDBNeedsUpdated, out iNewReportingDBVersion, out dtPKReleaseDate,
				out bool receivedReportingDBPKVendorInformation, pkVendorInformation);
			if (receivedReportingDBPKVendorInformation)
			{
				// Replaces the stored vendor list only when vendor information was received, so a
				// failed fetch keeps whatever AllPKVendorInformation already held.
				this.AllPKVendorInformation = pkVendorInformation;
			}

			// Service runs skip schema, vendor and configurator detection. Their flags stay false,
			// their lists stay empty and zeroVersion stays -1.
			if (!RunningFromService)
			{
				// Reads the highest available version of each schema set from DBSchemaUpdater.xml
				// under RootDirectory. The out flag reports whether that location was usable.
				VersionsSetList dbSchemaUpdater = ReadHighestVersionFromDBSchemaUpdaterXML(out isValidDatabaseSchemLocation, RootDirectory + "\\DBSchemaUpdater.xml");
				zeroVersion = -1;
				if (isValidDatabaseSchemLocation)
				{
					// Compares those highest versions with the local Centerpoint database, opened
					// with the password DBFactory returns for the current provider type and
					// location.
					newDBVersionInformation = GetLocalCenterpointDatabaseSchemaVersions(dbSchemaUpdater, DatabaseLocation, DBFactory.GetPassword(m_eDataProviderType, DatabaseLocation));

					if (newDBVersionInformation != null)
					{
						// One out-of-date set is enough to open the schema section, but the loop
						// keeps running so that set 0's version is still captured.
						foreach (VersionsSet alVS in newDBVersionInformation)
						{
							if (alVS.SetNumber == 0)
							{
								// Only set 0's local version is kept. It later limits which local
								// configurators are read and is written as setzeroversion.
								zeroVersion = alVS.LocalCurrentVersion;
							}
							if (alVS.IsLocalOutOfDate)
							{
								// Logs each stale set with its highest and local versions. The
								// same sets are written later as set elements.
								oLogUtil.PostMessage("Centerpoint DB schema update detected for set " + alVS.SetNumber + ". Highest version: " + alVS.HighestCurrentVersion + ", local version was " + alVS.LocalCurrentVersion, "AutoloaderLib.CreateAutoloaderManifest");
								// Example: set 2 with highest version 15 and local version 12 is
								// out of date, so this turns on the schema program.
								bDatabaseSchemaProgram = true;
							}
						}
					}

					if (receivedReportingDBPKVendorInformation)
					{
						// Vendor processing treats a conversion, a password change or any changed
						// file as new table release data.
						bool newTableReleaseDataWasReceived = centerpointDBConversion || centerpointDBPasswordChange || alChanges.Count > 0;

						foreach (PKVendorAutoloaderInformation autoloaderInfo in pkVendorInformation)
						{
							// ProcessPKVendor updates each vendor entry in place, and its
							// NeedsAnyKindOfUpdate is read right after the call.
							ProcessPKVendor(autoloaderInfo, dbSchemaUpdater, oAutoloaderLib, obtainCenterpointPasswordRecords, newTableReleaseDataWasReceived);
							// The OR keeps the flag on once any single vendor needs an update,
							// which opens the PKVendorClientDBs section.
							bDesktopSchemaUpdateProgram |= autoloaderInfo.NeedsAnyKindOfUpdate;
						}
					}
				}
				else
				{
					// An unreadable schema file forces the schema section open, even though no set
					// versions are known.
					bDatabaseSchemaProgram = true;
				}

				// Short-circuit order matters here. skipPKUpdate prevents both fetches, and the
				// server list is requested only if the local list was read. `new Guid(UserID)`
				// throws if UserID is not a valid GUID string.
				if (!skipPKUpdate && GetLocalConfigurators(alLocalConfigurators, zeroVersion) && GetServerConfigurators(alServerConfigurators, new Guid(UserID)))
				{
					for (int i = 0; i < alServerConfigurators.Count; i++)
					{
						// This will be set to true if this configurator exists locally
						bool bIsLocalConfigurator = false;
						// The unboxing cast assumes GetServerConfigurators added only
						// ConfiguratorStruct values.
						ConfiguratorStruct serverConfigurator = (ConfiguratorStruct)alServerConfigurators[i];

						for (int j = 0; j < alLocalConfigurators.Count; j++)
						{
							ConfiguratorStruct localConfigurator = (ConfiguratorStruct)alLocalConfigurators[j];
							// Matching is by ID only. The break below stops at the first local
							// match, so a duplicate local ID is never looked at.
							if (localConfigurator.ConfiguratorID == serverConfigurator.ConfiguratorID)
							{
								// Name differences take priority over version differences. Names
								// are compared after trimming, so "A " and "A" count as equal, and
								// a changed name yields Edit even when the versions also differ.
								bIsLocalConfigurator = true;
								// Set default incase no differences are found
								ConfiguratorStruct configuratorProcess = new ConfiguratorStruct();
								
								// First check name
								if (localConfigurator.ConfiguratorName.Trim() != serverConfigurator.ConfiguratorName.Trim() ||
									localConfigurator.SecondaryConfiguratorName.Trim() != serverConfigurator.SecondaryConfiguratorName.Trim() ||
									localConfigurator.SecondaryClassName.Trim() != serverConfigurator.SecondaryClassName.Trim())
									configuratorProcess.Action = ConfiguratorAction.Edit;

								// Second, check the versions
								else if (localConfigurator.ConfiguratorVersion < serverConfigurator.ConfiguratorNewVersion || // Configurator version is newer
									localConfigurator.PKVersion < serverConfigurator.PKNewVersion) // Product knowledge version is newer
									configuratorProcess.Action = ConfiguratorAction.UpdateVersion;
								// Leave it the way it is
								else
									configuratorProcess.Action = ConfiguratorAction.None;

								// Set the configurator values
								configuratorProcess.ConfiguratorID = serverConfigurator.ConfiguratorID;
								// In the entry that is written, current versions come from the
								// local configurator and new versions, names and paths come from
								// the server. The Version and PKVersion elements can then show
								// both sides.
								configuratorProcess.ConfiguratorName = serverConfigurator.ConfiguratorName;
								// Example: local ConfiguratorVersion 3 and server
								// ConfiguratorNewVersion 4 give UpdateVersion, and the Version
								// element is later written with status open.
								configuratorProcess.ConfiguratorVersion = localConfigurator.ConfiguratorVersion;
								configuratorProcess.ConfiguratorNewVersion = serverConfigurator.ConfiguratorNewVersion;
								configuratorProcess.ConfiguratorVersionID = serverConfigurator.ConfiguratorVersionID;
								// If only the PK is newer, for example local PKVersion 7 and
								// server PKNewVersion 8, the action is still UpdateVersion, with
								// only PKVersion open.
								configuratorProcess.PKVersion = localConfigurator.PKVersion;
								configuratorProcess.PKNewVersion = serverConfigurator.PKNewVersion;
								configuratorProcess.WorkingPath = serverConfigurator.WorkingPath;
								configuratorProcess.SecondaryConfiguratorName = serverConfigurator.SecondaryConfiguratorName;
								configuratorProcess.SecondaryClassName = serverConfigurator.SecondaryClassName;

								// Add the configurator to the list of processing configurators
								if (configuratorProcess.Action != ConfiguratorAction.None)
									alConfiguratorsToProcess.Add(configuratorProcess);
								// Ends the inner search once the matching local configurator has
								// been handled.
								break;
							}
						}

						// If the configurator doesn't exist locally, setup its parameters to create the new configurator
						if (!bIsLocalConfigurator)
						{
							// A configurator that exists only on the server is added as New.
							ConfiguratorStruct configuratorProcess = new ConfiguratorStruct();
							configuratorProcess.Action = ConfiguratorAction.New;
							configuratorProcess.ConfiguratorID = serverConfigurator.ConfiguratorID;
							configuratorProcess.ConfiguratorName = serverConfigurator.ConfiguratorName;
							// Starting the current versions at 0 means the Version and PKVersion
							// elements open whenever the server's new version is above 0.
							configuratorProcess.ConfiguratorVersion = 0;
							configuratorProcess.ConfiguratorVersionID = serverConfigurator.ConfiguratorVersionID;
							configuratorProcess.ConfiguratorNewVersion = serverConfigurator.ConfiguratorNewVersion;
							configuratorProcess.PKVersion = 0;
							configuratorProcess.PKNewVersion = serverConfigurator.PKNewVersion;
							configuratorProcess.WorkingPath = serverConfigurator.WorkingPath;
							configuratorProcess.SecondaryConfiguratorName = serverConfigurator.SecondaryConfiguratorName;
							configuratorProcess.SecondaryClassName = serverConfigurator.SecondaryClassName;

							// New configurators are always queued, unlike matched ones, which are
							// queued only when an action is needed.
							alConfiguratorsToProcess.Add(configuratorProcess);
						}
					}
				}
			}

			// These fields are reset before the ref call that fills them. If that call fails they
			// stay false and null, so the manifest writes False and no UserBrands element.
			m_bUserHasAccessToAllBrands = false;
			m_iUserBrands = null;

			// Changes - start
			if (GetMostRecentConfiguratorPKInformation(ref iNewPKVersion, ref sConfiguratorReleaseDate, ref newConfiguratorVersion, ref m_bUserHasAccessToAllBrands,
				ref m_iUserBrands, ConfiguratorID, new Guid(UserID)))
			{
				// Local versions are read only when the server PK information was obtained.
				iLocalConfiguratorVersion = GetCurrentConfiguratorVer();
				iLocalPKVersion = GetCurrentPKVer();
				// The configurator change is detected by comparing against iNewPKVersion, which is
				// also the value written as the Configurator newversion. Service runs never open
				// this section.
				if (iLocalConfiguratorVersion < iNewPKVersion && !RunningFromService)
				{
					oLogUtil.PostMessage("New configurator detected; new version: " + iNewPKVersion.ToString() + ", old version: " + iLocalConfiguratorVersion.ToString(), "AutoloaderLib.CreateAutoloaderManifest");
					bChangeInConfigurator = true;
				}

				if (!skipPKUpdate)
				{
					BrandVersionList missingBrandVersions = null;
					// Example: local PK 10 and new 12 requests a full PK. With 12 and 12,
					// IsPKExist runs and decides, based on the local brand versions; any missing
					// ones come back in missingBrandVersions. With local 13 and new 12, no full PK
					// is requested.
					bool requestFullPK = (iLocalPKVersion < newConfiguratorVersion || (iLocalPKVersion == newConfiguratorVersion &&
						!IsPKExist(sConfiguratorReleaseDate, newConfiguratorVersion, GetLocalBrandVersions(GetConfiguratorType(ConfiguratorID), newConfiguratorVersion), out missingBrandVersions, null)));
					// The cache is checked in two cases. The first is the full-cache role. The
					// second is when a full PK is needed, the manifest cache check is not skipped,
					// and the run is a service run, has no downloads yet, or uses the cache-only
					// role.
					bool populateCache = (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache ||
						(requestFullPK && !SkipManifestCacheCheck &&
						(RunningFromService || !DownloadsAvailable || m_oCacheRole == CacheRoles.UpdateFromCacheOnly)));
					// Reset so that only the cache or interactive rules below can open the
					// ProductKnowledge section.
					bUpdateWebServicesDB = false;
					if (populateCache)
					{
						// The full-cache flag is passed as true only for the full-cache role. A
						// false return is handled as missing or invalid cached PK data, and
						// validation errors accumulate in cacheValidationErrors.
						if (!CheckCacheForPkDataNew(newConfiguratorVersion, iNewPKVersion, sConfiguratorReleaseDate, new Guid(UserID),
							m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache, -1, ref cacheValidationErrors))
						{
							// if there's a problem defeeintely inform the user if this isnt a run from the service
							if (!RunningFromService && requestFullPK)
							{
								// On interactive runs, a failed cache check marks downloads as
								// available so the PK gap is acted on.
								DownloadsAvailable = true;
							}
							// Populate the cache when populating the full cache or when run from the service
							if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache || (RunningFromService && requestFullPK))
							{
								// In the full-cache role, or on a service run that needs a full
								// PK, the failed cache check opens the PK download.
								bUpdateWebServicesDB = true;
							}
							// However some form of notice ought to be possible in this mode

							if (m_oCacheRole == CacheRoles.UpdateFromCacheOnly && requestFullPK)
							{
								// Records the failure in the form "4:pk" plus the version plus a
								// newline. For version 12 that is "4:pk12", and the PKFiles flag
								// is ORed into FailedSections.
								ErrorMessages += "4:pk" + newConfiguratorVersion + "\n";
								FailedSections = FailedSections | AutoloaderSectionsThatCanFail.PKFiles;
							}
						}
					}

					// Interactive runs that need a full PK always open the ProductKnowledge
					// section, whatever the cache result.
					if (!RunningFromService && requestFullPK)
					{
						bUpdateWebServicesDB = true;
					}
				}
			}
			// Changes - end

			if (reportingDBNeedsUpdated)
			{
				// Runs only when the reporting DB was reported as stale. Otherwise
				// iLocalReportingDBVersion stays 0 in the manifest and the section stays closed.
				bChangeInEnvironments = CheckForReportingDatabaseUpdate(iNewReportingDBVersion, ref iLocalReportingDBVersion, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors);
			}

			// Filter out Environment Database Files
			List<DBStruct> envLst = null; // The list of environment files that need to be downloaded

			// The first call passes false for the last bool. Only in the full-cache role is a
			// second call made with true. Both add to the same envLst by ref, and the OR opens the
			// section if either reports an update.
			bDatabaseInstallOrUpdateProgram = CheckDatabaseUpdate(ref envLst, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, false, ref cacheValidationErrors);
			if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache)
			{
				// The second pass's entries can set ForCachePopulation, which is written on each
				// Database element.
				bDatabaseInstallOrUpdateProgram |= CheckDatabaseUpdate(ref envLst, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, true, ref cacheValidationErrors);
			}

			// Filter out Branded Database Files
			List<DBStruct> branLst = null; // The list of Branded files that need to be downloaded
			// Branded databases use the same two-pass pattern as the environment databases and
			// share branLst.
			bool bBrandedDatabaseUpdate = CheckBrandedDatabaseUpdate(ref branLst, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, false, ref cacheValidationErrors);
			if (m_oCacheRole == CacheRoles.UpdateFromServerAndPopulateFullCache)
			{
				bBrandedDatabaseUpdate |= CheckBrandedDatabaseUpdate(ref branLst, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, true, ref cacheValidationErrors);
			}

			// Filter out SQL To Access To DB's that need updated
			List<DBStruct> sqlToAccessLst = null; // The list of SQL To Access files that need to be downloaded
			// Fills sqlToAccessLst, which is later written with encrypted password attributes and
			// table filter details.
			bArchiveDatabase = CheckSQLToAccessUpdate(ref sqlToAccessLst, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors);

			// Check if there are any zip files needed that weren't picked up from the server above
			List<ZipFileStruct> alZipFiles = null;
			// Collects zip files needed beyond those picked up from the server manifest. Its list
			// is written under ZipFiles.
			bool bZipFileUpdate = CheckForZipFileUpdate(ref alZipFiles, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors);
			// filterRulesFiles is declared inline by the out argument and later written only when
			// it is non-empty.
			bCentralizedFilteringRulesProgram = CheckForCentralizedFilteringRulesUpdate(out List<ZipFileStruct> filterRulesFiles, remoteCenterpointManifest, ref DownloadsAvailable, ref ErrorMessages, ref FailedSections, ref cacheValidationErrors);
			
			// Get available applications to install
			ApplicationInstalls optionalInstalls = null;
			// Stays false on service runs, so the Installs section is then always closed and
			// empty.
			bool foundOptionalInstalls = false;
			if (!RunningFromService)
			{
				// Fills optionalInstalls by ref. The object's serialization is later inserted raw
				// into the Installs element.
				foundOptionalInstalls = CheckApplicationInstalls(ref optionalInstalls);
			}

			// Check if anything changed to determine if the Autoloader manifest needs processed
			if (alChanges.Count > 0 || bDatabaseInstallOrUpdateProgram || bArchiveDatabase || bChangeInConfigurator ||
				bUpdateWebServicesDB || bDatabaseSchemaProgram || bChangeInEnvironments || alConfiguratorsToProcess.Count > 0 ||
				bZipFileUpdate || bBrandedDatabaseUpdate || foundOptionalInstalls || bDesktopSchemaUpdateProgram ||
				centerpointDBConversion || centerpointDBPasswordChange || bCentralizedFilteringRulesProgram)
			{
				// The writer targets an in-memory stream with a UTF-8 encoding that emits no byte
				// order mark. WriteStartDocument is never called, so no XML declaration is
				// written.
				MemoryStream MS = new MemoryStream();
				XmlTextWriter oXMLWriter = new XmlTextWriter(MS, new UTF8Encoding(false));

				// Format the document for readability
				oXMLWriter.Formatting = Formatting.Indented;

				// Start the Request element
				oXMLWriter.WriteStartElement("AutoloaderManifest");

				// Set the skip autoloader next login element - by default this is always false
				oXMLWriter.WriteElementString("SkipAutoloaderNextLogin", false.ToString());

				// Write some nodes that are required for Configurators
				oXMLWriter.WriteElementString("DateCreated", DateTime.Now.ToString());
				// These root values let the manifest's consumer locate the installation, the
				// update server and the configurator.
				oXMLWriter.WriteElementString("RootDirectory", RootDirectory);
				oXMLWriter.WriteElementString("UpdateServer", UpdateServer);
				oXMLWriter.WriteElementString("ConfiguratorID", ConfiguratorID.ToString());

				#region Handle Configurator Updates - start
				// Write the Configurator element
				oXMLWriter.WriteStartElement("Configurator");
				// Configurator newversion is iNewPKVersion and currentversion is the local
				// configurator version. Both are 0 when the PK information call failed.
				oXMLWriter.WriteAttributeString("newversion", iNewPKVersion.ToString());
				oXMLWriter.WriteAttributeString("currentversion", iLocalConfiguratorVersion.ToString());
				if (bChangeInConfigurator)
				{
					// Every section reports open or closed, so its element is present even when
					// there is nothing to do.
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}
				oXMLWriter.WriteEndElement();
				#endregion Handle Configuartor Updates - end

				#region Handle Product Knowledge Updates - start
				oXMLWriter.WriteStartElement("ProductKnowledge");
				// ProductKnowledge newversion is newConfiguratorVersion, the value compared above
				// with the local PK version.
				oXMLWriter.WriteAttributeString("newversion", newConfiguratorVersion.ToString());
				oXMLWriter.WriteAttributeString("currentversion", iLocalPKVersion.ToString());
				
				// Write if the user has access to all PK brands or not
				oXMLWriter.WriteAttributeString("UserHasAccessToAllBrands", m_bUserHasAccessToAllBrands + "");

				// Open when a cache failure or an interactive full-PK request set the flag.
				if (bUpdateWebServicesDB)
				{
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}
				// UserBrands is written only for a non-empty brand array, with one UserBrand
				// element per ID in array order.
				if (m_iUserBrands != null && m_iUserBrands.Length > 0)
				{
					oXMLWriter.WriteStartElement("UserBrands");
					foreach (int brandID in m_iUserBrands)
					{
						oXMLWriter.WriteStartElement("UserBrand");
						oXMLWriter.WriteAttributeString("ID", brandID.ToString());
						oXMLWriter.WriteEndElement();
					}
					oXMLWriter.WriteEndElement();
				}

				// Closes ProductKnowledge after its optional UserBrands child.
				oXMLWriter.WriteEndElement();
				#endregion Handle Product Knowledge Updates - end

				// Service runs write neither CenterpointDB nor PKVendorClientDBs, matching the
				// detection they skipped.
				if (!RunningFromService)
				{
					#region Handle Centerpoint DB Schema Updates - start
					oXMLWriter.WriteStartElement("CenterpointDB");
					if (bDatabaseSchemaProgram)
					{
						oXMLWriter.WriteAttributeString("status", "open");
					}
					else
					{
						oXMLWriter.WriteAttributeString("status", "closed");
					}
					// The bool is written as "True" or "False" by ToString.
					oXMLWriter.WriteAttributeString("isvalid", isValidDatabaseSchemLocation.ToString());
					// -1 here means set 0 was not found.
					oXMLWriter.WriteAttributeString("setzeroversion", zeroVersion.ToString());

					if (newDBVersionInformation != null)
					{
						foreach (VersionsSet alVS in newDBVersionInformation)
						{
							// A set is listed when it is out of date. During a conversion, every
							// set numbered above 7 is also listed even if it is current.
							if (alVS.IsLocalOutOfDate || (centerpointDBConversion && alVS.SetNumber > 7))
							{
								oXMLWriter.WriteStartElement("set");
								oXMLWriter.WriteAttributeString("number", alVS.SetNumber.ToString());
								oXMLWriter.WriteAttributeString("localversion", alVS.LocalCurrentVersion.ToString());
								oXMLWriter.WriteAttributeString("highversion", alVS.HighestCurrentVersion.ToString());
								// Each set element carries its number, local version and highest
								// available version.
								oXMLWriter.WriteEndElement();
							}
						}
					}
					oXMLWriter.WriteEndElement();
					#endregion Handle Centerpoint DB Schema Updates - end

					// The vendor section appears only when at least one vendor needs an update,
					// and only those vendors get an element.
					if (bDesktopSchemaUpdateProgram)
					{
						#region Handle Vendor/client DB Schema Updates - start
						oXMLWriter.WriteStartElement("PKVendorClientDBs");
						foreach (PKVendorAutoloaderInformation autoloaderInfo in pkVendorInformation)
						{
							if (autoloaderInfo.NeedsAnyKindOfUpdate)
							{
								oXMLWriter.WriteStartElement("PKVendorClientDB");

								oXMLWriter.WriteAttributeString("status", "open");
								// backendname identifies the vendor database to its consumer.
								oXMLWriter.WriteAttributeString("backendname", autoloaderInfo.PKVendorInfoFromWebServices.BackendName);

								// A delete request replaces the set list, so that vendor gets no
								// set elements.
								if (autoloaderInfo.DeleteLocalPKVendorClientsDB)
								{
									oXMLWriter.WriteAttributeString("deletelocalclientsdb", "true");
								}
								else
								{
									foreach (VersionsSet alVS in autoloaderInfo.LocalDBVersionInformation)
									{
										// During a conversion, every vendor set is listed, not
										// only the stale ones.
										if (alVS.IsLocalOutOfDate || centerpointDBConversion)
										{
											oXMLWriter.WriteStartElement("set");
											oXMLWriter.WriteAttributeString("number", alVS.SetNumber.ToString());
											oXMLWriter.WriteAttributeString("localversion", alVS.LocalCurrentVersion.ToString());
											oXMLWriter.WriteAttributeString("highversion", alVS.HighestCurrentVersion.ToString());
											oXMLWriter.WriteEndElement();
										}
									}
								}

								// End the database element
								oXMLWriter.WriteEndElement();
							}
						}

						oXMLWriter.WriteEndElement();
						#endregion Handle Vendor/client DB Schema Updates - end
					}
				}

				#region Handle Reporting DB Updates - start

				// Write the reporting database element (Data Point)
				oXMLWriter.WriteStartElement("ReportingDB");
				// Versions and the release date are always written, even when the section is
				// closed.
				oXMLWriter.WriteAttributeString("newversion", iNewReportingDBVersion.ToString());
				oXMLWriter.WriteAttributeString("currentversion", iLocalReportingDBVersion.ToString());
				// Uses a fixed invariant-culture format, so the attribute does not depend on the
				// machine's regional settings.
				oXMLWriter.WriteAttributeString("releasedate", dtPKReleaseDate.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture));
				if (bChangeInEnvironments)
				{
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}

				oXMLWriter.WriteEndElement();
				#endregion Handle Reporting DB Updates - end

				#region Handle CenterpointDB Conversion - start

				// Always present, open only when a Centerpoint database conversion is pending.
				oXMLWriter.WriteStartElement("ConvertCenterpointDB");
				if (centerpointDBConversion)
				{
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}
				oXMLWriter.WriteEndElement();
				#endregion Handle CenterpointDB Conversion - end

				#region Handle Changing CenterpointDB Password - start

				// Always present. It can only be open when no conversion is pending, because of
				// the check order at the top.
				oXMLWriter.WriteStartElement("ChangeCenterpointDBPassword");
				if (centerpointDBPasswordChange)
				{
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}
				oXMLWriter.WriteEndElement();
				#endregion Handle Changing CenterpointDB Password - end

				#region Handle Configurators - start
				// Interactive runs always write a Configurators element, empty when no
				// configurator needs work.
				if (!RunningFromService)
				{
					oXMLWriter.WriteStartElement("Configurators");
					if (alConfiguratorsToProcess != null && alConfiguratorsToProcess.Count > 0)
					{
						for (int i = 0; i < alConfiguratorsToProcess.Count; i++)
						{
							ConfiguratorStruct configuratorStruct = (ConfiguratorStruct)alConfiguratorsToProcess[i];
							oXMLWriter.WriteStartElement("ConfiguratorType");
							oXMLWriter.WriteAttributeString("id", configuratorStruct.ConfiguratorID.ToString());
							oXMLWriter.WriteAttributeString("name", configuratorStruct.ConfiguratorName);
							// action is the enum name, such as Edit, UpdateVersion or New.
							oXMLWriter.WriteAttributeString("action", configuratorStruct.Action.ToString());
							oXMLWriter.WriteAttributeString("secondaryconfiguratorname", configuratorStruct.SecondaryConfiguratorName);
							oXMLWriter.WriteAttributeString("secondaryclassname", configuratorStruct.SecondaryClassName);

							// Configurator Version
							oXMLWriter.WriteStartElement("Version");
							oXMLWriter.WriteAttributeString("currentversion", configuratorStruct.ConfiguratorVersion.ToString());
							oXMLWriter.WriteAttributeString("newversion", configuratorStruct.ConfiguratorNewVersion.ToString());
							oXMLWriter.WriteAttributeString("workingpath", configuratorStruct.WorkingPath);

							// Set the open boolean flag
							if (configuratorStruct.ConfiguratorVersion < configuratorStruct.ConfiguratorNewVersion)
							{
								oXMLWriter.WriteAttributeString("status", "open");
							}
							else
							{
								oXMLWriter.WriteAttributeString("status", "closed");
							}
							// Closes Version before PKVersion opens, so both are siblings inside
							// ConfiguratorType.
							oXMLWriter.WriteEndElement();

							// Product Knowledge Version
							oXMLWriter.WriteStartElement("PKVersion");
							oXMLWriter.WriteAttributeString("currentversion", configuratorStruct.PKVersion.ToString());
							oXMLWriter.WriteAttributeString("newversion", configuratorStruct.PKNewVersion.ToString());

							// Set the open boolean flag
							if (configuratorStruct.PKVersion < configuratorStruct.PKNewVersion)
							{
								oXMLWriter.WriteAttributeString("status", "open");
							}
							else
							{
								oXMLWriter.WriteAttributeString("status", "closed");
							}
							oXMLWriter.WriteEndElement();

							// Closes ConfiguratorType.
							oXMLWriter.WriteEndElement();
						}
					}
					oXMLWriter.WriteEndElement();
				}
				#endregion Handle Configurators - end

				#region Handle Database Updates - start
				// Start the database section
				oXMLWriter.WriteStartElement("DBIntegration");
				// DBIntegration's status comes from both CheckDatabaseUpdate passes, while each
				// listed Database is marked open.
				if (bDatabaseInstallOrUpdateProgram)
				{
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}

				// Write Environment Databases
				if (envLst != null)
				{
					// Entries from both passes appear together, told apart by the
					// forcachepopulation attribute.
					foreach (DBStruct dbEnv in envLst)
					{
						// Write the database element
						oXMLWriter.WriteStartElement("Database");
						oXMLWriter.WriteAttributeString("name", dbEnv.DBName);
						oXMLWriter.WriteAttributeString("status", "open");
						oXMLWriter.WriteAttributeString("path", dbEnv.DBPath);
						// Concatenating the bool writes "True" or "False".
						oXMLWriter.WriteAttributeString("download", dbEnv.DownloadNewDB + "");
						oXMLWriter.WriteAttributeString("version", dbEnv.DBVersion.ToString());

						// Set the manifest name if it has one
						if (dbEnv.SupportManifestName != null && dbEnv.SupportManifestName.Length > 0)
							oXMLWriter.WriteAttributeString("manifest", dbEnv.SupportManifestName);
						oXMLWriter.WriteAttributeString("forcachepopulation", dbEnv.ForCachePopulation.ToString());

						// Write the table versions
						foreach (DBTable dbTable in dbEnv.alTables)
						{
							// When a whole new database is downloaded, only tables with a GUID are
							// listed. Otherwise every table is listed with its current and new
							// versions.
							if (dbTable.GUID != Guid.Empty || !dbEnv.DownloadNewDB)
							{
								oXMLWriter.WriteStartElement("Table");
								oXMLWriter.WriteAttributeString("name", dbTable.TableName);
								oXMLWriter.WriteAttributeString("currentversion", dbTable.CurrentVersion.ToString());
								oXMLWriter.WriteAttributeString("newversion", dbTable.NewVersion.ToString());
								if (dbTable.GUID != Guid.Empty)
								{
									oXMLWriter.WriteAttributeString("GUID", dbTable.GUID.ToString());
								}

								// Add XMLFiles for the client database
								foreach (string file in dbTable.alXMLFiles)
								{
									oXMLWriter.WriteStartElement("XMLFile");
									oXMLWriter.WriteAttributeString("name", file);
									oXMLWriter.WriteEndElement();
								}

								// End the Table element
								oXMLWriter.WriteEndElement();
							}
						}

						// End the database element
						oXMLWriter.WriteEndElement();
					}
				}

				// End the database section
				oXMLWriter.WriteEndElement();

				// Write Branded Databases
				oXMLWriter.WriteStartElement("BrandedDatabases");
				// Branded databases are written exactly like environment databases, under their
				// own element and status.
				if (bBrandedDatabaseUpdate)
				{
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}
				if (branLst != null)
				{
					foreach (DBStruct dbBran in branLst)
					{
						// Write the database element
						oXMLWriter.WriteStartElement("Database");
						oXMLWriter.WriteAttributeString("name", dbBran.DBName);
						oXMLWriter.WriteAttributeString("status", "open");
						oXMLWriter.WriteAttributeString("path", dbBran.DBPath);
						oXMLWriter.WriteAttributeString("download", dbBran.DownloadNewDB + "");
						oXMLWriter.WriteAttributeString("version", dbBran.DBVersion.ToString());

						// Set the manifest name if it has one
						if (!string.IsNullOrEmpty(dbBran.SupportManifestName))
							oXMLWriter.WriteAttributeString("manifest", dbBran.SupportManifestName);
						oXMLWriter.WriteAttributeString("forcachepopulation", dbBran.ForCachePopulation.ToString());

						// Write the table versions
						foreach (DBTable dbTable in dbBran.alTables)
						{
							// Uses the same table filter as above: GUID-bearing tables always, all
							// tables when the database is not downloaded whole.
							if (dbTable.GUID != Guid.Empty || !dbBran.DownloadNewDB)
							{
								oXMLWriter.WriteStartElement("Table");
								oXMLWriter.WriteAttributeString("name", dbTable.TableName);
								oXMLWriter.WriteAttributeString("currentversion", dbTable.CurrentVersion.ToString());
								oXMLWriter.WriteAttributeString("newversion", dbTable.NewVersion.ToString());
								if (dbTable.GUID != Guid.Empty)
								{
									oXMLWriter.WriteAttributeString("GUID", dbTable.GUID.ToString());
								}

								// Add XMLFiles for the client database
								foreach (string file in dbTable.alXMLFiles)
								{
									oXMLWriter.WriteStartElement("XMLFile");
									oXMLWriter.WriteAttributeString("name", file);
									oXMLWriter.WriteEndElement();
								}

								// End the Table element
								oXMLWriter.WriteEndElement();
							}
						}

						// End the database element
						oXMLWriter.WriteEndElement();
					}
				}

				// End the database section
				oXMLWriter.WriteEndElement();

				#endregion Handle Database Updates - end

				#region Handle additional zip file updates
				oXMLWriter.WriteStartElement("ZipFiles");
				// Open when CheckForZipFileUpdate reported an update. Each ZipFile also carries
				// its own open flag.
				if (bZipFileUpdate)
				{
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}
				foreach (ZipFileStruct zipFile in alZipFiles)
				{
					// Write the zip file element
					oXMLWriter.WriteStartElement("ZipFile");
					oXMLWriter.WriteAttributeString("name", zipFile.FileName);
					oXMLWriter.WriteAttributeString("basepath", zipFile.BasePath);
					// The per-file status comes from the entry's Open flag, not from the section
					// status.
					oXMLWriter.WriteAttributeString("status", zipFile.Open ? "open" : "closed");
					oXMLWriter.WriteAttributeString("filesize", zipFile.FileSize.ToString());
					oXMLWriter.WriteAttributeString("filechunk", zipFile.FileChunk.ToString());
					oXMLWriter.WriteAttributeString("version", zipFile.Version.ToString());
					oXMLWriter.WriteAttributeString("fullrelease", zipFile.FullRelease.ToString());
					// allowbrand records whether the current user may use the file's brand.
					oXMLWriter.WriteAttributeString("allowbrand", zipFile.CurrentUserHasAccessToBrand ? "true" : "false");
					oXMLWriter.WriteEndElement();
				}
				oXMLWriter.WriteEndElement();
				#endregion Handle additional zip file updates
				#region Handle CentralizedProductFilterRuleVersions zip file updates
				// Unlike the other sections, this element is left out entirely when there are no
				// filter-rule files.
				if (filterRulesFiles != null && filterRulesFiles.Count > 0)
				{
					oXMLWriter.WriteStartElement("CentralizedProductFilterRuleVersionsFiles");
					foreach (ZipFileStruct filterRuleFile in filterRulesFiles)
					{
						// Write the filter rule file element
						oXMLWriter.WriteStartElement("CentralizedProductFilterRuleVersionsFile");
						oXMLWriter.WriteAttributeString("name", filterRuleFile.FileName);
						oXMLWriter.WriteAttributeString("basepath", filterRuleFile.BasePath);
						oXMLWriter.WriteAttributeString("filesize", filterRuleFile.FileSize.ToString());
						oXMLWriter.WriteAttributeString("filechunk", filterRuleFile.FileChunk.ToString());
						oXMLWriter.WriteAttributeString("version", filterRuleFile.Version.ToString());
						oXMLWriter.WriteAttributeString("brandid", filterRuleFile.BrandID.ToString());
						oXMLWriter.WriteAttributeString("allowbrand", filterRuleFile.CurrentUserHasAccessToBrand ? "true" : "false");
						// Each bool is written in lowercase "true" or "false", unlike the
						// "True"/"False" from ToString elsewhere.
						oXMLWriter.WriteAttributeString("addversiontobasepath", filterRuleFile.AddVersionToBasePath ? "true" : "false");
						oXMLWriter.WriteAttributeString("skipruleupdate", filterRuleFile.SkipRuleUpdate ? "true" : "false");
						oXMLWriter.WriteEndElement();
					}
					oXMLWriter.WriteEndElement();
				}
				#endregion Handle CentralizedProductFilterRuleVersions zip file updates

				#region Handle SQL To Access DB Updates - start
				// Start the database section
				oXMLWriter.WriteStartElement("SqlToAccess");
				// SqlToAccess status comes from CheckSQLToAccessUpdate.
				if (bArchiveDatabase)
				{
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}

				// Write SQL To Access Databases
				if (sqlToAccessLst != null)
				{
					foreach (DBStruct dbSQlToAccess in sqlToAccessLst)
					{
						// Write the database element
						oXMLWriter.WriteStartElement("Database");
						oXMLWriter.WriteAttributeString("name", dbSQlToAccess.DBName);
						oXMLWriter.WriteAttributeString("status", "open");
						oXMLWriter.WriteAttributeString("path", dbSQlToAccess.DBPath);
						oXMLWriter.WriteAttributeString("download", dbSQlToAccess.DownloadNewDB + "");
						oXMLWriter.WriteAttributeString("version", dbSQlToAccess.DBVersion.ToString());
						oXMLWriter.WriteAttributeString("forcachepopulation", dbSQlToAccess.ForCachePopulation.ToString());
						// Passwords are written only in the form returned by
						// EncryptSQLToAccessPasswordBase64, and each attribute is left out when
						// its source is null or empty.
						if (!string.IsNullOrEmpty(dbSQlToAccess.Password))
						{
							string databaseInfo1 = LocalDatabaseHelper.EncryptSQLToAccessPasswordBase64(dbSQlToAccess.Password);
							oXMLWriter.WriteAttributeString("databaseinfo1", databaseInfo1);
						}
						if (!string.IsNullOrEmpty(dbSQlToAccess.PasswordAccessKey))
						{
							string databaseInfo2 = LocalDatabaseHelper.EncryptSQLToAccessPasswordBase64(dbSQlToAccess.PasswordAccessKey);
							oXMLWriter.WriteAttributeString("databaseinfo2", databaseInfo2);
						}

						// These attributes have to be written before the first Table child,
						// because XmlWriter accepts attributes only directly after a start
						// element. Numbering runs per database. For example, a table "clients"
						// with both flags produces tld1 "CLIENTS-.-parents" and tld2
						// "CLIENTS-.-vendors", and the next table continues at tld3.
						int filterRequestTableCounter = 0;
						foreach (var kvp in dbSQlToAccess.AllTableLevelData)
						{
							string tableName = kvp.Key.ToUpper();
							TableLevelData level = kvp.Value;
							if (level.IncludeParentClients)
							{
								filterRequestTableCounter++;
								oXMLWriter.WriteAttributeString("tld" + filterRequestTableCounter, tableName + "-.-parents");
							}
							if (level.IncludeVendorClients)
							{
								filterRequestTableCounter++;
								oXMLWriter.WriteAttributeString("tld" + filterRequestTableCounter, tableName + "-.-vendors");
							}
						}

						// Write the table versions
						foreach (DBTable dbTable in dbSQlToAccess.alTables)
						{
							if (dbTable.GUID != Guid.Empty || !dbSQlToAccess.DownloadNewDB)
							{
								oXMLWriter.WriteStartElement("Table");
								oXMLWriter.WriteAttributeString("name", dbTable.TableName);
								oXMLWriter.WriteAttributeString("currentversion", dbTable.CurrentVersion.ToString());
								oXMLWriter.WriteAttributeString("newversion", dbTable.NewVersion.ToString());
								if (dbTable.GUID != Guid.Empty)
								{
									oXMLWriter.WriteAttributeString("GUID", dbTable.GUID.ToString());
								}

								SQLToAccessFilterType filterType = dbTable.FilterType;
								string subTableDataType = null;
								if (filterType != SQLToAccessFilterType.None)
								{
									// Looks the table up by its upper-cased name. With no entry,
									// level stays null and a Client filter falls back to
									// UserClients.
									dbSQlToAccess.AllTableLevelData.TryGetValue(dbTable.TableName.ToUpper(), out TableLevelData level);
									// A Client filter becomes UserOrVendorClient when vendor
									// clients are included, otherwise UserClients. Any other
									// filter that is not None becomes ClientGroupings.
									if (filterType == SQLToAccessFilterType.Client)
									{
										if (level != null && level.IncludeVendorClients)
										{
											subTableDataType = "UserOrVendorClient";
										}
										else
										{
											subTableDataType = "UserClients";
										}
									}
									else
									{
										subTableDataType = "ClientGroupings";
									}
									oXMLWriter.WriteAttributeString("subtabledata", subTableDataType);
								}

								// End the Table element
								oXMLWriter.WriteEndElement();
							}
						}

						// End the database element
						oXMLWriter.WriteEndElement();
					}
				}

				// End the database section
				oXMLWriter.WriteEndElement();

				#endregion Handle SQL To Access DB Updates - end

				#region Handle File Updates - start

				// Start the file section
				oXMLWriter.WriteStartElement("Files");
				// The zipped attribute is written only when the helper returns true, and its value
				// is the chunk flag the helper set.
				if (CheckIfManifestFilesWereZipped(remoteCenterpointManifest, ref bFileChunk))
				{
					oXMLWriter.WriteAttributeString("zipped", bFileChunk.ToString());
				}

				// Write each file
				foreach (object sFile in alChanges)
				{
					// The cast assumes every alChanges entry is a FileStruct.
					FileStruct file = (FileStruct)sFile;
					oXMLWriter.WriteStartElement("File");
					oXMLWriter.WriteAttributeString("name", file.FileName);
					oXMLWriter.WriteAttributeString("basepath", file.BasePath);
					oXMLWriter.WriteAttributeString("status", "open");
					oXMLWriter.WriteAttributeString("filesize", file.FileSize.ToString());
					oXMLWriter.WriteAttributeString("filechunk", file.FileChunk.ToString());
					// Optional values such as filechunksize and time are written only when
					// present.
					if (file.FileChunkSize != null)
						oXMLWriter.WriteAttributeString("filechunksize", file.FileChunkSize.Value.ToString());
					oXMLWriter.WriteAttributeString("version", file.Version);
					// zip is written as the enum's integer value, not its name.
					oXMLWriter.WriteAttributeString("zip", ((int)file.ZipType).ToString());
					oXMLWriter.WriteAttributeString("unversioned", file.UnversionedFile.ToString());
					oXMLWriter.WriteAttributeString("fileexistsonlocalmachine", file.FileExistsOnLocalMachine.ToString());
					if (file.TimeStamp != null)
						oXMLWriter.WriteAttributeString("time", file.TimeStamp.Value.ToString("yyyy-MM-dd HH:mm:ssZ", CultureInfo.InvariantCulture));
					oXMLWriter.WriteEndElement();
				}

				// End the files
				oXMLWriter.WriteEndElement();

				#endregion Handle File Updates - end

				// Installs follows the same open/closed convention as the other sections.
				oXMLWriter.WriteStartElement("Installs");
				if (foundOptionalInstalls)
				{
					oXMLWriter.WriteAttributeString("status", "open");
				}
				else
				{
					oXMLWriter.WriteAttributeString("status", "closed");
				}
				if (optionalInstalls != null)
				{
					// WriteRaw inserts the serialization without escaping, so it has to already be
					// well-formed XML to keep the manifest valid.
					oXMLWriter.WriteRaw(optionalInstalls.GetSerialization());
				}
				oXMLWriter.WriteEndElement();

				// End the autoloader manifest
				oXMLWriter.WriteEndElement();

				// Flush the buffer to the stream
				oXMLWriter.Flush();

				// Set the position back to the beginning
				MS.Seek(0, SeekOrigin.Begin);

				// Create the bytes
				byte[] xmlTemplate = new byte[(int)MS.Length];

				// Read the template file
				MS.Read(xmlTemplate, 0, (int)MS.Length);

				// Make the file into a string to return
				xmlString = UTF8Encoding.UTF8.GetString(xmlTemplate);

				// Close the document
				MS.Close();
			}

			// Return the xml to write to file
			return xmlString;
		}
	}
}
