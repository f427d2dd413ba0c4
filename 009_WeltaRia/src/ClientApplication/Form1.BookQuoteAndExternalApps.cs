/*
 * Books a quote through a fixed chain of checks, refreshes price data, and launches configured
 * external programs or report links from the main form. Booking runs checks in order, and the
 * first one that fails stops it. The checks are hooks, price book, ship dates, duplicate PO,
 * engineering, quantity, price key update, and product usability. After them the quote is
 * prepared, saved, booked and closed. Open quotes are held in m_oCQ, keyed by QuotationID, while
 * m_oQuoteControl.CurrentQuote supplies the quote that price updates, launch arguments and extra
 * functions work on. Several menu handlers open their modal tools only while m_oCQ is empty, that
 * is, while no quote is open.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Diagnostics;
using System.IO;
using System.Data;
using System.Threading;
using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.IDataAccess;
using ZALDETIA.QuoteManagement;
using ZALDETIA.CenterpointUI;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        #region events

        /// <summary>
        /// Most rejections after BeforeBooking call AfterBooking before returning, so the hook pair
        /// stays balanced. Three exits skip AfterBooking: a vetoing BeforeBooking, a failed price
        /// key update, and a failed product usability check.
        /// </summary>
        private void Current_BookQuote(clsQuotation oQuote)
        {
            // Impersonated sessions are turned away before any hook or data call runs, so neither
            // BeforeBooking nor AfterBooking fires for them.
            if (AppObject.User.ImpersonatedSession)
            {
                MessageBox.Show(Strings.ImpersonateSessionBookMessage, 
                    Strings.ImpersonateSessionInvalidOperationTitle,
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning
                );

                // This should never ever happen. Look for errors in the security set up if it does.
                return;
            }

            // Runs before the BeforeBooking hook, so whatever this call puts on oQuote is already
            // in place when the hook and the checks below read it.
            AppObject.GetQuoteDirtyData(oQuote);

            // A false result from the hook ends booking silently, with no message and no
            // AfterBooking call.
            if (!m_oProgrammingPoints.BeforeBooking(oQuote, AppObject))
            {
                return;
            }

            // Do this to get the oCurrentOpenQuote, since that the one we are saving
            CurrentQuote oCQ = m_oCQ[oQuote.QuotationID];           

            //validate whether the quote has the latest pricing for eachl line
            if (!m_oQuoteBusinessLogic.VerifyPriceBook(oQuote, false, false, this))
            {
                // From here on, each failed check calls AfterBooking before returning so that the
                // programming point sees the end of the attempt.
                m_oProgrammingPoints.AfterBooking(oQuote, AppObject);
                return;
            }

            // The true argument here differs from the false flags given to VerifyPriceBook; the
            // return value alone decides whether booking goes on.
            if (!m_oQuoteBusinessLogic.ValidateShipDates(oQuote, true, this))
            {
                // do not let them book, let the w/port fix or reset the dates
                m_oProgrammingPoints.AfterBooking(oQuote, AppObject);
                return;
            }
			
			//Validate PO duplication
            if (AppObject.RemoteDataAccess.DuplicatePONumberClass(oQuote.PONumber, oQuote.ClientID, oQuote.QuoteNumber + "#CHECK#"))
            {
                // The PO number is checked against the client with the quote number plus a marker
                // suffix, and a match is reported as a duplicate.
                ZALDETIABox.Show(Strings.CannotHaveADuplicatePONumberPleaseReenter, Strings.BookingValidation);
                // The rejected PO number is replaced by the one kept in oCQ.txtOriginalPONumber,
                // so the quote does not keep a number that failed the duplicate test.
                oQuote.PONumber = oCQ.txtOriginalPONumber;

                m_oProgrammingPoints.AfterBooking(oQuote, AppObject);
                return;
            }

            // Lines whose engineering failed block booking; the message asks the user to delete
            // them or send them to engineering again.
            if (!SubmitOrderHelper.NoLinesFailedEngineering(AppObject.AppConfig, oQuote))
            {
                ZALDETIABox.Show(HelperClasses.Resources.Strings.SomeSpecialOrderLinesCannotBeCreatedTheyNeedToBeDeletedOrReSubmitedToEngineering, Strings.Error);
                m_oProgrammingPoints.AfterBooking(oQuote, AppObject);
                return;
            }

            // A second engineering gate: lines that still need engineering also block booking,
            // with a different message.
            if (!SubmitOrderHelper.NoLinesNeedEngineering(AppObject.AppConfig, oQuote, false))
            {
                ZALDETIABox.Show(Strings.SomeLinesRequireEngineeringThisQuoteMustBeSubmittedForEngineeringBeforeItCanBeBooked, Strings.Error);
                m_oProgrammingPoints.AfterBooking(oQuote, AppObject);
                return;
            }

            // The quantity check reports its own problem through this form, so this branch only
            // ends the attempt.
            if (!m_oQuoteBusinessLogic.NoLinesOverMaximumQty(oQuote, this))
            {
                m_oProgrammingPoints.AfterBooking(oQuote, AppObject);
                return;
            }

            // the data used for determining total out of date prices should always be the data located on the desktop
            // so don't refer to the textboxes on QuoteSummary.
            if (!UpdatePKAndLockPricing(UpdateLocations.Booking))
            {
                // This call passes Guid.Empty, so the price key update works on
                // m_oQuoteControl.CurrentQuote rather than on oQuote directly. A failure returns
                // without AfterBooking.
                return;
            }

            //Have to check again to see if can't sell flag is on for a quote
            //that was valid at time of entry
            if (!m_oQuoteBusinessLogic.ValidateProductUseablity(oQuote, false, this))
            {
                // The form is refreshed with the quote, which may have changed during the price
                // key update, and the method returns without AfterBooking.
                Form_UpdateTheWorld(oQuote);
                return;
            }

            ZALDETIA.QuoteManagement.QuoteBook oBooker = new ZALDETIA.QuoteManagement.QuoteBook(AppObject);
            // PrepareQuoteForBook gets the submit validation result; a null return sends control
            // to the header error dialog below instead of saving.
            clsQuotation oQuoteToSave = oBooker.PrepareQuoteForBook(oQuote, m_oQuoteControl.ValidateSubmit(oQuote.QuotationID), AppObject);
            if (oQuoteToSave != null)
            {
                // The quote is marked heavily dirty before the first save so the save sees it as
                // changed.
                oCQ.eIsDirty = DirtyStatus.Heavy;
                // This first save passes true in the sixth flag, whereas the save in the
                // non-manufacturer branch passes false there; DoBooking runs only after this save.
                Current_SaveQuote(oQuoteToSave, false, false, false, false, true, false, false, false, false, false, false, QuoteSaveContext.eNone, false);
                // A false result from DoBooking leaves the quote open and unselected state
                // untouched, and only AfterBooking runs.
                if (oBooker.DoBooking(oQuoteToSave))
                {
                    //Need to save normally to server
                    if (fIsManufacturer) // tracks which app this is running under. If remoting, this turns to true.
                    {
                        //if we had the project already loaded on the client, that would work.  But this just closed / reopened.  So its not available.  
                        // what is available is the project control - so lets' make it go request it.
                        oCQ.eIsDirty = DirtyStatus.None;
                        // The updated entry is written back into m_oCQ under the same QuotationID
                        // before the project control is asked to reload that quote.
                        m_oCQ[oQuote.QuotationID] = oCQ;
                        // Uses the ID from oCQ.oCurrentOpenQuote, which is the quote stored for
                        // oQuote's QuotationID.
                        projectControl1.UpdateQuote(oCQ.oCurrentOpenQuote.QuotationID);
                    }
                    else
                    {
                        // When booking an order, the quote gets treated like it is no longer in the package. All of the line items and pricing will be hidden.
                        // When we save the quote in this case, we want to reset the dirty bit to 2, because we edited the line items and the were set to 1 
                        // when we called the CLOSE QUOTE from the PF code. Then, don't save normally to the server, Mute the WCF call.
                        oCQ.eIsDirty = DirtyStatus.Heavy;
                        // As in the other branch, the dirty state is stored back in m_oCQ before
                        // the second save reads it.
                        m_oCQ[oQuote.QuotationID] = oCQ;

                        //hack dirty bit in close, so save on book will save
                        Current_SaveQuote(oQuoteToSave, false, false, false, false, false, false, false, false, false, false, false, QuoteSaveContext.eNone, false);
                    }

                    // Close and unselect run for both the manufacturer and the non-manufacturer
                    // path, but only after DoBooking has succeeded.
                    Current_CloseQuote();
                    projectControl1.UnSelectQuote();
                }
                else
                {
                    // A failed booking ends here with the hook call and no close.
                    m_oProgrammingPoints.AfterBooking(oQuote, AppObject);
                    return;
                }
            }
            else
            {
                // Need to show errors
                HeaderErrors oHeaderErrors = new
                    HeaderErrors(m_oQuoteControl.QuoteHeaderErrors(oQuote.QuotationID), this.Icon, Strings.BookingValidation, Strings.ToSubmitAQuotePre3TheQuoteRequirementsAsShowBelow, AppObject);
                // The dialog is modal and lists the header errors that m_oQuoteControl reports for
                // this quote; booking then ends.
                oHeaderErrors.ShowDialog(this);
                m_oProgrammingPoints.AfterBooking(oQuote, AppObject);
                return;
            }

            // Reached only on a successful booking, after the quote has been closed and
            // unselected.
            m_oProgrammingPoints.AfterBooking(oQuote, AppObject);
        }

        /// <summary>
        /// Guid.Empty selects the in-memory current quote in the overload below.
        /// </summary>
        private bool UpdatePKAndLockPricing(UpdateLocations oCalledFrom)
        {
            return UpdatePKAndLockPricing(oCalledFrom, Guid.Empty);
        }

        //if quoteID is Guid.Empty - then it will use the in-memory quote.
        //if quoteID isn't Guid.Empty, it will do an update and save by itself.
        private bool UpdatePKAndLockPricing(UpdateLocations oCalledFrom, System.Guid quoteID)
        {
            // Starts true, so a closed quote that cannot be loaded, or a quote whose lines are up
            // to date, yields success.
            bool bSucceeded = true;

            // An open quote counts as in memory, whether it was asked for by ID or by passing
            // Guid.Empty; any other ID is loaded from storage.
            bool bQuoteInMemory = (quoteID == Guid.Empty) || m_oCQ.ContainsKey(quoteID);

            clsQuotation oQuoteToLoad = null;
            clsQuotation oQuoteToSave = null;

            System.Guid oQIDToLoad = quoteID;
            // Three cases follow. An open quote's ID reads that quote from m_oCQ. Guid.Empty takes
            // the current quote and its ID. An unknown ID loads the quote below.
            if (bQuoteInMemory && quoteID != Guid.Empty)
            {
                oQuoteToSave = m_oCQ[quoteID].oCurrentOpenQuote;
            }
            else if (bQuoteInMemory)
            {
                oQuoteToSave = m_oQuoteControl.CurrentQuote;
                // oQIDToLoad takes the current quote's real ID so that OnUpdatePK never receives
                // Guid.Empty.
                oQIDToLoad = oQuoteToSave.QuotationID;
            }

            if (!bQuoteInMemory)
            {
                // Only quotes that are not open are loaded; BeforeQuoteUpdatePK runs just for
                // them, and the open-quote path has no such hook.
                oQuoteToLoad = oSQO.LoadQuote(quoteID, false, false, AppObject.AppConfig.ApplicationName, false);
                if (oQuoteToLoad != null)
                {
                    AppObject.GetQuoteDirtyData(oQuoteToLoad);
                    // A veto from the hook sets bSucceeded to false, which skips the out-of-date
                    // test and the update entirely.
                    if (!m_oProgrammingPoints.BeforeQuoteUpdatePK(new BeforeAndAfterQuoteUpdatePKInfo(AppObject, oQuoteToLoad, null)))
                    {
                        bSucceeded = false;
                    }
                }

                // If the load returned null, oQuoteToSave is null, nothing is checked, and the
                // method returns true.
                oQuoteToSave = oQuoteToLoad;
            }


            bool fTotalsChanged = false;
            if (bSucceeded)
            {
                if (oQuoteToSave != null)
                {
                    bool fPkNew;
                    LineItemsOutOfDateReason eReason;
                    string sErrorMessage = String.Empty;
   
                    // Exactly one LineItemsOutOfDate call is made: for an open quote oQuoteToLoad
                    // is null, so the second operand is false, and for a loaded quote
                    // bQuoteInMemory is false, so the first operand is false.
                    if ((bQuoteInMemory && LineItemsOutOfDate(false, oQuoteToSave, true, oCalledFrom, out fPkNew, out eReason, out sErrorMessage)) ||
                                    (oQuoteToLoad != null && LineItemsOutOfDate(false, oQuoteToLoad, true, oCalledFrom, out fPkNew, out eReason, out sErrorMessage)))
                    {
                        // Users holding the TwoStep right skip the prompt with totals treated as
                        // changed; others are prompted, and only the TwoStepWithDifferences answer
                        // sets fTotalsChanged.
                        if (AppObject.User.ValidateSecurity("TwoStep"))
                        {
                            fTotalsChanged = true;
                        }
                        else
                        {
                            UpdatePKPreviewPrompt dlgUpdatePrompt = new UpdatePKPreviewPrompt();
                            dlgUpdatePrompt.ShowDialog(this);
                            fTotalsChanged = dlgUpdatePrompt.DialogResult == UpdateKPPreviewPromptButtons.TwoStepWithDifferences;
                        }

                        // The second argument is true only for a loaded quote, which OnUpdatePK
                        // then updates and saves by itself; its result becomes this method's
                        // result.
                        if (!OnUpdatePK(oQIDToLoad, !bQuoteInMemory, false, null, fTotalsChanged, true))
                        {
                            bSucceeded = false;
                        }
                        else
                            bSucceeded = true;
                    }
                    else
                    {
                        // Lines that are not out of date count as success; the error text from
                        // LineItemsOutOfDate is shown only for a loaded quote, while open quotes
                        // stay silent.
                        if (!bQuoteInMemory)
                        {
                            ZALDETIABox.Show(sErrorMessage, Strings.PKUpdate);                            
                        }
                        bSucceeded = true;
                    }
                }
            }

            return bSucceeded;
        }
        /// <summary>
        /// A null or empty ExternalReportURL does nothing; otherwise the configured value is handed
        /// to Process.Start as is.
        /// </summary>
        private void ExternalReports()
        {
            //get the url from the config file and open it up 
            if (AppObject.AppConfig.ExternalReportURL != null && AppObject.AppConfig.ExternalReportURL.Length >0)
                Process.Start(AppObject.AppConfig.ExternalReportURL);
        }

        /// <summary>
        /// The path must be non-empty and must exist as a file. If it ends with the programming
        /// point assembly name plus ".dll", ignoring case, control goes to LaunchExtraFunction and
        /// no process is started.
        /// </summary>
        private void LaunchExternalApp1()
        {
            if (AppObject.AppConfig.ExternalAppLaunchPath1.Length == 0)
            {
                MessageBox.Show(Strings.ThereWasNoApplicationSpecifiedInYourConfigFilePleaseContactYourSystemAdministrator, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if (!System.IO.File.Exists(AppObject.AppConfig.ExternalAppLaunchPath1))
            {
                MessageBox.Show(Strings.TheFile + AppObject.AppConfig.ExternalAppLaunchPath1 + Strings.DoesNotExistPleaseContactYourSystemAdministrator, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if (AppObject.AppConfig.ExternalAppLaunchPath1.EndsWith(AppObject.AppConfig.ProgrammingPointAssembly + ".dll", StringComparison.CurrentCultureIgnoreCase))
            {
                LaunchExtraFunction();
                return;
            }
            // Arguments are added in order until the first None. For example, Parameter1 ClientID,
            // Parameter2 None and Parameter3 Username pass only the client ID, because slots after
            // a None are never read.
            string parms = "";
            if (AppObject.AppConfig.ExternalAppLaunch1Parameter1 != ExternalAppLaunchParameter.None)
            {
                parms = GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch1Parameter1);
                if (AppObject.AppConfig.ExternalAppLaunch1Parameter2 != ExternalAppLaunchParameter.None)
                {
                    parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch1Parameter2);
                    if (AppObject.AppConfig.ExternalAppLaunch1Parameter3 != ExternalAppLaunchParameter.None)
                    {
                        parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch1Parameter3);
                        if (AppObject.AppConfig.ExternalAppLaunch1Parameter4 != ExternalAppLaunchParameter.None)
                        {
                            parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch1Parameter4);
                            if (AppObject.AppConfig.ExternalAppLaunch1Parameter5 != ExternalAppLaunchParameter.None)
                            {
                                parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch1Parameter5);
                                if (AppObject.AppConfig.ExternalAppLaunch1Parameter6 != ExternalAppLaunchParameter.None)
                                {
                                    parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch1Parameter6);
                                    if (AppObject.AppConfig.ExternalAppLaunch1Parameter7 != ExternalAppLaunchParameter.None)
                                    {
                                        parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch1Parameter7);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            // Any exception from Process.Start is caught and shown with its message instead of
            // being passed to the caller.
            try
            {
                Process.Start(AppObject.AppConfig.ExternalAppLaunchPath1, parms);
            }
            catch (Exception ex)
            {
                MessageBox.Show(Strings.ThereWasAnErorrLaunchingTheApplication + ex.Message + "\n\n" + Strings.IfTheProblemPersistsPleaseContactYourSystemAdministrator, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Only the first configured parameter names the function, and only "CreateFileFromQuote"
        /// is handled. An InvalidCastException from casting m_oProgrammingPoints to IExtraFunctions
        /// is reported as a missing function, and other exceptions are not caught here.
        /// </summary>
        private void LaunchExtraFunction()
        {
            if (AppObject.AppConfig.ExternalAppLaunch1Parameters.Count > 0)
            {
                //need to run a function in the external FormWizard DLL.  We assume that it implements IExtraFunctions
                try
                {
                    if (AppObject.AppConfig.ExternalAppLaunch1Parameters[0] == "CreateFileFromQuote")
                    {
                        if(m_oQuoteControl.CurrentQuote != null)
                        {
                            string subItem = String.Empty;
                            // The sub item is read only when exactly two parameters are
                            // configured; with three or more it stays empty.
                            if (AppObject.AppConfig.ExternalAppLaunch1Parameters.Count == 2)
                            {
                                subItem = AppObject.AppConfig.ExternalAppLaunch1Parameters[1];
                            }

                            ((IExtraFunctions)m_oProgrammingPoints).CreateFileFromQuote(m_oQuoteControl.CurrentQuote, subItem, AppObject);
                        }
                        else
                        {
                            MessageBox.Show(Strings.NoOpenQuoteFoundPleaseOpenAQuoteBeforeUsingThisButton, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    else
                    {
                        // An unknown function name is shown between the resource text and a
                        // closing parenthesis.
                        MessageBox.Show(Strings.ExtraFunctionNotFound + AppObject.AppConfig.ExternalAppLaunch1Parameters[0] + ")", Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                catch (InvalidCastException)
                {
                    MessageBox.Show(Strings.TheFunction + AppObject.AppConfig.ExternalAppLaunch1Parameters[0] + Strings.DoesNotExistIn + AppObject.AppConfig.ExternalAppLaunchPath1, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show(Strings.ExtraFunctionUndefinedInConfigFile, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Works like LaunchExternalApp1 with the second path and its seven parameter slots, but
        /// has no .dll check, so an assembly path is started as a process.
        /// </summary>
        private void LaunchExternalApp2()
        {
            if (AppObject.AppConfig.ExternalAppLaunchPath2.Length == 0)
            {
                MessageBox.Show(Strings.ThereWasNoApplicationSpecifiedInYourConfigFilePleaseContactYourSystemAdministrator, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if (!System.IO.File.Exists(AppObject.AppConfig.ExternalAppLaunchPath2))
            {
                MessageBox.Show(Strings.TheFile + AppObject.AppConfig.ExternalAppLaunchPath2 + Strings.DoesNotExistPleaseContactYourSystemAdministrator, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            string parms = "";
            if (AppObject.AppConfig.ExternalAppLaunch2Parameter1 != ExternalAppLaunchParameter.None)
            {
                parms = GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch2Parameter1);
                if (AppObject.AppConfig.ExternalAppLaunch2Parameter2 != ExternalAppLaunchParameter.None)
                {
                    parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch2Parameter2);
                    if (AppObject.AppConfig.ExternalAppLaunch2Parameter3 != ExternalAppLaunchParameter.None)
                    {
                        parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch2Parameter3);
                        if (AppObject.AppConfig.ExternalAppLaunch2Parameter4 != ExternalAppLaunchParameter.None)
                        {
                            parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch2Parameter4);
                            if (AppObject.AppConfig.ExternalAppLaunch2Parameter5 != ExternalAppLaunchParameter.None)
                            {
                                parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch2Parameter5);
                                if (AppObject.AppConfig.ExternalAppLaunch2Parameter6 != ExternalAppLaunchParameter.None)
                                {
                                    parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch2Parameter6);
                                    if (AppObject.AppConfig.ExternalAppLaunch2Parameter7 != ExternalAppLaunchParameter.None)
                                    {
                                        parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch2Parameter7);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            try
            {
                Process.Start(AppObject.AppConfig.ExternalAppLaunchPath2, parms);
            }
            catch (Exception ex)
            {
                MessageBox.Show(Strings.ThereWasAnErorrLaunchingTheApplication + ex.Message + "\n\n" + Strings.IfTheProblemPersistsPleaseContactYourSystemAdministrator, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Same steps as LaunchExternalApp2, using the third path and its parameter slots.
        /// </summary>
        private void LaunchExternalApp3()
        {
            if (AppObject.AppConfig.ExternalAppLaunchPath3.Length == 0)
            {
                MessageBox.Show(Strings.ThereWasNoApplicationSpecifiedInYourConfigFilePleaseContactYourSystemAdministrator, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if (!System.IO.File.Exists(AppObject.AppConfig.ExternalAppLaunchPath3))
            {
                MessageBox.Show(Strings.TheFile + AppObject.AppConfig.ExternalAppLaunchPath3 + Strings.DoesNotExistPleaseContactYourSystemAdministrator, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            string parms = "";
            if (AppObject.AppConfig.ExternalAppLaunch3Parameter1 != ExternalAppLaunchParameter.None)
            {
                parms = GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch3Parameter1);
                if (AppObject.AppConfig.ExternalAppLaunch3Parameter2 != ExternalAppLaunchParameter.None)
                {
                    parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch3Parameter2);
                    if (AppObject.AppConfig.ExternalAppLaunch3Parameter3 != ExternalAppLaunchParameter.None)
                    {
                        parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch3Parameter3);
                        if (AppObject.AppConfig.ExternalAppLaunch3Parameter4 != ExternalAppLaunchParameter.None)
                        {
                            parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch3Parameter4);
                            if (AppObject.AppConfig.ExternalAppLaunch3Parameter5 != ExternalAppLaunchParameter.None)
                            {
                                parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch3Parameter5);
                                if (AppObject.AppConfig.ExternalAppLaunch3Parameter6 != ExternalAppLaunchParameter.None)
                                {
                                    parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch3Parameter6);
                                    if (AppObject.AppConfig.ExternalAppLaunch3Parameter7 != ExternalAppLaunchParameter.None)
                                    {
                                        parms += " " + GetCommandLineString(AppObject.AppConfig.ExternalAppLaunch3Parameter7);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            try
            {
                Process.Start(AppObject.AppConfig.ExternalAppLaunchPath3, parms);
            }
            catch (Exception ex)
            {
                MessageBox.Show(Strings.ThereWasAnErrorLaunchingTheApplication + ex.Message + "\n\n" + Strings.IfTheProblemPersistsPleaseContactYourSystemAdministrator, Strings.ExternalApplicationLaunch, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Each parameter kind becomes one argument from the current quote or user. When the data
        /// is missing, the result is the literal text "null", so later arguments keep their
        /// positions. Every value except SelectedLineNumber goes through QuoteCommandLineArgument.
        /// </summary>
        private string GetCommandLineString(ExternalAppLaunchParameter eType)
        {
            switch (eType)
            {
                case ExternalAppLaunchParameter.ClientID:
                    if (m_oQuoteControl.CurrentQuote != null)
                    {
                        // The quote's ClientID is turned into the client's integration ID through
                        // DataAccess before quoting.
                        return QuoteCommandLineArgument(AppObject.DataAccess.GetClientIntegrationID(m_oQuoteControl.CurrentQuote.ClientID));
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.ShippingLocation:
                    if (m_oQuoteControl.CurrentQuote != null && m_oQuoteControl.CurrentQuote.quoteShippingInfo != null)
                    {
                        // The shipping record is looked up by the quote's ClientShippingRecordID.
                        DataSet ds = AppObject.DataAccess.GetClientShipping2(m_oQuoteControl.CurrentQuote.quoteShippingInfo.ClientShippingRecordID);

                        try
                        {
                            // The column name differs by user type and is used exactly as spelled
                            // in each branch. The bare catch turns a missing table, row or column
                            // into "null".
                            if (AppObject.User.Manufacturer)
                                return QuoteCommandLineArgument(ds.Tables[0].Rows[0]["IntegrationID"].ToString());
                            else
                                return QuoteCommandLineArgument(ds.Tables[0].Rows[0]["IntergrationID"].ToString());
                        }
                        catch
                        {
                            return "null";
                        }
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.SelectedLineNumber:
                    if (m_oQuoteControl.CurrentQuote != null && m_oQuoteControl.GetSelectedLIM(m_oQuoteControl.CurrentQuote.QuotationID) != null && m_oQuoteControl.GetSelectedLI(m_oQuoteControl.CurrentQuote.QuotationID) != null)
                    {
                        clsLineItemMaster oLIM = m_oQuoteControl.GetSelectedLIM(m_oQuoteControl.CurrentQuote.QuotationID);
                        clsLineItem oLI = m_oQuoteControl.GetSelectedLI(m_oQuoteControl.CurrentQuote.QuotationID);
                        return oLIM.Number.ToString() + "-" + oLI.Number.ToString();
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.SelectedLineDisplayNumber:
                    if (m_oQuoteControl.CurrentQuote != null && m_oQuoteControl.GetSelectedLIM(m_oQuoteControl.CurrentQuote.QuotationID) != null && m_oQuoteControl.GetSelectedLI(m_oQuoteControl.CurrentQuote.QuotationID) != null)
                    {
                        clsLineItemMaster oLIM = m_oQuoteControl.GetSelectedLIM(m_oQuoteControl.CurrentQuote.QuotationID);
                        clsLineItem oLI = m_oQuoteControl.GetSelectedLI(m_oQuoteControl.CurrentQuote.QuotationID);
                        // Uses the master's display number with the line number, e.g. "3-2", and
                        // passes the result through quoting.
                        return QuoteCommandLineArgument(oLIM.NumberForDisplay.ToString() + "-" + oLI.Number.ToString());
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.QuoteIntegrationID:
                    // An empty IntegrationID is treated the same as having no quote and yields
                    // "null".
                    if (m_oQuoteControl.CurrentQuote != null && m_oQuoteControl.CurrentQuote.IntegrationID.Length > 0)
                    {
                        return QuoteCommandLineArgument(m_oQuoteControl.CurrentQuote.IntegrationID);
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.UserQuoteNumber:
                    // An empty user quote number gives "null" rather than an empty argument.
                    if (m_oQuoteControl.CurrentQuote != null && m_oQuoteControl.CurrentQuote.UserQuoteNumber.Length > 0)
                    {
                        return QuoteCommandLineArgument(m_oQuoteControl.CurrentQuote.UserQuoteNumber);
                    }
                    else
                    {
                        return "null";
                    }
                case ExternalAppLaunchParameter.Username:
                    // Requires both a user object and a non-empty user name.
                    if (AppObject.User != null && AppObject.User.UserName.Length > 0)
                    {
                        return QuoteCommandLineArgument(AppObject.User.UserName);
                    }
                    else
                    {
                        return "null";
                    }
                default:
                    // None and any kind not listed above give "null".
                    return "null";
            }
        }

        // Keeps a value as a single command line argument, leaving plain values unchanged.
        private static string QuoteCommandLineArgument(string sValue)
        {
            // Null, empty, or values with no space, tab or double quote come back unchanged. Other
            // values are wrapped in quotes using Windows argument escaping, e.g. a b\"c becomes "a
            // b\\\"c" and C:\My Dir\ becomes "C:\My Dir\\".
            if (string.IsNullOrEmpty(sValue) || sValue.IndexOfAny(new char[] { ' ', '\t', '"' }) < 0)
                return sValue;

            StringBuilder sb = new StringBuilder("\"");
            // Counts a run of backslashes not yet written, because how many to emit depends on the
            // character that follows the run.
            int iBackslashes = 0;
            foreach (char ch in sValue)
            {
                if (ch == '\\')
                {
                    iBackslashes++;
                    continue;
                }
                if (ch == '"')
                    sb.Append('\\', iBackslashes * 2 + 1);
                else
                    sb.Append('\\', iBackslashes);
                sb.Append(ch);
                iBackslashes = 0;
            }
            // A trailing run is doubled so that it cannot escape the closing quote added next.
            sb.Append('\\', iBackslashes * 2);
            sb.Append('"');
            return sb.ToString();
        }

        private void FileNewPOMenuItem_Click(object sender, EventArgs e)
        {
            // Starts a new quote with the default project and quote names from the configuration
            // and empty GUIDs for the related IDs.
            Current_NewQuote(AppObject.AppConfig.DefaultProjectName, AppObject.AppConfig.DefaultQuoteName, true, ChildQuoteTypes.None, Guid.Empty, true, Guid.Empty);
        }

        private void menuItemPKManagement_Click(object sender, EventArgs e)
        {
            // PK management opens only when m_oCQ is empty; otherwise a message asks the user to
            // close the open quotes first.
            if (m_oCQ.Count == 0)
            {
                WeltaRia.PKManagement.formMain oPKManagement = new WeltaRia.PKManagement.formMain(Icon, AppObject);
                oPKManagement.ShowDialog(this);

                // This is to automatically check the PK version when you close the 
                // PK Management Dialog.
                Thread VerifyThread = new Thread(new ThreadStart(DoVerifyLatestPKVersion));
                // The verify thread is created here but not started; it is passed to ASITBox.Show
                // together with the progress caption.
                ASITBox.Show(VerifyThread, "Verifying PK...", "Verify PK");
            }
            else
                ZALDETIABox.Show(string.Format(Strings.CloseAnyOpenQuotesBeforeRunningPKManagement, AppObject.AppConfig.SystemNameRetailQuotePlural), Strings.PKManagement);
        }

        private void DoVerifyLatestPKVersion()
        {
            try
            {
                // The flag is cleared before the cache is emptied, so it stays false if
                // verification throws; any exception is shown in the ErrorHandler dialog.
                m_bLatestPKVersionIsValid = false;
                AppObject.LocalDataAccess.ClearPKCache();
                VerifyLatestPKVersion(null, true);
            }
            catch (Exception ex)
            {
                ErrorHandler oForm = new ErrorHandler(ex);
                oForm.ShowDialog(this);
            }
        }

        private void menuItemQuoteImportExport_Click(object sender, EventArgs e)
        {
            // Import and export need every quote closed; afterwards projectControl1 is refreshed
            // to pick up quotes that the dialog changed.
            if (m_oCQ.Count == 0)
            {
                formQuoteImportExport oImportQuote = new formQuoteImportExport(Icon, AppObject);
                oImportQuote.ShowDialog(this);
                projectControl1.UpdateMe();
            }
            else
                MessageBox.Show(this, Strings.AnyCurrentlyOpenedQuotesMustBeClosedBeforeImportingExporting);
        }

        private void menuItemRequiredData_Click(object sender, EventArgs e)
        {
            // When NewApplicationVersion is set, OptionDisabled runs instead of the required data
            // editor.
            if (AppObject.NewApplicationVersion)
            {
                OptionDisabled();
                return;
            }
            
            RequiredDataEdit.formRequiredDataMain oRequiredData = new WeltaRia.RequiredDataEdit.formRequiredDataMain(AppObject, m_oProgrammingPoints, Icon);
            oRequiredData.ShowDialog(this);
        }
        
        #endregion
    }
}
