using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Threading;
using System.Linq;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.AutoloaderLib;
using AutoloaderMgr = ZALDETIA.AutoloaderMgr;
using ConfiguratorTypes = ZALDETIA.CommonLibrary.ConfiguratorTypes;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : Form
    {
        #region CheckForPKDownloadRequired
        /// <summary>
        /// run through the needed steps to determine whether a PK download is needed; then
        /// download it if needed
        /// </summary>
        /// <param name="quote">quote to download against and to update as well </param>
        /// <param name="bCopy">used to check permissions based on whether we're
        /// copying or not.</param>
        /// <param name="oCQ">per-quote settings; marked dirty when the quote gets updated</param>
        /// <param name="bSelectedUpdate">set to whether the user chose to update to the latest PK</param>
        /// <param name="bAlternate"></param>
        /// <param name="DoPKUpdate">whether an update to the latest PK may be performed</param>
        /// <returns>true if nothing wrong happened or the user updated - false otherwise</returns>
        bool CheckForPKDownloadRequired(
            clsQuotation quote,
            bool bCopy,
            ref CurrentQuote oCQ,
            ref bool bSelectedUpdate,
            bool bAlternate,
            bool DoPKUpdate) {

            bool PKVersionMissing = false;

            PKDownloadInfoList PKDownloads = new PKDownloadInfoList();
            // The list holds each configurator and version once per brand, plus a brand-0 entry,
            // so the installed check covers both the line's brand and the shared catalog files.
            foreach (PKBrandedVersionInfo versionInfo in BuildUsedPKVersionList(quote)) {
                if (!AppObject.LocalDataAccess.CheckForPKVersion(versionInfo.ConfiguratorID,
                    versionInfo.PKVersion, false, false, versionInfo.Brands)) {
                    // Versions that are not downloadable are passed over silently;
                    // IsDownloadablePK can also set PKVersionMissing, which later changes what the
                    // missing-PK prompt shows.
                    if (LineItemMasterHelper.IsDownloadablePK(AppObject, versionInfo.ConfiguratorID,
                        versionInfo.PKVersion, out PKVersionMissing, ref m_oPKVersionList)) {
                        if (IHavePermissionToDownloadPK(versionInfo.VersionID)) {
                            PKDownloadInfo toAdd = new PKDownloadInfo();
                            toAdd.PKNumber = versionInfo.PKVersion;
                            toAdd.ConfiguratorID = versionInfo.ConfiguratorID;
                            toAdd.Brands = versionInfo.Brands;
                            PKDownloads.Add(toAdd);
                        } else if (bCopy) {
                            string msg = CenterpointResources.Strings.YouDoNotHavePermissionToUsePKVersion +
                                versionInfo.PKVersion.ToString() + ".";
                            ZALDETIABox.Show(msg, CenterpointResources.Strings.Error, MessageBoxButtons.OK);
                            // get out of dodge
                            return false;
                        }
                    }
                }
            }
            // Every dependency entry is tagged with this BMH configurator ID, whatever the
            // configurator of the line that produced it. The same ID is later used to resolve
            // version IDs.
            Guid tempID = AppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.BMH);
            bool PKVersionLowerThanRequired = false;
            // PKVersionLowerThanRequired is filled as a ref side effect and is handed on to
            // DoDownloadPK as bAdditionalChecksNeeded, so it decides whether the recursive
            // dependency download runs.
            foreach (PKBrandDependencies pkbDependency in CheckMissingPKDependencies(quote, ref PKVersionLowerThanRequired, false)) {
                PKDownloadInfo toAddDependecy = new PKDownloadInfo();
                toAddDependecy.PKNumber = pkbDependency.PKVersion;
                toAddDependecy.ConfiguratorID = tempID;
                toAddDependecy.IsDependency = true;
                toAddDependecy.Brands = pkbDependency.Brands;
                PKDownloads.Add(toAddDependecy);
            }

            bool bRet = true;

            // With nothing to download, the method returns true without showing any prompt or
            // updating the quote.
            if (PKDownloads.Count > 0) {
                // found one or more PK versions we MIGHT need to download
                // check and see if we need to suppress 'missing pk' dialog.

                MissingPKPrompts NeedPrompt; // fills in below

                // This default instance is used only for its Text as the error caption when the
                // dialog is skipped by configuration.
                MissingPKPrompt MissingForm = new MissingPKPrompt();
                // Any configured value other than AlwaysPrompt is treated as a fixed answer and
                // used directly as the action, so no dialog is shown.
                if (AppObject.AppConfig.AlwaysSkipMissingPKForm == MissingPKPrompts.AlwaysPrompt) {
                    // YES, we really do want to use the MissingPK window, they don't want to skip it

                    bool doUseSharedFolder = AppObject.AppConfig.UseSharedAppFolderForTerminalServices &&
                                                TerminalServer.IsTerminalSession();
                    bool allowUpdatePK = m_oProgrammingPoints.AllowUpdatePKForPrompt(new AllowUpdatePKForPromptParams(AppObject, quote, bCopy));

                    // show the prompt and get the action the user chose
                    MissingForm = new MissingPKPrompt(
                        this.Icon, PKDownloads.Count, bCopy,
                        doUseSharedFolder == false,
                        allowUpdatePK,
                        PKVersionMissing,
                        AppObject.AppConfig.ArchivedPKMessage,
                        bAlternate,
                        oAppObject: AppObject
                        );
                    MissingForm.ShowDialog(this);
                    NeedPrompt = MissingForm.Action;
                } else {
                    /* we've already seen enough to know what to do, don't prompt */
                    NeedPrompt = AppObject.AppConfig.AlwaysSkipMissingPKForm;
                }

                // This is reported to the caller even when the update below is skipped, because
                // DoPKUpdate is false or the quote is packaged.
                bSelectedUpdate = (NeedPrompt == MissingPKPrompts.DownloadLatest);

                if (NeedPrompt == MissingPKPrompts.DownloadMissing) {
                    string ErrorMessage = "";

                    // FillPKVersionData resolves the server version IDs and may drop entries from
                    // the list. It sets bRet to false on the first unresolvable or forbidden
                    // version, and no download is attempted then.
                    FillPKVersionData(PKDownloads, tempID, ref bRet, ref ErrorMessage, bCopy);
                    if (bRet) {
                        bRet = DoDownloadPK(quote, ref oCQ, PKDownloads, PKVersionLowerThanRequired, false);
                    } else {
                        MessageBox.Show(this, ErrorMessage, MissingForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        bRet = false;
                    }
                } else if (NeedPrompt == MissingPKPrompts.IgnoreMissingPK) {
                    // when IgnoreMissingPK is returned, or if there's no form (ever) to prompt them,
                    // is the path taken for OK.
                    bRet = true;
                } else if (NeedPrompt == MissingPKPrompts.DownloadLatest) {
                    // A packaged quote, or a caller that does not allow updating, counts as
                    // success without any change. The quote stays on its old version.
                    if (DoPKUpdate && quote.Status != QuoteStatus.Packaged) {
                        bRet = PerformPKUpdate(
                            quote, /*UseCurrentPKVersion*/false,
                            LineItemsOutOfDateReason.PKVersionNotFound,
                            out bool HadFatalErrors);
                        if (bRet) {
                            // The dirty flag is set only on a successful update; a cancelled
                            // override-price dialog leaves the quote clean.
                            oCQ.eIsDirty = DirtyStatus.Heavy;
                        }
                    } else {
                        bRet = true;
                    }
                } else {
                    // this shouldn't get hit; madness if it does.
                    bRet = false;
                }
            }

            return bRet;
        }
        #endregion
        #region Called from CheckForPKDownloadRequired
        /// <summary>
        /// if this comes back false, it means there was a fatal error and the caller should clean 
        /// up / bail unless they have some replacement action in mind.
        /// </summary>
        /// <param name="Quote">optional quote object - provide if you have one.</param>
        /// <param name="CurrentQuoteObject">always required, has special per-quote settings</param>
        /// <param name="lPKDownloads">a list of one or more PK versions that should be downloaded if
        /// the user doesn't have them</param>
        /// <param name="bAdditionalChecksNeeded">whether to check dependencies more thoroughly</param>
        /// <param name="RespectUserBrandAccess">whether to respect user permissions on branded PKs</param>
        /// <returns>whether the method succeeded or failed</returns>
        bool DoDownloadPK(clsQuotation Quote, ref CurrentQuote CurrentQuoteObject, 
            PKDownloadInfoList lPKDownloads, bool bAdditionalChecksNeeded, bool RespectUserBrandAccess) {
            bool bRet = true;

            Guid QuoteId = (null == Quote) ? Guid.Empty : Quote.QuotationID;

            AutoloaderMgr.AutoloaderManager lm = new AutoloaderMgr.AutoloaderManager(AppObject.AppConfig.RemoteServer1,
                AppObject.AppConfig.AutoloaderService, AppObject.AppConfig.SecureService, 
                AppObject.RootPKPath, AppObject.LocalDataAccess, AppObject.User.UserID, AppObject.User.SessionCookie.SessionID, 
                "Centerpoint", RespectUserBrandAccess,
                AppObject.User.SessionCookie,
                AppObject.User.UserName, AppObject.User.Password);

            bool bFoundPKs = false;
            lm.GetAndUpdateTransformationPKReleases();
            bool pkUpdatedInsteadOfDownloaded;
            CPBrandList missingBrands = null;

            // The dependency pass runs only when CheckMissingPKDependencies reported that the tree
            // may hold more versions or brands; otherwise only the requested versions are fetched.
            if (bAdditionalChecksNeeded) {
                // do only when there's something to do, since the server call is expensive
                List<Guid> guidList = new List<Guid>();

                //First download all the PK versions this PK version depends on
                //regardless of the brand.

                if (lm.GetAllRelatedVersions(lPKDownloads.GetVersions(), ref guidList)) {
                    // Dependencies are fetched before the requested versions. The first failure
                    // stops this loop, and bRet stays false, so the requested-version loop below
                    // never starts.
                    foreach (Guid PKVer in guidList) {
                        if (PKVer != Guid.Empty) {
                            // missingBrands is passed by ref, so PKExists fills it with the brands
                            // still absent for this version; DownloadPK then receives that list.
                            if (lm.PKExists(PKVer, ref missingBrands, null) == false) {
                                pkUpdatedInsteadOfDownloaded = false;

                                bool bSuccess = (DownloadPK(Quote, PKVer, QuoteId, lm, out pkUpdatedInsteadOfDownloaded, missingBrands, null));
                                bRet = bSuccess && bRet;

                                if (bSuccess) {
                                    bFoundPKs = true;
                                } else {
                                    bRet = false;
                                    break;
                                }

                                // If the user chose to update the quote instead of downloading,
                                // the quote changed in memory, so the per-quote settings must be
                                // marked dirty for it to be saved.
                                if (pkUpdatedInsteadOfDownloaded) {
                                    CurrentQuoteObject.eIsDirty = DirtyStatus.Heavy;
                                }
                            }
                        }
                    }
                }
            }

            CPBrandList missingBrandsForVersion = null;
            if (bRet) {
                //Download each requested PK version with its brands
                foreach (PKDownloadInfo downloadInfo in lPKDownloads) {
                    // An empty VersionID means FillPKVersionData never resolved this entry (for
                    // example, permission was denied while not copying), so the entry is skipped,
                    // not downloaded.
                    if (downloadInfo.VersionID != Guid.Empty &&
                        lm.PKExists(downloadInfo.VersionID, ref missingBrandsForVersion, downloadInfo.Brands) == false) {
                        pkUpdatedInsteadOfDownloaded = false;

                        bool success = (DownloadPK(Quote, downloadInfo.VersionID, QuoteId, lm, out pkUpdatedInsteadOfDownloaded, missingBrandsForVersion, downloadInfo.Brands));
                        bRet = success && bRet;

                        if (success) {
                            bFoundPKs = true;
                        } else {
                            bRet = false;
                            break;
                        }

                        if (pkUpdatedInsteadOfDownloaded) {
                            CurrentQuoteObject.eIsDirty = DirtyStatus.Heavy;
                        }
                    }
                }
            }

            // The local PK cache is cleared only when at least one download succeeded, so later
            // lookups see the newly installed versions. If every download fails, the cache is left
            // as it was.
            if (bFoundPKs) {
                AppObject.LocalDataAccess.ClearPKCache();
            }
            return bRet;
        }
        /// <summary>
        /// updates the quote to the latest PK version, after letting the user decide what
        /// to do with override prices.
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="UseCurrentPKVersion"></param>
        /// <param name="Reason"></param>
        /// <param name="HadFatalErrors"></param>
        /// <returns></returns>
        bool PerformPKUpdate(clsQuotation quote, bool UseCurrentPKVersion, LineItemsOutOfDateReason Reason, out bool HadFatalErrors) {
            bool bRet = false;

            // use the correct brand's application object, were we able to ...
            ApplicationObject.clsApplicationObject appObject = AppObject;
            // When the quote has its own master control, that control's application object is
            // used, so security and preferences come from the quote's brand context rather than
            // from the form's.
            if (m_oQuoteControl.MasterControls.ContainsKey(quote.QuotationID)) {
                appObject = m_oQuoteControl.MasterControls[quote.QuotationID].AppObject;
            }

            bool userSecurityIsAboveStandardPricingEntry =
                appObject.User.ValidateSecurity("EditDlrPrice") ||
                appObject.User.ValidateSecurity("EditCustomPriceMods");

            if (FormPriceOverRide.DetermineIfKeepOverridePricesQuote(quote,
                    appObject.User.ApplicationPreferences,
                    appObject.AppConfig,
                    userSecurityIsAboveStandardPricingEntry,
                    this,
                    false,
                    true,
                    out bool keepOverridePrices,
                    out bool recalcsPrice
                    ) != DialogResult.OK) {
                // this means the user clicked cancel on the override pricing form
                // this should cancel the whole flow
                HadFatalErrors = false;
                return false;
            }

            UpdateUserSecurityWithQuoteHeaderSettings(quote, false);

            UpdateQuoteHeaderForPK(quote);

            // The before hook gets the form's AppObject while the after hook gets the quote's
            // appObject. A false return from the before hook cancels the update, with no fatal
            // error reported.
            if (!m_oProgrammingPoints.BeforeQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(AppObject, quote,
                    keepOverridePrices))) {
                HadFatalErrors = false;
                return false;
            }

            if (PerformUpdatePKConversion(quote, keepOverridePrices, UseCurrentPKVersion, /*enableExtenderPrompt*/false,
                  recalcsPrice,
                  UpdateLocations.UpdatePKCopyOperation,
                  /*forceRefresh*/ false, /*processingCopyQuote*/ false, Reason, out HadFatalErrors) == DialogResult.OK) {
                // The pricing-refresh flag is raised only after a conversion that returned OK. The
                // header is refreshed again only when header XML exists.
                mbUpdatePricing = true;
                if (quote.QuoteHeader.QuoteHeaderXML != null)
                    UpdateQuoteHeaderForPK(quote);

                m_oProgrammingPoints.AfterQuoteUpdatePK(
                     new BeforeAndAfterQuoteUpdatePKInfo(appObject, quote, keepOverridePrices));
                bRet = true;
            } else {
                bRet = false;
            }
            return bRet;
        }

        /// <summary>
        /// downloads a single PK; if the version isn't available on the server, offers to
        /// update the quote to the latest version instead.
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="VersionID"></param>
        /// <param name="QuoteID"></param>
        /// <param name="lm"></param>
        /// <param name="pkUpdatedInsteadOfDownloaded">whether the user was presented with the 'a new
        /// version of PK is available' and decided to update the quote instead of the download.</param>
        /// <param name="MissingBrands"></param>
        /// <param name="BrandsToDownload"></param>
        /// <returns></returns>
        bool DownloadPK(
            clsQuotation quote, 
            Guid VersionID, 
            Guid QuoteID, 
            AutoloaderMgr.AutoloaderManager lm, 
            out bool pkUpdatedInsteadOfDownloaded, 
            CPBrandList MissingBrands,
            List<int> BrandsToDownload) {
            bool bRet = true;
            pkUpdatedInsteadOfDownloaded = false;
            AutoloaderMgr.PKDownloadResult PKRes;
            PKRes = lm.GetPKData(VersionID, MissingBrands, BrandsToDownload);

            // The result string is looked up before the branch on the result, so every failing
            // case shows the autoloader's own text. Results not listed below leave bRet true.
            string ResultString = AutoloaderMgr.PKDownloadResultHelper.GetPKDownloadResultErrorString(PKRes);

            if (PKRes == AutoloaderMgr.PKDownloadResult.Fail) {
                ZALDETIABox.Show(ResultString, CenterpointResources.Strings.Error);
                bRet = false;
            } else if (PKRes == AutoloaderMgr.PKDownloadResult.Fatal) {
                ZALDETIABox.Show(ResultString, CenterpointResources.Strings.Error);
                bRet = false;
            } else if (PKRes == AutoloaderMgr.PKDownloadResult.Error) {
                ZALDETIABox.Show(ResultString, CenterpointResources.Strings.Warning);
                bRet = false;
            } else if (PKRes == AutoloaderMgr.PKDownloadResult.VersionNotFound) {
                // the requested PK version is not available on the server;
                // offer to update the quote with the latest PK version instead.

                if (QuoteID != Guid.Empty) {
                    if (ZALDETIABox.Show(String.Format(CenterpointResources.Strings.ThisVersionOfProductKnowledgeIsNotAvailableInTheServerWouldYouLikeToUpdateThisQuoteToTheLatestVersion, ResultString), CenterpointResources.Strings.Warning,
                            MessageBoxButtons.YesNo) == DialogResult.Yes) {
                        if (quote == null) {
                            if (OnUpdatePK(QuoteID, false, false, null, false, false)) {
                                bRet = true;
                                pkUpdatedInsteadOfDownloaded = true;
                            } else {
                                bRet = false;
                            }
                        } else {
                            // HadFatalErrors is ignored here; only the overall success is reported
                            // to the caller.
                            bRet = PerformPKUpdate(quote, false, LineItemsOutOfDateReason.MissingPKDownload, out bool HadFatalErrors);
                            if (bRet) {
                                pkUpdatedInsteadOfDownloaded = true;
                            }
                        }
                    } else {
                        // user said NO at yes/no prompt for update quote to latest available PK version.
                        bRet = false;
                    }
                } else {
                    // we don't have a quote object to work with, and
                    // the caller didn't provide us with enough info
                    // to let us proceed with 'update the quote'
                    ZALDETIABox.Show(CenterpointResources.Strings.UnableToDownloadRequiredPKVersionFromTheServer,
                        CenterpointResources.Strings.Error);
                    bRet = false;
                }

            } else if (PKRes == AutoloaderMgr.PKDownloadResult.MissingRequiredBrandFiles) {

                ZALDETIABox.Show(ResultString, CenterpointResources.Strings.Warning);
                bRet = false;
            }

            return bRet;

        }
        #endregion
        #region Helpers
        PKBrandedVersionInfoList BuildUsedPKVersionList(clsQuotation oQuote) {

            PKBrandedVersionInfoList PKBrandedVersionList = new PKBrandedVersionInfoList();

            foreach (clsLineItemMaster oLineItm in oQuote) {
                // Masters with no line items and dealer/vendor lines need no PK, so they add no
                // version entry.
                if (oLineItm.LineItemCount() <= 0) { continue; }
                if (oLineItm.IsDealerVendorLine) { continue; }

                //add the one belongs to assessment config  and also for brand id=0
                if (oLineItm.TouchQuote.HasAssessmentUnitConfiguration()) {
                    PKBrandedVersionList.Add(oLineItm.TouchQuote.AssessmentConfiguratorID, oLineItm.TouchQuote.AssessmentConfiguratorVersion, oLineItm.TouchQuote.AssessmentProductKnowledgeVer,
                        oLineItm.TouchQuote.AssessmentBrandID);
                    PKBrandedVersionList.Add(oLineItm.TouchQuote.AssessmentConfiguratorID, oLineItm.TouchQuote.AssessmentConfiguratorVersion, oLineItm.TouchQuote.AssessmentProductKnowledgeVer,
                        0);

                }

                //Not adding assessment configuration for the headerlines
                if (!oLineItm.HasAssessmentWithoutConfiguration()) {
                    PKBrandedVersionList.Add(oLineItm.ConfiguratorID, oLineItm.ConfiguratorVersion, oLineItm.ProductKnowledgeVer,
                        oLineItm.BrandID);

                    //add the record with brand id 0 for all the brand specific catalogs use to contain this.
                    PKBrandedVersionList.Add(oLineItm.ConfiguratorID, oLineItm.ConfiguratorVersion, oLineItm.ProductKnowledgeVer,
                        0);
                }
            }

            return PKBrandedVersionList;
        }

        PKBrandDependenciesList CheckMissingPKDependencies(clsQuotation oQuote, ref bool AdditionalChecksNeeded, bool RespectUserBrandAccess) {
            PKBrandDependenciesList RetList = new PKBrandDependenciesList();
            //for each PK brand version combination
            foreach (PKBrandedVersionInfo infoListItem in BuildUsedPKVersionList(oQuote)) {
                // Each version gets a fresh flag, which is OR-ed into the caller's flag below, so
                // one version needing deeper checks sets it for the whole quote.
                bool AdditionalChecksNeededInvk = false;
                //Note that even if the brand file is present we need to recursively go through it         
                foreach (PKBrandDependencies PKDependency in CheckMissingPKDependencies(infoListItem.ConfiguratorID, infoListItem.PKVersion,
                                                                ref AdditionalChecksNeededInvk, infoListItem.Brands, RespectUserBrandAccess)) {
                    // Results are merged by PK version: a version seen again only adds brands not
                    // already listed, so each version appears once with the union of its brands.
                    PKBrandDependencies CurrentDependency = RetList.GetPKBrandDependencies(PKDependency.PKVersion);
                    //If the current dependency is not present in the list then brand as well as the pk version should get added.
                    if (CurrentDependency == null) {
                        RetList.Add(PKDependency);
                    } else {
                        //else we have to add the missing brands only for the already existing PK version.
                        foreach (int MissingBrand in PKDependency.Brands) {
                            if (!CurrentDependency.Brands.Contains(MissingBrand)) {
                                CurrentDependency.Brands.Add(MissingBrand);
                            }
                        }
                    }
                }
                //Boolean OR will return true if either value is true.
                AdditionalChecksNeeded = AdditionalChecksNeeded || AdditionalChecksNeededInvk;
            }
            return RetList;
        }

        private PKBrandDependenciesList CheckMissingPKDependencies(Guid ConfiguratorID, int PKVersion, ref bool AdditionalChecksNeeded, List<int> BrandsToCheck, bool RespectUserBrandAccess) {
            PKBrandDependenciesList RetList = new PKBrandDependenciesList();
            bool AdditionalChecksNeeded_Local;
            PKBrandDependenciesList CatalogDependencies = AppObject.LocalDataAccess.GetUsedPKVersions(ConfiguratorID, PKVersion, out AdditionalChecksNeeded_Local, BrandsToCheck, RespectUserBrandAccess);

            AdditionalChecksNeeded = AdditionalChecksNeeded || AdditionalChecksNeeded_Local;

            bool PKVersionMissing = false;
            CPBrandList DummyList = null;
            foreach (PKBrandDependencies CatalogDependency in CatalogDependencies) {
                int PKNumber = CatalogDependency.PKVersion;

                // DummyList is an out argument reused across iterations. After this call it
                // holds the brand files present for this version, so brands not in it are dropped
                // below, keeping only those this check reports as absent.
                if (!AppObject.LocalDataAccess.CheckForPKVersion(ConfiguratorID, PKNumber, true, RespectUserBrandAccess, CatalogDependency.Brands, false, out DummyList) &&
                    LineItemMasterHelper.IsDownloadablePK(AppObject, ConfiguratorID, PKNumber, out PKVersionMissing, ref m_oPKVersionList)) {
                    //We have PK version absent
                    //We do not need to add brands that do not exists, a check later
                    //in the autoloader verified if all the brands are absent.

                    if (DummyList != null) {
                        // The loop walks backward so RemoveAt does not shift the indexes still to
                        // be visited.
                        for (int index = CatalogDependency.Brands.Count - 1; index >= 0; index--) {
                            if (!DummyList.ContainsBrand(CatalogDependency.Brands[index])) {
                                CatalogDependency.Brands.RemoveAt(index);
                            }
                        }
                    }

                    RetList.Add(CatalogDependency);
                }

                // The recursion feeds AdditionalChecksNeeded_Local back as its own ref flag, so a
                // set flag stays set; it only goes deeper while GetUsedPKVersions keeps reporting
                // that more dependencies may exist.
                if (AdditionalChecksNeeded_Local) {
                    //Recursively drill down the whole tree if there is a chance of more pk/brands being 
                    //in the tree
                    foreach (PKBrandDependencies tempPKDependency in CheckMissingPKDependencies(ConfiguratorID,
                                    PKNumber, ref AdditionalChecksNeeded_Local, BrandsToCheck, RespectUserBrandAccess)) {
                        PKBrandDependencies CurrentDependency = RetList.GetPKBrandDependencies(tempPKDependency.PKVersion);
                        //If the current dependency is not present in the list then brand as well as the pk 
                        //version should get added.
                        if (CurrentDependency == null) {
                            RetList.Add(tempPKDependency);
                        } else {
                            //else we have to add the missing brands only for the already existing PK version.
                            foreach (int MissingBrand in tempPKDependency.Brands) {
                                if (!CurrentDependency.Brands.Contains(MissingBrand)) {
                                    CurrentDependency.Brands.Add(MissingBrand);
                                }
                            }
                        }
                    }
                    //Boolean OR will return true if either value is true.
                    AdditionalChecksNeeded = AdditionalChecksNeeded || AdditionalChecksNeeded_Local;
                }
            }
            return RetList;
        }

        void FillPKVersionData(PKDownloadInfoList PKDownloads, Guid ConfiguratorID,
                               ref bool OkToContinue, ref string ErrorMessage, bool bCopy) {
            // A null or empty list returns early with OkToContinue untouched, so the caller's
            // value stands.
            if (PKDownloads == null || PKDownloads.Count == 0) return;

            if (AppObject.NetworkIsAvailable) {
                // Duplicates are removed and the list sorted before version IDs are resolved, so
                // each PK number is looked up on the server only once.
                PKDownloads.RemoveDuplicates();
                PKDownloads.SortMe();

                AutoloaderMgr.AutoloaderManager lm =
                    new AutoloaderMgr.AutoloaderManager(AppObject.AppConfig.RemoteServer1, AppObject.AppConfig.AutoloaderService,
                    AppObject.AppConfig.SecureService, AppObject.RootPKPath,
                    AppObject.LocalDataAccess, AppObject.User.UserID, AppObject.User.SessionCookie.SessionID,
                    "Centerpoint", /*respectUserBrandAccess*/true,
                    AppObject.User.SessionCookie,
                    AppObject.User.UserName, AppObject.User.Password);

                // The loop walks backward so RemoveAt(i) is safe. The first failure returns at
                // once, leaving entries at lower indexes unresolved.
                for (int i = PKDownloads.Count - 1; i >= 0; i--) {
                    PKDownloadInfo downloadInfo = PKDownloads[i];

                    string errorMessage = "";
                    // Version IDs are looked up under the single ConfiguratorID passed in, the BMH
                    // ID from CheckForPKDownloadRequired, for every entry.
                    Guid versionId = lm.GetVersionID(ConfiguratorID, 1, downloadInfo.PKNumber, ref errorMessage);

                    if (versionId == Guid.Empty) {
                        ErrorMessage = CenterpointResources.Strings.PK +
                                       downloadInfo.PKNumber +
                                       CenterpointResources.Strings.NeedsToBeDownloadedButVersionInformationCouldNotBeObtainedFromTheRemoteServer;
                        OkToContinue = false;
                        PKDownloads.RemoveAt(i);
                        return;
                    } else {
                        // When permission is denied and this is not a copy, the entry stays in the
                        // list with an empty VersionID, and DoDownloadPK skips it.
                        if (IHavePermissionToDownloadPK(versionId)) {
                            downloadInfo.VersionID = versionId;
                        } else if (bCopy) {
                            ErrorMessage = CenterpointResources.Strings.YouDoNotHavePermissionToUsePKVersion +
                                            downloadInfo.PKNumber + ".";
                            OkToContinue = false;
                            PKDownloads.RemoveAt(i);
                            return;
                        }
                    }
                }
            } else {
                ErrorMessage = CenterpointResources.Strings.UnableToConnectToRemoteServerMissingPKCannotBeDownloadedAtThisTime;
                OkToContinue = false;
            }
        }

        private bool IHavePermissionToDownloadPK(Guid VersionID) {
            return CopyLineHelper.IHavePermissionToUsePK(AppObject, VersionID, true);
        }

        /// <summary>
        /// locks lines missing PK that have inappropriate PK/brand combinations on this machine.
        /// 
        /// this method figures out if the user doesn't have the right PK/brand combos for a line based on
        /// what's loaded on their machine.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="oCQ"></param>
        void LockLinesWithMissingPKAndWrongSecurity(clsQuotation oQuote, ref CurrentQuote oCQ) {
            foreach (clsLineItemMaster oLineItm in (System.Collections.ArrayList)oQuote.LineItemMasters) {

                // Dealer/vendor lines are always flagged missing unless they are DMS service
                // placeholders; the flag stops them being moved or copied.
                if (oLineItm.IsDealerVendorLine) {
                    if (oLineItm.DMSServicePlaceholder == false) {
                        // flagging these lines prevents them from being moved / copied / etc:
                        oLineItm.MissingPK = true;
                    }
                } else {
                    //Not applicable for headerlines
                    if (!oLineItm.HasAssessmentWithoutConfiguration()
                        && IsMissingPKVersion(oLineItm.ConfiguratorID, oLineItm.ProductKnowledgeVer, oLineItm.BrandID, oQuote.ClientID)) {
                        oLineItm.MissingPK = true;
                    }

                    if (oLineItm.TouchQuote.HasAssessmentUnitConfiguration() &&
                        IsMissingPKVersion(oLineItm.TouchQuote.AssessmentConfiguratorID, oLineItm.TouchQuote.AssessmentProductKnowledgeVer, oLineItm.TouchQuote.AssessmentBrandID, oQuote.ClientID)) {
                        oLineItm.MissingPK = true;
                    }

                    if (oLineItm.MissingPK) {
                        // Get the LineItemRelatedParams object ready for calls to Lockline dependencies
                        LineItemMasterRelatedParams lirParams = new LineItemMasterRelatedParams(this.AppObject, oQuote, oLineItm);

                        // One line that the programming point will not let be deleted locks the
                        // whole quote for open/close tracking.
                        if (!m_oProgrammingPoints.LineItemMissingPKCanDelete(lirParams)) {
                            // method returned false; lock the quote for open/close tracking, too:
                            oCQ.eOpenedLockStatus = OpenedLockStatus.Locked;
                        }

                        if (AppObject.DataAccess.CatalogVersionFilteringRulesEnabled) {
                            oLineItm.StopType = StopTypeEnum.InventoryOnly;
                        }
                    } else { 
                        //not applicable for the header line
                        //Locking line if a customer does not have permission on what PK they are using
                        if (!oLineItm.HasAssessmentWithoutConfiguration() && !CopyLineHelper.IHavePermissionToUsePK(AppObject, oLineItm.ConfiguratorVersion, false)) {
                            foreach (clsLineItem li in oLineItm.LineItems) {
                                li.IsLocked = true;
                            }
                        }

                        if (oLineItm.TouchQuote.HasAssessmentUnitConfiguration()&& !CopyLineHelper.IHavePermissionToUsePK(AppObject, oLineItm.TouchQuote.AssessmentConfiguratorVersion, false)) {
                            foreach (clsLineItem li in oLineItm.LineItems) {
                                li.IsLocked = true;
                            }
                        }
                    }

                    // check disallowed brands
                    if (oQuote.LineHasDisallowedBrand(oLineItm)) {
                        oLineItm.StopType = StopTypeEnum.InventoryOnly;
                        oLineItm.MissingPK = true;
                    }
                }

            }

        }
        #endregion

		/// <summary>
		/// this does what it can to determine if the quote is potentially broken as opposed
		/// to just appearing that way.
		/// </summary>
		/// <param name="configuratorID"></param>
		/// <param name="productKnowledgeVer"></param>
		/// <param name="brandID"></param>
		/// <param name="clientID"></param>
		/// <returns></returns>
		bool IsMissingPKVersion(Guid configuratorID, int productKnowledgeVer, int brandID, Guid clientID) {
			bool PKIsMissing = false;

			// A configurator that is not installed locally is never reported as missing PK.
			if (AppObject.LocalDataAccess.ConfiguratorExists(configuratorID)) {
				var brandids = new List<int>();

				brandids.Add(brandID);

				if (AppObject.LocalDataAccess.CheckForPKVersion(configuratorID, productKnowledgeVer, false, false, brandids) == false) {
					PKIsMissing = true;
					// With catalog version filtering on, a brand DLL list file counts as present
					// PK even when the version check fails.
					if (AppObject.DataAccess.CatalogVersionFilteringRulesEnabled) {
						if (AppObject.LocalDataAccess.PKBrandHasDLLListFile(configuratorID, productKnowledgeVer, brandID)) {
							PKIsMissing = false;
						}
					}
				}

				// For BMH configurators under filtering, a PK already counted as present is still
				// counted as missing when the brand has no latest version for the client, a
				// negative result, or has no DLL list file.
				if (AppObject.DataAccess.CatalogVersionFilteringRulesEnabled) {
					if (!PKIsMissing) {
						if (AppObject.LocalDataAccess.GetConfiguratorType(configuratorID) == ConfiguratorTypes.BMH) {
							if ((AppObject.GetLatestVersionForBrand(brandID, clientID) < 0) || (AppObject.LocalDataAccess.PKBrandHasDLLListFile(configuratorID, productKnowledgeVer, brandID) == false)) {
								PKIsMissing = true;
							}
						}
					}
				}
			}

			return PKIsMissing;

		}

        #region Saving
        /// <summary>
        /// saves the quote on a background thread while showing a progress box.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="Dirty"></param>
        /// <returns>whether the quote was saved</returns>
        bool Form_SaveQuote(clsQuotation oQuote, bool Dirty) {
            // The save thread reads its inputs from these form fields, so they are set before the
            // thread starts and cleared after ASITBox returns.
            gbSaveQuote = false;
            gcoQuote = oQuote;
            gbDirty = Dirty;

            if (AppObject.User.ValidateSecurity("Developer") && !gbSaving) {
                if (AppObject.User.Manufacturer) {
                    AppObject.LogUtility.PostMessage("Begin of SaveQuote " + oQuote.UserQuoteNumber + " (remote)");
                } else {
                    AppObject.LogUtility.PostMessage("Begin of SaveQuote " + oQuote.UserQuoteNumber + " (local)");
                }
            }

            Thread saveThread = new Thread(new ThreadStart(Form_SaveQuoteThread));
            saveThread.Name = "SaveQuoteThread";
            // ASITBox receives the unstarted thread. The fields are cleared and gbSaveQuote is
            // read only after this call returns, which relies on it returning once the save thread
            // has finished.
            ASITBox.Show(saveThread,
                string.Format(CenterpointResources.Strings.SavingQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps),
                AppObject.AppConfig.ApplicationName);

            if (AppObject.User.ValidateSecurity("Developer") && !gbSaving) {
                if (AppObject.User.Manufacturer) {
                    AppObject.LogUtility.PostMessage("End of SaveQuote " + oQuote.UserQuoteNumber + " (remote)");
                } else {
                    AppObject.LogUtility.PostMessage("End of SaveQuote " + oQuote.UserQuoteNumber + " (local)");
                }
            }

            gcoQuote = null;
            gbDirty = false;

            // An ordered quote saved with changes is remembered once per ID, to track saved
            // changes that have not yet been ordered.
            if (oQuote.Status == QuoteStatus.Ordered && Dirty &&
                !m_lOrderedQuotesWithSavedButUnOrderedChanges.Contains(oQuote.QuotationID)) {
                m_lOrderedQuotesWithSavedButUnOrderedChanges.Add(oQuote.QuotationID);
            }

            return gbSaveQuote;
        }

        void Form_SaveQuoteThread() {
            try {
                m_oProgrammingPoints.BeforeQuoteSaveEvent(new SaveQuoteInfo(AppObject, gcoQuote));

                // Manufacturers save through the child-quote path for quotes that can hold returns
                // and show returns, and for return child quotes. The parent comes from the
                // per-quote settings, when they are present.
                if (AppObject.User.Manufacturer &&
                    ((gcoQuote.CanContainReturns(AppObject.AppConfig.AllowReturnsOnServiceOrders) && AppObject.AppConfig.ShowReturnsInQuoteView) ||
                     gcoQuote.ChildType == ChildQuoteTypes.Return)) {
                    clsQuotation parentQuote = null;
                    if (m_oCQ.ContainsKey(gcoQuote.QuotationID)) {
                        parentQuote = m_oCQ[gcoQuote.QuotationID].ParentQuote;
                    }
                    gbSaveQuote = SaveChildQuote(parentQuote, gcoQuote, true);
                } else {
                    gbSaveQuote = oSQO.SaveQuote(gcoQuote, gbDirty, true);
                }

                if (AppObject.User.Manufacturer) {
                    AppObject.LocalDataAccess.UpdateUserRecentQuotesTable(gcoQuote.QuotationID, AppObject.User.UserID);
                }
            } catch (Exception ex) {
                gbSaveQuote = false;
                Errorhandler.ErrorHandler errorForm = new Errorhandler.ErrorHandler(ex);
                errorForm.ShowDialog(this);
            }
        }
        #endregion

        #region Refresh after changes
        void OnUpdateAfterQuoteChange(object sender, EventArgs e) {
            if (sender != null) {
                // With refresh on tab change skipped, lines are still refreshed after a drag and
                // drop. The toolbar and title bar are updated in every case, even with a null
                // sender.
                if (m_oQuoteControl.DragAndDrop || !AppObject.AppConfig.SkipQuoteRefreshOnTabChange) {
                    BeforeQuoteRefreshOnTabChangeParameter refreshParams = new BeforeQuoteRefreshOnTabChangeParameter(
                        (clsQuotation)sender, AppObject, AppObject.AppConfig.SkipQuoteRefreshOnTabChange);
                    m_oProgrammingPoints.BeforeQuoteRefreshOnTabChange(refreshParams);
                    m_oQuoteControl.RefreshLines((clsQuotation)sender);
                }
            }
            Current_UpdateToolbarButtons(m_oQuoteControl.CurrentQuote);
            Form_UpdateQuoteTitleBar(m_oQuoteControl.CurrentQuote);
        }

        void OnUpdateAfterCopy(clsQuotation oQuote) {
            m_oQuoteControl.RefreshLines(oQuote);
            Current_UpdateToolbarButtons(m_oQuoteControl.CurrentQuote);
            Form_UpdateQuoteTitleBar(m_oQuoteControl.CurrentQuote);
        }
        #endregion

        /// <summary>
        /// offers to import all quotes related to the given quote.
        /// </summary>
        /// <param name="quoteID"></param>
        void LoadChildQuotesForTree(Guid quoteID) {
            ArrayList relatedQuoteIDs = new ArrayList();
            if (AppObject.RemoteDataAccess.GetAllRelatedQuoteIDS(ref relatedQuoteIDs, quoteID) == WebCommon.ReturnCodes.Success &&
                relatedQuoteIDs.Count > 0 &&
                ZALDETIABox.Show(CenterpointResources.Strings.ImportChildQuotesForTreeQuestion, CenterpointResources.Strings.Import,
                    MessageBoxButtons.YesNo) == DialogResult.Yes) {
                ZALDETIABox.Show(CenterpointResources.Strings.ImportChildQuotesForTreeConfirm, CenterpointResources.Strings.Import);
                // Each related quote is imported in turn with RelatedQuotesImportingMode.NEVER.
                foreach (Guid childQuoteID in relatedQuoteIDs) {
                    int importResult = 0;
                    bool importFlag = true;
                    ImportQuote(childQuoteID, RelatedQuotesImportingMode.NEVER, true, true, false, false,
                        ref importResult, ref importFlag, false, true, false);
                }
            }
        }
	}
}
