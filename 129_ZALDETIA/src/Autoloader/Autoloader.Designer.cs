using System;
using System.Collections.Generic;
using System.IO;
using ZALDETIA.AutoloaderLib;

namespace ZALDETIA.Autoloader
{
    public partial class Autoloader
    {
        // This method contains the completion code for the autoloader.
        private void PerformUpdatePass(ZALDETIA.AutoloaderLib.IAutoloaderThread oTStatus,                                                                      
                                       string sCacheRoleErrorMessages,
                                       ZALDETIA.AutoloaderLib.AutoloaderSectionsThatCanFail oCacheRoleFailedSections,
                                       System.Collections.Generic.HashSet<ZALDETIA.AutoloaderLib.ProcessType> ComponentsToRun,
                                       out System.Collections.Generic.HashSet<ZALDETIA.AutoloaderLib.ProcessType> ComponentsThatFailed, 
                                       out string ExceptionErrorMessage)
        {
            bool blnAllComponents = ComponentsToRun == null;
            ComponentsThatFailed = new System.Collections.Generic.HashSet<ZALDETIA.AutoloaderLib.ProcessType>();
            ExceptionErrorMessage = "";
            bool blnPK = false;
            bool blnConfigurator = false;
            bool blnAppFiles = false;
            bool blnReportingDb = false;
            bool blnCenterpointDB = false;
            bool blnDBIntegrationDb = false;
            bool blnBrandedDb = false;
            bool blnConfigurators = false;
            bool blnFilesCopied = true;
            bool blnZipFiles = true;
            bool blnAdditionalDownloads = true;
            bool blnSqlToAccessDatabasesDownloaded = false;
            bool blnCentralizedFilteringRules = true;
            bool blnServerInformationRetrieved = true;
            bool blnApplicationInstallInformation = true;
            bool bPKVendorDBsResult = true;
            bool blnBrandedDbAdditionalDownloads = true;
            bool blnSqlToAccessDatabasesNeedsToBeDownloaded = false;
            bool blnBrandedDbsNeedsToBeDownloaded = false;
            bool blnDBIntegrationNeedsToBeDownloaded = false;

            m_oALThreadHelper = new AutoloaderStatusThreadHelper(oTStatus);

            m_oDownloadInfo = new clsDownloadInfo();

            m_lAutoloaderUpdateRecords = new ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecordList(this.SessionID);     
            m_eAutoloaderProgressStatus = AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.InProgress;
            m_sAutoloaderErrorMessage = null;

            m_alCacheValidationErrors = new ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecordList(this.SessionID);

            // Subscribe to the CancelingAutoloader event
            AutoloaderStatus.CancelingAutoloader += new AutoloaderStatus.OnCancelAutoloader(this.OnAutoloaderCanceled);

            // This clears out the configuration settings so that new
            // updated configuration settings can be loaded.
            m_oProxy.LoadSettings();

            // Create the temp directory
            ZipTempDirectory = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(ZipTempDirectory);
            ZipTempNumber = 0; // this is used to generate unique zip directory names

            // Determine download method
            bool skipPreviousDownload = false;
            skipPreviousDownload = MethodToDownload();

            try
            {       
                if (m_oALThreadHelper.oThreadedUI.Canceled)
                {
                    return;
                }

                if (blnAllComponents)
                {
                    oAutoloaderLib.PostMessageToLogFile("=-_                                                  _-=", "Autoloader.PerformUpdatePass");
                    oAutoloaderLib.PostMessageToLogFile("   =----------------- START Update -----------------=", "Autoloader.PerformUpdatePass");
                }
                else
                {
                    oAutoloaderLib.PostMessageToLogFile("=-_                                                  _-=", "Autoloader.PerformUpdatePass");
                    oAutoloaderLib.PostMessageToLogFile("   =---------------- RESTART Update ----------------=", "Autoloader.PerformUpdatePass");

                    alDBIntegrationXml = new System.Collections.ArrayList();
                    BrandedDatabasesXml = new System.Collections.ArrayList();
                    alConfiguratorFiles = new AutoloaderLib.FileStructList();
                    m_sPKDLLListXML = string.Empty;
                }

                // Processing the XML files                           
                ProcessManifest();
                //Update the proxy server because configurator id could change if user chooses a new configurator
                oAutoloaderLib.UpdateServer = UpdateServer;
                oAutoloaderLib.ConfiguratorID = ConfiguratorID;

                //Load datacache settings
                oAutoloaderLib.LoadDataCacheOptions(UserID, m_gMachineID, RunningFromService);

                oAutoloaderLib.PostMessageToLogFile("CacheRole = " + oAutoloaderLib.CacheRole.ToString(), "Autoloader.PerformUpdatePass");

                // Validate the data cache for cache user role
                RunDelegateOnThreadedUI(
                    m_oALThreadHelper.oThreadedUI,
                    m_oALThreadHelper.oDUpdateStatus,
                    ZALDETIA.AutoloaderLib.Resources.Strings.ValidatingGlobalDataCache);
                oAutoloaderLib.ValidateGlobalDataCache();

                bool bCheckForPKUpdate = (m_sApplicationType.ToUpperInvariant() != CALNOVIO &&
                    m_sApplicationType.ToUpperInvariant() != NONE) ||
                    !oAutoloaderLib.SkipPKUpdateForMP;
                if (m_bPKUpdateDeclined)
                {
                    bCheckForPKUpdate = false;
                }

                if (m_oALThreadHelper.oThreadedUI.Canceled)
                {
                    return;
                }

                AutoloaderLib.BrandVersionList oConfigurationVersionList = null;
                AutoloaderLib.BrandVersionList oPKVersionList = null;
                AutoloaderLib.FileStructList oFileDownloadList = new AutoloaderLib.FileStructList();
                if (bCheckForPKUpdate)
                {
                    if (IsUpdateConfigurator || IsUpdatePK)
                    {
                        bool checkConfiguratorOrPKUpdateResult =
                            CheckConfiguratorOrPKUpdate(skipPreviousDownload,
                                                        !IsUpdateConfigurator || HaveParadigmPlusUpdate(alConfigurators),
                                                        oFileDownloadList,
                                                        out oConfigurationVersionList,
                                                        out oPKVersionList,
                                                        ref blnServerInformationRetrieved);
                        if (IsUpdateConfigurator)
                        {
                            IsUpdatePK = blnConfigurator = IsUpdateConfigurator = checkConfiguratorOrPKUpdateResult;
                        }
                        else
                        {
                            blnPK = checkConfiguratorOrPKUpdateResult;
                        }
                    }
                }

                // Check DB Integration support files
                CheckDBIntegrationSupportFiles();
                CheckBrandedDatabaseSupportFiles();

                WriteOverview();

                if (m_oALThreadHelper.oThreadedUI.Canceled)
                {
                    return;
                }

                // Centerpoint Database Task
                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.CenterPointDB))
                {
                    UpdateServer = oAutoloaderLib.RemoteServer1 + oAutoloaderLib.AutoloaderService;

                    if (this.IsConvertCenterpointDB && !this.RunningFromService)
                    {
                        RunDelegateOnThreadedUI(
                            m_oALThreadHelper.oThreadedUI,
                            m_oALThreadHelper.oDUpdateStatus,
                            ZALDETIA.AutoloaderLib.Resources.Strings.ConvertingLocalDatabase);

                        string password = AutoloaderLib.AutoloaderLib.ObtainCenterpointPasswordFromServer(
                            oAutoloaderLib, m_lAutoloaderUpdateRecords, "Centerpoint");
                        if (this.IsUpdateCenterpointDB && this.m_bDBSchemaUpdaterIsValid)
                        {
                            ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CenterpointDB));
                            m_sAutoloaderErrorMessage = null;
                            oAutoloaderLib.PostMessageToLogFile("Attempting to update Centerpoint.mdb", "Autoloader.PerformUpdatePass");
                            blnCenterpointDB = this.UpdateCenterpointDB(skipPreviousDownload, m_oCenterpointDatabaseUpdateSets, null, Autoloader.UpdateLocalDatabaseContext.UpdateCenterpointMDBToMatchCenterpointSDF, string.Empty);

                            if (blnCenterpointDB)
                            {
                                m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);

                                oAutoloaderLib.PostMessageToLogFile("Update of centerpoint.mdb complete", "Autoloader.PerformUpdatePass");

                                // We only need to apply sets that are later than the sets we just applied 
                                // to centerpoint.mdb as part of the normal update process.
                                System.Collections.Generic.List<VersionsSet> oSetsToRemove = new System.Collections.Generic.List<VersionsSet>();
                                foreach (VersionsSet oVersionsSet in m_oCenterpointDatabaseUpdateSets)
                                {
                                    if (oVersionsSet.SetNumber <= 7)
                                    {
                                        oSetsToRemove.Add(oVersionsSet);                                        
                                    }
                                }
                                foreach (VersionsSet oVersionsSet in oSetsToRemove)
                                {
                                    m_oCenterpointDatabaseUpdateSets.Remove(oVersionsSet);
                                }
                                
                            }
                            else
                            {
                                m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                                oAutoloaderLib.PostMessageToLogFile("Update of centerpoint.mdb failed", "Autoloader.PerformUpdatePass", true);

                                this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                            }
                        }
                        else if (!this.m_bDBSchemaUpdaterIsValid)
                        {
                            oAutoloaderLib.PostMessageToLogFile("DBSchemaUpdater.xml is invalid XML.", "Autoloader.PerformUpdatePass", true);
                            string invalidDBSchemaUpdaterMessage = "Unable to apply Centerpoint database schema updates. DBSchemaUpdater.xml uses an invalid format.";
                            if (!IsSilentMode)
                            {
                                ZALDETIA.AutoloaderLib.AutoloaderError.Show();
                            }
                            m_lAutoloaderUpdateRecords.RecordUpdateError(Convert.ToInt32(UpdateTypes.ChangeCenterpointDBPassword), invalidDBSchemaUpdaterMessage);
                            blnCenterpointDB = false;
                        }
                        else
                        {
                            blnCenterpointDB = true;
                        }

                        if (blnCenterpointDB)
                        {
                            ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.ConvertCenterpointDB));
                            oAutoloaderLib.PostMessageToLogFile("Start centerpoint database conversion.", "Autoloader.PerformUpdatePass");

                            oAutoloaderLib.CreateInitialLocalCenterpointDatabaseSDF(password);

                            // Apply the downloaded DB updates to centerpoint.sdf as well
                            // We need to do this before we convert centerpoint.mdb to SDF because we don't
                            // want DB updates being applies to the preserved DB.
                            UpdateCenterpointDB(skipPreviousDownload, m_oCenterpointDatabaseUpdateSets, null, Autoloader.UpdateLocalDatabaseContext.UpdateCenterpointSDFToMatchCenterpointMDB, password);

                            oAutoloaderLib.ConvertCenterpointDatabase(m_oALThreadHelper, password);
                            oAutoloaderLib.CreateCenterpointDatFile(this.RootDirectory, @"\Centerpoint.dat", password);

                            // Update the datatype setting because we just converted
                            // the local centerpoint database to compact sql
                            oAutoloaderLib.UpdateDataProviderType(false);
                            oAutoloaderLib.PostMessageToLogFile("End centerpoint database conversion.", "Autoloader.PerformUpdatePass");
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDUpdateStatus,
                                ZALDETIA.AutoloaderLib.Resources.Strings.FinishedConvertingLocalDatabase);
                            m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                        }
                        else
                        {
                            this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                            throw new System.Exception("Failed to update centerpoint.mdb to 3027 before conversion process");
                        }
                    }

                    if (this.m_bChangeCenterpointDBPassword && !this.RunningFromService)
                    {
                        ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.ChangeCenterpointDBPassword));
                        this.ChangeDatabasePassword(this.RootDirectory, @"\Centerpoint.dat", @"\Centerpoint.sdf", true);
                        m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                    }

                    if (RunningFromService)
                    {
                        blnCenterpointDB = true;
                    }
                    else if (!this.m_bDBSchemaUpdaterIsValid)
                    {
                        oAutoloaderLib.PostMessageToLogFile("DBSchemaUpdater.xml is invalid XML.", "Autoloader.PerformUpdatePass", true);

                        if (!IsSilentMode)
                        {
                            ZALDETIA.AutoloaderLib.AutoloaderError.Show();
                        }
                        blnCenterpointDB = false;
                    }
                    else if (this.IsUpdateCenterpointDB && m_oCenterpointDatabaseUpdateSets != null && m_oCenterpointDatabaseUpdateSets.Count > 0)
                    {                        
                        ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CenterpointDB));
                        m_sAutoloaderErrorMessage = null;
                        oAutoloaderLib.PostMessageToLogFile("Attempting to update Centerpoint local DB schema", "Autoloader.PerformUpdatePass");
                        blnCenterpointDB = this.UpdateCenterpointDB(skipPreviousDownload, m_oCenterpointDatabaseUpdateSets, null, Autoloader.UpdateLocalDatabaseContext.ApplyAllUpdates, string.Empty);
                        if (blnCenterpointDB)
                        {
                            m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                        }
                        else
                        {
                            m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                            this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                        }
                    }
                    else
                    {
                        oAutoloaderLib.PostMessageToLogFile("No Centerpoint local DB schema update needed", "Autoloader.PerformUpdatePass");
                        blnCenterpointDB = true;
                    }
                }
                else
                {
                    blnCenterpointDB = true;
                }

                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.ApplicationInstall))
                {
                    if (m_bUpdateApplicationInstalls)
                    {
                        oAutoloaderLib.PostMessageToLogFile("Attempting application install", "Autoloader.PerformUpdatePass");
                        if (this.IsSilentMode || this.RunningFromService)
                        {
                            oAutoloaderLib.PostMessageToLogFile("Application installs are not allowed to be silent", "Autoloader.PerformUpdatePass", true);
                        }
                        else
                        {
                            blnApplicationInstallInformation =
                                this.oAutoloaderLib.UpdateApplicationInstalls(m_oALThreadHelper, m_lApplicationInstalls, (System.Windows.Forms.Form)oTStatus);
                        }
                    }
                    else
                    {
                        oAutoloaderLib.PostMessageToLogFile("No application installs needed", "Autoloader.PerformUpdatePass");
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnApplicationInstallInformation = true;
                }

                bool bRemovedAllPKVendorDBs = false;
                bool bComputedRemove = false;
                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.PKVendorDBs))
                {
                    // Check local PK vendor client databases now because they will need space too
                    // We need to do this before updating the versioned file sizes because the
                    // local PK vendor DBs will contribute to the total file size of the update
                    // itself
                    if (!RunningFromService && m_oPKVendorClientsDBUpdateInformation != null)
                    {                        
                        foreach (PKVendorAutoloaderInformation oPKVendorAutoloaderInformation in m_oPKVendorClientsDBUpdateInformation)
                        {
                            if (oPKVendorAutoloaderInformation.DeleteLocalPKVendorClientsDB)
                            {     
                                bRemovedAllPKVendorDBs = true;
                            }
                            else
                            {
                                bComputedRemove = true;
                            }
                        }

                        if (bComputedRemove)
                        {
                            if (!m_bDBSchemaUpdaterIsValid)
                            {
                                bPKVendorDBsResult = false;
                            }
                            else
                            {
                                foreach (PKVendorAutoloaderInformation oPKVendorAutoloaderInformation in
                                         m_oPKVendorClientsDBUpdateInformation)
                                {
                                    if (!oPKVendorAutoloaderInformation.DeleteLocalPKVendorClientsDB)
                                    {
                                        string pkBackendName = oPKVendorAutoloaderInformation.PKVendorInfoFromWebServices.BackendName;
                                        VersionsSetList oVersionsSetList = oPKVendorAutoloaderInformation.LocalDBVersionInformation;

                                        oAutoloaderLib.PostMessageToLogFile(
                                            "Attempting to update the client db for PK vendor " + pkBackendName,
                                            "Autoloader.PerformUpdatePass");

                                        bPKVendorDBsResult = UpdateCenterpointDB(skipPreviousDownload, oVersionsSetList, pkBackendName, UpdateLocalDatabaseContext.ApplyAllUpdates, string.Empty) && bPKVendorDBsResult;
                                        if (m_bChangeCenterpointDBPassword && bPKVendorDBsResult)
                                        {
                                            string centerpointDBName = oAutoloaderLib.GetPKVendorClientDBLocation(
                                                oAutoloaderLib.DataProviderType,
                                                pkBackendName);
                                            string centerpointDatName = oAutoloaderLib.GetPKVendorClientMDBName(
                                                oAutoloaderLib.DataProviderType,
                                                pkBackendName);
                                            this.ChangeDatabasePassword(
                                                Path.GetDirectoryName(centerpointDBName),
                                                Path.GetFileNameWithoutExtension(centerpointDatName) + @".dat",
                                                centerpointDatName,
                                                false);
                                        }
                                        else if (bPKVendorDBsResult)
                                        {
                                            string centerpointDBName = oAutoloaderLib.GetPKVendorClientDBLocation(
                                                oAutoloaderLib.DataProviderType,
                                                pkBackendName);
                                            string centerpointDatName = oAutoloaderLib.GetPKVendorClientMDBName(
                                                oAutoloaderLib.DataProviderType,
                                                pkBackendName);
                                            DataProviderType oPKClientServerDBDataProvider =
                                                ZALDETIA.AutoloaderLib.DBFactory.GetDataProviderType(centerpointDatName);
                                            if (oPKClientServerDBDataProvider == DataProviderType.SQLCE)
                                            {
                                                RunDelegateOnThreadedUI(
                                                    this.m_oALThreadHelper.oThreadedUI,
                                                    this.m_oALThreadHelper.oDDisableCancelBtn,
                                                    null);
                                                RunDelegateOnThreadedUI(
                                                    this.m_oALThreadHelper.oThreadedUI,
                                                    this.m_oALThreadHelper.oDUpdateStatus,
                                                    ZALDETIA.AutoloaderLib.Resources.Strings.CompactingLocalDatabase
                                                    );
                                                RunDelegateOnThreadedUI(
                                                    this.m_oALThreadHelper.oThreadedUI,
                                                    this.m_oALThreadHelper.oDSetFileName,
                                                    centerpointDatName);
                                                RunDelegateOnThreadedUI(
                                                    this.m_oALThreadHelper.oThreadedUI,
                                                    this.m_oALThreadHelper.oDSetFileType, @"--");
                                                RunDelegateOnThreadedUI(
                                                    this.m_oALThreadHelper.oThreadedUI,
                                                    this.m_oALThreadHelper.oDSetEstTimeLeft,
                                                    ZALDETIA.AutoloaderLib.Resources.Strings.Compacting
                                                    );
                                                string sLogMessage;
                                                ZALDETIA.AutoloaderLib.DBFactory.CompactDatabase(
                                                    oPKClientServerDBDataProvider,
                                                    Path.GetDirectoryName(centerpointDBName) + @"\" + centerpointDatName,
                                                    out sLogMessage);
                                                oAutoloaderLib.PostMessageToLogFile(
                                                    sLogMessage, "Autoloader.PerformUpdatePass");
                                                RunDelegateOnThreadedUI(
                                                    this.m_oALThreadHelper.oThreadedUI,
                                                    this.m_oALThreadHelper.oDEnableCancelBtn,
                                                    null);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    bPKVendorDBsResult = true;
                }

                AutoloaderLib.AutoloaderStatus.InitializeProgressBar(TotalFileSize(oFileDownloadList), 1, true, m_oALThreadHelper);
                RunDelegateOnThreadedUI(
                    m_oALThreadHelper.oThreadedUI,
                    m_oALThreadHelper.oDUpdateStatus,
                    ZALDETIA.AutoloaderLib.Resources.Strings.ConnectingToTheServer);
                m_oDownloadInfo.Initialize(m_nTotalChunks, 0, 0, m_fLastAvgTransferRate);
                RunDelegateOnThreadedUI(
                    m_oALThreadHelper.oThreadedUI,
                    m_oALThreadHelper.oDSetPercentCompleted,
                    m_oDownloadInfo.PercentCompleted.ToString());                              
                RunDelegateOnThreadedUI(
                    m_oALThreadHelper.oThreadedUI,
                    m_oALThreadHelper.oDSetEstTimeLeft, 
                    m_oDownloadInfo.EstTimeLeft);
                RunDelegateOnThreadedUI(
                    m_oALThreadHelper.oThreadedUI,
                    m_oALThreadHelper.oDSetTransferRate,
                    m_fLastAvgTransferRate.ToString("f2")); 

                // Centerpoint Configurators Table Update
                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.ConfiguratorsEntry))
                {
                    if (alConfigurators.Count > 0 & bCheckForPKUpdate)
                    {
                        if(RunningFromService)
                        {
                            blnConfigurators = true;
                            oAutoloaderLib.PostMessageToLogFile("Skipping Configurators table in Centerpoint local DB while running from the service.", "Autoloader.PerformUpdatePass");
                        }
                        else
                        {
                            blnConfigurators = true;

                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetFileType,
                                ZALDETIA.AutoloaderLib.Resources.Strings.UpdatingConfiguratorsEntry);
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetFileName,
                                oAutoloaderLib.CenterpointDatabaseFileName);
                            RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDSetupSetupProgressBar, 0, 1, 1);

                            for (int i = 0; i < alConfigurators.Count; i++)
                            {
                                AutoloaderLib.ConfiguratorStruct csTmp = (AutoloaderLib.ConfiguratorStruct)alConfigurators[i];
                                switch (csTmp.Action)
                                {
                                    case AutoloaderLib.ConfiguratorAction.New:
                                        oAutoloaderLib.PostMessageToLogFile("Adding the Configurators record for " + csTmp.ConfiguratorName, "Autoloader.PerformUpdatePass");
                                        blnConfigurators = blnConfigurators & oAutoloaderLib.AddNewConfigurator(csTmp);
                                        break;
                                    case AutoloaderLib.ConfiguratorAction.Edit:
                                        oAutoloaderLib.PostMessageToLogFile("Editing the Configurators record for " + csTmp.ConfiguratorName, "Autoloader.PerformUpdatePass");
                                        blnConfigurators = blnConfigurators & oAutoloaderLib.EditConfigurator(csTmp);
                                        break;
                                    case AutoloaderLib.ConfiguratorAction.UpdateVersion:
                                        oAutoloaderLib.PostMessageToLogFile("Updating the version of the Configurators record for " + csTmp.ConfiguratorName, "Autoloader.PerformUpdatePass");
                                        if (oAutoloaderLib.IsCurrentPKVerExist(csTmp.ConfiguratorID, csTmp.PKNewVersion) != System.Guid.Empty)
                                        {
                                            blnConfigurators = blnConfigurators & oAutoloaderLib.UpdateConfiguratorPKVersion(csTmp);
                                        }
                                        break;
                                    default:
                                        break;
                                }
                            }
                            RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateProgressBar, null);
                            RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateTotalProgressBar, null);
                        }
                    }
                    else
                    {
                        blnConfigurators = true;
                        oAutoloaderLib.PostMessageToLogFile("No Configurators table in Centerpoint local DB needs to be updated", "Autoloader.PerformUpdatePass");
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnConfigurators = true;
                }

                // Reporting DB
                // We must do this before we process the ZipFiles because the updated
                // DB might contain a pointer to a new zip file
                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.ReportingDB))
                {
                    m_sAutoloaderErrorMessage = null;
                    if ((oCacheRoleFailedSections & AutoloaderSectionsThatCanFail.ReportingDatabase) == 0)
                    {
                        if (this.IsUpdateRepotingDB)
                        {
                            oAutoloaderLib.PostMessageToLogFile("Attempting to update Reporting DB", "Autoloader.PerformUpdatePass");
                            ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.ReportingDB));

                            blnReportingDb = this.GetReportingDB(m_oALThreadHelper, skipPreviousDownload, this.ReportingDBVersion, this.ReportingDBReleaseDate);
                            if (blnReportingDb)
                            {
                                m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                            }
                            else
                            {
                                m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                                this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                            }
                        }
                        else
                        {
                            blnReportingDb = true;
                            oAutoloaderLib.PostMessageToLogFile("No Reporting database update needed", "Autoloader.PerformUpdatePass");
                        }

                        string reportingDBFileName = Path.Combine(RootDirectory, "Reporting.mdb");
                        if (blnReportingDb && oAutoloaderLib.ReportingDatabaseIsSQLite(RootDirectory))
                        {
                            if (File.Exists(reportingDBFileName))
                            {
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDUpdateStatus,
                                    ZALDETIA.AutoloaderLib.Resources.Strings.DeletingOldReporting);
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetFileName, @"--");
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetEstTimeLeft,
                                    ZALDETIA.AutoloaderLib.Resources.Strings.Deleting);
                                File.Delete(reportingDBFileName);
                            }

                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDUpdateStatus,
                                ZALDETIA.AutoloaderLib.Resources.Strings.CreatingReportingDatFile);
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetFileName, @"--");
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetEstTimeLeft,
                                ZALDETIA.AutoloaderLib.Resources.Strings.Creating);
                            oAutoloaderLib.CreateReportingDatFile(RootDirectory);
                        }
                    }
                    else
                    {
                        blnReportingDb = false;
                        m_sAutoloaderErrorMessage = "Unable to update Reporting database.  User role is set to cache user and Reporting database is not in the cache.";
                        oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.PerformUpdatePass", true);
                        m_lAutoloaderUpdateRecords.RecordUpdateError(Convert.ToInt32(UpdateTypes.ReportingDB), m_sAutoloaderErrorMessage);
                        this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnReportingDb = true;
                }

                // Application task
                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.Application))
                {
                    m_sAutoloaderErrorMessage = null;
                    if ((oCacheRoleFailedSections & AutoloaderSectionsThatCanFail.ApplicationFiles) == 0)
                    {
                        if (IsAppFiles)
                        {
                            ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.Application));
                            oAutoloaderLib.PostMessageToLogFile("Attempting to update application files...", "Autoloader.PerformUpdatePass");
                            blnAppFiles = this.UpdateApplicationFiles(m_oALThreadHelper, skipPreviousDownload);

                            if (skipPreviousDownload & blnAppFiles & !RunningFromService)
                            {
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDUpdateStatus,
                                    ZALDETIA.AutoloaderLib.Resources.Strings.CopyingAllFilesToDestination);
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetFileName, @"--");
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetEstTimeLeft,
                                    ZALDETIA.AutoloaderLib.Resources.Strings.Copying);
                                blnFilesCopied = CopyFilesToDestination();

                                m_oDownloadInfo.UpdatePercentCompleted();
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetEstTimeLeft,
                                    m_oDownloadInfo.EstTimeLeft);
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetPercentCompleted,
                                    m_oDownloadInfo.PercentCompleted.ToString());
                                RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateTotalProgressBar, null);
                            }

                            if (skipPreviousDownload & blnAppFiles & !RunningFromService &
                                !m_bChangeCenterpointDBPassword & !m_bConvertCenterpointDB &
                                oAutoloaderLib.DataProviderType == DataProviderType.SQLCE)
                            {
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDDisableCancelBtn,
                                    null); // Prevent aborting update when compacting
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDUpdateStatus,
                                    ZALDETIA.AutoloaderLib.Resources.Strings.CompactingLocalDatabase);
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetFileName,
                                    Path.GetFileName(@"\Centerpoint.sdf"));
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetFileType, @"--");
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetEstTimeLeft,
                                    ZALDETIA.AutoloaderLib.Resources.Strings.Compacting
                                    );
                                string sLogMessage;
                                ZALDETIA.AutoloaderLib.DBFactory.CompactDatabase(oAutoloaderLib.DataProviderType, RootDirectory + @"\Centerpoint.sdf", out sLogMessage);
                                oAutoloaderLib.PostMessageToLogFile(sLogMessage, "Autoloader.PerformUpdatePass");
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDEnableCancelBtn,
                                    null);
                            }

                            if (blnAppFiles)
                            {
                                m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                            }
                            else
                            {
                                m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                                this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                            }
                        }
                        else
                        {
                            blnAppFiles = true;
                            oAutoloaderLib.PostMessageToLogFile("Application update not needed", "Autoloader.PerformUpdatePass");
                        }
                    }
                    else
                    {
                        blnAppFiles = false;
                        m_sAutoloaderErrorMessage = "Unable to update application files.  User role is set to cache user and required application files are not in the cache.";
                        oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.PerformUpdatePass", true);
                        m_lAutoloaderUpdateRecords.RecordUpdateError(Convert.ToInt32(UpdateTypes.Application), m_sAutoloaderErrorMessage);
                        this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                    }
                }
                else
                {
                    blnAppFiles = true;
                }

                if (bRemovedAllPKVendorDBs)
                {
                    if (blnAppFiles)
                    {
                        foreach (PKVendorAutoloaderInformation oPKVendorAutoloaderInformation in
                                 this.m_oPKVendorClientsDBUpdateInformation)
                        {
                            if (oPKVendorAutoloaderInformation.DeleteLocalPKVendorClientsDB)
                            {
                                string pkVendorClientDBFullPath = oAutoloaderLib.GetPKVendorClientDBLocation(
                                    oAutoloaderLib.DataProviderType,
                                    oPKVendorAutoloaderInformation.PKVendorInfoFromWebServices.BackendName);
                                string centerpointDatName = pkVendorClientDBFullPath.Substring(
                                    0,
                                    pkVendorClientDBFullPath.Length - 4) + @".dat";
                                bool bDeletedCenterpointDat  =false;
                                if (System.IO.File.Exists(pkVendorClientDBFullPath))
                                {
                                    try
                                    {
                                        File.Delete(pkVendorClientDBFullPath);
                                    }
                                    catch
                                    {
                                        bPKVendorDBsResult = false;
                                        bDeletedCenterpointDat = true;
                                        oAutoloaderLib.PostMessageToLogFile("Failed to delete PK vendor client DB: " + pkVendorClientDBFullPath, "Autoloader.StartUpdate");
                                    }
                                }

                                if (!bDeletedCenterpointDat && System.IO.File.Exists(centerpointDatName))
                                {
                                    try
                                    {
                                        File.Delete(centerpointDatName);
                                    }
                                    catch
                                    {
                                        bPKVendorDBsResult = false;
                                        bDeletedCenterpointDat = true;
                                        oAutoloaderLib.PostMessageToLogFile("Failed to delete PK vendor client DB DAT file: " + centerpointDatName, "Autoloader.StartUpdate");
                                    }
                                }
                            }
                        } 
                    }
                    else
                    {
                        bPKVendorDBsResult = false;
                    }
                }

                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.DBIntegration))
                {
                    if (IsUpdateDBIntegration)
                    {
                        blnDBIntegrationNeedsToBeDownloaded = CheckForDatabaseUpdate(m_oALThreadHelper, skipPreviousDownload, arDBIntegration, alDBIntegrationXml);
                    }
                    if ((oCacheRoleFailedSections & AutoloaderSectionsThatCanFail.DBIntegrationDatabases) == 0)
                    {
                        if (blnDBIntegrationNeedsToBeDownloaded)
                        {
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetEstTimeLeft,
                                ZALDETIA.AutoloaderLib.Resources.Strings.Updating
                                );

                            m_sAutoloaderErrorMessage = null;
                            oAutoloaderLib.PostMessageToLogFile("Attempting to update DB Integration Tables...", "Autoloader.PerformUpdatePass");
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetFileType,
                                ZALDETIA.AutoloaderLib.Resources.Strings.DatabaseIntegration
                                );
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDUpdateStatus,
                                ZALDETIA.AutoloaderLib.Resources.Strings.UpdatingDatabases
                                );
                            blnDBIntegrationDb = UpdateDatabase(m_oALThreadHelper, skipPreviousDownload, arDBIntegration, alDBIntegrationXml, AutoloaderLib.Shared.NodeTypes.Databases);

                            this.m_oDownloadInfo.UpdatePercentCompleted();
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetEstTimeLeft,
                                this.m_oDownloadInfo.EstTimeLeft
                                );
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetPercentCompleted,
                                m_oDownloadInfo.PercentCompleted.ToString());

                            if (!blnDBIntegrationDb)
                            {
                                this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                            }
                        }
                        else
                        {
                            oAutoloaderLib.PostMessageToLogFile("No DB Integration updates needed", "Autoloader.PerformUpdatePass");
                            blnDBIntegrationDb = true;
                        }
                    }
                    else
                    {
                        blnDBIntegrationDb = false;
                        m_sAutoloaderErrorMessage = "Unable to update DB integration files.  User role is set to cache user and DB integration files are not in the cache.";
                        oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.PerformUpdatePass", true);
                        m_lAutoloaderUpdateRecords.RecordUpdateError(Convert.ToInt32(UpdateTypes.Databases), m_sAutoloaderErrorMessage);
                        this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnDBIntegrationDb = true;
                }

                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.BrandedDatabase))
                {
                    m_sAutoloaderErrorMessage = null;
                    if (IsUpdateBrandedDatabases)
                    {
                        blnBrandedDbsNeedsToBeDownloaded = CheckForDatabaseUpdate(m_oALThreadHelper, skipPreviousDownload, BrandedDatabases, BrandedDatabasesXml);
                    }
                    if ((oCacheRoleFailedSections & AutoloaderSectionsThatCanFail.DBIntegrationDatabases) == 0)
                    {
                        if (blnBrandedDbsNeedsToBeDownloaded)
                        {
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetEstTimeLeft,
                                ZALDETIA.AutoloaderLib.Resources.Strings.Updating
                                );

                            oAutoloaderLib.PostMessageToLogFile("Attempting to update branded database tables...", "Autoloader.PerformUpdatePass");
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetFileType,
                                ZALDETIA.AutoloaderLib.Resources.Strings.BrandedDatabase
                                );
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDUpdateStatus,
                                ZALDETIA.AutoloaderLib.Resources.Strings.UpdatingBrandedDatabases
                                );
                            blnBrandedDb = UpdateDatabase(m_oALThreadHelper, skipPreviousDownload, BrandedDatabases, BrandedDatabasesXml, AutoloaderLib.Shared.NodeTypes.BrandedDatabases);

                            this.m_oDownloadInfo.UpdatePercentCompleted();
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetEstTimeLeft,
                                this.m_oDownloadInfo.EstTimeLeft
                                );
                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetPercentCompleted,
                                m_oDownloadInfo.PercentCompleted.ToString());

                            if (!blnBrandedDb)
                            {
                                this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                            }
                        }
                        else
                        {
                            oAutoloaderLib.PostMessageToLogFile("No branded database updates needed", "Autoloader.PerformUpdatePass");
                            blnBrandedDb = true;
                        }
                    }
                    else
                    {
                        blnBrandedDb = false;
                        m_sAutoloaderErrorMessage = "Unable to update DB integration files.  User role is set to cache user and DB integration files are not in the cache.";
                        oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.PerformUpdatePass", true);
                        m_lAutoloaderUpdateRecords.RecordUpdateError(Convert.ToInt32(UpdateTypes.BrandedDatabases), m_sAutoloaderErrorMessage);
                        this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnBrandedDb = true;
                }

                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.SqlToAccess))
                {
                    m_sAutoloaderErrorMessage = null;

                    if (true == IsUpdateSqlToAccessDatabases)
                    {
                        var isInternalUser = oAutoloaderLib.IsUserInternal(this.UserID);
                        blnSqlToAccessDatabasesNeedsToBeDownloaded = this.AnySQLToAccessDatabasesHaveDownloadableUpdates(isInternalUser);

                        if ((oCacheRoleFailedSections & AutoloaderSectionsThatCanFail.SQLToAccessDatabases) == 0)
                        {
                            if (blnSqlToAccessDatabasesNeedsToBeDownloaded)
                            {
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetEstTimeLeft,
                                    ZALDETIA.AutoloaderLib.Resources.Strings.Updating
                                    );

                                ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.SqlToAccessDatabases));

                                oAutoloaderLib.PostMessageToLogFile("Attempting to update SQL To Access Tables...", "Autoloader.PerformUpdatePass");
                                blnSqlToAccessDatabasesDownloaded = UpdateSqlToAccess(m_oALThreadHelper, isInternalUser);

                                this.m_oDownloadInfo.UpdatePercentCompleted();
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetEstTimeLeft,
                                    this.m_oDownloadInfo.EstTimeLeft
                                    );
                                RunDelegateOnThreadedUI(
                                    m_oALThreadHelper.oThreadedUI,
                                    m_oALThreadHelper.oDSetPercentCompleted,
                                    m_oDownloadInfo.PercentCompleted.ToString());

                                if (blnSqlToAccessDatabasesDownloaded)
                                {
                                    m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                                }
                                else
                                {
                                    m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                                    this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                                }
                            }
                        }
                        else
                        {
                            blnSqlToAccessDatabasesDownloaded = false;
                            m_sAutoloaderErrorMessage = "Unable to update SQL To Access files.  User role is set to cache user and SQL To Access files are not in the cache.";
                            oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.PerformUpdatePass", true);
                            m_lAutoloaderUpdateRecords.RecordUpdateError(Convert.ToInt32(UpdateTypes.SqlToAccessDatabases), m_sAutoloaderErrorMessage);
                            this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                        }
                    }
                    if (!blnSqlToAccessDatabasesNeedsToBeDownloaded)
                    {
                        oAutoloaderLib.PostMessageToLogFile("No SQL To Access updates needed", "Autoloader.PerformUpdatePass");
                        blnSqlToAccessDatabasesDownloaded = true;
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnSqlToAccessDatabasesDownloaded = true;
                }

                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.Additional))
                {
                    m_sAutoloaderErrorMessage = null;

                    if (m_alAdditionalDownloads != null && m_alAdditionalDownloads.Count > 0)
                    {
                        ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.AdditionalFile));

                        // Process each file list
                        foreach (AutoloaderLib.FileStructList oFileList in m_alAdditionalDownloads)
                        {
                            ZALDETIA.AutoloaderLib.DownloadSources downloadSource = ZALDETIA.AutoloaderLib.DownloadSources.None;

                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetEstTimeLeft,
                                ZALDETIA.AutoloaderLib.Resources.Strings.Updating
                                );

                            oAutoloaderLib.PostMessageToLogFile("Attempting to update " + oFileList.ListName + " files.", "Autoloader.PerformUpdatePass");

                            List<string> oConfiguratorCacheValidationErrors = new List<string>();

                            if (this.UpdateFileList(m_oALThreadHelper, oFileList, ref oConfiguratorCacheValidationErrors, ref downloadSource))
                            {
                                oAutoloaderLib.PostMessageToLogFile(oFileList.ListName + " files successfully updated." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass");
                            }
                            else
                            {
                                blnAdditionalDownloads = false;
                                oAutoloaderLib.PostMessageToLogFile("Error updating " + oFileList.ListName + " files." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass", true);
                            }

                            if (oConfiguratorCacheValidationErrors.Count > 0)
                            {
                                oAutoloaderLib.LogCacheValidationErrors(oConfiguratorCacheValidationErrors, null, null, this.m_alCacheValidationErrors);
                            }
                        }

                        if (blnAdditionalDownloads == true)
                        {
                            m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                        }
                        else
                        {
                            m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                            this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                        }
                    }
                    else
                    {
                        oAutoloaderLib.PostMessageToLogFile("No additional downloads needed", "Autoloader.PerformUpdatePass");
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnAdditionalDownloads = true;
                }

                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.BrandedDatabaseAdditional))
                {
                    m_sAutoloaderErrorMessage = null;

                    if (m_alAdditionalBrandedDatabaseDownloads != null && m_alAdditionalBrandedDatabaseDownloads.Count > 0)
                    {
                        ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.AdditionalBrandedDatabases));

                        // Process each file list
                        foreach (AutoloaderLib.FileStructList oFileList in m_alAdditionalBrandedDatabaseDownloads)
                        {
                            ZALDETIA.AutoloaderLib.DownloadSources downloadSource = ZALDETIA.AutoloaderLib.DownloadSources.None;

                            RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDSetEstTimeLeft,
                                ZALDETIA.AutoloaderLib.Resources.Strings.Updating
                                );

                            oAutoloaderLib.PostMessageToLogFile("Attempting to update " + oFileList.ListName + " files.", "Autoloader.PerformUpdatePass");

                            List<string> oConfiguratorCacheValidationErrors = new List<string>();

                            if (this.UpdateFileList(m_oALThreadHelper, oFileList, ref oConfiguratorCacheValidationErrors, ref downloadSource))
                            {
                                oAutoloaderLib.PostMessageToLogFile(oFileList.ListName + " files successfully updated." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass");
                            }
                            else
                            {
                                blnBrandedDbAdditionalDownloads = false;
                                oAutoloaderLib.PostMessageToLogFile("Error updating " + oFileList.ListName + " files." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass", true);
                            }

                            if (oConfiguratorCacheValidationErrors.Count > 0)
                            {
                                oAutoloaderLib.LogCacheValidationErrors(oConfiguratorCacheValidationErrors, null, null, this.m_alCacheValidationErrors);
                            }
                        }

                        if (blnBrandedDbAdditionalDownloads == true)
                        {
                            m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                        }
                        else
                        {
                            m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                            this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                        }
                    }
                    else
                    {
                        oAutoloaderLib.PostMessageToLogFile("No additional downloads needed", "Autoloader.PerformUpdatePass");
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnBrandedDbAdditionalDownloads = true;
                }

                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.ZipFiles))
                {
                    m_sAutoloaderErrorMessage = null;

                    if ((oCacheRoleFailedSections & AutoloaderSectionsThatCanFail.VersionedZipFiles) == 0)
                    {
                        if (m_alZipFileDownloads != null && m_alZipFileDownloads.Count > 0)
                        {
                            foreach (ZipFileStruct zfs in m_alZipFileDownloads)
                            {
                                if (oAutoloaderLib.SkipImages && zfs.FileName.StartsWith("Images") && zfs.FileName.Contains(".zip"))
                                {
                                    // skip image zips
                                    continue;
                                }

                                ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.ZipFile));

                                if (zfs.Open && zfs.CurrentUserHasAccessToBrand)
                                {
                                    int iServerFileVersion = zfs.Version;
                                    int iLocalFileVersion = oAutoloaderLib.GetZipFileVersion(zfs.FileName);
                                    bool bUpdateFile = (iServerFileVersion > iLocalFileVersion);

                                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                                    {
                                        return;
                                    }

                                    RunDelegateOnThreadedUI(
                                        m_oALThreadHelper.oThreadedUI,
                                        m_oALThreadHelper.oDSetEstTimeLeft,
                                        ZALDETIA.AutoloaderLib.Resources.Strings.Updating
                                        );

                                    oAutoloaderLib.PostMessageToLogFile("Attempting to update " + zfs.FileName, "Autoloader.PerformUpdatePass");
                                    if (zfs.FullRelease)
                                    {
                                        try
                                        {
                                            // Collect the base paths of other zip files nested below this one
                                            List<string> nestedBasePaths = new List<string>();
                                            foreach (ZipFileStruct otherZfs in m_alZipFileDownloads)
                                            {
                                                if (!zfs.BasePath.Equals(otherZfs.BasePath) && otherZfs.BasePath.StartsWith(zfs.BasePath) && !nestedBasePaths.Contains(otherZfs.BasePath))
                                                {
                                                    nestedBasePaths.Add(otherZfs.BasePath);
                                                }
                                            }

                                            // if zip is a full release (not a core), we need to delete all the existing files and subfolders
                                            // that exist in the zip file.
                                            oAutoloaderLib.PostMessageToLogFile("Removing existing files for : " + zfs.FileName, "Autoloader.PerformUpdatePass");
                                            if (!RunningFromService && bUpdateFile)
                                            {
                                                if (!oAutoloaderLib.CleanDirectory(zfs, nestedBasePaths))
                                                {
                                                    oAutoloaderLib.PostMessageToLogFile("Warning - failed to remove existing files for : " + zfs.FileName, "Autoloader.PerformUpdatePass", true);
                                                }
                                            }
                                        }
                                        catch
                                        {
                                            oAutoloaderLib.PostMessageToLogFile("Warning - failed to remove existing files for : " + zfs.FileName, "Autoloader.PerformUpdatePass", true);
                                        }
                                    }

                                    ZALDETIA.AutoloaderLib.DownloadSources downloadSource = ZALDETIA.AutoloaderLib.DownloadSources.None;

                                    if (this.UpdateFileWithManualFileCheck(
                                        m_oALThreadHelper,
                                        zfs,
                                        (RunningFromService || bUpdateFile),
                                        out downloadSource,
                                        oAutoloaderLib.CacheRole != AutoloaderLib.CacheRoles.UpdateFromCacheOnly))
                                    {
                                        oAutoloaderLib.PostMessageToLogFile(zfs.FileName + " successfully updated." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass");

                                        if (oUpdateRecord != null)
                                        {
                                            // calculate what part of the brand hierarchy has been updated
                                            var updatedBrand = string.Empty;
                                            if (zfs.BasePath.Contains("Images\\"))
                                            {
                                                updatedBrand = zfs.BasePath.Substring(zfs.BasePath.IndexOf("Images\\")+7);
                                                if (updatedBrand.Contains("\\"))
                                                {
                                                    updatedBrand = updatedBrand.Substring(0, updatedBrand.IndexOf("\\"));
                                                }
                                            } 
                                            
                                            oUpdateRecord.RecordBrandProcessed(updatedBrand);
                                            oUpdateRecord.PKVersion = zfs.Version;
                                            m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                                        }
                                    }
                                    else
                                    {
                                        blnZipFiles = false;
                                        m_sAutoloaderErrorMessage = "Error updating " + zfs.FileName + "." + "[" + "Download Source: " + downloadSource.ToString() + "]";
                                        oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.PerformUpdatePass", true);
                                        m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                                    }
                                }
                            }
                            
                            if (!blnZipFiles)
                            {
                                this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                            }
                        }
                        else
                        {
                            oAutoloaderLib.PostMessageToLogFile("No Zip file downloads needed", "Autoloader.PerformUpdatePass");
                        }
                    }
                    else
                    {
                        blnZipFiles = false;
                        m_sAutoloaderErrorMessage = "Unable to update versioned zip files.  User role is set to cache user and versioned zip files are not in the cache.";
                        oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.PerformUpdatePass", true);
                        m_lAutoloaderUpdateRecords.RecordUpdateError(Convert.ToInt32(UpdateTypes.ZipFile), m_sAutoloaderErrorMessage);
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnZipFiles = true;
                }

                // Configurator task
                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.Configurator))
                {
                    m_sAutoloaderErrorMessage = null;

                    if (blnConfigurator)
                    {
                        oAutoloaderLib.PostMessageToLogFile("Attempting to update configurator...", "Autoloader.PerformUpdatePass");
                        blnConfigurator = UpdateConfiguratorOrPK(m_oALThreadHelper, skipPreviousDownload, false, oFileDownloadList, oConfigurationVersionList, oPKVersionList);
                    }
                    else
                    {
                        blnConfigurator = true;
                        oAutoloaderLib.PostMessageToLogFile("No Configurator update needed", "Autoloader.PerformUpdatePass");
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }
                else
                {
                    blnConfigurator = true;
                }

                // PK File
                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.PK))
                {
                    ProcessPKAccessDirectory();

                    //If no cache role failure for pk, then try to update it
                    m_sAutoloaderErrorMessage = null;
                    if ((oCacheRoleFailedSections & AutoloaderSectionsThatCanFail.PKFiles) == 0)
                    {
                        if (blnPK)
                        {
                            oAutoloaderLib.PostMessageToLogFile("Attempting to update product knowledge", "Autoloader.PerformUpdatePass");

                            blnPK = UpdateConfiguratorOrPK(m_oALThreadHelper, skipPreviousDownload, true, oFileDownloadList, oConfigurationVersionList, oPKVersionList);
                            if (blnPK && !oAutoloaderLib.AutoPKManagementRunIndependentOfPKUpdate)
                            {
                                PerformPKManagement(m_oALThreadHelper);
                            }
                        }
                        else
                        {
                            blnPK = true;
                            oAutoloaderLib.PostMessageToLogFile("No Product Knowledge update needed", "Autoloader.PerformUpdatePass");
                        }
                    }
                    else
                    {
                        blnPK = false;
                        m_sAutoloaderErrorMessage = "Unable to update product knowledge.  User role is set to cache user and product knowledge is not in the cache.";
                        oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.PerformUpdatePass", true);
                        m_lAutoloaderUpdateRecords.RecordUpdateError(Convert.ToInt32(UpdateTypes.PK), m_sAutoloaderErrorMessage);
                        this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }

                    if (blnPK && oAutoloaderLib.AutoPKManagementRunIndependentOfPKUpdate)
                    {
                        PerformPKManagement(m_oALThreadHelper);
                    }
                }
                else
                {
                    blnPK = true;
                }

                if (blnAllComponents || ComponentsToRun.Contains(ProcessType.FilteringRules))
                {
                    if ((oCacheRoleFailedSections & AutoloaderSectionsThatCanFail.CentralizedFilteringRules) == 0)
                    {
                        if (this.m_alCentralizedFilteringRuleDownloads != null && this.m_alCentralizedFilteringRuleDownloads.Count > 0)
                        {
                            foreach (ZipFileStruct zfs in m_alCentralizedFilteringRuleDownloads)
                            {
                                ZALDETIA.AutoloaderLib.Shared.AutoloaderServerSideUpdateRecord oUpdateRecord = m_lAutoloaderUpdateRecords.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CentralizedProductFilteringRules));

                                ZALDETIA.AutoloaderLib.DownloadSources downloadSource = ZALDETIA.AutoloaderLib.DownloadSources.None;

                                if (zfs.CurrentUserHasAccessToBrand)
                                {
                                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                                    {
                                        return;
                                    }

                                    RunDelegateOnThreadedUI(
                                        m_oALThreadHelper.oThreadedUI,
                                        m_oALThreadHelper.oDSetEstTimeLeft,
                                        ZALDETIA.AutoloaderLib.Resources.Strings.Updating
                                        );

                                    oAutoloaderLib.PostMessageToLogFile("Attempting to update centralized filtering rules for brand ID " + zfs.BrandID, "Autoloader.PerformUpdatePass");

                                    if (!RunningFromService)
                                    {
                                        try
                                        {
                                            oAutoloaderLib.PostMessageToLogFile(string.Format("Removing existing centralized filtering rule files for brand ID : {0}", zfs.BrandID), "Autoloader.PerformUpdatePass");
                                            if (!oAutoloaderLib.CleanDirectory(zfs, new List<string>()))
                                            {
                                                oAutoloaderLib.PostMessageToLogFile("Warning - failed to remove existing centralized filtering rule files for brand ID : " + zfs.BrandID, "Autoloader.PerformUpdatePass", true);
                                            }
                                        }
                                        catch
                                        {
                                            oAutoloaderLib.PostMessageToLogFile("Warning - failed to remove existing centralized filtering rule files for brand ID : " + zfs.BrandID, "Autoloader.PerformUpdatePass", true);
                                        }
                                    }

                                    var cacheOnlyUpdate = this.oAutoloaderLib.CacheRole == CacheRoles.UpdateFromCacheOnly;
                                    var centralizedFolder = @"\centerpoint" + zfs.BasePath + @"\" + zfs.Version;                                    
                                    var skipCacheOnly = !cacheOnlyUpdate || (cacheOnlyUpdate && oAutoloaderLib.CPFRulesSkipCacheOnly);

                                    if (UpdateFile(m_oALThreadHelper, zfs, (RunningFromService || RunningFromService == false), out downloadSource, skipCacheOnly, centralizedFolder, false))
                                    {
                                        if (oUpdateRecord != null)
                                        {
                                            var backendname = zfs.BrandID == 0 ? "MainPK" : oAutoloaderLib.GetBackendNameFromBrandID(Convert.ToInt32(zfs.BrandID));                                                                                       
                                            oUpdateRecord.RecordBrandProcessed(backendname);
                                            oUpdateRecord.PKVersion = zfs.Version;
                                            m_lAutoloaderUpdateRecords.RecordUpdateFinished(oUpdateRecord);
                                        }

                                        if (zfs.SkipRuleUpdate)
                                        {
                                            if (m_lAutoLoaderDownloadLogs == null)
                                            {
                                                m_lAutoLoaderDownloadLogs = new ZALDETIA.AutoloaderLib.Shared.AutoLoaderUpdateLogList(this.SessionID);
                                            }

                                            ZALDETIA.AutoloaderLib.Shared.AutoLoaderUpdateLog oAutoLoaderUpdateLog = new ZALDETIA.AutoloaderLib.Shared.AutoLoaderUpdateLog(m_gMachineID, zfs.BrandID,
                                                                                         zfs.Version, ZALDETIA.AutoloaderLib.Shared.VersionType.CentralizedProductFilterVersion, DateTime.Now);

                                            m_lAutoLoaderDownloadLogs.Add(oAutoLoaderUpdateLog);

                                            oAutoloaderLib.PostMessageToLogFile("No local database updates required for centralized filtering rules brand ID " + zfs.BrandID + "." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass");
                                        }
                                        else
                                        {
                                            if (oAutoloaderLib.InsertCenteralizedProductFilteringRule(zfs)) 
                                            {
                                                if (m_lAutoLoaderDownloadLogs == null)
                                                {
                                                    m_lAutoLoaderDownloadLogs = new ZALDETIA.AutoloaderLib.Shared.AutoLoaderUpdateLogList(this.SessionID);
                                                }

                                                ZALDETIA.AutoloaderLib.Shared.AutoLoaderUpdateLog oAutoLoaderUpdateLog = new ZALDETIA.AutoloaderLib.Shared.AutoLoaderUpdateLog(m_gMachineID, zfs.BrandID,
                                                                                             zfs.Version, ZALDETIA.AutoloaderLib.Shared.VersionType.CentralizedProductFilterVersion, DateTime.Now);

                                                m_lAutoLoaderDownloadLogs.Add(oAutoLoaderUpdateLog);
                                                oAutoloaderLib.PostMessageToLogFile("Centralized filtering rules for brand ID " + zfs.BrandID + " successfully updated." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass");
                                            }
                                            else
                                            {
                                                blnCentralizedFilteringRules = false;
                                                oAutoloaderLib.PostMessageToLogFile("Error inserting database record for centralized filtering rules for brand ID " + zfs.BrandID + "." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass", true);
                                                this.m_sAutoloaderErrorMessage = "Error inserting database record for centralized filtering rules for brand ID " + zfs.BrandID + "." + "[" + "Download Source: " + downloadSource.ToString() + "]";
                                                m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                                            }
                                        }
                                    }
                                    else
                                    {
                                        blnCentralizedFilteringRules = false;
                                        oAutoloaderLib.PostMessageToLogFile("Error updating centralized filtering rules for brand ID " + zfs.BrandID + "." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass", true);
                                        this.m_sAutoloaderErrorMessage = "Error updating centralized filtering rules for brand ID " + zfs.BrandID + "." + "[" + "Download Source: " + downloadSource.ToString() + "]";
                                        m_lAutoloaderUpdateRecords.RecordUpdateError(oUpdateRecord, m_sAutoloaderErrorMessage);
                                    }
                                }
                                else
                                {
                                    oAutoloaderLib.PostMessageToLogFile("Centralized filtering rule is available but was not updated. User does not have access to brand ID " + zfs.BrandID + "." + "[" + "Download Source: " + downloadSource.ToString() + "]", "Autoloader.PerformUpdatePass", true);
                                }
                            }

                            if (!blnCentralizedFilteringRules)
                            {
                                this.m_eAutoloaderProgressStatus = ZALDETIA.AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes.Unsuccessful;
                            }
                        }
                        else
                        {
                            oAutoloaderLib.PostMessageToLogFile("No centralized product filtering rule downloads needed", "Autoloader.PerformUpdatePass");
                        }
                    }
                    else
                    {
                        blnCentralizedFilteringRules = false;
                        m_sAutoloaderErrorMessage = "Unable to update centralized product filtering rule zip files.  User role is set to cache user and versioned files are not in the cache.";
                        oAutoloaderLib.PostMessageToLogFile(m_sAutoloaderErrorMessage, "Autoloader.PerformUpdatePass", true);
                        m_lAutoloaderUpdateRecords.RecordUpdateError(Convert.ToInt32(UpdateTypes.CentralizedProductFilteringRules), m_sAutoloaderErrorMessage);
                    }
                }
                else
                {
                    blnCentralizedFilteringRules = true;
                }

                if (blnAllComponents)
                {
                    var specifiedFilesToDelete = this.GetSpecifiedFilesToDelete();

                    if (specifiedFilesToDelete.Count > 0)
                    {
                        RunDelegateOnThreadedUI(
                                m_oALThreadHelper.oThreadedUI,
                                m_oALThreadHelper.oDUpdateStatus,
                                ZALDETIA.AutoloaderLib.Resources.Strings.DeletingAllSpecifiedFilesAtDestination);
                        RunDelegateOnThreadedUI(
                            m_oALThreadHelper.oThreadedUI,
                            m_oALThreadHelper.oDSetFileName, @"--");
                        RunDelegateOnThreadedUI(
                            m_oALThreadHelper.oThreadedUI,
                            m_oALThreadHelper.oDSetEstTimeLeft,
                            ZALDETIA.AutoloaderLib.Resources.Strings.Deleting);
                        oAutoloaderLib.PostMessageToLogFile("Attempting to delete unwanted files and directories...", "Autoloader.PerformUpdatePass");
                        DeleteFromFileList(specifiedFilesToDelete);

                        m_oDownloadInfo.UpdatePercentCompleted();
                        RunDelegateOnThreadedUI(
                            m_oALThreadHelper.oThreadedUI,
                            m_oALThreadHelper.oDSetEstTimeLeft,
                            m_oDownloadInfo.EstTimeLeft);
                        RunDelegateOnThreadedUI(
                            m_oALThreadHelper.oThreadedUI,
                            m_oALThreadHelper.oDSetPercentCompleted,
                            m_oDownloadInfo.PercentCompleted.ToString());
                        RunDelegateOnThreadedUI(m_oALThreadHelper.oThreadedUI, m_oALThreadHelper.oDUpdateTotalProgressBar, null);
                    }
                    else
                    {
                        oAutoloaderLib.PostMessageToLogFile("No files need to be deleted", "Autoloader.PerformUpdatePass");
                    }

                    if (m_oALThreadHelper.oThreadedUI.Canceled)
                    {
                        return;
                    }
                }

                // This code takes care of deleting temporary directories.
                // Only perform this if we're the one who began the first update
                // process.  If we're a restart the first updater will take care
                // of deleting the Temp directory.
                if (m_bIsFirstAutoloader && blnConfigurator & blnAppFiles & blnPK & blnZipFiles &&
                    Directory.Exists(this.TempDirectory))
                {
                    oAutoloaderLib.PostMessageToLogFile("Deleting Temp Directory", "Autoloader.PerformUpdatePass");
                    try
                    {
                        Directory.Delete(TempDirectory, true);
                        if(this.m_alPreviousTempDirectories.Count >0)
                        {
                            oAutoloaderLib.PostMessageToLogFile("Deleting previous temp directories", "Autoloader");
                            foreach(string sCurrentTemp in m_alPreviousTempDirectories)
                            {
                                if(Directory.Exists(sCurrentTemp))
                                {
                                    Directory.Delete(sCurrentTemp, true);
                                }
                            }
                        }
                        if (File.Exists(m_scPreviousTempDirectoryFile))
                        {
                            File.Delete(m_scPreviousTempDirectoryFile);
                        }
                    }
                    catch
                    {
                        oAutoloaderLib.PostMessageToLogFile("Failed to delete temp directories while using the IgnoreTempDirectories setting", "Autoloader");
                    }
                }

                if (!oAutoloaderLib.SkipAutoLoaderUpdateLogging)
                {
                    if (m_lAutoLoaderDownloadLogs != null && m_lAutoLoaderDownloadLogs.Count > 0)
                    {
                        try
                        {
                            ZALDETIA.AutoloaderLib.AutoloaderReturnCode oReturnCode = oAutoloaderLib.SaveAutoLoaderUpdateLogging(m_lAutoLoaderDownloadLogs);

                            if (oReturnCode == ZALDETIA.AutoloaderLib.AutoloaderReturnCode.Success)
                            {
                                oAutoloaderLib.PostMessageToLogFile("Save downloaded logs successfully", "Autoloader.PerformUpdatePass");
                            }
                            else if (oReturnCode == ZALDETIA.AutoloaderLib.AutoloaderReturnCode.SupportIssue)
                            {
                                oAutoloaderLib.PostMessageToLogFile("AutoLoader service version does not support saving update logs", "Autoloader.PerformUpdatePass", true);
                            }
                            else
                            {
                                oAutoloaderLib.PostMessageToLogFile(" An exception occurred while saving update logs", "Autoloader.PerformUpdatePass", true);
                            }
                        }
                        catch (System.Exception ex)
                        {
                            oAutoloaderLib.PostMessageToLogFile(" An exception occurred while saving update logs: " + ex.Message, "Autoloader.PerformUpdatePass", true);
                        }
                    }
                }
                else
                {
                    oAutoloaderLib.PostMessageToLogFile(" Skip saving logs for downloaded pk versions or centralized product filtering rule versions", "Autoloader.PerformUpdatePass");
                }

                if (!blnConfigurator)
                {
                    ComponentsThatFailed.Add(ProcessType.Configurator);
                }
                if (!blnAppFiles)
                {
                    ComponentsThatFailed.Add(ProcessType.Application);
                }
                if (!blnFilesCopied)
                {
                    ComponentsThatFailed.Add(ProcessType.FileCopy);
                }
                if (!blnPK)
                {
                    ComponentsThatFailed.Add(ProcessType.PK);
                }
                if (!blnCenterpointDB)
                {
                    ComponentsThatFailed.Add(ProcessType.CenterPointDB);
                }
                if (!blnReportingDb)
                {
                    ComponentsThatFailed.Add(ProcessType.ReportingDB);
                }
                if (!blnDBIntegrationDb)
                {
                    ComponentsThatFailed.Add(ProcessType.DBIntegration);
                }
                if (!blnConfigurators)
                {
                    ComponentsThatFailed.Add(ProcessType.ConfiguratorsEntry);
                }
                if (!blnAdditionalDownloads)
                {
                    ComponentsThatFailed.Add(ProcessType.Additional);
                }
                if (!blnSqlToAccessDatabasesDownloaded)
                {
                    ComponentsThatFailed.Add(ProcessType.SqlToAccess);
                }
                if (!blnZipFiles)
                {
                    ComponentsThatFailed.Add(ProcessType.ZipFiles);
                }
                if (!blnBrandedDb)
                {
                    ComponentsThatFailed.Add(ProcessType.BrandedDatabase);
                }
                if (!blnBrandedDbAdditionalDownloads)
                {
                    ComponentsThatFailed.Add(ProcessType.BrandedDatabaseAdditional);
                }
                if (!blnApplicationInstallInformation)
                {
                    ComponentsThatFailed.Add(ProcessType.ApplicationInstall);
                }
                if (!bPKVendorDBsResult)
                {
                    ComponentsThatFailed.Add(ProcessType.PKVendorDBs);
                }
                if (!blnCentralizedFilteringRules)
                {
                    ComponentsThatFailed.Add(ProcessType.FilteringRules);
                }
                if (!blnServerInformationRetrieved)
                {
                    ComponentsThatFailed.Add(ProcessType.RetrievePKServerInfo);
                }
            }
            catch (Exception ex)
            {
                switch (ex.Message)
                {
                    case "NoServerFound":                        
                        ExceptionErrorMessage = "Can't find a server";
                        break;
                    case "ManifestDoesntExist":
                        ExceptionErrorMessage = "AutoloaderManifest.xml cannot be found or doesn't exist.";
                        break;
                    case "ErrorProcessingManifest":
                        ExceptionErrorMessage = "An error occurred while processing AutoloaderManifest.xml.";
                        break;
                    case "Cancel":
                        // User cancelled the operation.  Nothing more to do.
                        break;
                    case "InvalidAuthentication":
                        // the updater is not logged in correctly, skip upgrade
                        break;
                    default:
                        // Show details of an unknown exception
                        ExceptionErrorMessage = AutoloaderLib.AutoloaderUpdaterLib.GetExceptionErrorMessage(ex);
                        break;
                }
            }

            try
            {
                string[] ZALDETIA_temp_dirs = Directory.GetDirectories(this.RootDirectory, "ZALDETIA_temp_*");

                if (ZALDETIA_temp_dirs.Length > 0)
                {
                    foreach (string dir in ZALDETIA_temp_dirs)
                    {
                        DeleteDirectoryRecursively(new DirectoryInfo(dir));
                    }
                }
            }
            catch (System.Exception) { }
        }
    }
}
