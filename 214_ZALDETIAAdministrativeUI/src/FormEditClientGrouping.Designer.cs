using ZALDETIA.AdministrativeUI.AdministrativeUIresources;

namespace ZALDETIA.AdministrativeUI
{
    partial class FormEditClientGrouping
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditClientGrouping));
            this.gbxDetails = new System.Windows.Forms.GroupBox();
            this.txtIntegrationID2 = new System.Windows.Forms.TextBox();
            this.lblIntegrationID2 = new System.Windows.Forms.Label();
            this.txtIntegrationID = new System.Windows.Forms.TextBox();
            this.lblIntegrationID = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.cboVersion = new System.Windows.Forms.ComboBox();
            this.chkVendor = new System.Windows.Forms.CheckBox();
            this.txtName = new System.Windows.Forms.TextBox();
            this.cboType = new System.Windows.Forms.ComboBox();
            this.lblName = new System.Windows.Forms.Label();
            this.lblType = new System.Windows.Forms.Label();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.pnlIGridControl = new System.Windows.Forms.Panel();
            this.ctrlCGHierarchy = new CtrlClientGroupingHierarchy();
            this.panel1 = new System.Windows.Forms.Panel();
            this.pnlMessage = new System.Windows.Forms.Panel();
            this.lblMessage = new System.Windows.Forms.Label();
            this.gbxDetails.SuspendLayout();
            this.pnlIGridControl.SuspendLayout();
            this.panel1.SuspendLayout();
            this.pnlMessage.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbxDetails
            // 
            resources.ApplyResources(this.gbxDetails, "gbxDetails");
            this.gbxDetails.Controls.Add(this.txtIntegrationID2);
            this.gbxDetails.Controls.Add(this.lblIntegrationID2);
            this.gbxDetails.Controls.Add(this.txtIntegrationID);
            this.gbxDetails.Controls.Add(this.lblIntegrationID);
            this.gbxDetails.Controls.Add(this.label1);
            this.gbxDetails.Controls.Add(this.cboVersion);
            this.gbxDetails.Controls.Add(this.chkVendor);
            this.gbxDetails.Controls.Add(this.txtName);
            this.gbxDetails.Controls.Add(this.cboType);
            this.gbxDetails.Controls.Add(this.lblName);
            this.gbxDetails.Controls.Add(this.lblType);
            this.gbxDetails.Name = "gbxDetails";
            this.gbxDetails.TabStop = false;
            // 
            // txtIntegrationID2
            // 
            resources.ApplyResources(this.txtIntegrationID2, "txtIntegrationID2");
            this.txtIntegrationID2.Name = "txtIntegrationID2";
            // 
            // lblIntegrationID2
            // 
            resources.ApplyResources(this.lblIntegrationID2, "lblIntegrationID2");
            this.lblIntegrationID2.Name = "lblIntegrationID2";
            // 
            // txtIntegrationID
            // 
            resources.ApplyResources(this.txtIntegrationID, "txtIntegrationID");
            this.txtIntegrationID.Name = "txtIntegrationID";
            // 
            // lblIntegrationID
            // 
            resources.ApplyResources(this.lblIntegrationID, "lblIntegrationID");
            this.lblIntegrationID.Name = "lblIntegrationID";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // cboVersion
            // 
            this.cboVersion.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cboVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboVersion.FormattingEnabled = true;
            resources.ApplyResources(this.cboVersion, "cboVersion");
            this.cboVersion.Name = "cboVersion";
            this.cboVersion.DrawItem += new System.Windows.Forms.DrawItemEventHandler(this.cboVersion_DrawItem);
            this.cboVersion.SelectedIndexChanged += new System.EventHandler(this.cboVersion_SelectedIndexChanged);
            // 
            // chkVendor
            // 
            resources.ApplyResources(this.chkVendor, "chkVendor");
            this.chkVendor.Name = "chkVendor";
            this.chkVendor.UseVisualStyleBackColor = true;
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            // 
            // cboType
            // 
            resources.ApplyResources(this.cboType, "cboType");
            this.cboType.FormattingEnabled = true;
            this.cboType.Name = "cboType";
            this.cboType.Enter += new System.EventHandler(this.cboType_Enter);
            this.cboType.Leave += new System.EventHandler(this.cboType_Leave);
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // lblType
            // 
            resources.ApplyResources(this.lblType, "lblType");
            this.lblType.Name = "lblType";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // pnlIGridControl
            // 
            this.pnlIGridControl.Controls.Add(this.btnAccept);
            this.pnlIGridControl.Controls.Add(this.btnCancel);
            this.pnlIGridControl.Controls.Add(this.ctrlCGHierarchy);
            resources.ApplyResources(this.pnlIGridControl, "pnlIGridControl");
            this.pnlIGridControl.Name = "pnlIGridControl";
            // 
            // ctrlCGHierarchy
            //             
            this.ctrlCGHierarchy.ClientFilter = ZALDETIA.CommonLibrary.ClientFilter.ShowAll;
            resources.ApplyResources(this.ctrlCGHierarchy, "ctrlCGHierarchy");
            this.ctrlCGHierarchy.Name = "ctrlCGHierarchy";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.gbxDetails);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // pnlMessage
            // 
            this.pnlMessage.Controls.Add(this.lblMessage);
            resources.ApplyResources(this.pnlMessage, "pnlMessage");
            this.pnlMessage.ForeColor = System.Drawing.Color.Red;
            this.pnlMessage.Name = "pnlMessage";
            // 
            // lblMessage
            // 
            resources.ApplyResources(this.lblMessage, "lblMessage");
            this.lblMessage.Name = "lblMessage";
            // 
            // FormEditClientGrouping
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlIGridControl);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.pnlMessage);
            this.Name = "FormEditClientGrouping";
            this.ShowInTaskbar = false;
            this.gbxDetails.ResumeLayout(false);
            this.gbxDetails.PerformLayout();
            this.pnlIGridControl.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.pnlMessage.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox gbxDetails;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.ComboBox cboType;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.Label lblType;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.CheckBox chkVendor;
        private System.Windows.Forms.Panel pnlIGridControl;
        private System.Windows.Forms.Panel panel1;
        private CtrlClientGroupingHierarchy ctrlCGHierarchy;
        private System.Windows.Forms.ComboBox cboVersion;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtIntegrationID;
        private System.Windows.Forms.Label lblIntegrationID;
        private System.Windows.Forms.TextBox txtIntegrationID2;
        private System.Windows.Forms.Label lblIntegrationID2;
        private System.Windows.Forms.Panel pnlMessage;
        private System.Windows.Forms.Label lblMessage;
    }
}
