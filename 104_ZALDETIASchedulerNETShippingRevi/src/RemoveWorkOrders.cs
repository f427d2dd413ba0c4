/*
 * Shows a dialog listing a shipment's work orders and asks whether to remove them from that
 * shipment or move them into another one, together with a back-order reason and comment. After
 * construction the caller must run Initialize. Initialize stores the data-access object and
 * shipment ID, fills the grid and back-order reasons through PopulateData, then fills the target
 * list through LoadData. OK records the choice in StatusWorkOrders and, for a move, replaces
 * ShipmentID with the chosen target before closing with Yes; Cancel closes with No. The caller
 * then reads StatusWorkOrders, ShipmentID, BackOrderReasonID and BackOrderComment.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using System.Data;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    /// <summary>
    /// Summary description for RemoveWorkOrders.
    /// </summary>
    public class RemoveWorkOrders : System.Windows.Forms.Form
    {
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = "CalnoVio/Shipping_Module/Unplanning_Work_Orders_for_a_Shipment.htm";

        private System.Windows.Forms.HelpProvider hpHelpProvider;

        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.RadioButton rbtnRemove;
        private System.Windows.Forms.RadioButton rbtnMove;
        private System.Windows.Forms.ComboBox cbxMove;

        private WorkOrderGroupList m_WorkOrderGroupList;
        private WorkOrderList m_WorkOrderList;
        private ShipmentList m_ShipmentList;
        private BaseDataAccess m_DataAccess;
        private int m_ShipmentStatus;
        /// <summary>
        /// 0 until OK is pressed, then 1 for remove or 2 for move.
        /// </summary>
        private byte m_StatusWorkOrders;
        /// <summary>
        /// Holds the source shipment given to Initialize, which LoadData leaves out of the targets;
        /// after a move with a selected target it holds the target ID instead.
        /// </summary>
        private string m_ShipmentID;

        private System.Windows.Forms.PictureBox pictureBox1;

        private System.Windows.Forms.DataGridView dgvWO;
        private System.Windows.Forms.DataGridViewTextBoxColumn WO;
        private System.Windows.Forms.DataGridViewTextBoxColumn SO;
        private System.Windows.Forms.DataGridViewTextBoxColumn LIQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn WOQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn IsLoaded;
        private System.Windows.Forms.DataGridViewTextBoxColumn Customer;
        private System.Windows.Forms.DataGridViewTextBoxColumn Address;
        private System.Windows.Forms.DataGridViewTextBoxColumn City;
        private System.Windows.Forms.DataGridViewTextBoxColumn State;
        private System.Windows.Forms.DataGridViewTextBoxColumn ShipZone;
        private System.Windows.Forms.DataGridViewTextBoxColumn ShipMethod;

        private BackOrderReasonControl backOrderReasonControl1;
        private System.Windows.Forms.GroupBox gbBackOrder;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        public RemoveWorkOrders()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            // F1 and the title-bar Help button open one topic of the help file; the button is only
            // shown because the designer turns off both MaximizeBox and MinimizeBox.
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            m_WorkOrderList = new WorkOrderList();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RemoveWorkOrders));
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.rbtnRemove = new System.Windows.Forms.RadioButton();
            this.rbtnMove = new System.Windows.Forms.RadioButton();
            this.cbxMove = new System.Windows.Forms.ComboBox();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.dgvWO = new System.Windows.Forms.DataGridView();
            this.WO = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.SO = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.LIQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.WOQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.IsLoaded = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Customer = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Address = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.City = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.State = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ShipZone = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ShipMethod = new System.Windows.Forms.DataGridViewTextBoxColumn();            
            this.backOrderReasonControl1 = new BackOrderReasonControl();
            this.gbBackOrder = new System.Windows.Forms.GroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvWO)).BeginInit();
            this.gbBackOrder.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(824, 460);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Location = new System.Drawing.Point(744, 460);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // rbtnRemove
            // 
            this.rbtnRemove.Checked = true;            
            this.rbtnRemove.Location = new System.Drawing.Point(89, 12);
            this.rbtnRemove.Name = "rbtnRemove";
            this.rbtnRemove.Size = new System.Drawing.Size(740, 17);
            this.rbtnRemove.TabIndex = 4;
            this.rbtnRemove.TabStop = true;
            this.rbtnRemove.Text = "Remove these WorkOrders from this Shipment";
            this.rbtnRemove.Click += new System.EventHandler(this.rbtnRemove_CheckedChanged);
            // 
            // rbtnMove
            // 
            this.rbtnMove.Location = new System.Drawing.Point(89, 35);
            this.rbtnMove.Name = "rbtnMove";
            this.rbtnMove.Size = new System.Drawing.Size(221, 17);
            this.rbtnMove.TabIndex = 5;
            this.rbtnMove.Text = "Move these WorkOrders into Shipment";
            this.rbtnMove.Click += new System.EventHandler(this.rbtnMove_CheckedChanged);
            // 
            // cbxMove
            // 
            this.cbxMove.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxMove.Enabled = false;
            this.cbxMove.Location = new System.Drawing.Point(316, 34);
            this.cbxMove.Name = "cbxMove";
            this.cbxMove.Size = new System.Drawing.Size(232, 21);
            this.cbxMove.TabIndex = 9;
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
            this.pictureBox1.Location = new System.Drawing.Point(8, 8);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(75, 48);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.pictureBox1.TabIndex = 10;
            this.pictureBox1.TabStop = false;
            // 
            // dgvWO
            // 
            this.dgvWO.AllowUserToAddRows = false;
            this.dgvWO.AllowUserToDeleteRows = false;
            this.dgvWO.AllowUserToResizeRows = false;
            this.dgvWO.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvWO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvWO.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.WO,
            this.SO,
            this.LIQty,
            this.WOQty,
            this.IsLoaded,
            this.Customer,
            this.Address,
            this.City,
            this.State,
            this.ShipZone,
            this.ShipMethod});
            this.dgvWO.Location = new System.Drawing.Point(8, 193);
            this.dgvWO.Name = "dgvWO";
            this.dgvWO.ReadOnly = true;
            this.dgvWO.RowHeadersVisible = false;
            this.dgvWO.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvWO.Size = new System.Drawing.Size(891, 261);
            this.dgvWO.TabIndex = 11;
            // 
            // WO
            // 
            this.WO.HeaderText = "WO #";
            this.WO.Name = "WO";
            this.WO.ReadOnly = true;
            // 
            // SO
            // 
            this.SO.HeaderText = "SO #";
            this.SO.Name = "SO";
            this.SO.ReadOnly = true;
            // 
            // LIQty
            // 
            this.LIQty.HeaderText = "LI Qty";
            this.LIQty.Name = "LIQty";
            this.LIQty.ReadOnly = true;
            // 
            // WOQty
            // 
            this.WOQty.HeaderText = "WOQty";
            this.WOQty.Name = "WOQty";
            this.WOQty.ReadOnly = true;
            // 
            // IsLoaded
            // 
            this.IsLoaded.HeaderText = "Is Loaded";
            this.IsLoaded.Name = "IsLoaded";
            this.IsLoaded.ReadOnly = true;
            // 
            // Customer
            // 
            this.Customer.HeaderText = "Customer";
            this.Customer.Name = "Customer";
            this.Customer.ReadOnly = true;
            // 
            // Address
            // 
            this.Address.HeaderText = "Address";
            this.Address.Name = "Address";
            this.Address.ReadOnly = true;
            // 
            // City
            // 
            this.City.HeaderText = "City";
            this.City.Name = "City";
            this.City.ReadOnly = true;
            // 
            // State
            // 
            this.State.HeaderText = "State";
            this.State.Name = "State";
            this.State.ReadOnly = true;
            // 
            // ShipZone
            // 
            this.ShipZone.HeaderText = "Ship Zone";
            this.ShipZone.Name = "ShipZone";
            this.ShipZone.ReadOnly = true;
            // 
            // ShipMethod
            // 
            this.ShipMethod.HeaderText = "Ship Method";
            this.ShipMethod.Name = "ShipMethod";
            this.ShipMethod.ReadOnly = true;
                                   
            // 
            // backOrderReasonControl1
            // 
            this.backOrderReasonControl1.Location = new System.Drawing.Point(6, 19);
            this.backOrderReasonControl1.Name = "backOrderReasonControl1";
            this.backOrderReasonControl1.Size = new System.Drawing.Size(412, 92);
            this.backOrderReasonControl1.TabIndex = 12;
            // 
            // gbBackOrder
            // 
            this.gbBackOrder.Controls.Add(this.backOrderReasonControl1);
            this.gbBackOrder.Location = new System.Drawing.Point(8, 62);
            this.gbBackOrder.Name = "gbBackOrder";
            this.gbBackOrder.Size = new System.Drawing.Size(427, 125);
            this.gbBackOrder.TabIndex = 13;
            this.gbBackOrder.TabStop = false;
            this.gbBackOrder.Text = "Back Order";
            // 
            // RemoveWorkOrders
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(908, 492);
            this.Controls.Add(this.gbBackOrder);
            this.Controls.Add(this.dgvWO);
            this.Controls.Add(this.pictureBox1);            
            this.Controls.Add(this.cbxMove);
            this.Controls.Add(this.rbtnMove);
            this.Controls.Add(this.rbtnRemove);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "RemoveWorkOrders";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Remove WorkOrders";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dgvWO)).EndInit();
            this.gbBackOrder.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        #region "***** Private Methods *****" 
        /// <summary>
        /// Writes one grid row per work order across all groups, in group order. dgvRow equals the
        /// index of the row just appended, because the grid is cleared first and Rows.Add appends
        /// at the end. Groups of 2 and 3 work orders give rows 0-1 and 2-4.
        /// </summary>
        private void PopulateData(WorkOrderGroupList oWorkOrderGroupList, int ShipmentStatus)
        {
            int dgvRow = 0;
            dgvWO.Rows.Clear();

            for (int i = 0; i < oWorkOrderGroupList.Count; i++)
            {
                WorkOrderGroup oWorkOrderGroup = oWorkOrderGroupList[i];
                if (oWorkOrderGroup.WorkOrders.Count > 0)
                {
                    for (int j = 0; j < oWorkOrderGroup.WorkOrders.Count; j++)
                    {
                        dgvWO.Rows.Add();
                        WorkOrder oWorkOrder = oWorkOrderGroup.WorkOrders[j];
                        dgvWO.Rows[dgvRow].Cells["WO"].Value = Convert.ToString(oWorkOrder.WorkOrderNumber);
                        dgvWO.Rows[dgvRow].Cells["SO"].Value = Convert.ToString(oWorkOrder.SalesOrderNumber);
                        dgvWO.Rows[dgvRow].Cells["LIQty"].Value = Convert.ToString(oWorkOrder.Quantity);
                        dgvWO.Rows[dgvRow].Cells["WOQty"].Value = Convert.ToString(oWorkOrder.WorkOrderQty);
                        dgvWO.Rows[dgvRow].Cells["IsLoaded"].Value = Convert.ToString(oWorkOrder.IsLoaded);
                        dgvWO.Rows[dgvRow].Cells["Customer"].Value = Convert.ToString(oWorkOrder.ShippingName);
                        dgvWO.Rows[dgvRow].Cells["Address"].Value = Convert.ToString(oWorkOrder.ShipAddress1);
                        dgvWO.Rows[dgvRow].Cells["City"].Value = Convert.ToString(oWorkOrder.ShippingCity);
                        dgvWO.Rows[dgvRow].Cells["State"].Value = Convert.ToString(oWorkOrder.ShippingState);
                        dgvWO.Rows[dgvRow].Cells["ShipZone"].Value = Convert.ToString(oWorkOrder.ShippingZone2);
                        dgvWO.Rows[dgvRow].Cells["ShipMethod"].Value = Convert.ToString(oWorkOrder.ShippingMethod2);
                        dgvRow++;
                    }
                }
            }

            // load and populate the Back Order reasons
            backOrderReasonControl1.Initialize(m_DataAccess);
            // The control's Initialize runs before SetReasons. Reasons come from a DataSet table
            // named BackOrderReasons, mapping each row's BackOrderReasonID and Reason. When the
            // set or the table is missing, SetReasons is never called.
            DataSet boReasonsDataSet = null;
            List<BackOrderReason> boReasons = new List<BackOrderReason>();
            boReasonsDataSet = m_DataAccess.LoadAllBackOrderReasons();
            if (boReasonsDataSet != null)
            {
                if (boReasonsDataSet.Tables["BackOrderReasons"] != null)
                {
                    foreach (DataRow boReason in boReasonsDataSet.Tables["BackOrderReasons"].Rows)
                    {
                        BackOrderReason but = new BackOrderReason();
                        but.BackOrderReasonID = Convert.ToInt32(boReason["BackOrderReasonID"]);
                        but.Reason = boReason["Reason"].ToString();
                        boReasons.Add(but);
                    }
                    backOrderReasonControl1.SetReasons(boReasons);
                }
            }
        }
        #endregion

        #region "***** Public Properties *****"
        public byte StatusWorkOrders
        {
            get { return m_StatusWorkOrders; }
            set { m_StatusWorkOrders = value; }
        }

        public string ShipmentID
        {
            set { m_ShipmentID = value; }
            get { return m_ShipmentID; }
        }

        /// <summary>
        /// Read from the back-order control after the dialog closes.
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
                // A null comment from the control becomes an empty string, so callers always get a
                // non-null value.
                return (backOrderReasonControl1.BackOrderComment == null) ? "" : backOrderReasonControl1.BackOrderComment;
            }
        }
        #endregion

        #region "***** Form Event Handlers *****"
        /// <summary>
        /// SelectedValue is the ID column because LoadData sets ValueMember to ID. If Move is
        /// checked but the combo has no selection, ShipmentID keeps the source ID while the status
        /// is 2. Yes closes the modal dialog because btnOK has no DialogResult of its own.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            if (rbtnRemove.Checked == true)
            {
                m_StatusWorkOrders = 1; // remove
            }
            else
            {
                m_StatusWorkOrders = 2; // move
                if (cbxMove.SelectedIndex != -1)
                {
                    string sShipmentID = cbxMove.SelectedValue.ToString();
                    this.ShipmentID = sShipmentID;
                }
            }
            DialogResult = DialogResult.Yes;
        }

        /// <summary>
        /// The designer gives btnCancel a Cancel result, which the button applies before raising
        /// Click, so No is the final result for both the button and Esc; closing from the title bar
        /// still gives Cancel.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            DialogResult = DialogResult.No;
        }
        #endregion

        #region "***** Public Methods *****"
        /// <summary>
        /// Must run before the dialog is shown, and its order matters. m_DataAccess has to be set
        /// before PopulateData, which loads back-order reasons through it. m_ShipmentID has to be
        /// set before LoadData, which leaves that shipment out of the targets.
        /// </summary>
        public void Initialize(BaseDataAccess DataAccess,
                               WorkOrderGroupList oWorkOrderGroupList,
                               string ShipmentID,
                               string ShipmentName,
                               int ShipmentStatus)
        {
            // Appends the shipment name to the remove option, so name North gives "Remove these
            // WorkOrders from this Shipment North".
            this.rbtnRemove.Text = "Remove these WorkOrders from this Shipment " + ShipmentName;
            m_ShipmentStatus = ShipmentStatus;
            m_DataAccess = DataAccess;
            m_ShipmentID = ShipmentID;
            m_WorkOrderGroupList = oWorkOrderGroupList;
            PopulateData(m_WorkOrderGroupList, ShipmentStatus);            

            LoadData();

            DataGridViewCellStyle alternatingRowStyle = new DataGridViewCellStyle();
            alternatingRowStyle.BackColor = m_DataAccess.SchedulerConfiguration.AlternateRowColor;
            dgvWO.AlternatingRowsDefaultCellStyle = alternatingRowStyle;            
        }
        #endregion

        #region "Private functions "
        /// <summary>
        /// Builds the move targets from the returned shipments minus the current one, compared as
        /// text against m_ShipmentID. Each entry shows number and name, so number 1042 and name
        /// North give "1042 - North", and carries the shipment ID as its value.
        /// </summary>
        private void LoadData()
        {            
            // Only not loaded, partially loaded and shipped shipments can be move targets.
            m_ShipmentList = m_DataAccess.GetShipments(new ShipmentStatus[] { ShipmentStatus.NotLoaded, ShipmentStatus.PartiallyLoaded, ShipmentStatus.Shipped });
            System.Data.DataTable dt = null;
            if (dt == null)
            {
                dt = new System.Data.DataTable();
                System.Data.DataColumn dc = new System.Data.DataColumn();
                dc.Caption = "ID";
                dc.ColumnName = "ID";
                dt.Columns.Add(dc);
                dc = new System.Data.DataColumn();
                dc.Caption = "Description";
                dc.ColumnName = "Description";
                dt.Columns.Add(dc);
                dc.Dispose();
                dc = null;
            }
            dt.Clear();

            foreach (Shipment oShipment in m_ShipmentList)
            {
                if (oShipment.ID.ToString() != m_ShipmentID)
                {
                    System.Data.DataRow odr = dt.NewRow();
                    odr["Description"] = oShipment.ShipmentNumber + " - " + oShipment.Name;
                    odr["ID"] = oShipment.ID;
                    dt.Rows.Add(odr);
                    odr = null;
                }
            }

            cbxMove.BeginUpdate();
            cbxMove.ValueMember = "ID";
            cbxMove.DisplayMember = "Description";
            // ValueMember and DisplayMember are set before binding so SelectedValue yields the ID
            // column that btnOK_Click reads.
            cbxMove.DataSource = dt;
            cbxMove.EndUpdate();

            // With no other eligible shipment, both the Move option and its combo are disabled,
            // leaving Remove as the only choice.
            if (cbxMove.Items.Count > 0)
            {
                cbxMove.SelectedIndex = 0;
            }
            else
            {
                rbtnMove.Enabled = false;
                cbxMove.Enabled = false;
            }
        }
        #endregion

        /// <summary>
        /// Wired to Click rather than CheckedChanged; it forces Remove on and Move off, and
        /// disables the target combo.
        /// </summary>
        private void rbtnRemove_CheckedChanged(object sender, System.EventArgs e)
        {
            rbtnMove.Checked = false;
            rbtnRemove.Checked = true;
            cbxMove.Enabled = false;
        }        

        /// <summary>
        /// Also wired to Click; turns Move on and enables the target combo. When LoadData has
        /// disabled rbtnMove, this cannot fire, so the combo stays off.
        /// </summary>
        private void rbtnMove_CheckedChanged(object sender, System.EventArgs e)
        {
            rbtnMove.Checked = true;
            rbtnRemove.Checked = false;
            cbxMove.Enabled = true;
        }
    }
}
