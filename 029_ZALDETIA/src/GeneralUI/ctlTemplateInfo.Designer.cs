namespace ZALDETIA.GeneralUI
{
    partial class ctlTemplateInfo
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

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ctlTemplateInfo));
            this.checkBoxActive = new System.Windows.Forms.CheckBox();
            this.textBoxAssociatedClient = new System.Windows.Forms.TextBox();
            this.labelAssociatedClient = new System.Windows.Forms.Label();
            this.textBoxTemplateDescription = new System.Windows.Forms.TextBox();
            this.labelTemplateDescription = new System.Windows.Forms.Label();
            this.textBoxTemplateName = new System.Windows.Forms.TextBox();
            this.labelTemplateName = new System.Windows.Forms.Label();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.flowLayoutPanel1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.SuspendLayout();
            // 
            // checkBoxActive
            // 
            resources.ApplyResources(this.checkBoxActive, "checkBoxActive");
            this.checkBoxActive.Name = "checkBoxActive";
            this.checkBoxActive.UseVisualStyleBackColor = true;
            this.checkBoxActive.CheckedChanged += new System.EventHandler(this.checkBoxActive_CheckedChanged);
            // 
            // textBoxAssociatedClient
            // 
            resources.ApplyResources(this.textBoxAssociatedClient, "textBoxAssociatedClient");
            this.textBoxAssociatedClient.Name = "textBoxAssociatedClient";
            this.textBoxAssociatedClient.ReadOnly = true;
            // 
            // labelAssociatedClient
            // 
            resources.ApplyResources(this.labelAssociatedClient, "labelAssociatedClient");
            this.labelAssociatedClient.Name = "labelAssociatedClient";
            // 
            // textBoxTemplateDescription
            // 
            resources.ApplyResources(this.textBoxTemplateDescription, "textBoxTemplateDescription");
            this.textBoxTemplateDescription.Name = "textBoxTemplateDescription";
            this.textBoxTemplateDescription.TextChanged += new System.EventHandler(this.textBoxTemplateDescription_TextChanged);
            // 
            // labelTemplateDescription
            // 
            resources.ApplyResources(this.labelTemplateDescription, "labelTemplateDescription");
            this.labelTemplateDescription.Name = "labelTemplateDescription";
            // 
            // textBoxTemplateName
            // 
            resources.ApplyResources(this.textBoxTemplateName, "textBoxTemplateName");
            this.textBoxTemplateName.Name = "textBoxTemplateName";
            this.textBoxTemplateName.TextChanged += new System.EventHandler(this.textBoxTemplateName_TextChanged);
            // 
            // labelTemplateName
            // 
            resources.ApplyResources(this.labelTemplateName, "labelTemplateName");
            this.labelTemplateName.Name = "labelTemplateName";
            // 
            // flowLayoutPanel1
            // 
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Controls.Add(this.panel1);
            this.flowLayoutPanel1.Controls.Add(this.panel2);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.labelTemplateName);
            this.panel1.Controls.Add(this.labelTemplateDescription);
            this.panel1.Controls.Add(this.labelAssociatedClient);
            this.panel1.Name = "panel1";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.textBoxTemplateName);
            this.panel2.Controls.Add(this.textBoxTemplateDescription);
            this.panel2.Controls.Add(this.textBoxAssociatedClient);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // ctlTemplateInfo
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.flowLayoutPanel1);
            this.Controls.Add(this.checkBoxActive);
            this.Name = "ctlTemplateInfo";
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.CheckBox checkBoxActive;
        private System.Windows.Forms.TextBox textBoxAssociatedClient;
        private System.Windows.Forms.Label labelAssociatedClient;
        private System.Windows.Forms.TextBox textBoxTemplateDescription;
        private System.Windows.Forms.Label labelTemplateDescription;
        private System.Windows.Forms.TextBox textBoxTemplateName;
        private System.Windows.Forms.Label labelTemplateName;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
    }
}
