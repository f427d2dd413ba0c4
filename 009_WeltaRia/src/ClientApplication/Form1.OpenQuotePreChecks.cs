/*
 * Runs the checks that come before a quote is opened in the main form and decides whether loading
 * goes on. Current_OpenQuotePreChecks picks between downloading the quote, comparing the
 * last-update times of the local copy, the cache and the server, and asking the user whether to
 * check the server. For that check it calls CheckServerQuoteVersion, which either offers a dialog
 * of actions or imports silently, and which compares line-item ids when the server copy is not
 * newer. When save-and-open-from-cache and the cache are both on, it then takes or checks an open
 * lock on the cached quote. DoReadOnlyChecksBeforeOpenQuote works on a quote already loaded: it
 * sets the quote's opened lock status and may close, reset or reopen it.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using WeltaRia.CenterpointResources;
using ZALDETIA.HelperClasses;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Compares the server's last-update time with dtLocalDate and returns the decision held in
        /// UserCanceled: true lets loading go on, false stops it. A newer server copy leads to the
        /// action dialog or a silent import. A server copy that is equal or older leads to a check
        /// of the local line-item ids against the server.
        /// </summary>
        private bool CheckServerQuoteVersion(Guid gQuoteID, bool UseThreadedDialog, DateTime dtLocalDate, bool skipUIForNonDirtyQuotes)
        {
            // Tags the performance record with the chosen action. It stays empty when the dialog
            // is dismissed or when OpenLocalReadOnly is chosen.
            string prefix = "";
            // Starts true, so any path that never assigns it lets loading continue. Examples are
            // OpenLocalReadOnly and valid line-item ids.
            bool UserCanceled = true;

            DateTime dtServerDate = DateTime.MinValue;

            // Fills dtServerDate by ref. Any code other than Success ends in the error box below
            // and a false result.
            ReturnCodes rc = AppObject.RemoteDataAccess.GetQuoteLastUpdated(gQuoteID, ref dtServerDate);

            if (rc == ReturnCodes.Success)
            {
                //if we need to get a newer version  
                if (dtServerDate > dtLocalDate)
                {
                    // UploadToServer means the local copy has changes not yet on the server, which decides
                    // whether the user must be asked before the copy is overwritten.
                    bool isQuoteDirty = (AppObject.LocalDataAccess.GetQuoteDirtyBit(gQuoteID) == (int)LocalQuoteDirtyBit.UploadToServer);

                    // Decides whether the dialog is shown. With skipUIForNonDirtyQuotes false it
                    // is always shown. With it true it is shown only when the local copy is dirty.
                    // For example, skip=true with a clean copy imports silently, while skip=true
                    // with a dirty copy still asks.
                    if (!skipUIForNonDirtyQuotes || isQuoteDirty)
                    {
                        // The dialog gets both dates and the dirty flag, so the user can see how
                        // old the local copy is and whether local changes would be lost.
                        FormNewerServerQuote formNewerServerQuote = new FormNewerServerQuote(this.Icon, dtServerDate, dtLocalDate, isQuoteDirty);
                        // Any result other than OK, such as closing the dialog, stops loading. The
                        // performance record is still written.
                        if (formNewerServerQuote.ShowDialog(this) == DialogResult.OK)
                        {
                            switch (formNewerServerQuote.UserAction)
                            {
                                // Abort stops loading with the local copy untouched.
                                case LoadQuoteAction.Abort:
                                    UserCanceled = false;
                                    prefix = "Cancel";
                                    break;
                                // Copies the quote first. OnCopyQuote returns Guid.Empty on
                                // failure, which stops loading. Otherwise control falls through to
                                // the Import case below, which imports the original gQuoteID, not
                                // the copy.
                                case LoadQuoteAction.CopyAndImport:
                                    prefix = "CopyAndImport";
                                    Guid EmptyGuid = Guid.Empty;
                                    if (EmptyGuid.Equals(OnCopyQuote(gQuoteID)))
                                    {
                                        UserCanceled = false;
                                        break;
                                    }
                                    goto case LoadQuoteAction.Import;
                                case LoadQuoteAction.Import:
                                    prefix = "Import";
                                    // The import result is the method's result: a failed import
                                    // stops loading.
                                    if (ImportQuote(gQuoteID))
                                    {
                                        UserCanceled = true;
                                    }
                                    else
                                    {
                                        UserCanceled = false;
                                    }
                                    break;
                                // Keeps the local copy as it is and continues loading without
                                // downloading.
                                case LoadQuoteAction.OpenLocal:
                                    UserCanceled = true;
                                    prefix = "Open";
                                    break;
                                // Sets neither flag, so UserCanceled stays true and loading
                                // continues with the local copy. The prefix stays empty.
                                case LoadQuoteAction.OpenLocalReadOnly:
                                    break;
                            }
                        }
                        else
                        {
                            UserCanceled = false;
                        }

                        // Written only on the dialog path, whatever the user chose, including
                        // dismissal.
                        AppObject.InsertPerformanceRecordOperationTotals(OperationType.OpenQuote, true, ConfiguratorTypes.NoConfigurator, null, false, prefix);
                    }
                    else
                    {
                        // Silent path, taken only when prompts are limited to dirty quotes and
                        // this copy is clean. The server copy replaces the local one with no
                        // question asked.
                        if (ImportQuote(gQuoteID))
                        {
                            UserCanceled = true;
                        }
                        else
                        {
                            UserCanceled = false;
                        }
                    }
                }
                else
                {
                    // Server copy is not newer. The remote check below reports through this flag
                    // whether it accepts the local set of ids, pending deletions included.
                    bool bIncludesDeletedLines = false;

                    //get the line item ids for the quote
                    List<Guid> lLID = AppObject.LocalDataAccess.GetLineItemMasterIDS(gQuoteID);
                    //add any pending deleted line items as well
                    lLID.AddRange(AppObject.LocalDataAccess.GetDeletedLineItemMasterIDS(gQuoteID));

                    //compare old/new ids
                    rc = AppObject.RemoteDataAccess.ValidLineItemMasterIDS(gQuoteID, lLID, out bIncludesDeletedLines);
                    // make sure this doesn't fail because the quote is locked
                    if (rc == ReturnCodes.Success)
                    {
                        //if the user has a line item which doesn't exist on the server ask if he wants to download the quote
                        if (!bIncludesDeletedLines)
                        {
                            // Loading stops so the user re-imports the full quote before working
                            // on an incomplete copy.
                            UserCanceled = false;
                            // The message tells the user where to find the forced download,
                            // because an ordinary open will not repair the copy.
                            ZALDETIABox.Show("This quote is missing line item information.  Please re-import the quote by right-clicking on it in the project tree and choosing Download From Server -> Force Download of All Lines", Strings.Error);
                        }
                    }
                    else if (rc == ReturnCodes.QuoteLocked)
                    {
                        // A quote locked on the server cannot be compared, but this is only a
                        // warning and loading continues with the local copy.
                        UserCanceled = true;
                        ZALDETIABox.Show(Strings.TheQuoteIsLockedOnTheServerAndCannotBeComparedToYourLocalCopy, Strings.Warning);
                    }
                    else
                    {
                        // Any other return code stops loading, and the code is shown to the user.
                        UserCanceled = false;
                        ZALDETIABox.Show(Strings.ERRORUnableToCompareLineItemMastersWithServerReturnCodeIs + rc.ToString(), Strings.Error);
                    }
                }
            }
            else
            {
                // Without the server date nothing can be compared, so loading stops.
                UserCanceled = false;
                ZALDETIABox.Show(Strings.ERRORUnableToGetLastUpdatedDateFromServerRC + rc.ToString(), Strings.Error);
            }

            return UserCanceled;
        }
        /// <summary>
        /// Returns true when the quote may be loaded. The steps run in a fixed order. First the
        /// cache access flag is reset. Then a disabled application is refused. Then, for
        /// non-manufacturer users only, the quote is downloaded or version-checked, and the cache
        /// lock step at bareword follows. Manufacturer users skip all of these and get true.
        /// PromptForServerCheck only gates the optional server version prompt; it does not affect
        /// downloads that are forced because the quote is missing or out of date.
        /// </summary>
        private bool Current_OpenQuotePreChecks(Guid gQuoteID, bool UseThreadedDialog, bool PromptForServerCheck)
        {
            // Stays true unless a later step sets it otherwise. A manufacturer user returns it
            // unchanged.
            bool ContinueLoading = true;

            //dont cache an existing quote.
            AppObject.LocalDataAccess.QuoteCacheOptions.AllowCacheAccessToCurrentQuote = false;

            // A disabled application never loads quotes. The else branch explains why and returns
            // false.
            if (!AppObject.ApplicationDisabled)
            {
                if (!AppObject.User.Manufacturer)
                {
                    // Read once here. When this right is held, the prompt below is skipped, and
                    // CheckServerQuoteVersion shows its dialog only for dirty quotes.
                    bool bSkipUIForNonDirtyQuotes = AppObject.User.ValidateSecurity("CheckVersionOnLoadQuotePromptForChangesOnly");;
                    // A quote that is missing locally, or that has missing data, is always
                    // downloaded. The import result decides whether loading continues, and the
                    // cache lock step still runs afterwards.
                    if (!AppObject.LocalDataAccess.QuoteExists(gQuoteID) || AppObject.DataAccess.QuoteHasMissingData(gQuoteID))
                    {
                        //always download new quotes
                        ContinueLoading = ImportQuote(gQuoteID);
                    }
                    else
                    {
                        // All three dates start at DateTime.MinValue, so a source that cannot be
                        // read never looks newer. If the cache has no copy, dtCacheDate stays
                        // MinValue and dtClientDate < dtCacheDate is false.
                        DateTime dtServerDate;
                        dtServerDate = DateTime.MinValue;
                        DateTime dtClientDate;
                        dtClientDate = DateTime.MinValue;
                        DateTime dtCacheDate;
                        dtCacheDate = DateTime.MinValue;
                        if (AppObject.LocalDataAccess.QuoteCacheOptions.SaveAndOpenQuoteFromCache)
                        {
                            if (AppObject.LocalDataAccess.QuoteExists(gQuoteID))
                            {
                                dtClientDate = AppObject.LocalDataAccess.GetLastUpdateTime(gQuoteID);
                            }

                            if (AppObject.LocalDataAccess.QuoteCacheOptions.QuoteExistOnCache(gQuoteID))
                            {
                                dtCacheDate = AppObject.LocalDataAccess.QuoteCacheOptions.GetCacheLastUpdateTime(gQuoteID);
                            }

                            // Failures of the server query are swallowed and its return code is
                            // not checked. dtServerDate then stays MinValue, so the server side
                            // cannot trigger the import below.
                            try
                            {
                                AppObject.RemoteDataAccess.GetQuoteLastUpdated(gQuoteID, ref dtServerDate);
                            }
                            catch
                            {
                            }
                        }
                        if (AppObject.LocalDataAccess.QuoteCacheOptions.SaveAndOpenQuoteFromCache)
                        {
                            // A local copy older than either the cache or the server copy is
                            // replaced. For example, a client time of 10:00 against a cache time
                            // of 10:05 imports the quote even when the server time could not be
                            // read.
                            if ((dtClientDate < dtCacheDate) || (dtClientDate < dtServerDate))
                            {
                                ContinueLoading = ImportQuote(gQuoteID);
                                // Jumps past the version prompt, because the copy was just
                                // refreshed. The cache lock step at bareword still runs.
                                goto bareword;
                            }
                        }
                        // The prompt needs the caller's flag, a network, and either the
                        // version-check right or the prompt-for-changes-only right.
                        if (PromptForServerCheck && AppObject.NetworkIsAvailable && (AppObject.User.ValidateSecurity("CheckVersionOnLoadQuote") || bSkipUIForNonDirtyQuotes))
                        {
                            // Read again here because the earlier read only happens when the cache
                            // option is on.
                            dtClientDate = AppObject.LocalDataAccess.GetLastUpdateTime(gQuoteID);

                            // By code review determined, that if dtClientDate = DateTime.MinValue, then the following IF-statement decline by
                            // one minute. This leads to, that every quote load causes a usdated message. So, we don't continue, if dtClientDate
                            // isn't available.

                            if (dtClientDate != DateTime.MinValue)
                            {
                                DialogResult VersionCheckResult;
                                if (bSkipUIForNonDirtyQuotes)
                                {
                                    // With the changes-only right the timed question is skipped,
                                    // and the server check always runs, as if Yes had been chosen.
                                    VersionCheckResult = DialogResult.Yes;
                                }
                                else
                                {
                                    // The timed box preselects Yes and counts down from
                                    // CheckVersionMessageCountdown, so an unattended prompt goes
                                    // on to the server check.
                                    VersionCheckResult = ZALDETIATimedMessageBox.Show(String.Format(Strings.CheckServerForNewerVersionOfThisQuoteOrder, AppObject.AppConfig.SystemNameRetailQuoteSingular), Strings.CheckVersion, MessageBoxButtons.YesNoCancel, ZALDETIATimedButton.Yes, AppObject.AppConfig.CheckVersionMessageCountdown);
                                }

                                switch (VersionCheckResult)
                                {
                                    case DialogResult.Yes:
                                        // The server check's result becomes the final decision
                                        // unless the cache step below changes it.
                                        ContinueLoading = CheckServerQuoteVersion(gQuoteID, UseThreadedDialog, dtClientDate, bSkipUIForNonDirtyQuotes);
                                        break;
                                    case DialogResult.No:
                                        ContinueLoading = true;
                                        break;
                                    // Any result not listed here leaves ContinueLoading unchanged.
                                    case DialogResult.Cancel:
                                        ContinueLoading = false;
                                        break;
                                }
                            }
                        }
                    }

                // Reached both by falling through and by the goto above. It runs whatever value
                // ContinueLoading holds at this point.
                bareword:
                    // if save and open quotes from cache option is on, then
                    // check cache before oepning quote
                    if (AppObject.LocalDataAccess.QuoteCacheOptions.SaveAndOpenQuoteFromCache && AppObject.LocalDataAccess.QuoteCacheOptions.Enabled)
                    {
                        // A quote that has no cache copy keeps this true, so no lock is taken and
                        // no warning is shown.
                        bool QuoteOpenedFromCache = true;
                        if (AppObject.LocalDataAccess.QuoteCacheOptions.QuoteExistOnCache(gQuoteID))
                        {
                            // Another open lock exists and cannot be accessed, so loading stops
                            // and the warning path is taken.
                            if (AppObject.LocalDataAccess.QuoteCacheOptions.OpenLockExist(gQuoteID) && !AppObject.LocalDataAccess.QuoteCacheOptions.AccessLockQuoteOnCache(gQuoteID))
                            {
                                ContinueLoading = false;
                                QuoteOpenedFromCache = false;
                            }

                            // When no open lock exists, this session takes one. If locking fails,
                            // loading stops just as with a foreign lock.
                            if (!AppObject.LocalDataAccess.QuoteCacheOptions.OpenLockExist(gQuoteID))
                            {
                                clsQuotation CacheLockQuote = new clsQuotation();
                                CacheLockQuote.QuotationID = gQuoteID;
                                if (!AppObject.LocalDataAccess.LockQuoteOnCacheFromOpen(CacheLockQuote))
                                {
                                    ContinueLoading = false;
                                    QuoteOpenedFromCache = false;
                                }
                            }
                        }

                        // Reached only when the cached quote could not be locked for this open.
                        if (!QuoteOpenedFromCache)
                        {
                            bool bShowCacheWarning = true;

                            //allow user to ignore lock/open quote from cache
                            bool bAllowToIgnore = AppObject.LocalDataAccess.QuoteCacheOptions.AllowUserToIgnoreCacheWriteLocks;
                            // Even when ignoring write locks is allowed, the retry below runs only
                            // if AllowCacheAccessToCurrentQuote is true. This method set that flag
                            // to false on entry.
                            if (bAllowToIgnore)
                            {
                                //handle edge case when cache quote becomes czusy

                                if (AppObject.LocalDataAccess.QuoteCacheOptions.AllowCacheAccessToCurrentQuote)
                                {
                                    // Retries taking the open lock only if no lock exists now.
                                    if (!AppObject.LocalDataAccess.QuoteCacheOptions.OpenLockExist(gQuoteID))
                                    {
                                        clsQuotation CacheLockQuote = new clsQuotation();
                                        CacheLockQuote.QuotationID = gQuoteID;
                                        if (!AppObject.LocalDataAccess.LockQuoteOnCacheFromOpen(CacheLockQuote))
                                        {
                                            ContinueLoading = false;
                                        }
                                        else
                                        {
                                            // The retry succeeded, so loading goes on and the
                                            // warning is suppressed.
                                            ContinueLoading = true;
                                            bShowCacheWarning = false;
                                        }
                                    }
                                }
                            }

                            // Loading has already been stopped on this path. The steps below only
                            // inform the user.
                            if (bShowCacheWarning)
                            {
                                //show warning dialog
                                string UserFirstName = AppObject.LocalDataAccess.QuoteCacheOptions.GetUserFirstName(gQuoteID);
                                string QuoteName = AppObject.LocalDataAccess.QuoteCacheOptions.GetQuotationName(gQuoteID);
                                string MachineName = AppObject.LocalDataAccess.QuoteCacheOptions.GetMachineName(gQuoteID);
                                // The warning needs both the user's first name and the quote name.
                                // Without them no message is shown, but loading still stops.
                                if (!String.IsNullOrEmpty(UserFirstName) && !String.IsNullOrEmpty(QuoteName))
                                {
                                    AlternateQuoteSearchInfo oAltInfo = new AlternateQuoteSearchInfo(AppObject);
                                    oAltInfo.CustomerFirstName = UserFirstName;
                                    oAltInfo.QuotationName = QuoteName;
                                    oAltInfo.MachineName = MachineName;
                                    // The programming point decides whether to inform the user and
                                    // supplies the text in QuoteNotFoundMessage.
                                    if (m_oProgrammingPoints.InformUserQuoteAlreadyOpened(oAltInfo))
                                    {
                                        string QuoteName2 = oAltInfo.QuoteNotFoundMessage;
                                        if (!String.IsNullOrEmpty(QuoteName2))
                                        {
                                            // Shown only when the programming point returned a
                                            // non-empty text.
                                            MessageBox.Show(QuoteName2, String.Format(Strings.OpenQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // The reasons are checked in this order, and only the first that applies is shown.
                if (AppObject.ApplicationHasExpired)
                {
                    ZALDETIABox.Show(Strings.ApplicationTokenHasExpiredOrLocalSystemClockDoesNotMatchServerClockPleaseRestartTheApplicationToAuthenticateTheTokenOrVerifyLocalSystemClockSettings, Strings.Error);
                }
                else if (AppObject.NewApplicationVersion)
                {
                    ZALDETIABox.Show(Strings.ANewApplicationVersionHasBeenReleasedTheApplicationMustBeReStarted, Strings.Error);
                }
                else
                {
                    ZALDETIABox.Show(Strings.TheApplicationMustBeReStarted, Strings.Error);
                }

                ContinueLoading = false;
            }

            return ContinueLoading;
        }

        /// <summary>
        /// Reopens the given quote by id through Current_OpenQuote, using the user's default start
        /// tab and a fixed set of flags.
        /// </summary>
        private void Current_ReopenQuote(clsQuotation quote)
        {
            Current_OpenQuote(quote.QuotationID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, false, string.Empty, false);
        }

        /// <summary>
        /// Decides how an already loaded quote is opened and stores the result in
        /// currentQuote.eOpenedLockStatus. At most one message is shown, and only at the end. Three
        /// paths return early with continueLoading false and without storing a status: a quote
        /// locked for processing, the verification dialog's edit choice, and that dialog's other
        /// outcomes. These paths close, reset or reopen the quote themselves.
        /// </summary>
        private void DoReadOnlyChecksBeforeOpenQuote(ref CurrentQuote currentQuote,
            Guid quoteID, bool useThreadedDialog, out bool continueLoading)
        {
            // Only the early returns below set this to false.
            continueLoading = true;

            string sMessage = null;
            string sCaption = null;
            clsQuotation oQuote = currentQuote.oCurrentOpenQuote;
            // Stays Success unless a check below downgrades it to ReadOnly or returns another
            // status.
            OpenedLockStatus eLockStatus = OpenedLockStatus.Success;

            QuoteIsReadOnlyCheckParameters oParameters = new QuoteIsReadOnlyCheckParameters(oQuote, AppObject);
            // The programming point can force read-only with its own message and caption. When it
            // does, all built-in checks are skipped.
            QuoteIsReadOnlyCheckResults oResults = m_oProgrammingPoints.QuoteIsReadOnlyCheck(oParameters);

            if (oResults.ReadOnly)
            {
                // Empty texts from the programming point fall back to the built-in read-only
                // message and the Notification caption.
                if (!string.IsNullOrEmpty(oResults.Message))
                {
                    sMessage = oResults.Message;
                }
                else
                {
                    sMessage = QuoteHelper.GetMessageForThisDesignReadOnly(AppObject, Strings.ThisQuoteIsReadOnly);
                }

                if (!string.IsNullOrEmpty(oResults.Caption))
                {
                    sCaption = oResults.Caption;
                }
                else
                {
                    sCaption = Strings.Notification;
                }

                eLockStatus = OpenedLockStatus.ReadOnly;
            }
            else
            {
                // Built-in rules decide the status from the quote's state, and they fill sMessage
                // and sCaption by ref when they apply.
                eLockStatus = QuoteHelper.PerformReadOnlyChecksOnQuote(AppObject, oQuote.Status,
                            oQuote.ChildType, oQuote.Cancled, oQuote.ReadOnly,
                            Convert.ToBoolean(oQuote.WasCertified), oQuote.WorkflowQueueQuoteStatus,
                            oQuote.SpecialOrderOwnerUserID, oQuote.FirstOrderDate, QuoteHelper.AllPOLinesAreInvoiced(oQuote),
                            QuoteHelper.QuoteIsWarrantyOrder(oQuote), ref sMessage, ref sCaption);

                // Set only in the engineering branch when the lock reason is neither a user lock
                // nor a processing lock. A lock is then requested near the end of this method.
                bool CheckLockedByAnotherUser = false;
                QuoteStatus enStatus = oQuote.Status;
                if (eLockStatus == OpenedLockStatus.Success)
                {
                    // These engineering checks apply only to non-manufacturer users and only while
                    // the built-in checks still allow editing.
                    if (enStatus == QuoteStatus.Engineering &&
                        !AppObject.User.Manufacturer)
                    {
                        // When modifying before assignment to an engineer is allowed, the checks
                        // apply only once an owner is set.
                        if (!AppObject.AppConfig.AllowSpecialOrderUnitModifyBeforeAssignToEngineer ||
                            oQuote.SpecialOrderOwnerUserID != Guid.Empty)
                        {
                            if (AppObject.AppConfig.AllowEngineeringQuoteEdits)
                            {
                                int lockreason = 0;
                                // The lock reason comes back as an int and is cast to LockReason.
                                AppObject.RemoteDataAccess.IsQuoteLocked(oQuote.QuotationID, ref lockreason);
                                LockReason lr = (LockReason)lockreason;
                                if (lr == LockReason.UserOpened)
                                {
                                    sMessage = Strings.ThisQuoteIsCurrentlyLockedByAnotherUserAnyChangesYouMakeWillNotBeAbleToBeSavedThisQuoteIsReadOnly;
                                    sCaption = Strings.Notification;
                                    eLockStatus = OpenedLockStatus.ReadOnly;
                                }
                                else if (lr == LockReason.ProcessingControl || lr == LockReason.ProcessingControlEngineering)
                                {
                                    // The quote is closed and loading stops, because a processing
                                    // lock does not allow even a read-only open.
                                    ZALDETIABox.Show(Strings.ThisQuoteIsCurrentlyLockedForProcessingPleaseTryAgainInAFewMinutes, Strings.Notification, MessageBoxButtons.OK);
                                    Current_CloseQuote(true, false, oQuote);
                                    continueLoading = false;
                                    return;
                                }
                                else
                                {
                                    // The quote stays editable, but the user is warned that some
                                    // changes may be refused.
                                    sMessage = Strings.ThisQuoteIsWaitingForEngineeringCertainChangesToThisQuoteMayNotBeAllowed;
                                    sCaption = Strings.Notification;
                                    CheckLockedByAnotherUser = true;
                                }
                            }
                        }
                    }

                    // These checks handle a quote pending verification when the user is a
                    // manufacturer.
                    if (enStatus == QuoteStatus.PendingVerification &&
                            AppObject.User.Manufacturer)
                    {
                        if (AppObject.User.ValidateSecurity("CanVerifyQuotes"))
                        {
                            // Users with CanVerifyQuotes skip the dialog. This method never resets
                            // the field, so it stays true for later opens.
                            m_bOpenFromOrderHoldForm = true;
                        }

                        // Without that flag the user must pick how to proceed in the verification
                        // dialog.
                        if (!m_bOpenFromOrderHoldForm)
                        {
                            FormQuoteVerificationDialog formQuoteVerificationDialog = new FormQuoteVerificationDialog(AppObject);
                            if (formQuoteVerificationDialog.ShowDialog(this) == DialogResult.OK)
                            {
                                if (formQuoteVerificationDialog.OpenReadOnly)
                                {
                                    eLockStatus = OpenedLockStatus.ReadOnly;
                                }
                                else if (formQuoteVerificationDialog.EditQuote)
                                {
                                    // Editing removes the hold and posts a download message. The
                                    // quote is then reset and opened again from scratch, and the
                                    // project tree is updated. This load stops because the reopen
                                    // replaces it.
                                    AppObject.RemoteDataAccessSQL.RemoveQuoteVerificationHold(oQuote.QuotationID, AppObject.User.UserID);
                                    AppObject.RemoteDataAccessSQL.PostDownloadQuoteMessage(oQuote);
                                    ResetQuote(oQuote);

                                    Current_OpenQuote(quoteID, useThreadedDialog, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false, false, true, string.Empty, false);
                                    projectControl1.UpdateQuote(quoteID);
                                    continueLoading = false;
                                    return;
                                }
                                else
                                {
                                    // OK with neither choice set closes the quote without opening
                                    // it.
                                    ResetQuote(oQuote);
                                    continueLoading = false;
                                    return;
                                }
                            }
                            else
                            {
                                // A dismissed dialog releases any lock held on the quote before
                                // resetting it, so the quote is not left locked on the server.
                                if (oQuote != null && AppObject.RemoteDataAccessSQL != null)
                                {
                                    if (AppObject.RemoteDataAccessSQL.QuoteLocked(oQuote.QuotationID) == LockReason.Locked)
                                    {
                                        AppObject.RemoteDataAccessSQL.UnlockQuote(oQuote.QuotationID, AppObject.RemoteDataAccessSQL.UserID);
                                    }
                                }
                                ResetQuote(oQuote);
                                continueLoading = false;
                                return;
                            }
                        }
                        else if (!AppObject.User.ValidateSecurity("CanVerifyQuotes"))
                        {
                            // Reached when the flag is already set but the user lacks
                            // CanVerifyQuotes, for example when it was set by an earlier open. The
                            // quote then opens read-only.
                            sMessage = Strings.ThisQuoteIsPendingVerificationAnyChangesYouMakeWillNotBeSavedThisQuoteIsReadOnly;
                            sCaption = Strings.Notification;
                            eLockStatus = OpenedLockStatus.ReadOnly;
                        }
                    }
                } if (eLockStatus != OpenedLockStatus.ReadOnly && !AppObject.User.Manufacturer)
                {
                    // For non-manufacturer users, any queued background process for the quote
                    // forces read-only. Orders queued in the background get their own message.
                    Guid gQueueID = Guid.Empty;
                    int iQueueStatus = 0;
                    QueueBackgroundProcess BackgroundQuoteProcess = AppObject.LocalDataAccess.GetQuoteBackgroundProcess (oQuote.QuotationID, out gQueueID, out iQueueStatus);
                    if (BackgroundQuoteProcess != QueueBackgroundProcess.None)
                    {
                        if (BackgroundQuoteProcess == QueueBackgroundProcess.OrderInBackground)
                        {
                            sMessage = Strings.ThisQuoteIsQueuedToBeOrderedInTheBackgroundAnyChangesYouMakeWillNotBeSavedThisQuoteIsReadOnly;
                        }
                        else
                        {
                            sMessage = Strings.ThisQuoteIsQueuedForABackgroundProcessAnyChangesYouMakeWillNotBeSavedThisQuoteIsReadOnly;
                        }
                        sCaption = Strings.Notification;
                        eLockStatus = OpenedLockStatus.ReadOnly;
                    }
                }       
        

                // Requests the server lock for the engineering case above. This runs only if
                // nothing has made the quote read-only.
                if (eLockStatus != OpenedLockStatus.ReadOnly && CheckLockedByAnotherUser)
                {
                    string lockReadableText = "";
                    AppObject.RemoteDataAccess.GetQuoteLock(oQuote.QuotationID, AppObject.User.UserID, ref lockReadableText);
                }
            }

            // Stored on every path that reaches here, including an unchanged Success status.
            currentQuote.eOpenedLockStatus = eLockStatus;

            if (!String.IsNullOrEmpty(sMessage))
            {
                // Shown after the status is stored, so the user sees only the last message set by
                // the checks.
                ZALDETIABox.Show(sMessage, sCaption);
            }
        }
    }
}
