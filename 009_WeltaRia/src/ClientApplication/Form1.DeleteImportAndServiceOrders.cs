/*
 * Handles deleting quotes, running configured EDI imports, and creating or updating service orders
 * from an ordered parent quote. A quote delete first loads the quote so the programming-point
 * hooks can see it, and afterwards clears the return flags it set on its parent. The EDI imports
 * load an assembly and class named in configuration and add any quotes they produce to the project
 * control's recent list. A service order is built in stages: Current_CreateServiceOrder or
 * OnUpdateServiceOrder fills a CreateServiceOrderInfo, CreateNewServiceOrder resolves and checks
 * the parent quote, and the CreateServiceOrderInfo overload of OnCreateNewServiceOrder builds,
 * saves and opens the child. These steps share the form's m_oCQ open-quote dictionary, oSQO,
 * m_oProgrammingPoints and projectControl1.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Reflection;
using System.Security.Cryptography;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using static ZALDETIA.CommonLibrary.ZALDETIAArrayList3;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Contacts;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CenterpointQuoteControls;
using ZALDETIA.HelperClasses;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.UserManagement;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.RemoteDataAccessSQL;


using TenTec.Windows.iGridLib;
using ZALDETIA.GeneralUI;

using ZALDETIA.RemoteDataAccess;


using WeltaRia.CustomImport;
using WeltaRia.CenterpointResources;
using ZALDETIA.CenterpointUI.Properties;

using Form = System.Windows.Forms.Form;

namespace WeltaRia.ClientApplication
{
    public partial class Form1 : Form
    {
        #region Private/Utility/Protected/Internal Functions

        /// <summary>
        /// Builds the confirmation text for unlocking a quote or resetting its last-update
        /// timestamp, as separate lines. The lock owner and lock time come first. bResetTimeStamp
        /// picks which pair of warning and question lines follows, and one pair is always appended.
        /// </summary>
        string CreateUnlockWarningMessage(Guid quotationID, bool bResetTimeStamp)
        {
            StringBuilder oMessage = new StringBuilder();
            String strUserName = "";
            DateTime lockTime = new DateTime();

            // The lock details are best-effort and any exception is swallowed. If GetLockUserName
            // throws, neither lock line appears. If only GetLockTime throws, the user line is kept
            // and the time line is dropped.
            try
            {
                strUserName = AppObject.DataAccess.GetLockUserName(quotationID);
                oMessage.AppendLine(string.Format(Strings.QuoteEditedByMsg, strUserName));
                lockTime = AppObject.DataAccess.GetLockTime(quotationID);
                oMessage.AppendLine(string.Format(Strings.QuoteLockedTimeMsg, lockTime.ToString()));
            }
            catch { }
            if (bResetTimeStamp)
            {
                oMessage.AppendLine(Strings.IfYouResetTheLastUpdateTimeStampOutOfDateMessage);
                oMessage.AppendLine(Strings.DoYouWantToResetTheLastUpdatetimeStampMessage);
            }
            else
            {
                oMessage.AppendLine(Strings.IfYouUnlockAQuoteChangesCouldBeLostMessage);
                oMessage.AppendLine(Strings.DoYouWantToUnlockThisQuoteMessage);

            }
            return oMessage.ToString();
        }
        #endregion
        #region Menu Events

        private void menuItemSetCenterpointPassword_Click(object sender, EventArgs e)
        {
            // The local database password form is shown modally, with the application object and
            // this form's icon.
            ZALDETIA.AdministrativeUI.FormSetLocalDBPwd oFormDB = new ZALDETIA.AdministrativeUI.FormSetLocalDBPwd(AppObject, this.Icon);
            oFormDB.ShowDialog(this);
        }
        private void menuItemCenterpointViews_Click(object sender, EventArgs e)
        {
            AdministrativeUI.ManageCenterpointViews oForm = new AdministrativeUI.ManageCenterpointViews(this.Icon,AppObject);
            oForm.ShowDialog(this);
        }
        private void menuItemFaxQueue_Click(object sender, EventArgs e)
        {
            FormFaxStatus oFaxForm = new FormFaxStatus(this.Icon, AppObject);
            oFaxForm.ShowDialog(this);
        }

        #endregion

        /// <summary>
        /// This overload always passes justDoIt as false to Form_DeleteQuote.
        /// </summary>
        public void OnDeleteQuote(Guid gQuoteID) { OnDeleteQuote(gQuoteID, false); }
        /// <summary>
        /// The quote is loaded before it is deleted, so the hooks and the return-flag cleanup can
        /// still read its line items. BeforeQuoteDelete can cancel the delete, but only when the
        /// load returned a quote. If the load returns null, the delete is still attempted and
        /// AfterQuoteDelete receives a null quote.
        /// </summary>
        public void OnDeleteQuote(Guid gQuoteID, bool justDoIt)
        {
            clsQuotation oClosingQuote;

            oClosingQuote = oSQO.LoadQuote(gQuoteID, false, false, AppObject.AppConfig.ApplicationName, false);
            if (oClosingQuote != null)
            {
                AppObject.GetQuoteDirtyData(oClosingQuote);
                if (!m_oProgrammingPoints.BeforeQuoteDelete(oClosingQuote, AppObject)) return;
            }

            // connected starts as true. When DeleteQuotesOffline is set, the network check is
            // skipped. Otherwise the delete is only attempted while the network is available.
            bool connected = true;
            if (!AppObject.AppConfig.DeleteQuotesOffline) connected = AppObject.NetworkIsAvailable;

            bool deleted = false;
            if (connected)
            {
                deleted = Form_DeleteQuote(gQuoteID, justDoIt);

                // For manufacturers, a successful delete also removes the quote from the recent
                // list, updates the project view, and posts a delete message with the quote's
                // number.
                if (( deleted == true ) && ( fIsManufacturer == true ))
                {
                    string quoteNo = AppObject.RemoteDataAccessSQL.GetQuoteNumber( gQuoteID );

                    projectControl1.RemoveRecentQuotes( gQuoteID );
                    projectControl1.UpdateQuote( gQuoteID );
                    AppObject.RemoteDataAccessSQL.PostDeleteQuoteMessage(gQuoteID, quoteNo);
                }
            }

            // AfterQuoteDelete runs on every path past the veto, including offline or declined
            // deletes. The deleted flag tells the hook what happened.
            var afterDeleteQuoteData = new ProgrammingPoints.AfterQuoteDeleteData(AppObject, oClosingQuote, deleted);
            m_oProgrammingPoints.AfterQuoteDelete(afterDeleteQuoteData);
            // Return marks are undone only when the delete happened, the quote loaded and it holds
            // returns.
            if (deleted && oClosingQuote != null && oClosingQuote.ContainsReturns)
            {
                OnDeleteReturnQuote(oClosingQuote);
            }
        }
        /// <summary>
        /// Clears the ReturnLIM flag on parent line item masters once no other return quote still
        /// refers to them. The parent is the first entry of ParentQuotes, so the quote must have at
        /// least one. If the parent is open it is taken from m_oCQ; otherwise it is loaded from
        /// storage.
        /// </summary>
        public void OnDeleteReturnQuote(clsQuotation oQuote)
        {
            QuoteRelationShip oQRS = (QuoteRelationShip)oQuote.ParentQuotes[0];
            clsQuotation oParentQuote;
            // This is assigned here so the variable is definitely set. It is replaced by the m_oCQ
            // entry when the parent is open.
            CurrentQuote oCurrentQuote = new CurrentQuote();
            if (m_oCQ.ContainsKey(oQRS.ParentID))
            {
                m_oCQ.TryGetValue(oQRS.ParentID, out oCurrentQuote);
                oParentQuote = oCurrentQuote.oCurrentOpenQuote;
            }
            else
            {
                oParentQuote = oSQO.LoadQuote(oQRS.ParentID, false, false, AppObject.AppConfig.ApplicationName, false);
            }
            // Becomes true once any parent LIM has its flag reset. Only then is the parent saved
            // or refreshed.
            bool dirty = false;
            foreach (clsLineItemMaster lim in oQuote.LineItemMasters)
            {
                if (lim.ReturnLIM == ReturnLIMTypes.Return)
                {
                    foreach (clsLineItem li in lim.LineItems)
                    {
                        foreach (clsLineItemMaster plim in oParentQuote.LineItemMasters)
                        {
                            foreach (clsLineItem pli in plim.LineItems)
                            {
                                if (li.SourceLineItem == pli.LineItemID)
                                {
                                    // The check covers the whole parent LIM, not just the matched
                                    // line. A return of any line in plim from another child quote
                                    // keeps the flag.
                                    bool hasOtherReturnQuotes = false;
                                    foreach (QuoteRelationShip qrs in oParentQuote.ChildQuotes)
                                    {
                                        // Each child quote of the parent is loaded again for every
                                        // matched parent line.
                                        clsQuotation childQuote = oSQO.LoadQuote(qrs.ChildID, false, false, AppObject.AppConfig.ApplicationName, false);
                                        // Skipped: children that fail to load, the quote being
                                        // deleted, and children whose status is Source.
                                        if (childQuote != null && childQuote.QuotationID != oQuote.QuotationID && childQuote.Status != QuoteStatus.Source)
                                        {
                                            foreach (clsLineItemMaster clim in childQuote.LineItemMasters)
                                            {
                                                if (clim.ReturnLIM == ReturnLIMTypes.Return)//if this lim is a return LIM
                                                {
                                                    foreach (clsLineItem cli in clim.LineItems)
                                                    {// foreach LI within the LIM
                                                        // Every line of plim is compared, and the line being
                                                        // undone is left out by its ID. Example: plim holds
                                                        // lines A and B, and this quote returns A. If
                                                        // another return quote returns B, the flag stays; if
                                                        // none does, plim.ReturnLIM becomes None.
                                                        foreach (clsLineItem opli in plim.LineItems)
                                                        if ((cli.LineItemID != li.LineItemID) && (cli.SourceLineItem == opli.LineItemID))//Check the SLID to see if it is currently being returned
                                                        {
                                                            hasOtherReturnQuotes = true;
                                                        }

                                                    }
                                                }
                                            }
                                        }
                                    }
                                    if (!hasOtherReturnQuotes)
                                    {
                                        plim.ReturnLIM = ReturnLIMTypes.None;
                                        dirty = true;
                                    }

                                }
                            }
                        }
                    }
                }
            }
            if (dirty)
            {
                // For an open parent, the same CurrentQuote object is put back under the parent's
                // ID, marked Heavy dirty, and the UI is refreshed. Nothing is saved at this point.
                if (m_oCQ.ContainsKey(oQRS.ParentID))
                {
                    oCurrentQuote.oCurrentOpenQuote = oParentQuote;
                    oCurrentQuote.eIsDirty = DirtyStatus.Heavy;
                    m_oCQ.Remove(oParentQuote.QuotationID);
                    m_oCQ.Add(oParentQuote.QuotationID, oCurrentQuote);
                    Form_UpdateTheWorld(oCurrentQuote.oCurrentOpenQuote);
                }
                else
                {
                    // A parent that is not open is saved directly.
                    oSQO.SaveQuote(oParentQuote, false, false);
                }
            }
        }
        public void OnCreateQuote(string projectName)
        {
            // Creates a Source-type quote with the default quote name. It differs from
            // OnCreatePurchaseOrder only in the third argument, which is false here.
            Current_NewQuote(projectName,
                AppObject.AppConfig.DefaultQuoteName,
                false, ChildQuoteTypes.Source, Guid.Empty, true, Guid.Empty);
        }
        public void OnCreatePurchaseOrder(string ProjectName)
        {

            Current_NewQuote(ProjectName, AppObject.AppConfig.DefaultQuoteName, true, ChildQuoteTypes.Source, Guid.Empty,
                             true, Guid.Empty);

        }
        void ContactHasBeenAdded()
        {
            // The contact list is reloaded only when a quote is current.
            if (m_oQuoteControl.CurrentQuote != null) m_oQuoteControl.ReloadContactsDropDown(m_oQuoteControl.CurrentQuote.QuotationID);
        }
        #region Custom Import
        private void menuImportEDI_Click(object sender, EventArgs e)
        {
            // Runs the configured EDI import. Exceptions from loading or creating the class
            // propagate out of this handler.
            ACustomEDIImport customImport = CreateImportClass();
            customImport.Run(AppObject);

            // Only when the import reported new quote IDs are they added to the recent list and
            // the project control refreshed.
            if (customImport.QuoteIDs.Count > 0)
            {
                projectControl1.AddRecentQuotes(customImport.QuoteIDs);
                projectControl1.UpdateMe();
            }
        }
        /// <summary>
        /// Loads the assembly named by CustomEDIAssembly and creates CustomEDIClass with a
        /// case-insensitive type lookup. A missing class throws ApplicationException. A type that
        /// is not an ACustomEDIImport fails at the cast.
        /// </summary>
        private ACustomEDIImport CreateImportClass()
        {
            string strAssembly;
            string strClassName;
            ACustomEDIImport oImport = null;

            strAssembly = AppObject.AppConfig.CustomEDIAssembly;
            strClassName = AppObject.AppConfig.CustomEDIClass;

            Assembly oAssembly = Assembly.Load(strAssembly);
            if (oAssembly != null)
            {
                //create it at runtime
                oImport = (ACustomEDIImport)oAssembly.CreateInstance(strClassName, true);
                if (oImport == null) throw new ApplicationException("Could not create object " + strAssembly + "." + strClassName);
            }
            return oImport;
        }

        /// <summary>
        /// Follows the same reflection pattern but reports failure instead of throwing. On success
        /// errorMessage is empty. On a missing class or any exception, including a failed load or
        /// cast, the result is null and errorMessage says why.
        /// </summary>
        private IOrderIntegration CreateOrderIntegrationObject(ClientOrderIntegrationData data, out string errorMessage)
        {
            errorMessage = string.Empty;
            IOrderIntegration orderIntegration = null;
            try
            {
                Assembly oAssembly = Assembly.Load(data.OrderIntegrationAssembly);
                if (oAssembly != null)
                {
                    orderIntegration = (IOrderIntegration)oAssembly.CreateInstance(data.OrderIntegrationClass, true);
                    if (orderIntegration == null)
                        errorMessage = "Could not create object " + data.OrderIntegrationAssembly + "." +
                                       data.OrderIntegrationClass;
                }
            }
            catch (Exception e)
            {
                errorMessage = e.Message;
            }
            return orderIntegration;
        }
        private void menuImportXMLEDI_Click(object sender, EventArgs e)
        {
            // Identical to the EDI menu handler, except it uses the XML import class.
            ACustomEDIImport customImport = CreateXMLImportClass();
            customImport.Run(AppObject);
            if (customImport.QuoteIDs.Count > 0)
            {
                projectControl1.AddRecentQuotes(customImport.QuoteIDs);
                projectControl1.UpdateMe();
            }
        }
        private ACustomEDIImport CreateXMLImportClass()
        {
            string strAssembly;
            string strClassName;
            ACustomEDIImport oImport = null;

            // Only the configuration keys differ from CreateImportClass.
            strAssembly = AppObject.AppConfig.XMLCustomEDIAssembly;
            strClassName = AppObject.AppConfig.XMLCustomEDIClass;

            Assembly oAssembly = Assembly.Load(strAssembly);
            if (oAssembly != null)
            {
                //create it at runtime
                oImport = (ACustomEDIImport)oAssembly.CreateInstance(strClassName, true);
                if (oImport == null) throw new ApplicationException("Could not create object " + strAssembly + "." + strClassName);
            }
            return oImport;
        }
        #endregion
        /// <summary>
        /// Create a Service Order from the current quote
        /// </summary>
        private void Current_CreateServiceOrder()
        {
            // A disabled application shows the disabled-option notice and creates nothing.
            if ( AppObject.ApplicationDisabled )
            {
                OptionDisabled();
                return;
            }

            GeneralUI.ServiceSelection oSelect = new ZALDETIA.GeneralUI.ServiceSelection(AppObject.AppConfig);
            if (oSelect.ShowDialog(this) == DialogResult.OK)
            {
                // The new quote gets a fresh ID and becomes the info's child. The selected service
                // type is recorded, and the CreateServiceOrder programming point can stop the
                // process by returning false.
                clsQuotation oQuote = new clsQuotation();
                oQuote.QuotationID = Guid.NewGuid();
                ProgrammingPoints.CreateServiceOrderInfo oCSOI = new ProgrammingPoints.CreateServiceOrderInfo(AppObject, oQuote);
                oCSOI.ServiceType = oSelect.ServiceType;

                if (m_oProgrammingPoints.CreateServiceOrder(oCSOI))
                {
                    CreateNewServiceOrder(oCSOI);
                }
            }
        }

        /// <summary>
        /// Returns true when the search dialog is accepted, even with no quote chosen. In that case
        /// QuoteID stays Guid.Empty, which callers treat as "no parent". Choosing no quote is
        /// allowed only when MustHaveParentQuote is false. Cancelling returns false.
        /// </summary>
        private bool SearchForQuoteNeedingService(out Guid QuoteID, bool MustHaveParentQuote, WeltaRia.WebCommon.QuoteSearchContext QSContext)
        {
            QuoteID = Guid.Empty;

            GeneralUI.FormQuoteSearch oSearchForm = new ZALDETIA.GeneralUI.FormQuoteSearch(AppObject.DataAccess, AppObject, AppObject.User.Manufacturer, true, true, false, false, false, false);
            oSearchForm.AllowMultipleQuoteSelect = false;
            oSearchForm.AllowMultipleLineSelect = false;
            oSearchForm.AllowSelectingNoQuote = !MustHaveParentQuote;
            oSearchForm.AcceptButtonText = Strings.AcceptButtonText;
            oSearchForm.SearchContext = QSContext;
            if (oSearchForm.ShowDialog(this) == DialogResult.OK)
            {
                // Only the first selected quote is used.
                if (oSearchForm.QuoteGuids.Count > 0)
                {
                    //assume at most 1 quote guid is selectable at a time
                    QuoteID = oSearchForm.QuoteGuids[0].QuoteID;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Resolves the parent quote for a service order before building it. If no parent ID is
        /// given and the programming point has not created the order itself, the user searches, and
        /// cancelling ends the process. An empty parent after that leads to a blank Service quote
        /// in the default project.
        /// </summary>
        private void CreateNewServiceOrder(ProgrammingPoints.CreateServiceOrderInfo oCSOI)
        {
            if (!oCSOI.ServiceOrderCreatedInProgrammingPoint && oCSOI.ParentQuoteID == Guid.Empty)
            {
                //no parent quote was given, so search for one (maybe)
                Guid quoteID;
                bool successful = SearchForQuoteNeedingService(out quoteID, oCSOI.MustHaveParentQuote, WebCommon.QuoteSearchContext.Service);
                if (successful)
                {
                    oCSOI.ParentQuoteID = quoteID;
                }
                else
                {
                    return;
                }
            }

            if (oCSOI.ParentQuoteID == Guid.Empty)
            {
                Current_NewQuote(AppObject.AppConfig.DefaultProjectName,
                    AppObject.AppConfig.DefaultQuoteName,
                    false, ChildQuoteTypes.Service, Guid.Empty, true, Guid.Empty);
                return;
            }

            // For non-manufacturers, the parent is imported from the server first. There is no
            // prompt when no local copy exists. When one does, the user must confirm overwriting
            // it, and answering No ends the process. The import result is not checked before the
            // load.
            if (!AppObject.User.Manufacturer)
            {
                if (!AppObject.LocalDataAccess.QuoteExists(oCSOI.ParentQuoteID) ||
                    ZALDETIA.CommonLibrary.ZALDETIABox.Show(Strings.CreatingA + AppObject.AppConfig.ServiceOrderButtonCaption + Strings.ForThisQuoteWillAutomaticallyDownloadTheLatestVersionOfTheQuoteFromTheServerAndOverwriteYourLocalCopyAreYouSureYouWantToContinue, AppObject.AppConfig.ServiceOrderButtonCaption, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    int numImportTries = 1;
                    bool exportQuoteSucceeded = false;
                    ImportQuote(oCSOI.ParentQuoteID, RelatedQuotesImportingMode.NEVER, false, false, true, false, ref numImportTries, ref exportQuoteSucceeded, true, true, false);
                }
                else
                    return;
            }

            // If the parent cannot be loaded, nothing further happens and no message is shown.
            clsQuotation oQuote = oSQO.LoadQuote(oCSOI.ParentQuoteID, true, false, AppObject.AppConfig.ApplicationName, false);
            if (oQuote != null)
            {
                oCSOI.ParentQuote = oQuote;
                int iLicenseID = AppObject.DataAccess.GetLicenseIDForClient(oQuote.ClientID, LicensedModules.Service.ToString());
                // Users in a non-default context may always proceed. Default users need a Service
                // license for the quote's client; an ID of 0 or below shows the not-licensed
                // message.
                if (AppObject.User.UserContext != UserContexts.Default || iLicenseID > 0)
                {
                    OnCreateNewServiceOrder(oCSOI);
                }
                else
                {
                    string sServiceOrderButtonCaption = AppObject.AppConfig.ServiceOrderButtonCaption;
                    ZALDETIABox.Show(Strings.YouAreNotLicensedToCreateA + sServiceOrderButtonCaption + Strings.ForThisQuoteSClient, Strings.Create + sServiceOrderButtonCaption);
                }
            }
        }

        /// <summary>
        /// Rebuilds an existing service order by running it through the same flow as its own child.
        /// The parent is its SourceQuoteID. When that is empty and no programming point created the
        /// order, the search dialog requires a parent to be picked.
        /// </summary>
        private void OnUpdateServiceOrder(clsQuotation oServiceQuote)
        {
            ProgrammingPoints.CreateServiceOrderInfo oCSOI = new ProgrammingPoints.CreateServiceOrderInfo(AppObject, oServiceQuote);
            oCSOI.MustHaveParentQuote = true;
            oCSOI.UpdatingExistingServiceOrder = true;
            oCSOI.ParentQuoteID = oServiceQuote.SourceQuoteID;

            CreateNewServiceOrder(oCSOI);
        }

        /// <summary>
        /// Starts a service order directly from a parent quote, with a new child that has a fresh
        /// ID. For non-manufacturers, answering No ends the process. If the import fails, the
        /// in-memory parent is kept rather than reloaded.
        /// </summary>
        private void OnCreateNewServiceOrder(clsQuotation oParentQuote)
        {
            clsQuotation oNewServiceQuote = new clsQuotation();
            oNewServiceQuote.QuotationID = Guid.NewGuid();

            if (!AppObject.User.Manufacturer)
            {
                if (ZALDETIABox.Show(Strings.CreatingA + AppObject.AppConfig.ServiceOrderButtonCaption + Strings.ForThisQuoteWillAutomaticallyDownloadTheLatestVersionOfTheQuoteFromTheServerAndOverwriteYourLocalCopyAreYouSureYouWantToContinue, AppObject.AppConfig.ServiceOrderButtonCaption, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    int numImportTries = 1;
                    bool exportQuoteSucceeded = false;
                    if (ImportQuote(oParentQuote.QuotationID, RelatedQuotesImportingMode.NEVER, false, false, true, false,
                                    ref numImportTries, ref exportQuoteSucceeded, true, true, false))
                    {
                        Guid quoteID = oParentQuote.QuotationID;
                        oParentQuote = oSQO.LoadQuote(quoteID, true, false, AppObject.AppConfig.ApplicationName, false);
                    }
                }
                else
                    return;
            }

            ProgrammingPoints.CreateServiceOrderInfo oServInfo = new ProgrammingPoints.CreateServiceOrderInfo(AppObject, oNewServiceQuote);
            oServInfo.ParentQuote = oParentQuote;
            oServInfo.ParentQuoteID = oParentQuote.QuotationID;
            OnCreateNewServiceOrder(oServInfo);
        }

        /// <summary>
        /// Builds the service order from CreateServiceOrderInfo. Both quotes are closed, and the
        /// parent's vendors and brand filters are checked. Unless a programming point already built
        /// the child, the user selects line items, the lines are updated against the PK, and hooks
        /// may cancel at each stage. The result is then saved and opened, and the parent is flagged
        /// and unlocked.
        /// </summary>
        private void OnCreateNewServiceOrder(ProgrammingPoints.CreateServiceOrderInfo oCSOI)
        {
            clsQuotation oParentQuote = oCSOI.ParentQuote;
            clsQuotation oChildQuote = oCSOI.ChildQuote;

            bool addedLIMs = false;
            // LIM IDs to keep during the post-PK pass. They are only used when an existing child
            // was merged, which sets addedLIMs.
            List<Guid> limIDsToRetain = new List<Guid>();
            // LIMs of the existing child whose only line is the service-entry line. They are
            // removed whole.
            List<clsLineItemMaster> limsToFlag = new List<clsLineItemMaster>();
            // Maps a LIM ID to the service-entry line removed from it, so it can be replaced after
            // line selection.
            Dictionary<Guid, clsLineItem> limIDsToRemovedDifferentLIs = new Dictionary<Guid, clsLineItem>();
            // The child is only closed after the parent closes. Either close returning false ends
            // the process.
            if (!Current_CloseQuote(true, false, oParentQuote) || !Current_CloseQuote(true, false, oChildQuote))
                return;
            Boolean bMainVendor = QuoteValidationHelper.QuoteHasValidVendors(AppObject, oParentQuote, true);
            if (!bMainVendor)
                return;

            // DE10511 - Need to refresh the brand filter codes in case
            // they were set-up on the server in-between syncs
            QuoteServiceOrderHelper.ApplyBrandFiltering(AppObject, oParentQuote);

            if (!oCSOI.ServiceOrderCreatedInProgrammingPoint)
            {
                //VALIDATE PARENT QUOTE
                if (oParentQuote.Status != QuoteStatus.Ordered)
                {
                    ZALDETIABox.Show("A " + AppObject.AppConfig.ServiceOrderButtonCaption + Strings.CanNotBeCreatedForAQuoteThatHasNotBeenOrdered, Strings.InvalidQuote);
                    return;
                }

                //CREATE A SERVICE QUOTE FROM THE PARENT QUOTE
                //the child quote gets an ID
                bool bAllowingGlobalPricingChanges = AppObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.Yes_AllowManufacturerToChangeAllVendorPrices;
                clsQuotation oChildServiceQuote = oParentQuote.CreateChildQuote(ChildQuoteTypes.Service, bAllowingGlobalPricingChanges);
                // Start the needed vendors in the local process list
                DealerVendorProcessList oDealerVendorProcessList = (DealerVendorProcessList)AppObject.VendorProcessList;
                // The vendors the new child needs are started first, and the user's security is
                // then rebuilt from those vendors.
                oDealerVendorProcessList.StartNeededVendors(oChildServiceQuote, true, AppObject.NetworkIsAvailable);
                AppObject.User.SetUserSecurity(oDealerVendorProcessList.GetVendorSecurity(AppObject.AppConfig));

                // An existing order without a SourceQuoteID is replaced. The new child takes over
                // its ID and queues all of its old LIMs for deletion. An order with a source is
                // merged instead.
                if (oCSOI.UpdatingExistingServiceOrder)
                {
                    if (oCSOI.ChildQuote.SourceQuoteID == Guid.Empty)
                    {
                        //we want to keep the old quote ID
                        oChildServiceQuote.QuotationID = oCSOI.ChildQuote.QuotationID;
                        //don't attempt to delete lims that we don't have
                        oCSOI.ChildQuote.DeleteAllLineItemMasters();
                        oChildServiceQuote.LineItemMasterListToDelete = oCSOI.ChildQuote.LineItemMasterListToDelete;
                    }
                    else
                    {
                        addedLIMs = true;
                        //need to remove the service lims and service line items before copying new lims
                        foreach (clsLineItemMaster oLIM in oCSOI.ChildQuote)
                        {
                            // Example: a LIM with lines [SV, X] loses SV, which is recorded under
                            // its LIM ID. A LIM with only [SV] is queued whole. Only the first SV
                            // line in a LIM is removed.
                            if (oLIM.LineItems.Count == 1 && ((clsLineItem)oLIM.LineItems[0]).ConfiguratorType == ConfiguratorTypes.RunServiceMaintenance)
                            {
                                limsToFlag.Add(oLIM);
                            }
                            else
                            {
                                //find the SV entry line item
                                clsLineItem oServEntryLineItem = null;
                                foreach (clsLineItem oLineItem in oLIM.LineItems)
                                {
                                    if (oLineItem.ConfiguratorType == ConfiguratorTypes.RunServiceMaintenance)
                                    {
                                        oServEntryLineItem = oLineItem;
                                        break;
                                    }
                                }
                                //If SV LI is present, remove it and any IDs tied to it, as we will be overwriting that LI on the new quote.
                                if (oServEntryLineItem != null)
                                {
                                    oLIM.LineItems.Remove(oServEntryLineItem);
                                    limIDsToRemovedDifferentLIs.Add(oLIM.LineItemMasterID, oServEntryLineItem);
                                }
                            }
                        }
                        //remove the service lims from the child quote
                        foreach (clsLineItemMaster oLIM in limsToFlag)
                        {
                            oCSOI.ChildQuote.LineItemMasters.Remove(oLIM);
                        }
                        //add the parent quote's lims to the child quote
                        //this is so any writein lims (i.e., shipping) can be attached to a service quote
                        for (int i = 0; i < oChildServiceQuote.LineItemMasters.Count; i++)
                        {
                            clsLineItemMaster oLIM = oChildServiceQuote.LineItemMasters[i];
                            bool foundSourceLIM = false;
                            foreach (clsLineItemMaster oCurLIM in oCSOI.ChildQuote)
                            {
                                if (oLIM.SourceLineItemMaster == oCurLIM.SourceLineItemMaster)
                                {
                                    foundSourceLIM = true;
                                    if (oCurLIM.StopType == StopTypeEnum.GenericLocator)
                                    {
                                        limIDsToRetain.Add(oCurLIM.LineItemMasterID);
                                    }
                                }
                            }
                            if (!foundSourceLIM) //don't copy LIMs if this is a SOLVE to SOLVE service order - COPLA-5594
                            {
                                //keep the guid of the old addition to the child quote
                                limIDsToRetain.Add(oLIM.LineItemMasterID);
                                //has to be inserted so that freight/other LIMs at the end of the quote retain their position, which is computed
                                //in a very complex way
                                oCSOI.ChildQuote.InsertLineItemMaster(oLIM, i);
                            }
                        }
                        // The merged existing child replaces the freshly created one from here on.
                        oChildServiceQuote = oCSOI.ChildQuote;
                    }
                }
                // Copy fields are reset on whichever child is in use, new or merged.
                oChildServiceQuote.QuoteDiscounts.ResetFieldsForCopy();
                oChildServiceQuote.ResetLIMFieldsForCopy(false, true, bAllowingGlobalPricingChanges, false, null, true);
                oCSOI.ChildQuote = oChildServiceQuote;

                // Must run before the selection dialog, because it fills LISelectSetup and
                // HiddenLineItemIDs, which the dialog receives.
                GetServiceOrderFormSettings(oCSOI);
                if (!ZALDETIA.HelperClasses.QuoteServiceOrderHelper.UpdateWarrantiesForServiceOrderQuotes(oCSOI.AppObject,
                    oCSOI.ParentQuote, oCSOI.ChildQuote, m_oProgrammingPoints))
                {
                    return; // Some or all of the replacement warranties were not found
                }

                //APPLY PROGRAMMING POINTS
                if (!m_oProgrammingPoints.BeforeServiceOrderOpen(oCSOI)) return;
                // Read again because BeforeServiceOrderOpen may have replaced the info's child.
                oChildQuote = oCSOI.ChildQuote;

                //LINE ITEM SELECTION
                FormLISelect oFormLISelect = new FormLISelect(m_oProgrammingPoints, AppObject, oParentQuote, oChildQuote, oCSOI.HiddenLineItemIDs, oCSOI.LISelectSetup);
                oFormLISelect.Title = AppObject.AppConfig.ServiceOrderButtonCaption;
                // Cancelling line selection ends the process before anything is saved.
                if (oFormLISelect.ShowDialog(this) != DialogResult.OK) return;
                //updates LILocAC statuses and sourceLIIDs even on lims that were added
                QuoteServiceOrderHelper.UpdateNewServiceOrderAfterLineSelection(oChildQuote, limIDsToRemovedDifferentLIs, limsToFlag);
                oCSOI.ChildQuote = oChildQuote;
                oCSOI.ParentQuote = oParentQuote;

                //UPDATE PK
                clsQuotation q1 = oCSOI.ChildQuote;
                // Service children skip the PK line update when either config flag is set.
                // CheckForPKDownloadRequired may then end the process, and lines from a nested
                // child quote turn the update back on.
                bool updateLineItems = true;
                if (q1.ChildType == ChildQuoteTypes.Service)
                {
                    if (AppObject.AppConfig.EditServiceLinesWithOriginalPK || AppObject.AppConfig.ServiceOrdersSkipPKUpdate)
                        updateLineItems = false;
                }

                if (!updateLineItems)
                {
                    bool hasLinesFromNestedChildQuote = false;
                    CurrentQuote q = default(CurrentQuote);
                    if (!CheckForPKDownloadRequired(oChildQuote, true, ref q, ref hasLinesFromNestedChildQuote, false, false))
                        return;
                    if (hasLinesFromNestedChildQuote)
                        updateLineItems = true;
                }

                // Anything other than OK from the line update ends the process unsaved. The
                // invariant culture's LCID is passed.
                if (PerformUpdateLineItems(q1, false, q1.GetSpecialHeaderDataBool("ScreensRequired"), false, true, updateLineItems, false, false, null, System.Globalization.CultureInfo.InvariantCulture.LCID) == DialogResult.OK)
                {
                    oCSOI.ChildQuote = q1;
                }
                else
                    return;

                // The retained IDs are passed only in the merge path; otherwise null.
                ZALDETIA.HelperClasses.QuoteServiceOrderHelper.UpdateNewServiceOrderLinesAfterPKUpdate(q1, AppObject, addedLIMs ? limIDsToRetain : null);
            }
            // Every path, including orders a programming point built, must pass
            // BeforeServiceOrderSave before saving.
            if (ZALDETIA.HelperClasses.QuoteServiceOrderHelper.BeforeServiceOrderSave(oCSOI, m_oProgrammingPoints))
            {

                //SAVE THE QUOTE
                SaveChildQuote(oCSOI.ParentQuote, oCSOI.ChildQuote);
                // The child is opened and added to the recent list only if AfterServiceOrderSave
                // succeeds. The child-quote flag, dirty bit and unlock below happen either way.
                if (m_oProgrammingPoints.AfterServiceOrderSave(oCSOI))
                {
                    //OPEN THE QUOTE
                    Current_OpenQuote(oCSOI.ChildQuote.QuotationID, true,
                        AppObject.User.ApplicationPreferences.DefaultStartTab, false, true, true, false, true, string.Empty, false);
                    // When the child has line item masters, the first one is selected.
                    if (oChildQuote.LineItemMasterCount() > 0)
                    {
                        m_oQuoteControl.SelectLineItemMaster(oCSOI.ChildQuote.LineItemMasters[0].LineItemMasterID, oCSOI.ChildQuote.QuotationID);
                    }

                    ArrayList alIDs = new ArrayList();
                    alIDs.Add(oCSOI.ChildQuote.QuotationID);
                    projectControl1.AddRecentQuotes(alIDs);
                    projectControl1.UpdateMe();
                }
                oSQO.UpdateChildQuoteFlag(oCSOI.ParentQuote);
                // For non-manufacturers, the parent is marked downloadNeeded unless it is already
                // marked uploadNeeded, in which case that state is left as it is.
                if (!AppObject.User.Manufacturer && AppObject.LocalDataAccess.GetQuoteDirtyBit(oCSOI.ParentQuote.QuotationID) != (int)LocalQuoteDirtyBit.uploadNeeded)
                {
                    //mark dirty bit
                    AppObject.LocalDataAccess.UpdateQuoteDirtyBit(oCSOI.ParentQuote.QuotationID, LocalQuoteDirtyBit.downloadNeeded);
                }

                // The parent's lock is released for the current user after the save.
                AppObject.DataAccess.UnlockQuote(oCSOI.ParentQuote.QuotationID, AppObject.DataAccess.UserID);
            }
        }

        /// <summary>
        /// Prepares the line-selection dialog: address panels, columns and hidden lines. Available
        /// quantities come from the sums of lines already on the parent's Return and Service
        /// children. Manufacturers read them through RemoteDataAccessSQL, and others through
        /// RemoteDataAccess, which fills ds by reference.
        /// </summary>
        private void GetServiceOrderFormSettings(ProgrammingPoints.CreateServiceOrderInfo info)
        {
            info.LISelectSetup = new ProgrammingPoints.FormLISelectSetup();
            info.LISelectSetup.SQDs.Add(new GeneralUI.SQDPanClientBillAddr(info.AppObject, Strings.ClientBilling));
            info.LISelectSetup.SQDs.Add(new GeneralUI.SQDPanClientShipAddr(info.AppObject, Strings.ClientShipping));

            List<ChildQuoteTypes> r = new List<ChildQuoteTypes>();
            r.Add(ChildQuoteTypes.Return);
            r.Add(ChildQuoteTypes.Service);
            DataSet ds = new DataSet();
            if (info.AppObject.User.Manufacturer)
                ds = info.AppObject.RemoteDataAccessSQL.SumOfLineItems(info.ParentQuoteID, r);
            else
                info.AppObject.RemoteDataAccess.SumOfLineItems(info.ParentQuoteID, r, ref ds);

            info.LISelectSetup.SQDs.Add(new GeneralUI.SQDColOriginalLineNumber());
            info.LISelectSetup.SQDs.Add(new GeneralUI.SQDColAvailableQuantity(ds));
            info.LISelectSetup.SQDs.Add(new GeneralUI.SQDColSelectedQuantity());
            info.LISelectSetup.SQDs.Add(new GeneralUI.SQDColDescription());
            info.LISelectSetup.SQDs.Add(new GeneralUI.SQDColRoomComments(info.AppObject.AppConfig.CommentRoomFieldTitle, false));

            info.LISelectSetup.ReadOnlyIfOrdered = false;

            // Credit lines and service or return maintenance lines of the parent are hidden from
            // selection.
            foreach (clsLineItemMaster oLIM in info.ParentQuote.LineItemMasters)
            {
                foreach (clsLineItem li in oLIM)
                {
                    if (li.Installable == Installable.AsCredit) info.HiddenLineItemIDs.Add(li.LineItemID);
                    else if (li.ConfiguratorType == ConfiguratorTypes.RunServiceMaintenance || li.ConfiguratorType == ConfiguratorTypes.RunReturnMaintenance) info.HiddenLineItemIDs.Add(li.LineItemID);
                }
            }
        }

        /// <summary>
        /// The button shows only when contract adjustments are enabled, the user passes the
        /// ContractAdjustments security check, and the user is a manufacturer.
        /// </summary>
        private bool ContractAdjustmentButtonVisible()
        {
            if (!AppObject.AppConfig.ContractAdjustmentsEnabled) return false;
            if (!AppObject.User.ValidateSecurity("ContractAdjustments")) return false;
            if (!AppObject.User.Manufacturer) return false;
            return true;
        }
    }
}
