namespace WeltaRia.DECGraphic
{
    partial class CustomerPriceControl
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CustomerPriceControl));
            this.labelListPriceDisplay = new System.Windows.Forms.Label();
            this.treeViewPriceMods = new System.Windows.Forms.TreeView();
            this.labelListPrice = new System.Windows.Forms.Label();
            this.panelPriceMods = new System.Windows.Forms.Panel();
            this.lblBusy = new System.Windows.Forms.Label();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.lblListPriceSavings = new System.Windows.Forms.Label();
            this.bwLoadCustomerPricing = new System.ComponentModel.BackgroundWorker();
            this.panelPriceMods.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelListPriceDisplay
            // 
            resources.ApplyResources(this.labelListPriceDisplay, "labelListPriceDisplay");
            this.labelListPriceDisplay.Name = "labelListPriceDisplay";
            // 
            // treeViewPriceMods
            // 
            resources.ApplyResources(this.treeViewPriceMods, "treeViewPriceMods");
            this.treeViewPriceMods.Name = "treeViewPriceMods";
            // 
            // labelListPrice
            // 
            resources.ApplyResources(this.labelListPrice, "labelListPrice");
            this.labelListPrice.Name = "labelListPrice";
            // 
            // panelPriceMods
            // 
            resources.ApplyResources(this.panelPriceMods, "panelPriceMods");
            this.panelPriceMods.Controls.Add(this.lblBusy);
            this.panelPriceMods.Controls.Add(this.tableLayoutPanel1);
            this.panelPriceMods.Name = "panelPriceMods";
            // 
            // lblBusy
            // 
            resources.ApplyResources(this.lblBusy, "lblBusy");
            this.lblBusy.BackColor = System.Drawing.SystemColors.Window;
            this.lblBusy.Name = "lblBusy";
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.treeViewPriceMods, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 0, 1);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // flowLayoutPanel1
            // 
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Controls.Add(this.labelListPrice);
            this.flowLayoutPanel1.Controls.Add(this.labelListPriceDisplay);
            this.flowLayoutPanel1.Controls.Add(this.lblListPriceSavings);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // lblListPriceSavings
            // 
            resources.ApplyResources(this.lblListPriceSavings, "lblListPriceSavings");
            this.lblListPriceSavings.Name = "lblListPriceSavings";
            // 
            // bwLoadCustomerPricing
            // 
            this.bwLoadCustomerPricing.WorkerSupportsCancellation = true;
            this.bwLoadCustomerPricing.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bwLoadCustomerPricing_DoWork);
            this.bwLoadCustomerPricing.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bwLoadCustomerPricing_RunWorkerCompleted);
            // 
            // CustomerPriceControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelPriceMods);
            this.Name = "CustomerPriceControl";
            this.Load += new System.EventHandler(this.CustomerPriceControl_Load);
            this.panelPriceMods.ResumeLayout(false);
            this.panelPriceMods.PerformLayout();
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label labelListPriceDisplay;
        private System.Windows.Forms.TreeView treeViewPriceMods;
        private System.Windows.Forms.Label labelListPrice;
        private System.Windows.Forms.Panel panelPriceMods;
        private System.ComponentModel.BackgroundWorker bwLoadCustomerPricing;
        private System.Windows.Forms.Label lblBusy;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Label lblListPriceSavings;
    }
}
