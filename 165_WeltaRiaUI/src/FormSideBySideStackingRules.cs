/*
 * Runs a dialog where the user picks how a newly stacked window set is aligned side by side:
 * number wide, custom, or centre stacked, plus any new horizontal or vertical mullions. The
 * constructor sets the option states from the BeforeStackingRulesDisplayedParameters and
 * BusinessLogicStacking rules. It splits the new mullions into two lists for the two mull controls
 * and restores the saved window size and state. On Next, the chosen stacking type and centre flag
 * are checked against the selected sites and written to NewWindowSet. The form's size and
 * maximized state are saved back to ApplicationPrefs when the user closes it.
 */
using System;
using System.Drawing;
using System.Threading;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.UI
{
	public class FormSideBySideStackingRules : Form
	{
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/Side_By_Side_Stacking_Rules_Form.htm";
        private MullList m_lHMulls;
        private MullList m_lVMulls;
        /// <summary>
        /// Holds the caller's parameters; btnNext_Click writes the result into its NewWindowSet, so
        /// the caller reads the outcome from this same object.
        /// </summary>
        private BeforeStackingRulesDisplayedParameters m_BSRDP;
        private ConfiguratorAppObject m_oConfigApp;

        private System.Windows.Forms.GroupBox grpNumWideOption;
        private System.Windows.Forms.RadioButton optMatch;
        private System.Windows.Forms.RadioButton optCustom;
        private System.Windows.Forms.RadioButton optOneWide;
        private System.Windows.Forms.CheckBox chkCenterStack;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnNext;
        private System.Windows.Forms.RadioButton optEnterNumWide;
        private System.Windows.Forms.GroupBox grpHMull;
        private MullControlB mullControlBHorz;
        private System.Windows.Forms.GroupBox grpVMull;
        private MullControlB mullControlBVert;
        private CustomControl customControl1;
        private ApplicationPrefs m_oAppPrefs;
        /// <summary>
        /// Designer size captured before a saved maximized size replaces it; the Load handler puts
        /// it back.
        /// </summary>
        private Size m_oDefaultSize;
        private bool m_bInitiallyMaximized;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Construtor for the class
        /// </summary>
        public FormSideBySideStackingRules(BeforeStackingRulesDisplayedParameters BSRDP, ParadigmPlusAppConfig appConfig, NumericDisplayParameters NumericDisplayParameters, ConfiguratorAppObject oConfigApp)
        {
            
            InitializeComponent();
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Runs right after InitializeComponent so it overrides the resource-applied option
            // positions for the current culture.
            ResizeRadioButton();

            m_BSRDP = BSRDP;
            m_lHMulls = new MullList(BSRDP.NewMulls.Count);
            m_lVMulls = new MullList(BSRDP.NewMulls.Count);
            m_oConfigApp = oConfigApp;

            //initialize the three options
            this.optCustom.Enabled = BusinessLogicStacking.AllowCustomAlignment(m_BSRDP);
            if (BSRDP.CopiedWindowset == null)
            {
                //we may or may not have to enter the number wide mullions, so set that up
                //controls
                customControl1.Initialize(BSRDP.NewWindowSet, true, null, true, m_oConfigApp, null);
                // Custom starts checked only when it is allowed and the incoming stacking type is
                // already Custom; in every other case the number-wide option is selected instead.
                optCustom.Checked = optCustom.Enabled && BSRDP.StackingType == StackingTypes.Custom;
                optEnterNumWide.Checked = !optCustom.Checked;
                //call to refresh visible mullions in customcontrol
                OnLocationOptChanged();
                customControl1.Update();
            }
            else
            {
                //we are side-by-side stacking a copy, and we always set the num-to-stack and
                //custom alignments
                //so disable the number-wide option
                this.optEnterNumWide.Enabled = false;
            }
            // AllowCenterStacked decides whether the box can be used at all; the saved
            // CenterStacked value is kept only when it is enabled.
            this.chkCenterStack.Enabled = BusinessLogicStacking.AllowCenterStacked(m_BSRDP);
            this.chkCenterStack.Checked = this.chkCenterStack.Enabled && m_BSRDP.CenterStacked;

            //do we have any horz or vert mullions to ask about?
            if (appConfig.HideMullsOnStackingScreen)
            {
                this.grpHMull.Visible = false;
                this.grpVMull.Visible = false;
                // Distance from the option group's bottom to the vertical group's bottom; if
                // grpVMull.Bottom is 400 and grpNumWideOption.Bottom is 150, the form gets 250
                // pixels shorter, removing the space left by the two hidden groups.
                int iShift = grpVMull.Bottom - grpNumWideOption.Bottom;
                this.Height -= iShift;
            }
            else
            {
                //sort out horz and vert mullions into separate lists
                foreach (Mull m in BSRDP.NewMulls)
                {
                    // Mulls of any other orientation fall to default and are shown in neither
                    // control.
                    switch (m.MullOrientation)
                    {
                        case MullOrientations.Vertical:
                            //needs a vert mull
                            this.m_lVMulls.Add(m);
                            break;
                        case MullOrientations.Horizontal:
                            //horz
                            this.m_lHMulls.Add(m);
                            break;
                        default:
                            break;
                    }
                }
                // A mull control is initialized only when its list has entries, so an empty group
                // keeps its designer defaults.
                if (m_lHMulls.Count != 0)
                {
                    //initialize mull controls
                    this.mullControlBHorz.Initialize(BSRDP.WindowGroup, NumericDisplayParameters, appConfig);
                    this.mullControlBHorz.SetupStyles(false);
                    this.mullControlBHorz.NewlyStackedWS = BSRDP.NewWindowSet;
                    this.mullControlBHorz.DisplayMulls(m_lHMulls);
                    //shift vertical mulls up
                    if (m_lVMulls.Count == 0)
                    {
                        //give grpHMull the binding attributes of grpVMull instead
                        grpHMull.Anchor = grpVMull.Anchor;
                        grpVMull.Anchor = AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                    }
                }
                if (m_lVMulls.Count != 0)
                {
                    //initialize mull controls
                    this.mullControlBVert.Initialize(BSRDP.WindowGroup, NumericDisplayParameters, appConfig);
                    this.mullControlBVert.SetupStyles(false);
                    this.mullControlBVert.NewlyStackedWS = BSRDP.NewWindowSet;
                    // Set only on the vertical control; the designer leaves both controls at
                    // false.
                    this.mullControlBVert.IgnoreStackingLock = true;
                    this.mullControlBVert.DisplayMulls(m_lVMulls);
                }

            }
            // Preferences are loaded for this assembly's file location, and the same object is
            // saved in FormClosing.
            m_oAppPrefs = new ApplicationPrefs(typeof(FormSideBySideStackingRules).Assembly.Location);
            m_oAppPrefs.Load();

            if (m_oAppPrefs.HasSideBySideStackingRulesFormSettings)
            {
                m_bInitiallyMaximized = m_oAppPrefs.SideBySideStackingRulesFormMaximized;
                this.WindowState = m_bInitiallyMaximized ? FormWindowState.Maximized : FormWindowState.Normal;
                m_oDefaultSize = this.Size;
                // A maximized form is sized to the full primary screen; otherwise the last saved
                // size is used.
                this.Size = m_bInitiallyMaximized ? Screen.PrimaryScreen.Bounds.Size : m_oAppPrefs.SideBySideStackingRulesFormSize;
                
            }
        }

        private void OnLocationOptChanged()
        {
            customControl1.Visible = optEnterNumWide.Checked;
        }

        private void optEnterNumWide_CheckedChanged(object sender, System.EventArgs e)
        {
            this.OnLocationOptChanged();
        }

        private void btnNext_Click(object sender, System.EventArgs e)
        {
            // Centre stacking needs both the parameters' AllowCenterStack flag and the checkbox to
            // be true.
            bool bCenterCheck = m_BSRDP.AllowCenterStack && this.chkCenterStack.Checked;
            StackingTypes st = StackingTypes.OneWide;

            // The stacking type comes from the business rules and the Custom option; the OneWide
            // value set above is always replaced here.
            st = BusinessLogicStacking.DetermineSideBySideStackingType(m_BSRDP, this.optCustom.Checked);

            //validate any custom alignment
            if (st == StackingTypes.Custom && !ValidateCustomAlignment(true))
            {
                // btnNext's DialogResult is OK from the designer; resetting it to None keeps the
                // dialog open after a failed check.
                this.DialogResult = DialogResult.None;
                return;
            }

            //validate the center stacking
            if (bCenterCheck && !ValidateCenterStacked(true))
            {
                this.DialogResult = DialogResult.None;
                return;
            }

            //Set the NewWindowSet
            m_BSRDP.NewWindowSet.CenterStacked = bCenterCheck;
            m_BSRDP.NewWindowSet.StackingType = st;
        }

        private bool ValidateCenterStacked(bool ShowMessages)
        {
            // A null message means the selected sites allow centre stacking; any other string is
            // the reason it is refused.
            string strMessage = BusinessLogicStacking.AllowCenterStackedForSelectedSites(m_BSRDP);
            if (strMessage == null)
            {
                return true;
            }
            else
            {
                if (ShowMessages)
                {
                    MessageBox.Show(this, strMessage, this.Text, MessageBoxButtons.OK);
                }
                return false;
            }

        }

        private bool ValidateCustomAlignment(bool ShowMessages)
        {
            // Same rule as ValidateCenterStacked: null allows it, and a string gives the refusal
            // shown to the user.
            string strMessage = BusinessLogicStacking.AllowCustomAlignmentForSelectedSites(m_BSRDP);
            if (strMessage == null)
            {
                return true;
            }
            else
            {
                if (ShowMessages)
                {
                    MessageBox.Show(this, strMessage, this.Text, MessageBoxButtons.OK);
                }
                return false;
            }
        }

        private void FormSideBySideStackingRules_Load(object sender, EventArgs e)
        {
            if (m_bInitiallyMaximized)
            {
                // Puts back the designer size captured in the constructor, so the form does not
                // keep the full-screen size it was given while starting maximized.
                this.Size = m_oDefaultSize;
            }
        }

        private void FormSideBySideStackingRules_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only user closes and closes with no stated reason save preferences; closes for other
            // reasons, such as Windows shutting down, leave the saved settings as they were.
            if (e.CloseReason == CloseReason.None || e.CloseReason == CloseReason.UserClosing)
            {
                m_oAppPrefs.HasSideBySideStackingRulesFormSettings = true;
                // The maximized flag and the current Size are saved together, and the constructor
                // reads both on the next open.
                m_oAppPrefs.SideBySideStackingRulesFormMaximized = this.WindowState == FormWindowState.Maximized;
                m_oAppPrefs.SideBySideStackingRulesFormSize = this.Size;
                m_oAppPrefs.Save();
            }
        }

        private void ResizeRadioButton()
        {
            // The move applies only when the thread culture is exactly fr-CA; every other culture
            // keeps the resource layout.
            if (Thread.CurrentThread.CurrentCulture.Name == "fr-CA")
            {
                this.optOneWide.Location = new System.Drawing.Point(178, 19);
                this.optCustom.Location = new System.Drawing.Point(178, 19);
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSideBySideStackingRules));
            this.grpNumWideOption = new System.Windows.Forms.GroupBox();
            this.customControl1 = new WeltaRia.UI.CustomControl();
            this.optEnterNumWide = new System.Windows.Forms.RadioButton();
            this.optMatch = new System.Windows.Forms.RadioButton();
            this.optCustom = new System.Windows.Forms.RadioButton();
            this.optOneWide = new System.Windows.Forms.RadioButton();
            this.chkCenterStack = new System.Windows.Forms.CheckBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnNext = new System.Windows.Forms.Button();
            this.grpHMull = new System.Windows.Forms.GroupBox();
            this.mullControlBHorz = new WeltaRia.UI.MullControlB();
            this.grpVMull = new System.Windows.Forms.GroupBox();
            this.mullControlBVert = new WeltaRia.UI.MullControlB();
            this.grpNumWideOption.SuspendLayout();
            this.grpHMull.SuspendLayout();
            this.grpVMull.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpNumWideOption
            // 
            resources.ApplyResources(this.grpNumWideOption, "grpNumWideOption");
            this.grpNumWideOption.Controls.Add(this.customControl1);
            this.grpNumWideOption.Controls.Add(this.optEnterNumWide);
            this.grpNumWideOption.Controls.Add(this.optMatch);
            this.grpNumWideOption.Controls.Add(this.optCustom);
            this.grpNumWideOption.Controls.Add(this.optOneWide);
            this.grpNumWideOption.Name = "grpNumWideOption";
            this.grpNumWideOption.TabStop = false;
            // 
            // customControl1
            // 
            resources.ApplyResources(this.customControl1, "customControl1");
            this.customControl1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.customControl1.Name = "customControl1";
            // 
            // optEnterNumWide
            // 
            resources.ApplyResources(this.optEnterNumWide, "optEnterNumWide");
            this.optEnterNumWide.Name = "optEnterNumWide";
            this.optEnterNumWide.TabStop = true;
            this.optEnterNumWide.UseVisualStyleBackColor = true;
            this.optEnterNumWide.CheckedChanged += new System.EventHandler(this.optEnterNumWide_CheckedChanged);
            // 
            // optMatch
            // 
            resources.ApplyResources(this.optMatch, "optMatch");
            this.optMatch.Name = "optMatch";
            this.optMatch.TabStop = true;
            this.optMatch.UseVisualStyleBackColor = true;
            // 
            // optCustom
            // 
            resources.ApplyResources(this.optCustom, "optCustom");
            this.optCustom.Name = "optCustom";
            this.optCustom.TabStop = true;
            this.optCustom.UseVisualStyleBackColor = true;
            // 
            // optOneWide
            // 
            resources.ApplyResources(this.optOneWide, "optOneWide");
            this.optOneWide.Name = "optOneWide";
            this.optOneWide.TabStop = true;
            this.optOneWide.UseVisualStyleBackColor = true;
            // 
            // chkCenterStack
            // 
            resources.ApplyResources(this.chkCenterStack, "chkCenterStack");
            this.chkCenterStack.Name = "chkCenterStack";
            this.chkCenterStack.UseVisualStyleBackColor = true;
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // btnNext
            // 
            resources.ApplyResources(this.btnNext, "btnNext");
            this.btnNext.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnNext.Name = "btnNext";
            this.btnNext.Click += new System.EventHandler(this.btnNext_Click);
            // 
            // grpHMull
            // 
            resources.ApplyResources(this.grpHMull, "grpHMull");
            this.grpHMull.Controls.Add(this.mullControlBHorz);
            this.grpHMull.Name = "grpHMull";
            this.grpHMull.TabStop = false;
            // 
            // mullControlBHorz
            // 
            this.mullControlBHorz.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.mullControlBHorz, "mullControlBHorz");
            this.mullControlBHorz.IgnoreStackingLock = false;
            this.mullControlBHorz.Name = "mullControlBHorz";
            this.mullControlBHorz.NewlyStackedWS = null;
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
            this.mullControlBVert.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.mullControlBVert, "mullControlBVert");
            this.mullControlBVert.IgnoreStackingLock = false;
            this.mullControlBVert.Name = "mullControlBVert";
            this.mullControlBVert.NewlyStackedWS = null;
            // 
            // FormSideBySideStackingRules
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpVMull);
            this.Controls.Add(this.grpHMull);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnNext);
            this.Controls.Add(this.grpNumWideOption);
            this.Controls.Add(this.chkCenterStack);
            this.MinimizeBox = false;
            this.Name = "FormSideBySideStackingRules";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormSideBySideStackingRules_FormClosing);
            this.Load += new System.EventHandler(this.FormSideBySideStackingRules_Load);
            this.grpNumWideOption.ResumeLayout(false);
            this.grpNumWideOption.PerformLayout();
            this.grpHMull.ResumeLayout(false);
            this.grpVMull.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
		#endregion

    }
}
