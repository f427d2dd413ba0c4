namespace ZALDETIA.TrackingShared
{
    partial class TrackingDisplayShipmentControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(TrackingDisplayShipmentControl));
            this.grpGeneralInfo = new System.Windows.Forms.GroupBox();
            this.lblStatusValue = new System.Windows.Forms.Label();
            this.lblLoadDateValue = new System.Windows.Forms.Label();
            this.lblActualShipDateValue = new System.Windows.Forms.Label();
            this.lblShipMethodValue = new System.Windows.Forms.Label();
            this.lblShipZoneValue = new System.Windows.Forms.Label();
            this.lblShipNameValue = new System.Windows.Forms.Label();
            this.lblShipNumValue = new System.Windows.Forms.Label();
            this.lblActualShipDate = new System.Windows.Forms.Label();
            this.lblLoadDate = new System.Windows.Forms.Label();
            this.lblStatus = new System.Windows.Forms.Label();
            this.lblShipMethod = new System.Windows.Forms.Label();
            this.lblShipZone = new System.Windows.Forms.Label();
            this.lblShipName = new System.Windows.Forms.Label();
            this.lblShipNum = new System.Windows.Forms.Label();
            this.grpSOList = new System.Windows.Forms.GroupBox();
            this.dgvSalesOrders = new System.Windows.Forms.DataGridView();
            this.chSONum = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chQtyLoaded = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chQty = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chWindowCount = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingAddress1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingAddress2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingAddress3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingCity = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.chShippingState = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.toolStripSalesOrder = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonDetails = new System.Windows.Forms.ToolStripButton();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.grpGeneralInfo.SuspendLayout();
            this.grpSOList.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSalesOrders)).BeginInit();
            this.toolStripSalesOrder.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpGeneralInfo
            // 
            this.grpGeneralInfo.BackColor = System.Drawing.SystemColors.Window;
            this.grpGeneralInfo.Controls.Add(this.lblStatusValue);
            this.grpGeneralInfo.Controls.Add(this.lblLoadDateValue);
            this.grpGeneralInfo.Controls.Add(this.lblActualShipDateValue);
            this.grpGeneralInfo.Controls.Add(this.lblShipMethodValue);
            this.grpGeneralInfo.Controls.Add(this.lblShipZoneValue);
            this.grpGeneralInfo.Controls.Add(this.lblShipNameValue);
            this.grpGeneralInfo.Controls.Add(this.lblShipNumValue);
            this.grpGeneralInfo.Controls.Add(this.lblActualShipDate);
            this.grpGeneralInfo.Controls.Add(this.lblLoadDate);
            this.grpGeneralInfo.Controls.Add(this.lblStatus);
            this.grpGeneralInfo.Controls.Add(this.lblShipMethod);
            this.grpGeneralInfo.Controls.Add(this.lblShipZone);
            this.grpGeneralInfo.Controls.Add(this.lblShipName);
            this.grpGeneralInfo.Controls.Add(this.lblShipNum);
            resources.ApplyResources(this.grpGeneralInfo, "grpGeneralInfo");
            this.grpGeneralInfo.Name = "grpGeneralInfo";
            this.grpGeneralInfo.TabStop = false;
            // 
            // lblStatusValue
            // 
            resources.ApplyResources(this.lblStatusValue, "lblStatusValue");
            this.lblStatusValue.Name = "lblStatusValue";
            // 
            // lblLoadDateValue
            // 
            resources.ApplyResources(this.lblLoadDateValue, "lblLoadDateValue");
            this.lblLoadDateValue.Name = "lblLoadDateValue";
            // 
            // lblActualShipDateValue
            // 
            resources.ApplyResources(this.lblActualShipDateValue, "lblActualShipDateValue");
            this.lblActualShipDateValue.Name = "lblActualShipDateValue";
            // 
            // lblShipMethodValue
            // 
            resources.ApplyResources(this.lblShipMethodValue, "lblShipMethodValue");
            this.lblShipMethodValue.Name = "lblShipMethodValue";
            // 
            // lblShipZoneValue
            // 
            resources.ApplyResources(this.lblShipZoneValue, "lblShipZoneValue");
            this.lblShipZoneValue.Name = "lblShipZoneValue";
            // 
            // lblShipNameValue
            // 
            resources.ApplyResources(this.lblShipNameValue, "lblShipNameValue");
            this.lblShipNameValue.Name = "lblShipNameValue";
            // 
            // lblShipNumValue
            // 
            resources.ApplyResources(this.lblShipNumValue, "lblShipNumValue");
            this.lblShipNumValue.Name = "lblShipNumValue";
            // 
            // lblActualShipDate
            // 
            resources.ApplyResources(this.lblActualShipDate, "lblActualShipDate");
            this.lblActualShipDate.Name = "lblActualShipDate";
            // 
            // lblLoadDate
            // 
            resources.ApplyResources(this.lblLoadDate, "lblLoadDate");
            this.lblLoadDate.Name = "lblLoadDate";
            // 
            // lblStatus
            // 
            resources.ApplyResources(this.lblStatus, "lblStatus");
            this.lblStatus.Name = "lblStatus";
            // 
            // lblShipMethod
            // 
            resources.ApplyResources(this.lblShipMethod, "lblShipMethod");
            this.lblShipMethod.Name = "lblShipMethod";
            // 
            // lblShipZone
            // 
            resources.ApplyResources(this.lblShipZone, "lblShipZone");
            this.lblShipZone.Name = "lblShipZone";
            // 
            // lblShipName
            // 
            resources.ApplyResources(this.lblShipName, "lblShipName");
            this.lblShipName.Name = "lblShipName";
            // 
            // lblShipNum
            // 
            resources.ApplyResources(this.lblShipNum, "lblShipNum");
            this.lblShipNum.Name = "lblShipNum";
            // 
            // grpSOList
            // 
            this.grpSOList.BackColor = System.Drawing.SystemColors.Window;
            this.grpSOList.Controls.Add(this.dgvSalesOrders);
            this.grpSOList.Controls.Add(this.toolStripSalesOrder);
            resources.ApplyResources(this.grpSOList, "grpSOList");
            this.grpSOList.Name = "grpSOList";
            this.grpSOList.TabStop = false;
            // 
            // dgvSalesOrders
            // 
            this.dgvSalesOrders.AllowUserToAddRows = false;
            this.dgvSalesOrders.AllowUserToDeleteRows = false;
            this.dgvSalesOrders.AllowUserToResizeRows = false;
            resources.ApplyResources(this.dgvSalesOrders, "dgvSalesOrders");
            this.dgvSalesOrders.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dgvSalesOrders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dgvSalesOrders.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.chSONum,
            this.chQtyLoaded,
            this.chQty,
            this.chWindowCount,
            this.chShippingName,
            this.chShippingAddress1,
            this.chShippingAddress2,
            this.chShippingAddress3,
            this.chShippingCity,
            this.chShippingState});
            this.dgvSalesOrders.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.dgvSalesOrders.Name = "dgvSalesOrders";
            this.dgvSalesOrders.ReadOnly = true;
            this.dgvSalesOrders.RowHeadersVisible = false;
            this.dgvSalesOrders.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dgvSalesOrders.StandardTab = true;
            this.dgvSalesOrders.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvSalesOrders_CellDoubleClick);
            // 
            // chSONum
            // 
            resources.ApplyResources(this.chSONum, "chSONum");
            this.chSONum.Name = "chSONum";
            this.chSONum.ReadOnly = true;
            // 
            // chQtyLoaded
            // 
            resources.ApplyResources(this.chQtyLoaded, "chQtyLoaded");
            this.chQtyLoaded.Name = "chQtyLoaded";
            this.chQtyLoaded.ReadOnly = true;
            // 
            // chQty
            // 
            resources.ApplyResources(this.chQty, "chQty");
            this.chQty.Name = "chQty";
            this.chQty.ReadOnly = true;
            // 
            // chWindowCount
            // 
            resources.ApplyResources(this.chWindowCount, "chWindowCount");
            this.chWindowCount.Name = "chWindowCount";
            this.chWindowCount.ReadOnly = true;
            // 
            // chShippingName
            // 
            resources.ApplyResources(this.chShippingName, "chShippingName");
            this.chShippingName.Name = "chShippingName";
            this.chShippingName.ReadOnly = true;
            // 
            // chShippingAddress1
            // 
            resources.ApplyResources(this.chShippingAddress1, "chShippingAddress1");
            this.chShippingAddress1.Name = "chShippingAddress1";
            this.chShippingAddress1.ReadOnly = true;
            // 
            // chShippingAddress2
            // 
            resources.ApplyResources(this.chShippingAddress2, "chShippingAddress2");
            this.chShippingAddress2.Name = "chShippingAddress2";
            this.chShippingAddress2.ReadOnly = true;
            // 
            // chShippingAddress3
            // 
            resources.ApplyResources(this.chShippingAddress3, "chShippingAddress3");
            this.chShippingAddress3.Name = "chShippingAddress3";
            this.chShippingAddress3.ReadOnly = true;
            // 
            // chShippingCity
            // 
            resources.ApplyResources(this.chShippingCity, "chShippingCity");
            this.chShippingCity.Name = "chShippingCity";
            this.chShippingCity.ReadOnly = true;
            // 
            // chShippingState
            // 
            resources.ApplyResources(this.chShippingState, "chShippingState");
            this.chShippingState.Name = "chShippingState";
            this.chShippingState.ReadOnly = true;
            // 
            // toolStripSalesOrder
            // 
            this.toolStripSalesOrder.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripSalesOrder.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonDetails});
            resources.ApplyResources(this.toolStripSalesOrder, "toolStripSalesOrder");
            this.toolStripSalesOrder.Name = "toolStripSalesOrder";
            this.toolStripSalesOrder.Stretch = true;
            // 
            // toolStripButtonDetails
            // 
            this.toolStripButtonDetails.Image = global::ZALDETIA.TrackingShared.Properties.Resources.XPInfo;
            resources.ApplyResources(this.toolStripButtonDetails, "toolStripButtonDetails");
            this.toolStripButtonDetails.Name = "toolStripButtonDetails";
            this.toolStripButtonDetails.Click += new System.EventHandler(this.toolStripButtonDetails_Click);
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.grpGeneralInfo);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.grpSOList);
            // 
            // TrackingDisplayShipmentControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "TrackingDisplayShipmentControl";
            this.grpGeneralInfo.ResumeLayout(false);
            this.grpGeneralInfo.PerformLayout();
            this.grpSOList.ResumeLayout(false);
            this.grpSOList.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dgvSalesOrders)).EndInit();
            this.toolStripSalesOrder.ResumeLayout(false);
            this.toolStripSalesOrder.PerformLayout();
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.ResumeLayout(false);

        }


        #endregion

        private System.Windows.Forms.GroupBox grpGeneralInfo;
        private System.Windows.Forms.Label lblLoadDate;
        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.Label lblShipMethod;
        private System.Windows.Forms.Label lblShipZone;
        private System.Windows.Forms.Label lblShipName;
        private System.Windows.Forms.Label lblShipNum;
        private System.Windows.Forms.Label lblActualShipDate;
        private System.Windows.Forms.Label lblStatusValue;
        private System.Windows.Forms.Label lblLoadDateValue;
        private System.Windows.Forms.Label lblActualShipDateValue;
        private System.Windows.Forms.Label lblShipMethodValue;
        private System.Windows.Forms.Label lblShipZoneValue;
        private System.Windows.Forms.Label lblShipNameValue;
        private System.Windows.Forms.Label lblShipNumValue;
        private System.Windows.Forms.GroupBox grpSOList;
        private System.Windows.Forms.ToolStrip toolStripSalesOrder;
        private System.Windows.Forms.ToolStripButton toolStripButtonDetails;
        private System.Windows.Forms.SplitContainer splitContainer1;
        private System.Windows.Forms.DataGridView dgvSalesOrders;
        private System.Windows.Forms.DataGridViewTextBoxColumn chSONum;
        private System.Windows.Forms.DataGridViewTextBoxColumn chQtyLoaded;
        private System.Windows.Forms.DataGridViewTextBoxColumn chQty;
        private System.Windows.Forms.DataGridViewTextBoxColumn chWindowCount;
        private System.Windows.Forms.DataGridViewTextBoxColumn chShippingName;
        private System.Windows.Forms.DataGridViewTextBoxColumn chShippingAddress1;
        private System.Windows.Forms.DataGridViewTextBoxColumn chShippingAddress2;
        private System.Windows.Forms.DataGridViewTextBoxColumn chShippingAddress3;
        private System.Windows.Forms.DataGridViewTextBoxColumn chShippingCity;
        private System.Windows.Forms.DataGridViewTextBoxColumn chShippingState;
    }
}
