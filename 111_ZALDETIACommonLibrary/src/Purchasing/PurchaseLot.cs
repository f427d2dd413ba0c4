using System;
using System.ComponentModel;
using System.Data;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    /// <summary>
    /// Information of Lot
    /// </summary>
    public class PurchaseLot : INotifyPropertyChanged
    {
        /// <summary>
        /// Occurs when a property value changes.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// ID 0 marks a lot that has not been saved yet. IsNew tests for it, and
        /// SyncPurchaseLotToRow writes DBNull for any ID of 0 or less.
        /// </summary>
        private int m_iID = 0;
        private int m_iItemID;
        private int m_iPurchaseOrderID;
        private double m_fReceivedQuantity;
        private double m_fReceivedCost;
        private double m_fOnHandQuantityAtReception;
        private double m_fPreviousAverageCost;
        private double m_fNewAverageCost;
        /// <summary>
        /// This is the backing row in the PurchaseLots table. The list assigns it, and the lot
        /// never creates one itself.
        /// </summary>
        private DataRow m_drPurchaseLotRow = null;
        /// <summary>
        /// This is the baseline for ReceivedQuantityChange. Loading from a row sets it equal to
        /// ReceivedQuantity, so the change starts at 0.
        /// </summary>
        private double m_fOriginalReceivedQuantity = 0;

        private decimal m_fLandedCost = 0;
        private int m_iPurchasedPartsGroupsID;
        private decimal m_dReceivedServiceCost;
        private int m_iBranchID;
        private decimal m_dStockQuantity;
        private decimal m_dStockQuantityUsed;
        private decimal m_dStockQuantityAvailable;
        private Guid? m_gLastModifiedUserID;
        private string m_sLastModifiedUsername;
        private string m_sVendorInvoiceNumber;
        private bool m_HasUsedPartSequence;
        Boolean m_ToBeDeleted;

        private double m_dDisplayedReceivedQuantity;
        private int? m_iDisplayedReceivedUnitID;
        private string m_sDisplayedReceivedUnit;

        // Lot date
        private DateTime m_dtLotCreationDate = DateTime.Now;

        // Convert quantity to display
        private double m_dDisplayedReceivedUnitConversionFactor = 1;

        /// <summary>
        /// Constructor of PurchaseLot
        /// </summary>
        public PurchaseLot()
        {
        }

        /// <summary>
        /// Clones this instance.
        /// </summary>
        /// <returns></returns>
        public object Clone()
        {
            // Every property is copied, but LotDataRow is the same DataRow object. The copy and
            // the original share one row until a list with a dataset gives the copy its own row
            // through Add.
            PurchaseLot _Lot = new PurchaseLot();
            _Lot.ID = ID;
            _Lot.ItemID = ItemID;
            _Lot.PurchaseOrderID = PurchaseOrderID;
            _Lot.LotDataRow = LotDataRow;
            _Lot.ReceivedQuantity = ReceivedQuantity;
            _Lot.ReceivedCost = ReceivedCost;
            _Lot.ReceivedDateTime = ReceivedDateTime;
            _Lot.OriginalReceivedQuantity = OriginalReceivedQuantity;
            _Lot.OnHandQuantityAtReception = OnHandQuantityAtReception;
            _Lot.PreviousAverageCost = PreviousAverageCost;
            _Lot.NewAverageCost = NewAverageCost;
            _Lot.LandedCost = LandedCost;
            _Lot.PurchasedPartsGroupsID = PurchasedPartsGroupsID;
            _Lot.ReceivedServiceCost = ReceivedServiceCost;
            _Lot.BranchID = BranchID;
            _Lot.StockQuantity = StockQuantity;
            _Lot.StockQuantityUsed = StockQuantityUsed;
            _Lot.StockQuantityAvailable = StockQuantityAvailable;
            _Lot.LastModifiedUserID = LastModifiedUserID;
            _Lot.LastModifiedUsername = LastModifiedUsername;
            _Lot.VendorInvoiceNumber = VendorInvoiceNumber;
            _Lot.HasUsedPartSequence = HasUsedPartSequence;
            _Lot.ToBeDeleted = ToBeDeleted;
            _Lot.DisplayedReceivedQuantity = DisplayedReceivedQuantity;
            _Lot.DisplayedReceivedUnitID = DisplayedReceivedUnitID;
            _Lot.DisplayedReceivedUnit = DisplayedReceivedUnit;
            _Lot.DisplayedReceivedUnitConversionFactor = DisplayedReceivedUnitConversionFactor;
            _Lot.SubLocationID = SubLocationID;
            _Lot.OriginalSubLocationID = OriginalSubLocationID;
            return _Lot;
        }

        /// <summary>
        /// Unique ID of PurchaseLot
        /// </summary>
        public int ID
        {
            get{return m_iID;}
            set{m_iID = value;}
        }

        /// <summary>
        /// Gets or sets the item ID.
        /// </summary>
        /// <value>The item ID.</value>
        public int ItemID
        {
            get { return m_iItemID; }
            set { m_iItemID = value; }
        }

        /// <summary>
        /// Gets or sets the purchase order ID.
        /// </summary>
        /// <value>The purchase order ID.</value>
        public int PurchaseOrderID
        {
            get { return m_iPurchaseOrderID; }
            set { m_iPurchaseOrderID = value; }
        }
        /// <summary>
        /// Gets or sets the <see cref="DataRow"/> which is the purchase lot row in PurchaseLot dataset.
        /// </summary>
        /// <value>The purchase lot data row.</value>
        public DataRow LotDataRow
        {
            get { return m_drPurchaseLotRow; }
            set { m_drPurchaseLotRow = value; }
        }

        /// <summary>
        /// Determines whether new <see cref="PurchaseLot"/> is a new this instance.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if new <see cref="PurchaseLot"/> is a new this instance; otherwise, <c>false</c>.
        /// </returns>
        public bool IsNew()
        {
            // Only an ID of exactly 0 counts as new. A negative ID is not new here, yet it is
            // still written to the row as DBNull.
            return m_iID == 0;
        }

        /// <summary>
        /// Gets or sets the received quantity.
        /// </summary>
        /// <value>The received quantity.</value>
        public double ReceivedQuantity
        {
            get { return m_fReceivedQuantity; }
            set { m_fReceivedQuantity = value; }
        }

        /// <summary>
        /// Gets or sets the received cost.
        /// </summary>
        /// <value>The received cost.</value>
        public double ReceivedCost
        {
            get { return m_fReceivedCost; }
            set { m_fReceivedCost = value; }
        }

        /// <summary>
        /// Gets or sets the received date time.
        /// </summary>
        /// <value>The received date time.</value>
        public DateTime ReceivedDateTime
        {
            get { return m_dtLotCreationDate; }
            set
            {
                // PropertyChanged fires only when the value really changes. Reloading the same
                // value from a row raises nothing, and the other notifying setters below follow
                // the same rule.
                var bHasChanged = m_dtLotCreationDate != value;

                m_dtLotCreationDate = value;

                if (PropertyChanged != null && bHasChanged)
                    PropertyChanged(this, new PropertyChangedEventArgs("ReceivedDateTime"));
            }
        }
        
        /// <summary>
        /// Gets the quantity change.
        /// </summary>
        /// <value>The quantity change.</value>
        public double ReceivedQuantityChange
        {
            // Example: a lot loaded with 10 and edited to 14 gives 4. Edited to 7 it gives -3. The
            // value is 0 right after a load.
            get{return m_fReceivedQuantity - m_fOriginalReceivedQuantity;}
        }

        /// <summary>
        /// Gets or sets the original received quantity.
        /// </summary>
        /// <value>The original received quantity.</value>
        public double OriginalReceivedQuantity
        {
            get { return m_fOriginalReceivedQuantity; }
            set { m_fOriginalReceivedQuantity = value; }
        }

        /// <summary>
        /// Gets or sets the on hand quantity at reception.
        /// </summary>
        /// <value>The on hand quantity at reception.</value>
        public double OnHandQuantityAtReception
        {
            get { return m_fOnHandQuantityAtReception; }
            set { m_fOnHandQuantityAtReception = value; }
        }

        /// <summary>
        /// Gets or sets the previous average cost.
        /// </summary>
        /// <value>The previous average cost.</value>
        public double PreviousAverageCost
        {
            get { return m_fPreviousAverageCost; }
            set { m_fPreviousAverageCost = value; }
        }

        /// <summary>
        /// Gets or sets the new average cost.
        /// </summary>
        /// <value>The new average cost.</value>
        public double NewAverageCost
        {
            get { return m_fNewAverageCost; }
            set { m_fNewAverageCost = value; }
        }

        /// <summary>
        /// Gets or sets the landed cost.
        /// </summary>
        /// <value>The landed cost.</value>
        public decimal LandedCost
        {
            get { return m_fLandedCost; }
            set { m_fLandedCost = value; }
        }

        /// <summary>
        /// Gets or sets the purchased parts groups ID.
        /// </summary>
        /// <value>The purchased parts groups ID.</value>
        public int PurchasedPartsGroupsID
        {
            get { return m_iPurchasedPartsGroupsID; }
            set { m_iPurchasedPartsGroupsID = value; }
        }

        /// <summary>
        /// Gets or sets the received service cost.
        /// </summary>
        /// <value>The received service cost.</value>
        public decimal ReceivedServiceCost
        {
            get { return m_dReceivedServiceCost; }
            set { m_dReceivedServiceCost = value; }
        }

        /// <summary>
        /// Gets or sets the branch ID.
        /// </summary>
        /// <value>The branch ID.</value>
        public int BranchID
        {
            get { return m_iBranchID; }
            set { m_iBranchID = value; }
        }

        /// <summary>
        /// Gets or sets the stock quantity.
        /// </summary>
        /// <value>The stock quantity.</value>
        public decimal StockQuantity
        {
            get { return m_dStockQuantity; }
            set { m_dStockQuantity = value; }
        }

        /// <summary>
        /// Gets or sets the stock quantity used.
        /// </summary>
        /// <value>The stock quantity used.</value>
        public decimal StockQuantityUsed
        {
            get { return m_dStockQuantityUsed; }
            set { m_dStockQuantityUsed = value; }
        }

        /// <summary>
        /// Gets or sets the stock quantity available.
        /// </summary>
        /// <value>The stock quantity available.</value>
        public decimal StockQuantityAvailable
        {
            get { return m_dStockQuantityAvailable; }
            set { m_dStockQuantityAvailable = value; }
        }

        /// <summary>
        /// Gets or sets the last modified user ID.
        /// </summary>
        /// <value>The last modified user ID.</value>
        public Guid? LastModifiedUserID
        {
            get { return m_gLastModifiedUserID; }
            set { m_gLastModifiedUserID = value; }
        }
        /// <summary>
        /// Gets or sets the last modified username.
        /// </summary>
        /// <value>The last modified username.</value>
        public string LastModifiedUsername
        {
            get { return m_sLastModifiedUsername; }
            set { m_sLastModifiedUsername = value; }
        }

        /// <summary>
        /// Gets or sets the vendor invoice number.
        /// </summary>
        /// <value>The vendor invoice number.</value>
        public string VendorInvoiceNumber
        {
            get { return m_sVendorInvoiceNumber; }
            set
            {
                var bHasChanged = m_sVendorInvoiceNumber != value;

                m_sVendorInvoiceNumber = value;

                if (PropertyChanged != null && bHasChanged)
                    PropertyChanged(this, new PropertyChangedEventArgs("VendorInvoiceNumber"));
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this instance has used parth sequence.
        /// </summary>
        /// <value>
        /// <c>true</c> if this instance has used part sequence; otherwise, <c>false</c>.
        /// </value>
        public bool HasUsedPartSequence
        {
            get { return m_HasUsedPartSequence; }
            set { m_HasUsedPartSequence = value; }
        }

        /// <summary>
        /// Gets or sets the to delete.
        /// </summary>
        /// <value>The to delete.</value>
        public Boolean ToBeDeleted
        {
            get { return m_ToBeDeleted; }
            set
            {
                // A flagged lot stays in the list. TotalReceivedQuantity skips it, and the flag is
                // written to the row as an ordinary column value.
                var bHasChanged = m_ToBeDeleted != value;

                m_ToBeDeleted = value;

                if (PropertyChanged != null && bHasChanged)
                    PropertyChanged(this, new PropertyChangedEventArgs("ToBeDeleted"));
            }
        }

        /// <summary>
        /// Item and Purchase Order Receiving Unit fields
        /// </summary>
        public int? DisplayedReceivedUnitID
        {
            get { return m_iDisplayedReceivedUnitID; }
            set { m_iDisplayedReceivedUnitID = value; }
        }

        public string DisplayedReceivedUnit
        {
            get { return m_sDisplayedReceivedUnit; }
            set
            {
                var bHasChanged = m_sDisplayedReceivedUnit != value;

                m_sDisplayedReceivedUnit = value;

                if (PropertyChanged != null && bHasChanged)
                    PropertyChanged(this, new PropertyChangedEventArgs("DisplayedReceivedUnit"));
            }
        }
        /// <summary>
        /// This factor converts displayed units to base quantity. It starts at 1, and loading from
        /// a row leaves it at 1.
        /// </summary>
        public double DisplayedReceivedUnitConversionFactor
        {
            get { return m_dDisplayedReceivedUnitConversionFactor; }
            set { m_dDisplayedReceivedUnitConversionFactor = value; }
        }
        /// <summary>
        /// Gets or sets the Quantity in displayed purchase order receiving unit
        /// </summary>
        public double DisplayedReceivedQuantity
        {
            // Setting this does not update ReceivedQuantity. TotalReceivedQuantity multiplies it
            // by the conversion factor instead.
            get { return m_dDisplayedReceivedQuantity; }
            set
            {
                var bHasChanged = m_dDisplayedReceivedQuantity != value;

                m_dDisplayedReceivedQuantity = value;

                if (PropertyChanged != null && bHasChanged)
                    PropertyChanged(this, new PropertyChangedEventArgs("DisplayedReceivedQuantity"));
            }
        }

        /// <summary>
        /// Null means no sub-location. Values of 0 or less read from a row are turned into null.
        /// </summary>
        public int? SubLocationID { get; set; }
        public int? OriginalSubLocationID { get; set; }
    }

    /// <summary>
    /// List of PurchaseLots
    /// </summary>
    public class PurchaseLotList : BindingList<PurchaseLot>
    {
        /// <summary>
        /// These names must match the columns of the PurchaseLots table. The sync methods index
        /// rows by name, so a missing column throws.
        /// </summary>
        const string PURCHASE_LOT_TABLE = "PurchaseLots";
        const string PURCHASE_LOT_COL_ID = "ID";
        const string PURCHASE_LOT_COL_ITEMID = "ItemID";
        const string PURCHASE_LOT_COL_POID = "PurchaseOrderID";
        const string PURCHASE_LOT_COL_REC_QTY = "ReceivedQty";
        const string PURCHASE_LOT_COL_REC_COST = "ReceivedCost";
        const string PURCHASE_LOT_COL_REC_DATETIME = "DateTimeReceived";
        const string PURCHASE_LOT_COL_CUR_ONHAND_QTY = "CurrentOnHandQty";
        const string PURCHASE_LOT_COL_CUR_AVG_COST = "CurrentAvgCost";
        const string PURCHASE_LOT_COL_NEW_AVG_COST = "NewAvgCost";
        const string PURCHASE_LOT_COL_LANDED_COST = "LandedCost";
        const string PURCHASE_LOT_COL_PPG_ID = "PurchasedPartsGroupsID";
        const string PURCHASE_LOT_COL_RECEIVED_SERVICE_COST = "ReceivedServiceCost";

        const string PURCHASE_LOT_LOC_COL_BRANCHID = "BranchID";
        const string PURCHASE_LOT_LOC_COL_STOCK_QUANTITY = "StockQuantity";
        const string PURCHASE_LOT_LOC_COL_STOCK_QUANTITY_USED = "StockQuantityUsed";
        const string PURCHASE_LOT_LOC_COL_STOCK_QUANTITY_AVAIL = "StockQuantityAvailable";

        const string PURCHASE_LOT_COL_LAST_MODIFIED_USERID = "LastModifiedUserID";
        const string PURCHASE_LOT_COL_LAST_MODIFIED_USERNAME = "LastModifiedUsername";
        const string PURCHASE_LOT_COL_VENDOR_INVOICE_NUMBER = "VendorInvoiceNumber";
        const string PURCHASE_LOT_COL_HAS_USED_PART_SEQUENCE = "HasUsedPartSequence";
        const string PURCHASE_LOT_COL_TO_BE_DELETED = "ToBeDeleted";

        const string PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT_ID = "DisplayedReceivedUnitID";
        const string PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT = "DisplayedReceivedUnit";

        const string PURCHASE_LOT_COL_SUB_LOCATION_ID = "SubLocationID";
        
        /// <summary>
        /// The filtered list holds the same PurchaseLot objects as this list and has no dataset of
        /// its own, so adding to it creates no rows.
        /// </summary>
        private PurchaseLotList m_alFilteredLots;
        private bool m_MaintainFilteredList = false;
        private int m_iPurchasedPartsGroupsIDFilter = 0;
        private int m_iItemMasterIDFilter = 0;
        private int m_iBranchIDFilter = 0;
        
        private DataSet m_dsPurchaseLots;

        private int m_iPurchaseOrderID;

        /// <summary>
        /// Gets or sets the purchase lots data.
        /// </summary>
        /// <value>The purchase lots data.</value>
        /// <remarks>This dataset should contain the PurchaseLots table with all the columns defined in PURCHASE_LOT_COL_* (without the two columns with Qty Change and Stock Quantity New values.</remarks>
        public DataSet PurchaseLotsData
        {
            get{return m_dsPurchaseLots;}
            set
            {
                // Setting the dataset reloads the list from its PurchaseLots table. A null dataset
                // throws in that reload.
                m_dsPurchaseLots = value;
                PopulatePurchasePartsFromData();
            }
        }

        public int PurchaseOrderID
        {
            get{return m_iPurchaseOrderID;}
            set
            {
                // Every lot held now is moved to the new order. SyncPurchaseLotToRow later writes
                // that order ID to each row.
                this.m_iPurchaseOrderID = value;
                foreach(PurchaseLot pl in this)
                {
                    pl.PurchaseOrderID = this.m_iPurchaseOrderID;
                }
            }
        }
        
        /// <summary>
        /// Total of the received quantities of the lots.
        /// </summary>
        /// <value>The total received quantity.</value>
        public double TotalReceivedQuantity
        {
            get
            {
                double fQuantity = 0;
                foreach (PurchaseLot lot in this)
                {
                    if (!lot.ToBeDeleted)
                    {
                        // The total uses displayed quantity times the conversion factor, not
                        // ReceivedQuantity, so it follows edits made in the display unit. Example:
                        // 3 at factor 12 plus 5 at factor 1 gives 41, and flagged lots add
                        // nothing.
                        fQuantity += (lot.DisplayedReceivedQuantity * lot.DisplayedReceivedUnitConversionFactor);
                    }
                }
                return fQuantity;
            }
        }

        /// <summary>
        /// Creates the specified purchase order ID.
        /// </summary>
        /// <param name="PurchaseOrderID">The purchase order ID.</param>
        /// <param name="ItemID">The item ID.</param>
        /// <param name="CurrentOnHandQty">The current on hand qty.</param>
        /// <param name="ReceptionDateTime">The reception date time.</param>
        /// <param name="PurchasedPartsGroupsID">The purchased parts groups ID.</param>
        /// <param name="BranchID">The branch ID.</param>
        /// <param name="ReceivingUserID">The receiving user ID.</param>
        /// <param name="ReceivingUsername">The receiving username.</param>
        /// <returns></returns>
        public PurchaseLot Create(int PurchaseOrderID, int ItemID, double CurrentOnHandQty, 
            DateTime ReceptionDateTime, int PurchasedPartsGroupsID, int BranchID, Guid ReceivingUserID, 
            string ReceivingUsername, int? SubLocationID)
        {
            // The new lot has ID 0 and ReceivedQuantity 0. It goes through Add, so it gets a row
            // and joins the filtered list when those are active.
            PurchaseLot pl = new PurchaseLot();
            pl.PurchaseOrderID = PurchaseOrderID;
            pl.ItemID = ItemID;
            pl.OnHandQuantityAtReception = CurrentOnHandQty;
            pl.ReceivedDateTime = ReceptionDateTime;
            pl.LastModifiedUserID = ReceivingUserID;
            pl.LastModifiedUsername = ReceivingUsername;
            pl.PurchasedPartsGroupsID = PurchasedPartsGroupsID;
            pl.BranchID = BranchID;
            pl.SubLocationID = SubLocationID;

            this.Add(pl);
            return pl;
        }

        /// <summary>
        /// Adds the specified purchase lot.
        /// </summary>
        /// <param name="pl">The <see cref="PurchaseLot"/>.</param>
        public new void Add(PurchaseLot pl)
        {
            // This hides BindingList.Add rather than overriding it. Lots added through a
            // BindingList or IList reference, or by AddNew, get no row and skip the filter.
            base.Add(pl);
            if(null != m_dsPurchaseLots)
            {
                // The row is added with default column values and stays that way until
                // SyncListAndDataSet copies the lot into it.
                pl.LotDataRow = m_dsPurchaseLots.Tables[PURCHASE_LOT_TABLE].Rows.Add(new object[] {});
            }

            if(m_MaintainFilteredList)
            {
                if(null == m_alFilteredLots)
                    m_alFilteredLots = new PurchaseLotList();
                // Only lots matching the stored filter join the filtered list. Before any filter
                // is stored all filter values are 0, so only item 0, group 0 lots match.
                if(LotMatchesFilter(pl, m_iItemMasterIDFilter, m_iPurchasedPartsGroupsIDFilter, m_iBranchIDFilter))
                    m_alFilteredLots.Add(pl);
            }
        }

        /// <summary>
        /// Removes the specified lot from the <see cref="PurchaseLotList"/>
        /// </summary>
        /// <param name="Lot">The lot.</param>
        public new void Remove(PurchaseLot Lot)
        {
            // This also hides the base method. Removal by index or through a base reference leaves
            // the row in the table.
            base.Remove(Lot);

            if(null != Lot.LotDataRow && null != this.m_dsPurchaseLots)
                this.m_dsPurchaseLots.Tables[PURCHASE_LOT_TABLE].Rows.Remove(Lot.LotDataRow);

            if(m_MaintainFilteredList && null != m_alFilteredLots)
                m_alFilteredLots.Remove(Lot);
        }

        private void PopulatePurchasePartsFromData()
        {
            if(m_dsPurchaseLots.Tables.Contains(PURCHASE_LOT_TABLE))
            {
                // The list is cleared and reloaded only when the table exists. Otherwise the lots
                // already held are kept.
                this.Clear();
                foreach(DataRow r in m_dsPurchaseLots.Tables[PURCHASE_LOT_TABLE].Rows)
                {
                    PurchaseLot p = new PurchaseLot();
                    p.LotDataRow = r;
                    SyncRowToPurchaseLot(p);
                    // base.Add is used so that no second, empty row is created for a row that
                    // already exists.
                    base.Add(p);
                }
            }
        }

        /// <summary>
        /// Filters the list based upon the Item ID, PPG ID, and the branch ID - optional - only filters on ID if 0.
        /// </summary>
        /// <param name="ItemID">The item ID.</param>
        /// <param name="iPurchasedPartsGroupsID">The Purchased Parts Groups ID.</param>
        /// <param name="BranchID">The branch ID.</param>
        /// <returns></returns>
        public PurchaseLotList FilteredList(int ItemID, int iPurchasedPartsGroupsID, int BranchID)
        {
            // Edits made through the result show in this list, because it holds the same lot
            // objects.
            PurchaseLotList filteredList = new PurchaseLotList();
            foreach(PurchaseLot part in this)
                if(LotMatchesFilter(part, ItemID, iPurchasedPartsGroupsID, BranchID))
                    filteredList.Add(part);
            // The filter is kept only while maintenance is on, so later Add calls can test new
            // lots against it.
            if(m_MaintainFilteredList)
            {
                m_alFilteredLots = filteredList;
                m_iPurchasedPartsGroupsIDFilter = iPurchasedPartsGroupsID;
                m_iItemMasterIDFilter = ItemID;
                m_iBranchIDFilter = BranchID;
            }
            return filteredList;
        }

        private bool LotMatchesFilter(PurchaseLot Lot, int ItemMasterID, int PurchasedPartsGroupsID, int BranchID)
        {
            // Item and group must match exactly, 0 included. Only a BranchID of 0 matches any
            // branch.
            return (Lot.ItemID == ItemMasterID && 
                   (Lot.PurchasedPartsGroupsID == PurchasedPartsGroupsID)
                   && (BranchID == 0 || BranchID == Lot.BranchID));
        }

        /// <summary>
        /// Gets the current filtered list.
        /// </summary>
        /// <value>The current filtered list.</value>
        public PurchaseLotList CurrentFilteredList
        {
            // This is null until a filtered list is built while maintenance is on.
            get{return m_alFilteredLots;}
        }

        /// <summary>
        /// Sets the maintain current filtered list flag
        /// This flag must be set to true to access the current filtered list.  When set to false, it causes the current filtered list to
        /// be cleared.
        /// <para>Default value for this flag is false</para>
        /// </summary>
        /// <value><c>true</c> if [maintain current filtered list]; otherwise, <c>false</c>.</value>
        public bool MaintainCurrentFilteredList
        {
            set
            {
                // Switching off empties the current list and resets the filter values to 0, but
                // the list object is kept.
                if(!value && m_alFilteredLots != null)
                {
                    m_alFilteredLots.Clear();
                    m_iPurchasedPartsGroupsIDFilter = 0;
                    m_iItemMasterIDFilter = 0;
                    m_iBranchIDFilter = 0;
                }
                m_MaintainFilteredList = value;
            }
        }

        /// <summary>
        /// Syncs the collection to the dataset.  Call this immediately prior to saving the data
        /// </summary>
        public void SyncListAndDataSet()
        {
            // With no dataset this does nothing. A lot without a row makes the sync throw, and
            // lots earlier in the list have already been written by then.
            if(m_dsPurchaseLots != null)
            {
                foreach(PurchaseLot p in this)
                {
                    if(p.LotDataRow != null)
                    {
                        SyncPurchaseLotToRow(p);
                    }
                    else
                    {
                        throw new Exception("Purchase lot data could not be synced");
                    }
                }
            }
        }

        /// <summary>
        /// Performs a copy of the entire collection of purchase lots.
        /// 
        /// </summary>
        /// <returns>a <see cref="PurchaseLotList">copy </see> of the collection</returns>
        public PurchaseLotList Clone()
        {
            // This requires PurchaseLotsData to be set, or the clone throws. DataSet.Clone copies
            // only the schema, so the copied table starts empty.
            PurchaseLotList plClone = new PurchaseLotList();
            PurchaseLot p = null;

            // The dataset must be assigned before the lots are added. That way Add gives each copy
            // a fresh row in the cloned table in place of the shared original row.
            plClone.PurchaseLotsData = this.PurchaseLotsData.Clone();

            foreach(PurchaseLot pl in this)
            {
                p = (PurchaseLot)pl.Clone();

                plClone.Add(p);
                
                // This fills the fresh row, which would otherwise hold only default values.
                plClone.SyncPurchaseLotToRow(p);
            }
            return plClone;
        }

        private void SyncRowToPurchaseLot(PurchaseLot pl)
        {
            DataRow r = pl.LotDataRow;
            // ID is cast directly, so the column must hold an int. ItemID and PurchaseOrderID have
            // no DBNull check and throw when empty.
            if(r[PURCHASE_LOT_COL_ID] != DBNull.Value)
                pl.ID = (int)r[PURCHASE_LOT_COL_ID];
            pl.ItemID = Convert.ToInt32(r[PURCHASE_LOT_COL_ITEMID]);
            pl.PurchaseOrderID = Convert.ToInt32(r[PURCHASE_LOT_COL_POID]);
            if(r[PURCHASE_LOT_COL_REC_COST] != DBNull.Value)
                pl.ReceivedCost = (double)Convert.ToDouble(r[PURCHASE_LOT_COL_REC_COST]);
            if(r[PURCHASE_LOT_COL_REC_QTY] != DBNull.Value)
                pl.ReceivedQuantity = (double)Convert.ToDouble(r[PURCHASE_LOT_COL_REC_QTY]);
            if(r[PURCHASE_LOT_COL_REC_DATETIME] != DBNull.Value)
                pl.ReceivedDateTime = (DateTime)r[PURCHASE_LOT_COL_REC_DATETIME];
            if(r[PURCHASE_LOT_COL_CUR_ONHAND_QTY] != DBNull.Value)
                pl.OnHandQuantityAtReception = (double)Convert.ToDouble(r[PURCHASE_LOT_COL_CUR_ONHAND_QTY]);
            if(r[PURCHASE_LOT_COL_CUR_AVG_COST] != DBNull.Value)
                pl.PreviousAverageCost = Convert.ToDouble(r[PURCHASE_LOT_COL_CUR_AVG_COST]);
            if(r[PURCHASE_LOT_COL_NEW_AVG_COST] != DBNull.Value)
                pl.NewAverageCost = Convert.ToDouble(r[PURCHASE_LOT_COL_NEW_AVG_COST]);
            if(r[PURCHASE_LOT_COL_LANDED_COST] != DBNull.Value)
                pl.LandedCost = (decimal)Convert.ToDouble(r[PURCHASE_LOT_COL_LANDED_COST]);
            if(r[PURCHASE_LOT_COL_PPG_ID] != DBNull.Value)
                pl.PurchasedPartsGroupsID = Convert.ToInt32(r[PURCHASE_LOT_COL_PPG_ID]);
            if(r[PURCHASE_LOT_COL_RECEIVED_SERVICE_COST] != DBNull.Value)
                pl.ReceivedServiceCost = Convert.ToDecimal(r[PURCHASE_LOT_COL_RECEIVED_SERVICE_COST]);
            if (r[PURCHASE_LOT_LOC_COL_BRANCHID] != DBNull.Value)
                pl.BranchID = Convert.ToInt32(r[PURCHASE_LOT_LOC_COL_BRANCHID]);
            if (r[PURCHASE_LOT_LOC_COL_STOCK_QUANTITY] != DBNull.Value)
                pl.StockQuantity = Convert.ToDecimal(r[PURCHASE_LOT_LOC_COL_STOCK_QUANTITY]);
            if (r[PURCHASE_LOT_LOC_COL_STOCK_QUANTITY_USED] != DBNull.Value)
                pl.StockQuantityUsed = Convert.ToDecimal(r[PURCHASE_LOT_LOC_COL_STOCK_QUANTITY_USED]);
            if (r[PURCHASE_LOT_LOC_COL_STOCK_QUANTITY_AVAIL] != DBNull.Value)
                pl.StockQuantityAvailable = Convert.ToDecimal(r[PURCHASE_LOT_LOC_COL_STOCK_QUANTITY_AVAIL]);
            if(r[PURCHASE_LOT_COL_LAST_MODIFIED_USERID] != DBNull.Value)
                pl.LastModifiedUserID = new Guid(r[PURCHASE_LOT_COL_LAST_MODIFIED_USERID].ToString());
            if(r[PURCHASE_LOT_COL_LAST_MODIFIED_USERNAME] != DBNull.Value)
                pl.LastModifiedUsername = r[PURCHASE_LOT_COL_LAST_MODIFIED_USERNAME].ToString();
            if(r[PURCHASE_LOT_COL_VENDOR_INVOICE_NUMBER] != DBNull.Value)
                pl.VendorInvoiceNumber = r[PURCHASE_LOT_COL_VENDOR_INVOICE_NUMBER].ToString();

            if (r[PURCHASE_LOT_COL_HAS_USED_PART_SEQUENCE] != DBNull.Value)
                pl.HasUsedPartSequence = Convert.ToBoolean(r[PURCHASE_LOT_COL_HAS_USED_PART_SEQUENCE]);
            if (r[PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT_ID] != DBNull.Value)
                pl.DisplayedReceivedUnitID = Convert.ToInt32(r[PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT_ID].ToString());
            if (r[PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT] != DBNull.Value)
                pl.DisplayedReceivedUnit = r[PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT].ToString();
            // There is no DBNull check here, so this column must never be empty.
            pl.ToBeDeleted = Convert.ToBoolean(r[PURCHASE_LOT_COL_TO_BE_DELETED]);
            if (r[PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT] != DBNull.Value)
                pl.DisplayedReceivedUnit = r[PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT].ToString();

            // This sets the loaded quantity as the baseline, so ReceivedQuantityChange is 0 after
            // a load.
            pl.OriginalReceivedQuantity = pl.ReceivedQuantity;

            // The displayed quantity is taken as the base quantity, matching the conversion factor
            // of 1 that a freshly loaded lot has.
            pl.DisplayedReceivedQuantity = pl.ReceivedQuantity;

            var sSubLocId = r[PURCHASE_LOT_COL_SUB_LOCATION_ID];
            // A missing value or DBNull gives null.
            pl.SubLocationID = sSubLocId == null || sSubLocId == DBNull.Value ? (int?)null : Convert.ToInt32(sSubLocId);
            if (pl.SubLocationID.HasValue && pl.SubLocationID.Value <= 0)
                pl.SubLocationID = null;
            pl.OriginalSubLocationID = pl.SubLocationID;
        }
        private void SyncPurchaseLotToRow(PurchaseLot pl)
        {
            DataRow r = pl.LotDataRow;
            // An ID of 0 or less is written as DBNull, so a new lot carries no ID into the row.
            if(pl.ID > 0)
            {
                r[PURCHASE_LOT_COL_ID] = pl.ID;    
            }
            else
            {
                r[PURCHASE_LOT_COL_ID] = DBNull.Value;    
            }

            r[PURCHASE_LOT_COL_ITEMID] = pl.ItemID;
            r[PURCHASE_LOT_COL_POID] = pl.PurchaseOrderID;
            r[PURCHASE_LOT_COL_REC_COST] = pl.ReceivedCost;
            r[PURCHASE_LOT_COL_REC_QTY] = pl.ReceivedQuantity;
            r[PURCHASE_LOT_COL_REC_DATETIME] = pl.ReceivedDateTime;
            r[PURCHASE_LOT_COL_CUR_ONHAND_QTY] = pl.OnHandQuantityAtReception;
            r[PURCHASE_LOT_COL_CUR_AVG_COST] = pl.PreviousAverageCost;
            r[PURCHASE_LOT_COL_NEW_AVG_COST] = pl.NewAverageCost;
            r[PURCHASE_LOT_COL_LANDED_COST] = pl.LandedCost;
            r[PURCHASE_LOT_COL_PPG_ID] = pl.PurchasedPartsGroupsID;
            r[PURCHASE_LOT_COL_RECEIVED_SERVICE_COST] = pl.ReceivedServiceCost;
            // Branch and stock columns are written only when BranchID is above 0. Otherwise the
            // row keeps whatever those columns already held.
            if (pl.BranchID > 0)
            {
                r[PURCHASE_LOT_LOC_COL_BRANCHID] = pl.BranchID;
                r[PURCHASE_LOT_LOC_COL_STOCK_QUANTITY] = pl.StockQuantity;
                r[PURCHASE_LOT_LOC_COL_STOCK_QUANTITY_USED] = pl.StockQuantityUsed;
            }
            // Null values are skipped, which leaves the row's earlier values in place rather than
            // clearing them.
            if(pl.LastModifiedUserID != null)
                r[PURCHASE_LOT_COL_LAST_MODIFIED_USERID] = pl.LastModifiedUserID;
            if(pl.LastModifiedUsername != null)
                r[PURCHASE_LOT_COL_LAST_MODIFIED_USERNAME] = pl.LastModifiedUsername;
            if(pl.VendorInvoiceNumber != null)
                r[PURCHASE_LOT_COL_VENDOR_INVOICE_NUMBER] = pl.VendorInvoiceNumber;
            r[PURCHASE_LOT_COL_HAS_USED_PART_SEQUENCE] = pl.HasUsedPartSequence;
            r[PURCHASE_LOT_COL_TO_BE_DELETED] = pl.ToBeDeleted;
            if (pl.DisplayedReceivedUnitID != null)
                r[PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT_ID] = pl.DisplayedReceivedUnitID;
            if (pl.DisplayedReceivedUnit != null)
                r[PURCHASE_LOT_COL_RECEIVING_DISPLAY_UNIT] = pl.DisplayedReceivedUnit;
            // The value is boxed so both branches of the conditional have one type. Null is
            // written as DBNull.
            r[PURCHASE_LOT_COL_SUB_LOCATION_ID] = pl.SubLocationID.HasValue ? pl.SubLocationID.Value : (object)DBNull.Value;
        }
    }
}
