// PurchaseOrderControlRevised (used by FormEditPurchaseOrder, the purchase order window). The purchase order editor:
// the vendor (only vendors that supply every part of a new order), the ship-to branch, the expected date, the comment
// and the parts to buy; parts are added through the owner's searches (AddPurchasedPart), saved with
// BaseDataAccess.SavePurchaseOrder and printed with the stored purchase order reports.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Purchasing;
using ZALDETIA.InventoryManager;
using ZALDETIA.InventoryManager.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>Asks the owner to let the user pick parts to add; true when some were added.</summary>
    public delegate bool AddPurchasedPartHandler(string selectedVendor, string selectedLocation, bool isStock, int vendorID, List<POVendor> availableVendors);

    /// <summary>
    /// Every member except PrintPurchaseOrder dereferences m_oPurchaseOrder or m_oDataAccess
    /// without a check, and both are set in Initialize. Initialize must therefore run before parts
    /// are added, removed, refreshed or saved.
    /// </summary>
    public class PurchaseOrderControlRevised : UserControl
    {
        public event AddPurchasedPartHandler AddPurchasedPart;

        private readonly ComboBox cboVendor = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly ComboBox cboShipTo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
        /// <summary>
        /// The expected date picker is public, so owners can read or set it directly. Save reads
        /// only its date part.
        /// </summary>
        public DateTimePicker dtpExpectedDate = new DateTimePicker { Format = DateTimePickerFormat.Short };
        private readonly TextBox txtComment = new TextBox();
        private readonly ListView lvParts = new ListView { View = System.Windows.Forms.View.Details, FullRowSelect = true };
        private readonly Button btnAddParts = new Button { Text = "Add Parts..." };
        private readonly Button btnRemove = new Button { Text = "Remove" };
        private readonly Button btnSave = new Button { Text = "Save" };
        private readonly Button btnPrint = new Button { Text = "Print" };
        private readonly Button btnCancel = new Button { Text = "Cancel" };

        private BaseDataAccess m_oDataAccess;
        private PurchaseOrder m_oPurchaseOrder;
        private List<POVendor> m_lVendors = new List<POVendor>();
        private BranchList m_lBranches = new BranchList();
        private Icon m_icon;

        public PurchaseOrderControlRevised()
        {
            Size = new Size(720, 460);
            Label lblVendor = new Label { Text = "Vendor:", AutoSize = true, Location = new Point(8, 12) };
            cboVendor.SetBounds(90, 8, 250, 21);
            Label lblShipTo = new Label { Text = "Ship to:", AutoSize = true, Location = new Point(360, 12) };
            cboShipTo.SetBounds(430, 8, 270, 21);
            Label lblExpected = new Label { Text = "Expected:", AutoSize = true, Location = new Point(8, 42) };
            dtpExpectedDate.SetBounds(90, 38, 120, 21);
            Label lblComment = new Label { Text = "Comment:", AutoSize = true, Location = new Point(8, 72) };
            txtComment.SetBounds(90, 68, 610, 21);
            lvParts.SetBounds(8, 100, 692, 310);
            lvParts.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvParts.Columns.Add("Part", 140);
            lvParts.Columns.Add("Description", 260);
            lvParts.Columns.Add("Vendor part", 120);
            lvParts.Columns.Add("Quantity", 80);
            lvParts.Columns.Add("Unit cost", 80);
            Button[] buttons = { btnAddParts, btnRemove, btnPrint, btnSave, btnCancel };
            for (int i = 0; i < buttons.Length; i++)
            {
                // The first two buttons anchor left at x 8 and 103. The other three anchor right
                // at x 435, 530 and 625, so the last 88-pixel button ends at 713 inside the 720
                // width.
                buttons[i].SetBounds(i < 2 ? 8 + i * 95 : 720 - (5 - i) * 95, 420, 88, 28);
                buttons[i].Anchor = AnchorStyles.Bottom | (i < 2 ? AnchorStyles.Left : AnchorStyles.Right);
            }
            Controls.AddRange(new Control[] { lblVendor, cboVendor, lblShipTo, cboShipTo, lblExpected, dtpExpectedDate, lblComment, txtComment, lvParts });
            Controls.AddRange(buttons);
            btnAddParts.Click += delegate { OnAddParts(); };
            btnRemove.Click += delegate { RemoveSelectedParts(); };
            btnSave.Click += delegate { Save(); };
            btnPrint.Click += delegate { PrintPurchaseOrder(); };
            btnCancel.Click += delegate { CloseParent(DialogResult.Cancel); };
            // Printing starts disabled and is turned on only through SetPrintSecurity.
            btnPrint.Enabled = false;
        }

        /// <summary>
        /// For a new order, set this before Initialize, which copies it into the order and then
        /// reads it back from the order.
        /// </summary>
        public bool IsStock { get; set; }
        public bool InternalRequisition { get; set; }

        /// <summary>Whether the user may send the order as an electronic file (kept for the print step).</summary>
        public bool SetElectronicFileSecurity { get; set; }

        /// <summary>Whether the user may print the order.</summary>
        public bool SetPrintSecurity
        {
            // The print permission lives only in the button's Enabled state and has no separate
            // field.
            get { return btnPrint.Enabled; }
            set { btnPrint.Enabled = value; }
        }

        public PurchaseOrder PurchaseOrder
        {
            get { return m_oPurchaseOrder; }
        }

        /// <summary>Opens an existing order (purchaseOrderID not 0) or starts a new one from the given part groups.</summary>
        public void Initialize(List<PurchasedPartsGroup> purchasedPartsGroups, BaseDataAccess dataAccess, int purchaseOrderID,
            string selectedVendor, string selectedLocation, bool isReorder, int lockID, ArrayList inventoryItems, Icon icon, clsApplicationObject appObject)
        {
            m_oDataAccess = dataAccess;
            m_icon = icon;
            // If an ID is given but loading returns null, a new order is started. In that case
            // purchaseOrderID is not 0, so the vendor and branch lists are not narrowed to the
            // items.
            m_oPurchaseOrder = purchaseOrderID != 0 ? dataAccess.LoadPurchaseOrder(purchaseOrderID, true) : null;
            if (m_oPurchaseOrder == null)
            {
                m_oPurchaseOrder = new PurchaseOrder();
                m_oPurchaseOrder.IsStock = IsStock;
                m_oPurchaseOrder.PurchaseDate = DateTime.Today;
                m_oPurchaseOrder.ExpectedDate = DateTime.Today;
                // The caller's list is copied, so adding or removing parts here does not change
                // it. The group objects themselves are shared.
                m_oPurchaseOrder.PurchasedPartsGroups = new List<PurchasedPartsGroup>(purchasedPartsGroups ?? new List<PurchasedPartsGroup>());
            }
            // For a loaded order, IsStock now follows the stored order and ignores any earlier
            // setting.
            IsStock = m_oPurchaseOrder.IsStock;
            txtComment.Text = m_oPurchaseOrder.Comment ?? string.Empty;
            // The picker rejects values below MinDate. An unset DateTime.MinValue expected date is
            // skipped and leaves the picker at its default.
            if (m_oPurchaseOrder.ExpectedDate > dtpExpectedDate.MinDate)
                dtpExpectedDate.Value = m_oPurchaseOrder.ExpectedDate;

            // A new stock order may only go to a vendor that supplies all its items; an existing one keeps its vendor.
            List<int> itemMasterIDs = purchaseOrderID == 0 && IsStock ? m_oPurchaseOrder.PurchasedPartsGroups.Where(g => g.ItemMasterID != 0).Select(g => g.ItemMasterID).ToList() : new List<int>();
            // itemMasterIDs is empty for an existing order, a non-stock order, or a stock order
            // whose groups all have ItemMasterID 0.
            m_lVendors = dataAccess.GetVendorsForItemMasters(itemMasterIDs);
            cboVendor.Items.Clear();
            foreach (POVendor vendor in m_lVendors)
            {
                cboVendor.Items.Add(vendor);
                // A stored vendor ID wins. Only an order with VendorID 0 falls back to matching
                // the name passed in, and if several names match, the last one stays selected.
                if (vendor.VendorID == m_oPurchaseOrder.VendorID || (m_oPurchaseOrder.VendorID == 0 && vendor.Name == selectedVendor))
                    cboVendor.SelectedItem = vendor;
            }

            // Ship to: a branch every item of a new stock order is kept at.
            m_lBranches = dataAccess.GetAllLocation(false, LocationType.Generic);
            // For example, with 5 branches and 3 items this can make up to 15 GetInventoryItem
            // calls, and All stops at the first miss. An item that cannot be loaded as an
            // InventoryItem removes every branch.
            if (itemMasterIDs.Count > 0)
            {
                BranchList common = new BranchList();
                common.AddRange(m_lBranches.Where(b => itemMasterIDs.All(id => dataAccess.GetInventoryItem(id) is InventoryItem item && item.ItemLocations.Exists(l => l.BranchID == b.ID))));
                m_lBranches = common;
            }
            cboShipTo.Items.Clear();
            foreach (Branch branch in m_lBranches)
            {
                cboShipTo.Items.Add(branch);
                // This follows the same rule as the vendor: a stored shipping address ID first,
                // then the passed location name only when no ID is stored.
                if (branch.ID == m_oPurchaseOrder.ShippingAddressID || (m_oPurchaseOrder.ShippingAddressID == 0 && branch.Name == selectedLocation))
                    cboShipTo.SelectedItem = branch;
            }
            RefreshParts();
        }

        /// <summary>
        /// Lets the owner detect an empty vendor list, for example when no vendor supplies all the
        /// items of a new stock order.
        /// </summary>
        public bool HasVendors()
        {
            return cboVendor.Items.Count > 0;
        }

        /// <summary>
        /// Lets the owner detect an empty ship-to list after the branch filter in Initialize.
        /// </summary>
        public bool HasBranches()
        {
            return cboShipTo.Items.Count > 0;
        }

        public void HideCancelButton()
        {
            btnCancel.Visible = false;
        }

        /// <summary>Adds part groups to the order, merging those of a part already on it.</summary>
        public void AddPurchasedPartGroups(List<PurchasedPartsGroup> groups, PurchaseOrderType type)
        {
            foreach (PurchasedPartsGroup group in groups)
            {
                // The incoming groups are changed in place: each is stamped with the order type
                // before being merged, and a Stock type also sets the merge's stock flag.
                group.Type = type;
                PurchaseLib.MergePurchasedPartWithPurchasedPartGroup(m_oPurchaseOrder.PurchasedPartsGroups, group, type == PurchaseOrderType.Stock);
            }
            RefreshParts();
        }

        /// <summary>
        /// Rows are rebuilt from the order's list every time, and each row's Tag points at its
        /// group, so the list stays the single source of truth.
        /// </summary>
        private void RefreshParts()
        {
            lvParts.Items.Clear();
            foreach (PurchasedPartsGroup group in m_oPurchaseOrder.PurchasedPartsGroups)
            {
                ListViewItem item = new ListViewItem(group.PartCode ?? string.Empty);
                item.SubItems.Add(group.Description ?? string.Empty);
                item.SubItems.Add(group.VendorPartNumber ?? string.Empty);
                // "0.####" drops trailing zeros and rounds to four places: 3 shows as "3", 2.5 as
                // "2.5", 1.23456 as "1.2346". Cost always shows two decimals.
                item.SubItems.Add(group.Quantity.ToString("0.####"));
                item.SubItems.Add(group.BaseCost.ToString("0.00"));
                item.Tag = group;
                lvParts.Items.Add(item);
            }
        }

        /// <summary>
        /// With no vendor or branch chosen, this passes empty names and vendor ID 0. The handler's
        /// result is ignored, and parts reach the order only through AddPurchasedPartGroups.
        /// </summary>
        private void OnAddParts()
        {
            POVendor vendor = cboVendor.SelectedItem as POVendor;
            Branch branch = cboShipTo.SelectedItem as Branch;
            if (AddPurchasedPart != null)
                AddPurchasedPart(vendor != null ? vendor.Name : string.Empty, branch != null ? branch.Name : string.Empty, IsStock, vendor != null ? vendor.VendorID : 0, m_lVendors);
        }

        private void RemoveSelectedParts()
        {
            // Groups are removed from the order by reference through each row's Tag, then the rows
            // are rebuilt.
            foreach (ListViewItem item in lvParts.SelectedItems)
                m_oPurchaseOrder.PurchasedPartsGroups.Remove((PurchasedPartsGroup)item.Tag);
            RefreshParts();
        }

        private void Save()
        {
            POVendor vendor = cboVendor.SelectedItem as POVendor;
            Branch branch = cboShipTo.SelectedItem as Branch;
            // All three must be present before anything is copied into the order, so a rejected
            // save leaves the order unchanged.
            if (vendor == null || branch == null || m_oPurchaseOrder.PurchasedPartsGroups.Count == 0)
            {
                MessageBox.Show("Choose a vendor and a ship-to location, and add at least one part.", "Purchase Order", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            m_oPurchaseOrder.VendorID = vendor.VendorID;
            m_oPurchaseOrder.ShippingAddressID = branch.ID;
            // Only the date part of the picker is stored.
            m_oPurchaseOrder.ExpectedDate = dtpExpectedDate.Value.Date;
            m_oPurchaseOrder.Comment = txtComment.Text;
            m_oPurchaseOrder.IsStock = IsStock;
            // If saving throws, CloseParent is not reached and the window stays open with the
            // edits still in the order.
            m_oDataAccess.SavePurchaseOrder(m_oPurchaseOrder);
            CloseParent(DialogResult.OK);
        }

        /// <summary>Prints the order with the stored purchase order reports, over the order written out as XML.</summary>
        public void PrintPurchaseOrder()
        {
            if (m_oPurchaseOrder == null)
                return;
            // A new GUID file name in the temp folder keeps separate print runs from sharing a
            // data file. The finally block deletes it even when printing fails.
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() + ".xml");
            try
            {
                // The vendor and ship-to shown in the combos are written as text, not as IDs,
                // together with the order's lines.
                using (StreamWriter writer = new StreamWriter(file, false))
                    new XmlSerializer(typeof(PurchaseOrderPrintData)).Serialize(writer, new PurchaseOrderPrintData(m_oPurchaseOrder, cboVendor.Text, cboShipTo.Text));
                ArrayList reports = m_oDataAccess.GetReports(SchedulerActiveReportTypes.PurchaseOrder, null);
                // When no purchase order reports are stored, nothing is printed and no message is
                // shown.
                if (reports.Count > 0)
                    new ZALDETIA.InventoryManager.CommonLibrary.Reporting(m_oDataAccess, file, null).PrintReports(reports);
            }
            finally
            {
                File.Delete(file);
            }
        }

        private void CloseParent(DialogResult result)
        {
            // Without a containing form this does nothing. Otherwise the result is set before
            // Close so the owner can read it.
            Form form = FindForm();
            if (form != null)
            {
                form.DialogResult = result;
                form.Close();
            }
        }
    }

    /// <summary>The purchase order as its printed reports read it.</summary>
    public class PurchaseOrderPrintData
    {
        /// <summary>
        /// Public fields and a parameterless constructor are what XmlSerializer needs to write this
        /// type for the report data file.
        /// </summary>
        public int PurchaseOrderNumber;
        public string Vendor;
        public string ShipTo;
        public DateTime ExpectedDate;
        public string Comment;
        /// <summary>
        /// Lines is created up front, so it is never null even for an order with no parts.
        /// </summary>
        public List<PurchaseOrderPrintLine> Lines = new List<PurchaseOrderPrintLine>();

        public PurchaseOrderPrintData()
        {
        }

        public PurchaseOrderPrintData(PurchaseOrder po, string vendor, string shipTo)
        {
            PurchaseOrderNumber = po.PurchaseOrderNumber;
            Vendor = vendor;
            ShipTo = shipTo;
            ExpectedDate = po.ExpectedDate;
            Comment = po.Comment;
            foreach (PurchasedPartsGroup group in po.PurchasedPartsGroups)
                Lines.Add(new PurchaseOrderPrintLine { Part = group.PartCode, Description = group.Description, VendorPartNumber = group.VendorPartNumber, Quantity = group.Quantity, UnitCost = group.BaseCost });
        }
    }

    /// <summary>
    /// One line is written for each part group, in the order's list order, with BaseCost as the
    /// unit cost.
    /// </summary>
    public class PurchaseOrderPrintLine
    {
        public string Part;
        public string Description;
        public string VendorPartNumber;
        public double Quantity;
        public double UnitCost;
    }
}
