/*
 * Shows a grid of workflow quote tasks whose task type matches the one picked in a combo box. The
 * tasks come either from one quote's in-memory workflow info (quote mode, when Initialize is given
 * a quote) or from a per-user queue filtered by brand and sales-territory checklists. Initialize
 * must run first, because it fills the shared fields that refreshes, filters and button handlers
 * read: the workflow helper, groups, quote, read-only flag and brand and territory lists. Toolbar
 * buttons and the context menu complete, dismiss, view or edit the selected row's task. Outside
 * quote mode each action checks the quote lock, reloads the quote's workflow info, acts, saves and
 * unlocks; in quote mode it changes the held quote and raises the static QuoteSetDirty event. The
 * m_bLoading and m_bFilterCheckChanging flags stop control events from refreshing or cascading
 * while the code itself changes selections.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using WeltaRia.SpecialOrder;
using ZALDETIA.WorkflowProject;
using System.Windows.Controls;
using WeltaRia.WebCommon;
using TenTec.Windows.iGridLib;
using WeltaRia.Properties;
using static WeltaRia.CenterpointQuoteControlsResources.Strings;

namespace WeltaRia
{
    /// <summary>
    /// User control that lists the custom process (special order) tasks of quote line items.
    /// </summary>
    public class CustomItemsControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// WorkflowHelper object to interact with the Workflow.
        /// </summary>
        private WorkflowHelper m_oWFHelper = null;

        /// <summary>
        /// Flag indicating whether this control is being shown from within a quote.
        /// </summary>
        private bool m_bFromQuote = false;

        /// <summary>
        /// Reference to the quote for which tasks we are viewing (or future queue if none selected).
        /// </summary>
        private clsQuotation m_oQuote = null;
        /// <summary>
        /// Reference to the WF info for the selected quote.
        /// </summary>
        private QuoteWFInfo m_oQuoteWFInfo = null;

        /// <summary>
        /// Reference to all existing WF groups.
        /// </summary>
        private WorkflowGroupList m_alGroups = null;

        /// <summary>
        /// List of all tasks in the WF.
        /// </summary>
        private WorkflowTaskList m_alCustomTasks = null;

        ///<summary>Reference to the CustomGlobalFunctions.</summary>
        WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints = null;

        /// <summary>
        /// Reference to the clsGlobalApplicationObject.
        /// </summary>
        private clsApplicationObject m_oAppObject = null;

        /// <summary>
        /// A flag indicating whether this control is currently loading data or not.
        /// </summary>
        private bool m_bLoading = false;

        /// <summary>
        /// A flag indicating whether the Engineering Queue requested is Read Only or not.  If it is Read Only, 
        /// then the delegate will not fire the event to store the updated quote when completed.
        /// </summary>
        private bool m_bReadOnly = false;

        /// <summary>
        /// Used to stop infinite looping between list updates and names of items checked due to updates.
        /// </summary>
        private Boolean m_bFilterCheckChanging = false;

        /// <summary>
        /// Flag if the application is configured to support Brand Filtering on views.
        /// </summary>
        private Boolean m_bUseBrandFiltering = false;

        /// <summary>
        /// Flag if the application is configured to support Sales Territory Filtering on views.
        /// </summary>
        private Boolean m_bUseSalesTerritoryFiltering = false;

        /// <summary>
        /// Brand List to show in filter list.
        /// </summary>
        private CPBrandList m_oBrandList = null;

        /// <summary>
        /// Sales Territories to show in filter list.
        /// </summary>
        private SalesTerritoryList m_oSalesTerritories = null;

        /// <summary>
        /// Event that is fired when a quote has been selected that is ready to be ordered
        /// </summary>
        public event SpecialOrder.OnQuoteReadyForOrder EngineerOrderDelegate;

        /// <summary>
        /// Public event to order the quote from an outside control (Main Menu)
        /// </summary>
        public event WorkflowHelperShared.OnOrderQuote OrderQuote;

        /// <summary>
        /// Event that is fired when the quote has been changed by this control.
        /// </summary>
        public static event OnQuoteSetDirtyHandler QuoteSetDirty;

        /// <summary>
        /// Constructor for the class.
        /// </summary>
        public CustomItemsControl()
        {
            // Builds the child controls and wires their event handlers. None of the workflow
            // fields are set yet, so Initialize must run before the grid, the filters or any
            // button is used.
            InitializeComponent();
            // The re-entry guard starts cleared, so the first check the user makes in either
            // filter list is handled in full by FilterCheckList_ItemCheck.
            m_bFilterCheckChanging = false;
        }

        /// <summary>
        /// Method that allows the calling of a form (contains this control) to set initialize variables.
        /// </summary>
        /// <param name="oQuote">An object representing the Quote.</param>
        /// <param name="oWFHelper">The WF helper to use.</param>
        /// <param name="alWFGroups">The WF Groupings a user is assigned to.</param>
        /// <param name="readOnly">True if this is read-only access to the form.</param>
        /// <param name="oAppObject">The global app obkect</param>
        /// <param name="oProgrammingPoints">Customer specific programming points for Centerpoint.</param>
        public void Initialize(clsQuotation oQuote, WorkflowHelper oWFHelper, WorkflowGroupList alWFGroups, bool readOnly, clsApplicationObject oAppObject, WeltaRia.ProgrammingPoints.AProgrammingPoints oProgrammingPoints)
        {
            // Raised for the whole of Initialize. Selecting the first combo entry below and
            // checking filter entries raise events whose handlers test this flag, so they neither
            // refresh the grid nor overwrite the stored preferences while the state is half built.
            m_bLoading = true;

            // With no helper supplied, one is built from the app object and the quote (which may
            // be null), and its OrderQuote event is routed through DoOrderQuote to this control's
            // own OrderQuote listeners. A supplied helper is used as it is and is not wired here.
            if (oWFHelper == null)
            {
                //This is used for the real-time screen for the engineering queue being called
                m_oWFHelper = new WorkflowHelper(oAppObject, oQuote);
                m_oWFHelper.OrderQuote += DoOrderQuote;
            }
            else
            {
                //This is used when the form is being called from within a Quote for viewing the current status of the quote
                m_oWFHelper = oWFHelper;
            }

            if (alWFGroups == null)
            {
                // When the caller passes no group list, every workflow group is loaded. m_alGroups
                // is later indexed by a task's GroupID to read that group's security setting, so
                // it has to cover every group a displayed task can name.
                m_alGroups = m_oWFHelper.GetAllWorkflowGroups();
            }
            else
            {
                m_alGroups = alWFGroups;
            }

            // Any one condition makes the control read-only: the caller asks for it, special
            // orders are off in config, the user is not a manufacturer, or the user lacks the
            // "Engineer" security setting. In that case the four toolbar buttons are disabled
            // below, and SelectionChanged returns early, so they stay disabled.
            m_bReadOnly = readOnly || oAppObject.AppConfig.SpecialOrder == false || oAppObject.User.Manufacturer == false || oAppObject.User.ValidateSecurity("Engineer") == false;

            // The read-only test above reads the parameter directly; from here on the code reads
            // the stored field instead.
            m_oAppObject = oAppObject;
            m_oProgrammingPoints = oProgrammingPoints;
            // A non-null quote switches the control into quote mode. Tasks then come from the
            // quote's own workflow info, and changes are reported through QuoteSetDirty instead of
            // being saved under a quote lock.
            if (oQuote != null)
            {
                m_bFromQuote = true;
                m_oQuoteWFInfo = oQuote.QuoteWFInfo;
                m_oQuote = oQuote;
            }

            //Determine the tasks that are assigned to a work flow group that this user has access to
            m_alCustomTasks = m_oWFHelper.GetCustomProcessTasksForUser();

            //Display the tasks that match the search criteria
            cmboCustomItems.Items.Clear();
            // The combo holds WorkflowTask objects. DisplayCustomTasks casts the selected item
            // back to WorkflowTask and keeps only the quote tasks whose TaskID equals its TaskID.
            foreach (WorkflowTask oTask in m_alCustomTasks)
            {
                cmboCustomItems.Items.Add(oTask);
            }

            if (cmboCustomItems.Items.Count > 0)
            {
                // Setting the index raises SelectedValueChanged, but m_bLoading is set, so
                // CustomItemFilterChanged does not refresh yet. With an empty task list nothing is
                // selected, and DisplayCustomTasks filters against a newly created WorkflowTask
                // instead.
                cmboCustomItems.SelectedIndex = 0;
            }

            // The same brand list serves two uses: it is the source of the brand filter entries in
            // queue mode, and it maps a line item master's BrandID to a display name in quote
            // mode.
            m_oBrandList = m_oAppObject.DataAccess.GetAllBrands(true);
            m_oSalesTerritories = new SalesTerritoryList();

            // Manufacturers get their territories from the SQL remote access as a return value
            // (flag true). Other users get them through the other remote access as an out
            // parameter (flag false).
            if (m_oAppObject.User.Manufacturer)
                m_oSalesTerritories = m_oAppObject.RemoteDataAccessSQL.GetSalesTerritoriesForUser(m_oAppObject.User.UserID, true);
            else
                m_oAppObject.RemoteDataAccess.GetSalesTerritoriesForUser(m_oAppObject.User.UserID, false, out m_oSalesTerritories);

            //Text bx for brand and territory     
            if (m_bFromQuote == false)
                this.InitializeFilters();

            // In read-only mode the buttons are switched off here, and SelectionChanged never
            // turns them back on.
            if (m_bReadOnly)
            {
                btnCompleteTaskCustItem.Enabled = false;
                btnDismissTaskCustItem.Enabled = false;
                btnEditItem.Enabled = false;
                btnViewItem.Enabled = false;
            }

            // Only quote mode fills the grid during Initialize. In queue mode the grid stays empty
            // until a caller invokes RefreshQueue or a combo or filter change triggers one.
            if (m_bFromQuote)
                RefreshQueue();

            // In quote mode RefreshQueue has already cleared the flag. This line matters for queue
            // mode, where nothing else clears it.
            m_bLoading = false;
        }

        /// <summary>
        /// Method to refresh the queue.
        /// </summary>
        public void RefreshQueue()
        {
            // Clearing the grid drops the selection, so the buttons are disabled first.
            // SelectionChanged enables them again for the row the user picks next, and m_bLoading
            // keeps it from doing so while the rows are rebuilt.
            m_bLoading = true;
            btnCompleteTaskCustItem.Enabled = false;
            btnDismissTaskCustItem.Enabled = false;
            btnEditItem.Enabled = false;
            btnViewItem.Enabled = false;

            DisplayCustomTasks();

            m_bLoading = false;
        }

        /// <summary>
        /// Called if an Engineer should be allowed to order this quote, after the changes to the quote have been completed.
        /// </summary>
        public bool DoOrderQuote(Guid quoteID)
        {
            // With no subscriber the result is false. With several subscribers, C# delegate
            // invocation returns the value of the last one called.
            bool bSuccess = false;
            if (OrderQuote != null)
                bSuccess = OrderQuote(quoteID);
            return bSuccess;
        }

        /// <summary>
        /// Runs only in queue mode. It builds each checklist with an "All" entry at index 0
        /// followed by the real items, restores the user's saved selection, and turns a filter off
        /// when it has nothing to list.
        /// </summary>
        private void InitializeFilters()
        {
            m_bUseBrandFiltering = m_oAppObject.AppConfig.ShowBrandFieldInSpecialOrderForm;
            m_bUseSalesTerritoryFiltering = m_oAppObject.AppConfig.ShowTerritoryFieldInSpecialOrderForm;


            if (m_bUseBrandFiltering)
            {
                // GetBrandsAllowed gives the brand IDs this user may see. A null result lists
                // every loaded brand, and an empty list turns brand filtering off entirely (see
                // the else branch).
                List<int> al = m_oAppObject.DataAccess.GetBrandsAllowed(m_oAppObject.AppConfig.BrandFilter, m_oAppObject.User.UserID, Guid.Empty, true);
                if (al == null || al.Count > 0)
                {
                    // b is true when the user has a saved, non-empty brand selection. In that case
                    // only the saved IDs are checked; otherwise the All entry is checked below.
                    bool b = m_oAppObject.User.ApplicationPreferences.CustomProcessWFQBrandIDs != null && m_oAppObject.User.ApplicationPreferences.CustomProcessWFQBrandIDs.Count > 0;

                    // The sentinel All entry with BrandID -1 must sit at index 0.
                    // GetSelectedBrands, UpdatePreferences and FilterCheckList_ItemCheck all treat
                    // index 0 as All and start the real brands at index 1.
                    cklBrandFilter.Items.Add(new CPBrand() { BrandID = -1, DisplayName = WeltaRia.CenterpointQuoteControlsResources.Strings.AllBrands, Status = BrandStatus.Active });
                    // While the guard is up, ItemCheck returns at once, so checking saved IDs one
                    // by one does not run the All-syncing logic for each of them.
                    m_bFilterCheckChanging = true;
                    foreach (CPBrand oBrand in m_oBrandList)
                    {
                        if (al == null || al.Contains(oBrand.BrandID))
                        {
                            int i = cklBrandFilter.Items.Add(oBrand);
                            // The saved list may hold only -1, which UpdatePreferences stores when
                            // the user unchecked everything. No brand in the loop has ID -1, so
                            // nothing is checked, and because b is true All stays unchecked too:
                            // the list reopens empty.
                            if (b && m_oAppObject.User.ApplicationPreferences.CustomProcessWFQBrandIDs.Contains(oBrand.BrandID))
                            {
                                cklBrandFilter.SetItemChecked(i, true);
                            }
                        }
                    }
                    // The guard is dropped before All is checked, so that SetItemChecked does run
                    // ItemCheck, which checks every entry from index 1 on. m_bLoading is still
                    // true, so no preference write or refresh is queued.
                    m_bFilterCheckChanging = false;
                    if (!b)
                    {
                        // Set everything by default
                        cklBrandFilter.SetItemChecked(0, true); //All
                    }
                }
                else
                {
                    // With no permitted brands the brand panel is hidden, and GetSelectedBrands
                    // returns an empty list.
                    m_bUseBrandFiltering = false;
                }
            }

            if (m_bUseSalesTerritoryFiltering)
            {
                // Mirrors the brand setup, except that every loaded territory is listed with no
                // allowed-ID check. An empty territory list turns territory filtering off.
                if (m_oSalesTerritories.Count > 0)
                {
                    bool b = m_oAppObject.User.ApplicationPreferences.CustomProcessWFQSalesTerritories != null && m_oAppObject.User.ApplicationPreferences.CustomProcessWFQSalesTerritories.Count > 0;

                    // The All sentinel with ID -1 goes at index 0, the same layout rule as the
                    // brand list.
                    cklTerritoryFilter.Items.Add(new SalesTerritory() { ID = -1, Name = WeltaRia.CenterpointQuoteControlsResources.Strings.AllTerritories });
                    m_bFilterCheckChanging = true;
                    foreach (SalesTerritory oTerritory in m_oSalesTerritories)
                    {
                        int i = cklTerritoryFilter.Items.Add(oTerritory);
                        if (b && m_oAppObject.User.ApplicationPreferences.CustomProcessWFQSalesTerritories.Contains(oTerritory.ID))
                        {
                            cklTerritoryFilter.SetItemChecked(i, true);
                        }
                    }
                    // As with brands, the guard is cleared before All is checked, so the cascade
                    // to every territory happens.
                    m_bFilterCheckChanging = false;
                    if (!b)
                    {
                        // Set everything by default
                        cklTerritoryFilter.SetItemChecked(0, true); //All
                    }
                }
                else
                {
                    m_bUseSalesTerritoryFiltering = false;
                }
            }

            // Each filter panel follows its flag as it stands after the checks above. The outer
            // panel is shown only when config enables search and at least one of the two filters
            // survived.
            pnlBrandFilter.Visible = m_bUseBrandFiltering;
            pnlTerritoryFilter.Visible = m_bUseSalesTerritoryFiltering;
            pnlFilters.Visible = m_oAppObject.AppConfig.SpecialOrderShowSearch && (m_bUseBrandFiltering || m_bUseSalesTerritoryFiltering);
        }

        /// <summary>
        /// Notifies the listeners that the quote has been changed and refreshes the queue.
        /// </summary>
        /// <param name="fHeavy">True if the change is a heavy one.</param>
        /// <param name="oQuote">The quote that has been changed.</param>
        private void DoQuoteSetDirty(bool fHeavy, clsQuotation oQuote)
        {
            // RefreshQueue runs here only when some listener is attached. The event is static, so
            // handlers attached through any instance of this control receive it.
            if (QuoteSetDirty != null)
            {
                QuoteSetDirty(fHeavy, oQuote);
                RefreshQueue();
            }
        }

        /// <summary>
        /// Launches the Special Order class for the form to allow the updating of the quote to include the
        /// Special Order information and then to be utilized to place an order for the quote (if configurated to do so).
        /// </summary>
        /// <param name="oTask">The QuoteTask that this is associated with.</param>
        public bool CreateSpecialOrderBase(QuoteTask oTask, bool bEdit)
        {
            clsQuotation oQuote = null;
            clsLineItemMaster oLIM = null;
            clsLineItem oLI = null;

            bool bHasBeenChanged = false;

            // In quote mode the held quote is used, so the dialog edits that object directly. In
            // queue mode the quote is loaded fresh by the task's QuoteID.
            if (m_bFromQuote)
            {
                oQuote = m_oQuote;
            }
            else
            {
                oQuote = m_oWFHelper.LoadQuote(oTask.QuoteID);
            }

            // When no line item master holds a line with the task's LineItemID, no dialog is shown
            // and the method returns false.
            if (TryFindLineItemForTask(oTask, oQuote, out oLIM, out oLI))
            {
                System.Windows.Forms.Form oForm;
                bool bChanged = false;

                // bEdit chooses between the editable ICustomProcess form and the read-only form.
                // The editable path computes its own read-only flag from config and user rights,
                // not from the readOnly argument given to Initialize.
                if (bEdit)
                {
                    WeltaRia.SpecialOrder.ICustomProcess oControl = CreateCustomForm();
                    // Whatever CreateCustomForm returns must also be a Windows Forms Form, because
                    // the cast and ShowDialog below depend on it.
                    oForm = (System.Windows.Forms.Form)oControl;
                    //Wire Events
                    oControl.CancelEngineering += m_oWFHelper.CancelEngineering;
                    // Together with the cancel handler above, these events are how the form
                    // reaches the workflow helper; the form gets no other reference to it.
                    oControl.CompleteCustomTask += m_oWFHelper.CompleteCustomTask;

                    //Check for read only access
                    bool bReadOnly = m_oAppObject.AppConfig.SpecialOrder == false || m_oAppObject.User.Manufacturer == false || m_oAppObject.User.ValidateSecurity("Engineer") == false;

                    //Make a copy of the clsLineItem to compare for changes after the form is closed
                    var oCloneLineItem = oLI.SmartClone();

                    //Show Special Order Info
                    oControl.Initialize(m_oAppObject, oQuote, ref oLIM, oLI, bReadOnly, m_oProgrammingPoints, m_bFromQuote);
                    // Only an OK result counts. Any other result leaves the quote as it was, and
                    // the method returns false.
                    if ((oForm.ShowDialog(this) == System.Windows.Forms.DialogResult.OK))
                    {
                        // The master is taken from the form after it closes, so whatever object
                        // the form exposes replaces the one passed in by ref.
                        oLIM = oControl.LineItemMaster;
                        if (!m_bFromQuote)
                        {
                            // Queue mode writes the master straight to the database and stamps the
                            // quote's last-update time. No dirty event is raised on this path.
                            SaveLineItemChange(oLIM, oQuote);
                        }
                        else
                        {
                            //Check for changes in the line item master on the quote (only the clsLineItem should have been changed)
                            if (!oQuote.GetLineItemMaster(oLIM.LineItemMasterID).Equals(oLIM))
                            {
                                // In quote mode a changed master replaces the one on the held
                                // quote, and that counts as a change.
                                oQuote.EditLineItemMaster(oLIM);
                                m_oQuote = oQuote;
                                bChanged = true;
                            }

                            //Check anything on the clsLineItem that we store in it: 
                            else if (oLI.DealerPrice != oCloneLineItem.DealerPrice ||
                                     oLI.ListPrice != oCloneLineItem.ListPrice ||
                                     !oLI.Description.Equals(oCloneLineItem.Description) ||
                                     !oLI.CustomTextField1.Equals(oCloneLineItem.CustomTextField1) ||
                                     !oLI.SpecialOrderCustomField1.Equals(oCloneLineItem.SpecialOrderCustomField1) ||
                                     !oLI.specialOrderStatus.Equals(oCloneLineItem.specialOrderStatus) ||
                                     !oLI.SpecialOrderApproval.Equals(oCloneLineItem.SpecialOrderApproval) ||
                                     !oLI.SpecialOrderChangesDocument.Equals(oCloneLineItem.SpecialOrderChangesDocument) ||
                                     !oLI.SpecialOrderChangesInternalNotes.Equals(oCloneLineItem.SpecialOrderChangesInternalNotes) ||
                                     !oLI.SpecialOrderChangesNotApproved.Equals(oCloneLineItem.SpecialOrderChangesNotApproved) ||
                                     !oLI.SpecialOrderAttachementFileName.Equals(oCloneLineItem.SpecialOrderAttachementFileName) ||
                                     oLI.SpecialOrderAttachmentData.Length != oCloneLineItem.SpecialOrderAttachmentData.Length)
                            {
                                // This branch runs only when the master compared equal. The listed
                                // line item fields are compared with the clone taken before the
                                // dialog opened, and the attachment is compared by byte length
                                // alone.
                                bChanged = true;
                            }

                            // Raised on every OK in quote mode with the computed flag, whether
                            // true or false. The event is static, so all subscribers to the type
                            // receive it.
                            OnCustomItemsLineItemChanged(bChanged);
                        }

                        // Any OK returns true. That makes the caller raise QuoteSetDirty in quote
                        // mode or save the workflow info in queue View, and then refresh the grid.
                        bHasBeenChanged = true;
                    }
                }
                else
                {
                    // The read-only path passes neither a read-only flag nor the quote-mode flag,
                    // and makes no clone comparison. In quote mode, only inequality of the master
                    // sets bChanged.
                    WeltaRia.SpecialOrder.ICustomProcessReadOnly oControl = CreateCustomFormReadOnly();
                    oForm = (System.Windows.Forms.Form)oControl;
                    oControl.Initialize(m_oAppObject, oQuote, ref oLIM, oLI, m_oProgrammingPoints);
                    if ((oForm.ShowDialog(this) == System.Windows.Forms.DialogResult.OK))
                    {
                        oLIM = oControl.LineItemMaster;
                        if (!m_bFromQuote)
                        {
                            SaveLineItemChange(oLIM, oQuote);
                        }
                        else
                        {
                            //Check for changes in the line item master on the quote (only the clsLineItem should have been changed)
                            if (!oQuote.GetLineItemMaster(oLIM.LineItemMasterID).Equals(oLIM))
                            {
                                oQuote.EditLineItemMaster(oLIM);
                                m_oQuote = oQuote;
                                bChanged = true;
                            }

                            OnCustomItemsLineItemChanged(bChanged);
                        }

                        bHasBeenChanged = true;
                    }
                }
            }

            return bHasBeenChanged;
        }

        /// <summary>
        /// The null-conditional call makes raising the event with no subscribers a no-op.
        /// </summary>
        protected virtual void OnCustomItemsLineItemChanged(bool changed) => CustomItemsLineItemChanged?.Invoke(changed);

        public delegate void OnCustomItemsLineItemChangedHandler(bool changed);
        public static event OnCustomItemsLineItemChangedHandler CustomItemsLineItemChanged;

        public delegate void OnQuoteSetDirtyHandler(bool fHeavy, clsQuotation oQuote);

        /// <summary>
        /// A linear search: the first master whose GetLineItem returns non-null wins, and both
        /// outputs are set from it. On no match both outputs are null and the result is false,
        /// including when the quote has no masters.
        /// </summary>
        private static bool TryFindLineItemForTask(QuoteTask task, clsQuotation quote, out clsLineItemMaster lineItemMaster, out clsLineItem lineItem)
        {
            var found = false;
            lineItem = null;
            lineItemMaster = null;
            foreach (clsLineItemMaster currentLIM in quote.LineItemMasters)
            {
                lineItem = currentLIM.GetLineItem(task.LineItemID);

                if (lineItem != null)
                {
                    lineItemMaster = currentLIM;
                    found = true;
                    break;
                }
            }

            return found;
        }

        /// <summary>
        /// Creates an instance of the Special Order class.
        /// </summary>
        /// <returns>An instance of the ICustomProcess class.</returns>
        private WeltaRia.SpecialOrder.ICustomProcess CreateCustomForm()
        {
            WeltaRia.SpecialOrder.ICustomProcess oItem = null;

            //Custom Special Order 
            if (m_oAppObject.AppConfig.SpecialOrderAssembly.Length > 0 && m_oAppObject.AppConfig.SpecialOrderClass.Length > 0)
            {
                try
                {
                    string strAssemblyName = m_oAppObject.AppConfig.SpecialOrderAssembly;
                    string strClassName = m_oAppObject.AppConfig.SpecialOrderClass;

                    Assembly myCustomSpecialOrder = Assembly.Load(strAssemblyName);
                    if (myCustomSpecialOrder != null)
                    {
                        // The type is created with its default constructor, and the name is
                        // matched case-insensitively (ignoreCase is true). A missing assembly, a
                        // missing type or a type that does not implement ICustomProcess is caught
                        // by the empty catch, leaving oItem null.
                        oItem = (WeltaRia.SpecialOrder.ICustomProcess)(myCustomSpecialOrder.CreateInstance(strClassName, true, BindingFlags.Default, null, null, null, null));
                    }
                }
                catch { }
            }

            //Custom Process 
            if (oItem != null)
            {
                try
                {
                    // The hard cast throws when the form does not implement
                    // ICustomProcessForOrdering, and the catch swallows that. So only forms
                    // implementing it get EngineerOrderDelegate, with whatever handlers are
                    // attached at this moment.
                    var oPossibleICustomerOrderingProcess = (ICustomProcessForOrdering)oItem;

                    if (oPossibleICustomerOrderingProcess != null)
                    {
                        oPossibleICustomerOrderingProcess.AddEventOnQuoteReadyForOrder(EngineerOrderDelegate);
                    }
                }
                catch { }

                return oItem;
            }
            else
                return new BaseSpecialOrder();
        }

        /// <summary>
        /// Creates an instance of the Special Order class.
        /// </summary>
        /// <returns>An instance of the ICustomProcess class.</returns>
        private ICustomProcessReadOnly CreateCustomFormReadOnly()
        {
            ICustomProcessReadOnly oItem = null;

            //Custom Special Order 
            if (m_oAppObject.AppConfig.SpecialOrderAssembly.Length > 0 && m_oAppObject.AppConfig.SpecialOrderReadOnlyClass.Length > 0)
            {
                try
                {
                    string strAssemblyName = m_oAppObject.AppConfig.SpecialOrderAssembly;
                    string strClassName = m_oAppObject.AppConfig.SpecialOrderReadOnlyClass;

                    Assembly myCustomSpecialOrder = Assembly.Load(strAssemblyName);
                    if (myCustomSpecialOrder != null)
                    {
                        oItem = (ICustomProcessReadOnly)(myCustomSpecialOrder.CreateInstance(strClassName, true, BindingFlags.Default, null, null, null, null));
                    }
                }
                catch { }
            }

            //Custom Process 
            if (oItem != null)
            {
                try
                {
                    var oPossibleICustomerOrderingProcess = (ICustomProcessForOrdering)oItem;

                    if (oPossibleICustomerOrderingProcess != null)
                    {
                        oPossibleICustomerOrderingProcess.AddEventOnQuoteReadyForOrder(EngineerOrderDelegate);
                    }
                }
                catch { }

                return oItem;
            }
            else
                return new FormSpecialOrderReadOnly();
        }

        /// <summary>
        /// Creates the list of Brand IDs selected by the user.
        /// </summary>
        /// <returns></returns>
        private List<int> GetSelectedBrands()
        {
            List<int> availableBrands = new List<int>();
            // With brand filtering off the list stays empty. Otherwise -1 always comes first,
            // followed by each checked brand ID. For example, brands 3 and 7 checked gives [-1, 3,
            // 7]. Index 0 is never read, since checking All also checks every brand.
            if (m_bUseBrandFiltering)
            {
                availableBrands.Add(-1);
                for (int i = 1; i < cklBrandFilter.Items.Count; i++)
                {
                    if (cklBrandFilter.GetItemChecked(i)) availableBrands.Add(((CPBrand)cklBrandFilter.Items[i]).BrandID);
                }
            }
            return availableBrands;
        }

        /// <summary>
        /// Creates the list of Sales Territories selected by the user.
        /// </summary>
        /// <returns></returns>
        private List<int> GetSelectedSalesTerritories()
        {
            List<int> availableTerritories = new List<int>();
            // Built the same way as the brand list. For example, only territory 12 checked gives
            // [-1, 12]; territory filtering off gives [].
            if (m_bUseSalesTerritoryFiltering)
            {
                availableTerritories.Add(-1);
                for (int i = 1; i < cklTerritoryFilter.Items.Count; i++)
                {
                    if (cklTerritoryFilter.GetItemChecked(i)) availableTerritories.Add(((SalesTerritory)cklTerritoryFilter.Items[i]).ID);
                }
            }
            return availableTerritories;
        }

        /// <summary>
        /// Updates user preferences based upon filter criteria
        /// </summary>
        private void UpdatePreferences()
        {
            // Skipped while loading, so restoring the saved selection in InitializeFilters never
            // writes it back.
            if (m_bLoading)
            {
                return;
            }

            // Clear old pref values
            m_oAppObject.User.ApplicationPreferences.CustomProcessWFQBrandIDs.Clear();
            // Both lists are cleared together. When All is checked, or a filter is off, its list
            // stays empty, and on the next start InitializeFilters reads an empty list as "check
            // All".
            m_oAppObject.User.ApplicationPreferences.CustomProcessWFQSalesTerritories.Clear();

            // Set new values
            if (m_bUseBrandFiltering && cklBrandFilter.GetItemChecked(0) == false)
            {
                // Only explicit picks are stored, and only when All is unchecked. With All checked
                // every entry is checked anyway, so storing nothing keeps the same meaning.
                for (int i = 1; i < cklBrandFilter.Items.Count; i++)
                {
                    if (cklBrandFilter.GetItemChecked(i)) m_oAppObject.User.ApplicationPreferences.CustomProcessWFQBrandIDs.Add(((CPBrand)cklBrandFilter.Items[i]).BrandID);
                }

                // Example: All unchecked and no brand checked stores [-1]. On reload Count is 1,
                // so All is not checked, and no brand has ID -1, so the list reopens with nothing
                // checked.
                if (m_oAppObject.User.ApplicationPreferences.CustomProcessWFQBrandIDs.Count == 0) m_oAppObject.User.ApplicationPreferences.CustomProcessWFQBrandIDs.Add(-1); //Add -1 to make we don't select all again
            }

            if (m_bUseSalesTerritoryFiltering && cklTerritoryFilter.GetItemChecked(0) == false)
            {
                // Same rule for territories: only checked territory IDs are stored, from index 1
                // on.
                for (int i = 1; i < cklTerritoryFilter.Items.Count; i++)
                {
                    if (cklTerritoryFilter.GetItemChecked(i)) m_oAppObject.User.ApplicationPreferences.CustomProcessWFQSalesTerritories.Add(((SalesTerritory)cklTerritoryFilter.Items[i]).ID);
                }

                // The territory list uses the same -1 marker to keep an empty selection from
                // turning back into All on reload.
                if (m_oAppObject.User.ApplicationPreferences.CustomProcessWFQSalesTerritories.Count == 0) m_oAppObject.User.ApplicationPreferences.CustomProcessWFQSalesTerritories.Add(-1); //Add -1 to make we don't select all again
            }
        }

        /// <summary>
        /// Displays all the Custom Tasks filtered by the selections already made.
        /// </summary>
        public void DisplayCustomTasks()
        {
            // Layout is suspended, and both the rows and the grouping are cleared before the
            // rebuild. ResumeLayout at the end pairs with this call.
            this.iGridCustomItems.SuspendLayout();
            this.iGridCustomItems.Rows.Clear();
            QuoteTaskList alTasks;
            // A new WorkflowTask is the filter when the combo has no selection. Rows are kept only
            // if their TaskID equals this filter's TaskID.
            WorkflowTask oFilter = new WorkflowTask();

            if (cmboCustomItems.SelectedIndex > -1)
                oFilter = (WorkflowTask)cmboCustomItems.SelectedItem;
            this.iGridCustomItems.GroupObject.Clear();
            clsLineItemMaster oLIM;

            // Quote mode reads the tasks held in the quote's workflow info. The client name is
            // looked up once and applied to every matching task.
            if (m_bFromQuote)
            {
                //reset the sort and group before populating the grid
                alTasks = m_oQuoteWFInfo.Tasks;
                clsLineItem oLI;
                string strClientName = m_oAppObject.DataAccess.GetClientName(m_oQuote.ClientID);

                // The client's SalesTerritoryID field, read as text, is compared with each loaded
                // territory's ID as text. For example, field "12" and a territory with ID 12 gives
                // that territory's name. With no match the raw field text is shown.
                string strSalesTerritoryID = m_oAppObject.DataAccess.GetClientFieldAsString(m_oQuote.ClientID, "SalesTerritoryID");
                foreach (SalesTerritory temp in m_oSalesTerritories)
                {
                    if (temp.ID.ToString() == strSalesTerritoryID)
                    {
                        strSalesTerritoryID = temp.Name;
                        break;
                    }
                }

                foreach (QuoteTask oCustomItemsTask in alTasks)
                {
                    // Only SpecialOrder tasks whose line item exists on the quote are enriched,
                    // and the values are written onto the task objects held in m_oQuoteWFInfo.
                    // Tasks left without a client name are dropped by the display filter below.
                    if (oCustomItemsTask.Type == TaskTypes.SpecialOrder)
                    {
                        oLI = m_oQuote.GetLineItem(oCustomItemsTask.LineItemID, out oLIM);
                        if (oLI != null)
                        {
                            oCustomItemsTask.ClientName = strClientName;
                            if (oLIM != null)
                            {
                                // When the master's BrandID is not in the loaded list, the task
                                // keeps whatever Brand value it already had.
                                CPBrand oBrand = m_oBrandList.GetByBrand(oLIM.BrandID);
                                if (oBrand != null)
                                {
                                    oCustomItemsTask.Brand = oBrand.DisplayName;
                                }
                                oCustomItemsTask.Territory = strSalesTerritoryID;
                                oCustomItemsTask.SubmissionDate = m_oQuote.EngineeringDate;
                                oCustomItemsTask.OriginalSubmissionDate = m_oQuote.FirstSentToEngineeringDate;
                                oCustomItemsTask.Comments = oLI.SpecialOrderChangesDocument;
                            }
                        }
                    }
                }
            }
            else
            {
                List<int> availableBrands;
                List<int> availableTerritories;

                // Queue mode asks the helper for this user's tasks, passing the two filter ID
                // lists. The wait cursor covers only this fetch.
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                availableBrands = GetSelectedBrands();
                availableTerritories = GetSelectedSalesTerritories();
                alTasks = m_oWFHelper.GetCustomProcessQuoteTasksForUser(availableBrands, availableTerritories);
                this.Cursor = System.Windows.Forms.Cursors.Default;
            }


            // Columns are only ever hidden by this code; nothing here sets Visible back to true.
            if (m_oAppObject.AppConfig.DisplayBrandNameColumnInCustomProcessWF == false)
                this.iGridCustomItems.Cols["Brand"].Visible = false;

            if (m_oAppObject.AppConfig.DisplayTerritoryColumnInCustomProcessWF == false)
                this.iGridCustomItems.Cols["Territory"].Visible = false;

            //Display the tasks that match the search criteria
            foreach (QuoteTask oTask in alTasks)
            {
                bool bDisplayTask = true;
                // A task is shown only if it matches the selected combo task and is Active or
                // RestartTask. Its group's security setting must also pass, unless the user is a
                // WorkflowAdmin or the task has no group (GroupID 0 or less, or none found). It must
                // have a client name and must not be a silent process.
                if (oTask.TaskID != oFilter.TaskID)
                {
                    bDisplayTask = false;
                }
                else if (oTask.Status != QuoteTaskStatuses.Active && oTask.Status != QuoteTaskStatuses.RestartTask)
                {
                    bDisplayTask = false;
                }
                else if (m_oWFHelper.User.ValidateSecurity("WorkflowAdmin") == false && oTask.GroupID > 0 && m_alGroups[oTask.GroupID] != null && m_oWFHelper.User.ValidateSecurity(m_alGroups[oTask.GroupID].SecuritySetting) == false)
                {
                    // Make sure user has rights to this group
                    bDisplayTask = false;
                }
                else if (string.IsNullOrEmpty(oTask.ClientName))
                {
                    bDisplayTask = false;
                }
                else if (oTask.IsSilentProcess)
                {
                    bDisplayTask = false;
                }

                if (bDisplayTask)
                {
                    string strLineNumber = "";
                    string strDescription = "";
                    bool bIsChildLine = false;

                    // The helper fills the line number, the description and the child-line flag
                    // through ref parameters, starting from empty strings and false.
                    m_oWFHelper.GetLineItemInfo(oTask, ref strLineNumber, ref strDescription, ref bIsChildLine);
                    // Only quote mode holds a quote. There the description comes from the quote's
                    // line item, with each two-character CR LF pair removed; a lone CR or LF
                    // stays.
                    if (m_oQuote != null)
                    {
                        clsLineItem oLineItem = m_oQuote.GetLineItem(oTask.LineItemID);
                        if (oLineItem != null)
                        {
                            strDescription = oLineItem.Description.Replace("\r\n", "");
                        }
                    }

                    // Need to make sure we aren't displaying child line tasks that we probably shouldn't be
                    if (m_oAppObject.AppConfig.GenerateWorkflowTasksForLineItemChildLines == false || bIsChildLine == false ||
                        m_oAppObject.User.ValidateSecurity("ShowLineItemChildLinesInEngineeringWorkflow") == true)
                    {
                        // Child-line tasks appear only when config does not generate tasks for
                        // child lines, or when the user has the
                        // ShowLineItemChildLinesInEngineeringWorkflow setting. The row's Tag holds
                        // the task, and every handler reads it back from the selected row as a
                        // QuoteTask.
                        TenTec.Windows.iGridLib.iGRow oRow = iGridCustomItems.Rows.Add();
                        oRow.Tag = oTask;
                        // Values are first gathered into a display object, so the
                        // programming-points hook below can replace any of them before the cells
                        // are written.
                        CustomItemsControlRowDisplayData rowDisplayData = new CustomItemsControlRowDisplayData();
                        rowDisplayData.QuoteNumber = oTask.QuoteNumber;
                        rowDisplayData.LineNumber = strLineNumber;
                        // Remove any \r\n chars because they mess up the multi-select form
                        rowDisplayData.Description = strDescription;
                        rowDisplayData.DueDate = oTask.DeadlineDate.ToShortDateString();
                        rowDisplayData.DueDateAuxValue = oTask.DeadlineDate;
                        rowDisplayData.ClientName = oTask.ClientName;
                        rowDisplayData.Brand = oTask.Brand;
                        rowDisplayData.Territory = oTask.Territory;
                        rowDisplayData.SubmissionDate = oTask.SubmissionDate.ToShortDateString();
                        rowDisplayData.SubmissionDateAuxValue = oTask.SubmissionDate;
                        rowDisplayData.OriginalSubmissionDate = oTask.OriginalSubmissionDate.ToShortDateString();
                        rowDisplayData.OriginalSubmissionDateAuxValue = oTask.OriginalSubmissionDate;
                        rowDisplayData.Comments = oTask.Comments;

                        // The hook's output replaces the whole display object only when both the
                        // result and its CurrentRowDisplayData are non-null. The Quote passed in
                        // is null in queue mode.
                        if (m_oProgrammingPoints != null)
                        {
                            ModifyCustomItemsControlRowDisplayDataInput programmingPointsInput = new ModifyCustomItemsControlRowDisplayDataInput();
                            programmingPointsInput.CurrentRowDisplayData = rowDisplayData;
                            programmingPointsInput.CurrentTask = oTask;
                            programmingPointsInput.Quote = m_oQuote;
                            programmingPointsInput.AppObject = m_oAppObject;
                            ModifyCustomItemsControlRowDisplayDataOutput RESULTS = m_oProgrammingPoints.ModifyCustomItemsControlRowDisplayData(programmingPointsInput);
                            if (RESULTS != null)
                            {
                                if (RESULTS.CurrentRowDisplayData != null)
                                    rowDisplayData = RESULTS.CurrentRowDisplayData;
                            }
                        }

                        oRow.Cells["QuoteNumber"].Value = rowDisplayData.QuoteNumber;
                        decimal AuxQnumber;
                        // Builds the sort key for the quote number: hyphens become dots and the
                        // text is parsed with the invariant culture. For example, "1234-2" gives
                        // 1234.2. Text that does not parse, such as one containing letters, gets
                        // 0, so those rows sort together first in ascending order.
                        bool _ParseSuccess = decimal.TryParse(rowDisplayData.QuoteNumber.Replace('-','.'), NumberStyles.Number, CultureInfo.InvariantCulture, out AuxQnumber);
                        if (_ParseSuccess == true)
                        {
                            oRow.Cells["QuoteNumber"].AuxValue = AuxQnumber;
                        }
                        else
                            oRow.Cells["QuoteNumber"].AuxValue = 0;
                        oRow.Cells["LineNumber"].Value = rowDisplayData.LineNumber;
                        oRow.Cells["Description"].Value = rowDisplayData.Description;
                        oRow.Cells["DueDate"].Value = rowDisplayData.DueDate;
                        oRow.Cells["DueDate"].AuxValue = rowDisplayData.DueDateAuxValue; //Sorting purpose
                        oRow.Cells["ClientName"].Value = rowDisplayData.ClientName;
                        oRow.Cells["Brand"].Value = rowDisplayData.Brand;
                        oRow.Cells["Territory"].Value = rowDisplayData.Territory;
                        oRow.Cells["SubmissionDate"].Value = rowDisplayData.SubmissionDate;
                        oRow.Cells["SubmissionDate"].AuxValue = rowDisplayData.SubmissionDateAuxValue; //Sorting purpose
                        oRow.Cells["OriginalSubmissionDate"].Value = rowDisplayData.OriginalSubmissionDate;
                        oRow.Cells["OriginalSubmissionDate"].AuxValue = rowDisplayData.OriginalSubmissionDateAuxValue; //Sorting purpose
                        oRow.Cells["Comments"].Value = rowDisplayData.Comments;
                    }
                }
            }

            // Sort and group are re-applied with the grid's current sort and group settings,
            // because adding rows does not place them.
            iGridCustomItems.Sort();
            iGridCustomItems.Group();

            this.iGridCustomItems.ResumeLayout();
        }

        /// <summary>
        /// Complete the task by updating the end date and set the status to complete, 
        /// if applicable activate the next task(s).
        /// </summary>
        /// <param name="sender">Not Used.</param>
        /// <param name="e">Not Used.</param>
        private void btnCompleteTaskCustomItem_Click(object sender, System.EventArgs e)
        {
            // Acts only on the first selected row. The task object is the one captured when the
            // row was built, so its status may be older than the stored workflow.
            if (iGridCustomItems.SelectedRows.Count > 0 && iGridCustomItems.SelectedRows[0].Tag != null)
            {
                QuoteTask oTask = (QuoteTask)iGridCustomItems.SelectedRows[0].Tag;
                bool bSuccess = false;
                string strUserLocked = "";

                //Make sure it has not already been completed.
                if (oTask.Status != QuoteTaskStatuses.Active && oTask.Status != QuoteTaskStatuses.RestartTask)
                {
                    System.Windows.Forms.MessageBox.Show(ThisTaskIsNotCurrentlyActiveOrIsAlreadyComplete, Warning);
                }
                else if (m_bFromQuote)
                {
                    //this is part of a real time screen - no need to lock anything
                    StartTaskResult start = m_oWFHelper.CompleteTask(m_oQuoteWFInfo, oTask, false);
                    // The result is the main completion ANDed with the silent-task completion.
                    // Because &= on bool always evaluates its right side, sibling silent tasks are
                    // completed even when the main task failed.
                    bSuccess = start.Success;
                    bSuccess &= CompleteTaskForSilentProcessQuoteTasks(m_oQuote, m_oQuoteWFInfo, oTask);
                    // On success the quote is marked dirty, which also refreshes the grid when a
                    // listener exists. On failure the helper's message is shown, or a generic one
                    // when it has none.
                    if (bSuccess)
                        DoQuoteSetDirty(false, m_oQuote);
                    else if (!string.IsNullOrWhiteSpace(start.Message))
                        ZALDETIABox.Show(start.Message, Warning);
                    else
                        ZALDETIABox.Show(FailedToCompleteTask, Warning);
                }
                else
                {
                    //this is being called from a quote - need to check for locks and save updates
                    if (m_oWFHelper.CheckQuoteLock(oTask.QuoteID, ref strUserLocked) == false)
                    {
                        // After the lock check passes, fresh workflow info is loaded and the
                        // grid's task is swapped for the instance in it, so the completion changes
                        // the object that is then saved.
                        QuoteWFInfo quoteWFInfo = m_oWFHelper.GetQuoteWFInfo(oTask.QuoteID);
                        oTask = quoteWFInfo.Tasks.GetTaskByInstance(oTask.Instance);

                        StartTaskResult start = m_oWFHelper.CompleteTask(quoteWFInfo, oTask, false);
                        bSuccess = start.Success;
                        clsQuotation oQuote = m_oWFHelper.LoadQuote(oTask.QuoteID);

                        bSuccess &= CompleteTaskForSilentProcessQuoteTasks(oQuote, quoteWFInfo, oTask);
                        // Workflow info is saved only on success. UnlockQuote is called on both
                        // outcomes once the lock check has passed.
                        if (bSuccess)
                            m_oWFHelper.SaveQuoteWFInfo(quoteWFInfo);
                        else if (!string.IsNullOrWhiteSpace(start.Message))
                            ZALDETIABox.Show(start.Message, Warning);
                        else
                            ZALDETIABox.Show(FailedToCompleteTask, Warning);
                        m_oWFHelper.UnlockQuote(oTask.QuoteID);
                    }
                    else
                    {
                        // When the quote is locked, the message names the user holding it.
                        // bSuccess stays false, so the grid is not refreshed.
                        ZALDETIABox.Show(TheQuoteIsCurrentlyLockedBy + strUserLocked + ".", CompleteTask);
                    }
                }

                if (bSuccess)
                {
                    RefreshQueue();
                }
            }
        }

        private bool CompleteTaskForSilentProcessQuoteTasks(clsQuotation quote, QuoteWFInfo quoteWFInfo, QuoteTask task)
        {
            bool bSuccess = true;
            // The cast requires LineItemMasters to be an ArrayList at run time. The master found
            // is the first one holding a line with the task's LineItemID.
            var lim = ((ArrayList)quote.LineItemMasters).ToArray().Cast<clsLineItemMaster>().Where(x => x.LineItems.ToArray().Cast<clsLineItem>().FirstOrDefault(li => li.LineItemID == task.LineItemID) != null).FirstOrDefault();
            // Candidates are silent tasks on other lines of that same master, with the same TaskID
            // and GroupID, still Active or RestartTask. For example, with task X on line A and
            // master lines A, B and C, silent active X tasks on B and C are completed, while one
            // on another master's line is not.
            var tasks = quote.QuoteWFInfo.Tasks.Cast<QuoteTask>()
                .Where(x => x.IsSilentProcess && x.LineItemID != task.LineItemID && x.TaskID == task.TaskID &&
                            (x.Status == QuoteTaskStatuses.Active || x.Status == QuoteTaskStatuses.RestartTask) && x.GroupID == task.GroupID &&
                            lim.LineItems.Cast<clsLineItem>().FirstOrDefault(li => li.LineItemID == x.LineItemID) != null
                            )
                .ToArray();

            // One failed completion makes the result false but does not stop the loop. With no
            // candidates the method returns true.
            for (int i = 0; i < tasks.Count(); i++)
            {
                StartTaskResult start = m_oWFHelper.CompleteTask(quoteWFInfo, tasks[i], false);
                bSuccess &= start.Success;
            }

            return bSuccess;
        }

        private bool FinishCompletingOrDismissingForSilentProcessQuoteTasks(clsQuotation quote, QuoteWFInfo quoteWFInfo, QuoteTask task)
        {
            bool bSuccess = true;
            var lim = ((ArrayList)quote.LineItemMasters).ToArray().Cast<clsLineItemMaster>().Where(x => x.LineItems.ToArray().Cast<clsLineItem>().FirstOrDefault(li => li.LineItemID == task.LineItemID) != null).FirstOrDefault();
            // Same selection as the completion method, except that the candidates come from the
            // quoteWFInfo argument. Each one found is finished with status Dismissed, and the
            // method returns true in every case.
            var tasks = quoteWFInfo.Tasks.Cast<QuoteTask>()
                .Where(x => x.IsSilentProcess && x.LineItemID != task.LineItemID && x.TaskID == task.TaskID &&
                            (x.Status == QuoteTaskStatuses.Active || x.Status == QuoteTaskStatuses.RestartTask) && x.GroupID == task.GroupID &&
                            lim.LineItems.Cast<clsLineItem>().FirstOrDefault(li => li.LineItemID == x.LineItemID) != null
                            )
                .ToArray();

            for (int i = 0; i < tasks.Count(); i++)
            {
                m_oWFHelper.FinishCompletingOrDismissingTask(quoteWFInfo, tasks[i], false, QuoteTaskStatuses.Dismissed);
            }

            return bSuccess;
        }

        /// <summary>
        /// Dismisses a Task.  The dismiss task is used when a task needs to be removed from a transaction.  Manipulates tasks when the
        ///   task is completed via dismiss - but does not notify workflow about the dismissal.
        /// </summary>
        /// <param name="sender">Not Used.</param>
        /// <param name="e">Not Used.</param>
        private void btnDismissTaskCustomItem_Click(object sender, System.EventArgs e)
        {
            if (iGridCustomItems.SelectedRows.Count > 0 && iGridCustomItems.SelectedRows[0].Tag != null)
            {
                // Dismissing follows the complete handler's pattern but does not check a success
                // result; each branch goes ahead once the status check passes.
                QuoteTask oTask = (QuoteTask)iGridCustomItems.SelectedRows[0].Tag;
                string strUserLocked = "";
                //Make sure it has not already been completed or dismissed.
                if (oTask.Status != QuoteTaskStatuses.Active && oTask.Status != QuoteTaskStatuses.RestartTask)
                {
                    System.Windows.Forms.MessageBox.Show(ThisTaskIsNotCurrentlyActiveOrIsAlreadyComplete, Warning);
                }
                else if (m_bFromQuote)
                {
                    //this is part of a real time screen - no need to lock anything
                    m_oWFHelper.FinishCompletingOrDismissingTask(m_oQuoteWFInfo, oTask, false, QuoteTaskStatuses.Dismissed);
                    // Matching silent sibling tasks are dismissed together with the chosen task,
                    // and the quote is marked dirty whatever the outcome.
                    FinishCompletingOrDismissingForSilentProcessQuoteTasks(m_oQuote, m_oQuoteWFInfo, oTask);
                    DoQuoteSetDirty(false, m_oQuote);
                }
                else
                {
                    //this is being called from a quote - need to check for locks and save updates
                    if (m_oWFHelper.CheckQuoteLock(oTask.QuoteID, ref strUserLocked) == false)
                    {
                        // As with completion, the task is re-fetched from fresh workflow info, so
                        // the dismissal lands on the object that SaveQuoteWFInfo writes.
                        QuoteWFInfo quoteWFInfo = m_oWFHelper.GetQuoteWFInfo(oTask.QuoteID);
                        oTask = quoteWFInfo.Tasks.GetTaskByInstance(oTask.Instance);

                        m_oWFHelper.FinishCompletingOrDismissingTask(quoteWFInfo, oTask, false, QuoteTaskStatuses.Dismissed);
                        clsQuotation oQuote = m_oWFHelper.LoadQuote(oTask.QuoteID);
                        FinishCompletingOrDismissingForSilentProcessQuoteTasks(oQuote, quoteWFInfo, oTask);
                        m_oWFHelper.SaveQuoteWFInfo(quoteWFInfo);
                        m_oWFHelper.UnlockQuote(oTask.QuoteID);
                    }
                    else
                    {
                        ZALDETIABox.Show(TheQuoteIsCurrentlyLockedBy + strUserLocked + ".", CompleteTask);
                    }
                }

                // Unlike completion, the grid is refreshed in every case, including after the
                // status warning or a lock refusal.
                RefreshQueue();
            }
        }

        private void btnViewItem_Click(object sender, System.EventArgs e)
        {
            if (iGridCustomItems.SelectedRows.Count > 0 && iGridCustomItems.SelectedRows[0].Tag != null)
            {
                QuoteTask oTask = (QuoteTask)iGridCustomItems.SelectedRows[0].Tag;
                bool bSuccess = false;
                string strUserLocked = "";

                // View opens the read-only form. In quote mode an OK marks the quote dirty.
                if (m_bFromQuote)
                {
                    bSuccess = CreateSpecialOrderBase(oTask, false);
                    if (bSuccess)
                        DoQuoteSetDirty(false, m_oQuote);
                }
                else
                {
                    if (m_oWFHelper.CheckQuoteLock(oTask.QuoteID, ref strUserLocked) == false)
                    {
                        QuoteWFInfo quoteWFInfo = m_oWFHelper.GetQuoteWFInfo(oTask.QuoteID);
                        oTask = quoteWFInfo.Tasks.GetTaskByInstance(oTask.Instance);
                        // In queue mode with the lock free, the workflow info is saved only when
                        // the dialog returns OK, and the quote is unlocked afterwards.
                        bSuccess = CreateSpecialOrderBase(oTask, false);
                        if (bSuccess)
                            m_oWFHelper.SaveQuoteWFInfo(quoteWFInfo);
                        m_oWFHelper.UnlockQuote(oTask.QuoteID);
                    }
                    else
                    {
                        ZALDETIABox.Show(ThisQuoteIsLockedBy + strUserLocked + AndIsReadOnly, ViewTaskInfo);
                        // When locked, the form is still shown for the re-fetched task, but its
                        // result is discarded: nothing is saved and the grid is not refreshed.
                        oTask = m_oWFHelper.GetQuoteWFInfo(oTask.QuoteID).Tasks.GetTaskByInstance(oTask.Instance);
                        CreateSpecialOrderBase(oTask, false);
                    }
                }

                if (bSuccess)
                {
                    RefreshQueue();
                }
            }
        }

        private void btnEditItem_Click(object sender, System.EventArgs e)
        {
            if (iGridCustomItems.SelectedRows.Count > 0 && iGridCustomItems.SelectedRows[0].Tag != null)
            {
                QuoteTask oTask = (QuoteTask)iGridCustomItems.SelectedRows[0].Tag;
                bool bSuccess = false;
                string strUserLocked = "";

                if (m_bFromQuote)
                {
                    // Edit opens the editable form. In quote mode an OK marks the quote dirty; in
                    // queue mode changes reach the database through SaveLineItemChange inside
                    // CreateSpecialOrderBase.
                    bSuccess = CreateSpecialOrderBase(oTask, true);
                    if (bSuccess)
                        DoQuoteSetDirty(false, m_oQuote);
                }
                else
                {
                    if (m_oWFHelper.CheckQuoteLock(oTask.QuoteID, ref strUserLocked) == false)
                    {
                        oTask = m_oWFHelper.GetQuoteWFInfo(oTask.QuoteID).Tasks.GetTaskByInstance(oTask.Instance);
                        // The task is re-read from fresh workflow info before the form opens, and
                        // the quote is unlocked after it closes. This path does not call
                        // SaveQuoteWFInfo.
                        bSuccess = CreateSpecialOrderBase(oTask, true);
                        m_oWFHelper.UnlockQuote(oTask.QuoteID);
                    }
                    else
                    {
                        ZALDETIABox.Show(ThisQuoteIsLockedBy + strUserLocked + AndIsReadOnly, ViewTaskInfo);
                        oTask = m_oWFHelper.GetQuoteWFInfo(oTask.QuoteID).Tasks.GetTaskByInstance(oTask.Instance);
                        // A locked quote falls back to the read-only form, and an OK there still
                        // refreshes the grid.
                        bSuccess = CreateSpecialOrderBase(oTask, false);
                    }
                }

                if (bSuccess)
                {
                    RefreshQueue();
                }
            }
        }

        private void btnViewQuoteDiagram_Click(object sender, EventArgs e)
        {
            Guid qID = this.SelectedQuote;
            string strUserLocked = "";
            // With no row selected SelectedQuote is Guid.Empty, and nothing happens.
            if (!qID.Equals(Guid.Empty))
            {
                if (m_oWFHelper.CheckQuoteLock(qID, ref strUserLocked))
                {
                    ZALDETIABox.Show(TheQuoteIsCurrentlyLockedBy + strUserLocked + AndIsReadOnly, ViewQuoteDiagram);
                    // For a locked quote the diagram opens with its third argument true and no
                    // unlock follows. For a free quote the argument is false, the quote is
                    // unlocked after the dialog, and an OK refreshes the grid.
                    FormViewQuoteDiagram oForm = new FormViewQuoteDiagram(m_oWFHelper, qID, true);
                    oForm.Icon = m_oWFHelper.Icon;
                    oForm.ShowDialog();
                }
                else
                {
                    FormViewQuoteDiagram oForm = new FormViewQuoteDiagram(m_oWFHelper, qID, false);
                    oForm.Icon = m_oWFHelper.Icon;
                    System.Windows.Forms.DialogResult eResult = oForm.ShowDialog();
                    m_oWFHelper.UnlockQuote(qID);
                    //need to refresh the task in case the users changed areas on the quote
                    if (eResult == System.Windows.Forms.DialogResult.OK)
                    {
                        RefreshQueue();
                    }
                }
            }
        }
        void iGridCustomItems_SelectionChanged(object sender, System.EventArgs e)
        {
            // While loading, and in read-only mode, the buttons are left as they are: disabled,
            // because RefreshQueue and Initialize turned them off.
            if (m_bLoading || m_bReadOnly)
            {
                return;
            }
            // Complete and Dismiss are reset on every selection change, so a row that fails the
            // checks below never inherits the previous row's state.
            btnCompleteTaskCustItem.Enabled = false;
            btnDismissTaskCustItem.Enabled = false;
            if (iGridCustomItems.SelectedRows.Count > 0 && iGridCustomItems.SelectedRows[0].Tag != null)
            {
                //Gather required information to determine which buttons should be enabled.
                QuoteTask oTask = (QuoteTask)iGridCustomItems.SelectedRows[0].Tag;

                //Enable the buttons, if the task is active.
                if (oTask.Status == QuoteTaskStatuses.Active || oTask.Status == QuoteTaskStatuses.RestartTask)
                {
                    // A missing group counts as permitted. Otherwise the user needs the group's
                    // security setting or WorkflowAdmin.
                    WorkflowGroup oGroup = m_alGroups[oTask.GroupID];

                    //Make sure the user has the correct security setting to enable buttons.
                    if (oGroup == null || m_oWFHelper.User.ValidateSecurity(oGroup.SecuritySetting) || m_oWFHelper.User.ValidateSecurity("WorkflowAdmin"))
                    {
                        btnCompleteTaskCustItem.Enabled = true;
                        // Dismiss also needs a task that is not Required and whose type is
                        // Routing, QRAFA or SpecialOrder. For example, a required SpecialOrder
                        // task enables only Complete.
                        btnDismissTaskCustItem.Enabled = !oTask.Required && (oTask.Type == TaskTypes.Routing || oTask.Type == TaskTypes.QRAFA || oTask.Type == TaskTypes.SpecialOrder);
                    }
                }

                // Edit and View are enabled for any row that carries a task, whatever its status.
                // Only RefreshQueue turns them off again.
                btnEditItem.Enabled = true;
                btnViewItem.Enabled = true;
            }
        }

        private void iGridCustomItems_MouseDoubleClick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // Double-click goes straight to the edit handler and bypasses the button's Enabled
            // state. The edit handler ignores its arguments.
            btnEditItem_Click(sender, e);
        }

        private void iGridCustomItems_MouseClick(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            // Only the Complete and Dismiss menu items depend on group security and read-only. Edit,
            // View and the diagram item are always offered.
            if (iGridCustomItems.SelectedRows.Count > 0 && iGridCustomItems.SelectedRows[0].Tag != null && e.Button ==
                System.Windows.Forms.MouseButtons.Right)
            {
                QuoteTask oTask = (QuoteTask)iGridCustomItems.SelectedRows[0].Tag;
                // Unlike the toolbar, the menu does not check the task's status; only read-only
                // mode, group security and the Dismiss type rule decide what is shown.
                WorkflowGroup oGroup = m_alGroups[oTask.GroupID];

                //Make sure the user has the correct security setting to enable buttons.
                if (m_bReadOnly == false && (oGroup == null || m_oWFHelper.User.ValidateSecurity(oGroup.SecuritySetting) || m_oWFHelper.User.ValidateSecurity("WorkflowAdmin")))
                {
                    completeCustomTaskToolStripMenuItem.Visible = true;
                    dismissCustomTaskToolStripMenuItem.Visible = !oTask.Required && (oTask.Type == TaskTypes.Routing || oTask.Type == TaskTypes.QRAFA || oTask.Type == TaskTypes.SpecialOrder);
                }
                else
                {
                    completeCustomTaskToolStripMenuItem.Visible = false;
                    dismissCustomTaskToolStripMenuItem.Visible = false;
                }

                // The menu opens at the click point, in coordinates relative to the grid.
                menuCustomItems.Show(iGridCustomItems, e.X, e.Y);
            }
        }

        /// <summary>
        /// Allows us to customize the group values when grouping (used for the Deadline and StartDay columns).
        /// </summary>
        /// <param name="sender">Not Used.</param>
        /// <param name="e">An object containing and allowing access to the details for the celll that has it's value set.</param>
        private void iGridCustomItems_CustomGroupValue(object sender, iGCustomGroupValueEventArgs e)
        {
            iGCell oCell = iGridCustomItems.Cells[e.RowIndex, e.ColIndex];
            QuoteTask oTask = (QuoteTask)iGridCustomItems.Rows[e.RowIndex].Tag;

            if (oCell.ColKey == "Deadline")
            {
                int nDays = oTask.DeadlineDate.Subtract(DateTime.Today).Days;
            }
            else if (oCell.ColKey == "StartDay")
            {
                int nDays = oTask.StartDate.Subtract(DateTime.Today).Days;
            }
        }

        /// <summary>
        /// This event is fired after the automatic group bar row is created and allows for customization of it.
        /// </summary>
        /// <param name="sender">Not Used.</param>
        /// <param name="e">Object containing the automatic group bar row's details.</param>
        private void iGridCustomItems_AfterAutoGroupRowCreated(object sender, iGAfterAutoGroupRowCreatedEventArgs e)
        {
            // Grouped by Priority, the group row shows the task's priority. Grouped by Deadline or
            // StartDay, the text after the first colon is kept and a space is put before "Week".
            // For example, "X:3Weeks" becomes "3 Weeks".
            iGCell oCell = iGridCustomItems.RowTextCol.Cells[e.AutoGroupRowIndex];
            QuoteTask oTask = (QuoteTask)iGridCustomItems.Rows[e.GroupedRowIndex].Tag;
            string strKey = iGridCustomItems.Cols[e.GroupedColIndex].Key;

            if (strKey == "Priority")
            {
                oCell.Value = oTask.Priority;
            }
            else if (strKey == "Deadline" || strKey == "StartDay")
            {
                string strValue = (string)oCell.Value;
                // Without a colon, IndexOf returns -1 and Substring(0) keeps the whole text. A
                // "Week" at index 0 gets no space, because the test requires an index greater than
                // 0.
                strValue = strValue.Substring(strValue.IndexOf(':') + 1);
                if (strValue.IndexOf("Week") > 0)
                {
                    strValue = strValue.Insert(strValue.IndexOf("Week"), " "); //Adds space between number and Weeks, prev remove during calcs
                }
                oCell.Value = strValue;
            }
        }

        /// <summary>
        /// Launch an update for QuoteTaskList when the CustomItems filter dropdowns have changed.
        /// </summary>
        /// <param name="sender">Not Used.</param>
        /// <param name="e">Not Used.</param>
        private void CustomItemFilterChanged(object sender, EventArgs e)
        {
            // Fired by the combo's SelectedValueChanged. A change during Initialize is ignored, so
            // the first fill happens only once loading has finished.
            if (m_bLoading == false)
            {
                RefreshQueue();
            }
        }

        private void FilterCheckList_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
            // Changes this handler makes itself raise ItemCheck again; the guard makes those
            // nested calls return at once, so only the user's own click is processed.
            if (m_bFilterCheckChanging)
            {
                return;
            }

            m_bFilterCheckChanging = true;

            // Both checklists share this handler, so the list is taken from sender. Index 0 is the
            // All entry in each.
            System.Windows.Forms.CheckedListBox listCheck = sender as System.Windows.Forms.CheckedListBox;

            //If first row is being checked was it checked from All or is it being unchecked due to all other being unchecked
            if (e.Index == 0)
            {
                // Checking or unchecking All sets every real entry to the same state.
                for (int i = 1; i < listCheck.Items.Count; i++)
                {
                    listCheck.SetItemChecked(i, (e.NewValue == System.Windows.Forms.CheckState.Checked));
                }
            }
            else
            {
                //Check other rows and update All rows to checked or not
                bool bAllChecked = true;
                // ItemCheck fires before the new state is applied, so the clicked entry is judged
                // by e.NewValue and the others by their current state. For example, with three
                // brands, two checked, checking the third gives bAllChecked true, and All becomes
                // checked.
                for (int i = 1; i < listCheck.Items.Count && bAllChecked; i++)
                {
                    if (i == e.Index)
                    {
                        bAllChecked &= (e.NewValue == System.Windows.Forms.CheckState.Checked);
                    }
                    else
                    {
                        bAllChecked &= (listCheck.GetItemChecked(i));
                    }
                }

                // All changes only when it disagrees with the computed value, so unchecking one
                // brand clears All but leaves the other brands checked.
                if (listCheck.GetItemChecked(0) != bAllChecked)
                {
                    listCheck.SetItemChecked(0, bAllChecked);
                }
            }
            m_bFilterCheckChanging = false;

            //BeginInvoke delays the method calls until all processing of changes is finished from this event
            if (m_bLoading == false)
            {
                //Update other checkboxlist too to prevent second update
                this.BeginInvoke((System.Windows.Forms.MethodInvoker)delegate ()
                {
                    UpdatePreferences();
                    RefreshQueue();
                });
            }
        }

        private void SaveLineItemChange(clsLineItemMaster oLIM, clsQuotation oQuote)
        {
            // The master is written for the quote with an empty Guid, false, no date, no history
            // action and the quote's hash version. The quote's last-update time is then set to the
            // server's current time.
            m_oAppObject.RemoteDataAccessSQL.AddSmartLineItemMaster(oQuote.QuotationID, oLIM, System.Guid.Empty, false, default(DateTime?), default(HistoryAction?), oQuote.HashCodeTypeVersion);
            m_oAppObject.RemoteDataAccessSQL.SetLastUpdateTime(oQuote.QuotationID, m_oAppObject.RemoteDataAccessSQL.GetServerTime(), "SaveLineItemChange");
        }

        /// <summary>
        /// Read-Only property for the selected quote.  If none is selected (or it is the future queue), an empty GUID will be returned.
        /// </summary>
        public Guid SelectedQuote
        {
            get
            {
                Guid id = Guid.Empty;
                if (iGridCustomItems.SelectedRows.Count > 0 && iGridCustomItems.SelectedRows[0].Tag != null)
                {
                    id = ((QuoteTask)iGridCustomItems.SelectedRows[0].Tag).QuoteID;
                }

                return id;
            }
        }

        private void iGridCustomItems_ColHdrClick(object sender, iGColHdrClickEventArgs e)
        {
            // Only a click on the DueDate header is handled here; other headers keep the grid's
            // default sort.
            if (iGridCustomItems.Cols.KeyExists("DueDate") && iGridCustomItems.Cols.KeyExists("QuoteNumber"))
            {
                Int32 iDueDateColInd;
                Int32 iQuoteNumberColInd;
                iDueDateColInd = iGridCustomItems.Cols["DueDate"].Index;
                iQuoteNumberColInd = iGridCustomItems.Cols["QuoteNumber"].Index;
                if (e.ColIndex == iDueDateColInd)
                {
                    // The direction flips from DueDate's current entry in the sort, and starts
                    // ascending when DueDate is not in it. For example, DueDate ascending becomes
                    // descending.
                    iGSortOrder iSortOrder = iGSortOrder.Ascending;
                    if (iGridCustomItems.SortObject.Contains(iDueDateColInd))
                    {
                        iSortOrder = iGridCustomItems.SortObject[iGridCustomItems.SortObject.IndexOf(iDueDateColInd)].SortOrder ==
                            iGSortOrder.Ascending ? iGSortOrder.Descending : iGSortOrder.Ascending;
                    }

                    // The default header sort is cancelled. The sort becomes DueDate, then
                    // QuoteNumber, both in the same direction, and the grid is re-sorted and
                    // regrouped.
                    e.DoDefault = false;
                    iGridCustomItems.SortObject.Clear();
                    iGridCustomItems.SortObject.Add(iDueDateColInd, iSortOrder);
                    iGridCustomItems.SortObject.Add(iQuoteNumberColInd, iSortOrder);
                    iGridCustomItems.Sort();
                    iGridCustomItems.Group();
                    iGridCustomItems.ResumeLayout();
                }

            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components holds the context menu. Disposing the container disposes it along with
            // the other components it holds.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern1 = new TenTec.Windows.iGridLib.iGColPattern();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomItemsControl));
            TenTec.Windows.iGridLib.iGColPattern iGColPattern2 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern3 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern4 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern5 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern6 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern7 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern8 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern9 = new TenTec.Windows.iGridLib.iGColPattern();
            TenTec.Windows.iGridLib.iGColPattern iGColPattern10 = new TenTec.Windows.iGridLib.iGColPattern();
            this.iGridTasksCol0CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol0ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol1CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol1ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol2CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol2ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridTasksCol3CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridTasksCol3ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridCustomItemsCol4CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridCustomItemsCol4ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridCustomItemsCol5CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridCustomItemsCol5ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridCustomItemsCol6CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridCustomItemsCol6ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridCustomItemsCol7CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridCustomItemsCol7ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridCustomItemsCol8CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridCustomItemsCol8ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridCustomItemsCol9CellStyle = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGridCustomItemsCol9ColHdrStyle = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGridCustomItems = new TenTec.Windows.iGridLib.iGrid();
            this.iGrid1DefaultCellStyle2 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle2 = new TenTec.Windows.iGridLib.iGColHdrStyle(true);
            this.iGrid1RowTextColCellStyle2 = new TenTec.Windows.iGridLib.iGCellStyle(true);
            this.toolStripCustomItems = new System.Windows.Forms.ToolStrip();
            this.btnCompleteTaskCustItem = new System.Windows.Forms.ToolStripButton();
            this.btnDismissTaskCustItem = new System.Windows.Forms.ToolStripButton();
            this.btnEditItem = new System.Windows.Forms.ToolStripButton();
            this.btnViewItem = new System.Windows.Forms.ToolStripButton();
            this.pnlCustomProcessSelect = new System.Windows.Forms.Panel();
            this.cmboCustomItems = new System.Windows.Forms.ComboBox();
            this.lblCustomProcessTask = new System.Windows.Forms.Label();
            this.iGrid1 = new TenTec.Windows.iGridLib.iGrid();
            this.menuCustomItems = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.completeCustomTaskToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.dismissCustomTaskToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.editItemToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewItemToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.viewQuoteCustomItemToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlFilters = new System.Windows.Forms.Panel();
            this.pnlTerritoryFilter = new System.Windows.Forms.Panel();
            this.cklTerritoryFilter = new System.Windows.Forms.CheckedListBox();
            this.lblTerritoryFilter = new System.Windows.Forms.Label();
            this.pnlBrandFilter = new System.Windows.Forms.Panel();
            this.cklBrandFilter = new System.Windows.Forms.CheckedListBox();
            this.lblBrandFilter = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.iGridCustomItems)).BeginInit();
            this.toolStripCustomItems.SuspendLayout();
            this.pnlCustomProcessSelect.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGrid1)).BeginInit();
            this.menuCustomItems.SuspendLayout();
            this.pnlFilters.SuspendLayout();
            this.pnlTerritoryFilter.SuspendLayout();
            this.pnlBrandFilter.SuspendLayout();
            this.SuspendLayout();
            // 
            // iGridCustomItems columns
            // 
            iGColPattern1.AllowGrouping = false;
            iGColPattern1.CellStyle = this.iGridTasksCol0CellStyle;
            iGColPattern1.ColHdrStyle = this.iGridTasksCol0ColHdrStyle;
            iGColPattern1.Key = "QuoteNumber";
            iGColPattern1.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern1, "iGColPattern1");
            iGColPattern2.AllowGrouping = false;
            iGColPattern2.CellStyle = this.iGridTasksCol1CellStyle;
            iGColPattern2.ColHdrStyle = this.iGridTasksCol1ColHdrStyle;
            iGColPattern2.Key = "LineNumber";
            resources.ApplyResources(iGColPattern2, "iGColPattern2");
            iGColPattern3.CellStyle = this.iGridTasksCol2CellStyle;
            iGColPattern3.ColHdrStyle = this.iGridTasksCol2ColHdrStyle;
            iGColPattern3.Key = "Description";
            iGColPattern3.ShowWhenGrouped = true;
            resources.ApplyResources(iGColPattern3, "iGColPattern3");
            iGColPattern4.CellStyle = this.iGridTasksCol3CellStyle;
            iGColPattern4.ColHdrStyle = this.iGridTasksCol3ColHdrStyle;
            iGColPattern4.Key = "DueDate";
            iGColPattern4.ShowWhenGrouped = true;
            iGColPattern4.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern4, "iGColPattern4");
            iGColPattern5.CellStyle = this.iGridCustomItemsCol4CellStyle;
            iGColPattern5.ColHdrStyle = this.iGridCustomItemsCol4ColHdrStyle;
            iGColPattern5.Key = "ClientName";
            resources.ApplyResources(iGColPattern5, "iGColPattern5");
            iGColPattern6.CellStyle = this.iGridCustomItemsCol5CellStyle;
            iGColPattern6.ColHdrStyle = this.iGridCustomItemsCol5ColHdrStyle;
            iGColPattern6.Key = "Brand";
            resources.ApplyResources(iGColPattern6, "iGColPattern6");
            iGColPattern7.CellStyle = this.iGridCustomItemsCol6CellStyle;
            iGColPattern7.ColHdrStyle = this.iGridCustomItemsCol6ColHdrStyle;
            iGColPattern7.Key = "Territory";
            resources.ApplyResources(iGColPattern7, "iGColPattern7");
            iGColPattern8.CellStyle = this.iGridCustomItemsCol7CellStyle;
            iGColPattern8.ColHdrStyle = this.iGridCustomItemsCol7ColHdrStyle;
            iGColPattern8.Key = "SubmissionDate";
            iGColPattern8.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern8, "iGColPattern8");
            iGColPattern9.CellStyle = this.iGridCustomItemsCol8CellStyle;
            iGColPattern9.ColHdrStyle = this.iGridCustomItemsCol8ColHdrStyle;
            iGColPattern9.Key = "OriginalSubmissionDate";
            iGColPattern9.SortType = TenTec.Windows.iGridLib.iGSortType.ByAuxValue;
            resources.ApplyResources(iGColPattern9, "iGColPattern9");
            iGColPattern10.CellStyle = this.iGridCustomItemsCol9CellStyle;
            iGColPattern10.ColHdrStyle = this.iGridCustomItemsCol9ColHdrStyle;
            iGColPattern10.Key = "Comments";
            resources.ApplyResources(iGColPattern10, "iGColPattern10");
            // 
            // iGridCustomItems
            // 
            this.iGridCustomItems.Cols.AddRange(new TenTec.Windows.iGridLib.iGColPattern[] {
            iGColPattern1,
            iGColPattern2,
            iGColPattern3,
            iGColPattern4,
            iGColPattern5,
            iGColPattern6,
            iGColPattern7,
            iGColPattern8,
            iGColPattern9,
            iGColPattern10});
            this.iGridCustomItems.DefaultCol.CellStyle = this.iGrid1DefaultCellStyle2;
            this.iGridCustomItems.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle2;
            resources.ApplyResources(this.iGridCustomItems, "iGridCustomItems");
            this.iGridCustomItems.Header.Height = ((int)(resources.GetObject("iGridCustomItems.Header.Height")));
            this.iGridCustomItems.Name = "iGridCustomItems";
            this.iGridCustomItems.ReadOnly = true;
            this.iGridCustomItems.RowMode = true;
            this.iGridCustomItems.ColHdrClick += new TenTec.Windows.iGridLib.iGColHdrClickEventHandler(this.iGridCustomItems_ColHdrClick);
            this.iGridCustomItems.SelectionChanged += new System.EventHandler(this.iGridCustomItems_SelectionChanged);
            this.iGridCustomItems.CustomGroupValue += new TenTec.Windows.iGridLib.iGCustomGroupValueEventHandler(this.iGridCustomItems_CustomGroupValue);
            this.iGridCustomItems.AfterAutoGroupRowCreated += new TenTec.Windows.iGridLib.iGAfterAutoGroupRowCreatedEventHandler(this.iGridCustomItems_AfterAutoGroupRowCreated);
            this.iGridCustomItems.MouseClick += new System.Windows.Forms.MouseEventHandler(this.iGridCustomItems_MouseClick);
            this.iGridCustomItems.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.iGridCustomItems_MouseDoubleClick);
            // 
            // toolStripCustomItems
            // 
            this.toolStripCustomItems.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripCustomItems.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.btnCompleteTaskCustItem,
            this.btnDismissTaskCustItem,
            this.btnEditItem,
            this.btnViewItem});
            resources.ApplyResources(this.toolStripCustomItems, "toolStripCustomItems");
            this.toolStripCustomItems.Name = "toolStripCustomItems";
            // 
            // btnCompleteTaskCustItem
            // 
            resources.ApplyResources(this.btnCompleteTaskCustItem, "btnCompleteTaskCustItem");
            this.btnCompleteTaskCustItem.Name = "btnCompleteTaskCustItem";
            this.btnCompleteTaskCustItem.Click += new System.EventHandler(this.btnCompleteTaskCustomItem_Click);
            // 
            // btnDismissTaskCustItem
            // 
            resources.ApplyResources(this.btnDismissTaskCustItem, "btnDismissTaskCustItem");
            this.btnDismissTaskCustItem.Name = "btnDismissTaskCustItem";
            this.btnDismissTaskCustItem.Click += new System.EventHandler(this.btnDismissTaskCustomItem_Click);
            // 
            // btnEditItem
            // 
            this.btnEditItem.Image = WeltaRia.Properties.Resources.XPEngineering;
            resources.ApplyResources(this.btnEditItem, "btnEditItem");
            this.btnEditItem.Name = "btnEditItem";
            this.btnEditItem.Click += new System.EventHandler(this.btnEditItem_Click);
            // 
            // btnViewItem
            // 
            resources.ApplyResources(this.btnViewItem, "btnViewItem");
            this.btnViewItem.Name = "btnViewItem";
            this.btnViewItem.Click += new System.EventHandler(this.btnViewItem_Click);
            // 
            // pnlCustomProcessSelect
            // 
            this.pnlCustomProcessSelect.Controls.Add(this.cmboCustomItems);
            this.pnlCustomProcessSelect.Controls.Add(this.lblCustomProcessTask);
            resources.ApplyResources(this.pnlCustomProcessSelect, "pnlCustomProcessSelect");
            this.pnlCustomProcessSelect.Name = "pnlCustomProcessSelect";
            // 
            // cmboCustomItems
            // 
            this.cmboCustomItems.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboCustomItems.FormattingEnabled = true;
            resources.ApplyResources(this.cmboCustomItems, "cmboCustomItems");
            this.cmboCustomItems.Name = "cmboCustomItems";
            this.cmboCustomItems.SelectedValueChanged += new System.EventHandler(this.CustomItemFilterChanged);
            // 
            // lblCustomProcessTask
            // 
            resources.ApplyResources(this.lblCustomProcessTask, "lblCustomProcessTask");
            this.lblCustomProcessTask.Name = "lblCustomProcessTask";
            // 
            // iGrid1
            // 
            resources.ApplyResources(this.iGrid1, "iGrid1");
            this.iGrid1.Name = "iGrid1";
            // 
            // menuCustomItems
            // 
            this.menuCustomItems.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.completeCustomTaskToolStripMenuItem,
            this.dismissCustomTaskToolStripMenuItem,
            this.editItemToolStripMenuItem,
            this.viewItemToolStripMenuItem,
            this.viewQuoteCustomItemToolStripMenuItem});
            this.menuCustomItems.Name = "contextMenuStrip1";
            resources.ApplyResources(this.menuCustomItems, "menuCustomItems");
            // 
            // completeCustomTaskToolStripMenuItem
            // 
            this.completeCustomTaskToolStripMenuItem.Name = "completeCustomTaskToolStripMenuItem";
            resources.ApplyResources(this.completeCustomTaskToolStripMenuItem, "completeCustomTaskToolStripMenuItem");
            this.completeCustomTaskToolStripMenuItem.Click += new System.EventHandler(this.btnCompleteTaskCustomItem_Click);
            // 
            // dismissCustomTaskToolStripMenuItem
            // 
            this.dismissCustomTaskToolStripMenuItem.Name = "dismissCustomTaskToolStripMenuItem";
            resources.ApplyResources(this.dismissCustomTaskToolStripMenuItem, "dismissCustomTaskToolStripMenuItem");
            this.dismissCustomTaskToolStripMenuItem.Click += new System.EventHandler(this.btnDismissTaskCustomItem_Click);
            // 
            // editItemToolStripMenuItem
            // 
            this.editItemToolStripMenuItem.Name = "editItemToolStripMenuItem";
            resources.ApplyResources(this.editItemToolStripMenuItem, "editItemToolStripMenuItem");
            this.editItemToolStripMenuItem.Click += new System.EventHandler(this.btnEditItem_Click);
            // 
            // viewItemToolStripMenuItem
            // 
            this.viewItemToolStripMenuItem.Name = "viewItemToolStripMenuItem";
            resources.ApplyResources(this.viewItemToolStripMenuItem, "viewItemToolStripMenuItem");
            this.viewItemToolStripMenuItem.Click += new System.EventHandler(this.btnViewItem_Click);
            // 
            // viewQuoteCustomItemToolStripMenuItem
            // 
            this.viewQuoteCustomItemToolStripMenuItem.Name = "viewQuoteCustomItemToolStripMenuItem";
            resources.ApplyResources(this.viewQuoteCustomItemToolStripMenuItem, "viewQuoteCustomItemToolStripMenuItem");
            this.viewQuoteCustomItemToolStripMenuItem.Click += new System.EventHandler(this.btnViewQuoteDiagram_Click);
            // 
            // pnlFilters
            // 
            this.pnlFilters.Controls.Add(this.pnlTerritoryFilter);
            this.pnlFilters.Controls.Add(this.pnlBrandFilter);
            resources.ApplyResources(this.pnlFilters, "pnlFilters");
            this.pnlFilters.Name = "pnlFilters";
            // 
            // pnlTerritoryFilter
            // 
            this.pnlTerritoryFilter.Controls.Add(this.cklTerritoryFilter);
            this.pnlTerritoryFilter.Controls.Add(this.lblTerritoryFilter);
            resources.ApplyResources(this.pnlTerritoryFilter, "pnlTerritoryFilter");
            this.pnlTerritoryFilter.Name = "pnlTerritoryFilter";
            // 
            // cklTerritoryFilter
            // 
            this.cklTerritoryFilter.CheckOnClick = true;
            this.cklTerritoryFilter.FormattingEnabled = true;
            resources.ApplyResources(this.cklTerritoryFilter, "cklTerritoryFilter");
            this.cklTerritoryFilter.Name = "cklTerritoryFilter";
            this.cklTerritoryFilter.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.FilterCheckList_ItemCheck);
            // 
            // lblTerritoryFilter
            // 
            resources.ApplyResources(this.lblTerritoryFilter, "lblTerritoryFilter");
            this.lblTerritoryFilter.Name = "lblTerritoryFilter";
            // 
            // pnlBrandFilter
            // 
            this.pnlBrandFilter.Controls.Add(this.cklBrandFilter);
            this.pnlBrandFilter.Controls.Add(this.lblBrandFilter);
            resources.ApplyResources(this.pnlBrandFilter, "pnlBrandFilter");
            this.pnlBrandFilter.Name = "pnlBrandFilter";
            // 
            // cklBrandFilter
            // 
            this.cklBrandFilter.CheckOnClick = true;
            this.cklBrandFilter.FormattingEnabled = true;
            resources.ApplyResources(this.cklBrandFilter, "cklBrandFilter");
            this.cklBrandFilter.Name = "cklBrandFilter";
            this.cklBrandFilter.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.FilterCheckList_ItemCheck);
            // 
            // lblBrandFilter
            // 
            resources.ApplyResources(this.lblBrandFilter, "lblBrandFilter");
            this.lblBrandFilter.Name = "lblBrandFilter";
            // 
            // CustomItemsControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.iGridCustomItems);
            this.Controls.Add(this.toolStripCustomItems);
            this.Controls.Add(this.pnlCustomProcessSelect);
            this.Controls.Add(this.pnlFilters);
            this.Name = "CustomItemsControl";
            ((System.ComponentModel.ISupportInitialize)(this.iGridCustomItems)).EndInit();
            this.toolStripCustomItems.ResumeLayout(false);
            this.toolStripCustomItems.PerformLayout();
            this.pnlCustomProcessSelect.ResumeLayout(false);
            this.pnlCustomProcessSelect.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGrid1)).EndInit();
            this.menuCustomItems.ResumeLayout(false);
            this.pnlFilters.ResumeLayout(false);
            this.pnlTerritoryFilter.ResumeLayout(false);
            this.pnlTerritoryFilter.PerformLayout();
            this.pnlBrandFilter.ResumeLayout(false);
            this.pnlBrandFilter.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        /// <summary>
        /// Container created in InitializeComponent; the context menu is added to it there, and
        /// Dispose releases it.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol0CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol0ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol1CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol1ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol2CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol2ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridTasksCol3CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridTasksCol3ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1DefaultCellStyle2;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGrid1DefaultColHdrStyle2;
        private TenTec.Windows.iGridLib.iGCellStyle iGrid1RowTextColCellStyle2;
        private System.Windows.Forms.ToolStrip toolStripCustomItems;
        private System.Windows.Forms.ToolStripButton btnCompleteTaskCustItem;
        private System.Windows.Forms.ToolStripButton btnViewItem;
        private TenTec.Windows.iGridLib.iGrid iGrid1;
        private System.Windows.Forms.Panel pnlCustomProcessSelect;
        /// <summary>
        /// Drop-down-list combo of WorkflowTask items. Its SelectedValueChanged is wired to
        /// CustomItemFilterChanged, so every user selection rebuilds the grid.
        /// </summary>
        private System.Windows.Forms.ComboBox cmboCustomItems;
        private System.Windows.Forms.Label lblCustomProcessTask;
        private System.Windows.Forms.ToolStripButton btnEditItem;
        /// <summary>
        /// The grid is ReadOnly and in RowMode. Its QuoteNumber, DueDate, SubmissionDate and
        /// OriginalSubmissionDate columns sort by AuxValue, which DisplayCustomTasks fills with
        /// numbers and dates.
        /// </summary>
        private TenTec.Windows.iGridLib.iGrid iGridCustomItems;
        /// <summary>
        /// The menu's items call the same handlers as the toolbar buttons, plus the quote diagram
        /// item; iGridCustomItems_MouseClick decides which items are visible.
        /// </summary>
        private System.Windows.Forms.ContextMenuStrip menuCustomItems;
        private System.Windows.Forms.ToolStripMenuItem completeCustomTaskToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem viewItemToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem viewQuoteCustomItemToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem editItemToolStripMenuItem;
        private System.Windows.Forms.ToolStripButton btnDismissTaskCustItem;
        private System.Windows.Forms.ToolStripMenuItem dismissCustomTaskToolStripMenuItem;
        private System.Windows.Forms.Panel pnlFilters;
        private System.Windows.Forms.Panel pnlBrandFilter;
        private System.Windows.Forms.Panel pnlTerritoryFilter;
        /// <summary>
        /// Checks on click, and shares FilterCheckList_ItemCheck with the brand list. Index 0 is
        /// always the All entry added in InitializeFilters.
        /// </summary>
        private System.Windows.Forms.CheckedListBox cklTerritoryFilter;
        private System.Windows.Forms.Label lblTerritoryFilter;
        /// <summary>
        /// Set up like the territory list: CheckOnClick is on, and its ItemCheck goes to the same
        /// shared handler.
        /// </summary>
        private System.Windows.Forms.CheckedListBox cklBrandFilter;
        private System.Windows.Forms.Label lblBrandFilter;
        private TenTec.Windows.iGridLib.iGCellStyle iGridCustomItemsCol4CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridCustomItemsCol4ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridCustomItemsCol5CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridCustomItemsCol5ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridCustomItemsCol6CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridCustomItemsCol6ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridCustomItemsCol7CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridCustomItemsCol7ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridCustomItemsCol8CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridCustomItemsCol8ColHdrStyle;
        private TenTec.Windows.iGridLib.iGCellStyle iGridCustomItemsCol9CellStyle;
        private TenTec.Windows.iGridLib.iGColHdrStyle iGridCustomItemsCol9ColHdrStyle;
    }
}
