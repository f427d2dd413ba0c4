/*
 * A dialog for choosing how a newly stacked window set lines up with the unit below: match lower,
 * one wide or custom. It also offers an optional centre-stack flag and, unless configuration hides
 * it, a horizontal mull editor. The constructor enables options from BSRDP, preselects one and
 * works out m_UserHasChoices, which callers read through UserHasChoices to decide whether the form
 * should be displayed. After the dialog closes, eWideType gives the chosen option, and
 * btnNext_Click has already written the centre-stack choice back to the window set. DisallowCancel
 * removes every way of cancelling.
 */
using WeltaRia.BusinessLogic;
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace WeltaRia.UI
{
	public class StackingRules : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/Standard_Stacking_Rules_Form.htm";

		public StackingRules(AWindowset oWS, Mull oM, ParadigmPlusAppConfig appConfig, NumericDisplayParameters NumericDisplayParameters, BeforeStackingRulesDisplayedParameters BSRDP)
		{
			InitializeComponent();
			// Runs right after InitializeComponent so that its fr-CA sizes replace the ones loaded
			// from resources.
			ResizeWindow();
			this.hpHelpProvider = new System.Windows.Forms.HelpProvider();

			this.HelpButton = true;
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			this.oM = oM;
			this.AppConfig = appConfig;

			this.optCustom.Enabled = BSRDP.EnableCustomAlignmentStacking;
			this.optMatch.Enabled = BSRDP.EnableMatchLowerStacking;
			this.optOneWide.Enabled = BSRDP.EnableOneWideStacking;
			  
			// The window set's current stacking type is preselected only if its option is enabled;
			// otherwise the first enabled option in the order Match, One Wide, Custom is checked,
			// and if none is enabled no option is checked.
			if (oWS.StackingType == StackingTypes.MatchLowerUnit && optMatch.Enabled)
			{
				optMatch.Checked = true;
			}
			else if (oWS.StackingType == StackingTypes.OneWide && optOneWide.Enabled)
			{
				optOneWide.Checked = true;
			}
			else if (oWS.StackingType == StackingTypes.Custom && this.optCustom.Enabled)
			{
				this.optCustom.Checked = true;
			}
			else if (optMatch.Enabled)
			{
				optMatch.Checked = true;
			}
			else if (optOneWide.Enabled)
			{
				optOneWide.Checked = true;
			}
			else if (this.optCustom.Enabled)
			{
				this.optCustom.Checked = true;
			}

			this.chkCenterStack.Visible = oWS.AllowCenterStack;
			this.chkCenterStack.Checked = oWS.CenterStacked;

			this.oWS = oWS;

			if (appConfig.HideMullsOnStackingScreen == true)
			{
				this.grpHMull.Visible = false;

				// The form's height changes by the gap between the hidden group box and the Cancel
				// button; when the group box sits below the button the gap is negative and the
				// form gets shorter.
				int dif = (this.grpHMull.Top - this.btnCancel.Top);
				this.Height = this.Height + dif;
			}
			else
			{
				this.mullControlBHorz.Initialize(BSRDP.WindowGroup, NumericDisplayParameters, this.AppConfig);

				this.mullControlBHorz.SetupStyles(false);

				this.mullControlBHorz.NewlyStackedWS = oWS;
				this.mullControlBHorz.DisplayMull(oM);
			}

			// The user has choices when centre stacking is allowed, when more than one stacking
			// option is enabled, or, with mulls shown, when the mull control reports choices; the
			// mull control is asked only when it was initialized above.
			m_UserHasChoices = oWS.AllowCenterStack;
			if (m_UserHasChoices == false)
			{
				// Check if more than one option to determine if this form should be displayed
				int count = 0;
				if (this.optCustom.Enabled)
				{
					count++;
				}
				if (this.optMatch.Enabled)
				{
					count++;
				}
				if (optOneWide.Enabled)
				{
					count++;
				}

				m_UserHasChoices = count > 1;

				if (m_UserHasChoices == false && appConfig.HideMullsOnStackingScreen == false)
				{
					m_UserHasChoices = mullControlBHorz.UserHasChoices;
				}
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StackingRules));
            this.btnNext = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.chkCenterStack = new System.Windows.Forms.CheckBox();
            this.optMatch = new System.Windows.Forms.RadioButton();
            this.optOneWide = new System.Windows.Forms.RadioButton();
            this.optCustom = new System.Windows.Forms.RadioButton();
            this.groupBoxNumberWide = new System.Windows.Forms.GroupBox();
            this.mullControlBHorz = new MullControlB();
            this.grpHMull = new System.Windows.Forms.GroupBox();
            this.groupBoxNumberWide.SuspendLayout();
            this.grpHMull.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnNext
            // 
            resources.ApplyResources(this.btnNext, "btnNext");
            this.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnNext.Name = "btnNext";
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // chkCenterStack
            // 
            resources.ApplyResources(this.chkCenterStack, "chkCenterStack");
            this.chkCenterStack.Name = "chkCenterStack";
            this.chkCenterStack.UseVisualStyleBackColor = true;
            // 
            // optMatch
            // 
            resources.ApplyResources(this.optMatch, "optMatch");
            this.optMatch.Name = "optMatch";
            this.optMatch.TabStop = true;
            this.optMatch.UseVisualStyleBackColor = true;
            // 
            // optOneWide
            // 
            resources.ApplyResources(this.optOneWide, "optOneWide");
            this.optOneWide.Name = "optOneWide";
            this.optOneWide.TabStop = true;
            this.optOneWide.UseVisualStyleBackColor = true;
            // 
            // optCustom
            // 
            resources.ApplyResources(this.optCustom, "optCustom");
            this.optCustom.Name = "optCustom";
            this.optCustom.TabStop = true;
            this.optCustom.UseVisualStyleBackColor = true;
            // 
            // groupBoxNumberWide
            // 
            resources.ApplyResources(this.groupBoxNumberWide, "groupBoxNumberWide");
            this.groupBoxNumberWide.Controls.Add(this.optMatch);
            this.groupBoxNumberWide.Controls.Add(this.optCustom);
            this.groupBoxNumberWide.Controls.Add(this.optOneWide);
            this.groupBoxNumberWide.Name = "groupBoxNumberWide";
            this.groupBoxNumberWide.TabStop = false;

            // 
            // mullControlBHorz
            // 
            this.mullControlBHorz.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.mullControlBHorz, "mullControlBHorz");
            this.mullControlBHorz.IgnoreStackingLock = false;
            this.mullControlBHorz.Name = "mullControlBHorz";
            this.mullControlBHorz.NewlyStackedWS = null;
            // 
            // grpHMull
            // 
            resources.ApplyResources(this.grpHMull, "grpHMull");
            this.grpHMull.Controls.Add(this.mullControlBHorz);
            this.grpHMull.Name = "grpHMull";
            this.grpHMull.TabStop = false;
            // 
            // StackingRules
            // 
            this.AcceptButton = this.btnNext;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.grpHMull);
            this.Controls.Add(this.groupBoxNumberWide);
            this.Controls.Add(this.chkCenterStack);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnNext);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "StackingRules";
            this.ShowInTaskbar = false;

            this.groupBoxNumberWide.ResumeLayout(false);
            this.groupBoxNumberWide.PerformLayout();
            this.grpHMull.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion
		public WideType eWideType
		{
			get
			{
				// With optMatch checked, or with no option checked, the result is Inline.
				if (this.optOneWide.Checked)
				{
					return WideType.One_Wide;
				}
				else if (this.optCustom.Checked)
				{
					return WideType.Custom;
				}

				return WideType.Inline;
			}
		}

		private void btnNext_Click(object sender, System.EventArgs e)
		{
			// The centre-stack choice is written back only when the window set allows centre
			// stacking, which is also when the checkbox is visible.
			if (oWS.AllowCenterStack)
			{
				oWS.CenterStacked = this.chkCenterStack.Checked;
			}
		}

		public bool UserHasChoices()
		{
			return m_UserHasChoices;
		}
		public void DisallowCancel()
		{
			// Removes the control box, the Esc mapping and the Cancel button, and moves Next into
			// the Cancel button's place.
			this.ControlBox = false;
			this.CancelButton = null;
			this.btnCancel.Visible = false;
			this.btnNext.Left = this.btnCancel.Left;
			this.m_DisallowCancel = true;
		}
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// With cancelling disallowed, resetting DialogResult to None keeps the form open even
			// though the button's designer DialogResult is Cancel.
			if (this.m_DisallowCancel)
			{
				this.DialogResult = DialogResult.None;
				return;
			}
		}
		private void ResizeWindow()
		{
			System.Globalization.CultureInfo ci = System.Threading.Thread.CurrentThread.CurrentCulture;

			// Only fr-CA gets wider option buttons and a larger client area; other cultures keep
			// the resource layout.
			if (ci.Name == "fr-CA")
			{
				this.optMatch.Size = new System.Drawing.Size(216, 17);

				this.optOneWide.Location = new System.Drawing.Point(235, 19);
				this.optOneWide.Size = new System.Drawing.Size(80, 17);

				this.optCustom.Location = new System.Drawing.Point(319, 19);
				this.optCustom.Size = new System.Drawing.Size(139, 17);

				this.ClientSize = new System.Drawing.Size(496, 283);
			}
		}

		ParadigmPlusAppConfig AppConfig;
		private bool m_DisallowCancel = false;
		private Mull oM;
		private AWindowset oWS;
		private bool m_UserHasChoices;
		private System.Windows.Forms.CheckBox chkCenterStack;
		private RadioButton optMatch;
		private RadioButton optOneWide;
		private RadioButton optCustom;
		private GroupBox groupBoxNumberWide;
		private MullControlB mullControlBHorz;
		private GroupBox grpHMull;
		private System.ComponentModel.Container components;
        private Button btnNext;
        private Button btnCancel;
	}
}
