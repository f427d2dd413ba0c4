/*
 * Shows a dialog where the user assigns held item types to one or more line items, either every
 * eligible line of a quotation or a single line. The constructors fill a list box and a parallel
 * list of line objects, then Initialize copies each line's held items into one working list and
 * builds a grid row per active held item type. Selecting lines in the list box redraws the grid
 * from the working list, and grid edits write back into the working list for every selected line.
 * Only the Accept button pushes the working list back onto the lines; the m_bLoading flag stops
 * the list box, check box and grid handlers from re-entering each other.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using TenTec.Windows.iGridLib;

namespace ZALDETIA.CenterpointUI
{
    /************************************************************************************************************************
     * Class       :  FormLineItemHeldItems
     * Description :  This class is the UI form for managing Line Item Held Items
	 *************************************************************************************************************************/

    public class FormLineItemHeldItems : Form
    {
        #region Vars

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Quote_Header/Line_Item_Held_Items_Form.htm";

        /// <summary>
        /// Supplies the configuration switches and the data access used to load held item types.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Kept index for index with lstLineItems.Items by AddLineToList; btnAccept_Click writes
        /// results back to these objects.
        /// </summary>
        private List<clsLineItem> m_lLineItems;
        /// <summary>
        /// Held items of all listed lines in one list, each tagged with its LineItemID; edits land
        /// here until Accept.
        /// </summary>
        private LineItemHeldItemList m_lWorkingHeldItems;
        /// <summary>
        /// Delivery method given to every held item created when a Selected box is ticked.
        /// </summary>
        private HeldItemDeliveryMethods m_eDefaultMethod;
        /// <summary>
        /// Set while code changes the list box or check box so their handlers skip their own work.
        /// </summary>
        private bool m_bLoading;
        /// <summary>
        /// When true the grid is never enabled, so nothing can be edited.
        /// </summary>
        private bool m_bReadOnly;

        #endregion

        #region Designer Vars

        private IContainer components = null;
        private SplitContainer splitPnlMain;
        private Button btnCancel;
        private Button btnAccept;
        private SplitContainer splitPnlInfo;
        private GroupBox gbxLineItems;
        private GroupBox gbxItemsToHold;
        private ListBox lstLineItems;
        private SplitContainer splitPnlLineItems;
        private iGrid iGridHeldItems;
        private iGCellStyle igDefaultCellStyle;
        private iGColHdrStyle iGrid1DefaultColHdrStyle;
        private iGColHdrStyle igColHdrStyle;
        private iGCellStyle igChkBxCellStyle;
        private iGCellStyle igTxtCellStyle;
        private iGCellStyle igCmbBxCellStyle;
        private iGDropDownList igDeliveryMethodsList;
        private CheckBox chkAll;

        #endregion

        #region Constructors

        /// <summary>
        /// Shared setup: help file wiring and empty lists. m_bLoading is set around
        /// InitializeComponent so no handler acts while the controls are built.
        /// </summary>
        private FormLineItemHeldItems(HeldItemDeliveryMethods defaultMethod, clsApplicationObject appObject, bool readOnly)
        {
            m_bLoading = true;
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_lLineItems = new List<clsLineItem>();
            m_lWorkingHeldItems = new LineItemHeldItemList();
            m_eDefaultMethod = defaultMethod;
            m_oAppObject = appObject;
            m_bReadOnly = readOnly;
            m_bLoading = false;
        }

        public FormLineItemHeldItems(clsQuotation quote, HeldItemDeliveryMethods defaultMethod, clsApplicationObject appObject, bool readOnly) : this(defaultMethod, appObject, readOnly)
        {
            m_bLoading = true;
            int limNumber;
            // Lines under masters with no line items or with ReturnLIM equal to Return are never
            // listed.
            foreach (clsLineItemMaster oLIM in quote)
            {
                if (oLIM.LineItems.Count > 0 && oLIM.ReturnLIM != ReturnLIMTypes.Return)
                {
                    // In this mode each top line contributes one nested line, the one with the
                    // lowest positive Number, shown with only the master number.
                    if (m_oAppObject.AppConfig.ShowFirstLIOnlyOnLIControl) //1st LI of each are shown
                    {
                        limNumber = oLIM.NumberForDisplay;
                        int firstLineNumber = 1;
                        int firstLineNumberIndex = 0;
                        foreach (clsLineItem oLITop in oLIM)
                        {
                            if(oLITop.LineItems !=null && oLITop.LineItems.Count > 0)
                            {
                                clsLineItem oLINested;

                                for (int i = 0; i < oLITop.LineItems.Count; i++)
                                {
                                    oLINested = (clsLineItem)oLITop.LineItems[i];
                                    // Picks the nested line with the lowest positive Number.
                                    // Because && binds tighter than ||, any line replaces a
                                    // current pick below 1. Example: numbers 0, 3, 2 give 0, then
                                    // 3 (pick was below 1), then 2 (2 < 3), so index 2 is chosen.
                                    if (i==0) //first one - load it regardless
                                    {
                                        firstLineNumber= oLINested.Number;
                                        firstLineNumberIndex = i;
                                    }
                                    else if (oLINested.Number < firstLineNumber && oLINested.Number > 0 || firstLineNumber<1)
                                    {                                        
                                        firstLineNumber = oLINested.Number;
                                        firstLineNumberIndex = i;
                                    }
                                }
                                oLINested = (clsLineItem)oLITop.LineItems[firstLineNumberIndex];
                                if (oLINested.ConfiguratorType != ConfiguratorTypes.Wireless) //only attached the wireless - not the real LI
                                {
                                    // Passing -1 as the line number makes LineItem.ToString show
                                    // only the master number.
                                    AddLineToList(oLINested, limNumber, -1);
                                }                                
                            }                           
                        }
                    }
                    else
                    {
                        limNumber = oLIM.NumberForDisplay;
                        foreach (clsLineItem oLI in oLIM)
                        {
                            if (oLI.ConfiguratorType != ConfiguratorTypes.Wireless) // Only non-wireless line items
                            {
                                AddLineToList(oLI, limNumber, oLI.Number);
                            }
                        }


                    }
                }
            }
            Initialize();
            m_bLoading = false;
        }

        /// <summary>
        /// Edits a single line: the list box panel is hidden, and that one entry is selected on
        /// load, which enables the grid.
        /// </summary>
        public FormLineItemHeldItems(clsLineItem line, HeldItemDeliveryMethods defaultMethod, clsApplicationObject appObject, bool readOnly) : this(defaultMethod, appObject, readOnly)
        {
            m_bLoading = true;
            AddLineToList(line, 0, line.Number);
            // The form and its minimum size shrink by the list panel's width, read before
            // Panel1Collapsed is set.
            this.MinimumSize = new Size(this.MinimumSize.Width - splitPnlInfo.Panel1.Width, this.MinimumSize.Height);
            this.Width -= splitPnlInfo.Panel1.Width;
            splitPnlInfo.Panel1Collapsed = true;

            Initialize();
            m_bLoading = false;
        }

        #endregion

        #region Event Handlers/Methods

        /// <summary>
        /// Adds the display entry and the line object together so both lists stay in the same
        /// order.
        /// </summary>
        private void AddLineToList(clsLineItem oLI, int limNumber, int liNumber)
        {
            LineItem item = new LineItem();
            item.limNumber = limNumber;
            item.liID = oLI.LineItemID;
            item.liNumber = liNumber;
            // Removes newline, carriage return and tab characters so the description fits on one
            // list box row.
            item.liDescription = oLI.Description.Replace("\n", "").Replace("\r", "").Replace("\t", "");
            lstLineItems.Items.Add(item);
            m_lLineItems.Add(oLI);
        }

        /// <summary>
        /// Must run after all lines are added, since it gathers held items only from m_lLineItems.
        /// </summary>
        private void Initialize()
        {
            foreach (clsLineItem oLI in m_lLineItems)
            {
                foreach (LineItemHeldItem item in oLI.HeldItems)
                {
                    // Stamps the line's ID onto its held item before the new LineItemHeldItem is
                    // built from it, so the working entry can be matched back to its line.
                    item.LineItemID = oLI.LineItemID;
                    m_lWorkingHeldItems.Add(new LineItemHeldItem(item));
                }
            }

            

            igDeliveryMethodsList.Items.Clear();
            // QuotePrint is always offered; Sketch only when the resource schedule module is on.
            igDeliveryMethodsList.Items.Add(HeldItemDeliveryMethods.QuotePrint);
            if (m_oAppObject.AppConfig.ResourceScheduleModule)
            {
                igDeliveryMethodsList.Items.Add(HeldItemDeliveryMethods.Sketch);
            }

            foreach (HeldItemType itype in m_oAppObject.DataAccess.GetHeldItemTypes())
            {
                if (itype.Active)
                {
                    // Row key is the type ID as text; the grid handlers turn it back into an int
                    // with int.Parse.
                    iGRow row = iGridHeldItems.Rows.Add();
                    row.Cells["Name"].Value = itype.Name;
                    row.Tag = itype;
                    row.Key = itype.HeldItemTypeID.ToString();
                }
            }
            // Stays disabled until the Load handler or the user selects at least one line.
            this.iGridHeldItems.Enabled = false;
        }

        /// <summary>
        /// Enables every cell of the row and shows it as ticked with the given method and retention
        /// flag.
        /// </summary>
        public void SelectRow(iGRow oRow, HeldItemDeliveryMethods eDeliveryMethod, bool bTiedToRetention)
        {
            oRow.CellStyle.Enabled = iGBool.True;
            oRow.Cells["Selected"].Value = true;
            ((iGCell)oRow.Cells["Delivery Method"]).Value = eDeliveryMethod;
            oRow.Cells["Tied To Retention"].Value = bTiedToRetention;
        }

        /// <summary>
        /// Disables the row but re-enables its Selected cell, so the box can still be ticked, and
        /// resets the other cells to QuotePrint and false.
        /// </summary>
        public void DeselectRow(iGRow oRow)
        {
            oRow.CellStyle.Enabled = iGBool.False;
            oRow.Cells["Selected"].Enabled = iGBool.True;
            oRow.Cells["Selected"].Value = false;
            oRow.Cells["Delivery Method"].Value = HeldItemDeliveryMethods.QuotePrint;
            oRow.Cells["Tied To Retention"].Value = false;
        }

        /// <summary>
        /// Rebuilds the grid from the working list for the lines now selected. The m_bLoading guard
        /// keeps the chkAll change below from calling back into this method.
        /// </summary>
        private void lstLineItems_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!m_bLoading)
            {
                m_bLoading = true;
                // Selecting a subset by hand clears the select-all box.
                if (lstLineItems.SelectedItems.Count != lstLineItems.Items.Count)
                {
                    chkAll.Checked = false;
                }

                if (lstLineItems.SelectedItems.Count > 0)
                {
                    if (!m_bReadOnly)
                    {
                        this.iGridHeldItems.Enabled = true;
                    }
                    List<Guid> lLineIDs = new List<Guid>(lstLineItems.SelectedItems.Count);
                    foreach (LineItem item in lstLineItems.SelectedItems)
                    {
                        lLineIDs.Add(item.liID);
                    }

                    foreach (iGRow row in iGridHeldItems.Rows)
                    {
                        int iItemTypeID = int.Parse(row.Key);
                        bool bSelected = false;
                        bool bDeliveryMethodsEqual = false;
                        HeldItemDeliveryMethods eDeliveryMethod = HeldItemDeliveryMethods.QuotePrint;
                        bool bTiedToRetention = false;
                        // A type is shown ticked only when the number of items found equals the
                        // number of selected lines and every one is Selected.
                        LineItemHeldItemList items = m_lWorkingHeldItems.GetItemsByHeldItemTypeID(iItemTypeID, lLineIDs);
                        if (items.Count == lstLineItems.SelectedItems.Count)
                        {
                            // The first selected item sets the starting method and retention flag;
                            // any unselected item ends the loop with the row unticked.
                            foreach (LineItemHeldItem item in items)
                            {
                                if (!item.Selected)
                                {
                                    bSelected = false;
                                    break;
                                }
                                else if (!bSelected)
                                {
                                    bSelected = true;
                                    bDeliveryMethodsEqual = true;
                                    eDeliveryMethod = item.DeliveryMethod;
                                    bTiedToRetention = item.TiedToRetention;
                                }
                                else
                                {
                                    // Differing methods fall back to QuotePrint below. Retention
                                    // stays true only if all items are true: true, false, true
                                    // gives false at the second item, and it stays false.
                                    if (bDeliveryMethodsEqual && item.DeliveryMethod != eDeliveryMethod)
                                    {
                                        bDeliveryMethodsEqual = false;
                                    }
                                    if (item.TiedToRetention != bTiedToRetention)
                                    {
                                        bTiedToRetention = false;
                                    }
                                }
                            }
                        }

                        if (bSelected)
                        {
                            if (!bDeliveryMethodsEqual)
                            {
                                eDeliveryMethod = HeldItemDeliveryMethods.QuotePrint;
                            }
                            SelectRow(row, eDeliveryMethod, bTiedToRetention);
                        }
                        else
                        {
                            DeselectRow(row);
                        }
                    }
                }
                else
                {
                    this.iGridHeldItems.Enabled = false;
                }
            }
            m_bLoading = false;
        }

        /// <summary>
        /// Disabling the grid clears every row's display; the working list is not changed.
        /// </summary>
        private void iGridHeldItems_EnabledChanged(object sender, EventArgs e)
        {
            if (!iGridHeldItems.Enabled)
            {
                foreach (iGRow row in iGridHeldItems.Rows)
                {
                    DeselectRow(row);
                }
            }
        }

        /// <summary>
        /// Applies the edited cell to the held item of this type for each selected line, taking the
        /// first selected cell as the edited one.
        /// </summary>
        private void iGridHeldItems_AfterCommitEdit(object sender, iGAfterCommitEditEventArgs e)
        {
            if (!m_bLoading && iGridHeldItems.SelectedCells.Count > 0)
            {
                iGCell oCell = iGridHeldItems.SelectedCells[0];
                iGRow oRow = oCell.Row;
                int iItemTypeID = int.Parse(oRow.Key);
                if (oCell.ColKey == "Selected")
                {
                    // Ticking creates or updates an item for each selected line, using the default
                    // method and tied to retention.
                    if ((bool)oCell.Value)
                    {
                        //Select
                        SelectRow(oRow, m_eDefaultMethod, true);
                        
                        foreach (LineItem item in lstLineItems.SelectedItems)
                        {
                            LineItemHeldItem heldItem = m_lWorkingHeldItems.GetItem(iItemTypeID, item.liID);
                            if (heldItem == null)
                            {
                                heldItem = new LineItemHeldItem();
                                m_lWorkingHeldItems.Add(heldItem);
                            }
                            heldItem.LineItemID = item.liID;
                            heldItem.HeldItemTypeID = iItemTypeID;
                            heldItem.Selected = true;
                            heldItem.DeliveryMethod = m_eDefaultMethod;
                            heldItem.TiedToRetention = true;
                        }
                    }
                    else
                    {
                        DeselectRow(oRow);
                        //Deselect
                        foreach (LineItem item in lstLineItems.SelectedItems)
                        {
                            LineItemHeldItem heldItem = m_lWorkingHeldItems.GetItem(iItemTypeID, item.liID);
                            // Items with a LineItemHeldItemID of 0 are removed; others stay in the
                            // list with Selected set to false.
                            if (heldItem == null || heldItem.LineItemHeldItemID == 0)
                            {
                                m_lWorkingHeldItems.Remove(heldItem);
                            }
                            else
                            {
                                heldItem.Selected = false;
                            }
                        }
                    }
                }
                else
                {
                    // Method or retention edits go to every selected line, creating an item for
                    // any line that has none yet.
                    foreach (LineItem item in lstLineItems.SelectedItems)
                    {
                        LineItemHeldItem heldItem = m_lWorkingHeldItems.GetItem(iItemTypeID, item.liID);
                        if (heldItem == null)
                        {
                            heldItem = new LineItemHeldItem();
                            m_lWorkingHeldItems.Add(heldItem);
                        }
                        if (oCell.ColKey == "Delivery Method")
                        {
                            heldItem.DeliveryMethod = (HeldItemDeliveryMethods)oCell.Value;
                        }
                        else if (oCell.ColKey == "Tied to Retention")
                        {
                            heldItem.TiedToRetention = (bool)oCell.Value;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Replaces each line's HeldItems with the working items carrying its ID, unselected items
        /// included. The designer sets DialogResult.OK on this button, so the form closes after
        /// this runs.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            foreach (clsLineItem line in m_lLineItems)
            {
                line.HeldItems = m_lWorkingHeldItems.GetItemsByLineItemID(line.LineItemID);
            }
        }

        /// <summary>
        /// Sets SelectedIndex under the m_bLoading guard so the list handler does no work per
        /// change, then calls it once at the end.
        /// </summary>
        private void chkAll_CheckedChanged(object sender, EventArgs e)
        {
            if (!m_bLoading)
            {
                m_bLoading = true;
                if (chkAll.Checked)
                {
                    for (int i = 0; i < lstLineItems.Items.Count; i++)
                    {
                        lstLineItems.SelectedIndex = i;
                    }
                }
                else
                {
                    // -1 clears the whole selection.
                    lstLineItems.SelectedIndex = -1;
                }
                m_bLoading = false;
                lstLineItems_SelectedIndexChanged(sender, e);
            }
        }

        /// <summary>
        /// Selecting the first entry fires the list handler, which fills the grid. With no entries,
        /// setting DialogResult to Cancel closes a modally shown dialog.
        /// </summary>
        private void FormLineItemHeldItems_Load(object sender, EventArgs e)
        {
            if (lstLineItems.Items.Count > 0)
            {
                lstLineItems.SelectedIndex = 0;
            }
            else
            {
                this.DialogResult = DialogResult.Cancel;
            }
        }

        #endregion

        #region Designer

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The column keys set here ("Selected", "Name", "Delivery Method", "Tied to Retention")
        /// are the names the handlers use to find cells. MultiExtended lets the user select several
        /// lines at once.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormLineItemHeldItems));
            iGColPattern iGColPattern1 = new iGColPattern();
            iGColPattern iGColPattern2 = new iGColPattern();
            iGColPattern iGColPattern3 = new iGColPattern();
            iGColPattern iGColPattern4 = new iGColPattern();
            this.igChkBxCellStyle = new iGCellStyle(true);
            this.igColHdrStyle = new iGColHdrStyle(true);
            this.igTxtCellStyle = new iGCellStyle(true);
            this.igCmbBxCellStyle = new iGCellStyle(true);
            this.igDeliveryMethodsList = new iGDropDownList();
            this.splitPnlMain = new System.Windows.Forms.SplitContainer();
            this.splitPnlInfo = new System.Windows.Forms.SplitContainer();
            this.gbxLineItems = new System.Windows.Forms.GroupBox();
            this.splitPnlLineItems = new System.Windows.Forms.SplitContainer();
            this.lstLineItems = new System.Windows.Forms.ListBox();
            this.chkAll = new System.Windows.Forms.CheckBox();
            this.gbxItemsToHold = new System.Windows.Forms.GroupBox();
            this.iGridHeldItems = new iGrid();
            this.igDefaultCellStyle = new iGCellStyle(true);
            this.iGrid1DefaultColHdrStyle = new iGColHdrStyle(true);
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).BeginInit();
            this.splitPnlMain.Panel1.SuspendLayout();
            this.splitPnlMain.Panel2.SuspendLayout();
            this.splitPnlMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlInfo)).BeginInit();
            this.splitPnlInfo.Panel1.SuspendLayout();
            this.splitPnlInfo.Panel2.SuspendLayout();
            this.splitPnlInfo.SuspendLayout();
            this.gbxLineItems.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlLineItems)).BeginInit();
            this.splitPnlLineItems.Panel1.SuspendLayout();
            this.splitPnlLineItems.Panel2.SuspendLayout();
            this.splitPnlLineItems.SuspendLayout();
            this.gbxItemsToHold.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.iGridHeldItems)).BeginInit();
            this.SuspendLayout();
            // 
            // igChkBxCellStyle
            // 
            this.igChkBxCellStyle.SingleClickEdit = iGBool.True;
            this.igChkBxCellStyle.Type = iGCellType.Check;
            // 
            // igTxtCellStyle
            // 
            this.igTxtCellStyle.ReadOnly = iGBool.True;
            this.igTxtCellStyle.Selectable = iGBool.False;
            // 
            // igCmbBxCellStyle
            // 
            this.igCmbBxCellStyle.DropDownControl = this.igDeliveryMethodsList;
            this.igCmbBxCellStyle.SingleClickEdit = iGBool.True;
            // 
            // splitPnlMain
            // 
            resources.ApplyResources(this.splitPnlMain, "splitPnlMain");
            this.splitPnlMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPnlMain.Name = "splitPnlMain";
            // 
            // splitPnlMain.Panel1
            // 
            this.splitPnlMain.Panel1.Controls.Add(this.splitPnlInfo);
            // 
            // splitPnlMain.Panel2
            // 
            this.splitPnlMain.Panel2.Controls.Add(this.btnCancel);
            this.splitPnlMain.Panel2.Controls.Add(this.btnAccept);
            // 
            // splitPnlInfo
            // 
            resources.ApplyResources(this.splitPnlInfo, "splitPnlInfo");
            this.splitPnlInfo.FixedPanel = System.Windows.Forms.FixedPanel.Panel1;
            this.splitPnlInfo.Name = "splitPnlInfo";
            // 
            // splitPnlInfo.Panel1
            // 
            this.splitPnlInfo.Panel1.Controls.Add(this.gbxLineItems);
            // 
            // splitPnlInfo.Panel2
            // 
            this.splitPnlInfo.Panel2.Controls.Add(this.gbxItemsToHold);
            // 
            // gbxLineItems
            // 
            this.gbxLineItems.Controls.Add(this.splitPnlLineItems);
            resources.ApplyResources(this.gbxLineItems, "gbxLineItems");
            this.gbxLineItems.Name = "gbxLineItems";
            this.gbxLineItems.TabStop = false;
            // 
            // splitPnlLineItems
            // 
            resources.ApplyResources(this.splitPnlLineItems, "splitPnlLineItems");
            this.splitPnlLineItems.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitPnlLineItems.Name = "splitPnlLineItems";
            // 
            // splitPnlLineItems.Panel1
            // 
            this.splitPnlLineItems.Panel1.Controls.Add(this.lstLineItems);
            // 
            // splitPnlLineItems.Panel2
            // 
            this.splitPnlLineItems.Panel2.Controls.Add(this.chkAll);
            // 
            // lstLineItems
            // 
            resources.ApplyResources(this.lstLineItems, "lstLineItems");
            this.lstLineItems.FormattingEnabled = true;
            this.lstLineItems.Name = "lstLineItems";
            this.lstLineItems.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            this.lstLineItems.SelectedIndexChanged += new System.EventHandler(this.lstLineItems_SelectedIndexChanged);
            // 
            // chkAll
            // 
            resources.ApplyResources(this.chkAll, "chkAll");
            this.chkAll.Name = "chkAll";
            this.chkAll.CheckedChanged += new System.EventHandler(this.chkAll_CheckedChanged);
            // 
            // gbxItemsToHold
            // 
            this.gbxItemsToHold.Controls.Add(this.iGridHeldItems);
            resources.ApplyResources(this.gbxItemsToHold, "gbxItemsToHold");
            this.gbxItemsToHold.Name = "gbxItemsToHold";
            this.gbxItemsToHold.TabStop = false;
            // 
            // iGridHeldItems
            // 
            iGColPattern1.CellStyle = this.igChkBxCellStyle;
            iGColPattern1.ColHdrStyle = this.igColHdrStyle;
            iGColPattern1.Key = "Selected";
            resources.ApplyResources(iGColPattern1, "iGColPattern1");
            iGColPattern2.CellStyle = this.igTxtCellStyle;
            iGColPattern2.ColHdrStyle = this.igColHdrStyle;
            iGColPattern2.Key = "Name";
            resources.ApplyResources(iGColPattern2, "iGColPattern2");
            iGColPattern3.CellStyle = this.igCmbBxCellStyle;
            iGColPattern3.ColHdrStyle = this.igColHdrStyle;
            iGColPattern3.Key = "Delivery Method";
            resources.ApplyResources(iGColPattern3, "iGColPattern3");
            iGColPattern4.CellStyle = this.igChkBxCellStyle;
            iGColPattern4.ColHdrStyle = this.igColHdrStyle;
            iGColPattern4.Key = "Tied to Retention";
            resources.ApplyResources(iGColPattern4, "iGColPattern4");
            this.iGridHeldItems.Cols.AddRange(new iGColPattern[] {
            iGColPattern1,
            iGColPattern2,
            iGColPattern3,
            iGColPattern4});
            this.iGridHeldItems.DefaultAutoGroupRow.Height = 20;
            this.iGridHeldItems.DefaultCol.CellStyle = this.igDefaultCellStyle;
            this.iGridHeldItems.DefaultCol.ColHdrStyle = this.iGrid1DefaultColHdrStyle;
            this.iGridHeldItems.DefaultRow.Height = ((int)(resources.GetObject("resource.Height")));
            this.iGridHeldItems.DefaultRow.NormalCellHeight = ((int)(resources.GetObject("resource.NormalCellHeight")));
            resources.ApplyResources(this.iGridHeldItems, "iGridHeldItems");
            this.iGridHeldItems.Header.Height = ((int)(resources.GetObject("iGridHeldItems.Header.Height")));
            this.iGridHeldItems.HighlightSelCells = false;
            this.iGridHeldItems.Name = "iGridHeldItems";
            this.iGridHeldItems.RowResizeMode = iGRowResizeMode.NotAllowed;
            this.iGridHeldItems.SingleClickEdit = true;
            this.iGridHeldItems.UniqueKeys = true;
            this.iGridHeldItems.AfterCommitEdit += new iGAfterCommitEditEventHandler(this.iGridHeldItems_AfterCommitEdit);
            this.iGridHeldItems.EnabledChanged += new System.EventHandler(this.iGridHeldItems_EnabledChanged);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // FormLineItemHeldItems
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.splitPnlMain);
            this.Name = "FormLineItemHeldItems";
            this.Load += new System.EventHandler(this.FormLineItemHeldItems_Load);
            this.splitPnlMain.Panel1.ResumeLayout(false);
            this.splitPnlMain.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlMain)).EndInit();
            this.splitPnlMain.ResumeLayout(false);
            this.splitPnlInfo.Panel1.ResumeLayout(false);
            this.splitPnlInfo.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlInfo)).EndInit();
            this.splitPnlInfo.ResumeLayout(false);
            this.gbxLineItems.ResumeLayout(false);
            this.splitPnlLineItems.Panel1.ResumeLayout(false);
            this.splitPnlLineItems.Panel2.ResumeLayout(false);
            this.splitPnlLineItems.Panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitPnlLineItems)).EndInit();
            this.splitPnlLineItems.ResumeLayout(false);
            this.gbxItemsToHold.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.iGridHeldItems)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }


    /// <summary>
    /// One list box entry: the master and line numbers, the line's ID, and its description.
    /// </summary>
    struct LineItem
    {
        public int limNumber;
        public Guid liID;
        public int liNumber;
        public string liDescription;
        public override string ToString()
        {
            string s = limNumber.ToString();
            if (liNumber != -1)
            {
                s += "-" + liNumber.ToString();
            }
            if (!string.IsNullOrEmpty(liDescription))
            {
                s += " - " + liDescription.Replace("\n", "").Replace("\r", "").Replace("\t", "");
            }
            return s;
        }

    }
}
