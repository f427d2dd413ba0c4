namespace ZALDETIA.AdministrativeUI
{
    partial class ClientRelationships
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.CheckBox chkTwoStep;
        private System.Windows.Forms.ComboBox cboParents;
        private System.Windows.Forms.Label lblParent;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ClientRelationships));
            this.chkTwoStep = new System.Windows.Forms.CheckBox();
            this.cboParents = new System.Windows.Forms.ComboBox();
            this.lblParent = new System.Windows.Forms.Label();
            this.SuspendLayout();

            resources.ApplyResources(this.chkTwoStep, "chkTwoStep");
            this.chkTwoStep.Name = "chkTwoStep";
            this.chkTwoStep.UseVisualStyleBackColor = true;

            resources.ApplyResources(this.cboParents, "cboParents");
            this.cboParents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboParents.FormattingEnabled = true;
            this.cboParents.Items.AddRange(new object[] {
            resources.GetString("cboParents.Items"),
            resources.GetString("cboParents.Items1")});
            this.cboParents.Name = "cboParents";
            this.cboParents.SelectionChangeCommitted += new System.EventHandler(this.cboParents_SelectionChangeCommitted);

            resources.ApplyResources(this.lblParent, "lblParent");
            this.lblParent.Name = "lblParent";

            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chkTwoStep);
            this.Controls.Add(this.cboParents);
            this.Controls.Add(this.lblParent);
            this.Name = "ClientRelationships";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
