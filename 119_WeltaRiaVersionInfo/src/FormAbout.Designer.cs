namespace WeltaRia.VersionInfo
{
    partial class FormAbout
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

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAbout));
            this.colVersion = new System.Windows.Forms.ColumnHeader();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.lblAppVersionNumber = new System.Windows.Forms.Label();
            this.lblConiguratorTypes = new System.Windows.Forms.Label();
            this.lvConfigurators = new System.Windows.Forms.ListView();
            this.lblAppName = new System.Windows.Forms.Label();
            this.pbLogo = new System.Windows.Forms.PictureBox();
            this.lblAppVersion = new System.Windows.Forms.Label();
            this.lblDBVersion = new System.Windows.Forms.Label();
            this.lblDBVersionNumber = new System.Windows.Forms.Label();
            this.lblClientProcess = new System.Windows.Forms.Label();
            this.lblClientProcessValue = new System.Windows.Forms.Label();
            this.pnlConfigurators = new System.Windows.Forms.Panel();
            this.lblReports = new System.Windows.Forms.Label();
            this.lblReportsValue = new System.Windows.Forms.Label();
            this.btnLicense = new System.Windows.Forms.Button();
            this.cmdOK = new System.Windows.Forms.Button();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.labelMachineIdValue = new System.Windows.Forms.Label();
            this.labelMachineID = new System.Windows.Forms.Label();
            this.tpnlWhole = new System.Windows.Forms.TableLayoutPanel();
            this.tableLayoutPanelAppInfo = new System.Windows.Forms.TableLayoutPanel();
            ((System.ComponentModel.ISupportInitialize)(this.pbLogo)).BeginInit();
            this.pnlConfigurators.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.tpnlWhole.SuspendLayout();
            this.tableLayoutPanelAppInfo.SuspendLayout();
            this.SuspendLayout();
            // 
            // colVersion
            // 
            resources.ApplyResources(this.colVersion, "colVersion");
            // 
            // colName
            // 
            resources.ApplyResources(this.colName, "colName");
            // 
            // lblAppVersionNumber
            // 
            resources.ApplyResources(this.lblAppVersionNumber, "lblAppVersionNumber");
            this.lblAppVersionNumber.Name = "lblAppVersionNumber";
            // 
            // lblConiguratorTypes
            // 
            resources.ApplyResources(this.lblConiguratorTypes, "lblConiguratorTypes");
            this.lblConiguratorTypes.Name = "lblConiguratorTypes";
            // 
            // lvConfigurators
            // 
            resources.ApplyResources(this.lvConfigurators, "lvConfigurators");
            this.lvConfigurators.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName,
            this.colVersion});
            this.lvConfigurators.FullRowSelect = true;
            this.lvConfigurators.HideSelection = false;
            this.lvConfigurators.Name = "lvConfigurators";
            this.lvConfigurators.UseCompatibleStateImageBehavior = false;
            this.lvConfigurators.View = System.Windows.Forms.View.Details;
            // 
            // lblAppName
            // 
            resources.ApplyResources(this.lblAppName, "lblAppName");
            this.tableLayoutPanelAppInfo.SetColumnSpan(this.lblAppName, 2);
            this.lblAppName.Name = "lblAppName";
            // 
            // pbLogo
            // 
            resources.ApplyResources(this.pbLogo, "pbLogo");
            this.pbLogo.Name = "pbLogo";
            this.pbLogo.TabStop = false;
            // 
            // lblAppVersion
            // 
            resources.ApplyResources(this.lblAppVersion, "lblAppVersion");
            this.lblAppVersion.Name = "lblAppVersion";
            // 
            // lblDBVersion
            // 
            resources.ApplyResources(this.lblDBVersion, "lblDBVersion");
            this.lblDBVersion.Name = "lblDBVersion";
            // 
            // lblDBVersionNumber
            // 
            resources.ApplyResources(this.lblDBVersionNumber, "lblDBVersionNumber");
            this.lblDBVersionNumber.Name = "lblDBVersionNumber";
            // 
            // lblClientProcess
            // 
            resources.ApplyResources(this.lblClientProcess, "lblClientProcess");
            this.lblClientProcess.Name = "lblClientProcess";
            // 
            // lblClientProcessValue
            // 
            resources.ApplyResources(this.lblClientProcessValue, "lblClientProcessValue");
            this.lblClientProcessValue.Name = "lblClientProcessValue";
            // 
            // pnlConfigurators
            // 
            resources.ApplyResources(this.pnlConfigurators, "pnlConfigurators");
            this.pnlConfigurators.Controls.Add(this.lvConfigurators);
            this.pnlConfigurators.Controls.Add(this.lblConiguratorTypes);
            this.pnlConfigurators.Name = "pnlConfigurators";
            // 
            // lblReports
            // 
            resources.ApplyResources(this.lblReports, "lblReports");
            this.lblReports.Name = "lblReports";
            // 
            // lblReportsValue
            // 
            resources.ApplyResources(this.lblReportsValue, "lblReportsValue");
            this.lblReportsValue.Name = "lblReportsValue";
            // 
            // btnLicense
            // 
            resources.ApplyResources(this.btnLicense, "btnLicense");
            this.btnLicense.Name = "btnLicense";
            this.btnLicense.UseVisualStyleBackColor = true;
            this.btnLicense.Click += new System.EventHandler(this.btnLicense_Click);
            // 
            // cmdOK
            // 
            resources.ApplyResources(this.cmdOK, "cmdOK");
            this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.cmdOK.Name = "cmdOK";
            // 
            // pnlBottom
            // 
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Controls.Add(this.btnLicense);
            this.pnlBottom.Controls.Add(this.cmdOK);
            this.pnlBottom.Name = "pnlBottom";
            // 
            // labelMachineIdValue
            // 
            resources.ApplyResources(this.labelMachineIdValue, "labelMachineIdValue");
            this.labelMachineIdValue.Name = "labelMachineIdValue";
            // 
            // labelMachineID
            // 
            resources.ApplyResources(this.labelMachineID, "labelMachineID");
            this.labelMachineID.Name = "labelMachineID";
            // 
            // tpnlWhole
            // 
            resources.ApplyResources(this.tpnlWhole, "tpnlWhole");
            this.tpnlWhole.Controls.Add(this.pbLogo, 0, 0);
            this.tpnlWhole.Controls.Add(this.pnlBottom, 0, 3);
            this.tpnlWhole.Controls.Add(this.tableLayoutPanelAppInfo, 0, 1);
            this.tpnlWhole.Controls.Add(this.pnlConfigurators, 0, 2);
            this.tpnlWhole.Name = "tpnlWhole";
            // 
            // tableLayoutPanelAppInfo
            // 
            resources.ApplyResources(this.tableLayoutPanelAppInfo, "tableLayoutPanelAppInfo");
            this.tableLayoutPanelAppInfo.Controls.Add(this.lblAppName, 0, 0);
            this.tableLayoutPanelAppInfo.Controls.Add(this.labelMachineIdValue, 1, 6);
            this.tableLayoutPanelAppInfo.Controls.Add(this.lblAppVersion, 0, 2);
            this.tableLayoutPanelAppInfo.Controls.Add(this.labelMachineID, 0, 6);
            this.tableLayoutPanelAppInfo.Controls.Add(this.lblAppVersionNumber, 1, 2);
            this.tableLayoutPanelAppInfo.Controls.Add(this.lblReportsValue, 1, 5);
            this.tableLayoutPanelAppInfo.Controls.Add(this.lblDBVersion, 0, 3);
            this.tableLayoutPanelAppInfo.Controls.Add(this.lblReports, 0, 5);
            this.tableLayoutPanelAppInfo.Controls.Add(this.lblClientProcessValue, 1, 4);
            this.tableLayoutPanelAppInfo.Controls.Add(this.lblDBVersionNumber, 1, 3);
            this.tableLayoutPanelAppInfo.Controls.Add(this.lblClientProcess, 0, 4);
            this.tableLayoutPanelAppInfo.Name = "tableLayoutPanelAppInfo";
            // 
            // FormAbout
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tpnlWhole);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAbout";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.pbLogo)).EndInit();
            this.pnlConfigurators.ResumeLayout(false);
            this.pnlConfigurators.PerformLayout();
            this.pnlBottom.ResumeLayout(false);
            this.pnlBottom.PerformLayout();
            this.tpnlWhole.ResumeLayout(false);
            this.tpnlWhole.PerformLayout();
            this.tableLayoutPanelAppInfo.ResumeLayout(false);
            this.tableLayoutPanelAppInfo.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ColumnHeader colVersion;
        private System.Windows.Forms.ColumnHeader colName;
        private System.Windows.Forms.Label lblAppVersionNumber;
        private System.Windows.Forms.Label lblConiguratorTypes;
        private System.Windows.Forms.ListView lvConfigurators;
        private System.Windows.Forms.Label lblAppName;
        private System.Windows.Forms.PictureBox pbLogo;
        private System.Windows.Forms.Label lblAppVersion;
        private System.Windows.Forms.Label lblDBVersion;
        private System.Windows.Forms.Label lblDBVersionNumber;
        private System.Windows.Forms.Label lblClientProcess;
        private System.Windows.Forms.Label lblClientProcessValue;
        private System.Windows.Forms.Panel pnlConfigurators;
        private System.Windows.Forms.Label lblReports;
        private System.Windows.Forms.Label lblReportsValue;
        private System.Windows.Forms.Button btnLicense;
        private System.Windows.Forms.Button cmdOK;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.TableLayoutPanel tpnlWhole;
        private System.Windows.Forms.Label labelMachineIdValue;
        private System.Windows.Forms.Label labelMachineID;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelAppInfo;
    }
}
