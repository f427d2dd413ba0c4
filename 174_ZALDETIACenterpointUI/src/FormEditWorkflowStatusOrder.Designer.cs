namespace ZALDETIA.CenterpointUI
{
    partial class FormEditWorkflowStatusOrder
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditWorkflowStatusOrder));
            this.dataGridViewStatusOrder = new System.Windows.Forms.DataGridView();
            this.ColumnStatusName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnStatusType = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnStatusOrder = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOk = new System.Windows.Forms.Button();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlMain = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewStatusOrder)).BeginInit();
            this.pnlButtons.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // dataGridViewStatusOrder
            // 
            this.dataGridViewStatusOrder.AllowUserToAddRows = false;
            this.dataGridViewStatusOrder.AllowUserToDeleteRows = false;
            this.dataGridViewStatusOrder.AllowUserToResizeRows = false;
            this.dataGridViewStatusOrder.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewStatusOrder.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.ColumnStatusName,
            this.ColumnStatusType,
            this.ColumnStatusOrder});
            resources.ApplyResources(this.dataGridViewStatusOrder, "dataGridViewStatusOrder");
            this.dataGridViewStatusOrder.MultiSelect = false;
            this.dataGridViewStatusOrder.Name = "dataGridViewStatusOrder";
            this.dataGridViewStatusOrder.MouseDown += new System.Windows.Forms.MouseEventHandler(this.dataGridViewStatusOrder_MouseDown);
            this.dataGridViewStatusOrder.CellBeginEdit += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dataGridViewStatusOrder_CellBeginEdit);
            this.dataGridViewStatusOrder.MouseMove += new System.Windows.Forms.MouseEventHandler(this.dataGridViewStatusOrder_MouseMove);
            this.dataGridViewStatusOrder.DragOver += new System.Windows.Forms.DragEventHandler(this.dataGridViewStatusOrder_DragOver);
            this.dataGridViewStatusOrder.CellEndEdit += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewStatusOrder_CellEndEdit);
            this.dataGridViewStatusOrder.DragDrop += new System.Windows.Forms.DragEventHandler(this.dataGridViewStatusOrder_DragDrop);
            // 
            // ColumnStatusName
            // 
            resources.ApplyResources(this.ColumnStatusName, "ColumnStatusName");
            this.ColumnStatusName.Name = "ColumnStatusName";
            this.ColumnStatusName.ReadOnly = true;
            // 
            // ColumnStatusType
            // 
            resources.ApplyResources(this.ColumnStatusType, "ColumnStatusType");
            this.ColumnStatusType.Name = "ColumnStatusType";
            this.ColumnStatusType.ReadOnly = true;
            // 
            // ColumnStatusOrder
            // 
            resources.ApplyResources(this.ColumnStatusOrder, "ColumnStatusOrder");
            this.ColumnStatusOrder.Name = "ColumnStatusOrder";
            // 
            // dataGridViewTextBoxColumn1
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn2
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn3
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // btnOk
            // 
            resources.ApplyResources(this.btnOk, "btnOk");
            this.btnOk.Name = "btnOk";
            this.btnOk.UseVisualStyleBackColor = true;
            this.btnOk.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnOk);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.dataGridViewStatusOrder);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // FormEditWorkflowStatusOrder
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlButtons);
            this.MinimizeBox = false;
            this.Name = "FormEditWorkflowStatusOrder";
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewStatusOrder)).EndInit();
            this.pnlButtons.ResumeLayout(false);
            this.pnlMain.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.DataGridView dataGridViewStatusOrder;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColumnStatusName;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColumnStatusType;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColumnStatusOrder;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOk;
        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.Panel pnlMain;
    }
}
