namespace ZALDETIA.GlobalChanges
{
    partial class GlobalChangesLineItemInfo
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GlobalChangesLineItemInfo));
            this.pnlTop = new System.Windows.Forms.Panel();
            this.tabLineItemInfoTabs = new System.Windows.Forms.TabControl();
            this.tabLineItemInfo = new System.Windows.Forms.TabPage();
            this.gbInstallation = new System.Windows.Forms.GroupBox();
            this.cboInstalledByManufacturer = new System.Windows.Forms.ComboBox();
            this.lblInstalledByManufacturer = new System.Windows.Forms.Label();
            this.gbCodes = new System.Windows.Forms.GroupBox();
            this.txtComment = new System.Windows.Forms.TextBox();
            this.lblComment = new System.Windows.Forms.Label();
            this.lblReasonDate = new System.Windows.Forms.Label();
            this.dtReason = new System.Windows.Forms.DateTimePicker();
            this.cboReasonCode = new System.Windows.Forms.ComboBox();
            this.cboResponsibilityCode = new System.Windows.Forms.ComboBox();
            this.txtRefSequenceNum = new System.Windows.Forms.TextBox();
            this.lblRefSeqNum = new System.Windows.Forms.Label();
            this.txtRefItemNum = new System.Windows.Forms.TextBox();
            this.lblRefItemNum = new System.Windows.Forms.Label();
            this.txtRefSpacerNum = new System.Windows.Forms.TextBox();
            this.lblRefSpacerNum = new System.Windows.Forms.Label();
            this.lblRefOrderNum = new System.Windows.Forms.Label();
            this.lblResponsibilityCode = new System.Windows.Forms.Label();
            this.txtRefOrderNum = new System.Windows.Forms.TextBox();
            this.lblReasonCode = new System.Windows.Forms.Label();
            this.gbxProjectInfo = new System.Windows.Forms.GroupBox();
            this.lblCPRNumber = new System.Windows.Forms.Label();
            this.txtCPRNumber = new System.Windows.Forms.TextBox();
            this.txtProject = new System.Windows.Forms.TextBox();
            this.lblProject = new System.Windows.Forms.Label();
            this.txtPONumber = new System.Windows.Forms.TextBox();
            this.lblPONumber = new System.Windows.Forms.Label();
            this.grpLineNumbers = new System.Windows.Forms.GroupBox();
            this.listBoxLineItems = new System.Windows.Forms.ListBox();
            this.chkApplyToAll = new System.Windows.Forms.CheckBox();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.butCancel = new System.Windows.Forms.Button();
            this.butApply = new System.Windows.Forms.Button();
            this.pnlTop.SuspendLayout();
            this.tabLineItemInfoTabs.SuspendLayout();
            this.tabLineItemInfo.SuspendLayout();
            this.gbInstallation.SuspendLayout();
            this.gbCodes.SuspendLayout();
            this.gbxProjectInfo.SuspendLayout();
            this.grpLineNumbers.SuspendLayout();
            this.pnlBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlTop
            // 
            resources.ApplyResources(this.pnlTop, "pnlTop");
            this.pnlTop.Controls.Add(this.tabLineItemInfoTabs);
            this.pnlTop.Controls.Add(this.grpLineNumbers);
            this.pnlTop.Name = "pnlTop";
            // 
            // tabLineItemInfoTabs
            // 
            this.tabLineItemInfoTabs.Controls.Add(this.tabLineItemInfo);
            resources.ApplyResources(this.tabLineItemInfoTabs, "tabLineItemInfoTabs");
            this.tabLineItemInfoTabs.Name = "tabLineItemInfoTabs";
            this.tabLineItemInfoTabs.SelectedIndex = 0;
            // 
            // tabLineItemInfo
            // 
            this.tabLineItemInfo.Controls.Add(this.gbInstallation);
            this.tabLineItemInfo.Controls.Add(this.gbCodes);
            this.tabLineItemInfo.Controls.Add(this.gbxProjectInfo);
            resources.ApplyResources(this.tabLineItemInfo, "tabLineItemInfo");
            this.tabLineItemInfo.Name = "tabLineItemInfo";
            this.tabLineItemInfo.UseVisualStyleBackColor = true;
            // 
            // gbInstallation
            // 
            this.gbInstallation.Controls.Add(this.cboInstalledByManufacturer);
            this.gbInstallation.Controls.Add(this.lblInstalledByManufacturer);
            resources.ApplyResources(this.gbInstallation, "gbInstallation");
            this.gbInstallation.Name = "gbInstallation";
            this.gbInstallation.TabStop = false;
            // 
            // cboInstalledByManufacturer
            // 
            this.cboInstalledByManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboInstalledByManufacturer.FormattingEnabled = true;
            this.cboInstalledByManufacturer.Items.AddRange(new object[] {
            resources.GetString("cboInstalledByManufacturer.Items"),
            resources.GetString("cboInstalledByManufacturer.Items1"),
            resources.GetString("cboInstalledByManufacturer.Items2")});
            resources.ApplyResources(this.cboInstalledByManufacturer, "cboInstalledByManufacturer");
            this.cboInstalledByManufacturer.Name = "cboInstalledByManufacturer";
            // 
            // lblInstalledByManufacturer
            // 
            resources.ApplyResources(this.lblInstalledByManufacturer, "lblInstalledByManufacturer");
            this.lblInstalledByManufacturer.Name = "lblInstalledByManufacturer";
            // 
            // gbCodes
            // 
            this.gbCodes.Controls.Add(this.txtComment);
            this.gbCodes.Controls.Add(this.lblComment);
            this.gbCodes.Controls.Add(this.lblReasonDate);
            this.gbCodes.Controls.Add(this.dtReason);
            this.gbCodes.Controls.Add(this.cboReasonCode);
            this.gbCodes.Controls.Add(this.cboResponsibilityCode);
            this.gbCodes.Controls.Add(this.txtRefSequenceNum);
            this.gbCodes.Controls.Add(this.lblRefSeqNum);
            this.gbCodes.Controls.Add(this.txtRefItemNum);
            this.gbCodes.Controls.Add(this.lblRefItemNum);
            this.gbCodes.Controls.Add(this.txtRefSpacerNum);
            this.gbCodes.Controls.Add(this.lblRefSpacerNum);
            this.gbCodes.Controls.Add(this.lblRefOrderNum);
            this.gbCodes.Controls.Add(this.lblResponsibilityCode);
            this.gbCodes.Controls.Add(this.txtRefOrderNum);
            this.gbCodes.Controls.Add(this.lblReasonCode);
            resources.ApplyResources(this.gbCodes, "gbCodes");
            this.gbCodes.Name = "gbCodes";
            this.gbCodes.TabStop = false;
            // 
            // txtComment
            // 
            resources.ApplyResources(this.txtComment, "txtComment");
            this.txtComment.Name = "txtComment";
            // 
            // lblComment
            // 
            resources.ApplyResources(this.lblComment, "lblComment");
            this.lblComment.Name = "lblComment";
            // 
            // lblReasonDate
            // 
            resources.ApplyResources(this.lblReasonDate, "lblReasonDate");
            this.lblReasonDate.Name = "lblReasonDate";
            // 
            // dtReason
            // 
            this.dtReason.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtReason, "dtReason");
            this.dtReason.Name = "dtReason";
            this.dtReason.ShowCheckBox = true;
            // 
            // cboReasonCode
            // 
            this.cboReasonCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboReasonCode.DropDownWidth = 365;
            this.cboReasonCode.FormattingEnabled = true;
            resources.ApplyResources(this.cboReasonCode, "cboReasonCode");
            this.cboReasonCode.Name = "cboReasonCode";
            // 
            // cboResponsibilityCode
            // 
            this.cboResponsibilityCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboResponsibilityCode.FormattingEnabled = true;
            resources.ApplyResources(this.cboResponsibilityCode, "cboResponsibilityCode");
            this.cboResponsibilityCode.Name = "cboResponsibilityCode";
            // 
            // txtRefSequenceNum
            // 
            resources.ApplyResources(this.txtRefSequenceNum, "txtRefSequenceNum");
            this.txtRefSequenceNum.Name = "txtRefSequenceNum";
            // 
            // lblRefSeqNum
            // 
            resources.ApplyResources(this.lblRefSeqNum, "lblRefSeqNum");
            this.lblRefSeqNum.Name = "lblRefSeqNum";
            // 
            // txtRefItemNum
            // 
            resources.ApplyResources(this.txtRefItemNum, "txtRefItemNum");
            this.txtRefItemNum.Name = "txtRefItemNum";
            // 
            // lblRefItemNum
            // 
            resources.ApplyResources(this.lblRefItemNum, "lblRefItemNum");
            this.lblRefItemNum.Name = "lblRefItemNum";
            // 
            // txtRefSpacerNum
            // 
            resources.ApplyResources(this.txtRefSpacerNum, "txtRefSpacerNum");
            this.txtRefSpacerNum.Name = "txtRefSpacerNum";
            // 
            // lblRefSpacerNum
            // 
            resources.ApplyResources(this.lblRefSpacerNum, "lblRefSpacerNum");
            this.lblRefSpacerNum.Name = "lblRefSpacerNum";
            // 
            // lblRefOrderNum
            // 
            resources.ApplyResources(this.lblRefOrderNum, "lblRefOrderNum");
            this.lblRefOrderNum.Name = "lblRefOrderNum";
            // 
            // lblResponsibilityCode
            // 
            resources.ApplyResources(this.lblResponsibilityCode, "lblResponsibilityCode");
            this.lblResponsibilityCode.Name = "lblResponsibilityCode";
            // 
            // txtRefOrderNum
            // 
            resources.ApplyResources(this.txtRefOrderNum, "txtRefOrderNum");
            this.txtRefOrderNum.Name = "txtRefOrderNum";
            // 
            // lblReasonCode
            // 
            resources.ApplyResources(this.lblReasonCode, "lblReasonCode");
            this.lblReasonCode.Name = "lblReasonCode";
            // 
            // gbxProjectInfo
            // 
            this.gbxProjectInfo.Controls.Add(this.lblCPRNumber);
            this.gbxProjectInfo.Controls.Add(this.txtCPRNumber);
            this.gbxProjectInfo.Controls.Add(this.txtProject);
            this.gbxProjectInfo.Controls.Add(this.lblProject);
            this.gbxProjectInfo.Controls.Add(this.txtPONumber);
            this.gbxProjectInfo.Controls.Add(this.lblPONumber);
            resources.ApplyResources(this.gbxProjectInfo, "gbxProjectInfo");
            this.gbxProjectInfo.Name = "gbxProjectInfo";
            this.gbxProjectInfo.TabStop = false;
            // 
            // lblCPRNumber
            // 
            resources.ApplyResources(this.lblCPRNumber, "lblCPRNumber");
            this.lblCPRNumber.Name = "lblCPRNumber";
            // 
            // txtCPRNumber
            // 
            resources.ApplyResources(this.txtCPRNumber, "txtCPRNumber");
            this.txtCPRNumber.Name = "txtCPRNumber";
            // 
            // txtProject
            // 
            resources.ApplyResources(this.txtProject, "txtProject");
            this.txtProject.Name = "txtProject";
            // 
            // lblProject
            // 
            resources.ApplyResources(this.lblProject, "lblProject");
            this.lblProject.Name = "lblProject";
            // 
            // txtPONumber
            // 
            resources.ApplyResources(this.txtPONumber, "txtPONumber");
            this.txtPONumber.Name = "txtPONumber";
            // 
            // lblPONumber
            // 
            resources.ApplyResources(this.lblPONumber, "lblPONumber");
            this.lblPONumber.Name = "lblPONumber";
            // 
            // grpLineNumbers
            // 
            this.grpLineNumbers.Controls.Add(this.listBoxLineItems);
            this.grpLineNumbers.Controls.Add(this.chkApplyToAll);
            resources.ApplyResources(this.grpLineNumbers, "grpLineNumbers");
            this.grpLineNumbers.Name = "grpLineNumbers";
            this.grpLineNumbers.TabStop = false;
            // 
            // listBoxLineItems
            // 
            resources.ApplyResources(this.listBoxLineItems, "listBoxLineItems");
            this.listBoxLineItems.Name = "listBoxLineItems";
            this.listBoxLineItems.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            // 
            // chkApplyToAll
            // 
            resources.ApplyResources(this.chkApplyToAll, "chkApplyToAll");
            this.chkApplyToAll.Name = "chkApplyToAll";
            this.chkApplyToAll.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.butCancel);
            this.pnlBottom.Controls.Add(this.butApply);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            // 
            // butApply
            // 
            resources.ApplyResources(this.butApply, "butApply");
            this.butApply.Name = "butApply";
            this.butApply.Click += new System.EventHandler(this.butApply_Click);
            // 
            // GlobalChangesLineItemInfo
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlTop);
            this.Controls.Add(this.pnlBottom);
            this.Name = "GlobalChangesLineItemInfo";
            this.Load += new System.EventHandler(this.GlobalChangesLineItemInfo_Load);
            this.pnlTop.ResumeLayout(false);
            this.tabLineItemInfoTabs.ResumeLayout(false);
            this.tabLineItemInfo.ResumeLayout(false);
            this.gbInstallation.ResumeLayout(false);
            this.gbInstallation.PerformLayout();
            this.gbCodes.ResumeLayout(false);
            this.gbCodes.PerformLayout();
            this.gbxProjectInfo.ResumeLayout(false);
            this.gbxProjectInfo.PerformLayout();
            this.grpLineNumbers.ResumeLayout(false);
            this.pnlBottom.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Panel pnlTop;
        private System.Windows.Forms.GroupBox gbxProjectInfo;
        private System.Windows.Forms.TextBox txtProject;
        private System.Windows.Forms.Label lblProject;
        private System.Windows.Forms.TextBox txtPONumber;
        private System.Windows.Forms.Label lblPONumber;
        private System.Windows.Forms.GroupBox grpLineNumbers;
        private System.Windows.Forms.ListBox listBoxLineItems;
        private System.Windows.Forms.CheckBox chkApplyToAll;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button butApply;
        private System.Windows.Forms.GroupBox gbCodes;
        private System.Windows.Forms.Label lblReasonDate;
        private System.Windows.Forms.DateTimePicker dtReason;
        private System.Windows.Forms.ComboBox cboReasonCode;
        private System.Windows.Forms.ComboBox cboResponsibilityCode;
        private System.Windows.Forms.TextBox txtRefSequenceNum;
        private System.Windows.Forms.Label lblRefSeqNum;
        private System.Windows.Forms.TextBox txtRefItemNum;
        private System.Windows.Forms.Label lblRefItemNum;
        private System.Windows.Forms.TextBox txtRefSpacerNum;
        private System.Windows.Forms.Label lblRefSpacerNum;
        private System.Windows.Forms.Label lblRefOrderNum;
        private System.Windows.Forms.Label lblResponsibilityCode;
        private System.Windows.Forms.TextBox txtRefOrderNum;
        private System.Windows.Forms.Label lblReasonCode;
        private System.Windows.Forms.TextBox txtComment;
        private System.Windows.Forms.Label lblComment;
        private System.Windows.Forms.Label lblCPRNumber;
        private System.Windows.Forms.TextBox txtCPRNumber;
        private System.Windows.Forms.GroupBox gbInstallation;
        private System.Windows.Forms.ComboBox cboInstalledByManufacturer;
        private System.Windows.Forms.Label lblInstalledByManufacturer;
        private System.Windows.Forms.TabControl tabLineItemInfoTabs;
        private System.Windows.Forms.TabPage tabLineItemInfo;
    }
}
