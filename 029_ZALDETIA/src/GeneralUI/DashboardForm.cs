/*
 * Hosts a tabbed window that holds a dashboard view and, for users who pass the "MPSetupDashboard"
 * security check, two setup tabs with save and undo buttons: one for web parts and one for
 * dashboard reports. Initialize must be called after construction. It initializes the dashboard,
 * then either loads both setup controls from the configured SQL Server connection or removes their
 * tabs. On closing, the presence of each tab decides which setup control is checked for unsaved
 * changes, and the user can then save, discard or cancel the close.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.GeneralUI.GeneralUIResources;

namespace ZALDETIA.GeneralUI
{
    public class DashboardForm : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private IContainer components;
        private TabControl tabControl1;
        private TabPage tpDashboard;
        private TabPage tpSetup;
        private Dashboard dashboard1;
        private ctlWebPartEdit ctlWebPartEdit1;
        private TabPage tpReports;
        private ctlDashboardReportSetup ctlDashboardReportSetup1;
        private Button btnUndoSetup;
        private Button btnSaveSetup;
        private Button btnUndoReports;
        private Button btnSaveReports;

        /// <summary>
        /// Wires F1 and the title-bar help button to one topic in the compiled help file.
        /// </summary>
        public DashboardForm()
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }

        /// <summary>
        /// Requires AppObj with User and AppConfig set; VirtualPath is passed unchanged to the
        /// dashboard.
        /// </summary>
        public void Initialize(clsApplicationObject AppObj, string VirtualPath)
        {
            dashboard1.Initialize(AppObj, VirtualPath);

            // Without this right the setup controls are never initialized or loaded, and removing
            // their tabs is what lets FormClosing skip them.
            if (AppObj.User.ValidateSecurity("MPSetupDashboard"))
            {
                ctlWebPartEdit1.Initialize(AppObj.AppConfig.SQLServerConnectionString);
                ctlWebPartEdit1.AlternateRowColor = AppObj.AppConfig.AlternateRowColor;
                ctlWebPartEdit1.LoadData();

                ctlDashboardReportSetup1.Initialize(AppObj.AppConfig.SQLServerConnectionString);
                ctlDashboardReportSetup1.AlternateRowColor = AppObj.AppConfig.AlternateRowColor;
                ctlDashboardReportSetup1.LoadData();
            }
            else
            {
                tabControl1.TabPages.Remove(tpSetup);
                tabControl1.TabPages.Remove(tpReports);
            }
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            ctlWebPartEdit1.SaveData();
        }

        /// <summary>
        /// Discards unsaved edits by reloading the stored data into the web part editor.
        /// </summary>
        private void btnUndo_Click(object sender, EventArgs e)
        {
            ctlWebPartEdit1.LoadData();
        }

        private void btnSaveReports_Click(object sender, EventArgs e)
        {
            ctlDashboardReportSetup1.SaveData();
        }

        private void btnUndoReports_Click(object sender, EventArgs e)
        {
            ctlDashboardReportSetup1.LoadData();
        }

        private void DashboardForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Tab membership stands in for the security check, so controls whose tabs were removed
            // and never loaded raise no prompt.
            if ((tabControl1.TabPages.Contains(tpReports) && ctlDashboardReportSetup1.DataHasBeenModified()) ||
                (tabControl1.TabPages.Contains(tpSetup) && ctlWebPartEdit1.DataHasBeenModified()))
            {
                switch (MessageBox.Show(Strings.SomeSetupDataHasBeenModifiedDoYouWantToSaveTheChangesIfYouChooseNoYouWillLoseAnyUsavedWork,
                                        this.Text, MessageBoxButtons.YesNoCancel))
                {
                    // Cancel keeps the form open, while No matches no case, so the form closes and
                    // edits are dropped.
                    case DialogResult.Cancel:
                        e.Cancel = true;
                        break;

                    case DialogResult.Yes:
                        ctlWebPartEdit1.SaveData();
                        ctlDashboardReportSetup1.SaveData();
                        break;
                }
            }
        }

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DashboardForm));
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tpDashboard = new System.Windows.Forms.TabPage();
            this.dashboard1 = new ZALDETIA.GeneralUI.Dashboard();
            this.tpSetup = new System.Windows.Forms.TabPage();
            this.btnUndoSetup = new System.Windows.Forms.Button();
            this.btnSaveSetup = new System.Windows.Forms.Button();
            this.ctlWebPartEdit1 = new ZALDETIA.GeneralUI.ctlWebPartEdit();
            this.tpReports = new System.Windows.Forms.TabPage();
            this.btnUndoReports = new System.Windows.Forms.Button();
            this.btnSaveReports = new System.Windows.Forms.Button();
            this.ctlDashboardReportSetup1 = new ZALDETIA.GeneralUI.ctlDashboardReportSetup();
            this.tabControl1.SuspendLayout();
            this.tpDashboard.SuspendLayout();
            this.tpSetup.SuspendLayout();
            this.tpReports.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tpDashboard);
            this.tabControl1.Controls.Add(this.tpSetup);
            this.tabControl1.Controls.Add(this.tpReports);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // tpDashboard
            // 
            this.tpDashboard.Controls.Add(this.dashboard1);
            resources.ApplyResources(this.tpDashboard, "tpDashboard");
            this.tpDashboard.Name = "tpDashboard";
            this.tpDashboard.UseVisualStyleBackColor = true;
            // 
            // dashboard1
            // 
            resources.ApplyResources(this.dashboard1, "dashboard1");
            this.dashboard1.Name = "dashboard1";
            // 
            // tpSetup
            // 
            this.tpSetup.Controls.Add(this.btnUndoSetup);
            this.tpSetup.Controls.Add(this.btnSaveSetup);
            this.tpSetup.Controls.Add(this.ctlWebPartEdit1);
            resources.ApplyResources(this.tpSetup, "tpSetup");
            this.tpSetup.Name = "tpSetup";
            this.tpSetup.UseVisualStyleBackColor = true;
            // 
            // btnUndoSetup
            // 
            resources.ApplyResources(this.btnUndoSetup, "btnUndoSetup");
            this.btnUndoSetup.Name = "btnUndoSetup";
            this.btnUndoSetup.UseVisualStyleBackColor = true;
            this.btnUndoSetup.Click += new System.EventHandler(this.btnUndo_Click);
            // 
            // btnSaveSetup
            // 
            resources.ApplyResources(this.btnSaveSetup, "btnSaveSetup");
            this.btnSaveSetup.Name = "btnSaveSetup";
            this.btnSaveSetup.UseVisualStyleBackColor = true;
            this.btnSaveSetup.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // ctlWebPartEdit1
            // 
            this.ctlWebPartEdit1.AlternateRowColor = System.Drawing.Color.Empty;
            resources.ApplyResources(this.ctlWebPartEdit1, "ctlWebPartEdit1");
            this.ctlWebPartEdit1.Name = "ctlWebPartEdit1";
            // 
            // tpReports
            // 
            this.tpReports.Controls.Add(this.btnUndoReports);
            this.tpReports.Controls.Add(this.btnSaveReports);
            this.tpReports.Controls.Add(this.ctlDashboardReportSetup1);
            resources.ApplyResources(this.tpReports, "tpReports");
            this.tpReports.Name = "tpReports";
            this.tpReports.UseVisualStyleBackColor = true;
            // 
            // btnUndoReports
            // 
            resources.ApplyResources(this.btnUndoReports, "btnUndoReports");
            this.btnUndoReports.Name = "btnUndoReports";
            this.btnUndoReports.UseVisualStyleBackColor = true;
            this.btnUndoReports.Click += new System.EventHandler(this.btnUndoReports_Click);
            // 
            // btnSaveReports
            // 
            resources.ApplyResources(this.btnSaveReports, "btnSaveReports");
            this.btnSaveReports.Name = "btnSaveReports";
            this.btnSaveReports.UseVisualStyleBackColor = true;
            this.btnSaveReports.Click += new System.EventHandler(this.btnSaveReports_Click);
            // 
            // ctlDashboardReportSetup1
            // 
            this.ctlDashboardReportSetup1.AlternateRowColor = System.Drawing.Color.Empty;
            resources.ApplyResources(this.ctlDashboardReportSetup1, "ctlDashboardReportSetup1");
            this.ctlDashboardReportSetup1.Name = "ctlDashboardReportSetup1";
            // 
            // DashboardForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Name = "DashboardForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DashboardForm_FormClosing);
            this.tabControl1.ResumeLayout(false);
            this.tpDashboard.ResumeLayout(false);
            this.tpSetup.ResumeLayout(false);
            this.tpReports.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
