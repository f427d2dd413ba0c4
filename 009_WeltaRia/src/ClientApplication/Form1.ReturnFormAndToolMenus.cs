/*
 * Handles the main form's return and credit-memo flow, its menu commands and a few helpers. A
 * return or credit memo goes through these steps: brand filtering of both quotes, setup and a
 * programming-point hook, a modal line-item selection dialog, a second hook, and then an optional
 * save, dirty marking and order submission. Several menu handlers share guards. One refuses
 * through OptionDisabled when AppObject reports a new application version. Another refuses while
 * m_oCQ, the dictionary of open quotes keyed by quotation ID, holds any entry. Other helpers save
 * all open quotes in tab order, refresh the project control after child-quote saves, sync cache
 * directory settings and rewrite the per-user info file.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Xml.Serialization;
using ZALDETIA.Contacts;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CenterpointUI;
using ZALDETIA.GeneralUI;
using ZALDETIA.HelperClasses;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.QuoteManagement;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.UserManagement;
using ZALDETIA.WorkflowProject;
using static ZALDETIA.CommonLibrary.Quotation.clsQuotation;
using ZALDETIA.CommonLibrary.UI;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        #region "App Show Methods"
        /// <summary>
        /// Returns false when setup or the before-hook refuses editing, when the dialog is
        /// cancelled, or when the after-hook rejects the result; otherwise it returns true. The
        /// caller's parent and child quotes are replaced by the dialog's UnselQuote and SelQuote
        /// once the dialog closes.
        /// </summary>
        private bool DisplayReturnCreditForm(ChildQuoteTypes Type, ref clsQuotation oParentQuote, ref clsQuotation oChildQuote, List<Guid> HiddenLineIDs, bool SaveQuotes)
        {
            //whenever we load up a quote for modifying, apply brand filtering.
            QuoteServiceOrderHelper.ApplyBrandFiltering(AppObject, oParentQuote);
            QuoteServiceOrderHelper.ApplyBrandFiltering(AppObject, oChildQuote);

            // The setup object is filled by GetReturnFormSetup or the hooks. Its OrderOnAccept and
            // SkipBOMOnOrder values later decide whether an order is placed and whether BOM
            // generation is turned off.
            FormLISelectSetup FormLISetup = new FormLISelectSetup();
            // This list is handed to GetReturnFormSetup before the dialog opens and to
            // AfterReturnForm after it closes.
            LineItemMasterList PreReturnLineItemMasterList = new LineItemMasterList();
            bool AllowEdit = false;
            if (Type == ChildQuoteTypes.Return)
            {
                // The BeforeOpenReturn hook only runs when GetReturnFormSetup returns true;
                // otherwise AllowEdit stays false and the method exits. Credit memos skip that
                // setup step and go straight to their own hook.
                if (GetReturnFormSetup(FormLISetup, oParentQuote, oChildQuote, ref HiddenLineIDs, AppObject, PreReturnLineItemMasterList) == true)
                    AllowEdit = m_oProgrammingPoints.BeforeOpenReturn(FormLISetup, oParentQuote, oChildQuote, ref HiddenLineIDs, AppObject);
            }
            else
                AllowEdit = m_oProgrammingPoints.BeforeOpenCreditMemo(FormLISetup, oParentQuote, oChildQuote, ref HiddenLineIDs, AppObject);
            if (AllowEdit == false)
                return false;

            // The dialog receives HiddenLineIDs after the hooks have had a chance to change it
            // through ref.
            FormLISelect LISelect = new FormLISelect(m_oProgrammingPoints, AppObject, oParentQuote, oChildQuote, HiddenLineIDs, FormLISetup);
            LISelect.Icon = this.Icon;
            if (Type == ChildQuoteTypes.Return)
            {            
                // Returns get a fixed 840 by 700 window; credit memos keep the dialog's default
                // size.
                LISelect.Width = 840;
                LISelect.Height = 700;
                // Returns and credits are checked against separate permissions. A user without the
                // matching one can still open the dialog, but only read-only.
                LISelect.ReadOnly = !AppObject.User.ValidateSecurity(UserManagementItemsAsString.CanModifyReturns);
            }
            else
            {
                LISelect.ReadOnly = !AppObject.User.ValidateSecurity(UserManagementItemsAsString.CanModifyCredits);
            }

            // The notice is built by placing the dialog's lower-cased title between two resource
            // strings, and it is shown before the dialog opens.
            if (LISelect.ReadOnly)
                ZALDETIABox.Show(CenterpointResources.Strings.This + LISelect.Text.ToLower() + CenterpointResources.Strings.IsReadOnlyAnyChangesWillNotBeSaved, CenterpointResources.Strings.Notification, MessageBoxButtons.OK);

            LISelect.ShowDialog(this);
            // The quotes are replaced even when the user cancels, so the caller's references
            // always end up pointing at the dialog's copies.
            oParentQuote = LISelect.UnselQuote;
            oChildQuote = LISelect.SelQuote;
            // The child's expiration is reset to one year after today's date on every pass,
            // including cancelled ones.
            oChildQuote.ExpirationDate = DateTime.Today.AddYears(1);
            bool Completed = LISelect.Completed;
            // Any result other than OK counts as a cancel, including closing the window.
            bool Cancelled = LISelect.DialogResult != DialogResult.OK;
            bool AcceptReturnOrCredit;

            if (Type == ChildQuoteTypes.Return)
            {
                // AfterReturnForm runs before the AfterOpenReturn hook, and both can change
                // Completed through ref. The hook therefore sees the value AfterReturnForm left.
                AfterReturnForm(oParentQuote, oChildQuote, AppObject, Cancelled, ref Completed, PreReturnLineItemMasterList);
                AcceptReturnOrCredit = m_oProgrammingPoints.AfterOpenReturn(oParentQuote, oChildQuote, AppObject, Cancelled, ref Completed);
            }
            else
                AcceptReturnOrCredit = m_oProgrammingPoints.AfterOpenCreditMemo(oParentQuote, oChildQuote, AppObject, Cancelled, ref Completed);
            // A cancel always returns false, even if the after-hook would have accepted.
            if (Cancelled || AcceptReturnOrCredit == false)
            {        
                return false;
            }

            // When SaveQuotes is set, the save happens before the open-quote entry is marked dirty
            // and before any order is placed.
            if (SaveQuotes == true)
                SaveChildQuote(oParentQuote, oChildQuote);

            // The entry is only touched when the dialog changed the child quote and that child is
            // currently open in the form.
            if (LISelect.ChildQuoteIsDirty && m_oCQ.ContainsKey(oChildQuote.QuotationID))
            {
                // the submit order never gets the quote information if we dont do it this way.
                CurrentQuote cQ = m_oCQ[oChildQuote.QuotationID];
                cQ.eIsDirty = DirtyStatus.Heavy;
                // The entry is removed and re-added under the same key with the same object; the
                // only change it carries is the Heavy dirty status set just above.
                m_oCQ.Remove(oChildQuote.QuotationID);
                m_oCQ.Add(oChildQuote.QuotationID, cQ);
            }

            // An order is placed when the dialog reports completion or when the setup asked for
            // ordering on accept, whichever comes first.
            if (Completed || FormLISetup.OrderOnAccept)
            {
                // Turning off GenerateBOM on every line item happens before the XML certificate is
                // built, so the certificate is generated from the quote with those flags already
                // changed.
                if (FormLISetup.SkipBOMOnOrder == true)
                {
                    foreach (clsLineItemMaster oLI in oChildQuote)
                        oLI.GenerateBOM = false;
                }
                oChildQuote.XMLCertificate = SubmitOrderHelper.GenerateXMLCertificate(oChildQuote);
                QuoteOrder oQuoteOrder = new QuoteOrder(AppObject);
                // The order date is stamped with today's date just before the order UI runs.
                oChildQuote.OrderDate = DateTime.Today;
                oQuoteOrder.DoOrderWithUI(oChildQuote);
            }
            return true;
        }

        /// <summary>
        /// This overload passes InThread as false, so callers always get the project control
        /// refresh.
        /// </summary>
        private bool SaveChildQuote(clsQuotation oParentQuote, clsQuotation oChildQuote)
        {
            return (SaveChildQuote(oParentQuote, oChildQuote, false));
        }

        private bool SaveChildQuote(clsQuotation oParentQuote, clsQuotation oChildQuote, bool InThread)
        {
            // The returned flag comes from QuoteHelper alone and says nothing about the UI refresh
            // that follows.
            bool ValuesChanged = QuoteHelper.SaveChildQuote(oParentQuote, oChildQuote, AppObject, oSQO, m_oProgrammingPoints);
            // With InThread true the project control is left untouched; WinForms controls should
            // only be changed on the thread that created them.
            if (InThread == false)
            {
                ArrayList QuotesToAddToRecent = new ArrayList();
                // The parent is added to the recent list only when it exists and has a non-empty
                // ID, while the child is always added. The list therefore holds one or two IDs.
                if (oParentQuote != null && oParentQuote.QuotationID != Guid.Empty)
                    QuotesToAddToRecent.Add(oParentQuote.QuotationID);
                QuotesToAddToRecent.Add(oChildQuote.QuotationID);
                projectControl1.AddRecentQuotes(QuotesToAddToRecent);
                // This check is weaker than the recent-list check above: any non-null parent is
                // refreshed, even one with an empty ID.
                if (oParentQuote != null)
                    projectControl1.UpdateQuote(oParentQuote.QuotationID);
                projectControl1.UpdateQuote(oChildQuote.QuotationID);
            }
            return ValuesChanged;
        }
        #endregion

        #region "Opening Orders and Quotes"

        /// <summary>
        /// After the version guard, the whole credit action is delegated to the CustomCredit
        /// programming point.
        /// </summary>
        private void menuItemCredit_Click(object sender, System.EventArgs e)
        {
            if (AppObject.NewApplicationVersion)
            {
                this.OptionDisabled();
                return;
            }
            m_oProgrammingPoints.CustomCredit(AppObject);
        }

        #endregion

        #region "Vendors"
        
        /// <summary>
        /// Vendor user settings can only be changed while no quotes are open.
        /// </summary>
        private void userSettingsToolStripMenuItemVendorUserSettings_Click(object sender, System.EventArgs e)
        {
            if (m_oCQ.Count == 0)
            {
                // let the dealer change his or her settings
                FormVendorUserSettings Userset = new FormVendorUserSettings(this.Icon, AppObject);
                Userset.ShowDialog(this);

                // change these vendors now instead of waiting for the user to refresh.
                DealerVendorProcessList vl = ((DealerVendorProcessList) AppObject.VendorProcessList);
                // The cast assumes the application's vendor process list is a
                // DealerVendorProcessList; any other type throws InvalidCastException here.
                vl.StartNeededVendors(null, true, AppObject.NetworkIsAvailable);
                // User security is rebuilt from the vendor list after the vendors are restarted,
                // so it reflects the new settings without a manual refresh.
                AppObject.User.SetUserSecurity(vl.GetVendorSecurity(AppObject.AppConfig));
            }
            else
            {
                ZALDETIABox.Show(CenterpointResources.Strings.CloseAnyOpenQuotesBeforeChangingUserSettingsForVendors, CenterpointResources.Strings.Vendors);
            }
        }
        #endregion

        #region "Contacts"

        /// <summary>
        /// A fresh contacts object is created for each edit and disposed once Edit returns.
        /// </summary>
        private void fcs_EditExistingContact(Guid contactID)
        {
            // Show the "edit existing contact" form
            clsContacts clsLocalContacts = new clsContacts(m_oProgrammingPoints, AppObject);
            clsLocalContacts.Edit(contactID, this.Icon, true, false);
            clsLocalContacts.Dispose();
        }

        /// <summary>
        /// Only defaultData is passed on to Add; the owner search form is not used here.
        /// </summary>
        private void fcs_AddNewContact(FormContactSearch owner, ClientsStruct defaultData)
        {
            clsContacts clsLocalContacts = new clsContacts(m_oProgrammingPoints, AppObject);
            clsLocalContacts.Add(this.Icon, true, defaultData);
            clsLocalContacts.Dispose();
        }


        #endregion

        #region "Workflow"
        /// <summary>
        /// Uses the same two guards as the group handler below: the version check first, then the
        /// requirement that no quotes are open.
        /// </summary>
        private void WorkflowQtoolStripMenuStatus_Click(object sender, System.EventArgs e)
        {
            if (AppObject.NewApplicationVersion)
            {
                this.OptionDisabled();
                return;
            }
            if (m_oCQ.Count == 0)
            {
                FormWorkflowStatus FormStatus = new FormWorkflowStatus(AppObject, this.Icon);
                FormStatus.ShowDialog(this);
            }
            else
                ZALDETIABox.Show(CenterpointResources.Strings.PleaseCloseAnyOpenQuotesBeforeAttemptingToChangeTheWorkflowQueueStatusSettings, CenterpointResources.Strings.WorkflowQueue);
        }

        private void WorkflowQtoolStripMenuGroup_Click(object sender, System.EventArgs e)
        {
            if (AppObject.NewApplicationVersion)
            {
                OptionDisabled();
                return;
            }
            if (m_oCQ.Count == 0)
            {
                FormWorkflowGroup FormGroup = new FormWorkflowGroup(AppObject, this.Icon);
                FormGroup.ShowDialog(this);
            }
            else
                ZALDETIABox.Show(CenterpointResources.Strings.PleaseCloseAnyOpenQuotesBeforeAttemptingToChangeTheWorkflowQueueGroupSettings, CenterpointResources.Strings.WorkflowQueue);
        }
        #endregion


        #region "(Tool) Change close/reopen reason codes"
        /// <summary>
        /// Unlike the workflow handlers, reason codes can be edited while quotes are open; only the
        /// version guard applies.
        /// </summary>
        private void miReasonCodes_Click(object sender, System.EventArgs e)
        {
            if (AppObject.NewApplicationVersion)
            {
                this.OptionDisabled();
                return;
            }
            FormReasonCodes rc = new FormReasonCodes(AppObject, this.Icon);
            rc.ShowDialog(this);
        }
        #endregion 

        #region "(Tool) Setup installation charges"
        /// <summary>
        /// Installation charges can only be configured with no quotes open. A cross-user form lock
        /// is taken only when the line-level charge method is CustomModule.
        /// </summary>
        private void toolStripMenuItemInstallationCharges_Click(object sender, System.EventArgs e)
        {
            if (AppObject.NewApplicationVersion)
            {
                this.OptionDisabled();
                return;
            }
            if (m_oCQ.Count == 0)
            {                
                Lock oLock = null;

                if (AppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.CustomModule)
                {
                    oLock = GeneralUI.InstallationChargeHelper.AddFormLock(LockTypes.FormManageInstallationCharges, AppObject);
                    // A null lock means the charges are already being edited elsewhere. The user
                    // is told, and the form never opens.
                    if (oLock == null)
                    {
                        MessageBox.Show(GeneralUI.GeneralUIResources.Strings.TheseCharegesAreCurrentlyBeingEditedByAnotherUserPleaseTryAgainAfterTheUserIsDoneEditing,
                                        string.Format(GeneralUI.GeneralUIResources.Strings.InstallationChargeManagement, AppObject.AppConfig.InstallationChargeLabel),MessageBoxButtons.OK);
                        return;
                    }
                }

                // The manager is a WPF window, so its owner is set through the helper rather than
                // passed to ShowDialog.
                FormManageInstallationCharges FormAIS = new FormManageInstallationCharges();
                FormAIS.Initialize(AppObject, this.Icon, this);
                // Need to set this WPF window Owner below to to this WinForm to correctly display automatically center parent
                ZALDETIA.CommonLibrary.UIHelper.SetWPFWindowWithWinFormsParentWindow(FormAIS, this);
                FormAIS.ShowDialog();

                // The lock is released only after the dialog has closed, and only in the mode
                // where it was taken.
                if (AppObject.AppConfig.LineLevelInstallChargeMethod == InstallationChargeMethod.CustomModule && oLock != null)
                {
                    // Free up the lock for a form opening
                    GeneralUI.InstallationChargeHelper.RemoveLock(AppObject, oLock);
                }
            }
            else
            {
                // The configured label is used both inside the message text and in the title.
                string ChargesLabel = AppObject.AppConfig.InstallationChargeLabel;
                ZALDETIABox.Show(CenterpointResources.Strings.PleaseCloseAnyOpenQuotesBeforeAttemptingToConfigure + ChargesLabel + CenterpointResources.Strings.Charges, ChargesLabel + CenterpointResources.Strings.Charges2);
            }
        }
        #endregion        

        #region "(Tool) View Remoting Audit Log"
        /// <summary>
        /// This handler and the three log viewers after it open without any version or open-quote
        /// guard.
        /// </summary>
        private void auditLogToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            RemotingAuditLog AuditLog = new RemotingAuditLog(this.Icon, AppObject);
            AuditLog.ShowDialog(this);
        }
        #endregion

        #region "(Tool) View Remoting Exception Log"
        private void exceptionLogToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            RemotingExceptionLog ExceptionLog = new RemotingExceptionLog(this.Icon, AppObject);
            ExceptionLog.ShowDialog(this);
        }
        #endregion

        #region "(Tool) View Remoting Function Log"
        private void functionLogToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            RemotingFunctionLogViewer FunctionLog = new RemotingFunctionLogViewer(this.Icon, AppObject);
            FunctionLog.ShowDialog(this);
        }
        #endregion

        #region "(Tool) View Remoting Current Session List"
        private void currentSessionsToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            RemotingSessionViewer CurrentSessions = new RemotingSessionViewer(this.Icon, AppObject);
            CurrentSessions.ShowDialog(this);
        }
        #endregion 

        #region "(Admin Tool) vendor Mappings"
        /// <summary>
        /// Vendor mappings can only be edited with no quotes open. Afterwards the admin chooses
        /// whether to rebuild the vendor list now.
        /// </summary>
        private void vendorSettingsToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            if (m_oCQ.Count == 0)
            {
                // let the admin change the settings
                FormVendorList Vendorlist = new FormVendorList(this.Icon, AppObject);
                Vendorlist.ShowDialog(this);

                // Update the vendors to take effect if the admin wants to
                if (MessageBox.Show(this, CenterpointResources.Strings.UpdateVendors, CenterpointResources.Strings.Vendors, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    // dispose, set, and update
                    DisposeVendorList(AppObject);
                    // The vendor list is disposed, recreated and then refreshed in that order, and
                    // only after a Yes answer.
                    SetVendorList(AppObject);
                    UpdateVendors();   
                }
            }
            else
            {
                ZALDETIABox.Show(CenterpointResources.Strings.CloseAnyOpenQuotesBeforeChangingSettingsForVendors, CenterpointResources.Strings.Vendors);
            }   
        }
        #endregion

        #region "(File) Close all Opened Quotes and Orders"
        /// <summary>
        /// Wired to the File menu's close-all item; CloseAllOpenQuotes does the work.
        /// </summary>
        private void closeAllToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            CloseAllOpenQuotes();
        }
        #endregion

        #region "(File) Close All opened quotes/orders but this one"
        private void closeAllButToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            // The quote to keep is whichever one the quote control currently shows.
            CloseAllButThis(m_oQuoteControl.CurrentQuote.QuotationID);
        }
        #endregion

        /// <summary>
        /// Saves every open quote in order of its tab position and collects the names of any that
        /// fail into a single warning.
        /// </summary>
        private void saveAllToolStripMenuItem_Click(object sender, System.EventArgs e)
        {
            String QuoteList = String.Empty;
            Boolean oneQuoteDidntSave = false;
            SortedList<int, CurrentQuote> sortedList = new SortedList<int, CurrentQuote>();
            foreach( CurrentQuote oQuote in m_oCQ.Values)
            {
                // Quotes are keyed by tab position, so each open quote must report a distinct
                // position; SortedList.Add throws ArgumentException on a duplicate key.
                sortedList.Add(m_oQuoteControl.GetQuoteTabPosition(oQuote.oCurrentOpenQuote.QuotationID),oQuote);
            }
            foreach (CurrentQuote q in sortedList.Values)
            {
                // Each quote is saved with a Manual save context; a false result marks that quote
                // as failed.
                if (!Current_SaveQuote(q.oCurrentOpenQuote, true, true, true, true, true, false, true, false, false, false, false, QuoteSaveContext.Manual, false))
                {
                    // Failed names are joined with commas, and the number is added in parentheses
                    // only when it is non-empty. For example, failures of Kitchen with number Q12
                    // and Bath with no number give "Kitchen (Q12), Bath".
                    if (!oneQuoteDidntSave)
                        QuoteList += (q.oCurrentOpenQuote.QuotationName + (q.oCurrentOpenQuote.QuoteNumber == "" ? "" : " (" + q.oCurrentOpenQuote.QuoteNumber + ")"));
                    else
                        QuoteList += (", " + q.oCurrentOpenQuote.QuotationName + (q.oCurrentOpenQuote.QuoteNumber == "" ? "" : " (" + q.oCurrentOpenQuote.QuoteNumber + ")"));
                    oneQuoteDidntSave = true;
                }
             }
            sortedList.Clear();
            // The warning appears once, after all saves have been tried, so one failure does not
            // stop the remaining quotes from being saved.
            if (oneQuoteDidntSave)
                MessageBox.Show(
                    string.Format(CenterpointResources.Strings.QuoteSDidNotSaveCorrectly, QuoteList),
                    CenterpointResources.Strings.SaveFailed, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }
        #region "Open Quote Helper Functions"
        /// <summary>
        /// A quote counts as open only when its ID is a key in m_oCQ.
        /// </summary>
        private bool IsQuoteOpen(Guid gQuoteID)
        {
            if (m_oCQ.ContainsKey(gQuoteID))
                return true;
            else
                return false;
        }

       

        private bool IsQuoteOpen(clsQuotation oQuote)
        {
            return IsQuoteOpen(oQuote.QuotationID);
        }

        /// <summary>
        /// When the ID is not open, the caller gets a new empty clsQuotation. When it is open, the
        /// caller gets the stored entry's ParentQuote.
        /// </summary>
        public void GetParentQuote(Guid gQuoteID, ref clsQuotation oQuote)
        {
            clsQuotation oParentQuote = new clsQuotation();
            if (m_oCQ.ContainsKey(gQuoteID))
            {
                this.m_oCQ.TryGetValue(gQuoteID, out var parentQuote);
                oParentQuote = parentQuote.ParentQuote;
            }
            oQuote = oParentQuote;
        }
        #endregion

        #region "File Transfer"
        private void menuItemSendFiles_Click(object sender, EventArgs e)
        {
            // The send form works from the application path and the general remote data access
            // object.
            FormSendFiles FormSend = new FormSendFiles(sAppPath, AppObject.RemoteDataAccess);
            FormSend.ShowDialog(this);
        }

        private void menuItemReceiveFiles_Click(object sender, EventArgs e)
        {
            // The receive form needs the concrete SQL remote access type, so the property is cast
            // here; it also receives the current user's ID.
            FormReceiveFiles FormReceive = new FormReceiveFiles(sAppPath, (ZALDETIA.RemoteDataAccessSQL.RemoteDataAccessSQL)AppObject.RemoteDataAccessSQL, AppObject.User.UserID);
            FormReceive.ShowDialog(this);
        }
        #endregion
        #region "Resource Scheduling"
        /// <summary>
        /// The license key comes from the ResourceScheduling module name. Manufacturer users get
        /// the SQL remote access object, others the general one, and both are cast to
        /// IResourceSchedulingDataAccess.
        /// </summary>
        private void miResourceGroups_Click(object sender, EventArgs e)
        {
            var licenseKey = AppObject.GetUserLicense(LicensedModules.ResourceScheduling.ToString());
            global::ResourceScheduling.ResourceGroupsSetupForm frm = new global::ResourceScheduling.ResourceGroupsSetupForm();
            if (!AppObject.User.Manufacturer)
            {
                frm.Initialize((IResourceSchedulingDataAccess)AppObject.RemoteDataAccess, AppObject.AppConfig.AlternateRowColor,
                    AppObject.AppConfig.ResourceScheduleAllowExternalUsers, licenseKey);
            }
            else
            {
                frm.Initialize((IResourceSchedulingDataAccess)AppObject.RemoteDataAccessSQL, AppObject.AppConfig.AlternateRowColor,
                    AppObject.AppConfig.ResourceScheduleAllowExternalUsers, licenseKey);
            }
            frm.ShowDialog(this);
            frm = null;
        }

        /// <summary>
        /// Follows the same data access choice as the groups form. It also passes whether the user
        /// holds the SetResourceSchedulingUserInfo right, along with the user's email.
        /// </summary>
        private void miSchedulableUsers_Click(object sender, EventArgs e)
        {
            var licenseKey = AppObject.GetUserLicense(LicensedModules.ResourceScheduling.ToString());
            global::ResourceScheduling.SchedulableUsersForm frm = new global::ResourceScheduling.SchedulableUsersForm();
            if (!AppObject.User.Manufacturer)
            {
                frm.Initialize((IResourceSchedulingDataAccess)AppObject.RemoteDataAccess, AppObject.AppConfig.AlternateRowColor, this.m_oProgrammingPoints, AppObject,
                    AppObject.User.ValidateSecurity("SetResourceSchedulingUserInfo"), AppObject.User.Email,
                    AppObject.AppConfig.ResourceScheduleAllowExternalUsers, licenseKey);
            }
            else
            {
                frm.Initialize((IResourceSchedulingDataAccess)AppObject.RemoteDataAccessSQL, AppObject.AppConfig.AlternateRowColor, this.m_oProgrammingPoints, AppObject,
                    AppObject.User.ValidateSecurity("SetResourceSchedulingUserInfo"), AppObject.User.Email,
                    AppObject.AppConfig.ResourceScheduleAllowExternalUsers, licenseKey);

            }
            frm.ShowDialog(this);
            frm = null;
        }

        /// <summary>
        /// The cancellation reasons form uses the same manufacturer-based data access choice but
        /// takes no external-user setting.
        /// </summary>
        private void miCancellationReasons_Click(object sender, EventArgs e)
        {
            var licenseKey = AppObject.GetUserLicense(LicensedModules.ResourceScheduling.ToString());
            global::ResourceScheduling.AppointmentCancellationReasonsSetupForm frm = new global::ResourceScheduling.AppointmentCancellationReasonsSetupForm();
            if (!AppObject.User.Manufacturer)
            {
                frm.Initialize((IResourceSchedulingDataAccess)AppObject.RemoteDataAccess, AppObject.AppConfig.AlternateRowColor,
                    licenseKey);
            }
            else
            {
                frm.Initialize((IResourceSchedulingDataAccess)AppObject.RemoteDataAccessSQL, AppObject.AppConfig.AlternateRowColor,
                    licenseKey);
            }

            frm.ShowDialog(this);
            frm = null;
        }

        #endregion

        /// <summary>
        /// The Centerpoint, archive and archive-Centerpoint menu items all open the same
        /// ApplicationErrors viewer and differ only in the ArchiveLogViewSource value.
        /// </summary>
        private void centerpointDBToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ApplicationErrors logFrm = new ApplicationErrors(Icon, AppObject, ArchiveLogViewSource.Centerpoint);
            logFrm.ShowDialog(this);
        }

        private void archiveDBToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ApplicationErrors logFrm = new ApplicationErrors(Icon, AppObject, ArchiveLogViewSource.Archive);
            logFrm.ShowDialog(this);
        }

        /// <summary>
        /// The touch time forms are created as plain Form instances and given this form's icon
        /// before being shown modally.
        /// </summary>
        private void mnuTouchTimeSetup_Click(object sender, EventArgs e)
        {
            Form frm = new TouchTimeSetup(AppObject);
            frm.Icon = this.Icon;
            frm.ShowDialog(this);
        }

        private void mnuTouchTimePricing_Click(object sender, EventArgs e)
        {
            Form frm = new TouchTimePricingSetup(AppObject);
            frm.Icon = this.Icon;
            frm.ShowDialog(this);
        }

        #region "Quote Preferences & Vendor User Settings & Quote Discount Settings"
        /// <summary>
        /// Reapplies quote preferences after the quote's client changes and then refreshes the
        /// title bar for that quote.
        /// </summary>
        private void ClientChanged(clsQuotation oQuote)
        {
            // this utility method will set the old user prefs back and then set in the new changes.
            ZALDETIA.ApplicationObject.QuotePreferencesHelper.FilterQuotePreferences(oQuote, false, AppObject);
            Form_UpdateQuoteTitleBar(oQuote);
        }
        #endregion

        #region "Set Bill To Code Optional Programming Points"

        /// <summary>
        /// The message shared by every handler that refuses to run while AppObject reports a new
        /// application version.
        /// </summary>
        private void OptionDisabled()
        {
            ZALDETIABox.Show(CenterpointResources.Strings.ThisOptionIsDisabledUntilTheApplicationIsRestartedAndUpdatesAreApplied, CenterpointResources.Strings.Error);
        }

        #endregion

        #region "(Tool) Upload/Download PK"
        /// <summary>
        /// Acts only when the cache directory exists. The stored UNC name is recomputed from that
        /// directory, and the server-side user cache options are updated only when the name changed
        /// and the network is available.
        /// </summary>
        private void VerifyDataCacheOptions(DataCacheOptions CacheData)
        {

            try
            {
                // clear existing UNC after disk drive
                if (ZALDETIA.CommonLibrary.UI.FileSystemHelper.FullDirectoryPathExists(CacheData.CacheDirectory) == true)
                {
                    // A null UNC name is treated as an empty string, so going from null to a real
                    // name counts as a change.
                    string PreviousUNCName = (CacheData.CacheDirectoryUNC == null) ? string.Empty : CacheData.CacheDirectoryUNC;
                    
                    ZALDETIA.CommonLibrary.UI.FileSystemHelper.SetCacheDirectoryUNC(CacheData, CacheData.CacheDirectory);
                    string NewUNCName = (CacheData.CacheDirectoryUNC == null) ? string.Empty : CacheData.CacheDirectoryUNC;

              
                    // The comparison ignores case, so names that differ only in letter case do not
                    // trigger a server update.
                    if (!PreviousUNCName.Equals(NewUNCName, StringComparison.InvariantCultureIgnoreCase) && AppObject.NetworkIsAvailable)
                    {
                        // Any exception in these steps ends the method without being reported to
                        // the caller.
                        var dataAccess = UserManagement.ClassLibrary.CreateDataAccess(AppObject.AppConfig, AppObject.User);
                        dataAccess.UpdateUserCacheOptions(AppObject.User.UserID, AppObject.User.MachineID, CacheData);
                    }
                }
            }
            catch
            {
            }
            finally
            {
            }
        }
        #endregion
        #region "Warranties"
        /// <summary>
        /// The warranty editor, workflow management and queue group forms below all take AppObject
        /// and show modally with this form's icon.
        /// </summary>
        private void tsmiWarranties_Click(object sender, EventArgs e)
        {
            Form frm = new WarrantyEdit(AppObject);
            frm.Icon = this.Icon;
            frm.ShowDialog(this);
        }
        #endregion

        #region "(Tool) Workflow Management"
        private void WorkflowManagementMenuItem_Click(object sender, EventArgs e)
        {
            Form FormWorkflowManagement = new FormWorkflowManagement(AppObject);
            FormWorkflowManagement.Icon = this.Icon;
            FormWorkflowManagement.ShowDialog(this);
        }
        #endregion

        #region "(Tool) Manage Queue Groups"
        private void GroupManagementMenuItem_Click(object sender, EventArgs e)
        {
            // The group management form is created with null as its second argument.
            Form FormGroupManagement = new FormGroupManagement(AppObject, null);
            FormGroupManagement.Icon = this.Icon;
            FormGroupManagement.ShowDialog(this);
        }
        #endregion

        #region "(Tool) Unavailable Dates Setup"
        private void WorkflowUnavailableDatesMenuItem_Click(object sender, EventArgs e)
        {
            FormSetupUnavailableDates m_FormSetupUnavailableDates = new FormSetupUnavailableDates();
            // The unavailable dates form is initialized with the WorkFlow module's license key,
            // looked up by the module's name.
            int licenseKeyWF = AppObject.GetUserLicense(LicensedModules.WorkFlow.ToString());
            m_FormSetupUnavailableDates.Initialize(AppObject, licenseKeyWF);
            m_FormSetupUnavailableDates.ShowDialog(this);
        }

        #endregion

        #region "(Tool) Custom Process Workflow"
        private void CustomProcessWorkFlowMenuItem_Click(object sender, EventArgs e)
        {
            // The custom process workflow form receives the user's manufacturer flag and true, and
            // is shown without this form's icon.
            FormCustomProcessWF customWF = new FormCustomProcessWF(AppObject.User.Manufacturer, true, AppObject);
            customWF.ShowDialog(this);
        }
        #endregion

        #region "Archive Wed DB"
        private void archiveCenterpointDBToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ApplicationErrors logFrm = new ApplicationErrors(Icon, AppObject, ArchiveLogViewSource.ArchiveCenterpoint);
            logFrm.ShowDialog(this);
        }

        #endregion

        #region "PurchaseOrderSearch"
        private void miPurchaseOrderSearch_Click(object sender, EventArgs e)
        {
            // The actual work is done by DisplayPurchaseOrderSearchForm.
            DisplayPurchaseOrderSearchForm();
        }
        #endregion

        #region "(Tool) Product Type Setup & Held Items Setup"
        private void mnuToolsProductTypes_Click(object sender, EventArgs e)
        {
            // Product types and held item types each open their setup form with this form's icon.
            Form frm = new ProductTypeSetup(AppObject);
            frm.Icon = this.Icon;
            frm.ShowDialog(this);
        }
        private void mnuToolsSetupHeldItemTypes_Click(object sender, EventArgs e)
        {
            Form frm = new FormHeldItemsSetup(AppObject);
            frm.Icon = this.Icon;
            frm.ShowDialog(this);
        }
        #endregion
        #region "Create UserInfo File"
        /// <summary>
        /// Create UserInfo file to be used by other programs
        /// </summary>
        /// <remarks></remarks>
        private void CreateUserInfoFile()
        {
            // this class saves login info to the configurator so it doesn't need to be passed around the app to create remote DB 
            // calls.  If the file already exists, load in the user information (pw should be decoded because it was set here 
            // before it was saved).
            UserInfoList UserInfoFileList = new UserInfoList();
            // The file lives directly under the application path as UserInfo.
            if (File.Exists(sAppPath + @"\UserInfo") == true)
            {
                try
                {
                    // A CryptographicException while loading is ignored, and the list is written
                    // back over the file below. Any other exception propagates to the caller.
                    UserInfoFileList.LoadFromFile(sAppPath + @"\UserInfo");
                }
                catch (System.Security.Cryptography.CryptographicException)
                {
                    // do nothing (file will be overwritten)
                }
            }

            // if the user was specified, create a temp so it can be removed so it can be changed.
            var userInfo = new UserInfo();
            // Only the first entry with the current user's ID is taken. If the user has several
            // entries, the later ones stay in the list.
            if (UserInfoFileList.Count > 0)
            {
                foreach (UserInfo ui in UserInfoFileList)
                {
                    if (ui.UserID == AppObject.User.UserID)
                    {
                        userInfo = ui;
                        break;
                    }
                }
            }

            // The matched entry is removed only when its UserName is non-empty, and a fresh entry
            // is always appended after it.
            if (userInfo.UserName != string.Empty)
                UserInfoFileList.Remove(userInfo);

            // Create the item
            UserInfo NewUIF = new UserInfo();
            NewUIF.UserID = AppObject.User.UserID;
            NewUIF.UserName = AppObject.User.UserName;
            NewUIF.Password = AppObject.User.Password;

            int iCount;
            string sCustName;
            string sCity;
            string sState;
            string sPhone;
            // The client count, name, city, state and phone come back through out parameters. The
            // query depends on whether the user is a manufacturer and holds the
            // UseClientSearchForExternalUsers right.
            oDataAccess.GetClientInformationForUserInfoFile(AppObject.User.UserID, AppObject.User.Manufacturer,
                AppObject.User.ValidateSecurity("UseClientSearchForExternalUsers"), out iCount, out sCustName, out sCity, out sState,
                out sPhone);

            NewUIF.NumberClients = iCount;
            NewUIF.ClientName = sCustName;
            NewUIF.ClientCity = sCity;
            NewUIF.ClientState = sState;
            NewUIF.ClientPhone = sPhone;

            UserInfoFileList.Add(NewUIF);
            // The whole list is written back, so other users' entries are kept alongside the new
            // one.
            UserInfoFileList.WriteFile(sAppPath + @"\UserInfo");
        }
        #endregion
    }
}
