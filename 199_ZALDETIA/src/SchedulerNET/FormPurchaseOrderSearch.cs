// FormPurchaseOrderSearch (opened by 009's Form1, the purchasing menu): finds purchase orders by number, sales order
// (quote) number, vendor and order date (BaseDataAccess.SearchForPONumber) and asks its owner, through
// DisplayPurchaseOrder, to open the chosen one in the purchase order window.
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.CommonLibrary.Purchasing;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>Opens (or activates) the purchase order window for an order; null when it could not be opened.</summary>
    public delegate FormEditPurchaseOrder DisplayPurchaseOrderFormHandler(DisplayPurchaseOrderEventInfo info);

    /// <summary>
    /// Search window whose only output is the DisplayPurchaseOrder event; the vendor list is loaded
    /// once in the constructor, and results are reloaded on every search.
    /// </summary>
    public class FormPurchaseOrderSearch : Form
    {
        /// <summary>
        /// Raised only from OpenSelected and only when a handler is attached. The form or null that
        /// the handler returns is not used here.
        /// </summary>
        public event DisplayPurchaseOrderFormHandler DisplayPurchaseOrder;

        /// <summary>Whether the window was maximized before it was minimized (its owner restores it so).</summary>
        public bool WasMaximized { get; private set; }

        private readonly BaseDataAccess m_oDataAccess;
        private readonly TextBox txtPONumber = new TextBox();
        private readonly TextBox txtSONumber = new TextBox();
        private readonly ComboBox cboVendor = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly CheckBox chkDates = new CheckBox { Text = "Ordered between" };
        private readonly DateTimePicker dtpStart = new DateTimePicker { Format = DateTimePickerFormat.Short };
        private readonly DateTimePicker dtpEnd = new DateTimePicker { Format = DateTimePickerFormat.Short };
        private readonly ListView lvResults = new ListView { View = System.Windows.Forms.View.Details, FullRowSelect = true, MultiSelect = false };

        public FormPurchaseOrderSearch(Icon icon, BaseDataAccess dataAccess, SchedulerConfiguration configuration, clsApplicationObject appObject)
        {
            if (icon != null)
                Icon = icon;
            m_oDataAccess = dataAccess;
            Text = "Search Purchase Orders";
            ClientSize = new Size(700, 420);
            Label lblPO = new Label { Text = "PO #:", AutoSize = true, Location = new Point(8, 12) };
            txtPONumber.SetBounds(90, 8, 120, 21);
            Label lblSO = new Label { Text = "Quote #:", AutoSize = true, Location = new Point(230, 12) };
            txtSONumber.SetBounds(300, 8, 120, 21);
            Label lblVendor = new Label { Text = "Vendor:", AutoSize = true, Location = new Point(8, 42) };
            cboVendor.SetBounds(90, 38, 330, 21);
            chkDates.SetBounds(8, 68, 120, 21);
            dtpStart.SetBounds(130, 68, 110, 21);
            dtpEnd.SetBounds(250, 68, 110, 21);
            // The range defaults to the last month: the start picker goes back one month and the
            // end picker keeps its default of today.
            dtpStart.Value = DateTime.Today.AddMonths(-1);
            Button btnSearch = new Button { Text = "Search" };
            btnSearch.SetBounds(440, 36, 90, 25);
            Button btnOpen = new Button { Text = "Open" };
            btnOpen.SetBounds(590, 385, 100, 28);
            btnOpen.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            lvResults.SetBounds(8, 100, 684, 278);
            lvResults.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvResults.Columns.Add("PO #", 80);
            lvResults.Columns.Add("Vendor", 180);
            lvResults.Columns.Add("Ship to", 150);
            lvResults.Columns.Add("Ordered", 90);
            lvResults.Columns.Add("Expected", 90);
            lvResults.Columns.Add("Type", 70);
            Controls.AddRange(new Control[] { lblPO, txtPONumber, lblSO, txtSONumber, lblVendor, cboVendor, chkDates, dtpStart, dtpEnd, btnSearch, lvResults, btnOpen });
            // Pressing Enter in any field runs the search.
            AcceptButton = btnSearch;
            btnSearch.Click += delegate { Search(); };
            btnOpen.Click += delegate { OpenSelected(); };
            lvResults.DoubleClick += delegate { OpenSelected(); };
            // A minimized state changes nothing, so WasMaximized keeps the state from before minimizing.
            Resize += delegate
            {
                if (WindowState == FormWindowState.Maximized)
                    WasMaximized = true;
                else if (WindowState == FormWindowState.Normal)
                    WasMaximized = false;
            };

            // The placeholder sits at index 0 and is a plain string, so Search turns it into
            // vendor ID 0. Real vendors are added only when a data access object is given.
            cboVendor.Items.Add("--Not selected--");
            cboVendor.SelectedIndex = 0;
            if (dataAccess != null)
                foreach (VendorLimitedInfo vendor in dataAccess.GetAllVendorsLimitedInfo())
                    cboVendor.Items.Add(vendor);
        }

        private void Search()
        {
            POSearchData search = new POSearchData();
            search.PONumber = txtPONumber.Text.Trim();
            search.SONumber = txtSONumber.Text.Trim();
            VendorLimitedInfo vendor = cboVendor.SelectedItem as VendorLimitedInfo;
            // Any selection that is not a VendorLimitedInfo, which includes the placeholder,
            // searches with VendorID 0.
            search.VendorID = vendor != null ? vendor.ID : 0;
            // Dates are sent only when the box is ticked. Otherwise StartDate and EndDate keep
            // whatever POSearchData starts with.
            if (chkDates.Checked)
            {
                search.StartDate = dtpStart.Value.Date;
                // The end day is made inclusive by moving it to the last second of that day: the
                // chosen date plus one day, minus one second, gives 23:59:59 on the chosen day.
                search.EndDate = dtpEnd.Value.Date.AddDays(1).AddSeconds(-1);
            }
            Cursor = Cursors.WaitCursor;
            // The old rows are cleared before querying. The finally block restores the cursor even
            // if SearchForPONumber throws, and the list is then left empty.
            try
            {
                lvResults.Items.Clear();
                foreach (POLimitedInfo po in m_oDataAccess.SearchForPONumber(search))
                {
                    ListViewItem item = new ListViewItem(po.PONumber);
                    item.SubItems.Add(po.Vendor);
                    item.SubItems.Add(po.Branch);
                    // A DateTime.MinValue date is treated as unset and shown as a blank cell
                    // rather than as the minimum date.
                    item.SubItems.Add(po.PurchaseDate == DateTime.MinValue ? string.Empty : po.PurchaseDate.ToShortDateString());
                    item.SubItems.Add(po.ExpectedDate == DateTime.MinValue ? string.Empty : po.ExpectedDate.ToShortDateString());
                    item.SubItems.Add(po.IsStock ? "Stock" : "Special");
                    // The row keeps its POLimitedInfo in Tag so OpenSelected can build the event
                    // without querying again.
                    item.Tag = po;
                    lvResults.Items.Add(item);
                }
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        private void OpenSelected()
        {
            // The method does nothing with no selection or no subscriber. MultiSelect is off, so
            // index 0 is the single chosen row.
            if (lvResults.SelectedItems.Count == 0 || DisplayPurchaseOrder == null)
                return;
            POLimitedInfo po = (POLimitedInfo)lvResults.SelectedItems[0].Tag;
            DisplayPurchaseOrder(new DisplayPurchaseOrderEventInfo(po.ID, po.IsStock, false, po.Vendor, po.Branch, null, null));
        }
    }
}
