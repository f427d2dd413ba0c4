/*
 * Loads and saves quotations, using remote SQL data access when the quote manager is not running
 * locally and local data access when it is. LoadQuoteP does the loading. It can run the header
 * load and the line load on background threads shown through ASITBox, passing inputs and results
 * through shared fields. It then turns each lock or error status into a message box, or into
 * LastErrorMessage when pop-ups are disabled, and may retry after a server download or a forced
 * unlock. SaveQuote recomputes totals, then writes the header and each line item master through
 * LineItemMasterManager, or hands the whole quote to local data access.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.PelneLor;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.DaltaRix;

namespace WeltaRia{
	public class SimpleQuoteOperations{
		private ZALDETIA.PelneLor.LineItemMasterManager cLIMM;
		private ZALDETIA.PelneLor.QuoteManager cQM;
		private bool m_bDisablePopUps;
		private string m_sLastErrorMessage;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
		/// <summary>
		/// These fields carry data between LoadQuoteP and the two thread methods. They are set
		/// before ASITBox.Show starts a thread and read right after it returns, so they hold the
		/// state of only one load at a time.
		/// </summary>
		private QuoteManager.LoadQuoteStatus gclq;
		private clsQuotation gcoQuote;
        private LineLoadingOptions gcoLoadingOptions;
		private bool gcFileNotFound;
		private Exception m_oBackgroundException;

	    /// <summary>
	    /// When true, SaveQuote skips UpdatePricesBeforeSave, and the totals already on the quote
	    /// are what get stored.
	    /// </summary>
	    public bool SkipLineItemBasedCalculationsOnSave { get; set; }

		public SimpleQuoteOperations(clsApplicationObject appObject){ 
			this.cLIMM = new ZALDETIA.PelneLor.LineItemMasterManager(appObject.DataAccess);
			this.cQM = new ZALDETIA.PelneLor.QuoteManager(appObject.DataAccess);
			this.m_bDisablePopUps = false;
			this.m_sLastErrorMessage = "";
            this.m_oAppObject = appObject;
		    SkipLineItemBasedCalculationsOnSave = false;
		}
        /// <summary>
        /// Only the load paths consult this flag. SaveQuote uses its own suppressUI argument
        /// instead.
        /// </summary>
        public bool DisablePopUps {
			get { return m_bDisablePopUps; }
			set { m_bDisablePopUps = value; }
		}
		/// <summary>
		/// Holds the message last set while pop-ups were disabled. Nothing here resets it, so a
		/// later successful load leaves an earlier message in place.
		/// </summary>
		public string LastErrorMessage{ 
			get { return m_sLastErrorMessage; }
		}
		/// <summary>
		/// Set by every LoadQuoteP call, including nested retries. After a download or
		/// forced-unlock retry, it holds the status of the inner call.
		/// </summary>
		public QuoteManager.LoadQuoteStatus LoadQuoteStatus { get; private set; }
        /// <summary>
        /// LoadQuoteWithoutLines is true only for a non-manufacturer user, with the manager not
        /// running locally, and remote SQL present in any context other than Manufacturer.
        /// SkipLoadingUnitDrawings is true only in the Manufacturer context.
        /// </summary>
        public clsQuotation LoadQuote(Guid gQuoteID, bool CheckLocking, bool UseThread, string AppName, bool LoadUnitConfigurationsForAllLines){
            var loadingOptions = new LineLoadingOptions {
                CheckLocking = CheckLocking,
                LoadUnitConfigurations = LoadUnitConfigurationsForAllLines,
                LoadQuoteWithoutLines = !m_oAppObject.User.Manufacturer && !cQM.IsRunningLocally && m_oAppObject.RemoteDataAccessSQL != null && m_oAppObject.RemoteDataAccessSQL.Context != RemoteDataAccessSQLContext.Manufacturer,
                SkipLoadingUnitDrawings = m_oAppObject.RemoteDataAccessSQL != null && m_oAppObject.RemoteDataAccessSQL.Context == RemoteDataAccessSQLContext.Manufacturer
            };
		    return LoadQuoteP(gQuoteID, loadingOptions, UseThread, false);
		}

	    /// <summary>
	    /// Passes the caller's options straight through; a null options object becomes a default
	    /// LineLoadingOptions inside LoadQuoteP.
	    /// </summary>
	    public clsQuotation LoadQuote(Guid quoteID, LineLoadingOptions loadingOptions){
            return LoadQuoteP(quoteID, loadingOptions, false, false);
        }

	    public clsQuotation LoadQuoteThreaded(Guid quoteID, LineLoadingOptions loadingOptions){
	        return LoadQuoteP(quoteID, loadingOptions, true, false);
	    }

	    /// <summary>
	    /// Returns the loaded quote, or null for errors and locks left unresolved. isSecondAttempt
	    /// is true only on the retry that follows a server download, so a second not-found result
	    /// does not trigger another download.
	    /// </summary>
	    private clsQuotation LoadQuoteP(Guid quoteID, LineLoadingOptions loadingOptions, bool useThread, bool isSecondAttempt) {
			bool FileNotFound = false;
			loadingOptions = loadingOptions ?? new LineLoadingOptions();
	        clsQuotation lquote;
            QuoteManager.LoadQuoteStatus load;
            string appName = m_oAppObject.AppConfig.ApplicationName;
			// The results are read as soon as ASITBox.Show returns, which relies on the thread
			// having finished by then.
			if(useThread){
				m_oBackgroundException = null;
				gcFileNotFound = false;
				gcoQuote = new clsQuotation {QuotationID = quoteID}; // Load this into the global variable so our thread has access to it
				gcoLoadingOptions = loadingOptions;
				ASITBox.Show(new Thread(LoadQuoteThread){Name = "LoadQuoteThread"}, string.Format(ApplicationObjectResources.Strings.LoadingQuote, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps), appName);
				load = gclq;
				lquote = gcoQuote;
				// Clears the shared field so the next threaded load starts from its own stub.
				gcoQuote = null;
				FileNotFound = gcFileNotFound;
				// An exception caught on the background thread is rethrown here on the calling
				// thread, wrapped in an ApplicationException.
				if(m_oBackgroundException != null)
					throw new ApplicationException(ApplicationObjectResources.Strings.ErrorLoadingQuote, m_oBackgroundException);
			} else{
				// FileNotFound is passed by ref so the Error case below can tell a missing quote
				// from other failures.
				load = cQM.Load(quoteID, out lquote, loadingOptions, ref FileNotFound);
			}
			// A null quote counts as an error unless a lock status came back; the lock branches
			// below work from quoteID and return no quote.
			if(lquote == null && load == QuoteManager.LoadQuoteStatus.Success)
				load = QuoteManager.LoadQuoteStatus.Error;
			LoadQuoteStatus = load;
			switch(load){
				case QuoteManager.LoadQuoteStatus.Error:
					bool foundAndSavedQuote = false;
                    // A server download is tried only on the first attempt, only when the quote
                    // was not found locally, and only with a server connection. Every other error
                    // just reports ErrorLoadingQuote.
                    if (!isSecondAttempt && FileNotFound && m_oAppObject.RemoteDataAccess.HaveServerConnection(m_oAppObject.AppConfig.SecureService)) {
						// The quote was not found.  Try to download it from the server.
						Guid lockID = ZALDETIA.LocalDataAccess.clsDataAccess.ObtainProcessingLockID(m_oAppObject.LocalDataAccess, null);
						try {
							// When locking is checked, the local lock held under this user's ID is
							// released before downloading.
							if (loadingOptions.CheckLocking) {
								m_oAppObject.LocalDataAccess.UnlockQuote(quoteID, m_oAppObject.LocalDataAccess.UserID);
							}
							var qdbl = new QuoteDownloadBusinessLogic(m_oAppObject.AppConfig, m_oAppObject.User, m_oAppObject.LocalDataAccess, lockID);
							// On success the quote is loaded again with isSecondAttempt true, and
							// that nested result replaces lquote.
							if (qdbl.DownloadQuote(quoteID, out foundAndSavedQuote, true, false, false, false, true, false)) {
								// We've found and saved the quote - Load it again.
								lquote = LoadQuoteP(quoteID, loadingOptions, useThread, true);
                            } else {
								// On download failure lquote stays null, so the caller gets null.
								if (m_bDisablePopUps) {
									m_sLastErrorMessage = ApplicationObjectResources.Strings.ErrorLoadingQuoteFromServer;
								} else {
									ZALDETIABox.Show(ApplicationObjectResources.Strings.ErrorLoadingQuoteFromServer, ApplicationObjectResources.Strings.ERROR);
								}
							}
						} finally {
							ZALDETIA.LocalDataAccess.clsDataAccess.RemoveProcessingLockID(lockID, m_oAppObject.LocalDataAccess, null);
						}
                    } else {
						if (m_bDisablePopUps) {
							m_sLastErrorMessage = ApplicationObjectResources.Strings.ErrorLoadingQuote;
						} else {
							ZALDETIABox.Show(ApplicationObjectResources.Strings.ErrorLoadingQuote, ApplicationObjectResources.Strings.ERROR);
						}
						break;
					}
					break;
				// A quote that is being processed returns null with a retry message and offers no
				// unlock.
				case QuoteManager.LoadQuoteStatus.LockedForProcessing:
					if(!m_bDisablePopUps){
						ZALDETIABox.Show(ApplicationObjectResources.Strings.TheQuoteIsBeingProcessedOrHasBeenQueuedForProcessingPleaseTryAgainInAFewMoments, ApplicationObjectResources.Strings.Locked, MessageBoxButtons.OK, SystemIcons.Exclamation);
					} else{
						m_sLastErrorMessage = ApplicationObjectResources.Strings.TheQuoteIsBeingProcessedOrHasBeenQueuedForProcessingPleaseTryAgainInAFewMoments;
					}
					break;
				case QuoteManager.LoadQuoteStatus.LockedByThisUser:
					if(!m_bDisablePopUps){
						ZALDETIABox.Show(string.Format(ApplicationObjectResources.Strings.ThisQuoteIsBeingEditedByCurrentUser, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular), ApplicationObjectResources.Strings.Locked);
					} else{
						m_sLastErrorMessage = string.Format(ApplicationObjectResources.Strings.ThisQuoteIsBeingEditedByCurrentUser, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
					}
					break;
				case QuoteManager.LoadQuoteStatus.LockedByAnotherUser:
					// Lock details are looked up by quoteID.
					string UserName = cQM.GetLockedUserName(quoteID);
					DateTime LockTimestamp = cQM.GetLockedTime(quoteID);
					string LockWarning;
					// The wording depends on what is known. With a user name, it names that user.
					// With no name and a remote manager, the message is generic. With no name and
					// a local manager, it blames a background process.
					if(!string.IsNullOrEmpty(UserName))
					{
						LockWarning = string.Format(ApplicationObjectResources.Strings.ThisQuoteIsBeingEditedBy, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular, UserName);
					}else if (!cQM.IsRunningLocally)
					{
						LockWarning = string.Format(ApplicationObjectResources.Strings.ThisQuoteIsBeingEdited, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
					}else
					{
						LockWarning = string.Format(ApplicationObjectResources.Strings.ThisQuoteIsBeingEditedByABackgroundProcess, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
					}
					// DateTime.MinValue means no lock time is known, so the time line is left off.
					if (LockTimestamp != DateTime.MinValue) {
						LockWarning += Environment.NewLine + string.Format(ApplicationObjectResources.Strings.ItWasLockedAt, LockTimestamp.ToString());
					}
					// With pop-ups disabled, only the warning is recorded and no unlock is
					// offered.
					if(m_bDisablePopUps){
						m_sLastErrorMessage = LockWarning;
                    } else if(m_oAppObject.User.Manufacturer && (!m_oAppObject.User.ValidateSecurity("CannotUnlockQuotes"))) {
						LockWarning += Environment.NewLine + string.Format(ApplicationObjectResources.Strings.IfYouUnlockAQuoteThatIsBeingEditedChangesCouldBeLost, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
						LockWarning += Environment.NewLine + string.Format(ApplicationObjectResources.Strings.DoYouWantToUnlockThisQuote, m_oAppObject.AppConfig.SystemNameRetailQuoteSingular);
						if (ZALDETIABox.Show(LockWarning, ApplicationObjectResources.Strings.Locked, MessageBoxButtons.YesNo) == DialogResult.Yes) {
							m_oAppObject.RemoteDataAccessSQL.ForceUnlockQuote(quoteID, false);
							lquote = LoadQuoteP(quoteID, loadingOptions, useThread, false);
						}
					} else {
						// The other users only see the warning, with an extra hint when the
						// manager is remote.
						if (!cQM.IsRunningLocally)
						{
							LockWarning += Environment.NewLine + ApplicationObjectResources.Strings.IfThisMessagePersistsTryExitingAndReopeningTheApplication;
						}
						ZALDETIABox.Show(LockWarning, ApplicationObjectResources.Strings.Locked);
					}
					break;
				case QuoteManager.LoadQuoteStatus.Success:
					
					// Lines are loaded here only for a remote manager and only when the options
					// ask for lines. When running locally, no separate line load is made.
					if(!loadingOptions.LoadQuoteWithoutLines && !cQM.IsRunningLocally){
						if(useThread){
							m_oBackgroundException = null;
							gcoQuote = lquote; // Load this into the global variable so our thread has access to it
							gcoLoadingOptions = loadingOptions;
							ASITBox.Show(new Thread(LoadQuoteLinesThread){Name = "LoadQuoteLinesThread"}, ApplicationObjectResources.Strings.LoadingLines, appName);
							lquote = gcoQuote;
							gcoQuote = null;
							if(m_oBackgroundException != null)
								throw new ApplicationException(ApplicationObjectResources.Strings.ErrorLoadingQuote, m_oBackgroundException);
						} else{
							cQM.LoadAllLineItemMasters(ref lquote, loadingOptions);
						}
					}
					// Marks approval as saved for each line item whose special-order process is
					// complete, and for their direct child items. The walk goes only two levels
					// deep, the same as in SaveQuote.
					foreach(clsLineItemMaster oLIM in lquote.LineItemMasters){
						foreach(clsLineItem oLI in oLIM.LineItems){
							if(oLI.SpecialOrderProcessComplete)
								oLI.SpecialOrderApprovalSaved = true;
							foreach(clsLineItem oLILine in oLI.LineItems){
								if(oLILine.SpecialOrderProcessComplete)
									oLILine.SpecialOrderApprovalSaved = true;
							}
						}
					}
					break;
			}
		    
           // Client data is synced only when a quote was obtained and the security check passes.
           // useThread is passed on to the sync.
           if(lquote != null && m_oAppObject != null && m_oAppObject.User.ValidateSecurity("UseClientSearchForExternalUsers") && m_oAppObject.LocalDataAccess != null) {
                m_oAppObject.SyncClientData(lquote.ClientID, useThread);
            }
		
			return lquote;
		}

        /// <summary>
        /// Reads the ID from the stub in gcoQuote and replaces it with the loaded quote. If Load
        /// throws, the stub stays, the status becomes Error, and LoadQuoteP rethrows.
        /// </summary>
        private void LoadQuoteThread(){
			try{
				clsQuotation oQuote = new clsQuotation();
				gclq = cQM.Load(gcoQuote.QuotationID, out oQuote, gcoLoadingOptions, ref gcFileNotFound);
				gcoQuote = oQuote;
			} catch(Exception e){
				m_oBackgroundException = e;
				gclq = QuoteManager.LoadQuoteStatus.Error;
			}
		}

		/// <summary>
		/// Fills gcoQuote in place through the ref argument, and records any exception for
		/// LoadQuoteP to rethrow.
		/// </summary>
		private void LoadQuoteLinesThread(){
			try{
				cQM.LoadAllLineItemMasters(ref gcoQuote, gcoLoadingOptions);
			} catch(Exception e){
				m_oBackgroundException = e;
			}
		}
		/// <summary>
		/// The overload chain defaults suppressUI to false, temporarySave to false, saveLineItems
		/// to true and parallel saving to false.
		/// </summary>
		public bool SaveQuote(clsQuotation quote, bool dirty, bool deleteMissingLines){
			return SaveQuote(quote, dirty, deleteMissingLines, false);
		}
        public bool SaveQuote(clsQuotation quote, bool dirty, bool deleteMissingLines, bool suppressUI) {
			return SaveQuote(quote, dirty, deleteMissingLines, suppressUI, false);
		}
        public bool SaveQuote(clsQuotation quote, bool dirty, bool deleteMissingLines, bool suppressUI, bool temporarySave){
			return SaveQuote(quote, dirty, deleteMissingLines, suppressUI, temporarySave, true);
		}
		public bool SaveQuote(clsQuotation quote, bool dirty, bool deleteMissingLines, bool suppressUI, bool temporarySave, bool saveLineItems){
			DateTime quoteLastModified;
			return SaveQuote(quote, dirty, deleteMissingLines, suppressUI, temporarySave, saveLineItems, false, out quoteLastModified);
		}
		/// <summary>
		/// Returns true when the header, the deletions and the line saves all succeed remotely, or
		/// when local AddSmartQuote succeeds. quoteLastModified stays DateTime.MinValue on the
		/// local path.
		/// </summary>
		public bool SaveQuote(clsQuotation quote, bool dirty, bool deleteMissingLines, bool suppressUI, bool temporarySave, bool saveLineItems, bool saveLineItemsInParallel, out DateTime quoteLastModified){
            Guid QuoteHistoryID = Guid.Empty;
			bool rc = false;
			quoteLastModified = DateTime.MinValue;
		    DateTime quoteLastModifiedFromServer = DateTime.MinValue;
			DateTime? qlm = null;
            if(!SkipLineItemBasedCalculationsOnSave) {
                UpdatePricesBeforeSave(quote, m_oAppObject);
            }
           
            if (!cQM.IsRunningLocally){
				bool syncQuoteLastModified = m_oAppObject.AppConfig.SyncQuoteLastModified;
                bool QuoteWasChangedWhileBeingEdited = false;
				// Saves the header first, which yields the history ID and timestamps that the line
				// item master saves below are tagged with.
				m_oAppObject.RemoteDataAccessSQL.AddSmartQuote(quote, null, out QuoteHistoryID, out QuoteWasChangedWhileBeingEdited, out quoteLastModified, out quoteLastModifiedFromServer);
				// qlm stays null when no timestamp came back, so the line saves receive null
				// rather than MinValue.
				if(quoteLastModified != DateTime.MinValue){
					qlm = quoteLastModified;
				}
				// The sync happens only if the config enables it, the server and local dates
				// differ by calendar day, and the quote was not changed while being edited. For
				// example, server 3 May 23:50 and local 4 May 00:10 differ, so the timestamp is
				// pushed.
				syncQuoteLastModified &= ((quoteLastModifiedFromServer.Date != quoteLastModified.Date) && (!QuoteWasChangedWhileBeingEdited));
				// Set true after the header save; the deletion and line steps below can only lower
				// it.
				rc = true;
				ZALDETIA.PelneLor.QuoteManager.HandleOutputErrorsAfterSave(quote, m_oAppObject.RemoteDataAccessSQL, suppressUI);
				bool deleteFailed = false;
				// With DisplayCopyLinesCheckBox on, removed masters are flagged Deleted and saved
				// through AddSmart, and the loop stops at the first failure. With it off, they are
				// deleted outright and the Delete result is not checked.
				if (quote.LineItemMasterToDeleteCount() > 0) {
					foreach (clsLineItemMaster oLIM in (ArrayList)quote.LineItemMasterListToDelete) {
						if (m_oAppObject.AppConfig.DisplayCopyLinesCheckBox) {
                            oLIM.Deleted = true;
							rc = cLIMM.AddSmart(quote.QuotationID, oLIM, QuoteHistoryID, qlm, quote.HashCodeTypeVersion);
                            if (rc) {
                                continue;                                
                            } else {
                                deleteFailed = true;
                                break;
                            }		
						} else {
							cLIMM.Delete(oLIM.LineItemMasterID, quote.QuotationID);
						}
					}
					// The pending-delete list is cleared only after a full run of flagged deletes;
					// the hard-delete path leaves it as is.
					if (m_oAppObject.AppConfig.DisplayCopyLinesCheckBox && !deleteFailed) {
						((ArrayList)quote.LineItemMasterListToDelete).Clear();
					}
				}
				if (saveLineItems) {
					foreach (clsLineItemMaster oLIM in quote.LineItemMasters) {
						foreach (clsLineItem oLI in oLIM.LineItems) {
							if (oLI.SpecialOrderProcessComplete) {
								oLI.SpecialOrderApprovalSaved = true;
							}
							foreach (clsLineItem oLILine in oLI.LineItems) {
								if (oLILine.SpecialOrderProcessComplete) {
									oLILine.SpecialOrderApprovalSaved = true;
								}
							}
						}
					}

					// The quote is enumerated directly for its masters. The sequential loop stops
					// at the first failed AddSmart, and in the parallel branch Break stops
					// iterations that have not yet started.
					if (quote.LineItemMasterCount() > 0) {
                        if (saveLineItemsInParallel) {
                            var itemsToAdd = new List<clsLineItemMaster>();
                            foreach (clsLineItemMaster oLIM in quote) {
                                itemsToAdd.Add(oLIM);
                            }

                            System.Threading.Tasks.Parallel.ForEach(itemsToAdd, (oLIM, oState)=>{
                                if(!cLIMM.AddSmart(quote.QuotationID, oLIM, QuoteHistoryID, qlm, quote.HashCodeTypeVersion)){
                                    rc = false;
                                    oState.Break();
                                }
                            });
                        } else {
                            foreach (clsLineItemMaster oLIM in quote) {
                                rc = cLIMM.AddSmart(quote.QuotationID, oLIM, QuoteHistoryID, qlm, quote.HashCodeTypeVersion);
                                if (!rc) {
                                    break;
                                }
                            }
                        }
					}
				}
				// A failed delete makes the save fail even if every line save succeeded.
				if (deleteFailed) {
					rc = false;
				}
				if(m_oAppObject.AppConfig.ShowContractAndPendingProjectTreeFolders){
					cQM.QuoteHasNoManufacturerLines(quote.QuotationID);
				}
				// The quote-changed flag is set whether or not the steps above succeeded.
				cQM.SetQuoteChangedFlag(quote.QuotationID, true);
                
				if(syncQuoteLastModified){				
					m_oAppObject.RemoteDataAccessSQL.UpdateQuoteLastModified(quote.QuotationID, quoteLastModified);
				}
				// Attachment dirty bits are cleared only after a fully successful remote save.
				if (rc) {
					quote.QuoteAttachments.ClearDirtyBits();
				}
			} else{
                // temporarySave takes priority over dirty. With neither set, a null dirty bit is
                // passed. deleteMissingLines is used only on this local path.
                ZALDETIA.CommonLibrary.Quotation.LocalQuoteDirtyBit? ldb = null;
				if(temporarySave)
					ldb = LocalQuoteDirtyBit.ForceDirtyBit;
                else if(dirty){
					ldb = LocalQuoteDirtyBit.UploadToServer;
				}
				rc = m_oAppObject.LocalDataAccess.AddSmartQuote(quote, quote.PIT.gUserID, deleteMissingLines, ldb);
				QuoteManager.HandleOutputErrorsAfterSave(quote, m_oAppObject.LocalDataAccess, suppressUI);
			}
			return rc;
		}
        public void UpdateChildQuoteFlag(clsQuotation quote) {
            cQM.UpdateChildQuoteFlag(quote);
        }
        /// <summary>
        /// The first pass, with two-step pricing off, sets the dealer totals, discounts, and tax
        /// and charge totals. Advanced quotes get a second pass on the same parameter object with
        /// TwoStep and TwoStepUser on, for the two-step and customer totals. Other quote types copy
        /// those from the dealer pass.
        /// </summary>
        public static void UpdatePricesBeforeSave(clsQuotation quote, clsApplicationObject appObject) {
		    var tp = appObject.GetQuotePricingParams(quote);
		    tp.UseTwoStepPrice = false;
		    tp.TwoStep = false;
		    tp.TwoStepUser = false;
            var ptDealer = Pricing.GetQuoteTotals(quote, tp);
		    quote.TotalDealerPrice = ptDealer.DealerGrandTotal;
            quote.TotalDealerPriceWithoutDiscount = ptDealer.DealerGrandTotalWithoutDiscount;
		    quote.CalculateDiscountAmount();
		    quote.CalculateDiscountPercent();
            Pricing.UpdateDealerTaxAndChargeTotalsOnQuote(quote, ptDealer);

            if (quote.QuoteType == QuoteTypes.Advanced) {
                tp.UseTwoStepPrice = false;
                tp.TwoStep = true;
                tp.TwoStepUser = true;
                var ptCustomer = Pricing.GetQuoteTotals(quote, tp);
                quote.TotalTwoStepPrice = ptCustomer.DealerGrandTotal;
                quote.TotalCustomerPrice = ptCustomer.CustomerGrandTotal;
                quote.TotalCustomerPriceWithoutDiscount = ptCustomer.CustomerGrandTotalWithoutDiscount;
            } else {
                quote.TotalTwoStepPrice = ptDealer.DealerGrandTotal;
                quote.TotalCustomerPrice = ptDealer.CustomerGrandTotal;
                quote.TotalCustomerPriceWithoutDiscount = ptDealer.CustomerGrandTotalWithoutDiscount;
            }
        }

        /// <summary>
        /// Gathers the commercial-series configurator ID, the display flags from AppConfig and one
        /// security check, then passes them to AttributeDisplayData.
        /// </summary>
        public static AttributeDisplayData GetAttributeDisplayData(clsQuotation quote, clsApplicationObject appObject,
            bool processPreferences) {
            var configuratorID = appObject.DataAccess.GetConfiguratorID(ConfiguratorTypes.CommercialSeriesConfigurator);
            var filterOnAttributesPrimaryKey = !appObject.AppConfig.UseAttributesPKFiltering;
            var showNonVisibleAnswers = appObject.AppConfig.ShowNonVisibleAnswersInAttributeDisplay;
            var includeAllConfigurators = appObject.AppConfig.IncludeAllConfiguratorsInAttributeDisplay;
            var hideAccessoryAttributes = appObject.AppConfig.HideAccessoryAttributes;
            var hideParentAttributes = appObject.AppConfig.HideParentAttributes;
            return new AttributeDisplayData(quote, configuratorID, filterOnAttributesPrimaryKey, includeAllConfigurators,
                showNonVisibleAnswers, appObject.User.ValidateSecurity("HideLinesForInaccessibleBrands"),
                processPreferences, appObject.AppConfig.HideAdditionalLinesInAttributeDisplay,
                hideParentAttributes, hideAccessoryAttributes);
        }
    
	}

}
