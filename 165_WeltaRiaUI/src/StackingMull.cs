/*
 * Modal Windows Forms dialog that shows a mull in a MullControlB for a newly stacked windowset and
 * reports two choices to its caller. The constructor links F1 and the help button to a topic in a
 * compiled help file, then sets up the mull control. The mull itself is drawn only when the form
 * loads. After the dialog closes, the caller reads AddAnother and RemoveFromBoth.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia.BusinessLogic;

namespace WeltaRia.UI
{
	public class StackingMull : System.Windows.Forms.Form
	{
        private HelpProvider hpHelpProvider;
        private const String HELP_FILE_NAME = "CenterPoint.chm";
        private const String HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/Layout_Questions_Form.htm";
		private System.Windows.Forms.CheckBox checkBox1;
		private System.Windows.Forms.Button btnOK;
		private Mull oM;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.GroupBox grpVMull;
		private WeltaRia.UI.MullControlB mullControlBVert;
		private System.Windows.Forms.CheckBox chkCenterMull;

		/// <summary>
		/// Starts true and changes only when OK is clicked. After a cancel, RemoveFromBoth still
		/// returns true.
		/// </summary>
		private bool fRemoveFromBoth = true;

		public StackingMull(AWindowset oWS, Mull oM, WeltaRia.ParadigmPlusAppConfig appConfig, NumericDisplayParameters NumericDisplayParameters)
		{
			InitializeComponent();
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();

            //automatic help link creation
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = StackingMull.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, StackingMull.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.oM = oM;
            // This runs after InitializeComponent, so it overrides the designer's values,
            // including IgnoreStackingLock, which the designer sets to false.
            this.mullControlBVert.Initialize(oWS.ParentWindowGroup, NumericDisplayParameters, appConfig);
            this.mullControlBVert.NewlyStackedWS = oWS;
			this.mullControlBVert.IgnoreStackingLock = true;
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
                if (components != null)
                {
                    components.Dispose();
                }
			}
			base.Dispose( disposing );
		}

		public bool AddAnother
		{
			get
			{
				// This reads the checkbox directly, so it reflects the state when the dialog
				// closed. It is checked by default.
				return this.checkBox1.Checked;
			}
		}

		public bool RemoveFromBoth
		{
			get
			{
				return this.fRemoveFromBoth;
			}
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StackingMull));
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.grpVMull = new System.Windows.Forms.GroupBox();
            this.mullControlBVert = new WeltaRia.UI.MullControlB();
            this.chkCenterMull = new System.Windows.Forms.CheckBox();
            this.grpVMull.SuspendLayout();
            this.SuspendLayout();
            // 
            // checkBox1
            // 
            resources.ApplyResources(this.checkBox1, "checkBox1");
            this.checkBox1.Checked = true;
            this.checkBox1.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBox1.Name = "checkBox1";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // grpVMull
            // 
            resources.ApplyResources(this.grpVMull, "grpVMull");
            this.grpVMull.Controls.Add(this.mullControlBVert);
            this.grpVMull.Name = "grpVMull";
            this.grpVMull.TabStop = false;
            // 
            // mullControlBVert
            // 
            resources.ApplyResources(this.mullControlBVert, "mullControlBVert");
            this.mullControlBVert.IgnoreStackingLock = false;
            this.mullControlBVert.Name = "mullControlBVert";
            this.mullControlBVert.NewlyStackedWS = null;
            // 
            // chkCenterMull
            // 
            resources.ApplyResources(this.chkCenterMull, "chkCenterMull");
            this.chkCenterMull.Checked = true;
            this.chkCenterMull.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkCenterMull.Name = "chkCenterMull";
            // 
            // StackingMull
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.chkCenterMull);
            this.Controls.Add(this.grpVMull);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.checkBox1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "StackingMull";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.StackingMull_Load);
            this.grpVMull.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
		}
		#endregion

        private void btnOK_Click(object sender, System.EventArgs e)
        {
            // The center-mull checkbox is copied only here, on OK.
            this.fRemoveFromBoth = chkCenterMull.Checked;
            // Setting DialogResult closes a modal form and returns OK to the caller of ShowDialog.
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }
        

        private void StackingMull_Load(object sender, System.EventArgs e)
        {
            // Drawing waits until Load, after the constructor has called Initialize on the control
            // and set the windowset and lock flag.
            this.mullControlBVert.DisplayMull(this.oM);
        }
	}
}
