/*
 * Dialog shown when a shipment is completed, asking what should happen to work order groups that
 * are not fully loaded. The main constructor reads the user's permission, lists the partly loaded
 * groups in a grid, fills a drop-down with other open shipments and loads back-order reasons, in
 * that order because each later step reads fields an earlier one set. The radio buttons decide
 * which WorkOrderCompleteShipment value OK stores, and the move-into choice replaces ShipmentID
 * with the target's ID. The caller then reads StatusWorkOrders, ShipmentID and the reason
 * properties.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Data;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Scheduling;


namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    /// <summary>
    /// Summary description for frmShipmentComplete.
    /// </summary>
    public class frmShipmentComplete : System.Windows.Forms.Form
    {
        #region Class attributes

        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Shipping_Module/Complete_Shipment_Form.htm";
        private HelpProvider hpHelpProvider;
        private System.Windows.Forms.PictureBox picInfo;
        private System.Windows.Forms.Label lblSelect;
        private System.Windows.Forms.RadioButton rbtnMove;
        private System.Windows.Forms.RadioButton rbtnRemove;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private WorkOrderGroupList m_WorkOrderGroupList;
        /// <summary>
        /// Holds the chosen WorkOrderCompleteShipment value cast to a byte; btnOK_Click sets it,
        /// and so can StatusWorkOrders.
        /// </summary>
        private byte m_StatusWorkOrders;
        private System.Windows.Forms.ComboBox cbxMove;
        private System.Windows.Forms.RadioButton rbtnMoveWO;
        private BaseDataAccess m_DataAccess;
        private ShipmentList m_ShipmentList;
        /// <summary>
        /// Starts as the completed shipment's ID in string form. LoadData compares against it to
        /// leave that shipment out of the drop-down, and btnOK_Click may overwrite it with the
        /// target shipment's ID.
        /// </summary>
        private string m_ShipmentID;
        /// <summary>
        /// Result of the ShpCompleteMayMarkAllWO security check; it gates the mark-all radio button
        /// and the fallback default choice.
        /// </summary>
        private bool m_bEnableMarkAllWOComplete;
        private SchedulerConfiguration m_oConfig;
        private System.Windows.Forms.DataGridView dgvWO;
        private BackOrderReasonControl backOrderReasonControl1;
        /// <summary>
        /// Table behind the grid, with one row per partly loaded work order group; it stays null
        /// until PopulateData runs.
        /// </summary>
        private DataTable m_DT;
        private System.Windows.Forms.Label lblInternalShipmentWarning;
        private System.ComponentModel.Container components;

        #endregion


        #region Class constructors

        /// <summary>
        /// Constructs a frmShipmentComplete object.
        /// </summary>
        /// <param name="oShipment"></param>
        /// <param name="DataAccess"></param>
        public frmShipmentComplete(Shipment oShipment, BaseDataAccess DataAccess, clsApplicationObject AppObject, SchedulerConfiguration Config)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            hpHelpProvider = new HelpProvider();

            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);


            // The configuration and the permission flag must be set before PopulateData, because
            // PopulateData reads the default choice from the first and CheckDefaultChoice reads
            // the second.
            m_oConfig = Config;

            // Use security settings
            SetSecuritySetting(AppObject);

            m_DataAccess = DataAccess;

            // set shipment id
            m_ShipmentID = oShipment.ID.ToString();
            // The label names this shipment in quotes as "number - name".
            rbtnMove.Text = "Remove the unloaded work orders from this Shipment  \"" + oShipment.ShipmentNumber + " - " + oShipment.Name + "\"";

            // set icon image
            picInfo.Image = SystemIcons.Information.ToBitmap();

            // get the work order list in groups
            m_WorkOrderGroupList = oShipment.WorkOrderGroups;

            // PopulateData may check a default radio button. LoadData runs after it and, when no
            // other shipment is open, disables the move-into option and falls back from it, so
            // this order lets that fallback replace a default that cannot be used.
            PopulateData(m_WorkOrderGroupList);
            LoadData();
            LoadReasons();

            // set the alternate row color
            DataGridViewCellStyle aradgvRowStyle;
            aradgvRowStyle = new DataGridViewCellStyle();
            // Every second grid row takes the configured alternate background colour.
            aradgvRowStyle.BackColor = m_oConfig.AlternateRowColor;
            dgvWO.AlternatingRowsDefaultCellStyle = aradgvRowStyle;

            // For an internal shipment a confirmation line appears at the top and every control
            // below it moves down 27 pixels. The grid and buttons are first re-anchored to the
            // top-left. With their designer anchors to the bottom, growing Height would already
            // stretch or shift them, and the explicit += 27 would then move them a second time.
            if (oShipment.IsInternal)
            {
                lblInternalShipmentWarning.Text = "Are you sure Shipment " + oShipment.ShipmentNumber + " has left " + oShipment.ShippingBranchName + " for " + oShipment.ReceivingBranchName + "?";
                lblInternalShipmentWarning.Visible = true;
                picInfo.Top += 27;
                lblSelect.Top += 27;
                rbtnMove.Top += 27;
                rbtnMoveWO.Top += 27;
                rbtnRemove.Top += 27;
                cbxMove.Top += 27;
                backOrderReasonControl1.Top += 27;
                dgvWO.Anchor = AnchorStyles.Top | AnchorStyles.Left;
                btnOK.Anchor = AnchorStyles.Top | AnchorStyles.Left;
                btnCancel.Anchor = AnchorStyles.Top | AnchorStyles.Left;
                dgvWO.Top += 27;
                btnOK.Top += 27;
                btnCancel.Top += 27;
                Height += 27;
            }
        }

        /// <summary>
        /// Constructs a frmShipmentComplete object.
        /// </summary>
        public frmShipmentComplete()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            // This constructor only builds the controls and the help link. Data access,
            // configuration, shipment ID and grid data stay unset, so
            // PartiallyLoadedWorkOrderGroupCount reports -1.
            hpHelpProvider = new HelpProvider();

            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }
        #endregion

        #region Class methods

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.picInfo = new System.Windows.Forms.PictureBox();
            this.lblSelect = new System.Windows.Forms.Label();
            this.rbtnMove = new System.Windows.Forms.RadioButton();
            this.rbtnRemove = new System.Windows.Forms.RadioButton();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.cbxMove = new System.Windows.Forms.ComboBox();
            this.rbtnMoveWO = new System.Windows.Forms.RadioButton();
            this.dgvWO = new System.Windows.Forms.DataGridView();
            this.backOrderReasonControl1 = new BackOrderReasonControl();
            this.lblInternalShipmentWarning = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.picInfo)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvWO)).BeginInit();
            this.SuspendLayout();
            // 
            // picInfo
            // 
            this.picInfo.Location = new System.Drawing.Point(12, 12);
            this.picInfo.Name = "picInfo";
            this.picInfo.Size = new System.Drawing.Size(75, 52);
            this.picInfo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.picInfo.TabIndex = 14;
            this.picInfo.TabStop = false;
            // 
            // lblSelect
            // 
            this.lblSelect.AutoSize = true;
            this.lblSelect.Location = new System.Drawing.Point(93, 25);
            this.lblSelect.Name = "lblSelect";
            this.lblSelect.Size = new System.Drawing.Size(174, 13);
            this.lblSelect.TabIndex = 0;
            this.lblSelect.Text = "Select an action below to continue:";
            // 
            // rbtnMove
            // 
            this.rbtnMove.Location = new System.Drawing.Point(12, 90);
            this.rbtnMove.Name = "rbtnMove";
            this.rbtnMove.Size = new System.Drawing.Size(456, 17);
            this.rbtnMove.TabIndex = 2;
            this.rbtnMove.Text = "Remove unloaded work orders from this shipment ";
            this.rbtnMove.Click += new System.EventHandler(rbtnMove_CheckedChanged);
            // 
            // rbtnRemove
            // 
            this.rbtnRemove.Checked = true;
            this.rbtnRemove.Location = new System.Drawing.Point(12, 67);
            this.rbtnRemove.Name = "rbtnRemove";
            this.rbtnRemove.Size = new System.Drawing.Size(456, 17);
            this.rbtnRemove.TabIndex = 1;
            this.rbtnRemove.TabStop = true;
            this.rbtnRemove.Text = "Mark all work orders as loaded";
            this.rbtnRemove.Click += new System.EventHandler(rbtnRemove_CheckedChanged);
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(392, 400);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 8;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Location = new System.Drawing.Point(316, 400);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 7;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // cbxMove
            // 
            this.cbxMove.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxMove.Enabled = false;
            this.cbxMove.Location = new System.Drawing.Point(234, 112);
            this.cbxMove.Name = "cbxMove";
            this.cbxMove.Size = new System.Drawing.Size(232, 21);
            this.cbxMove.TabIndex = 4;
            // 
            // rbtnMoveWO
            // 
            this.rbtnMoveWO.Location = new System.Drawing.Point(12, 113);
            this.rbtnMoveWO.Name = "rbtnMoveWO";
            this.rbtnMoveWO.Size = new System.Drawing.Size(282, 17);
            this.rbtnMoveWO.TabIndex = 3;
            this.rbtnMoveWO.Text = "Move unloaded work orders into shipment:";
            this.rbtnMoveWO.Click += new System.EventHandler(this.rbtnMoveWO_CheckedChanged);
            // 
            // dgvWO
            // 
            this.dgvWO.AllowUserToAddRows = false;
            this.dgvWO.AllowUserToDeleteRows = false;
            this.dgvWO.AllowUserToResizeRows = false;
            this.dgvWO.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.dgvWO.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvWO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvWO.Location = new System.Drawing.Point(12, 240);
            this.dgvWO.Name = "dgvWO";
            this.dgvWO.ReadOnly = true;
            this.dgvWO.RowHeadersVisible = false;
            this.dgvWO.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvWO.Size = new System.Drawing.Size(456, 156);
            this.dgvWO.TabIndex = 6;
            // 
            // backOrderReasonControl1
            // 
            this.backOrderReasonControl1.Location = new System.Drawing.Point(4, 140);
            this.backOrderReasonControl1.Name = "backOrderReasonControl1";
            this.backOrderReasonControl1.Size = new System.Drawing.Size(464, 96);
            this.backOrderReasonControl1.TabIndex = 5;
            // 
            // lblInternalShipmentWarning
            // 
            this.lblInternalShipmentWarning.AutoSize = true;
            this.lblInternalShipmentWarning.Location = new System.Drawing.Point(12, 9);
            this.lblInternalShipmentWarning.Name = "lblInternalShipmentWarning";
            this.lblInternalShipmentWarning.Size = new System.Drawing.Size(66, 13);
            this.lblInternalShipmentWarning.TabIndex = 15;
            this.lblInternalShipmentWarning.Text = "Are you sure";
            this.lblInternalShipmentWarning.Visible = false;
            // 
            // frmShipmentComplete
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(474, 431);
            this.Controls.Add(this.lblInternalShipmentWarning);
            this.Controls.Add(this.backOrderReasonControl1);
            this.Controls.Add(this.dgvWO);
            this.Controls.Add(this.cbxMove);
            this.Controls.Add(this.rbtnMoveWO);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.picInfo);
            this.Controls.Add(this.lblSelect);
            this.Controls.Add(this.rbtnMove);
            this.Controls.Add(this.rbtnRemove);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmShipmentComplete";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Complete Shipment ";
            ((System.ComponentModel.ISupportInitialize)(this.picInfo)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvWO)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }		

        /// <summary>
        /// Sets security settings.
        /// </summary>
        /// <param name="AppObject"></param>
        private void SetSecuritySetting(clsApplicationObject AppObject)
        {
            // Without this permission the mark-all option stays visible but cannot be selected by
            // the user.
            m_bEnableMarkAllWOComplete = BaseDataAccess.GetUserSecurity(AppObject.User, "ShpCompleteMayMarkAllWO");
            rbtnRemove.Enabled = m_bEnableMarkAllWOComplete;
        }

        #endregion

        #region Class properties

        /// <summary>
        /// Returns -1 when PopulateData never ran. Returns 0 when every group is fully loaded, in
        /// which case the form shows only the mark-all message.
        /// </summary>
        public int PartiallyLoadedWorkOrderGroupCount
        {
            get
            {
                if (m_DT == null)
                    return -1;
                else
                    return m_DT.Rows.Count;
            }
        }

        public string ShipmentID
        {
            get
            {
                return m_ShipmentID;
            }
            set
            {
                m_ShipmentID = value;
            }
        }


        public byte StatusWorkOrders
        {
            get
            {
                return m_StatusWorkOrders;
            }
            set
            {
                m_StatusWorkOrders = value;
            }
        }

        /// <summary>
        /// Both properties pass through whatever the reason control holds when they are read,
        /// whether or not the control was enabled.
        /// </summary>
        public int BackOrderReasonID
        {
            get
            {
                return backOrderReasonControl1.BackOrderReasonID;
            }
        }

        public string BackOrderComment
        {
            get
            {
                return backOrderReasonControl1.BackOrderComment;
            }
        }

        /// <summary>
        /// Populate the grid with the partially loaded work order groups.
        /// </summary>
        /// <param name="oWorkOrderGroupList"></param>
        private void PopulateData(WorkOrderGroupList oWorkOrderGroupList)
        {
            // The table is rebuilt from scratch on every call, so the block below always runs and
            // recreates all six columns.
            m_DT = null;

            if (m_DT == null)
            {
                m_DT = new DataTable();
                DataColumn myDataColumn = new DataColumn();
                myDataColumn.Caption = "Order #";
                myDataColumn.ColumnName = "Order #";
                m_DT.Columns.Add(myDataColumn);

                myDataColumn = new DataColumn();
                myDataColumn.Caption = "WO #";
                myDataColumn.ColumnName = "WO #";
                m_DT.Columns.Add(myDataColumn);

                myDataColumn = new DataColumn();
                myDataColumn.Caption = "Customer";
                myDataColumn.ColumnName = "Customer";
                m_DT.Columns.Add(myDataColumn);

                myDataColumn = new DataColumn();
                myDataColumn.Caption = "PO #";
                myDataColumn.ColumnName = "PO #";
                m_DT.Columns.Add(myDataColumn);

                myDataColumn = new DataColumn();
                myDataColumn.Caption = "Ship Qty";
                myDataColumn.ColumnName = "Ship Qty";
                m_DT.Columns.Add(myDataColumn);

                myDataColumn = new DataColumn();
                myDataColumn.Caption = "Load Qty";
                myDataColumn.ColumnName = "Load Qty";
                m_DT.Columns.Add(myDataColumn);
                myDataColumn.Dispose();
                myDataColumn = null;
            }

            m_DT.Clear();

            for (int i = 0; i < oWorkOrderGroupList.Count; i++)
            {
                WorkOrderGroup oWOG = oWorkOrderGroupList[i];

                // A group is listed only if it has at least one work order and its loaded quantity
                // differs from its quantity. For example, Quantity 10 with QuantityLoaded 10 is
                // skipped, while 10 with 6 becomes a row.
                if (oWOG.WorkOrders.Count > 0 && (oWOG.QuantityLoaded != oWOG.Quantity))
                {
                    // show only the first workorder since the rest are the same
                    WorkOrder oWO = oWOG.WorkOrders[0];

                    DataRow myDataRow = m_DT.NewRow();

                    // The WO number is trimmed and then cut at its first space, so "12345 A" shows
                    // as "12345"; a number without spaces is kept whole.
                    string sWONum = oWO.WorkOrderNumber.Trim();
                    int iSpaceFound = sWONum.IndexOf(" ");
                    if (iSpaceFound > 0)
                    {
                        sWONum = sWONum.Substring(0, iSpaceFound);
                        sWONum = sWONum.Trim();
                    }

                    myDataRow["Order #"] = oWO.QuoteNumber;
                    myDataRow["WO #"] = sWONum;
                    myDataRow["Customer"] = oWO.BillName;
                    myDataRow["PO #"] = oWO.PONumber;
                    myDataRow["Ship Qty"] = oWOG.Quantity;
                    myDataRow["Load Qty"] = oWOG.QuantityLoaded;

                    m_DT.Rows.Add(myDataRow);
                    myDataRow = null;
                }
            }

            dgvWO.DataSource = m_DT;

            // With nothing partly loaded, the grid and every choice are hidden, the prompt says
            // all work orders will be marked loaded, and the form shrinks to 390x125.
            if (m_DT.Rows.Count == 0)
            {
                rbtnRemove.Visible = false;
                rbtnMove.Visible = false;
                dgvWO.Visible = false;
                rbtnMoveWO.Visible = false;
                cbxMove.Visible = false;
                lblSelect.Text = "All work orders will be marked as loaded";
                ClientSize = new System.Drawing.Size(390, 125);
            }
            else if (m_oConfig.DefaultRadioButtonCompleteShipment == Convert.ToInt32(WorkOrderCompleteShipment.MoveUnLoadedToShipmentInList))
            {
                // The configured default is an int compared against the enum values converted to
                // int.
                rbtnMove.Checked = true;
            }
            else if (m_oConfig.DefaultRadioButtonCompleteShipment == Convert.ToInt32(WorkOrderCompleteShipment.MoveUnLoadedToSelectedShipment))
            {
                // The radio handlers listen to Click, which setting Checked in code does not
                // raise, so the drop-down is enabled here by hand.
                rbtnMoveWO.Checked = true;
                cbxMove.Enabled = true;
            }
            else // default always to "Keep..." radio button
            {
                // Any other configured value, including one matching no enum member, ends here.
                CheckDefaultChoice();
            }
        }

        /// <summary>
        /// Checks the "Keep..." choice when the user may mark all work orders complete, and the
        /// move into the list otherwise.
        /// </summary>
        private void CheckDefaultChoice()
        {
            // Used both by PopulateData and by LoadData when the move-into option has no target
            // shipment.
            if (m_bEnableMarkAllWOComplete)
                rbtnRemove.Checked = true;
            else
                rbtnMove.Checked = true;
        }

        #endregion

        #region ListView event handlers

        #endregion

        #region Button event handlers

        /// <summary>
        /// Event handler for the BTNCANCEL click.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            // Setting DialogResult closes the modal form; the designer already gives this button
            // the same result.
            DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Event handler for the BTNOK click.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            // Exactly one checked radio button maps to one WorkOrderCompleteShipment value;
            // mark-all stores KeepUnLoadedInShipment.
            if (rbtnRemove.Checked == true)
            {
                m_StatusWorkOrders = (byte)WorkOrderCompleteShipment.KeepUnLoadedInShipment;
            }
            else if (rbtnMove.Checked == true)
            {
                m_StatusWorkOrders = (byte)WorkOrderCompleteShipment.MoveUnLoadedToShipmentInList;
            }
            else if (rbtnMoveWO.Checked == true)
            {
                m_StatusWorkOrders = (byte)WorkOrderCompleteShipment.MoveUnLoadedToSelectedShipment;
                // With no selection, ShipmentID keeps the completed shipment's own ID.
                if (cbxMove.SelectedIndex != -1)
                {
                    // SelectedValue comes from the bound table's ID column, so ShipmentID now
                    // names the target shipment.
                    string sShipmentID = cbxMove.SelectedValue.ToString();
                    this.ShipmentID = sShipmentID;
                }
            }

            // When the configuration requires a reason, either move option needs a reason ID above
            // 0. The warning returns without setting DialogResult, so the form stays open while
            // the status and ShipmentID already set above are kept. The mark-all choice never
            // needs a reason.
            if (m_oConfig.RequireBackOrderReason)
            {
                if (backOrderReasonControl1.BackOrderReasonID <= 0)
                {
                    if (rbtnMove.Checked == true || rbtnMoveWO.Checked == true)
                    {
                        MessageBox.Show("A reason is required when back ordering these work orders.",
                            "Back Order", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                }
            }

            // OK has no designer DialogResult, so this assignment is what closes the form, and
            // callers see Yes rather than OK.
            DialogResult = DialogResult.Yes;
        }

        /// <summary>
        /// Event handler for the radio button click event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void rbtnRemove_CheckedChanged(object sender, System.EventArgs e)
        {
            // Mark-all needs neither a target shipment nor a reason, so both controls are disabled
            // while it is checked.
            cbxMove.Enabled = !(rbtnRemove.Checked);
            backOrderReasonControl1.Enable = !(rbtnRemove.Checked);
        }

        /// <summary>
        /// Event handler for the radio button click event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void rbtnMove_CheckedChanged(object sender, System.EventArgs e)
        {
            // This option uses no target shipment, so the drop-down is disabled and the reason
            // control enabled while it is checked.
            cbxMove.Enabled = !(rbtnMove.Checked);
            backOrderReasonControl1.Enable = (rbtnMove.Checked);
        }

        private void rbtnMoveWO_CheckedChanged(object sender, System.EventArgs e)
        {
            // The drop-down is enabled on every click of this button; when there are no targets,
            // LoadData has already disabled the button itself.
            cbxMove.Enabled = true;
            backOrderReasonControl1.Enable = (rbtnMoveWO.Checked);
        }

        #endregion

        private void LoadData()
        {
            // Only shipments that are not loaded, partly loaded or partly shipped are offered as
            // move targets.
            ShipmentStatus[] shipmentStatuses = {ShipmentStatus.NotLoaded, 
                                                 ShipmentStatus.PartiallyLoaded,
                                                 ShipmentStatus.PartialShipped};

            m_ShipmentList = m_DataAccess.GetShipments(shipmentStatuses);

            DataTable myShipmentRefTable = null;

            // As in PopulateData, a fresh two-column table is always built here.
            if (myShipmentRefTable == null)
            {
                myShipmentRefTable = new DataTable();
                DataColumn myDataColumn = new DataColumn();
                myDataColumn.Caption = "ID";
                myDataColumn.ColumnName = "ID";
                myShipmentRefTable.Columns.Add(myDataColumn);

                myDataColumn = new DataColumn();
                myDataColumn.Caption = "Description";
                myDataColumn.ColumnName = "Description";
                myShipmentRefTable.Columns.Add(myDataColumn);
                myDataColumn.Dispose();
                myDataColumn = null;
            }

            myShipmentRefTable.Clear();

            foreach (Shipment oShipment in m_ShipmentList)
            {
                // The shipment being completed is left out by comparing the IDs in string form.
                if (oShipment.ID.ToString() != m_ShipmentID)
                {
                    DataRow myDataRow = myShipmentRefTable.NewRow();
                    // The description reads "number - name". The ID goes into a column with no
                    // DataType set, and such a column stores its values as strings.
                    myDataRow["Description"] = oShipment.ShipmentNumber + " - " + oShipment.Name;
                    myDataRow["ID"] = oShipment.ID;
                    myShipmentRefTable.Rows.Add(myDataRow);
                    myDataRow = null;
                }
            }

            this.cbxMove.BeginUpdate();
            // ValueMember and DisplayMember are set before DataSource, so the binding uses them
            // from the start.
            this.cbxMove.ValueMember = "ID";
            this.cbxMove.DisplayMember = "Description";
            this.cbxMove.DataSource = myShipmentRefTable;
            this.cbxMove.EndUpdate();
            
            // With at least one target, the first one is preselected. Otherwise the move-into
            // option is disabled and, if PopulateData had checked it, the default choice is
            // applied instead.
            if (cbxMove.Items.Count > 0)
            {
                cbxMove.SelectedIndex = 0;
            }
            else
            {
                this.rbtnMoveWO.Enabled = false;
                this.cbxMove.Enabled = false;
                if (this.rbtnMoveWO.Checked)
                {
                    CheckDefaultChoice();
                }
            }
        }

        /// <summary>
        /// Loads the back order reasons into the reason control
        /// </summary>
        private void LoadReasons()
        {
            // Loads the reasons the same way FormBackOrderReason.LoadReasons does: the control
            // gets the data-access object, then the list built from the BackOrderReasons table,
            // when that table is present.
            backOrderReasonControl1.Initialize(m_DataAccess);
         
            DataSet ds = null;
            System.Collections.Generic.List<BackOrderReason> list = new System.Collections.Generic.List<BackOrderReason>();
            BackOrderReason oReason;

            ds = m_DataAccess.LoadAllBackOrderReasons();
            if ((ds != null) && (ds.Tables["BackOrderReasons"] != null))
            {
                foreach (DataRow dr in ds.Tables["BackOrderReasons"].Rows)
                {
                    oReason = new BackOrderReason();
                    // Each row needs a BackOrderReasonID that converts to int and a Reason column.
                    oReason.BackOrderReasonID = Convert.ToInt32(dr["BackOrderReasonID"]);
                    oReason.Reason = dr["Reason"].ToString();
                    list.Add(oReason);
                }
                backOrderReasonControl1.SetReasons(list);
            }
        }

    }
}
