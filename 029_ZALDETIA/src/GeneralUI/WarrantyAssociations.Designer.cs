namespace ZALDETIA.GeneralUI
{
    partial class WarrantyAssociations
    {
        private System.ComponentModel.IContainer components;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WarrantyAssociations));
            this.chklstWarranties = new System.Windows.Forms.CheckedListBox();
            this.chkAll = new System.Windows.Forms.CheckBox();
            this.gbxWarranties = new System.Windows.Forms.GroupBox();
            this.lblInfo = new System.Windows.Forms.Label();
            this.chkInfo = new System.Windows.Forms.CheckBox();
            this.ttpInformation = new System.Windows.Forms.ToolTip(this.components);
            this.gbxWarranties.SuspendLayout();
            this.SuspendLayout();
            // 
            // chklstWarranties
            // 
            resources.ApplyResources(this.chklstWarranties, "chklstWarranties");
            this.chklstWarranties.CheckOnClick = true;
            this.chklstWarranties.FormattingEnabled = true;
            this.chklstWarranties.Name = "chklstWarranties";
            this.chklstWarranties.Sorted = true;
            this.ttpInformation.SetToolTip(this.chklstWarranties, resources.GetString("chklstWarranties.ToolTip"));
            this.chklstWarranties.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.chklstWarranties_ItemCheck);
            // 
            // chkAll
            // 
            resources.ApplyResources(this.chkAll, "chkAll");
            this.chkAll.Name = "chkAll";
            this.ttpInformation.SetToolTip(this.chkAll, resources.GetString("chkAll.ToolTip"));
            this.chkAll.UseVisualStyleBackColor = true;
            this.chkAll.CheckedChanged += new System.EventHandler(this.chkAll_CheckedChanged);
            // 
            // gbxWarranties
            // 
            this.gbxWarranties.Controls.Add(this.lblInfo);
            this.gbxWarranties.Controls.Add(this.chkInfo);
            this.gbxWarranties.Controls.Add(this.chklstWarranties);
            this.gbxWarranties.Controls.Add(this.chkAll);
            resources.ApplyResources(this.gbxWarranties, "gbxWarranties");
            this.gbxWarranties.Name = "gbxWarranties";
            this.gbxWarranties.TabStop = false;
            this.ttpInformation.SetToolTip(this.gbxWarranties, resources.GetString("gbxWarranties.ToolTip"));
            // 
            // lblInfo
            // 
            resources.ApplyResources(this.lblInfo, "lblInfo");
            this.lblInfo.Name = "lblInfo";
            this.ttpInformation.SetToolTip(this.lblInfo, resources.GetString("lblInfo.ToolTip"));
            // 
            // chkInfo
            // 
            this.chkInfo.Checked = true;
            this.chkInfo.CheckState = System.Windows.Forms.CheckState.Checked;
            resources.ApplyResources(this.chkInfo, "chkInfo");
            this.chkInfo.Name = "chkInfo";
            this.ttpInformation.SetToolTip(this.chkInfo, resources.GetString("chkInfo.ToolTip"));
            this.chkInfo.UseVisualStyleBackColor = true;
            // 
            // WarrantyAssociations
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gbxWarranties);
            this.Name = "WarrantyAssociations";
            this.gbxWarranties.ResumeLayout(false);
            this.gbxWarranties.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.CheckedListBox chklstWarranties;
        private System.Windows.Forms.CheckBox chkAll;
        private System.Windows.Forms.GroupBox gbxWarranties;
        private System.Windows.Forms.CheckBox chkInfo;
        private System.Windows.Forms.Label lblInfo;
        private System.Windows.Forms.ToolTip ttpInformation;
    }
}
