namespace WeltaRia.DECGraphic
{
    partial class UnitAndPricingControl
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.tabControlUnitAndPricing = new System.Windows.Forms.TabControl();
            this.tabPageUnits = new System.Windows.Forms.TabPage();
            this.treeViewUnits = new System.Windows.Forms.TreeView();
            this.panelButtons = new System.Windows.Forms.FlowLayoutPanel();
            this.btnAdd = new System.Windows.Forms.Button();
            this.btnChange = new System.Windows.Forms.Button();
            this.btnDelete = new System.Windows.Forms.Button();
            this.btnGrilles = new System.Windows.Forms.Button();
            this.btnSelectAll = new System.Windows.Forms.Button();
            this.tabPagePerformance = new System.Windows.Forms.TabPage();
            this.performanceControl1 = new WeltaRia.DECGraphic.PerformanceControl();
            this.tabPagePricing = new System.Windows.Forms.TabPage();
            this.priceControl1 = new WeltaRia.DECGraphic.PriceControl();
            this.tabPageCustomerPricing = new System.Windows.Forms.TabPage();
            this.customerPriceControl1 = new WeltaRia.DECGraphic.CustomerPriceControl();
            this.tabPageDescription = new System.Windows.Forms.TabPage();
            this.descriptionControl1 = new WeltaRia.DECGraphic.DescriptionControl();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.tabControlUnitAndPricing.SuspendLayout();
            this.tabPageUnits.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControlUnitAndPricing
            // 
            this.tabControlUnitAndPricing.Controls.Add(this.tabPageUnits);
            this.tabControlUnitAndPricing.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlUnitAndPricing.Name = "tabControlUnitAndPricing";
            this.tabControlUnitAndPricing.SelectedIndex = 0;
            this.tabControlUnitAndPricing.TabIndex = 0;
            // 
            // tabPageUnits
            // 
            this.tabPageUnits.Controls.Add(this.treeViewUnits);
            this.tabPageUnits.Controls.Add(this.panelButtons);
            this.tabPageUnits.Name = "tabPageUnits";
            this.tabPageUnits.UseVisualStyleBackColor = true;
            // 
            // treeViewUnits
            // 
            this.treeViewUnits.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeViewUnits.HideSelection = false;
            this.treeViewUnits.Name = "treeViewUnits";
            this.treeViewUnits.TabIndex = 1;
            this.treeViewUnits.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeViewUnits_AfterSelect);
            this.treeViewUnits.KeyDown += new System.Windows.Forms.KeyEventHandler(this.treeViewUnits_KeyDown);
            // 
            // panelButtons
            // 
            this.panelButtons.AutoSize = true;
            this.panelButtons.Controls.Add(this.btnAdd);
            this.panelButtons.Controls.Add(this.btnChange);
            this.panelButtons.Controls.Add(this.btnDelete);
            this.panelButtons.Controls.Add(this.btnGrilles);
            this.panelButtons.Controls.Add(this.btnSelectAll);
            this.panelButtons.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelButtons.Name = "panelButtons";
            this.panelButtons.TabIndex = 0;
            // 
            // btnAdd, btnChange, btnDelete, btnGrilles, btnSelectAll
            // 
            this.btnAdd.AutoSize = true;
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            this.btnChange.AutoSize = true;
            this.btnChange.Name = "btnChange";
            this.btnChange.Click += new System.EventHandler(this.btnChange_Click);
            this.btnDelete.AutoSize = true;
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Click += new System.EventHandler(this.btnDelete_Click);
            this.btnGrilles.AutoSize = true;
            this.btnGrilles.Name = "btnGrilles";
            this.btnGrilles.Text = "Grilles";
            this.btnGrilles.Click += new System.EventHandler(this.btnGrilles_Click);
            this.btnSelectAll.AutoSize = true;
            this.btnSelectAll.Name = "btnSelectAll";
            this.btnSelectAll.Text = "Select All";
            this.btnSelectAll.Click += new System.EventHandler(this.btnSelectAll_Click);
            // 
            // tabPagePerformance
            // 
            this.tabPagePerformance.Controls.Add(this.performanceControl1);
            this.tabPagePerformance.Name = "tabPagePerformance";
            this.performanceControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.performanceControl1.Name = "performanceControl1";
            this.performanceControl1.SelectUnit += new WeltaRia.DECGraphic.PerformanceControl.SelectUnitHandler(this.performanceControl1_SelectUnit);
            this.performanceControl1.SelectMull += new WeltaRia.DECGraphic.PerformanceControl.SelectMullHandler(this.performanceControl1_SelectMull);
            this.performanceControl1.SelectWrapping += new WeltaRia.DECGraphic.PerformanceControl.SelectWrappingHandler(this.performanceControl1_SelectWrapping);
            // 
            // tabPagePricing
            // 
            this.tabPagePricing.Controls.Add(this.priceControl1);
            this.tabPagePricing.Name = "tabPagePricing";
            this.priceControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.priceControl1.Name = "priceControl1";
            // 
            // tabPageCustomerPricing
            // 
            this.tabPageCustomerPricing.Controls.Add(this.customerPriceControl1);
            this.tabPageCustomerPricing.Name = "tabPageCustomerPricing";
            this.customerPriceControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.customerPriceControl1.Name = "customerPriceControl1";
            // 
            // tabPageDescription
            // 
            this.tabPageDescription.Controls.Add(this.descriptionControl1);
            this.tabPageDescription.Name = "tabPageDescription";
            this.descriptionControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.descriptionControl1.Name = "descriptionControl1";
            // 
            // UnitAndPricingControl
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControlUnitAndPricing);
            this.Name = "UnitAndPricingControl";
            this.panelButtons.ResumeLayout(false);
            this.panelButtons.PerformLayout();
            this.tabPageUnits.ResumeLayout(false);
            this.tabPageUnits.PerformLayout();
            this.tabControlUnitAndPricing.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.TabControl tabControlUnitAndPricing;
        private System.Windows.Forms.TabPage tabPageUnits;
        private System.Windows.Forms.TreeView treeViewUnits;
        private System.Windows.Forms.FlowLayoutPanel panelButtons;
        private System.Windows.Forms.Button btnAdd;
        private System.Windows.Forms.Button btnChange;
        private System.Windows.Forms.Button btnDelete;
        private System.Windows.Forms.Button btnGrilles;
        private System.Windows.Forms.Button btnSelectAll;
        private System.Windows.Forms.TabPage tabPagePerformance;
        private PerformanceControl performanceControl1;
        private System.Windows.Forms.TabPage tabPagePricing;
        private PriceControl priceControl1;
        private System.Windows.Forms.TabPage tabPageCustomerPricing;
        private CustomerPriceControl customerPriceControl1;
        private System.Windows.Forms.TabPage tabPageDescription;
        private DescriptionControl descriptionControl1;
        private System.Windows.Forms.ToolTip toolTip1;
    }
}
