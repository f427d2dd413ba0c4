/*
 * Hosts four tracking views (sales order, line item, work order, shipment) in a lower panel and a
 * breadcrumb status strip in an upper panel, with at most one view visible at a time. A host calls
 * Initialize once to supply the data access and application objects, then DoSearch to look up
 * typed text. Drill events from the child views come back through OnDrillUpDown, and clicks on
 * breadcrumb labels go to the same ID-based search methods. Each search hides every view, fetches
 * through the shared data access object, hands the result to one view and rewrites the breadcrumb.
 * Unlocking line items rolls their production status back, then raises OnRefresh so the host can
 * reload.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.GeneralUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.TrackingShared;

namespace WeltaRia.Tracking
{
    public partial class TrackingDisplayControl : UserControl
    {

        #region private variables
        /// <summary>
        /// Supplies security checks, configuration and user identity; it is set only in Initialize,
        /// so every search and handler needs Initialize to have run first.
        /// </summary>
        clsApplicationObject m_clsAppObject = null;
        /// <summary>
        /// Text of the last shipment search that parsed to a nonzero number; the shipment
        /// breadcrumb click reruns the search with it.
        /// </summary>
        private string m_sShipmentNum = "";
        /// <summary>
        /// Set by DoSearch and true only for option 3. Every search passes it as the shipment flag
        /// to StatusStripVisibility, so after a shipment search, drilling into other records keeps
        /// the SHP# label at the head of the trail.
        /// </summary>
        private bool m_bShipmentSearch = false;
        private TrackingDataAccess m_oDataAccess = null;
        #endregion

        #region constructors
        public TrackingDisplayControl()
        {
            // Builds only the designer controls; the data access object stays null until
            // Initialize.
            InitializeComponent();
        }
        #endregion

        #region event definitions
        /// <summary>
        /// Raised only after a confirmed line item unlock has finished all its rollbacks.
        /// </summary>
        public event EventHandler OnRefresh;
        #endregion

        #region public methods
        /// <summary>
        /// Always targets the sales order view, whichever view is currently visible.
        /// </summary>
        public void SelectHighlightedItemonListView(Guid LineItemID)
        {
            this.trackingDisplaySalesOrderControl1.SelectHighlightedItemonListView(LineItemID);
        }
        /// <summary>
        /// Security rights and configuration are read once here and passed to each child view, so a
        /// later change of rights is not seen until Initialize runs again.
        /// </summary>
        public void Initialize(TrackingDataAccess da, clsApplicationObject appObject)
        {
            m_clsAppObject = appObject;
            m_oDataAccess = da;
            this.statusStripView.Visible = false;

            // Each call adds another set of handlers and Dispose removes one set, so call
            // Initialize once per control.
            InitializeCustomEvents();
            ChangeControlView(DisplayOptions.None);

            bool bMPUnLockLI = m_clsAppObject.User.ValidateSecurity("MPUnLockLI");
            bool bManufacturingDetailsDisplayCosting = m_clsAppObject.User.ValidateSecurity("ManufacturingDetailsDisplayCosting");
            bool bMPEditWO = m_clsAppObject.User.ValidateSecurity("MPEditWO");
            // Both conditions are needed: the configuration switch and the named right.
            bool bActive = m_clsAppObject.AppConfig.EnableRetentionAndHeldItems && m_clsAppObject.User.ValidateSecurity("MPForceRetentionBillable");
            this.trackingDisplaySalesOrderControl1.Initialize(m_oDataAccess, bMPUnLockLI, m_clsAppObject.AppConfig.AlternateRowColor, m_clsAppObject.AppConfig.DisplayBackorderQuantityInTracking, bActive, m_clsAppObject.AppConfig.ShowAggregateQuoteStatuses, bMPEditWO, false);
            this.trackingDisplayLineItemControl1.Initialize(m_oDataAccess, false, m_clsAppObject.AppConfig.AlternateRowColor, m_clsAppObject.AppConfig.ResolutionHeight, m_clsAppObject.AppConfig.ResolutionWidth, false, m_clsAppObject.User.ValidateSecurity("MPAllowConfirmingOrders"), m_clsAppObject.AppConfig.ConfirmationProcess, m_clsAppObject.AppConfig.CapacityCompareType, false, bMPEditWO,0);
            bool bReturnsTabEnabled = m_clsAppObject.User.ValidateSecurity("ReturnTabInTracking");
            this.trackingDisplayWorkOrderControl1.Initialize(m_clsAppObject, m_oDataAccess, false, m_clsAppObject.AppConfig.AlternateRowColor, m_clsAppObject.AppConfig.ResolutionHeight, m_clsAppObject.AppConfig.ResolutionWidth, m_clsAppObject.AppConfig.SQLServerConnectionString, bManufacturingDetailsDisplayCosting, false, bReturnsTabEnabled, m_clsAppObject.User.ValidateSecurity("MPAllowConfirmingOrders"), m_clsAppObject.AppConfig.ConfirmationProcess, m_clsAppObject.AppConfig.CapacityCompareType, m_clsAppObject.AppConfig.UseWorkCalendar, m_clsAppObject.User.ValidateSecurity("MPAllowBOMEditing"), m_clsAppObject.User.ValidateSecurity("MPReceiveReturns"), m_clsAppObject.User.ValidateSecurity("MPAffirmReturns"), m_clsAppObject.User.ValidateSecurity("MPUnAffirmReturns"), m_clsAppObject.User.ValidateSecurity("MPAdjustReturnsPricing"), m_clsAppObject.User.ValidateSecurity("MPTrackSchedulePaperwork"), m_clsAppObject.AppConfig.DealerSystem, m_clsAppObject.AppConfig.TerminalServerDatabaseDirectory,false, m_clsAppObject.AppConfig.ShowAssemblyDescription, false, bMPEditWO, 0, false);
            this.trackingDisplayShipmentControl1.Initialize(m_oDataAccess, m_clsAppObject.AppConfig.AlternateRowColor);
        }
        #endregion

        #region private methods
        /// <summary>
        /// Routes every drill event from the four views into OnDrillUpDown. The sales order view
        /// drills only down and also raises unlock and attribute requests, the line item view
        /// drills both ways, the work order view only up, and the shipment view only down. Dispose
        /// removes exactly this set, so keep the two lists in step.
        /// </summary>
        private void InitializeCustomEvents()
        {
            this.trackingDisplaySalesOrderControl1.DrillDown += new DrillUpDownEvent(this.OnDrillUpDown);
            this.trackingDisplaySalesOrderControl1.UnlockLI += new UnlockLineItemEvent(trackingDisplaySalesOrderControl1_UnlockLI);
            this.trackingDisplaySalesOrderControl1.LaunchAttributes += new LaunchAttributesFormEvent(trackingDisplaySalesOrderControl1_LaunchAttributes);


            this.trackingDisplayLineItemControl1.DrillUp += new DrillUpDownEvent(this.OnDrillUpDown);
            this.trackingDisplayLineItemControl1.DrillDown += new DrillUpDownEvent(this.OnDrillUpDown);

            this.trackingDisplayWorkOrderControl1.DrillUp += new DrillUpDownEvent(this.OnDrillUpDown);

            this.trackingDisplayShipmentControl1.DrillDown += new DrillUpDownEvent(this.OnDrillUpDown);
        }

        /// <summary>
        /// Builds an in-memory quotation with one line item master per advanced-configurator item,
        /// each holding that single line item and its unit configuration XML, then shows the
        /// attribute display modally. Items of other configurator types are skipped; if none
        /// qualify, the dialog still opens with an empty quotation.
        /// </summary>
        void trackingDisplaySalesOrderControl1_LaunchAttributes(List<LineItem> lineItems)
        {
            clsQuotation oQuote = new clsQuotation();
            foreach (LineItem li in lineItems)
            {
                if (li.ConfiguratorType == ConfiguratorTypes.AdvancedConfigurator)
                {
                    clsLineItem oLineItem = new clsLineItem();

                    oLineItem.Description = li.Description;
                    oLineItem.Number = li.LineNumber;
                    oLineItem.LineItemID = li.LineItemID;

                    clsLineItemMaster oLIMaster = new clsLineItemMaster();
                    oQuote.LineItemMasters.Add(oLIMaster);
                    oLIMaster.Number = li.LineItemMasterNumber;
                    oLIMaster.Description = li.LineItemMasterName;
                    oLIMaster.LineItems.Add(oLineItem);
                    oLIMaster.LineItemMasterID = li.LineItemMasterID;
                    oLIMaster.ConfiguratorID = li.ConfiguratorID;

                    // One data access round trip per qualifying line item.
                    string sUnitConfig = this.m_oDataAccess.GetLineItemUnitConfigurationXML(li.LineItemID);
                    oLIMaster.UnitConfiguration = sUnitConfig;
                }
            }

            // Needs the control to sit on a form, because ParentForm supplies the dialog icon.
            using (FormAttributeDisplay fAttDisplay = new FormAttributeDisplay(this.ParentForm.Icon, oQuote, this.m_clsAppObject, true, m_clsAppObject.AppConfig.ShowNonVisibleAnswersInAttributeDisplay, null, null, null, false, true, false))
            {
                // ShowDialog blocks until the user closes the dialog; the using block then
                // disposes it.
                fAttDisplay.ShowDialog(this);
                fAttDisplay.Close();
            }

        }
        void trackingDisplaySalesOrderControl1_UnlockLI(List<LineItem> lineitems)
        {

            if (LineItemUnlockAllowed(lineitems))
            {
                foreach (LineItem li in lineitems)
                {
                    string sLineItemReference = li.LineItemMasterNumber.ToString() + "-" + li.LineNumber.ToString();
                    string sSalesOrderReference = li.SalesOrderNumber;
                    m_oDataAccess.RollbackLineItemProductionStatus(li.LineItemID, ProductionStatus.MATERIALSPLANNING, sLineItemReference, sSalesOrderReference, m_clsAppObject.User.UserName, m_clsAppObject.User.MachineID);
                }
          
                // Calls the private two-argument overload below, not Control.Refresh, and raises
                // OnRefresh once after all items are done.
                Refresh(this, new EventArgs());
            }
        }

        /// <summary>
        /// Fetches one assembly status dataset per line item, in list order, so the dialog can pair
        /// each item with its statuses. Returns true only when the status tree dialog closes with
        /// OK. An exception inside the try yields false. A failure in the fetch loop is outside the
        /// try and reaches the caller.
        /// </summary>
        private bool LineItemUnlockAllowed(List<LineItem> lineitems)
        {
            bool condition = false;
            List<DataSet> assemblyStatuses = new List<DataSet>();
            foreach (LineItem li in lineitems)
            {
                assemblyStatuses.Add(m_oDataAccess.GetLineItemAssemblyStatus(li));
            }

            try
            {
                bool bAssmebliesAhead = true;
                DialogResult result = DialogResult.OK;
                foreach (DataSet ds in assemblyStatuses)
                {
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        int nStatus = -1;
                        // The Status column is read as a byte; any other type or DBNull throws,
                        // which the catch turns into a false result.
                        nStatus = Convert.ToInt32((byte)dr["Status"]);
                        if (nStatus != (int)ProductionStatus.SCHEDULED && nStatus != (int)ProductionStatus.MATERIALSPLANNING)
                        {
                            bAssmebliesAhead = true;
                            break;
                        }
                    }
                }
                    if (bAssmebliesAhead)
                    {
                      // The dialog receives the line items, their matching datasets and the parent
                      // form's icon.
                      TrackingLineItemAssemblyStatusTree tgShipmentStatus = new TrackingLineItemAssemblyStatusTree(lineitems, assemblyStatuses, this.ParentForm.Icon);
                    tgShipmentStatus.ShowDialog(this);
                    // The result is read after ShowDialog returns and before the dialog is closed
                    // and disposed.
                    result = tgShipmentStatus.DialogResult;
                    tgShipmentStatus.Close();
                    tgShipmentStatus.Dispose();
                    }
                    condition = (result == DialogResult.OK);
                  
            }
            catch
            {
                Console.WriteLine("error");
            }
            return condition;

        }

        /// <summary>
        /// Hides all four views first, so at most one is ever visible; the breadcrumb click
        /// handlers rely on this to tell which record is current. None also hides the whole status
        /// strip. ORDERMANAGEDWORKORDER and Assembly leave every view hidden but do not touch the
        /// strip. The other cases leave the strip to the caller.
        /// </summary>
        public void ChangeControlView(DisplayOptions display)
        {
            this.trackingDisplaySalesOrderControl1.Visible = false;
            this.trackingDisplayLineItemControl1.Visible = false;
            this.trackingDisplayWorkOrderControl1.Visible = false;
            this.trackingDisplayShipmentControl1.Visible = false;
            switch (display)
            {
                case DisplayOptions.None:
                    this.StatusStripVisibility(false, false, false, false, false, false, false);
                    break;
                case DisplayOptions.SalesOrder:
                    this.trackingDisplaySalesOrderControl1.Visible = true;
                    break;
                case DisplayOptions.LineItem:
                    this.trackingDisplayLineItemControl1.Visible = true;
                    break;
                case DisplayOptions.WorkOrder:
                    this.trackingDisplayWorkOrderControl1.Visible = true;
                    break;
                case DisplayOptions.ORDERMANAGEDWORKORDER:
                    break;
                case DisplayOptions.Assembly:
                    break;
                case DisplayOptions.Shipment:
                    this.trackingDisplayShipmentControl1.Visible = true;
                    break;
            }
        }
        /// <summary>
        /// Option 0 searches a sales order number and 1 a work order or line item number. Option 2
        /// only clears the shipment flag and leaves the current view. Option 3 searches a shipment
        /// number. Any other value changes nothing but the cursor.
        /// </summary>
        public void DoSearch(int searchOption, string searchString)
        {
            //give them a visual
            this.Cursor = Cursors.WaitCursor;
            switch (searchOption)
            {
                case 0: //SalesOrderID
                    this.m_bShipmentSearch = false;
            
                    this.SearchForSalesOrderNumBased(searchString);
                    break;
                case 1:  //WorkOrderNum
                    this.m_bShipmentSearch = false;
                    this.SearchForWorkOrderNumBased(searchString);
                    break;
                case 2:
                    this.m_bShipmentSearch = false;
                    break;
                case 3:
                    this.m_bShipmentSearch = true;
                    SearchForShipmentNumBased(searchString);
                    break;
            }
            //give them their cursor back
            this.Cursor = Cursors.Default;
        }

        /// <summary>
        /// The view is shown before the lookup and always receives the result, found or not; `is
        /// SalesOrder` is false for null. On a miss, the strip stays up with a non-link "SO# text
        /// NOT FOUND" label, and the view is hidden again.
        /// </summary>
        private void SearchForSalesOrderNumBased(string searchString)
        {
            this.ChangeControlView(DisplayOptions.SalesOrder);
            SalesOrder m_refSalesOrder = m_oDataAccess.GetSalesOrderNumBased(searchString);  //this will return back with a populated SalesOrderID

            this.trackingDisplaySalesOrderControl1.DisplaySalesOrder(m_refSalesOrder);
            if (m_refSalesOrder is SalesOrder)
            {
                this.toolStripStatusLabelSO.Text = "SO# " + m_refSalesOrder.SalesOrderNumber;
                this.StatusStripVisibility(true, this.m_bShipmentSearch, true, false, false, false, false);
                this.toolStripStatusLabelSO.IsLink = true;

            }
            else
            {
                this.toolStripStatusLabelSO.Text = "SO# " + searchString + " NOT FOUND";
                this.StatusStripVisibility(true, this.m_bShipmentSearch, true, false, false, false, false);
                this.toolStripStatusLabelSO.IsLink = false;
                this.ChangeControlView(DisplayOptions.None);
            }
        }

        /// <summary>
        /// Labels change only while the strip is shown; hiding it leaves their last state. Each
        /// separator follows its right-hand label, except the shipment arrow, which needs both SHP
        /// and SO. For example, a shipment search passes (true, true, false, ...) and shows SHP#
        /// alone; a work order reached after it shows SHP &gt; SO &gt; LI &gt; WO.
        /// </summary>
        private void StatusStripVisibility(bool statusStrip, bool shipment, bool salesOrder, bool lineItem, bool workOrder, bool assembly, bool assemblySequence)
        {
            this.statusStripView.Visible = statusStrip;
            if (statusStrip)
            {
                this.toolStripStatusLabelShp.Visible = shipment;
                this.toolStripStatusLabelShpSeparator.Visible = shipment && salesOrder;
                this.toolStripStatusLabelSO.Visible = salesOrder;
                this.toolStripStatusLabelSOLISeparator.Visible = lineItem;
                this.toolStripStatusLabelLI.Visible = lineItem;
                this.toolStripStatusLabelLIWOSeparator.Visible = workOrder;
                this.toolStripStatusLabelWO.Visible = workOrder;
            }
        }

        /// <summary>
        /// Reached from drill events and the SO label. On a miss it falls to None, which hides the
        /// strip, and shows no NOT FOUND text.
        /// </summary>
        private void SearchForSalesOrderIDBased(Guid quoteID)
        {
            this.ChangeControlView(DisplayOptions.SalesOrder);
            SalesOrder m_refSalesOrder = m_oDataAccess.GetSalesOrderIDBased(quoteID);  //this will return back with a populated SalesOrderID
            this.trackingDisplaySalesOrderControl1.DisplaySalesOrder(m_refSalesOrder);
            if (m_refSalesOrder is SalesOrder)
            {

                this.toolStripStatusLabelSO.Text = "SO# " + m_refSalesOrder.SalesOrderNumber;
                this.StatusStripVisibility(true, this.m_bShipmentSearch, true, false, false, false, false);
                this.toolStripStatusLabelSO.IsLink = true;
            }
            else
                this.ChangeControlView(DisplayOptions.None);
        }
        /// <summary>
        /// The LI label text comes from the line item's own ToString.
        /// </summary>
        private void SearchForLineItemIDBased(Guid lineItemID)
        {
            this.ChangeControlView(DisplayOptions.LineItem);
            LineItem refLineItem = m_oDataAccess.GetLineItemIDBased(lineItemID);
            this.trackingDisplayLineItemControl1.DisplayLineItem(refLineItem);
            if (refLineItem is LineItem)
            {
                this.toolStripStatusLabelSO.Text = "SO# " + refLineItem.SalesOrderNumber;
                this.toolStripStatusLabelLI.Text = "LI " + refLineItem.ToString();
                this.StatusStripVisibility(true, this.m_bShipmentSearch, true, true, false, false, false);
                this.toolStripStatusLabelSO.IsLink = true;
                this.toolStripStatusLabelLI.IsLink = true;
            }
            else
                this.ChangeControlView(DisplayOptions.None);
        }
        /// <summary>
        /// Text containing a space, even a leading one, is taken as a full work order number.
        /// Otherwise it is trimmed, " 1of" is appended and it is looked up as a line item, so
        /// "1234" becomes "1234 1of". Both miss branches write a "WO# ... NOT FOUND" label; in the
        /// line item branch it shows the suffixed text.
        /// </summary>
        private void SearchForWorkOrderNumBased(string searchString)
        {
            if (searchString.IndexOf(" ") >= 0)
            {
                this.ChangeControlView(DisplayOptions.WorkOrder);
                WorkOrder workOrder = m_oDataAccess.GetWorkOrderNumBased(searchString);  //this will return back with a populated WorkOrderID
                this.trackingDisplayWorkOrderControl1.DisplayWorkOrder(workOrder);
                if (workOrder is WorkOrder)
                {
                    this.toolStripStatusLabelSO.Text = "SO# " + workOrder.SalesOrderNumber;
                    this.toolStripStatusLabelLI.Text = "LI " + workOrder.LineItemNumber;
                    this.toolStripStatusLabelWO.Text = "WO# " + workOrder.WorkOrderNumber;
                    this.StatusStripVisibility(true, this.m_bShipmentSearch, true, true, true, false, false);
                    this.toolStripStatusLabelSO.IsLink = true;
                    this.toolStripStatusLabelLI.IsLink = true;
                    this.toolStripStatusLabelWO.IsLink = true;
                }
                else
                {
                    this.toolStripStatusLabelSO.Text = "WO# " + searchString + " NOT FOUND";
                    this.StatusStripVisibility(true, this.m_bShipmentSearch, true, false, false, false, false);
                    this.toolStripStatusLabelSO.IsLink = false;
                    this.ChangeControlView(DisplayOptions.None);
                }

            }
            else
            {

                //we will assume they entered a line item number without the 1of at the end..
                searchString = searchString.Trim() + " 1of";
                this.ChangeControlView(DisplayOptions.LineItem);
                LineItem refLineItem = m_oDataAccess.GetLineItemNumBased(searchString);
                this.trackingDisplayLineItemControl1.DisplayLineItem(refLineItem);
                if (refLineItem is LineItem)
                {
                    this.toolStripStatusLabelSO.Text = "SO# " + refLineItem.SalesOrderNumber;
                    this.toolStripStatusLabelLI.Text = "LI " + refLineItem.ToString();
                    this.StatusStripVisibility(true, this.m_bShipmentSearch, true, true, false, false, false);
                    this.toolStripStatusLabelSO.IsLink = true;
                    this.toolStripStatusLabelLI.IsLink = true;
                }
                else
                {
                    this.toolStripStatusLabelSO.Text = "WO# " + searchString + " NOT FOUND";
                    this.StatusStripVisibility(true, this.m_bShipmentSearch, true, false, false, false, false);
                    this.toolStripStatusLabelSO.IsLink = false;
                    this.ChangeControlView(DisplayOptions.None);
                }
            }
        }
        /// <summary>
        /// Reached from drill events and the WO label; the label passes 0 when the work order view
        /// is hidden.
        /// </summary>
        private void SearchForWorkOrderIDBased(int workOrderID)
        {
            this.ChangeControlView(DisplayOptions.WorkOrder);
            WorkOrder workOrder = m_oDataAccess.GetWorkOrderIDBased(workOrderID);  //this will return back with a populated WorkOrderID
            this.trackingDisplayWorkOrderControl1.DisplayWorkOrder(workOrder);
            if (workOrder is WorkOrder)
            {
                this.toolStripStatusLabelSO.Text = "SO# " + workOrder.SalesOrderNumber;
                this.toolStripStatusLabelLI.Text = "LI " + workOrder.LineItemNumber;
                this.toolStripStatusLabelWO.Text = "WO# " + workOrder.WorkOrderNumber;
                this.StatusStripVisibility(true, this.m_bShipmentSearch, true, true, true, false, false);
                this.toolStripStatusLabelSO.IsLink = true;
                this.toolStripStatusLabelLI.IsLink = true;
                this.toolStripStatusLabelWO.IsLink = true;
            }
            else
                this.ChangeControlView(DisplayOptions.None);
        }
        /// <summary>
        /// Non-numeric, empty, null, overflowing or "0" input parses to 0 and clears the display
        /// without storing the text. Unlike the other searches, the lookup result is not checked:
        /// it goes straight to the view, and the label echoes the typed text. Only the SHP# label
        /// is shown.
        /// </summary>
        private void SearchForShipmentNumBased(string searchString)
        {
            int result = 0;
            int.TryParse(searchString, out result);
            if (result != 0)
            {
                ZALDETIA.CommonLibrary.Scheduling.Shipment LoadedShipment = m_oDataAccess.GetShipmentByShipmentNumber(result);
              
                this.ChangeControlView(DisplayOptions.Shipment);

                this.trackingDisplayShipmentControl1.DisplayShipment(LoadedShipment);
                this.m_sShipmentNum = searchString;
                this.toolStripStatusLabelShp.Text = "SHP# " + searchString;
                this.StatusStripVisibility(true, this.m_bShipmentSearch, false, false, false, false, false);
            }
            else
                this.ChangeControlView(DisplayOptions.None);
        }

        /// <summary>
        /// Does nothing when no one has subscribed.
        /// </summary>
        private void Refresh(object sender, EventArgs e)
        {
            // Raise the event.
            if (this.OnRefresh != null)
                this.OnRefresh(sender, e);
        }

        /// <summary>
        /// The meaning of searchID depends on the target: Guid text for SalesOrder and LineItem,
        /// integer text for WorkOrder. Malformed text throws from the Guid constructor or
        /// Convert.ToInt32. Shipment and None take the default and clear the view. Drill searches
        /// leave the shipment flag as it was.
        /// </summary>
        private void OnDrillUpDown(DisplayOptions display, string searchID)
        {
            this.Cursor = Cursors.WaitCursor;
            switch (display)
            {
                case DisplayOptions.SalesOrder:
                    this.SearchForSalesOrderIDBased(new Guid(searchID));
                    break;
                case DisplayOptions.LineItem:
                    this.SearchForLineItemIDBased(new Guid(searchID));
                    break;
                case DisplayOptions.WorkOrder:
                    this.SearchForWorkOrderIDBased(Convert.ToInt32(searchID));
                    break;
                case DisplayOptions.ORDERMANAGEDWORKORDER:
                    break;
                case DisplayOptions.Assembly:
                    break;
                default:
                    this.ChangeControlView(DisplayOptions.None);
                    break;
            }
            this.Cursor = Cursors.Default;
        }

        #region toolstrip event handling
        /// <summary>
        /// Takes the quote ID from the first visible view, checked in this order. If no view is
        /// visible, Guid.Empty goes to the lookup.
        /// </summary>
        private void toolStripStatusLabelSO_Click(object sender, EventArgs e)
        {
            Guid quoteID = Guid.Empty;
            if (this.trackingDisplaySalesOrderControl1.Visible)
            {
                quoteID = this.trackingDisplaySalesOrderControl1.GetQuoteID();

            }
            else if (this.trackingDisplayLineItemControl1.Visible)
            {
                quoteID = this.trackingDisplayLineItemControl1.GetQuoteID();

            }
            else if (this.trackingDisplayWorkOrderControl1.Visible)
            {
                quoteID = this.trackingDisplayWorkOrderControl1.GetQuoteID();

            }
            else if (this.trackingDisplayShipmentControl1.Visible)
            {
                quoteID = this.trackingDisplayShipmentControl1.GetQuoteID();
            }
            this.SearchForSalesOrderIDBased(quoteID);
        }

        /// <summary>
        /// Only the line item and work order views can supply an ID; otherwise Guid.Empty is
        /// searched.
        /// </summary>
        private void toolStripStatusLabelLI_Click(object sender, EventArgs e)
        {
            Guid lineItemID = Guid.Empty;
            if (this.trackingDisplayLineItemControl1.Visible)
            {
                lineItemID = this.trackingDisplayLineItemControl1.GetLineItemID();

            }
            else if (this.trackingDisplayWorkOrderControl1.Visible)
            {
                lineItemID = this.trackingDisplayWorkOrderControl1.GetLineItemID();
            }
            this.SearchForLineItemIDBased(lineItemID);
        }

        /// <summary>
        /// Stays 0 unless the work order view is visible.
        /// </summary>
        private void toolStripStatusLabelWO_Click(object sender, EventArgs e)
        {
            int workOrder = 0;
            if (this.trackingDisplayWorkOrderControl1.Visible)
            {
                workOrder = this.trackingDisplayWorkOrderControl1.GetWorkOrderID();
            }
            this.SearchForWorkOrderIDBased(workOrder);
        }
        /// <summary>
        /// An empty stored number parses to 0, so the click just clears the display.
        /// </summary>
        private void toolStripStatusLabelShp_Click(object sender, EventArgs e)
        {
            this.SearchForShipmentNumBased(this.m_sShipmentNum);
        }
        #endregion
        #endregion

        #region clean up any resources being used
        /// <summary>
        /// Each -= with a new delegate for the same method and target removes one matching
        /// subscription made in InitializeCustomEvents.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            this.trackingDisplaySalesOrderControl1.DrillDown -= new DrillUpDownEvent(this.OnDrillUpDown);
            this.trackingDisplaySalesOrderControl1.UnlockLI -= new UnlockLineItemEvent(trackingDisplaySalesOrderControl1_UnlockLI);
            this.trackingDisplaySalesOrderControl1.LaunchAttributes -= new LaunchAttributesFormEvent(trackingDisplaySalesOrderControl1_LaunchAttributes);


            this.trackingDisplayLineItemControl1.DrillUp -= new DrillUpDownEvent(this.OnDrillUpDown);
            this.trackingDisplayLineItemControl1.DrillDown -= new DrillUpDownEvent(this.OnDrillUpDown);

            this.trackingDisplayWorkOrderControl1.DrillUp -= new DrillUpDownEvent(this.OnDrillUpDown);
           
            this.trackingDisplayShipmentControl1.DrillDown -= new DrillUpDownEvent(this.OnDrillUpDown);

            base.Dispose(disposing);
        }
        #endregion
        #region Component Designer generated code

        #region windows forms designer variables

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panel_upper;
        private System.Windows.Forms.StatusStrip statusStripView;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelSO;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelSOLISeparator;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelLI;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelLIWOSeparator;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabelWO;
        private Panel panel_lower;
        private TrackingDisplaySalesOrderControl trackingDisplaySalesOrderControl1;
        private TrackingDisplayLineItemControl trackingDisplayLineItemControl1;
        private TrackingDisplayWorkOrderControl trackingDisplayWorkOrderControl1;
        private ToolStripStatusLabel toolStripStatusLabelShp;
        private ToolStripStatusLabel toolStripStatusLabelShpSeparator;
        private TrackingDisplayShipmentControl trackingDisplayShipmentControl1;

        #endregion

        /// <summary>
        /// The upper panel holds the status strip, and the lower panel stacks the four views, which
        /// are shown and hidden rather than swapped. Label order runs SHP, arrow, SO, arrow, LI,
        /// arrow, WO, matching StatusStripVisibility. Sizes and positions come from the resource
        /// file through ApplyResources. The label Click handlers are wired here, so Dispose does
        /// not remove them.
        /// </summary>
        private void InitializeComponent()
        {

            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrackingDisplayControl));
            this.panel_upper = new System.Windows.Forms.Panel();
            this.statusStripView = new System.Windows.Forms.StatusStrip();
            this.toolStripStatusLabelShp = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelShpSeparator = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelSO = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelSOLISeparator = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelLI = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelLIWOSeparator = new System.Windows.Forms.ToolStripStatusLabel();
            this.toolStripStatusLabelWO = new System.Windows.Forms.ToolStripStatusLabel();
            this.panel_lower = new System.Windows.Forms.Panel();
            this.trackingDisplayShipmentControl1 = new ZALDETIA.TrackingShared.TrackingDisplayShipmentControl();
            this.trackingDisplaySalesOrderControl1 = new ZALDETIA.TrackingShared.TrackingDisplaySalesOrderControl();
            this.trackingDisplayLineItemControl1 = new ZALDETIA.TrackingShared.TrackingDisplayLineItemControl();
            this.trackingDisplayWorkOrderControl1 = new ZALDETIA.TrackingShared.TrackingDisplayWorkOrderControl();
            this.panel_upper.SuspendLayout();
            this.statusStripView.SuspendLayout();
            this.panel_lower.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel_upper
            // 
            resources.ApplyResources(this.panel_upper, "panel_upper");
            this.panel_upper.BackColor = System.Drawing.SystemColors.ActiveCaption;
            this.panel_upper.Controls.Add(this.statusStripView);
            this.panel_upper.Name = "panel_upper";
            // 
            // statusStripView
            // 
            this.statusStripView.BackColor = System.Drawing.Color.Transparent;
            this.statusStripView.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripStatusLabelShp,
            this.toolStripStatusLabelShpSeparator,
            this.toolStripStatusLabelSO,
            this.toolStripStatusLabelSOLISeparator,
            this.toolStripStatusLabelLI,
            this.toolStripStatusLabelLIWOSeparator,
            this.toolStripStatusLabelWO});
            resources.ApplyResources(this.statusStripView, "statusStripView");
            this.statusStripView.Name = "statusStripView";
            this.statusStripView.SizingGrip = false;
            // 
            // toolStripStatusLabelShp
            // 
            resources.ApplyResources(this.toolStripStatusLabelShp, "toolStripStatusLabelShp");
            this.toolStripStatusLabelShp.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.toolStripStatusLabelShp.IsLink = true;
            this.toolStripStatusLabelShp.LinkColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.toolStripStatusLabelShp.Name = "toolStripStatusLabelShp";
            this.toolStripStatusLabelShp.Click += new System.EventHandler(this.toolStripStatusLabelShp_Click);
            // 
            // toolStripStatusLabelShpSeparator
            // 
            this.toolStripStatusLabelShpSeparator.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.toolStripStatusLabelShpSeparator.Image = global::WeltaRia.Tracking.Properties.Resources.XPArrowRightGrey;
            this.toolStripStatusLabelShpSeparator.Name = "toolStripStatusLabelShpSeparator";
            resources.ApplyResources(this.toolStripStatusLabelShpSeparator, "toolStripStatusLabelShpSeparator");
            // 
            // toolStripStatusLabelSO
            // 
            resources.ApplyResources(this.toolStripStatusLabelSO, "toolStripStatusLabelSO");
            this.toolStripStatusLabelSO.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.toolStripStatusLabelSO.IsLink = true;
            this.toolStripStatusLabelSO.LinkColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.toolStripStatusLabelSO.Name = "toolStripStatusLabelSO";
            this.toolStripStatusLabelSO.Click += new System.EventHandler(this.toolStripStatusLabelSO_Click);
            // 
            // toolStripStatusLabelSOLISeparator
            // 
            this.toolStripStatusLabelSOLISeparator.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.toolStripStatusLabelSOLISeparator.Image = global::WeltaRia.Tracking.Properties.Resources.XPArrowRightGrey;
            this.toolStripStatusLabelSOLISeparator.Name = "toolStripStatusLabelSOLISeparator";
            resources.ApplyResources(this.toolStripStatusLabelSOLISeparator, "toolStripStatusLabelSOLISeparator");
            // 
            // toolStripStatusLabelLI
            // 
            resources.ApplyResources(this.toolStripStatusLabelLI, "toolStripStatusLabelLI");
            this.toolStripStatusLabelLI.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.toolStripStatusLabelLI.IsLink = true;
            this.toolStripStatusLabelLI.LinkColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.toolStripStatusLabelLI.Name = "toolStripStatusLabelLI";
            this.toolStripStatusLabelLI.Click += new System.EventHandler(this.toolStripStatusLabelLI_Click);
            // 
            // toolStripStatusLabelLIWOSeparator
            // 
            this.toolStripStatusLabelLIWOSeparator.ForeColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.toolStripStatusLabelLIWOSeparator.Image = global::WeltaRia.Tracking.Properties.Resources.XPArrowRightGrey;
            this.toolStripStatusLabelLIWOSeparator.Name = "toolStripStatusLabelLIWOSeparator";
            resources.ApplyResources(this.toolStripStatusLabelLIWOSeparator, "toolStripStatusLabelLIWOSeparator");
            // 
            // toolStripStatusLabelWO
            // 
            resources.ApplyResources(this.toolStripStatusLabelWO, "toolStripStatusLabelWO");
            this.toolStripStatusLabelWO.IsLink = true;
            this.toolStripStatusLabelWO.LinkColor = System.Drawing.SystemColors.ActiveCaptionText;
            this.toolStripStatusLabelWO.Name = "toolStripStatusLabelWO";
            this.toolStripStatusLabelWO.Click += new System.EventHandler(this.toolStripStatusLabelWO_Click);
            // 
            // panel_lower
            // 
            resources.ApplyResources(this.panel_lower, "panel_lower");
            this.panel_lower.Controls.Add(this.trackingDisplayShipmentControl1);
            this.panel_lower.Controls.Add(this.trackingDisplaySalesOrderControl1);
            this.panel_lower.Controls.Add(this.trackingDisplayLineItemControl1);
            this.panel_lower.Controls.Add(this.trackingDisplayWorkOrderControl1);
            this.panel_lower.Name = "panel_lower";
            // 
            // trackingDisplayShipmentControl1
            // 
            resources.ApplyResources(this.trackingDisplayShipmentControl1, "trackingDisplayShipmentControl1");
            this.trackingDisplayShipmentControl1.Name = "trackingDisplayShipmentControl1";
            // 
            // trackingDisplaySalesOrderControl1
            // 
            resources.ApplyResources(this.trackingDisplaySalesOrderControl1, "trackingDisplaySalesOrderControl1");
            this.trackingDisplaySalesOrderControl1.Name = "trackingDisplaySalesOrderControl1";
            // 
            // trackingDisplayLineItemControl1
            // 
            resources.ApplyResources(this.trackingDisplayLineItemControl1, "trackingDisplayLineItemControl1");
            this.trackingDisplayLineItemControl1.Name = "trackingDisplayLineItemControl1";
            // 
            // trackingDisplayWorkOrderControl1
            // 
            resources.ApplyResources(this.trackingDisplayWorkOrderControl1, "trackingDisplayWorkOrderControl1");
            this.trackingDisplayWorkOrderControl1.Name = "trackingDisplayWorkOrderControl1";
            // 
            // TrackingDisplayControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel_lower);
            this.Controls.Add(this.panel_upper);
            this.Name = "TrackingDisplayControl";
            this.panel_upper.ResumeLayout(false);
            this.panel_upper.PerformLayout();
            this.statusStripView.ResumeLayout(false);
            this.statusStripView.PerformLayout();
            this.panel_lower.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
