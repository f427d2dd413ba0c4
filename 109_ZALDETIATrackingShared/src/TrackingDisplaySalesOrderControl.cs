/*
 * Shows one sales order in a WinForms user control: header and address fields in tabs, a grid of
 * its line items, and a lazily loaded grid of quote attachments. A host calls Initialize once with
 * a data-access object and option flags, then calls DisplaySalesOrder for each order; that clears
 * the labels and grid, fills them from the order, and stores the order for later handlers. Each
 * selection change on the line-item grid runs ToggleMenuItems, which recomputes which toolbar
 * buttons and context-menu items are visible or enabled. Actions that need the host, such as
 * unlock, attributes, rush marking and drill-down, are raised as events rather than done here.
 * Attachment binary data is fetched only when the user opens or saves one, then decompressed and
 * written to disk.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.Errorhandler;
using ZALDETIA.TrackingShared.Properties;
using ZALDETIA.BOMGenerator.Logic;
using TrackingSharedResources;

namespace ZALDETIA.TrackingShared
{
	public class TrackingDisplaySalesOrderControl : UserControl
	{
        /// <summary>
        /// Raised with the selected line items, gathered in grid display order by menuItem1_Click.
        /// </summary>
        public event UnlockLineItemEvent UnlockLI;
        public event LaunchAttributesFormEvent LaunchAttributes;
        /// <summary>
        /// Raised once for each work order of each selected line item, with the work-order ID and
        /// true to mark rush or false to remove it.
        /// </summary>
        public event MarkWorkOrderRushOrRemoveRush MarkWorkOrderRushOrRemoveRush;
        /// <summary>
        /// Raised after a rush or remove-rush pass so the host can reload the order.
        /// </summary>
        public event EventHandler OnRefresh;
        /// <summary>
        /// Raised only by GetDetails, with DisplayOptions.LineItemDetails and the line item ID as a
        /// string.
        /// </summary>
        public event DrillUpDownEvent DrillDown;

        /// <summary>
        /// Order currently shown; set by DisplaySalesOrder and read by every handler, and it may be
        /// null.
        /// </summary>
        private							SalesOrder						m_oSalesOrder;
        private							bool							m_bUnLockLI;
        /// <summary>
        /// With a set retention bill date, this makes DisplayCommonInfo show the retention toolbar.
        /// </summary>
        private							bool							m_bForceRetentionBillable;
		private							TrackingDataAccess				m_oDataAccess;
		/// <summary>
		/// Controls both the invoiced and the backorder quantity columns together.
		/// </summary>
		private				bool					m_DisplayBackorderQty = false;
		private				bool					m_bShowAggregateQuoteStatuses;
		private						bool						m_AllowEditWorkOrder;
		/// <summary>
		/// Gates the rush buttons and menu items in ToggleMenuItems and the extra hint in the error
		/// dialog.
		/// </summary>
		private						bool						m_FromMP;
		/// <summary>
		/// Error text fetched in DisplayCommonInfo and reused by the link-label click, so the
		/// dialog shows what was current when the order was displayed.
		/// </summary>
		private string _quoteErrorMessage;

		private System.Windows.Forms.TabControl tabControlSalesOrder;
		private System.Windows.Forms.TabPage tabPageCommonInfo;
		private System.Windows.Forms.Label lblSalesOrderNumber;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label lblPurchaseOrderNumber;
		private System.Windows.Forms.Label lblQuoteStatus;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TabPage tabPageCustomerInfo;
		private System.Windows.Forms.GroupBox gbBillingAddress;
        private Label label12;
		private System.Windows.Forms.Label lblBillingFax;
        private Label label11;
		private System.Windows.Forms.Label lblBillingPhone;
        private Label label10;
		private System.Windows.Forms.Label lblBillingCountry;
        private Label label9;
		private System.Windows.Forms.Label lblBillingZipCode;
        private Label label5;
		private System.Windows.Forms.Label lblBillingState;
		private System.Windows.Forms.Label lblBillingCity;
		private System.Windows.Forms.Label lblBillingAddress3;
		private System.Windows.Forms.Label lblBillingAddress2;
		private System.Windows.Forms.Label lblBillingAddress1;
		private System.Windows.Forms.Label lblBillingName;
		private System.Windows.Forms.GroupBox gbShippingAddress;
        private Label label8;
        private Label label7;
        private Label label6;
        private Label label4;
        private Label label2;
		private System.Windows.Forms.Label lblShippingFax;
		private System.Windows.Forms.Label lblShippingPhone;
		private System.Windows.Forms.Label lblShippingCountry;
		private System.Windows.Forms.Label lblShippingZipCode;
		private System.Windows.Forms.Label lblShippingState;
		private System.Windows.Forms.Label lblShippingCity;
		private System.Windows.Forms.Label lblShippingAddress3;
		private System.Windows.Forms.Label lblShippingAddress2;
		private System.Windows.Forms.Label lblShippingAddress1;
		private System.Windows.Forms.Label lblShippingName;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.GroupBox gbxLIList;
		private System.Windows.Forms.DataGridView dgvLineItems;
		private System.Windows.Forms.ToolStrip toolStripLineItem;
		private System.Windows.Forms.ToolStripButton toolStripButtonDetails;
		private System.Windows.Forms.ToolStripButton tsbUnlock;
		private System.Windows.Forms.ToolStripButton tsbAttributes;
		private System.Windows.Forms.DataGridViewImageColumn dataGridViewImageColumn1;
        private ContextMenuStrip contextMenu1;
        private ToolStripMenuItem miDetails;
        private ToolStripMenuItem miUnlockLineItem;
        private ToolStripMenuItem miLineItemConfigurationAttributes;
		private System.Windows.Forms.Panel pnlSalesOrderInfo;
        private ToolStrip tsSalesOrder;
        private ToolStripButton tsbMarkRetentionBillable;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripButton btnSelectAll;
        private ToolStripLabel lblSelect;
        private ToolStripButton btnSelectNone;
        private DataGridViewImageColumn chRushRework;
        private DataGridViewTextBoxColumn chLineItemNum;
        private DataGridViewTextBoxColumn chDescription;
        private DataGridViewTextBoxColumn chQty;
        private DataGridViewTextBoxColumn chInvoicedQty;
        private DataGridViewTextBoxColumn chBackorderQty;
        private DataGridViewTextBoxColumn chStatus;
        private DataGridViewTextBoxColumn chPKVersion;
        private DataGridViewImageColumn chLock;
        private ToolStripMenuItem rushToolStripMenuItem;
        private ToolStripMenuItem removeRushToolStripMenuItem;
        private ToolStripButton btnRush;
        private ToolStripButton btnRemoveRush;
		private LinkLabel linkLblErrorMessage;
   
        /// <summary>
        /// Wrapped attachments for the current order; rebuilt by each LoadAttachments call.
        /// </summary>
        private List<AttachmentView> _attachments = new List<AttachmentView>();
        /// <summary>
        /// Lazy-load flag: reset by DisplaySalesOrder and set by LoadAttachments, so switching to
        /// the attachments tab queries the data layer at most once per displayed order.
        /// </summary>
        private bool _loadedAttachments;
        /// <summary>
        /// Bound to dgvAttachments; the designer columns read its items through their
        /// DataPropertyName values.
        /// </summary>
        private SortableBindingList<AttachmentView> _attachmentsBindingSource;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
		private System.Windows.Forms.TabPage tabPageAttachments;
		private System.Windows.Forms.Button btnSaveAttachment;
		private System.Windows.Forms.Button btnOpenAttachment;
		private DataGridView dgvAttachments;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn8;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn9;
		private DataGridViewTextBoxColumn dataGridViewTextBoxColumn10;
		private System.Windows.Forms.ToolTip toolTip1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn11;
		private System.ComponentModel.IContainer components;
        private DataGridViewTextBoxColumn colDescription;
        private DataGridViewTextBoxColumn colQuoteLine;
        private DataGridViewTextBoxColumn colFileName;
        private DataGridViewTextBoxColumn colCreationDate;

        public TrackingDisplaySalesOrderControl()
		{
			InitializeComponent();
            // The Tag booleans are read by DoMarkWorkOrderRushOrRemoveRush to tell mark-rush
            // (true) from remove-rush (false), since all four items share one click handler.
            rushToolStripMenuItem.Tag = true;
            btnRush.Tag = true;
            removeRushToolStripMenuItem.Tag = false;
            btnRemoveRush.Tag = false;

            using( var graphics = CreateGraphics())
            {
                // Scales the 23-pixel header from a 96 DPI base, for example 23 × 120 / 96 =
                // 28.75, which rounds to 29 at 120 DPI.
                dgvLineItems.ColumnHeadersHeight = Convert.ToInt32((23.0f * graphics.DpiY / 96.0f));
            }
        }

        /// <summary>
        /// Must run before DisplaySalesOrder, because DisplayCommonInfo and ToggleMenuItems use the
        /// data access object and flags stored here.
        /// </summary>
        public void Initialize(TrackingDataAccess tda, bool CanUnlockLI, Color AlternateRowColor, bool DisplayBackQty, 
								bool forceRetentionBillable, bool showAggregateQuoteStatuses, bool AllowEditWorkOrder,
								bool FromMP)
		{
			m_oDataAccess = tda;
			m_DisplayBackorderQty = DisplayBackQty;
			m_bUnLockLI = CanUnlockLI;
            m_bForceRetentionBillable = forceRetentionBillable;
			m_bShowAggregateQuoteStatuses = showAggregateQuoteStatuses;
			m_AllowEditWorkOrder = AllowEditWorkOrder;
			m_FromMP = FromMP;
			// Sets the rush Enabled states and the unlock Visible states; ToggleMenuItems later
			// drives rush visibility and unlock enabling from the selection.
			SetSecurityToControl();
			
			// One style instance is shared by both grids, so the attachment grid's designer-set
			// gray alternate color is replaced by the host's color.
			DataGridViewCellStyle cellStyle = new DataGridViewCellStyle();
			cellStyle.BackColor = AlternateRowColor;
			this.dgvLineItems.AlternatingRowsDefaultCellStyle = cellStyle;
            this.dgvAttachments.AlternatingRowsDefaultCellStyle = cellStyle;
		}

		/// <summary>
		/// Resets the displayed state before a new order is shown, so values from the previous
		/// order never remain when the new order lacks a ship-to or bill-to address.
		/// </summary>
		private void InitializeControls()
		{	
			lblSalesOrderNumber.Text		= "";
			lblPurchaseOrderNumber.Text		= "";
			lblQuoteStatus.Text				= "";
			lblShippingName.Text			= "";
			lblShippingAddress1.Text		= "";
			lblShippingAddress2.Text		= "";
			lblShippingAddress3.Text		= "";
			lblShippingCity.Text			= "";
			lblShippingState.Text			= "";
			lblShippingZipCode.Text			= "";
			lblShippingCountry.Text			= "";
			lblShippingPhone.Text			= "";
			lblShippingFax.Text				= "";
			lblBillingName.Text				= "";
			lblBillingAddress1.Text			= "";
			lblBillingAddress2.Text			= "";
			lblBillingAddress3.Text			= "";
			lblBillingCity.Text				= "";
			lblBillingState.Text			= "";
			lblBillingZipCode.Text			= "";
			lblBillingCountry.Text			= "";
			lblBillingPhone.Text			= "";
			lblBillingFax.Text				= "";
			
			// Column visibility follows the Initialize flag; DisplayLineItems fills these cells
			// only when the flag is set.
			dgvLineItems.Columns["chBackorderQty"].Visible = m_DisplayBackorderQty;
			dgvLineItems.Columns["chInvoicedQty"].Visible = m_DisplayBackorderQty;
			
			dgvLineItems.Rows.Clear();

			//this will remove option for RushRework field from column properties if it was visible before
			//This is required as when Lumber is applied to SO, after unApplying lumber SOController will not contain any line with Rework AND Rush Work.
			//to remove the visibility of RushRework option we are setting visibility determining property to null initially
			chRushRework.DefaultCellStyle.NullValue = null;
		}

        /// <summary>
        /// Entry point for showing an order; null clears the view and hides all rush controls,
        /// because ToggleMenuItems is not run on that path.
        /// </summary>
        public void DisplaySalesOrder(SalesOrder so)
		{
			InitializeControls();
			m_oSalesOrder			= so;
			// Forces a fresh attachment load for the new order the next time the attachments tab
			// is selected.
			_loadedAttachments      = false;

			if (m_oSalesOrder != null)
			{
				DisplayCommonInfo();
				DisplayLineItems();
			}
            else
            {
                btnRush.Visible = false;
                btnRemoveRush.Visible = false;
                rushToolStripMenuItem.Visible = false;
                removeRushToolStripMenuItem.Visible = false;
            }
		}

		/// <summary>
		/// Selects the line item rows that have the given ID
		/// </summary>
		/// <param name="LineItemID">Highlights the line item that have that ID</param>
		public void SelectHighlightedItemonListView(Guid LineItemID)
		{
			// Adds matching rows to the current selection without clearing it; if several rows
			// carry the same ID, each one is selected.
			MarkOneItemLineItemID(LineItemID);                      
		}

		/// <summary>
		/// Reads from the stored order, so it depends on DisplaySalesOrder having been given a
		/// non-null order.
		/// </summary>
		public Guid GetQuoteID()
		{
			return m_oSalesOrder.QuoteID;
		}

		#region Event - related methods

		private void SetSecurityToControl()
		{
			miUnlockLineItem.Visible = m_bUnLockLI;
			tsbUnlock.Visible = m_bUnLockLI;
			btnRush.Enabled = m_AllowEditWorkOrder;
			btnRemoveRush.Enabled = m_AllowEditWorkOrder;
			rushToolStripMenuItem.Enabled = m_AllowEditWorkOrder;
			removeRushToolStripMenuItem.Enabled = m_AllowEditWorkOrder; 
		}

		/// <summary>
		/// Fills the header labels, both addresses, the retention toolbar and the error link from
		/// the stored order; called only when that order is non-null.
		/// </summary>
		private void DisplayCommonInfo()
		{
			lblSalesOrderNumber.Text		= m_oSalesOrder.SalesOrderNumber;
			lblPurchaseOrderNumber.Text		= m_oSalesOrder.PurchaseOrderNumber;
			if (m_bShowAggregateQuoteStatuses)
			{
				// In aggregate mode, a PO_RECEIVED quote that is Scheduled or PARTIALLY_SCHEDULED
				// shows its manufacturing status instead; every other case shows the quote status.
				if((m_oSalesOrder.QuoteStatus == ZALDETIA.CommonLibrary.Quotation.QuoteStatus.PO_RECEIVED) &&
				   (m_oSalesOrder.ManufacturingStatus == ScheduledStatus.Scheduled || m_oSalesOrder.ManufacturingStatus == ScheduledStatus.PARTIALLY_SCHEDULED))
				{
					lblQuoteStatus.Text		= m_oSalesOrder.ManufacturingStatus.ToString();
				}
				else
				{
					lblQuoteStatus.Text		= m_oSalesOrder.QuoteStatus.ToString();
				}
			}
			else
			{
				lblQuoteStatus.Text = m_oSalesOrder.QuoteStatus.ToString();
			}

			// A null address leaves the labels blank, as cleared by InitializeControls.
			if (m_oSalesOrder.ShipTo != null)
			{
				lblShippingName.Text = m_oSalesOrder.ShipTo.Name;
				lblShippingAddress1.Text = m_oSalesOrder.ShipTo.Address1;
				lblShippingAddress2.Text = m_oSalesOrder.ShipTo.Address2;
				lblShippingAddress3.Text = m_oSalesOrder.ShipTo.Address3;
				lblShippingCity.Text = m_oSalesOrder.ShipTo.City;
				lblShippingState.Text = m_oSalesOrder.ShipTo.State;
				lblShippingZipCode.Text = m_oSalesOrder.ShipTo.ZipCode;
				lblShippingCountry.Text = m_oSalesOrder.ShipTo.Country;
				lblShippingPhone.Text = m_oSalesOrder.ShipTo.Phone;
				lblShippingFax.Text = m_oSalesOrder.ShipTo.Fax;
			}

			if (m_oSalesOrder.BillTo != null)
			{
				lblBillingName.Text = m_oSalesOrder.BillTo.Name;
				lblBillingAddress1.Text = m_oSalesOrder.BillTo.Address1;
				lblBillingAddress2.Text = m_oSalesOrder.BillTo.Address2;
				lblBillingAddress3.Text = m_oSalesOrder.BillTo.Address3;
				lblBillingCity.Text = m_oSalesOrder.BillTo.City;
				lblBillingState.Text = m_oSalesOrder.BillTo.State;
				lblBillingZipCode.Text = m_oSalesOrder.BillTo.ZipCode;
				lblBillingCountry.Text = m_oSalesOrder.BillTo.Country;
				lblBillingPhone.Text = m_oSalesOrder.BillTo.Phone;
				lblBillingFax.Text = m_oSalesOrder.BillTo.Fax;
			}
            // The toolbar appears only when a retention bill date is set (not DateTime.MinValue)
            // and the force flag is on; the button is enabled only while that date is after today,
            // so a date of today or earlier shows the button disabled.
            if(m_oSalesOrder.RetentionBillDate != DateTime.MinValue && m_bForceRetentionBillable)
            {
                tsSalesOrder.Visible = true;
                if(m_oSalesOrder.RetentionBillDate > DateTime.Today)
                {
                    tsbMarkRetentionBillable.Enabled = true;
                }
                else
                {
                    tsbMarkRetentionBillable.Enabled = false;
                }
            }
            else
            {
                tsSalesOrder.Visible = false;
            }

			// Queried again on every display; the link shows only for a non-empty message.
			_quoteErrorMessage = m_oDataAccess.GetSalesOrderErrorMessage(m_oSalesOrder.QuoteID);
			linkLblErrorMessage.Visible = !String.IsNullOrEmpty(_quoteErrorMessage);
            
            // Load the attachments when viewing these in the attachments tab
            if(tabControlSalesOrder.SelectedTab == tabPageAttachments)
            {
                LoadAttachments();
            }
        }

        /// <summary>
        /// Fills one grid row per line item, with row i matching LineItems[i] because the rows are
        /// cleared first and then added in order; each row's Tag holds its LineItem for the
        /// handlers.
        /// </summary>
        private void DisplayLineItems()
		{
			dgvLineItems.Rows.Clear();
			if (m_oSalesOrder.LineItems != null)
			{
				// only show rush/rework column if we have items that are
				chRushRework.Visible = false;
				// First pass decides whether the rush/rework column is needed at all, stopping at
				// the first line item that has rush work orders or rework.
				for (int i = 0; i < m_oSalesOrder.LineItems.Count; i++)
				{
					LineItem lineItem = (LineItem) m_oSalesOrder.LineItems[i];
					if (lineItem.HasAnyRushWorkOrders || lineItem.Rework)
					{
						chRushRework.Visible = true;
						break;
					}
				}

				for (int i = 0; i < m_oSalesOrder.LineItems.Count; i++)
				{
					LineItem lineItem = (LineItem) m_oSalesOrder.LineItems[i];
					

					dgvLineItems.Rows.Add();
					// populate rush/rework image if it is visible
					if (chRushRework.Visible)
					{
						// Picks one of three icons: rush with rework, rush only, or rework only;
						// rows with neither keep the column's null value.
						if (lineItem.HasAnyRushWorkOrders)
						{
							if (lineItem.Rework)
							{
								dgvLineItems.Rows[i].Cells["chRushRework"].Value = new Bitmap(Properties.Resources.XPRushRework, 16, 16);
								dgvLineItems.Rows[i].Cells["chRushRework"].ToolTipText = "This line item has at least one work order marked rush and it has reworked assemblies";
							}
							else
							{
								dgvLineItems.Rows[i].Cells["chRushRework"].Value = new Bitmap(Properties.Resources.XPRush, 16, 16);
								dgvLineItems.Rows[i].Cells["chRushRework"].ToolTipText = "This line item has at least one work order marked rush";
							}
						}
						else if (lineItem.Rework)
						{
							dgvLineItems.Rows[i].Cells["chRushRework"].Value = new Bitmap(Properties.Resources.XPRework, 16, 16);
							dgvLineItems.Rows[i].Cells["chRushRework"].ToolTipText = "This line item has at least one work order that has reworked assemblies";
						}
					}

					dgvLineItems.Rows[i].Cells["chLineItemNum"].Value	= lineItem.ToString();
					dgvLineItems.Rows[i].Cells["chDescription"].Value	= lineItem.Description;
					dgvLineItems.Rows[i].Cells["chQty"].Value		    = lineItem.Quantity.ToString();
					dgvLineItems.Rows[i].Cells["chStatus"].Value		= ((ScheduledStatus) lineItem.ManufacturingStatus).ToString();

					// Only CUT_TO_LENGTH and BIRDSOFT line items show a PK version; the others get
					// a single space.
					if (lineItem.ConfiguratorType == ConfiguratorTypes.CUT_TO_LENGTH ||
						lineItem.ConfiguratorType == ConfiguratorTypes.BIRDSOFT)
					{
						// If configurator type is CTL - display PKVersion
						dgvLineItems.Rows[i].Cells["chPKVersion"].Value = lineItem.PKVersion;
					}
					else
					{
						dgvLineItems.Rows[i].Cells["chPKVersion"].Value = " ";
					}
					/* Variable IsReturn is true if it is reversed for canceled Work Order
					 * If canceled work order's Assembly is SHIPPED or COMPLETED then it lineItem should be "LOCKED" by Business Logic*/
					if(lineItem.IsReturn)
					{
						// Stores a small code that dgvLineItems_CellFormatting turns into an icon:
						// 1 is locked, 2 is resolved, and any other value shows blank.
						if(lineItem.LockType == LineItemLockType.LOCKED && lineItem.ProductionStatus == 0)
						{
							/* if lock status is "LOCKED" and production status is 0 we will be showing image of a resolved line item*/
							dgvLineItems.Rows[i].Cells["chLock"].Value	= 2; 	// set image to resolved
						}
						else
						{
							// otherwise we will show the image according to line item production status
							dgvLineItems.Rows[i].Cells["chLock"].Value	= lineItem.ProductionStatus;
						}
					}
					else
					{
						// if it is not reversed, we will show image of A Line Item (how it tracks its work) as it is    
						dgvLineItems.Rows[i].Cells["chLock"].Value		= lineItem.ProductionStatus;
					}

					if (m_DisplayBackorderQty)
					{
						// Example: quantity 10 with 4 invoiced gives a backorder of 6.
						float backOrderQty = lineItem.Quantity - lineItem.InvoicedQuantity;
						dgvLineItems.Rows[i].Cells["chInvoicedQty"].Value		= lineItem.InvoicedQuantity.ToString();
						dgvLineItems.Rows[i].Cells["chBackorderQty"].Value		= backOrderQty.ToString();
					}

					dgvLineItems.Rows[i].Tag		= lineItem;				
				}
				
				dgvLineItems.Refresh();
				// Runs once after the grid is filled so the toolbar matches the initial selection.
				ToggleMenuItems();
			}

		}

		//Mark line item as selected line item
		private void MarkOneItemLineItemID(Guid LineItemID)
		{
			for( int s = 0; s < dgvLineItems.Rows.Count; s++)
			{
				LineItem lineItem = (LineItem) dgvLineItems.Rows[s].Tag;
				if(LineItemID == lineItem.LineItemID)
					dgvLineItems.Rows[s].Selected = true;
			}
		}

		/// <summary>
		/// Acts on the row at index 0 of SelectedRows and raises DrillDown only when that line item
		/// has at least one work order and a handler is attached.
		/// </summary>
		private void GetDetails()
		{
			if (dgvLineItems.SelectedRows.Count > 0)
			{
				LineItem li = (LineItem) dgvLineItems.SelectedRows[0].Tag;

                int numWorkOrders = m_oDataAccess.GetNumWorkOrdersForLineItem(li.LineItemID);
                if(numWorkOrders > 0 && DrillDown != null)
				    DrillDown(DisplayOptions.LineItemDetails, li.LineItemID.ToString());
               
            }
		}

		#region Event Handlers

		private void btnLineItemDetails_Click(object sender, System.EventArgs e)
		{
			GetDetails();
		}

		/// <summary>
		/// Unlock handler for the menu item and, through tsbUnlock_Click, the toolbar button; it
		/// walks Rows rather than SelectedRows so the list sent with UnlockLI is in grid display
		/// order.
		/// </summary>
		private void menuItem1_Click(object sender, System.EventArgs e)
		{
			if (dgvLineItems.SelectedRows.Count > 0)
			{
				List<LineItem> LineItems = new List<LineItem>();
				foreach (DataGridViewRow dr in dgvLineItems.Rows)
				{
					if (dgvLineItems.SelectedRows.Contains( dr ) )
					{
						LineItem li = (LineItem) dr.Tag;
						LineItems.Add(li);
					}
				}
				if (UnlockLI != null)
					UnlockLI(LineItems);
			}
			else
			{
				// Warns the user when nothing is selected instead of raising the event with an
				// empty list.
				MessageBox.Show(TrackingSharedResources.Strings.PleaseSelectAtLeastOneLineitem);
			}
		}

		private void dgvLineItems_SelectionChanged(object sender, System.EventArgs e)
		{
			ToggleMenuItems();
		}
		
		private void dgvLineItems_CellDoubleClick(object sender, DataGridViewCellEventArgs e)
		{
			GetDetails();
		}

		private void miDetails_Click(object sender, System.EventArgs e)
		{
			GetDetails();
		}

		/// <summary>
		/// A right-click on an unselected row replaces the selection with that row so the context
		/// menu acts on it; a right-click inside an existing selection keeps the multi-row
		/// selection, and header clicks (row index -1) are ignored.
		/// </summary>
		private void dgvLineItems_CellMouseDown(object sender, DataGridViewCellMouseEventArgs e)
		{
			if (e.RowIndex > -1 && e.Button == MouseButtons.Right)
			{
				if (!dgvLineItems.Rows[e.RowIndex].Selected)
				{
					dgvLineItems.ClearSelection();
					dgvLineItems.Rows[e.RowIndex].Selected = true;
				}			
			}
		}		

		private void contextMenu1_Popup(object sender, System.EventArgs e)
		{
			ToggleMenuItems();
		}


		private void splitContainer1_SplitterMoved(object sender, SplitterEventArgs e)
		{
			this.Refresh();
		}

		/// <summary>
		/// Collects the selected line items in SelectedRows order and raises LaunchAttributes; with
		/// no handler attached, nothing happens.
		/// </summary>
		private void miLineItemConfigurationAttributes_Click(object sender, System.EventArgs e)
		{
			if (dgvLineItems.SelectedRows.Count > 0)
			{
				if (LaunchAttributes != null)
				{
					var linesList = new List<LineItem>();
					foreach (DataGridViewRow dr in dgvLineItems.SelectedRows)
					{
						LineItem li = (LineItem) dr.Tag;
						linesList.Add(li);
					}
					LaunchAttributes(linesList);
				}
			}
			else
			{
				MessageBox.Show(TrackingSharedResources.Strings.PleaseSelectAtLeastOneLineitem);
			}
		}


		private void tsbUnlock_Click(object sender, System.EventArgs e)
		{
			menuItem1_Click(sender, e);
		}

		private void tsbAttributes_Click(object sender, System.EventArgs e)
		{
			miLineItemConfigurationAttributes_Click(sender, e);
		}
		#endregion //Event Handlers

		/// <summary>
		/// Recomputes toolbar and context-menu states from the current selection; called after each
		/// selection change and after the grid is filled.
		/// </summary>
		private void ToggleMenuItems()
		{
			//Toggle Unlock Line Item (singular), unlock Multiple line item , display details, line item configuration attributes menu items
	        bool singleSelection = false;
            bool rushWorkOrders = false;
            bool nonRushWorkOrders = false;
            bool enableUnLockAndDetails = false;
            bool enableDetail = false;
            bool enableAttributes = false;

            if(dgvLineItems.SelectedRows.Count > 0)
				{
					//check for single selection
				singleSelection = dgvLineItems.SelectedRows.Count == 1 ;
				for (int i = 0; i < dgvLineItems.SelectedRows.Count ; i++)
					{
						LineItem li = (LineItem) dgvLineItems.SelectedRows[i].Tag;
						if (li != null)
						{
						    // Rush flags are ORed over the selection, so one line item with
						    // non-rush work orders is enough to offer Rush, and one with rush work
						    // orders is enough to offer Remove Rush.
						    rushWorkOrders = rushWorkOrders || li.HasAnyRushWorkOrders;
                            nonRushWorkOrders = nonRushWorkOrders || li.HasAnyNonRushWorkOrders;

                            // The first item seeds the flags to true; unlock then stays true only
                            // if each selected item passes the AND below.
                            if (i == 0)
							{
								//Check enable for unlocked line items : all selected line items should support unlock to pass
								enableUnLockAndDetails = true;
                                enableAttributes = true;

                                if(singleSelection)
								{
									//check for enable for display line item details 
									 enableDetail = m_oDataAccess.GetNumWorkOrdersForLineItem(li.LineItemID) > 0;
								} // eof single selection check

							} //eof i==0 - first line item from selection

							// Unlock is enabled if production status is not 0 and line item lock type is unlocked

							enableUnLockAndDetails = ((enableUnLockAndDetails) && (li.ProductionStatus != 0) && (li.LockType == ZALDETIA.CommonLibrary.LineItemLockType.NotLocked) && m_bUnLockLI);
						} //eof not null line item
						else // this should never execute since  line item in selections always have to be non-null
						{
							// we would set both booleans so that both the menu item "Unlock Line Item" and "Mutliple Unlock" are unavailable to user.
                            rushWorkOrders = false;
                            nonRushWorkOrders = false;
                            enableUnLockAndDetails = false;
                            enableDetail = false;
                            enableAttributes = false;
                            break; // we break out of the loop so that we don't have to evaluate any other Line Item in the selection
						}
					} // eof for  each selected line item
				} //eof if non empty line items selection

			// populate rush related controls
            rushToolStripMenuItem.Visible = m_FromMP && nonRushWorkOrders;             
            this.btnRush.Visible = m_FromMP && nonRushWorkOrders; 
            removeRushToolStripMenuItem.Visible = m_FromMP && rushWorkOrders; 
            this.btnRemoveRush.Visible = m_FromMP && rushWorkOrders;

			//Toggle the enable for Multiple Unlock Line Items
			miUnlockLineItem.Visible = enableUnLockAndDetails;
			tsbUnlock.Enabled = enableUnLockAndDetails;

			//Toggle the enable for display line item details context menu item
			toolStripButtonDetails.Enabled = enableDetail;
            miDetails.Visible = enableDetail;

			//Toggle the enable for Display Attributes Menu item
			tsbAttributes.Enabled = enableAttributes;
			miLineItemConfigurationAttributes.Visible = enableAttributes;
		}

		/// <summary>
		/// Turns the integer codes stored by DisplayLineItems into icons at paint time; a null
		/// value is left unchanged.
		/// </summary>
		private void dgvLineItems_CellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
		{
			if (dgvLineItems.Columns[e.ColumnIndex].Name == "chLock")
			{
				if (e.Value != null)
				{
					if (Convert.ToInt32(e.Value) == 1)
					{
						e.Value = new Bitmap(Properties.Resources.XPLocked, 16, 16);
					}
					else if (Convert.ToInt32(e.Value) == 2)
					{
						e.Value = new Bitmap(Properties.Resources.XPCheckedBlue, 16, 16);
					}
					else
					{
						e.Value = Properties.Resources.blank;
					}
				}
			}
		}
		#endregion //Event - related methods

        /// <summary>
        /// Stores the change through the data layer, then sets the in-memory date to today; under
        /// the DisplayCommonInfo rule (date after today) the button then stays disabled on
        /// redisplay too.
        /// </summary>
        private void tsbMarkRetentionBillable_Click(object sender, EventArgs e)
        {
            m_oDataAccess.UpdateRetentionBillDate(m_oSalesOrder.QuoteID);
            m_oSalesOrder.RetentionBillDate = DateTime.Today;
            tsbMarkRetentionBillable.Enabled = false;
        }

        private void btnSelectAll_Click(object sender, EventArgs e)
        {
            dgvLineItems.SelectAll();
        }

        private void btnSelectNone_Click(object sender, EventArgs e)
        {
            dgvLineItems.ClearSelection();
        }

		private void mnuMarkWorkOrderRushOrRemoveRush_Click(object sender, System.EventArgs e)
		{
			DoMarkWorkOrderRushOrRemoveRush(sender);
		}

		/// <summary>
		/// The sender's Tag gives the direction, and the user confirms through the prompt first;
		/// work orders are fetched per selected line item, one event is raised per work order, and
		/// one OnRefresh follows for the whole batch.
		/// </summary>
		private void DoMarkWorkOrderRushOrRemoveRush(object SourceControl)
		{
			if (dgvLineItems.SelectedRows.Count > 0)
			{
				bool rush = Convert.ToBoolean(((ToolStripItem)SourceControl).Tag);
				if (TrackingBusinessLogic.PromptForMarkAsRushOrRemoveRush(rush))
				{
					foreach (DataGridViewRow dr in dgvLineItems.SelectedRows)
					{
					    LineItem lineItem = (LineItem) dr.Tag;
					    List<WorkOrder> workOrders = m_oDataAccess.GetWorkOrdersForLineItem(lineItem.LineItemID);
					    foreach (var workOrder in workOrders)
                        {
                            this.MarkWorkOrderRushOrRemoveRush(workOrder.WorkOrderID, rush);
                        }
                    }
					OnRefresh(null, null);
					
				}
			}
		}

		/// <summary>
		/// Builds the dialog text in fallbacks: the usermessage element if the stored text parses
		/// as XML, else the raw text, else a fixed placeholder.
		/// </summary>
		private void linkLblErrorMessage_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			var errorMessage = _quoteErrorMessage;
            string message = null;
            try
			{
				XmlDocument doc = new XmlDocument();
                doc.LoadXml(errorMessage);
				message = doc.SelectSingleNode("//usermessage")?.InnerText;
            }
			catch
			{
				//ignore errors deserializing, will default to other display methods.
			}

            if (String.IsNullOrEmpty(message))
                message = _quoteErrorMessage;
            if (String.IsNullOrEmpty(message))
                message = "Error message not found";
            // For orders whose number starts with "INT", shown with the FromMP flag set, a hint
            // line is placed before the message.
            if(m_FromMP && m_oSalesOrder != null && m_oSalesOrder.SalesOrderNumber.StartsWith("INT"))
            {
                message = "Internal requisition quotes may be retried in the Internal Requisition view." + Environment.NewLine +
                          Environment.NewLine + message;
            }
            // The message is wrapped in an Exception only to reuse the ErrorHandler dialog; it is
            // disposed after the modal dialog closes.
            ErrorHandler errorMessageDialog = new ErrorHandler(new Exception(message));
            errorMessageDialog.ShowDialog();
            errorMessageDialog.Dispose();
		}

        #region Attachments

        /// <summary>
        /// Lazy load: attachments are queried only the first time the tab is shown for the current
        /// order.
        /// </summary>
        private void tabControlSalesOrder_SelectedIndexChanged(object sender, EventArgs e)
        {
            if(!_loadedAttachments && tabControlSalesOrder.SelectedTab == tabPageAttachments)
            {
                LoadAttachments();
            }
        }

        /// <summary>
        /// Rebuilds the attachment list and rebinds the grid; returns early without touching the
        /// grid when no order is shown.
        /// </summary>
        private void LoadAttachments()
        {
            if(m_oSalesOrder == null)
            {
                return;
            }

            _attachments = new List<AttachmentView>();
            _attachmentsBindingSource = new SortableBindingList<AttachmentView>();
            dgvAttachments.DataSource = null;
            dgvAttachments.AutoGenerateColumns = false;

            List<ZALDETIA.CommonLibrary.Quotation.QuoteAttachmentBase> attachments = m_oDataAccess.GetQuoteAttachments(m_oSalesOrder.QuoteID);
            _attachments = attachments.Select(a => new AttachmentView() { SalesOrder = m_oSalesOrder, Attachment = a }).ToList();
            // Auto-sizing is turned off while items are added and turned back on after binding.
            dgvAttachments.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            dgvAttachments.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            _attachments.ForEach(a => _attachmentsBindingSource.Add(a));
            dgvAttachments.DataSource = _attachmentsBindingSource;
            dgvAttachments.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dgvAttachments.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing;
            _loadedAttachments = true;
        }

        /// <summary>
        /// The designer sets MultiSelect to false, so this list holds at most one attachment.
        /// </summary>
        private void btnOpenAttachment_Click(object sender, EventArgs e)
        {
            // interact with selected attachments
            List<AttachmentView> attachmentViews = GetSelectedAttachments();

            // Load associated binary data for each
            m_oDataAccess.LoadQuoteAttachmentData(attachmentViews.Select(av => av.Attachment).Where(a => !a.DataLoaded).ToList());

            // Check that at least one has data to save
            bool hasData = attachmentViews.Any(av => av.Attachment.AttachmentData != null);

            // If none has data, show error message to user to prevent confusion
            if(!hasData)
            {
                MessageBox.Show(this, "No data was found for the selected attachments", "No attachment data",
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            foreach(AttachmentView attachmentView in attachmentViews)
            {
                ZALDETIA.CommonLibrary.Quotation.QuoteAttachmentBase attachment = attachmentView.Attachment;

                // Download unencoded data to temp file, can't pass a file to the process as it believes the file is still open (locked) - tsk tsk
                // Get file extension
                int lastPeriodIndex = attachment.AttachmentFileName.LastIndexOf('.');
                string fileExtension = attachment.AttachmentFileName.Substring(lastPeriodIndex + 1);

                // Get default file name
                string defaultFileName = ToFileNamePart(GetDefaultFileName(attachment));
                fileExtension = ToFileNamePart(fileExtension);

                // open up temporary file
                string tempPath = System.IO.Path.GetTempPath();
                // The GUID keeps each temp file name unique, for example
                // QuoteS100_Line2_drawing_<guid>.pdf under the temp folder.
                string filePath = String.Format("{0}{1}_{2}.{3}", tempPath, defaultFileName, Guid.NewGuid(), fileExtension);

                // Save attachment data to the temp file
                SaveAttachmentDataToFile(attachment, filePath);

                // Create process using temp file
                Process proc = new Process();
                proc.EnableRaisingEvents = false;
                proc.StartInfo.FileName = filePath;
                // Starts the process with the data file as its file name, so the file opens in
                // whatever the system associates with its extension.
                proc.Start();

                // Show a process started notification to the user
                var formShowBriefly = new Form() { Size = new Size(0, 0) };
                System.Threading.Tasks.Task.Delay(TimeSpan.FromSeconds(4))
                    .ContinueWith((t) => formShowBriefly.Close(), TaskScheduler.FromCurrentSynchronizationContext());

                MessageBox.Show(formShowBriefly, "Process launched to open attachment file. It may take a moment to open.", "Attachment opened");
            }
        }

        /// <summary>
        /// Same load and data check as opening, but each attachment is saved to a path the user
        /// picks in a save dialog; cancelling a dialog skips that attachment.
        /// </summary>
        private void btnSaveAttachment_Click(object sender, EventArgs e)
        {
            List<AttachmentView> attachmentViews = GetSelectedAttachments();

            // Load associated binary data for each
            m_oDataAccess.LoadQuoteAttachmentData(attachmentViews.Select(av => av.Attachment).Where(a => !a.DataLoaded).ToList());

            // Check that at least one has data to save
            bool hasData = attachmentViews.Any(av => av.Attachment?.AttachmentData != null);

            // If none has data, show error message to user to prevent confusion
            if(!hasData)
            {
                MessageBox.Show(this, "No data was found for the selected attachments", "No attachment data",
                    MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }

            foreach(AttachmentView attachmentView in attachmentViews)
            {
                ZALDETIA.CommonLibrary.Quotation.QuoteAttachmentBase attachment = attachmentView.Attachment;

                int lastPeriodIndex = attachment.AttachmentFileName.LastIndexOf('.');
                string fileExtension = attachment.AttachmentFileName.Substring(lastPeriodIndex + 1);

                string defaultFileName = GetDefaultFileName(attachment);

                SaveFileDialog saveDialog = new SaveFileDialog();
                // Example: extension "pdf" gives the filter "pdf files|*.pdf".
                saveDialog.Filter = fileExtension + " files|*." + fileExtension;
                saveDialog.Title = "Save attachment to file";
                saveDialog.FileName = ToFileNamePart(defaultFileName);

                if(saveDialog.ShowDialog() == DialogResult.OK)
                {
                    string filePath = saveDialog.FileName;

                    SaveAttachmentDataToFile(attachment, filePath);
                }
            }
        }

        private string GetDefaultFileName(ZALDETIA.CommonLibrary.Quotation.QuoteAttachmentBase attachment)
        {
            // Set initial file name
            string defaultName = "Quote" + m_oSalesOrder.SalesOrderNumber;

            // Guid.Empty marks a quote-level attachment; if no line item matches, the line part is
            // left out.
            if(attachment.LineItemMasterID != Guid.Empty)
            {
                var lineItem = m_oSalesOrder.LineItems.FirstOrDefault(li => li.LineItemMasterID == attachment.LineItemMasterID);
                if(lineItem != null)
                {
                    defaultName += String.Format("_Line{0}", lineItem.LineItemMasterNumber);
                }
            }

            int lastPeriodIndex = attachment.AttachmentFileName.LastIndexOf('.');
            string actualName = lastPeriodIndex >= 0
                ? attachment.AttachmentFileName.Substring(0, lastPeriodIndex)
                : attachment.AttachmentFileName;

            return defaultName + "_" + actualName;
        }

        /// <summary>
        /// Replaces each character the platform forbids in file names with an underscore, for
        /// example "Spec: v2" becomes "Spec_ v2"; null becomes an empty string.
        /// </summary>
        private static string ToFileNamePart(string value)
        {
            char[] invalidChars = System.IO.Path.GetInvalidFileNameChars();
            return new string((value ?? "").Select(c => invalidChars.Contains(c) ? '_' : c).ToArray());
        }

        /// <summary>
        /// Decompresses the stored attachment bytes and writes them to the path, replacing any
        /// existing file there.
        /// </summary>
        private void SaveAttachmentDataToFile(ZALDETIA.CommonLibrary.Quotation.QuoteAttachmentBase attachment, string path)
        {
            // Strip encoding and unzip the data
            byte[] decompressedData;
            try
            {
                // Get the data already strips encoding
                decompressedData = ZALDETIA.CommonLibrary.Zip.UnZipDataByte(attachment.AttachmentData);
            }
            catch (Exception ex)
            {
                // Execption strioping encoding and/or ziping
                throw new Exception("Attachment data could not be parsed into a file. Data could be corrupt. Try deleting the attachment and reattaching the file in CenterPoint.", ex);
            }

            // Save data to specified file
            System.IO.File.WriteAllBytes(path, decompressedData);
        }

        private List<AttachmentView> GetSelectedAttachments()
        {
            // Reads the bound AttachmentView behind each selected row; OfType drops any row whose
            // bound item is not one.
            return dgvAttachments.SelectedRows.OfType<DataGridViewRow>().Select(r => r.DataBoundItem).OfType<AttachmentView>().ToList();
        }

        // Used to hold attachment object along with its quote or line number
        private class AttachmentView
        {
            public SalesOrder SalesOrder { get; set; }
            public ZALDETIA.CommonLibrary.Quotation.QuoteAttachmentBase Attachment { get; set; }
            public string Description { get { return Attachment?.Description ?? ""; } }
            public string FileName { get { return Attachment?.AttachmentFileName ?? ""; } }
            public DateTime CreationDate { get { return Attachment?.AttachmentCreatedDate ?? DateTime.MinValue; } }
            /// <summary>
            /// Gives "Quote" for quote-level attachments (Guid.Empty master ID), "Line N" when a
            /// line item matches the ID, and an empty string otherwise.
            /// </summary>
            public string QuoteOrLine
            {
                get
                {
                    if(Attachment == null)
                    {
                        return "";
                    }

                    if(Attachment.LineItemMasterID == Guid.Empty)
                    {
                        return "Quote";
                    }

                    // Look for line item with matching ID
                    var lineItem = SalesOrder.LineItems.FirstOrDefault(li => li.LineItemMasterID == Attachment.LineItemMasterID);
                    if(lineItem != null)
                    {
                        return "Line " + lineItem.LineItemMasterNumber;
                    }

                    return "";
                }
            }
        }
        #endregion

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
		{
			// Components created by the designer are disposed only on explicit disposal, not on
			// the finalizer path.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrackingDisplaySalesOrderControl));
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
			this.tabControlSalesOrder = new System.Windows.Forms.TabControl();
            this.tabPageCommonInfo = new System.Windows.Forms.TabPage();
			this.linkLblErrorMessage = new System.Windows.Forms.LinkLabel();
            this.lblSalesOrderNumber = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.lblPurchaseOrderNumber = new System.Windows.Forms.Label();
            this.lblQuoteStatus = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.tabPageCustomerInfo = new System.Windows.Forms.TabPage();
            this.gbBillingAddress = new System.Windows.Forms.GroupBox();
            this.label12 = new System.Windows.Forms.Label();
            this.lblBillingFax = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.lblBillingPhone = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.lblBillingCountry = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.lblBillingZipCode = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.lblBillingState = new System.Windows.Forms.Label();
            this.lblBillingCity = new System.Windows.Forms.Label();
            this.lblBillingAddress3 = new System.Windows.Forms.Label();
            this.lblBillingAddress2 = new System.Windows.Forms.Label();
            this.lblBillingAddress1 = new System.Windows.Forms.Label();
            this.lblBillingName = new System.Windows.Forms.Label();
            this.gbShippingAddress = new System.Windows.Forms.GroupBox();
            this.label8 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.lblShippingFax = new System.Windows.Forms.Label();
            this.lblShippingPhone = new System.Windows.Forms.Label();
            this.lblShippingCountry = new System.Windows.Forms.Label();
            this.lblShippingZipCode = new System.Windows.Forms.Label();
            this.lblShippingState = new System.Windows.Forms.Label();
            this.lblShippingCity = new System.Windows.Forms.Label();
            this.lblShippingAddress3 = new System.Windows.Forms.Label();
            this.lblShippingAddress2 = new System.Windows.Forms.Label();
            this.lblShippingAddress1 = new System.Windows.Forms.Label();
            this.lblShippingName = new System.Windows.Forms.Label();
            this.tabPageAttachments = new System.Windows.Forms.TabPage();
            this.dgvAttachments = new System.Windows.Forms.DataGridView();
            this.colDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colQuoteLine = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colFileName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colCreationDate = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnSaveAttachment = new System.Windows.Forms.Button();
            this.btnOpenAttachment = new System.Windows.Forms.Button();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.pnlSalesOrderInfo = new System.Windows.Forms.Panel();
            this.tsSalesOrder = new System.Windows.Forms.ToolStrip();
            this.tsbMarkRetentionBillable = new System.Windows.Forms.ToolStripButton();
            this.gbxLIList = new System.Windows.Forms.GroupBox();
            this.dgvLineItems = new System.Windows.Forms.DataGridView();
            this.chRushRework = new System.Windows.Forms.DataGridViewImageColumn();
            this.chLineItemNum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chDescription = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chInvoicedQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chBackorderQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chPKVersion = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chLock = new System.Windows.Forms.DataGridViewImageColumn();
            this.contextMenu1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.miDetails = new System.Windows.Forms.ToolStripMenuItem();
            this.miUnlockLineItem = new System.Windows.Forms.ToolStripMenuItem();
            this.miLineItemConfigurationAttributes = new System.Windows.Forms.ToolStripMenuItem();
            this.rushToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeRushToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripLineItem = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonDetails = new System.Windows.Forms.ToolStripButton();
            this.tsbUnlock = new System.Windows.Forms.ToolStripButton();
            this.tsbAttributes = new System.Windows.Forms.ToolStripButton();
            this.btnRush = new System.Windows.Forms.ToolStripButton();
            this.btnRemoveRush = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.lblSelect = new System.Windows.Forms.ToolStripLabel();
            this.btnSelectAll = new System.Windows.Forms.ToolStripButton();
            this.btnSelectNone = new System.Windows.Forms.ToolStripButton();
            this.dataGridViewImageColumn1 = new System.Windows.Forms.DataGridViewImageColumn();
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
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.tabControlSalesOrder.SuspendLayout();
            this.tabPageCommonInfo.SuspendLayout();
            this.tabPageCustomerInfo.SuspendLayout();
            this.gbBillingAddress.SuspendLayout();
            this.gbShippingAddress.SuspendLayout();
            this.tabPageAttachments.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvAttachments)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.pnlSalesOrderInfo.SuspendLayout();
            this.tsSalesOrder.SuspendLayout();
            this.gbxLIList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLineItems)).BeginInit();
            this.contextMenu1.SuspendLayout();
            this.toolStripLineItem.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControlSalesOrder
            // 
            this.tabControlSalesOrder.Controls.Add(this.tabPageCommonInfo);
            this.tabControlSalesOrder.Controls.Add(this.tabPageCustomerInfo);
            this.tabControlSalesOrder.Controls.Add(this.tabPageAttachments);
            resources.ApplyResources(this.tabControlSalesOrder, "tabControlSalesOrder");
            this.tabControlSalesOrder.Name = "tabControlSalesOrder";
            this.tabControlSalesOrder.SelectedIndex = 0;
            this.tabControlSalesOrder.SelectedIndexChanged += new System.EventHandler(this.tabControlSalesOrder_SelectedIndexChanged);
            // 
            // tabPageCommonInfo
            // 
            this.tabPageCommonInfo.Controls.Add(this.linkLblErrorMessage);
            this.tabPageCommonInfo.Controls.Add(this.lblSalesOrderNumber);
            this.tabPageCommonInfo.Controls.Add(this.label1);
            this.tabPageCommonInfo.Controls.Add(this.lblPurchaseOrderNumber);
            this.tabPageCommonInfo.Controls.Add(this.lblQuoteStatus);
            this.tabPageCommonInfo.Controls.Add(this.label13);
            this.tabPageCommonInfo.Controls.Add(this.label3);
            resources.ApplyResources(this.tabPageCommonInfo, "tabPageCommonInfo");
            this.tabPageCommonInfo.Name = "tabPageCommonInfo";
            this.tabPageCommonInfo.UseVisualStyleBackColor = true;
            // 
            // linkLblErrorMessage
            // 
            resources.ApplyResources(this.linkLblErrorMessage, "linkLblErrorMessage");
            this.linkLblErrorMessage.Name = "linkLblErrorMessage";
            this.linkLblErrorMessage.TabStop = true;
            this.linkLblErrorMessage.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLblErrorMessage_LinkClicked);
            // 
            // lblSalesOrderNumber
            // 
            resources.ApplyResources(this.lblSalesOrderNumber, "lblSalesOrderNumber");
            this.lblSalesOrderNumber.Name = "lblSalesOrderNumber";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // lblPurchaseOrderNumber
            // 
            resources.ApplyResources(this.lblPurchaseOrderNumber, "lblPurchaseOrderNumber");
            this.lblPurchaseOrderNumber.Name = "lblPurchaseOrderNumber";
            // 
            // lblQuoteStatus
            // 
            resources.ApplyResources(this.lblQuoteStatus, "lblQuoteStatus");
            this.lblQuoteStatus.Name = "lblQuoteStatus";
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // tabPageCustomerInfo
            // 
            this.tabPageCustomerInfo.Controls.Add(this.gbBillingAddress);
            this.tabPageCustomerInfo.Controls.Add(this.gbShippingAddress);
            resources.ApplyResources(this.tabPageCustomerInfo, "tabPageCustomerInfo");
            this.tabPageCustomerInfo.Name = "tabPageCustomerInfo";
            this.tabPageCustomerInfo.UseVisualStyleBackColor = true;
            // 
            // gbBillingAddress
            // 
            this.gbBillingAddress.Controls.Add(this.label12);
            this.gbBillingAddress.Controls.Add(this.lblBillingFax);
            this.gbBillingAddress.Controls.Add(this.label11);
            this.gbBillingAddress.Controls.Add(this.lblBillingPhone);
            this.gbBillingAddress.Controls.Add(this.label10);
            this.gbBillingAddress.Controls.Add(this.lblBillingCountry);
            this.gbBillingAddress.Controls.Add(this.label9);
            this.gbBillingAddress.Controls.Add(this.lblBillingZipCode);
            this.gbBillingAddress.Controls.Add(this.label5);
            this.gbBillingAddress.Controls.Add(this.lblBillingState);
            this.gbBillingAddress.Controls.Add(this.lblBillingCity);
            this.gbBillingAddress.Controls.Add(this.lblBillingAddress3);
            this.gbBillingAddress.Controls.Add(this.lblBillingAddress2);
            this.gbBillingAddress.Controls.Add(this.lblBillingAddress1);
            this.gbBillingAddress.Controls.Add(this.lblBillingName);
            resources.ApplyResources(this.gbBillingAddress, "gbBillingAddress");
            this.gbBillingAddress.Name = "gbBillingAddress";
            this.gbBillingAddress.TabStop = false;
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // lblBillingFax
            // 
            resources.ApplyResources(this.lblBillingFax, "lblBillingFax");
            this.lblBillingFax.Name = "lblBillingFax";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // lblBillingPhone
            // 
            resources.ApplyResources(this.lblBillingPhone, "lblBillingPhone");
            this.lblBillingPhone.Name = "lblBillingPhone";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // lblBillingCountry
            // 
            resources.ApplyResources(this.lblBillingCountry, "lblBillingCountry");
            this.lblBillingCountry.Name = "lblBillingCountry";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // lblBillingZipCode
            // 
            resources.ApplyResources(this.lblBillingZipCode, "lblBillingZipCode");
            this.lblBillingZipCode.Name = "lblBillingZipCode";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // lblBillingState
            // 
            resources.ApplyResources(this.lblBillingState, "lblBillingState");
            this.lblBillingState.Name = "lblBillingState";
            // 
            // lblBillingCity
            // 
            resources.ApplyResources(this.lblBillingCity, "lblBillingCity");
            this.lblBillingCity.Name = "lblBillingCity";
            // 
            // lblBillingAddress3
            // 
            resources.ApplyResources(this.lblBillingAddress3, "lblBillingAddress3");
            this.lblBillingAddress3.Name = "lblBillingAddress3";
            // 
            // lblBillingAddress2
            // 
            resources.ApplyResources(this.lblBillingAddress2, "lblBillingAddress2");
            this.lblBillingAddress2.Name = "lblBillingAddress2";
            // 
            // lblBillingAddress1
            // 
            resources.ApplyResources(this.lblBillingAddress1, "lblBillingAddress1");
            this.lblBillingAddress1.Name = "lblBillingAddress1";
            // 
            // lblBillingName
            // 
            resources.ApplyResources(this.lblBillingName, "lblBillingName");
            this.lblBillingName.Name = "lblBillingName";
            // 
            // gbShippingAddress
            // 
            this.gbShippingAddress.Controls.Add(this.label8);
            this.gbShippingAddress.Controls.Add(this.label7);
            this.gbShippingAddress.Controls.Add(this.label6);
            this.gbShippingAddress.Controls.Add(this.label4);
            this.gbShippingAddress.Controls.Add(this.label2);
            this.gbShippingAddress.Controls.Add(this.lblShippingFax);
            this.gbShippingAddress.Controls.Add(this.lblShippingPhone);
            this.gbShippingAddress.Controls.Add(this.lblShippingCountry);
            this.gbShippingAddress.Controls.Add(this.lblShippingZipCode);
            this.gbShippingAddress.Controls.Add(this.lblShippingState);
            this.gbShippingAddress.Controls.Add(this.lblShippingCity);
            this.gbShippingAddress.Controls.Add(this.lblShippingAddress3);
            this.gbShippingAddress.Controls.Add(this.lblShippingAddress2);
            this.gbShippingAddress.Controls.Add(this.lblShippingAddress1);
            this.gbShippingAddress.Controls.Add(this.lblShippingName);
            resources.ApplyResources(this.gbShippingAddress, "gbShippingAddress");
            this.gbShippingAddress.Name = "gbShippingAddress";
            this.gbShippingAddress.TabStop = false;
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // lblShippingFax
            // 
            resources.ApplyResources(this.lblShippingFax, "lblShippingFax");
            this.lblShippingFax.Name = "lblShippingFax";
            // 
            // lblShippingPhone
            // 
            resources.ApplyResources(this.lblShippingPhone, "lblShippingPhone");
            this.lblShippingPhone.Name = "lblShippingPhone";
            // 
            // lblShippingCountry
            // 
            resources.ApplyResources(this.lblShippingCountry, "lblShippingCountry");
            this.lblShippingCountry.Name = "lblShippingCountry";
            // 
            // lblShippingZipCode
            // 
            resources.ApplyResources(this.lblShippingZipCode, "lblShippingZipCode");
            this.lblShippingZipCode.Name = "lblShippingZipCode";
            // 
            // lblShippingState
            // 
            resources.ApplyResources(this.lblShippingState, "lblShippingState");
            this.lblShippingState.Name = "lblShippingState";
            // 
            // lblShippingCity
            // 
            resources.ApplyResources(this.lblShippingCity, "lblShippingCity");
            this.lblShippingCity.Name = "lblShippingCity";
            // 
            // lblShippingAddress3
            // 
            resources.ApplyResources(this.lblShippingAddress3, "lblShippingAddress3");
            this.lblShippingAddress3.Name = "lblShippingAddress3";
            // 
            // lblShippingAddress2
            // 
            resources.ApplyResources(this.lblShippingAddress2, "lblShippingAddress2");
            this.lblShippingAddress2.Name = "lblShippingAddress2";
            // 
            // lblShippingAddress1
            // 
            resources.ApplyResources(this.lblShippingAddress1, "lblShippingAddress1");
            this.lblShippingAddress1.Name = "lblShippingAddress1";
            // 
            // lblShippingName
            // 
            resources.ApplyResources(this.lblShippingName, "lblShippingName");
            this.lblShippingName.Name = "lblShippingName";
            // 
            // tabPageAttachments
            // 
            this.tabPageAttachments.Controls.Add(this.dgvAttachments);
            this.tabPageAttachments.Controls.Add(this.btnSaveAttachment);
            this.tabPageAttachments.Controls.Add(this.btnOpenAttachment);
            resources.ApplyResources(this.tabPageAttachments, "tabPageAttachments");
            this.tabPageAttachments.Name = "tabPageAttachments";
            this.tabPageAttachments.UseVisualStyleBackColor = true;
            // 
            // dgvAttachments
            // 
            this.dgvAttachments.AllowUserToAddRows = false;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(224)))), ((int)(((byte)(224)))), ((int)(((byte)(224)))));
            this.dgvAttachments.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            resources.ApplyResources(this.dgvAttachments, "dgvAttachments");
            this.dgvAttachments.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvAttachments.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dgvAttachments.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colDescription,
            this.colQuoteLine,
            this.colFileName,
            this.colCreationDate});
            this.dgvAttachments.MultiSelect = false;
            this.dgvAttachments.Name = "dgvAttachments";
            this.dgvAttachments.ReadOnly = true;
            this.dgvAttachments.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // colDescription
            // 
            this.colDescription.DataPropertyName = "Description";
            resources.ApplyResources(this.colDescription, "colDescription");
            this.colDescription.Name = "colDescription";
            this.colDescription.ReadOnly = true;
            // 
            // colQuoteLine
            // 
            this.colQuoteLine.DataPropertyName = "QuoteOrLine";
            this.colQuoteLine.FillWeight = 40F;
            resources.ApplyResources(this.colQuoteLine, "colQuoteLine");
            this.colQuoteLine.Name = "colQuoteLine";
            this.colQuoteLine.ReadOnly = true;
            // 
            // colFileName
            // 
            this.colFileName.DataPropertyName = "FileName";
            resources.ApplyResources(this.colFileName, "colFileName");
            this.colFileName.Name = "colFileName";
            this.colFileName.ReadOnly = true;
            // 
            // colCreationDate
            // 
            this.colCreationDate.DataPropertyName = "CreationDate";
            this.colCreationDate.FillWeight = 60F;
            resources.ApplyResources(this.colCreationDate, "colCreationDate");
            this.colCreationDate.Name = "colCreationDate";
            this.colCreationDate.ReadOnly = true;
            // 
            // btnSaveAttachment
            // 
            resources.ApplyResources(this.btnSaveAttachment, "btnSaveAttachment");
            this.btnSaveAttachment.Name = "btnSaveAttachment";
            this.toolTip1.SetToolTip(this.btnSaveAttachment, resources.GetString("btnSaveAttachment.ToolTip"));
            this.btnSaveAttachment.UseVisualStyleBackColor = true;
            this.btnSaveAttachment.Click += new System.EventHandler(this.btnSaveAttachment_Click);
            // 
            // btnOpenAttachment
            // 
            resources.ApplyResources(this.btnOpenAttachment, "btnOpenAttachment");
            this.btnOpenAttachment.Name = "btnOpenAttachment";
            this.toolTip1.SetToolTip(this.btnOpenAttachment, resources.GetString("btnOpenAttachment.ToolTip"));
            this.btnOpenAttachment.UseVisualStyleBackColor = true;
            this.btnOpenAttachment.Click += new System.EventHandler(this.btnOpenAttachment_Click);
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.pnlSalesOrderInfo);
            this.splitContainer1.Panel1.Controls.Add(this.tsSalesOrder);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.gbxLIList);
            // 
            // pnlSalesOrderInfo
            // 
            this.pnlSalesOrderInfo.Controls.Add(this.tabControlSalesOrder);
            resources.ApplyResources(this.pnlSalesOrderInfo, "pnlSalesOrderInfo");
            this.pnlSalesOrderInfo.Name = "pnlSalesOrderInfo";
            // 
            // tsSalesOrder
            // 
            this.tsSalesOrder.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.tsSalesOrder.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbMarkRetentionBillable});
            resources.ApplyResources(this.tsSalesOrder, "tsSalesOrder");
            this.tsSalesOrder.Name = "tsSalesOrder";
            // 
            // tsbMarkRetentionBillable
            // 
            resources.ApplyResources(this.tsbMarkRetentionBillable, "tsbMarkRetentionBillable");
            this.tsbMarkRetentionBillable.Name = "tsbMarkRetentionBillable";
            this.tsbMarkRetentionBillable.Click += new System.EventHandler(this.tsbMarkRetentionBillable_Click);
            // 
            // gbxLIList
            // 
            this.gbxLIList.BackColor = System.Drawing.SystemColors.Window;
            this.gbxLIList.Controls.Add(this.dgvLineItems);
            this.gbxLIList.Controls.Add(this.toolStripLineItem);
            resources.ApplyResources(this.gbxLIList, "gbxLIList");
            this.gbxLIList.Name = "gbxLIList";
            this.gbxLIList.TabStop = false;
            // 
            // dgvLineItems
            // 
            this.dgvLineItems.AllowUserToAddRows = false;
            this.dgvLineItems.AllowUserToDeleteRows = false;
            this.dgvLineItems.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvLineItems, "dgvLineItems");
            this.dgvLineItems.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill;
            this.dgvLineItems.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvLineItems.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvLineItems.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chRushRework,
            this.chLineItemNum,
            this.chDescription,
            this.chQty,
            this.chInvoicedQty,
            this.chBackorderQty,
            this.chStatus,
            this.chPKVersion,
            this.chLock});
            this.dgvLineItems.ContextMenuStrip = this.contextMenu1;
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
            dataGridViewCellStyle2.NullValue = null;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dgvLineItems.DefaultCellStyle = dataGridViewCellStyle2;
            this.dgvLineItems.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dgvLineItems.Name = "dgvLineItems";
            this.dgvLineItems.ReadOnly = true;
            this.dgvLineItems.RowHeadersVisible = false;
            this.dgvLineItems.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvLineItems.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvLineItems_CellDoubleClick);
            this.dgvLineItems.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.dgvLineItems_CellFormatting);
            this.dgvLineItems.CellMouseDown += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dgvLineItems_CellMouseDown);
            this.dgvLineItems.SelectionChanged += new System.EventHandler(this.dgvLineItems_SelectionChanged);
            // 
            // chRushRework
            // 
            this.chRushRework.FillWeight = 3.852792F;
            resources.ApplyResources(this.chRushRework, "chRushRework");
            this.chRushRework.Image = ((System.Drawing.Image)(resources.GetObject("chRushRework.Image")));
            this.chRushRework.Name = "chRushRework";
            this.chRushRework.ReadOnly = true;
            // 
            // chLineItemNum
            // 
            this.chLineItemNum.FillWeight = 7.705584F;
            resources.ApplyResources(this.chLineItemNum, "chLineItemNum");
            this.chLineItemNum.Name = "chLineItemNum";
            this.chLineItemNum.ReadOnly = true;
            // 
            // chDescription
            // 
            this.chDescription.FillWeight = 30.82233F;
            resources.ApplyResources(this.chDescription, "chDescription");
            this.chDescription.Name = "chDescription";
            this.chDescription.ReadOnly = true;
            // 
            // chQty
            // 
            this.chQty.FillWeight = 11.55838F;
            resources.ApplyResources(this.chQty, "chQty");
            this.chQty.Name = "chQty";
            this.chQty.ReadOnly = true;
            // 
            // chInvoicedQty
            // 
            this.chInvoicedQty.FillWeight = 15F;
            resources.ApplyResources(this.chInvoicedQty, "chInvoicedQty");
            this.chInvoicedQty.Name = "chInvoicedQty";
            this.chInvoicedQty.ReadOnly = true;
            // 
            // chBackorderQty
            // 
            this.chBackorderQty.FillWeight = 15F;
            resources.ApplyResources(this.chBackorderQty, "chBackorderQty");
            this.chBackorderQty.Name = "chBackorderQty";
            this.chBackorderQty.ReadOnly = true;
            // 
            // chStatus
            // 
            this.chStatus.FillWeight = 15.41117F;
            resources.ApplyResources(this.chStatus, "chStatus");
            this.chStatus.Name = "chStatus";
            this.chStatus.ReadOnly = true;
            // 
            // chPKVersion
            // 
            this.chPKVersion.FillWeight = 10F;
            resources.ApplyResources(this.chPKVersion, "chPKVersion");
            this.chPKVersion.Name = "chPKVersion";
            this.chPKVersion.ReadOnly = true;
            // 
            // chLock
            // 
            this.chLock.FillWeight = 7.705584F;
            resources.ApplyResources(this.chLock, "chLock");
            this.chLock.Name = "chLock";
            this.chLock.ReadOnly = true;
            this.chLock.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            // 
            // contextMenu1
            // 
            this.contextMenu1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.miDetails,
            this.miUnlockLineItem,
            this.miLineItemConfigurationAttributes,
            this.rushToolStripMenuItem,
            this.removeRushToolStripMenuItem});
            this.contextMenu1.Name = "contextMenu1";
            resources.ApplyResources(this.contextMenu1, "contextMenu1");
            // 
            // miDetails
            // 
            this.miDetails.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPInfo;
            this.miDetails.Name = "miDetails";
            resources.ApplyResources(this.miDetails, "miDetails");
            this.miDetails.Click += new System.EventHandler(this.miDetails_Click);
            // 
            // miUnlockLineItem
            // 
            this.miUnlockLineItem.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPUnlocked;
            this.miUnlockLineItem.Name = "miUnlockLineItem";
            resources.ApplyResources(this.miUnlockLineItem, "miUnlockLineItem");
            this.miUnlockLineItem.Click += new System.EventHandler(this.menuItem1_Click);
            // 
            // miLineItemConfigurationAttributes
            // 
            this.miLineItemConfigurationAttributes.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPQuoteAttributes;
            this.miLineItemConfigurationAttributes.Name = "miLineItemConfigurationAttributes";
            resources.ApplyResources(this.miLineItemConfigurationAttributes, "miLineItemConfigurationAttributes");
            this.miLineItemConfigurationAttributes.Click += new System.EventHandler(this.miLineItemConfigurationAttributes_Click);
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
            // toolStripLineItem
            // 
            this.toolStripLineItem.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripLineItem.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonDetails,
            this.tsbUnlock,
            this.tsbAttributes,
            this.btnRush,
            this.btnRemoveRush,
            this.toolStripSeparator1,
            this.lblSelect,
            this.btnSelectAll,
            this.btnSelectNone});
            resources.ApplyResources(this.toolStripLineItem, "toolStripLineItem");
            this.toolStripLineItem.Name = "toolStripLineItem";
            // 
            // toolStripButtonDetails
            // 
            this.toolStripButtonDetails.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPInfo;
            resources.ApplyResources(this.toolStripButtonDetails, "toolStripButtonDetails");
            this.toolStripButtonDetails.Name = "toolStripButtonDetails";
            this.toolStripButtonDetails.Click += new System.EventHandler(this.btnLineItemDetails_Click);
            // 
            // tsbUnlock
            // 
            resources.ApplyResources(this.tsbUnlock, "tsbUnlock");
            this.tsbUnlock.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPUnlocked;
            this.tsbUnlock.Name = "tsbUnlock";
            this.tsbUnlock.Click += new System.EventHandler(this.tsbUnlock_Click);
            // 
            // tsbAttributes
            // 
            resources.ApplyResources(this.tsbAttributes, "tsbAttributes");
            this.tsbAttributes.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPQuoteAttributes;
            this.tsbAttributes.Name = "tsbAttributes";
            this.tsbAttributes.Click += new System.EventHandler(this.tsbAttributes_Click);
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
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // lblSelect
            // 
            this.lblSelect.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPSelect;
            this.lblSelect.Name = "lblSelect";
            resources.ApplyResources(this.lblSelect, "lblSelect");
            // 
            // btnSelectAll
            // 
            this.btnSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.btnSelectAll, "btnSelectAll");
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // btnSelectNone
            // 
            this.btnSelectNone.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.btnSelectNone, "btnSelectNone");
            this.btnSelectNone.Name = "btnSelectNone";
            this.btnSelectNone.Click += new System.EventHandler(this.btnSelectNone_Click);
            // 
            // dataGridViewImageColumn1
            // 
            this.dataGridViewImageColumn1.FillWeight = 10F;
            resources.ApplyResources(this.dataGridViewImageColumn1, "dataGridViewImageColumn1");
            this.dataGridViewImageColumn1.Image = ((System.Drawing.Image)(resources.GetObject("dataGridViewImageColumn1.Image")));
            this.dataGridViewImageColumn1.Name = "dataGridViewImageColumn1";
            this.dataGridViewImageColumn1.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.DataPropertyName = "Description";
            this.dataGridViewTextBoxColumn1.FillWeight = 7.705584F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.DataPropertyName = "AttachmentFileName";
            this.dataGridViewTextBoxColumn2.FillWeight = 30.82233F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.DataPropertyName = "FileName";
            this.dataGridViewTextBoxColumn3.FillWeight = 11.55838F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            // 
            // dataGridViewTextBoxColumn4
            // 
            this.dataGridViewTextBoxColumn4.DataPropertyName = "CreationDate";
            this.dataGridViewTextBoxColumn4.FillWeight = 15F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            // 
            // dataGridViewTextBoxColumn5
            // 
            this.dataGridViewTextBoxColumn5.FillWeight = 15F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            // 
            // dataGridViewTextBoxColumn6
            // 
            this.dataGridViewTextBoxColumn6.FillWeight = 15.41117F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
            this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
            // 
            // dataGridViewTextBoxColumn7
            // 
            this.dataGridViewTextBoxColumn7.FillWeight = 10F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn7, "dataGridViewTextBoxColumn7");
            this.dataGridViewTextBoxColumn7.Name = "dataGridViewTextBoxColumn7";
            // 
            // dataGridViewTextBoxColumn8
            // 
            this.dataGridViewTextBoxColumn8.FillWeight = 15F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn8, "dataGridViewTextBoxColumn8");
            this.dataGridViewTextBoxColumn8.Name = "dataGridViewTextBoxColumn8";
            // 
            // dataGridViewTextBoxColumn9
            // 
            this.dataGridViewTextBoxColumn9.FillWeight = 15.41117F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn9, "dataGridViewTextBoxColumn9");
            this.dataGridViewTextBoxColumn9.Name = "dataGridViewTextBoxColumn9";
            // 
            // dataGridViewTextBoxColumn10
            // 
            this.dataGridViewTextBoxColumn10.FillWeight = 10F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn10, "dataGridViewTextBoxColumn10");
            this.dataGridViewTextBoxColumn10.Name = "dataGridViewTextBoxColumn10";
            // 
            // dataGridViewTextBoxColumn11
            // 
            this.dataGridViewTextBoxColumn11.FillWeight = 10F;
            resources.ApplyResources(this.dataGridViewTextBoxColumn11, "dataGridViewTextBoxColumn11");
            this.dataGridViewTextBoxColumn11.Name = "dataGridViewTextBoxColumn11";
            // 
            // toolTip1
            // 
            this.toolTip1.AutomaticDelay = 200;
            this.toolTip1.AutoPopDelay = 10000;
            this.toolTip1.InitialDelay = 200;
            this.toolTip1.ReshowDelay = 40;
            // 
            // TrackingDisplaySalesOrderControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "TrackingDisplaySalesOrderControl";
            this.tabControlSalesOrder.ResumeLayout(false);
            this.tabPageCommonInfo.ResumeLayout(false);
            this.tabPageCommonInfo.PerformLayout();
            this.tabPageCustomerInfo.ResumeLayout(false);
            this.gbBillingAddress.ResumeLayout(false);
            this.gbBillingAddress.PerformLayout();
            this.gbShippingAddress.ResumeLayout(false);
            this.gbShippingAddress.PerformLayout();
            this.tabPageAttachments.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dgvAttachments)).EndInit();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.pnlSalesOrderInfo.ResumeLayout(false);
            this.tsSalesOrder.ResumeLayout(false);
            this.tsSalesOrder.PerformLayout();
            this.gbxLIList.ResumeLayout(false);
            this.gbxLIList.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvLineItems)).EndInit();
            this.contextMenu1.ResumeLayout(false);
            this.toolStripLineItem.ResumeLayout(false);
            this.toolStripLineItem.PerformLayout();
            this.ResumeLayout(false);

		}
		#endregion
	}
}
