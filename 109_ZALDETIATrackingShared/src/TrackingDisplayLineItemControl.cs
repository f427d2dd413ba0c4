/*
 * Shows one sales-order line item, with its header fields and two images in the upper panel and
 * its work orders in a grid below, plus toolbar and context-menu actions on the selected rows. A
 * host calls Initialize once to fix permissions, visibility and the data access object, then calls
 * DisplayLineItem for each item. DisplayLineItem resets every control, fills them from the
 * LineItem and reruns the selection handler so button states match the new rows. Details, rush,
 * status, rework and back order change nothing here: they raise events for the host and then raise
 * DrillDown on the line item so the host can reload it. Confirm and cancel-confirm call the data
 * access object directly, and their enabled state comes from confirmation IDs fetched while the
 * grid is filled.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.IO;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.TrackingShared
{
    /// <summary>
    /// Every row of the work order grid carries its WorkOrder in Row.Tag, and all actions read the
    /// selection back from those tags, never from cell text, except the multi-row confirmation
    /// check.
    /// </summary>
    public class TrackingDisplayLineItemControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Item currently shown; stays null until DisplayLineItem receives a non-null item, yet
        /// GetQuoteID, GetLineItemID and RefreshControl dereference it.
        /// </summary>
        private LineItem m_oLineItem;
        /// <summary>
        /// Width and height of the blank bitmap that DisplayImages shows when an image string is
        /// empty.
        /// </summary>
        private int m_iResolutionHeight;
        private int m_iResolutionWidth;
        /// <summary>
        /// Used for confirmation lookups, confirm and cancel calls, the earliest shipment ship date
        /// query and history writes.
        /// </summary>
        private TrackingDataAccess m_oDataAccess;
        /// <summary>
        /// When true, DisplayWorkOrders fetches confirmations and fills the Confirmed column; when
        /// false that column is hidden.
        /// </summary>
        private bool m_ConfirmationProcess;
        /// <summary>
        /// Passed unchanged to TrackingBusinessLogic.ConfirmWorkOrders together with
        /// m_iShipDateBufferDays.
        /// </summary>
        private string m_sCapacityCompareType;
        /// <summary>
        /// IDs of confirmed work orders as returned by GetWorkOrderConfirmations; a single-row
        /// selection is checked against this list.
        /// </summary>
        private List<int> m_alWOConfirmations = new List<int>();
        /// <summary>
        /// Only together with m_ConfirmationProcess does it make the confirm and cancel items
        /// visible.
        /// </summary>
        private bool m_AllowConfirmation;
        /// <summary>
        /// Gates rush, remove rush, change status, rework and back order visibility, both in
        /// Initialize and on every selection change.
        /// </summary>
        private bool m_FromMP;
        private int m_iShipDateBufferDays;
        /// <summary>
        /// IDs sent to GetWorkOrderConfirmations; DisplayWorkOrders appends the current item's work
        /// order IDs before each query.
        /// </summary>
        private List<int> m_alWorkOrderIDs = new List<int>();
        /// <summary>
        /// Kept so the selection handler can re-enable rework only for users allowed to edit work
        /// orders.
        /// </summary>
        private bool m_AllowEditWO;
        #region Events
        /// <summary>
        /// Both drill events pass a DisplayOptions value and an ID as a string; DrillUp goes to
        /// Explorer with the quote ID.
        /// </summary>
        public event DrillUpDownEvent DrillUp;
        /// <summary>
        /// Raised with a work order ID for details, and with the line item ID to ask the host to
        /// reload this item.
        /// </summary>
        public event DrillUpDownEvent DrillDown;
        /// <summary>
        /// Raised once per selected row with the work order ID and true to mark rush or false to
        /// remove it.
        /// </summary>
        public event MarkWorkOrderRushOrRemoveRush MarkWorkOrderRushOrRemoveRush;
        /// <summary>
        /// Receives one list holding every selected work order.
        /// </summary>
        public event ChangeStatus ChangeWOStatus;
        /// <summary>
        /// Receives the first selected work order's number followed by two zeros.
        /// </summary>
        public event Rework ReworkWO;
        /// <summary>
        /// Receives the first selected work order's ID.
        /// </summary>
        public event MarkBackOrder MarkBackOrder;
        #endregion Events
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox gbxCommonInfo;
        private System.Windows.Forms.PictureBox pbLineItemImage;
        private System.Windows.Forms.PictureBox pbLineItemMasterImage;
        private System.Windows.Forms.LinkLabel llSalesOrderNumber;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.TextBox txtDescription;
        private System.Windows.Forms.Label lblLineItemNumber;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label lblLineItemName;
        private System.Windows.Forms.Label lblQuantity;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.SplitContainer splitContainerLineItem;
        private GroupBox gbxWOList;
        private DataGridView dgvWorkOrders;
        private ToolStrip toolStripWorkOrder;
        private ToolStripButton toolStripButtonDetails;
        private ToolStripButton btnChangeStatus;
        private ToolStripButton btnRush;
        private ToolStripButton btnRemoveRush;
        private ToolStripButton btnRework;
        private ContextMenuStrip cmsWorkOrders;
        private ToolStripMenuItem detailsToolStripMenuItem;
        private ToolStripMenuItem changeStatusToolStripMenuItem;
        private ToolStripMenuItem rushToolStripMenuItem;
        private ToolStripMenuItem removeRushToolStripMenuItem;
        private ToolStripMenuItem reworkToolStripMenuItem;
        private ToolStripButton btnConfirm;
        private ToolStripSeparator tsSeparator;
        private ToolStripButton btnCancelConfirm;
        private ToolStripSeparator tsSeparatorMenuItem;
        private ToolStripMenuItem confirmToolStripMenuItem;
        private ToolStripMenuItem cancelToolStripMenuItem;
        private ToolStripButton btnBackOrder;
        private ToolStripMenuItem backOrderToolStripMenuItem;
        private Label lblPKVersionValue;
        private Label lblPKVersion;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn8;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn9;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn10;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn11;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn12;
        private Label lblBOMPKVersionValue;
        private Label lblBOMPKVersion;
        private DataGridViewImageColumn chRushRework;
        private DataGridViewTextBoxColumn chWONum;
        private DataGridViewTextBoxColumn chStatus;
        private DataGridViewTextBoxColumn chConfirmed;
        private DataGridViewTextBoxColumn chWOQty;
        private DataGridViewTextBoxColumn chContainer;
        private DataGridViewTextBoxColumn chLocation;
        private DataGridViewTextBoxColumn chSubLocation;
        private DataGridViewTextBoxColumn chShipMethod;
        private DataGridViewTextBoxColumn chTrackingNum;
        private DataGridViewTextBoxColumn chPlanCompleteDate;
        private DataGridViewTextBoxColumn chPlanShipDate;
        private DataGridViewTextBoxColumn chLoadDate;
        private DataGridViewTextBoxColumn chInvoicedDate;
        #region Constructors

        public TrackingDisplayLineItemControl()
        {
            //Required by the designer
            InitializeComponent();

            // The rush and remove-rush button and menu pairs share one click handler, so this
            // boolean Tag is the only thing telling marking apart from removing.
            btnRush.Tag = true;
            rushToolStripMenuItem.Tag = true;

            btnRemoveRush.Tag = false;
            removeRushToolStripMenuItem.Tag = false;
        }

        /// <summary>
        /// Call before DisplayLineItem: it stores the data access object, flags and image size that
        /// display and actions read. The confirmation items set by InitializeControls here are set
        /// again on each DisplayLineItem, after these fields hold their values.
        /// </summary>
        public void Initialize(TrackingDataAccess tda, bool FromMP, Color AlternateRowColor, int iResolutionHeight,
            int iResolutionWidth, Boolean AllowChangeStatus, Boolean AllowConfirmation, Boolean ConfirmationProcess, string CapacityCompareType, bool allowBackOrder, bool allowEditWO, int ShipDateBufferDays)
        {

            m_AllowEditWO = allowEditWO;
            InitializeControls();
            // A fresh cell style carries the alternate colour, so only BackColor differs on
            // alternating rows.
            DataGridViewCellStyle d = new DataGridViewCellStyle();
            d.BackColor = AlternateRowColor;
            dgvWorkOrders.AlternatingRowsDefaultCellStyle = d;
            // Change status needs both the permission and FromMP to appear; its Enabled state
            // follows allowEditWO separately below.
            btnChangeStatus.Visible = (AllowChangeStatus && FromMP);
            changeStatusToolStripMenuItem.Visible = (AllowChangeStatus && FromMP);

            m_oDataAccess = tda;
            m_ConfirmationProcess = ConfirmationProcess;
            m_sCapacityCompareType = CapacityCompareType;
            m_AllowConfirmation = AllowConfirmation;
            m_iShipDateBufferDays = ShipDateBufferDays;

            m_iResolutionHeight = iResolutionHeight;
            m_iResolutionWidth = iResolutionWidth;

            m_FromMP = FromMP;

            //Disable change status button
            btnChangeStatus.Enabled = allowEditWO;
            // Without edit permission the tooltip becomes the permission message followed by the
            // button's own tooltip in lower case; with permission the tooltip is set to empty.
            btnChangeStatus.ToolTipText = (allowEditWO ? "" : TrackingSharedResources.Strings.TheCurrentlyLoggedInUserDoesNotHavePermissionTo + btnChangeStatus.ToolTipText.ToLower());
            changeStatusToolStripMenuItem.Enabled = allowEditWO;


            //Disable rework button
            btnRework.Enabled = allowEditWO;
            btnRework.ToolTipText = (allowEditWO ? "" : TrackingSharedResources.Strings.TheCurrentlyLoggedInUserDoesNotHavePermissionTo + btnRework.ToolTipText.ToLower());

            //Disable mark as rush buttons.
            btnRush.ToolTipText = (allowEditWO ? "" : TrackingSharedResources.Strings.TheCurrentlyLoggedInUserDoesNotHavePermissionTo + btnRush.ToolTipText.ToLower());
            btnRemoveRush.ToolTipText = (allowEditWO ? "" : TrackingSharedResources.Strings.TheCurrentlyLoggedInUserDoesNotHavePermissionTo + btnRemoveRush.ToolTipText.ToLower());

            // These visibility settings hold only until the selection handler runs, which then
            // shows rush or remove rush according to the selected rows.
            btnRush.Enabled = allowEditWO;
            btnRush.Visible = FromMP;
            rushToolStripMenuItem.Enabled = allowEditWO;
            rushToolStripMenuItem.Visible = FromMP;

            btnRemoveRush.Enabled = allowEditWO;
            btnRemoveRush.Visible = FromMP;
            removeRushToolStripMenuItem.Enabled = allowEditWO;
            removeRushToolStripMenuItem.Visible = FromMP;

            // Without FromMP rework and back order are hidden; with it back order follows
            // allowBackOrder and rework keeps its designer visibility.
            if (false == FromMP)
            {
                btnRework.Visible = false;
                reworkToolStripMenuItem.Visible = false;
                btnBackOrder.Visible = false;
                backOrderToolStripMenuItem.Visible = false;
            }
            else
            {
                btnBackOrder.Visible = allowBackOrder;
                backOrderToolStripMenuItem.Visible = allowBackOrder;
            }

        }

        /// <summary>
        /// Blanks header text, images and rows, and sets the confirmation items from both flags; a
        /// null item passed to DisplayLineItem therefore leaves the control in this empty state.
        /// </summary>
        private void InitializeControls()
        {
            llSalesOrderNumber.Text = "";
            lblLineItemNumber.Text = "";
            lblLineItemName.Text = "";
            lblQuantity.Text = "";
            txtDescription.Text = string.Empty;

            pbLineItemMasterImage.Image = null;
            pbLineItemImage.Image = null;
            

            dgvWorkOrders.Rows.Clear();

            // With NullValue null, rows whose image cell is never assigned draw nothing instead of
            // the image column's default placeholder picture.
            chRushRework.DefaultCellStyle.NullValue = null;  //hide the cell until an image is set

            btnConfirm.Visible = (m_ConfirmationProcess && m_AllowConfirmation);
            confirmToolStripMenuItem.Visible = (m_ConfirmationProcess && m_AllowConfirmation);

            btnCancelConfirm.Visible = (m_ConfirmationProcess && m_AllowConfirmation);
            cancelToolStripMenuItem.Visible = (m_ConfirmationProcess && m_AllowConfirmation);

            tsSeparator.Visible = (m_ConfirmationProcess && m_AllowConfirmation);

            confirmToolStripMenuItem.Visible = (m_ConfirmationProcess && m_AllowConfirmation);
            cancelToolStripMenuItem.Visible = (m_ConfirmationProcess && m_AllowConfirmation);
            tsSeparatorMenuItem.Visible = (m_ConfirmationProcess && m_AllowConfirmation);
        }
        #endregion Constructors
        #region Public Methods
        /// <summary>
        /// Replaces the shown item; header, grid and images are filled only for a non-null item.
        /// </summary>
        public void DisplayLineItem(LineItem item)
        {
            m_oLineItem = item;
            InitializeControls();
            if (m_oLineItem != null)
            {
                DisplayCommonInfo();
                DisplayWorkOrders();
                DisplayImages(m_oLineItem);
            }
            // The handler ignores its arguments, so calling it with nulls recomputes every button
            // state for the rows just added.
            dgvWorkOrders_SelectionChanged(null, null);
        }

        /// <summary>
        /// Needs a displayed item; while m_oLineItem is null this property access throws
        /// NullReferenceException.
        /// </summary>
        public Guid GetQuoteID()
        {
            return m_oLineItem.QuoteID;
        }

        public Guid GetLineItemID()
        {
            return m_oLineItem.LineItemID;
        }

        #endregion Public Methods

        #region Private Methods
        /// <summary>
        /// Reads only m_oLineItem, so DisplayLineItem must set it first.
        /// </summary>
        private void DisplayCommonInfo()
        {
            llSalesOrderNumber.Text = m_oLineItem.SalesOrderNumber;
            // The line item number shown is whatever LineItem.ToString returns.
            lblLineItemNumber.Text = m_oLineItem.ToString();
            lblLineItemName.Text = m_oLineItem.LineItemName;
            lblQuantity.Text = m_oLineItem.Quantity.ToString();
            txtDescription.Text = m_oLineItem.Description;
            // Both version labels are filled only for the WindowAndDoor and MDLConfigurator types;
            // any other type shows a single space.
            if (((m_oLineItem.ConfiguratorType == ConfiguratorTypes.WindowAndDoor) ||
                (m_oLineItem.ConfiguratorType == ConfiguratorTypes.MDLConfigurator)))
            {
                lblPKVersionValue.Text = m_oLineItem.PKVersion.ToString();
            }
            else
            {
                lblPKVersionValue.Text = " ";
            }
            if (((m_oLineItem.ConfiguratorType == ConfiguratorTypes.WindowAndDoor) ||
           (m_oLineItem.ConfiguratorType == ConfiguratorTypes.MDLConfigurator)))
            {
                lblBOMPKVersionValue.Text = m_oLineItem.BOMPKVersion.ToString();
            }
            else
            {
                lblBOMPKVersionValue.Text = " ";
            }
        }
        /// <summary>
        /// Rows are added in list order into a cleared grid, so row index always equals work order
        /// index, which lets the loop address Rows[wo_iter] right after Rows.Add.
        /// </summary>
        private void DisplayWorkOrders()
        {
           

            dgvWorkOrders.Rows.Clear();

            // A null WorkOrders list leaves the grid empty and skips both the confirmation fetch
            // and the button setup below.
            if (m_oLineItem.WorkOrders != null)
            {


                // All IDs go to the data access object in one call, and the returned list replaces
                // m_alWOConfirmations.
                if (m_ConfirmationProcess)
                {
                    foreach (WorkOrder wo_confirm in m_oLineItem.WorkOrders)
                    {
                        m_alWorkOrderIDs.Add(wo_confirm.WorkOrderID);
                    }

                    m_alWOConfirmations = m_oDataAccess.GetWorkOrderConfirmations(m_alWorkOrderIDs);
                }

                // First pass only decides whether the image column is shown: a rush, a rework or
                // an affirmed returned unit on any order is enough. Example: orders [plain, rush,
                // rework] stop at index 1 with the column shown.
                bool showRushImage = false;

                for (int wo_iter = 0; wo_iter < m_oLineItem.WorkOrders.Count; wo_iter++)
                {
                    WorkOrder oWorkOrder = m_oLineItem.WorkOrders[wo_iter];

                    if ((oWorkOrder.RushOrder == true) || (oWorkOrder.Rework == true) ||
                        (oWorkOrder.ReturnedUnit != null && oWorkOrder.ReturnedUnit.AffirmDate != DateTime.MinValue))
                    {
                        showRushImage = true;
                        break;
                    }
                }

                chRushRework.Visible = showRushImage;

                //Loop through WorkOrders
                for (int wo_iter = 0; wo_iter < m_oLineItem.WorkOrders.Count; wo_iter++)
                {
                    dgvWorkOrders.Rows.Add();

                    WorkOrder oWorkOrder = m_oLineItem.WorkOrders[wo_iter];

                    // Precedence is affirmed returned unit, then rush and rework together, then
                    // rush, then rework; a row matching none keeps a null value and draws blank.
                    if (showRushImage)
                    {
                        if (oWorkOrder.ReturnedUnit != null && oWorkOrder.ReturnedUnit.AffirmDate != DateTime.MinValue)
                        {
                            //Set Returned Unit affirmed image
                            dgvWorkOrders.Rows[wo_iter].Cells["chRushRework"].Value = new Bitmap(ZALDETIA.TrackingShared.Properties.Resources.XPCheckedBlue, 16, 16);
                            dgvWorkOrders.Rows[wo_iter].Cells["chRushRework"].ToolTipText = "This returned item has been affirmed";
                        }
                        else if (oWorkOrder.RushOrder && oWorkOrder.Rework)
                        {
                            //Set Rush Rework image
                            dgvWorkOrders.Rows[wo_iter].Cells["chRushRework"].Value = new Bitmap(ZALDETIA.TrackingShared.Properties.Resources.XPRushRework, 16, 16);
                            dgvWorkOrders.Rows[wo_iter].Cells["chRushRework"].ToolTipText = "This order is marked rush and has some assemblies that were reworked";
                        }
                        else if (oWorkOrder.RushOrder)
                        {
                            //Set Rush image
                            dgvWorkOrders.Rows[wo_iter].Cells["chRushRework"].Value = new Bitmap(ZALDETIA.TrackingShared.Properties.Resources.XPRush, 16, 16);
                            dgvWorkOrders.Rows[wo_iter].Cells["chRushRework"].ToolTipText = "This order is marked rush";
                        }
                        else if (oWorkOrder.Rework)
                        {
                            //Set Rework image
                            dgvWorkOrders.Rows[wo_iter].Cells["chRushRework"].Value = new Bitmap(ZALDETIA.TrackingShared.Properties.Resources.XPRework, 16, 16);
                            dgvWorkOrders.Rows[wo_iter].Cells["chRushRework"].ToolTipText = "This order has some assemblies that were reworked";
                        }
                    }

                    dgvWorkOrders.Rows[wo_iter].Cells["chWONum"].Value = oWorkOrder.WorkOrderNumber;
                    dgvWorkOrders.Rows[wo_iter].Cells["chStatus"].Value = oWorkOrder.Status.ToString();

                    if (m_ConfirmationProcess)
                    {
                        // A work order counts as confirmed when its ID appears in the fetched
                        // list; the Yes or No text is later read back by the multi-row check.
                        if (m_alWOConfirmations.Contains(oWorkOrder.WorkOrderID))
                        {
                            dgvWorkOrders.Rows[wo_iter].Cells["chConfirmed"].Value = "Yes";
                        }
                        else
                        {
                            dgvWorkOrders.Rows[wo_iter].Cells["chConfirmed"].Value = "No";
                        }

                    }
                   

                    dgvWorkOrders.Rows[wo_iter].Cells["chWOQty"].Value = oWorkOrder.Quantity.ToString();
                    dgvWorkOrders.Rows[wo_iter].Cells["chContainer"].Value = oWorkOrder.ContainerCode;
                    dgvWorkOrders.Rows[wo_iter].Cells["chLocation"].Value = oWorkOrder.Location;
                    dgvWorkOrders.Rows[wo_iter].Cells["chSubLocation"].Value = oWorkOrder.SubLocation;
                    dgvWorkOrders.Rows[wo_iter].Cells["chShipMethod"].Value = oWorkOrder.ShippingMethodName;
                    // Text columns take the values unchanged; the four date columns after this
                    // treat DateTime.MinValue as no date and show empty text, otherwise the short
                    // date of the current culture, with Plan Complete filled from DateCompleted.
                    dgvWorkOrders.Rows[wo_iter].Cells["chTrackingNum"].Value = oWorkOrder.TrackingNumber;

                    //Plan Complete Date
                    if (oWorkOrder.DateCompleted != DateTime.MinValue)
                        dgvWorkOrders.Rows[wo_iter].Cells["chPlanCompleteDate"].Value =
                            oWorkOrder.DateCompleted.ToShortDateString();
                    else
                        dgvWorkOrders.Rows[wo_iter].Cells["chPlanCompleteDate"].Value = "";

                    //Plan Ship Date
                    if (oWorkOrder.PlanShipDate != DateTime.MinValue)
                        dgvWorkOrders.Rows[wo_iter].Cells["chPlanShipDate"].Value =
                            oWorkOrder.PlanShipDate.ToShortDateString();
                    else
                        dgvWorkOrders.Rows[wo_iter].Cells["chPlanShipDate"].Value = "";

                    //Loaded Date
                    if (oWorkOrder.LoadDate != DateTime.MinValue)
                        dgvWorkOrders.Rows[wo_iter].Cells["chLoadDate"].Value = oWorkOrder.LoadDate.ToShortDateString();
                    else
                        dgvWorkOrders.Rows[wo_iter].Cells["chLoadDate"].Value = "";

                    //Invoiced Date
                    if (oWorkOrder.InvoicedDate != DateTime.MinValue)
                        dgvWorkOrders.Rows[wo_iter].Cells["chInvoicedDate"].Value =
                            oWorkOrder.InvoicedDate.ToShortDateString();
                    else
                        dgvWorkOrders.Rows[wo_iter].Cells["chInvoicedDate"].Value = "";

                    // Every action and the selection handler cast this Tag back to WorkOrder, so
                    // each row must carry it.
                    dgvWorkOrders.Rows[wo_iter].Tag = oWorkOrder;
                }

                // In confirmation mode the buttons are set now from the new rows; otherwise the
                // Confirmed column is hidden.
                if (m_ConfirmationProcess)
                {
                    SetConfirmCancelButtons();
                }
                else
                {
                    dgvWorkOrders.Columns["chConfirmed"].Visible = false;
                }
            }
        }


        /// <summary>
        /// Each image is Base64 text decoded to bytes and loaded into a Bitmap from a MemoryStream;
        /// null or empty text leaves a blank bitmap of the stored resolution, and text that is not
        /// valid Base64 makes Convert.FromBase64String throw FormatException.
        /// </summary>
        private void DisplayImages(LineItem item)
        {
            //Note: images are stored as text strings rather than image fields due to a system limitation.  This
            //      forces us to convert the images to byte arrays before displaying them.

            //Line Item Image
            Bitmap temp = new Bitmap(m_iResolutionWidth, m_iResolutionHeight);
            if (item.LineItemImage != "" && item.LineItemImage != null && item.LineItemImage.Length > 0)
                temp = new Bitmap(new MemoryStream(Convert.FromBase64String(item.LineItemImage)));

            pbLineItemImage.Image = temp;

            //Line Item Master Image
            temp = new Bitmap(m_iResolutionWidth, m_iResolutionHeight);
            if (item.LineItemMasterImage != "" && item.LineItemMasterImage != null && item.LineItemMasterImage.Length > 0)
                temp = new Bitmap(new MemoryStream(Convert.FromBase64String(item.LineItemMasterImage)));
            pbLineItemMasterImage.Image = temp;
        }

        /// <summary>
        /// Asks the host to reload this line item by raising DrillDown with the LineItem option and
        /// the item's ID; nothing happens without a subscriber.
        /// </summary>
        private void RefreshControl()
        {
            if (DrillDown != null)
            {
                DrillDown(DisplayOptions.LineItem, m_oLineItem.LineItemID.ToString());
            }
        }

        /// <summary>
        /// Uses only the first selected row; the selection handler disables details when more than
        /// one row is selected.
        /// </summary>
        private void GetDetails()
        {
            if (dgvWorkOrders.SelectedRows.Count > 0)
            {
                WorkOrder oWorkOrder = (WorkOrder)dgvWorkOrders.SelectedRows[0].Tag;

                if (DrillDown != null)
                {
                    //Drill into WorkOrder
                    DrillDown(DisplayOptions.WorkOrder, oWorkOrder.WorkOrderID.ToString());
                }
            }
        }

        /// <summary>
        /// SourceControl is the clicked button or menu item, and its Tag gives true for marking
        /// rush or false for removing it. After the user accepts the prompt the event is raised
        /// once per selected row, then one refresh follows: three selected rows give three events
        /// and one DrillDown.
        /// </summary>
        private void DoMarkWorkOrderRushOrRemoveRush(object SourceControl)
        {
            if (dgvWorkOrders.SelectedRows.Count > 0)
            {
                bool bMarkAsRush = Convert.ToBoolean(((ToolStripItem)SourceControl).Tag);

                if (TrackingBusinessLogic.PromptForMarkAsRushOrRemoveRush(bMarkAsRush))
                {
                    foreach (DataGridViewRow selectedOrder in dgvWorkOrders.SelectedRows)
                    {
                        WorkOrder oWorkOrder = (WorkOrder)(selectedOrder).Tag;

                        if (this.MarkWorkOrderRushOrRemoveRush != null)
                            this.MarkWorkOrderRushOrRemoveRush(oWorkOrder.WorkOrderID, bMarkAsRush);
                    }

                    RefreshControl();
                }
            }
        }

        /// <summary>
        /// Gathers every selected work order and raises a single event, then refreshes whether or
        /// not anyone handled it.
        /// </summary>
        private void ChangeStatus()
        {
            if (dgvWorkOrders.SelectedRows.Count > 0)
            {
                List<WorkOrder> oWorkOrderCol = new List<WorkOrder>();
                for (int iRow = 0; iRow < dgvWorkOrders.SelectedRows.Count; iRow++)
                {
                    WorkOrder oWorkOrder = (WorkOrder)dgvWorkOrders.SelectedRows[iRow].Tag;
                    oWorkOrderCol.Add(oWorkOrder);
                }

                if (ChangeWOStatus != null)
                    ChangeWOStatus(oWorkOrderCol);

                RefreshControl();
            }
        }

        /// <summary>
        /// Acts on the first selected row only and refreshes after the event.
        /// </summary>
        private void Rework()
        {
            if (dgvWorkOrders.SelectedRows.Count > 0)
            {
                WorkOrder oWorkOrder = (WorkOrder)dgvWorkOrders.SelectedRows[0].Tag;

                if (ReworkWO != null)
                    ReworkWO(oWorkOrder.WorkOrderNumber, 0, 0);

                RefreshControl();
            }
        }

        /// <summary>
        /// Acts on the first selected row only; multi-row selection disables this action
        /// beforehand.
        /// </summary>
        private void BackOrder()
        {
            if (dgvWorkOrders.SelectedRows.Count > 0)
            {
                WorkOrder oWorkOrder = (WorkOrder)dgvWorkOrders.SelectedRows[0].Tag;

                if (this.MarkBackOrder != null)
                    this.MarkBackOrder(oWorkOrder.WorkOrderID);

                RefreshControl();
            }
        }

        /// <summary>
        /// Sets confirm and cancel from the selection: none selected disables both; one row uses
        /// its status and the confirmation list; several rows use the Confirmed cell text. A single
        /// row with a null Tag leaves the previous states unchanged.
        /// </summary>
        private void SetConfirmCancelButtons()
        {
            if (dgvWorkOrders.SelectedRows.Count == 0)
            {
                btnConfirm.Enabled = false;
                btnCancelConfirm.Enabled = false;

                confirmToolStripMenuItem.Enabled = false;
                cancelToolStripMenuItem.Enabled = false;
                return;
            }



            if (dgvWorkOrders.SelectedRows.Count == 1)
            {
                WorkOrder oWorkOrder = (WorkOrder)dgvWorkOrders.SelectedRows[0].Tag;
                if (oWorkOrder != null)
                {
                    // A completed work order can be neither confirmed nor have its confirmation
                    // cancelled.
                    if (oWorkOrder.Status == ScheduledStatus.Complete)
                    {
                        btnConfirm.Enabled = false;
                        confirmToolStripMenuItem.Enabled = false;
                        btnCancelConfirm.Enabled = false;
                        cancelToolStripMenuItem.Enabled = false;
                        return;
                    }
                    if (m_alWOConfirmations.Contains(oWorkOrder.WorkOrderID))
                    {
                        btnConfirm.Enabled = false; //the workorder is already confirmed, so can't confirm again
                        confirmToolStripMenuItem.Enabled = false;
                        btnCancelConfirm.Enabled = true;
                        cancelToolStripMenuItem.Enabled = true;
                    }
                    else
                    {
                        btnConfirm.Enabled = true;
                        confirmToolStripMenuItem.Enabled = true;
                        btnCancelConfirm.Enabled = false;
                        cancelToolStripMenuItem.Enabled = false;
                    }

                }
            }
            else if (dgvWorkOrders.SelectedRows.Count > 1)
            {
                // Example: three selected rows all showing Yes and none complete enable cancel
                // only; one Yes among three disables both; none Yes and none complete enable
                // confirm only.
                int iConfirmYesCount = 0;
                bool bCompletedWorkOrderExists = false;
                for (int i = 0; i < dgvWorkOrders.SelectedRows.Count; i++)
                {
                    // Reads the cell text, which DisplayWorkOrders fills with Yes or No only in
                    // confirmation mode.
                    if (dgvWorkOrders.SelectedRows[i].Cells["chConfirmed"].Value.ToString() == "Yes")
                    {
                        iConfirmYesCount++;
                    }
                    // The loop stops at the first completed order, so the count may be partial,
                    // but that case always ends in the branch that disables both.
                    if (((WorkOrder)dgvWorkOrders.SelectedRows[i].Tag).Status == ScheduledStatus.Complete)
                    {
                        bCompletedWorkOrderExists = true;
                        break;
                    }
                }
                if (iConfirmYesCount == dgvWorkOrders.SelectedRows.Count && bCompletedWorkOrderExists == false)
                {
                    btnConfirm.Enabled = false;
                    confirmToolStripMenuItem.Enabled = false; //all the selected workorders are already confirmed, so can't confirm again
                    btnCancelConfirm.Enabled = true;
                    cancelToolStripMenuItem.Enabled = true;
                }
                else if (iConfirmYesCount == 0 && bCompletedWorkOrderExists == false)
                {
                    btnConfirm.Enabled = true;
                    confirmToolStripMenuItem.Enabled = true;
                    btnCancelConfirm.Enabled = false;
                    cancelToolStripMenuItem.Enabled = false;
                }
                else //mixed confirmations or a completed workorder is selected, so neither action is allowed
                {
                    btnConfirm.Enabled = false;
                    confirmToolStripMenuItem.Enabled = false;
                    btnCancelConfirm.Enabled = false;
                    cancelToolStripMenuItem.Enabled = false;
                }
            }


        }


        /// <summary>
        /// After the user answers Yes, stamps each selected work order with the current line item
        /// ID and passes the list with false to ConfirmWorkOrder over the connection from
        /// GetFENMEROConn. The refresh runs even when the user answers No.
        /// </summary>
        private void CancelWorkOrderConfirmation()
        {
            if (dgvWorkOrders.SelectedRows.Count > 0)
            {
                if (MessageBox.Show(TrackingSharedResources.Strings.AreYouSureYouWantToCancelConfirmationOfTheSelectedWorkOrderS, TrackingSharedResources.Strings.CancelWorkOrderConfirmation,
                    MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    == DialogResult.Yes)
                {
                    List<WorkOrder> oWorkOrderCol = new List<WorkOrder>();
                    for (int iRow = 0; iRow < dgvWorkOrders.SelectedRows.Count; iRow++)
                    {
                        WorkOrder oWorkOrder = (WorkOrder)dgvWorkOrders.SelectedRows[iRow].Tag;

                        oWorkOrder.LineItemID = m_oLineItem.LineItemID;

                        oWorkOrderCol.Add(oWorkOrder);
                    }

                    m_oDataAccess.ConfirmWorkOrder(oWorkOrderCol, false, m_oDataAccess.GetFENMEROConn());

                }

                RefreshControl();
            }

        }

        /// <summary>
        /// Builds confirmation details for every selected work order and hands the whole batch to
        /// TrackingBusinessLogic.ConfirmWorkOrders with the compare type and buffer days, then
        /// refreshes. One order without an earliest unshipped shipment date cancels the batch.
        /// </summary>
        private void ConfirmWorkOrders()
        {
            if (dgvWorkOrders.SelectedRows.Count > 0)
            {
                List<WorkorderConfirmationInformation> oWorkOrderCol = new List<WorkorderConfirmationInformation>();

                if (MessageBox.Show(TrackingSharedResources.Strings.WouldYouLikeToConfirmTheSelectedWorkOrderSThisWillSendTheSelectedWorkOrderSToTheirSchedulesForProduction,
                    TrackingSharedResources.Strings.ConfirmWorkOrder, MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    == DialogResult.Yes)
                {
                    for (int iRow = 0; iRow < dgvWorkOrders.SelectedRows.Count; iRow++)
                    {
                        WorkOrder oWorkOrder = (WorkOrder)dgvWorkOrders.SelectedRows[iRow].Tag;

                        /* Start By Date */
                        DateTime startbydate = oWorkOrder.StartByDate;
                        DateTime planshipdate = oWorkOrder.PlanShipDate;

                        /* Get the earliest unshipped shipment ship date for the workorder */
                        DateTime shipmentshipdate =
                            m_oDataAccess.GetEarliestUnshippedShipmentShipDate(oWorkOrder.WorkOrderID);

                        WorkorderConfirmationInformation wci = new WorkorderConfirmationInformation
                        {
                            WorkOrder = oWorkOrder,
                            StartDate = startbydate,
                            ShipmentShipDate = shipmentshipdate,
                            PlanShipDate = planshipdate
                        };

                        // DateTime.MinValue from the query means no unshipped shipment. Example:
                        // selected A, B, C with B lacking a date gives an error box, a history
                        // entry for A only, no check of C, no confirmation and no refresh.
                        if (shipmentshipdate > DateTime.MinValue)
                            oWorkOrderCol.Add(wci);
                        else
                        {
                            MessageBox.Show(TrackingSharedResources.Strings.SomeOfTheWorkOrdersHaveEitherBeenShippedOrHaveNotBeenScheduledForAShipmentAndCannotBeConfirmed,
                                TrackingSharedResources.Strings.ConfirmationErrors, MessageBoxButtons.OK, MessageBoxIcon.Error);

                            // Record this exception in history
                            foreach (var workorder in oWorkOrderCol)
                            {
                                
                                m_oDataAccess.AddWorkOrdersHistory(workorder.WorkOrder.WorkOrderID,
                                    "Work Order Not Confirmed", "Work Order is Not Confirmed");
                            }
                            
                            return;
                        }
                    }
                    TrackingBusinessLogic.ConfirmWorkOrders(oWorkOrderCol, m_oDataAccess, m_sCapacityCompareType, m_iShipDateBufferDays);
                    RefreshControl();
                }
            }

        }
        #endregion Private Methods

        #region Event Handlers
        private void btnWorkOrderDetails_Click(object sender, System.EventArgs e)
        {
            GetDetails();
        }

        private void llSalesOrderNumber_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
        {
            if (DrillUp != null && m_oLineItem != null)
            {
                DrillUp(DisplayOptions.Explorer, m_oLineItem.QuoteID.ToString());
            }
        }

        private void mnuMarkWorkOrderRushOrRemoveRush_Click(object sender, System.EventArgs e)
        {
            DoMarkWorkOrderRushOrRemoveRush(sender);
        }

        private void btnChangeStatus_Click(object sender, System.EventArgs e)
        {
            ChangeStatus();
        }

        /// <summary>
        /// RowIndex is -1 for the column header, so double-clicking a header does not open details.
        /// </summary>
        private void dgvWorkOrders_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex > -1)
                GetDetails();
        }

        private void detailsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            GetDetails();
        }

        private void changeStatusToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ChangeStatus();
        }

        private void btnRework_Click(object sender, EventArgs e)
        {
            Rework();
        }

        private void reworkToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Rework();
        }

        // right click selection doesn't automatically select the current cell
        private void dgvWorkOrders_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
        {
            // A right click on an unselected row replaces the selection with that row so the
            // context menu acts on it; a right click on an already selected row keeps a multi-row
            // selection.
            if (e.RowIndex > -1 && e.Button == MouseButtons.Right && !dgvWorkOrders.Rows[e.RowIndex].Selected)
            {
                dgvWorkOrders.ClearSelection();
                dgvWorkOrders.Rows[e.RowIndex].Selected = true;
                // Called directly here, whatever the confirmation flag, in addition to the handler
                // run by the selection change.
                SetConfirmCancelButtons();
            }
        }

        /// <summary>
        /// Runs from the grid and from DisplayLineItem with null arguments. Rush shows when any
        /// selected order is not rush and remove rush when any is rush, so a mixed selection shows
        /// both and an empty one hides both, always only with FromMP.
        /// </summary>
        private void dgvWorkOrders_SelectionChanged(object sender, EventArgs e)
        {
            bool IsWOSelectedRushTrue = false;
            bool IsWOSelectedRushFalse = false;
            if (dgvWorkOrders.SelectedRows != null)
            {
                foreach (DataGridViewRow dr in dgvWorkOrders.SelectedRows)
                {
                    WorkOrder oSelectedWO = (WorkOrder)dr.Tag;
                    if (oSelectedWO != null)
                    {
                        if (oSelectedWO.RushOrder)
                        {
                            IsWOSelectedRushTrue = true;
                        }
                        else
                        {
                            IsWOSelectedRushFalse = true;
                        }

                    }

                }
            }

            btnRush.Visible = m_FromMP && IsWOSelectedRushFalse;
            rushToolStripMenuItem.Visible = m_FromMP && IsWOSelectedRushFalse;
            btnRemoveRush.Visible = m_FromMP && IsWOSelectedRushTrue;
            removeRushToolStripMenuItem.Visible = m_FromMP && IsWOSelectedRushTrue;

            // Details, rework and back order read only the first selected row, so they are
            // disabled when more than one row is selected.
            if (dgvWorkOrders.SelectedRows != null && dgvWorkOrders.SelectedRows.Count > 1)
            {
                toolStripButtonDetails.Enabled = false;
                detailsToolStripMenuItem.Enabled = false;
                btnRework.Enabled = false;
                reworkToolStripMenuItem.Enabled = false;
                btnBackOrder.Enabled = false;
                backOrderToolStripMenuItem.Enabled = false;
            }
            else
            {
                toolStripButtonDetails.Enabled = true;
                detailsToolStripMenuItem.Enabled = true;

                //Disable rework button
                btnRework.Enabled = m_AllowEditWO;
                reworkToolStripMenuItem.Enabled = m_AllowEditWO;
                

                btnBackOrder.Enabled = true;
                backOrderToolStripMenuItem.Enabled = true;
            }


            // Confirm and cancel states are recomputed only in confirmation mode, since their
            // rules depend on the Confirmed column.
            if (m_ConfirmationProcess)
            {
                SetConfirmCancelButtons();
            }
        }

        private void btnConfirm_Click(object sender, EventArgs e)
        {
            ConfirmWorkOrders();
        }

        private void cancelToolStripMenuItem_Click(object sender, EventArgs e)
        {
          
            CancelWorkOrderConfirmation();
        }

        private void confirmToolStripMenuItem_Click(object sender, EventArgs e)
        {
            ConfirmWorkOrders();
        }

        private void btnCancelConfirm_Click(object sender, EventArgs e)
        {
            CancelWorkOrderConfirmation();
        }

        private void btnBackOrder_Click(object sender, EventArgs e)
        {
            BackOrder();
        }

        private void backOrderToolStripMenuItem_Click(object sender, EventArgs e)
        {
            BackOrder();
        }
        #endregion Event Handlers

        #region Component Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer container is disposed only on an explicit Dispose; the base call then
            // disposes the child controls.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrackingDisplayLineItemControl));
            this.gbxCommonInfo = new System.Windows.Forms.GroupBox();
            this.lblBOMPKVersionValue = new System.Windows.Forms.Label();
            this.lblBOMPKVersion = new System.Windows.Forms.Label();
            this.lblPKVersionValue = new System.Windows.Forms.Label();
            this.lblPKVersion = new System.Windows.Forms.Label();
            this.pbLineItemImage = new System.Windows.Forms.PictureBox();
            this.pbLineItemMasterImage = new System.Windows.Forms.PictureBox();
            this.llSalesOrderNumber = new System.Windows.Forms.LinkLabel();
            this.label14 = new System.Windows.Forms.Label();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.lblLineItemNumber = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.lblLineItemName = new System.Windows.Forms.Label();
            this.lblQuantity = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.splitContainerLineItem = new System.Windows.Forms.SplitContainer();
            this.gbxWOList = new System.Windows.Forms.GroupBox();
            this.dgvWorkOrders = new System.Windows.Forms.DataGridView();
            this.cmsWorkOrders = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.detailsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.changeStatusToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.rushToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeRushToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.reworkToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.backOrderToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tsSeparatorMenuItem = new System.Windows.Forms.ToolStripSeparator();
            this.confirmToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.cancelToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripWorkOrder = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonDetails = new System.Windows.Forms.ToolStripButton();
            this.btnChangeStatus = new System.Windows.Forms.ToolStripButton();
            this.btnRush = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveRush = new System.Windows.Forms.ToolStripButton();
            this.btnRework = new System.Windows.Forms.ToolStripButton();
            this.btnBackOrder = new System.Windows.Forms.ToolStripButton();
            this.tsSeparator = new System.Windows.Forms.ToolStripSeparator();
            this.btnConfirm = new System.Windows.Forms.ToolStripButton();
            this.btnCancelConfirm = new System.Windows.Forms.ToolStripButton();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn8 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn9 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn10 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn11 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn12 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chRushRework = new System.Windows.Forms.DataGridViewImageColumn();
            this.chWONum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chConfirmed = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chWOQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chContainer = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLocation = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chSubLocation = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShipMethod = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chTrackingNum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPlanCompleteDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPlanShipDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLoadDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chInvoicedDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.gbxCommonInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbLineItemImage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbLineItemMasterImage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerLineItem)).BeginInit();
            this.splitContainerLineItem.Panel1.SuspendLayout();
            this.splitContainerLineItem.Panel2.SuspendLayout();
            this.splitContainerLineItem.SuspendLayout();
            this.gbxWOList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvWorkOrders)).BeginInit();
            this.cmsWorkOrders.SuspendLayout();
            this.toolStripWorkOrder.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbxCommonInfo
            // 
            this.gbxCommonInfo.BackColor = System.Drawing.SystemColors.Window;
            this.gbxCommonInfo.Controls.Add(this.lblBOMPKVersionValue);
            this.gbxCommonInfo.Controls.Add(this.lblBOMPKVersion);
            this.gbxCommonInfo.Controls.Add(this.lblPKVersionValue);
            this.gbxCommonInfo.Controls.Add(this.lblPKVersion);
            this.gbxCommonInfo.Controls.Add(this.pbLineItemImage);
            this.gbxCommonInfo.Controls.Add(this.pbLineItemMasterImage);
            this.gbxCommonInfo.Controls.Add(this.llSalesOrderNumber);
            this.gbxCommonInfo.Controls.Add(this.label14);
            this.gbxCommonInfo.Controls.Add(this.txtDescription);
            this.gbxCommonInfo.Controls.Add(this.lblLineItemNumber);
            this.gbxCommonInfo.Controls.Add(this.label13);
            this.gbxCommonInfo.Controls.Add(this.lblLineItemName);
            this.gbxCommonInfo.Controls.Add(this.lblQuantity);
            this.gbxCommonInfo.Controls.Add(this.label9);
            this.gbxCommonInfo.Controls.Add(this.label11);
            this.gbxCommonInfo.Controls.Add(this.label12);
            resources.ApplyResources(this.gbxCommonInfo, "gbxCommonInfo");
            this.gbxCommonInfo.Name = "gbxCommonInfo";
            this.gbxCommonInfo.TabStop = false;
            // 
            // lblBOMPKVersionValue
            // 
            resources.ApplyResources(this.lblBOMPKVersionValue, "lblBOMPKVersionValue");
            this.lblBOMPKVersionValue.Name = "lblBOMPKVersionValue";
            // 
            // lblBOMPKVersion
            // 
            resources.ApplyResources(this.lblBOMPKVersion, "lblBOMPKVersion");
            this.lblBOMPKVersion.Name = "lblBOMPKVersion";
            // 
            // lblPKVersionValue
            // 
            resources.ApplyResources(this.lblPKVersionValue, "lblPKVersionValue");
            this.lblPKVersionValue.Name = "lblPKVersionValue";
            // 
            // lblPKVersion
            // 
            resources.ApplyResources(this.lblPKVersion, "lblPKVersion");
            this.lblPKVersion.Name = "lblPKVersion";
            // 
            // pbLineItemImage
            // 
            resources.ApplyResources(this.pbLineItemImage, "pbLineItemImage");
            this.pbLineItemImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pbLineItemImage.Name = "pbLineItemImage";
            this.pbLineItemImage.TabStop = false;
            // 
            // pbLineItemMasterImage
            // 
            resources.ApplyResources(this.pbLineItemMasterImage, "pbLineItemMasterImage");
            this.pbLineItemMasterImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pbLineItemMasterImage.Name = "pbLineItemMasterImage";
            this.pbLineItemMasterImage.TabStop = false;
            // 
            // llSalesOrderNumber
            // 
            resources.ApplyResources(this.llSalesOrderNumber, "llSalesOrderNumber");
            this.llSalesOrderNumber.Name = "llSalesOrderNumber";
            this.llSalesOrderNumber.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.llSalesOrderNumber_LinkClicked);
            // 
            // label14
            // 
            resources.ApplyResources(this.label14, "label14");
            this.label14.Name = "label14";
            // 
            // txtDescription
            // 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.BackColor = System.Drawing.SystemColors.Window;
            this.txtDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.txtDescription.Name = "txtDescription";
            this.txtDescription.ReadOnly = true;
            this.txtDescription.TabStop = false;
            // 
            // lblLineItemNumber
            // 
            resources.ApplyResources(this.lblLineItemNumber, "lblLineItemNumber");
            this.lblLineItemNumber.Name = "lblLineItemNumber";
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // lblLineItemName
            // 
            resources.ApplyResources(this.lblLineItemName, "lblLineItemName");
            this.lblLineItemName.Name = "lblLineItemName";
            // 
            // lblQuantity
            // 
            resources.ApplyResources(this.lblQuantity, "lblQuantity");
            this.lblQuantity.Name = "lblQuantity";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // splitContainerLineItem
            // 
            resources.ApplyResources(this.splitContainerLineItem, "splitContainerLineItem");
            this.splitContainerLineItem.Name = "splitContainerLineItem";
            // 
            // splitContainerLineItem.Panel1
            // 
            this.splitContainerLineItem.Panel1.Controls.Add(this.gbxCommonInfo);
            // 
            // splitContainerLineItem.Panel2
            // 
            this.splitContainerLineItem.Panel2.Controls.Add(this.gbxWOList);
            // 
            // gbxWOList
            // 
            this.gbxWOList.BackColor = System.Drawing.SystemColors.Window;
            this.gbxWOList.Controls.Add(this.dgvWorkOrders);
            this.gbxWOList.Controls.Add(this.toolStripWorkOrder);
            resources.ApplyResources(this.gbxWOList, "gbxWOList");
            this.gbxWOList.Name = "gbxWOList";
            this.gbxWOList.TabStop = false;
            // 
            // dgvWorkOrders
            // 
            this.dgvWorkOrders.AllowUserToAddRows = false;
            this.dgvWorkOrders.AllowUserToDeleteRows = false;
            this.dgvWorkOrders.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvWorkOrders, "dgvWorkOrders");
            this.dgvWorkOrders.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvWorkOrders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvWorkOrders.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chRushRework,
            this.chWONum,
            this.chStatus,
            this.chConfirmed,
            this.chWOQty,
            this.chContainer,
            this.chLocation,
            this.chSubLocation,
            this.chShipMethod,
            this.chTrackingNum,
            this.chPlanCompleteDate,
            this.chPlanShipDate,
            this.chLoadDate,
            this.chInvoicedDate});
            this.dgvWorkOrders.ContextMenuStrip = this.cmsWorkOrders;
            this.dgvWorkOrders.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dgvWorkOrders.Name = "dgvWorkOrders";
            this.dgvWorkOrders.ReadOnly = true;
            this.dgvWorkOrders.RowHeadersVisible = false;
            this.dgvWorkOrders.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvWorkOrders.StandardTab = true;
            this.dgvWorkOrders.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvWorkOrders_CellDoubleClick);
            this.dgvWorkOrders.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvWorkOrders_CellMouseDown);
            this.dgvWorkOrders.SelectionChanged += new System.EventHandler(this.dgvWorkOrders_SelectionChanged);
            // 
            // cmsWorkOrders
            // 
            this.cmsWorkOrders.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.detailsToolStripMenuItem,
            this.changeStatusToolStripMenuItem,
            this.rushToolStripMenuItem,
            this.removeRushToolStripMenuItem,
            this.reworkToolStripMenuItem,
            this.backOrderToolStripMenuItem,
            this.tsSeparatorMenuItem,
            this.confirmToolStripMenuItem,
            this.cancelToolStripMenuItem});
            this.cmsWorkOrders.Name = "cmsWorkOrders";
            resources.ApplyResources(this.cmsWorkOrders, "cmsWorkOrders");
            // 
            // detailsToolStripMenuItem
            // 
            this.detailsToolStripMenuItem.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPInfo;
            this.detailsToolStripMenuItem.Name = "detailsToolStripMenuItem";
            resources.ApplyResources(this.detailsToolStripMenuItem, "detailsToolStripMenuItem");
            this.detailsToolStripMenuItem.Click += new System.EventHandler(this.detailsToolStripMenuItem_Click);
            // 
            // changeStatusToolStripMenuItem
            // 
            this.changeStatusToolStripMenuItem.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPEdit;
            this.changeStatusToolStripMenuItem.Name = "changeStatusToolStripMenuItem";
            resources.ApplyResources(this.changeStatusToolStripMenuItem, "changeStatusToolStripMenuItem");
            this.changeStatusToolStripMenuItem.Click += new System.EventHandler(this.changeStatusToolStripMenuItem_Click);
            // 
            // rushToolStripMenuItem
            // 
            this.rushToolStripMenuItem.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPRush;
            this.rushToolStripMenuItem.Name = "rushToolStripMenuItem";
            resources.ApplyResources(this.rushToolStripMenuItem, "rushToolStripMenuItem");
            this.rushToolStripMenuItem.Click += new System.EventHandler(this.mnuMarkWorkOrderRushOrRemoveRush_Click);
            // 
            // removeRushToolStripMenuItem
            // 
            this.removeRushToolStripMenuItem.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPRemoveRush;
            this.removeRushToolStripMenuItem.Name = "removeRushToolStripMenuItem";
            resources.ApplyResources(this.removeRushToolStripMenuItem, "removeRushToolStripMenuItem");
            this.removeRushToolStripMenuItem.Click += new System.EventHandler(this.mnuMarkWorkOrderRushOrRemoveRush_Click);
            // 
            // reworkToolStripMenuItem
            // 
            this.reworkToolStripMenuItem.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPRework;
            this.reworkToolStripMenuItem.Name = "reworkToolStripMenuItem";
            resources.ApplyResources(this.reworkToolStripMenuItem, "reworkToolStripMenuItem");
            this.reworkToolStripMenuItem.Click += new System.EventHandler(this.reworkToolStripMenuItem_Click);
            // 
            // backOrderToolStripMenuItem
            // 
            this.backOrderToolStripMenuItem.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPBackOrder;
            this.backOrderToolStripMenuItem.Name = "backOrderToolStripMenuItem";
            resources.ApplyResources(this.backOrderToolStripMenuItem, "backOrderToolStripMenuItem");
            this.backOrderToolStripMenuItem.Click += new System.EventHandler(this.backOrderToolStripMenuItem_Click);
            // 
            // tsSeparatorMenuItem
            // 
            this.tsSeparatorMenuItem.Name = "tsSeparatorMenuItem";
            resources.ApplyResources(this.tsSeparatorMenuItem, "tsSeparatorMenuItem");
            // 
            // confirmToolStripMenuItem
            // 
            this.confirmToolStripMenuItem.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPChecked;
            this.confirmToolStripMenuItem.Name = "confirmToolStripMenuItem";
            resources.ApplyResources(this.confirmToolStripMenuItem, "confirmToolStripMenuItem");
            this.confirmToolStripMenuItem.Click += new System.EventHandler(this.confirmToolStripMenuItem_Click);
            // 
            // cancelToolStripMenuItem
            // 
            this.cancelToolStripMenuItem.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPCancel;
            this.cancelToolStripMenuItem.Name = "cancelToolStripMenuItem";
            resources.ApplyResources(this.cancelToolStripMenuItem, "cancelToolStripMenuItem");
            this.cancelToolStripMenuItem.Click += new System.EventHandler(this.cancelToolStripMenuItem_Click);
            // 
            // toolStripWorkOrder
            // 
            this.toolStripWorkOrder.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripWorkOrder.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonDetails,
            this.btnChangeStatus,
            this.btnRush,
            this.btnRemoveRush,
            this.btnRework,
            this.btnBackOrder,
            this.tsSeparator,
            this.btnConfirm,
            this.btnCancelConfirm});
            resources.ApplyResources(this.toolStripWorkOrder, "toolStripWorkOrder");
            this.toolStripWorkOrder.Name = "toolStripWorkOrder";
            this.toolStripWorkOrder.Stretch = true;
            // 
            // toolStripButtonDetails
            // 
            this.toolStripButtonDetails.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPInfo;
            resources.ApplyResources(this.toolStripButtonDetails, "toolStripButtonDetails");
            this.toolStripButtonDetails.Name = "toolStripButtonDetails";
            this.toolStripButtonDetails.Click += new System.EventHandler(this.btnWorkOrderDetails_Click);
            // 
            // btnChangeStatus
            // 
            this.btnChangeStatus.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPEdit;
            resources.ApplyResources(this.btnChangeStatus, "btnChangeStatus");
            this.btnChangeStatus.Name = "btnChangeStatus";
            this.btnChangeStatus.Click += new System.EventHandler(this.btnChangeStatus_Click);
            // 
            // btnRush
            // 
            this.btnRush.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPRush;
            resources.ApplyResources(this.btnRush, "btnRush");
            this.btnRush.Name = "btnRush";
            this.btnRush.Click += new System.EventHandler(this.mnuMarkWorkOrderRushOrRemoveRush_Click);
            // 
            // btnRemoveRush
            // 
            this.btnRemoveRush.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPRemoveRush;
            resources.ApplyResources(this.btnRemoveRush, "btnRemoveRush");
            this.btnRemoveRush.Name = "btnRemoveRush";
            this.btnRemoveRush.Click += new System.EventHandler(this.mnuMarkWorkOrderRushOrRemoveRush_Click);
            // 
            // btnRework
            // 
            this.btnRework.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPRework;
            resources.ApplyResources(this.btnRework, "btnRework");
            this.btnRework.Name = "btnRework";
            this.btnRework.Click += new System.EventHandler(this.btnRework_Click);
            // 
            // btnBackOrder
            // 
            this.btnBackOrder.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPBackOrder;
            resources.ApplyResources(this.btnBackOrder, "btnBackOrder");
            this.btnBackOrder.Name = "btnBackOrder";
            this.btnBackOrder.Click += new System.EventHandler(this.btnBackOrder_Click);
            // 
            // tsSeparator
            // 
            this.tsSeparator.Name = "tsSeparator";
            resources.ApplyResources(this.tsSeparator, "tsSeparator");
            // 
            // btnConfirm
            // 
            this.btnConfirm.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPConfirmation16;
            resources.ApplyResources(this.btnConfirm, "btnConfirm");
            this.btnConfirm.Name = "btnConfirm";
            this.btnConfirm.Click += new System.EventHandler(this.btnConfirm_Click);
            // 
            // btnCancelConfirm
            // 
            this.btnCancelConfirm.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPCancel;
            resources.ApplyResources(this.btnCancelConfirm, "btnCancelConfirm");
            this.btnCancelConfirm.Name = "btnCancelConfirm";
            this.btnCancelConfirm.Click += new System.EventHandler(this.btnCancelConfirm_Click);
            // 
            // dataGridViewTextBoxColumn1
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            // 
            // dataGridViewTextBoxColumn2
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            // 
            // dataGridViewTextBoxColumn3
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            // 
            // dataGridViewTextBoxColumn4
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            // 
            // dataGridViewTextBoxColumn5
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            // 
            // dataGridViewTextBoxColumn6
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
            this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
            // 
            // dataGridViewTextBoxColumn7
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn7, "dataGridViewTextBoxColumn7");
            this.dataGridViewTextBoxColumn7.Name = "dataGridViewTextBoxColumn7";
            // 
            // dataGridViewTextBoxColumn8
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn8, "dataGridViewTextBoxColumn8");
            this.dataGridViewTextBoxColumn8.Name = "dataGridViewTextBoxColumn8";
            // 
            // dataGridViewTextBoxColumn9
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn9, "dataGridViewTextBoxColumn9");
            this.dataGridViewTextBoxColumn9.Name = "dataGridViewTextBoxColumn9";
            // 
            // dataGridViewTextBoxColumn10
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn10, "dataGridViewTextBoxColumn10");
            this.dataGridViewTextBoxColumn10.Name = "dataGridViewTextBoxColumn10";
            // 
            // dataGridViewTextBoxColumn11
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn11, "dataGridViewTextBoxColumn11");
            this.dataGridViewTextBoxColumn11.Name = "dataGridViewTextBoxColumn11";
            // 
            // dataGridViewTextBoxColumn12
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn12, "dataGridViewTextBoxColumn12");
            this.dataGridViewTextBoxColumn12.Name = "dataGridViewTextBoxColumn12";
            // 
            // chRushRework
            // 
            resources.ApplyResources(this.chRushRework, "chRushRework");
            this.chRushRework.Name = "chRushRework";
            this.chRushRework.ReadOnly = true;
            this.chRushRework.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // chWONum
            // 
            resources.ApplyResources(this.chWONum, "chWONum");
            this.chWONum.Name = "chWONum";
            this.chWONum.ReadOnly = true;
            // 
            // chStatus
            // 
            resources.ApplyResources(this.chStatus, "chStatus");
            this.chStatus.Name = "chStatus";
            this.chStatus.ReadOnly = true;
            // 
            // chConfirmed
            // 
            resources.ApplyResources(this.chConfirmed, "chConfirmed");
            this.chConfirmed.Name = "chConfirmed";
            this.chConfirmed.ReadOnly = true;
            // 
            // chWOQty
            // 
            resources.ApplyResources(this.chWOQty, "chWOQty");
            this.chWOQty.Name = "chWOQty";
            this.chWOQty.ReadOnly = true;
            // 
            // chContainer
            // 
            resources.ApplyResources(this.chContainer, "chContainer");
            this.chContainer.Name = "chContainer";
            this.chContainer.ReadOnly = true;
            // 
            // chLocation
            // 
            resources.ApplyResources(this.chLocation, "chLocation");
            this.chLocation.Name = "chLocation";
            this.chLocation.ReadOnly = true;
            // 
            // chSubLocation
            // 
            resources.ApplyResources(this.chSubLocation, "chSubLocation");
            this.chSubLocation.Name = "chSubLocation";
            this.chSubLocation.ReadOnly = true;
            // 
            // chShipMethod
            // 
            resources.ApplyResources(this.chShipMethod, "chShipMethod");
            this.chShipMethod.Name = "chShipMethod";
            this.chShipMethod.ReadOnly = true;
            // 
            // chTrackingNum
            // 
            resources.ApplyResources(this.chTrackingNum, "chTrackingNum");
            this.chTrackingNum.Name = "chTrackingNum";
            this.chTrackingNum.ReadOnly = true;
            // 
            // chPlanCompleteDate
            // 
            resources.ApplyResources(this.chPlanCompleteDate, "chPlanCompleteDate");
            this.chPlanCompleteDate.Name = "chPlanCompleteDate";
            this.chPlanCompleteDate.ReadOnly = true;
            // 
            // chPlanShipDate
            // 
            resources.ApplyResources(this.chPlanShipDate, "chPlanShipDate");
            this.chPlanShipDate.Name = "chPlanShipDate";
            this.chPlanShipDate.ReadOnly = true;
            // 
            // chLoadDate
            // 
            resources.ApplyResources(this.chLoadDate, "chLoadDate");
            this.chLoadDate.Name = "chLoadDate";
            this.chLoadDate.ReadOnly = true;
            // 
            // chInvoicedDate
            // 
            resources.ApplyResources(this.chInvoicedDate, "chInvoicedDate");
            this.chInvoicedDate.Name = "chInvoicedDate";
            this.chInvoicedDate.ReadOnly = true;
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainerLineItem);
            this.Name = "TrackingDisplayLineItemControl";
            this.gbxCommonInfo.ResumeLayout(false);
            this.gbxCommonInfo.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pbLineItemImage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pbLineItemMasterImage)).EndInit();
            this.splitContainerLineItem.Panel1.ResumeLayout(false);
            this.splitContainerLineItem.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerLineItem)).EndInit();
            this.splitContainerLineItem.ResumeLayout(false);
            this.gbxWOList.ResumeLayout(false);
            this.gbxWOList.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvWorkOrders)).EndInit();
            this.cmsWorkOrders.ResumeLayout(false);
            this.toolStripWorkOrder.ResumeLayout(false);
            this.toolStripWorkOrder.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

    }
}
