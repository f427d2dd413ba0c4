namespace ZALDETIA.AdministrativeUI
{
    partial class FormClientGroupingHistory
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormClientGroupingHistory));
            this.pnlStatus = new System.Windows.Forms.Panel();
            this.pnlRecCountStatus = new System.Windows.Forms.Panel();
            this.lblNewRecCount = new System.Windows.Forms.Label();
            this.butNext = new System.Windows.Forms.Button();
            this.lblDisplayStatus = new System.Windows.Forms.Label();
            this.pnlOK = new System.Windows.Forms.Panel();
            this.butOK = new System.Windows.Forms.Button();
            this.pnlChangeLog = new System.Windows.Forms.Panel();
            this.lvChangeLog = new System.Windows.Forms.ListView();
            this.colChangeNumber = new System.Windows.Forms.ColumnHeader();
            this.colDate = new System.Windows.Forms.ColumnHeader();
            this.colGroupName = new System.Windows.Forms.ColumnHeader();
            this.colUser = new System.Windows.Forms.ColumnHeader();
            this.colAction = new System.Windows.Forms.ColumnHeader();
            this.colChange = new System.Windows.Forms.ColumnHeader();
            this.pnlChangeDetails = new System.Windows.Forms.Panel();
            this.grpBxChangeDetails = new System.Windows.Forms.GroupBox();
            this.textData = new System.Windows.Forms.RichTextBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.pnlStatus.SuspendLayout();
            this.pnlRecCountStatus.SuspendLayout();
            this.pnlOK.SuspendLayout();
            this.pnlChangeLog.SuspendLayout();
            this.pnlChangeDetails.SuspendLayout();
            this.grpBxChangeDetails.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlStatus
            // 
            this.pnlStatus.Controls.Add(this.pnlRecCountStatus);
            this.pnlStatus.Controls.Add(this.pnlOK);
            resources.ApplyResources(this.pnlStatus, "pnlStatus");
            this.pnlStatus.Name = "pnlStatus";
            // 
            // pnlRecCountStatus
            // 
            this.pnlRecCountStatus.Controls.Add(this.lblNewRecCount);
            this.pnlRecCountStatus.Controls.Add(this.butNext);
            this.pnlRecCountStatus.Controls.Add(this.lblDisplayStatus);
            resources.ApplyResources(this.pnlRecCountStatus, "pnlRecCountStatus");
            this.pnlRecCountStatus.Name = "pnlRecCountStatus";
            // 
            // lblNewRecCount
            // 
            resources.ApplyResources(this.lblNewRecCount, "lblNewRecCount");
            this.lblNewRecCount.Name = "lblNewRecCount";
            // 
            // butNext
            // 
            resources.ApplyResources(this.butNext, "butNext");
            this.butNext.Name = "butNext";
            this.butNext.Click += new System.EventHandler(this.butNext_Click);
            // 
            // lblDisplayStatus
            // 
            resources.ApplyResources(this.lblDisplayStatus, "lblDisplayStatus");
            this.lblDisplayStatus.Name = "lblDisplayStatus";
            // 
            // pnlOK
            // 
            resources.ApplyResources(this.pnlOK, "pnlOK");
            this.pnlOK.Controls.Add(this.butOK);
            this.pnlOK.Name = "pnlOK";
            // 
            // butOK
            // 
            this.butOK.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // pnlChangeLog
            // 
            this.pnlChangeLog.Controls.Add(this.lvChangeLog);
            resources.ApplyResources(this.pnlChangeLog, "pnlChangeLog");
            this.pnlChangeLog.Name = "pnlChangeLog";
            // 
            // lvChangeLog
            // 
            this.lvChangeLog.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colChangeNumber,
            this.colDate,
            this.colGroupName,
            this.colUser,
            this.colAction,
            this.colChange});
            resources.ApplyResources(this.lvChangeLog, "lvChangeLog");
            this.lvChangeLog.FullRowSelect = true;
            this.lvChangeLog.HideSelection = false;
            this.lvChangeLog.MultiSelect = false;
            this.lvChangeLog.Name = "lvChangeLog";
            this.lvChangeLog.UseCompatibleStateImageBehavior = false;
            this.lvChangeLog.View = System.Windows.Forms.View.Details;
            this.lvChangeLog.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvChangeLog_ColumnClick);
            this.lvChangeLog.SelectedIndexChanged += new System.EventHandler(this.lvChangeLog_SelectedIndexChanged);
            // 
            // colChangeNumber
            // 
            resources.ApplyResources(this.colChangeNumber, "colChangeNumber");
            // 
            // colDate
            // 
            resources.ApplyResources(this.colDate, "colDate");
            // 
            // colGroupName
            // 
            resources.ApplyResources(this.colGroupName, "colGroupName");
            // 
            // colUser
            // 
            resources.ApplyResources(this.colUser, "colUser");
            // 
            // colAction
            // 
            resources.ApplyResources(this.colAction, "colAction");
            // 
            // colChange
            // 
            resources.ApplyResources(this.colChange, "colChange");
            // 
            // pnlChangeDetails
            // 
            this.pnlChangeDetails.Controls.Add(this.grpBxChangeDetails);
            resources.ApplyResources(this.pnlChangeDetails, "pnlChangeDetails");
            this.pnlChangeDetails.Name = "pnlChangeDetails";
            // 
            // grpBxChangeDetails
            // 
            this.grpBxChangeDetails.Controls.Add(this.textData);
            resources.ApplyResources(this.grpBxChangeDetails, "grpBxChangeDetails");
            this.grpBxChangeDetails.Name = "grpBxChangeDetails";
            this.grpBxChangeDetails.TabStop = false;
            // 
            // textData
            // 
            resources.ApplyResources(this.textData, "textData");
            this.textData.Name = "textData";
            this.textData.ReadOnly = true;
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.pnlChangeLog, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.pnlChangeDetails, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.pnlStatus, 0, 2);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // FormClientGroupingHistory
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.butOK;
            this.CausesValidation = false;
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MinimizeBox = false;
            this.Name = "FormClientGroupingHistory";
            this.ShowInTaskbar = false;
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.Form_Closing);
            this.pnlStatus.ResumeLayout(false);
            this.pnlStatus.PerformLayout();
            this.pnlRecCountStatus.ResumeLayout(false);
            this.pnlRecCountStatus.PerformLayout();
            this.pnlOK.ResumeLayout(false);
            this.pnlChangeLog.ResumeLayout(false);
            this.pnlChangeDetails.ResumeLayout(false);
            this.grpBxChangeDetails.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel pnlStatus;
        private System.Windows.Forms.Button butNext;
        private System.Windows.Forms.Panel pnlChangeLog;
        private System.Windows.Forms.ListView lvChangeLog;
        private System.Windows.Forms.ColumnHeader colChangeNumber;
        private System.Windows.Forms.ColumnHeader colUser;
        private System.Windows.Forms.ColumnHeader colAction;
        private System.Windows.Forms.ColumnHeader colChange;
        private System.Windows.Forms.ColumnHeader colDate;
        private System.Windows.Forms.ColumnHeader colGroupName;
        private System.Windows.Forms.Panel pnlChangeDetails;
        private System.Windows.Forms.GroupBox grpBxChangeDetails;
        private System.Windows.Forms.Label lblNewRecCount;
        private System.Windows.Forms.Label lblDisplayStatus;
        private System.Windows.Forms.RichTextBox textData;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Panel pnlRecCountStatus;
        private System.Windows.Forms.Panel pnlOK;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
    }
}
