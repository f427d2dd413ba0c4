namespace ZALDETIA.GeneralUI
{
	partial class frmSelectClient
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
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSelectClient));
			this.lvClients = new System.Windows.Forms.ListView();
			this.clmIntegrationID = new System.Windows.Forms.ColumnHeader();
			this.clmClientName = new System.Windows.Forms.ColumnHeader();
			this.btnClose = new System.Windows.Forms.Button();
			this.btnSelect = new System.Windows.Forms.Button();
			this.txtIntegrationID = new System.Windows.Forms.TextBox();
			this.txtClientName = new System.Windows.Forms.TextBox();
			this.btnSearch = new System.Windows.Forms.Button();
			this.lblIntegrationID = new System.Windows.Forms.Label();
			this.lblClientName = new System.Windows.Forms.Label();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.btnSelectParentClient = new System.Windows.Forms.Button();
			this.pnlRestrictByParentClient = new System.Windows.Forms.Panel();
			this.grpRestrictByParentClient = new System.Windows.Forms.GroupBox();
			this.txtParentClient = new System.Windows.Forms.TextBox();
			this.lblParentClient = new System.Windows.Forms.Label();
			this.pnlSearch = new System.Windows.Forms.Panel();
			this.grpSearch = new System.Windows.Forms.GroupBox();
			this.pnlSearchButton = new System.Windows.Forms.Panel();
			this.label1 = new System.Windows.Forms.Label();
			this.pnlCustomSearch = new System.Windows.Forms.Panel();
			this.txtExtraField4 = new System.Windows.Forms.TextBox();
			this.lblExtraField4 = new System.Windows.Forms.Label();
			this.txtBillTo = new System.Windows.Forms.TextBox();
			this.lblBillTo = new System.Windows.Forms.Label();
			this.pnlBottom = new System.Windows.Forms.Panel();
			this.grpClients = new System.Windows.Forms.GroupBox();
			this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
			this.pnlRestrictByParentClient.SuspendLayout();
			this.grpRestrictByParentClient.SuspendLayout();
			this.pnlSearch.SuspendLayout();
			this.grpSearch.SuspendLayout();
			this.pnlSearchButton.SuspendLayout();
			this.pnlCustomSearch.SuspendLayout();
			this.pnlBottom.SuspendLayout();
			this.grpClients.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
			this.SuspendLayout();
			// 
			// lvClients
			// 
			this.lvClients.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
			this.clmIntegrationID,
			this.clmClientName});
			resources.ApplyResources(this.lvClients, "lvClients");
			this.lvClients.FullRowSelect = true;
			this.lvClients.HideSelection = false;
			this.lvClients.MultiSelect = false;
			this.lvClients.Name = "lvClients";
			this.lvClients.UseCompatibleStateImageBehavior = false;
			this.lvClients.View = System.Windows.Forms.View.Details;
			this.lvClients.DoubleClick += new System.EventHandler(this.lvClients_DoubleClick);
			// 
			// clmIntegrationID
			// 
			resources.ApplyResources(this.clmIntegrationID, "clmIntegrationID");
			// 
			// clmClientName
			// 
			resources.ApplyResources(this.clmClientName, "clmClientName");
			// 
			// btnClose
			// 
			resources.ApplyResources(this.btnClose, "btnClose");
			this.btnClose.Name = "btnClose";
			this.btnClose.UseVisualStyleBackColor = true;
			this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
			// 
			// btnSelect
			// 
			resources.ApplyResources(this.btnSelect, "btnSelect");
			this.btnSelect.Name = "btnSelect";
			this.btnSelect.UseVisualStyleBackColor = true;
			this.btnSelect.Click += new System.EventHandler(this.btnSelect_Click);
			// 
			// txtIntegrationID
			// 
			resources.ApplyResources(this.txtIntegrationID, "txtIntegrationID");
			this.txtIntegrationID.Name = "txtIntegrationID";
			this.txtIntegrationID.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btnIntegrationID_Or_ClientName_KeyDown);
			// 
			// txtClientName
			// 
			resources.ApplyResources(this.txtClientName, "txtClientName");
			this.txtClientName.Name = "txtClientName";
			this.txtClientName.KeyDown += new System.Windows.Forms.KeyEventHandler(this.btnIntegrationID_Or_ClientName_KeyDown);
			// 
			// btnSearch
			// 
			resources.ApplyResources(this.btnSearch, "btnSearch");
			this.btnSearch.Name = "btnSearch";
			this.toolTip1.SetToolTip(this.btnSearch, resources.GetString("btnSearch.ToolTip"));
			this.btnSearch.UseVisualStyleBackColor = true;
			this.btnSearch.Click += new System.EventHandler(this.btnSearch_Click);
			// 
			// lblIntegrationID
			// 
			resources.ApplyResources(this.lblIntegrationID, "lblIntegrationID");
			this.lblIntegrationID.Name = "lblIntegrationID";
			// 
			// lblClientName
			// 
			resources.ApplyResources(this.lblClientName, "lblClientName");
			this.lblClientName.Name = "lblClientName";
			// 
			// btnSelectParentClient
			// 
			this.btnSelectParentClient.Image = global::ZALDETIA.GeneralUI.Properties.Resources.asisearch12;
			resources.ApplyResources(this.btnSelectParentClient, "btnSelectParentClient");
			this.btnSelectParentClient.Name = "btnSelectParentClient";
			this.toolTip1.SetToolTip(this.btnSelectParentClient, resources.GetString("btnSelectParentClient.ToolTip"));
			this.btnSelectParentClient.UseVisualStyleBackColor = true;
			this.btnSelectParentClient.Click += new System.EventHandler(this.btnSelectParentClient_Click);
			// 
			// pnlRestrictByParentClient
			// 
			this.pnlRestrictByParentClient.Controls.Add(this.grpRestrictByParentClient);
			resources.ApplyResources(this.pnlRestrictByParentClient, "pnlRestrictByParentClient");
			this.pnlRestrictByParentClient.Name = "pnlRestrictByParentClient";
			// 
			// grpRestrictByParentClient
			// 
			this.grpRestrictByParentClient.Controls.Add(this.btnSelectParentClient);
			this.grpRestrictByParentClient.Controls.Add(this.txtParentClient);
			this.grpRestrictByParentClient.Controls.Add(this.lblParentClient);
			resources.ApplyResources(this.grpRestrictByParentClient, "grpRestrictByParentClient");
			this.grpRestrictByParentClient.Name = "grpRestrictByParentClient";
			this.grpRestrictByParentClient.TabStop = false;
			// 
			// txtParentClient
			// 
			resources.ApplyResources(this.txtParentClient, "txtParentClient");
			this.txtParentClient.Name = "txtParentClient";
			this.txtParentClient.ReadOnly = true;
			// 
			// lblParentClient
			// 
			resources.ApplyResources(this.lblParentClient, "lblParentClient");
			this.lblParentClient.Name = "lblParentClient";
			// 
			// pnlSearch
			// 
			this.pnlSearch.Controls.Add(this.grpSearch);
			resources.ApplyResources(this.pnlSearch, "pnlSearch");
			this.pnlSearch.Name = "pnlSearch";
			// 
			// grpSearch
			// 
			this.grpSearch.Controls.Add(this.pnlSearchButton);
			this.grpSearch.Controls.Add(this.pnlCustomSearch);
			this.grpSearch.Controls.Add(this.lblClientName);
			this.grpSearch.Controls.Add(this.lblIntegrationID);
			this.grpSearch.Controls.Add(this.txtClientName);
			this.grpSearch.Controls.Add(this.txtIntegrationID);
			resources.ApplyResources(this.grpSearch, "grpSearch");
			this.grpSearch.Name = "grpSearch";
			this.grpSearch.TabStop = false;
			// 
			// pnlSearchButton
			// 
			this.pnlSearchButton.Controls.Add(this.label1);
			this.pnlSearchButton.Controls.Add(this.btnSearch);
			resources.ApplyResources(this.pnlSearchButton, "pnlSearchButton");
			this.pnlSearchButton.Name = "pnlSearchButton";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// pnlCustomSearch
			// 
			this.pnlCustomSearch.Controls.Add(this.txtExtraField4);
			this.pnlCustomSearch.Controls.Add(this.lblExtraField4);
			this.pnlCustomSearch.Controls.Add(this.txtBillTo);
			this.pnlCustomSearch.Controls.Add(this.lblBillTo);
			resources.ApplyResources(this.pnlCustomSearch, "pnlCustomSearch");
			this.pnlCustomSearch.Name = "pnlCustomSearch";
			// 
			// txtExtraField4
			// 
			resources.ApplyResources(this.txtExtraField4, "txtExtraField4");
			this.txtExtraField4.Name = "txtExtraField4";
			// 
			// lblExtraField4
			// 
			resources.ApplyResources(this.lblExtraField4, "lblExtraField4");
			this.lblExtraField4.Name = "lblExtraField4";
			// 
			// txtBillTo
			// 
			resources.ApplyResources(this.txtBillTo, "txtBillTo");
			this.txtBillTo.Name = "txtBillTo";
			// 
			// lblBillTo
			// 
			resources.ApplyResources(this.lblBillTo, "lblBillTo");
			this.lblBillTo.Name = "lblBillTo";
			// 
			// pnlBottom
			// 
			this.pnlBottom.Controls.Add(this.btnClose);
			this.pnlBottom.Controls.Add(this.btnSelect);
			resources.ApplyResources(this.pnlBottom, "pnlBottom");
			this.pnlBottom.Name = "pnlBottom";
			// 
			// grpClients
			// 
			this.grpClients.Controls.Add(this.lvClients);
			resources.ApplyResources(this.grpClients, "grpClients");
			this.grpClients.Name = "grpClients";
			this.grpClients.TabStop = false;
			// 
			// errorProvider1
			// 
			this.errorProvider1.ContainerControl = this;
			// 
			// frmSelectClient
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.grpClients);
			this.Controls.Add(this.pnlBottom);
			this.Controls.Add(this.pnlSearch);
			this.Controls.Add(this.pnlRestrictByParentClient);
			this.Name = "frmSelectClient";
			this.ShowInTaskbar = false;
			this.pnlRestrictByParentClient.ResumeLayout(false);
			this.grpRestrictByParentClient.ResumeLayout(false);
			this.grpRestrictByParentClient.PerformLayout();
			this.pnlSearch.ResumeLayout(false);
			this.grpSearch.ResumeLayout(false);
			this.grpSearch.PerformLayout();
			this.pnlSearchButton.ResumeLayout(false);
			this.pnlSearchButton.PerformLayout();
			this.pnlCustomSearch.ResumeLayout(false);
			this.pnlCustomSearch.PerformLayout();
			this.pnlBottom.ResumeLayout(false);
			this.grpClients.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion

		private System.Windows.Forms.ListView lvClients;
		private System.Windows.Forms.Button btnClose;
		private System.Windows.Forms.Button btnSelect;
		private System.Windows.Forms.TextBox txtIntegrationID;
		private System.Windows.Forms.TextBox txtClientName;
		private System.Windows.Forms.Button btnSearch;
		private System.Windows.Forms.Label lblIntegrationID;
		private System.Windows.Forms.Label lblClientName;
		private System.Windows.Forms.ColumnHeader clmIntegrationID;
		private System.Windows.Forms.ColumnHeader clmClientName;
		private System.Windows.Forms.ToolTip toolTip1;
		private System.Windows.Forms.Panel pnlRestrictByParentClient;
		private System.Windows.Forms.GroupBox grpRestrictByParentClient;
		private System.Windows.Forms.Panel pnlSearch;
		private System.Windows.Forms.GroupBox grpSearch;
		private System.Windows.Forms.Label lblParentClient;
		private System.Windows.Forms.TextBox txtParentClient;
		private System.Windows.Forms.Button btnSelectParentClient;
		private System.Windows.Forms.Panel pnlBottom;
		private System.Windows.Forms.GroupBox grpClients;
		private System.Windows.Forms.ErrorProvider errorProvider1;
		private System.Windows.Forms.Panel pnlCustomSearch;
		private System.Windows.Forms.Label lblBillTo;
		private System.Windows.Forms.TextBox txtBillTo;
		private System.Windows.Forms.TextBox txtExtraField4;
		private System.Windows.Forms.Label lblExtraField4;
		private System.Windows.Forms.Panel pnlSearchButton;
		private System.Windows.Forms.Label label1;
	}
}
