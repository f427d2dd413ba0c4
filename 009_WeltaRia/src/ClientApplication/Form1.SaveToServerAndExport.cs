/*
 * Keeps the partial Form1's quote-persistence and export actions: checking for engineering lines,
 * deciding from a quote's lock and certify state whether edits may be saved, pushing a quote to
 * the server, and writing quotes as XML to the clipboard or a file. The m_oCQ map, keyed by
 * QuotationID, holds each open quote's lock status, dirty status and working copy. It is read by
 * the lock check and both exporters, and written when a certified quote is unlocked. Overloads
 * that take no quote use m_oQuoteControl.CurrentQuote. A server save runs the lock check, acquires
 * dirty data, validates, saves remotely, and then saves locally and sets the cache dirty bit.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CenterpointUI;
using ZALDETIA.QuoteManagement;
using WeltaRia.WebCommon;
using WeltaRia.CenterpointResources;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.HelperClasses;
using ZALDETIA.CustomUIFramework;

namespace WeltaRia.ClientApplication
{
	public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// Check Engineer Status of forms
        /// </summary>
        private bool HaveEngineerQuotes(bool ShowMessage)
        {
            // With no quote open this returns false and never shows the message, even when
            // ShowMessage is true.
            if (m_oQuoteControl.CurrentQuote != null)
            {
                return HaveEngineerQuotes(m_oQuoteControl.CurrentQuote, ShowMessage);
            }
            return false;
        }

        /// <summary>
        /// Check Engineer Status of forms
        /// </summary>
        private bool HaveEngineerQuotes(clsQuotation quote, bool showMessage)
        {
            // The config flag decides whether child lines under line items count when looking for
            // lines that need engineering.
            bool lbRequireEngineer = SpecialOrderHelper.QuoteHasEngineering(quote, AppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines);
            // The notice appears only when no line needs engineering and the caller asked for a
            // message.
            if (!lbRequireEngineer & showMessage)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(Strings.NoLinesRequireEngineering, Strings.Engineer);
            }
            return lbRequireEngineer;
        }

        /// <summary>
        /// Check that the checked out quote is the same quote that we have as dirty, if not prompt the user
        /// </summary>
        private bool DoSomeLockChecking(bool CheckDirty, bool CheckCerfityStatus)
        {
            return DoSomeLockChecking(CheckDirty, CheckCerfityStatus, m_oQuoteControl.CurrentQuote);
        }

        /// <summary>
        /// Check that the checked out quote is the same quote that we have as dirty, if not prompt the user
        /// </summary>
        private bool DoSomeLockChecking(bool CheckDirty, bool CheckCertifyStatus, clsQuotation oQuote)
        {
            // The quote must already be in m_oCQ; Current_SaveQuoteToServer only calls this
            // overload after ContainsKey succeeds.
            CurrentQuote oCurrentQuote = m_oCQ[oQuote.QuotationID];
            bool save = false;

            // A lock status not handled below leaves save false.
            switch (oCurrentQuote.eOpenedLockStatus)
            {
                case OpenedLockStatus.ReadOnly:
                    // A read-only quote may still be saved only if it started as a PO, is not
                    // certified, has warranty data and has a first order date other than
                    // DateTime.MinValue; failing any one of these gives the notice below.
                    if (oCurrentQuote.oCurrentOpenQuote.StartedAsPO &&
                        oCurrentQuote.oCurrentOpenQuote.Status != QuoteStatus.Certified &&
                        oCurrentQuote.oCurrentOpenQuote.WarrantyInfo != null &&
                        oCurrentQuote.oCurrentOpenQuote.WarrantyInfo.ContainsData &&
                        oCurrentQuote.oCurrentOpenQuote.FirstOrderDate != DateTime.MinValue)
                    {
                        save = true;
                    }
                    else
                    {
                        // The user is told edits will not be saved, and the method returns false.
                        ZALDETIABox.Show(
                            string.Format(Strings.ThisQuotationHasBeenOpenedAsReadOnlyNoModificationsWillBeSaved,
                                          AppObject.AppConfig.SystemNameRetailQuoteSingular), Strings.Notification,
                            MessageBoxButtons.OK);
                    }
                    break;
                case OpenedLockStatus.EditAllowed:
                    save = true;
                    break;
                case OpenedLockStatus.EditWithPossibleCertifyIssue:
                    // The certify prompt appears only when the quote's dirty state is Certified
                    // and the caller asked for the certify check.
                    if ((oCurrentQuote.eIsDirty == DirtyStatus.Certified) && CheckCertifyStatus)
                    {
                        if (
                            ZALDETIABox.Show(
                                Strings.ThisQuotationHasBeenCertifiedIfYouSaveYourModificationsYouWillNeedToRecertifyTheQuoteWouldYouLikeToSaveYourModifications,
                                Strings.Notification, MessageBoxButtons.OKCancel) == DialogResult.OK)
                        {
                            // Accepting the prompt drops the certificate, returns the status to
                            // AsObtained and promotes the lock to EditAllowed. The entry is then
                            // stored back under the same ID, so later checks take the EditAllowed
                            // branch and do not prompt again; Cancel leaves save false.
                            oCurrentQuote.oCurrentOpenQuote.XMLCertificate = "Empty";
                            oCurrentQuote.oCurrentOpenQuote.Status = QuoteStatus.AsObtained;
                            oCurrentQuote.eOpenedLockStatus = OpenedLockStatus.EditAllowed;
                            m_oCQ[oQuote.QuotationID] = oCurrentQuote;

                            save = true;
                        }
                    }
                    else if (!CheckCertifyStatus)
                    {
                        save = true;
                    }
                    else if (oCurrentQuote.eIsDirty == DirtyStatus.Quote ||
                             oCurrentQuote.eIsDirty == DirtyStatus.None)
                    {
                        save = true;
                    }
                    break;
            }

            return save;
        }

        /// <summary>
        /// Only a Yes from the modal FormSaveToServer counts as consent; any other result returns
        /// false.
        /// </summary>
        private bool UserWantsToSaveToServer(ZALDETIA.CommonLibrary.QueueSaveTypeContext Context)
        {
            bool save = false;
            FormSaveToServer frm = new FormSaveToServer(this.Icon, AppObject, Context);

            if (frm.ShowDialog(this) == DialogResult.Yes)
            {
                save = true;
            }

            return save;
        }

        /// <summary>
        /// Saves current quote to remote SQL server (if it is locked and signed out)
        /// </summary>
        private bool Current_SaveQuoteToServer(clsQuotation Quote)
        {
            // Quotes not open in this session skip both the lock check and the dirty-data step
            // below.
            bool IsLocal = m_oCQ.ContainsKey(Quote.QuotationID);

            // Logging and the gbSaving flag apply only to users with the Developer right; the
            // matching end block is at the bottom.
            if (AppObject.User.ValidateSecurity("Developer"))
            {
                AppObject.LogUtility.PostMessage("Begin of SaveQuote To Server (dealer)");
                gbSaving = true;
            }

            // With no network nothing is sent, yet the method still returns true.
            if (AppObject.NetworkIsAvailable)
            {
                QuoteServerSave ServerSave = new QuoteServerSave(AppObject);

                // Manufacturer sessions skip the whole save and also return true.
                if (fIsManufacturer == false)
                {
                    // The certify check is turned off only when the config allows it and the user
                    // holds the right; if the config flag is true but the user lacks the right,
                    // CheckCertifyStatus is true.
                    bool CheckCertifyStatus = !(AppObject.AppConfig.AllowExternalCanEditQuoteWithoutRecertifying && AppObject.User.ValidateSecurity("CanEditQuoteWithoutRecertifying"));
                    bool lbContinue = (IsLocal == false ||
                                       DoSomeLockChecking(false, CheckCertifyStatus, Quote));
                    if (lbContinue)
                    {
                        if (IsLocal)
                        {
                            // Runs only for local quotes, before validation and the remote save.
                            m_oQuoteControl.AcquireDirtyData(Quote.QuotationID);
                        }

                        // Validation and a connection to the secure service must both succeed;
                        // otherwise nothing is saved and the method returns true.
                        if (m_oQuoteBusinessLogic.ValidQuote(Quote, QuoteStatus.SaveToServer, this)
                            && AppObject.RemoteDataAccess.HaveServerConnection(AppObject.AppConfig.SecureService)
                            )
                        {
                            // Starts as UpdateFailed; DoServerSave may overwrite it through the
                            // ref argument.
                            ReturnCodes DBReturnCode = ReturnCodes.UpdateFailed;

                            if (ServerSave.DoServerSave(Quote, false, ref DBReturnCode, false))
                            {
                                // After a successful server save the quote is saved locally with
                                // Reopen, CheckCertifyStatus, SkipMasterControlValidation and
                                // secondaryPass set. SaveToServer is false in this call.
                                Current_SaveQuote(Quote, true, false, false, false,
                                                  true, true, false, true, false, true, false, QuoteSaveContext.NoContext, false);

                                // With caching on, the local copy keeps the Quote dirty bit;
                                // otherwise the bit is cleared to None.
                                if (AppObject.AppConfig.AllowDataCaching && AppObject.LocalDataAccess.QuoteCacheOptions.Enabled)
                                {
                                    AppObject.LocalDataAccess.UpdateQuoteDirtyBit(Quote.QuotationID, LocalQuoteDirtyBit.Quote);
                                }
                                else
                                {
                                    AppObject.LocalDataAccess.UpdateQuoteDirtyBit(Quote.QuotationID, LocalQuoteDirtyBit.None);
                                }

                                // need to reset timestamp
                                if (IsLocal && m_oCQ.ContainsKey(Quote.QuotationID))
                                {
                                    m_oQuoteControl.UpdateQuoteLastServerSave(Quote.QuotationID);
                                }
                            }
                            else
                            {
                                // Any failed server save is handled like the other-computer case
                                // below.
                                DBReturnCode = ReturnCodes.Q_SAVE_OTHER_COMPUTER_STATUS;
                            }
                            // Also reached when DoServerSave succeeded but set this code through
                            // ref. The early return skips the Developer end-log and leaves
                            // gbSaving as set above.
                            if (DBReturnCode == ReturnCodes.Q_SAVE_OTHER_COMPUTER_STATUS)
                            {
                                // Clears the quote's serialized unit configuration and drawing
                                // data before reporting failure.
                                Quote.ResetUnitConfigurationSerialize();
                                Quote.ResetUnitDrawingSerialize();
                                return false;
                            }
                        }
                    }
                }
            }
            if (AppObject.User.ValidateSecurity("Developer"))
            {
                AppObject.LogUtility.PostMessage("End of SaveQuote To Server (dealer)");
                gbSaving = false;
            }
            // Every path that does not hit the other-computer return ends here with true,
            // including those where nothing was saved.
            return true;
        }

        /// <summary>
        /// Exports the current quote through the dealer XML export, to the clipboard or a file.
        /// This will prompt the user for formatting.
        /// </summary>
        private void Current_ExportDealerQuoteChooseFields()
        {
            // Either of the two rights turns on two-step export.
            bool twoStep = AppObject.User.ValidateSecurity("TwoStep") || AppObject.User.ValidateSecurity("TwoStepUser");
            // The dialog gets only the icon and the two-step flag, and its result is not used
            // here.
            FormCreateDealerExportXML dlg = new FormCreateDealerExportXML(Icon, twoStep);
            dlg.ShowDialog(this);
        }

        /// <summary>
        /// Exports the current quote through the dealer XML export, to the clipboard or a file.
        /// </summary>
        private void Current_ExportDealerQuote(bool ExportToClipboard, bool IncludeImages)
        {
            Current_ExportDealerQuote(ExportToClipboard, IncludeImages, m_oQuoteControl.CurrentQuote);
        }

        /// <summary>
        /// Exports the current quote through the dealer XML export, to the clipboard or a file.
        /// </summary>
        private void Current_ExportDealerQuote(bool ExportToClipboard, bool IncludeImages, clsQuotation oQuote)
        {
            string Result;
            // sAppPath is the folder that holds the export options config file.
            string AppPath = sAppPath;

            // Only do this if we're a legit quote in this session
            if (m_oCQ.ContainsKey(oQuote.QuotationID))
            {
                bool twoStep = AppObject.User.ValidateSecurity("TwoStep") ||
                               AppObject.User.ValidateSecurity("TwoStepUser");
                // Clipboard is simple
                if (ExportToClipboard)
                {
                    Cursor.Current = Cursors.WaitCursor;
                    // The export reads the working copy stored in m_oCQ, not the oQuote object
                    // passed in.
                    Result = (new DealerXMLExport(AppObject.DataAccess)).ExportQuote(m_oCQ[oQuote.QuotationID].oCurrentOpenQuote, IncludeImages, twoStep);

                    // The true argument keeps the text on the clipboard after the application
                    // exits.
                    Clipboard.SetDataObject(Result, true);
                    Cursor.Current = Cursors.Default;
                }
                // Not clipboard, do a nice little save dialog
                else
                {
                    string FileName = null;

                    // Check for default settings first
                    DealerXMLExportOptions dxo =
                        new DealerXMLExportOptions(AppPath + "\\" + DealerXMLExportOptions.ConfigFileName);
                    // A blank or missing default path skips the defaults and falls through to the
                    // save dialog.
                    if (dxo.DefaultPath != null && dxo.DefaultPath.Trim().Length > 0)
                    {
                        // Does this path exist?
                        if (!System.IO.Directory.Exists(dxo.DefaultPath))
                            System.IO.Directory.CreateDirectory(dxo.DefaultPath);

                        string Number = m_oCQ[oQuote.QuotationID].oCurrentOpenQuote.UserQuoteNumber;
                        // Check for Quote Number first
                        if (dxo.UseQuoteNumberAsFileName && Number != null && Number.Length > 0)
                        {
                            FileName = dxo.DefaultPath + "\\" + Number;
                        }
                        else if (dxo.DefaultFileName != null && dxo.DefaultFileName.Length > 0)
                        {
                            FileName = dxo.DefaultPath + "\\" + dxo.DefaultFileName;
                        }
                        // Add our extension
                        if (FileName != null && dxo.FileExtension != null && dxo.FileExtension.Length > 0)
                        {
                            // The dot and extension are added only when a name was chosen and the
                            // extension is not empty.
                            FileName += "." + dxo.FileExtension;
                        }
                    }
                    if (FileName == null)
                    {
                        // Before going through this exercise, make sure we have a valid path for it
                        SaveFileDialog SaveDialog = new SaveFileDialog();
                        SaveDialog.InitialDirectory = ".";
                        SaveDialog.Filter = "All files (*.*)|*.*";
                        SaveDialog.FilterIndex = 0;
                        SaveDialog.OverwritePrompt = true;
                        SaveDialog.RestoreDirectory = true;

                        // Cancel leaves FileName null, so nothing is exported or written.
                        if (SaveDialog.ShowDialog(this) == DialogResult.OK)
                        {
                            FileName = SaveDialog.FileName;
                        }
                    }
                    if (FileName != null)
                    {
                        Cursor.Current = Cursors.WaitCursor;
                        Result = (new DealerXMLExport(AppObject.DataAccess)).ExportQuote(m_oCQ[oQuote.QuotationID].oCurrentOpenQuote, IncludeImages, twoStep);
                        // The false argument overwrites an existing file. Names built from the
                        // defaults skip the dialog's overwrite prompt.
                        System.IO.StreamWriter file = new System.IO.StreamWriter(FileName, false);

                        file.Write(Result);
                        // Closing the writer flushes the XML to disk.
                        file.Close();

                        Cursor.Current = Cursors.Default;
                    }
                }
            }
        }

        private void Current_ExportQuote(bool ExportToClipboard, bool IncludeImages)
        {
            Current_ExportQuote(ExportToClipboard, IncludeImages, m_oQuoteControl.CurrentQuote);
        }

        /// <summary>
        /// Exports the current quote to the clipboard or a file in XML format.
        /// </summary>
        private void Current_ExportQuote(bool ExportToClipboard, bool IncludeImages, clsQuotation oQuote)
        {
            // Only do this if we're a legit quote in this session
            if (m_oCQ[oQuote.QuotationID].oCurrentOpenQuote != null)
            {
                string result;
                bool twoStep = AppObject.User.ValidateSecurity("TwoStep") || AppObject.User.ValidateSecurity("TwoStepUser");
                string appName = AppObject.AppConfig.ApplicationName;
                // Clipboard is simple
                if (ExportToClipboard)
                {
                    Cursor.Current = Cursors.WaitCursor;
                    // This exporter takes the two-step flag before the images flag, plus the
                    // application name, unlike the dealer exporter.
                    result = ZALDETIA.HelperClasses.QuoteExport.ExportQuote(m_oCQ[oQuote.QuotationID].oCurrentOpenQuote, twoStep, IncludeImages, appName);
                    Clipboard.SetDataObject(result, true);
                    Cursor.Current = Cursors.Default;
                }
                // Not clipboard, do a nice little save dialog
                else
                {
                    // Before going through this exercise, make sure we have a valid path for it
                    SaveFileDialog SaveDialog = new SaveFileDialog();
                    SaveDialog.InitialDirectory = ".";
                    SaveDialog.Filter = "All files (*.*)|*.*";
                    SaveDialog.FilterIndex = 0;
                    SaveDialog.OverwritePrompt = true;
                    SaveDialog.RestoreDirectory = true;

                    // The quote is exported only after the user confirms a file.
                    if (SaveDialog.ShowDialog(this) == DialogResult.OK)
                    {
                        System.IO.Stream stream;

                        Cursor.Current = Cursors.WaitCursor;
                        result = ZALDETIA.HelperClasses.QuoteExport.ExportQuote(m_oCQ[oQuote.QuotationID].oCurrentOpenQuote, twoStep, IncludeImages, appName);

                        // OpenFile gives the stream for the chosen file; the writer and then the
                        // stream are closed after writing.
                        if ((stream = SaveDialog.OpenFile()) != null)
                        {
                            System.IO.StreamWriter file = new System.IO.StreamWriter(stream);

                            file.Write(result);
                            file.Close();
                            stream.Close();
                        }

                        Cursor.Current = Cursors.Default;
                    }
                }
            }
        }


        private void OnCurrentSaveQuote(object sender, SaveQuoteEventArgs e)
        {
            // A save raised by the event sets Reopen, UpdateTimeStamp, SaveToServer, CheckReOrder,
            // CheckCertifyStatus and AskUserAboutServerSave, and passes on the event's touch-quote
            // flag.
            Current_SaveQuote(m_oQuoteControl.CurrentQuote, true, true, true, true, true, false, true, false, false, false,
                              false, QuoteSaveContext.NoContext, e.LoadTouchQuoteForWindows);
        }

        private void OnCurentOpenQuote(Guid quoteID)
        {
            // Opens the quote by ID on the user's preferred default start tab.
            Current_OpenQuote(quoteID, true, AppObject.User.ApplicationPreferences.DefaultStartTab, true, true, false,
                              false,
                              false, string.Empty, false);
        }

        private bool Current_SaveQuoteAndSetDirty(clsQuotation Quote)
        {
            // Marks the quote dirty before saving it.
            Current_DirtyQuote(true, Quote);
            return Current_SaveQuote(Quote);
        }
        private bool Current_SaveQuote(clsQuotation Quote)
        {
            // A plain save sets only UpdateTimeStamp and SaveToServer among the named flags, with
            // no save context.
            return Current_SaveQuote(Quote, false, true, true, false, false, false, false, false, false, false, false, QuoteSaveContext.NoContext, false);
        }

        private bool Current_SaveQuote(clsQuotation Quote, bool Reopen, bool UpdateTimeStamp, bool SaveToServer, bool CheckReOrder,
                               bool CheckCertifyStatus, bool SkipMasterControlValidation, bool AskUserAboutServerSave, bool secondaryPass, bool forceServerSave)
        {
            // Forwards the nine named flags and sets the two later flags and the final flag to
            // false, with no save context.
            return Current_SaveQuote(Quote, Reopen, UpdateTimeStamp, SaveToServer, CheckReOrder, CheckCertifyStatus,
                                     SkipMasterControlValidation, AskUserAboutServerSave, secondaryPass, forceServerSave, false, false, QuoteSaveContext.NoContext, false);
        }

    }
}
