/*
 * Shows a modal dialog where the user picks target windows on a drawing of a window group and
 * chooses to copy or mirror the grilles of one source window onto them. The form then applies that
 * choice through the group's grille engine. Clicks on the drawing travel from the DrawControl's
 * SelectedImages event into the selected ID list, then through the business logic into the
 * selected windows, and from there into TargetWindows. The contents of TargetWindows decide
 * whether Mirror stays enabled. The Copy/Mirror radio buttons set which advanced checkboxes can be
 * edited; those checkboxes are read from CopyOptions on Load and written back on close, and the
 * static ShowCopyMirrorGrilleForm opens the form and, after OK, loops over the targets and builds
 * one combined error message.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.DEC.DECResources;

namespace WeltaRia.DEC
{
    /// <summary>
    /// Besides running the dialog, the form raises SourceWindowGroupChanged, SourceWindowChanged,
    /// TargetWindowsChanged and ActionChanged, so a holder of the instance can follow its state.
    /// </summary>
    public class GrilleCopyMirrorForm : Form
    {
        #region Controls Declarations =========================================

        private HelpProvider hpHelpProvider;

        /// <summary>
        /// The same list instance serves the whole life of the form. It is cleared and refilled
        /// from SelectedWindows on each selection change, and callers read it after ShowDialog
        /// returns.
        /// </summary>
        private readonly WindowList m_oTargetWindows = new WindowList();
        /// <summary>
        /// Filled from the four advanced checkboxes when the form closes, then passed to
        /// CopyGrilles for every target.
        /// </summary>
        private readonly CopyGrilleOptions m_oCopyOptions = new CopyGrilleOptions();
        /// <summary>
        /// Passed unchanged to MirrorGrilles; nothing in this form edits it.
        /// </summary>
        private readonly MirrorGrilleOptions m_oMirrorOptions = new MirrorGrilleOptions();

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/To_Copy_or_Mirror_a_Grill_from_one_unit_to_another.htm";

        /// <summary>
        /// Guids the drawing control reports for the current selection. The whole list is replaced
        /// on each SelectedImages event rather than updated item by item.
        /// </summary>
        private List<Guid> m_gSelectedIDs = new List<Guid>();
        /// <summary>
        /// Windows resolved from SelectedIDs by the business logic in OnSelectedIDsChanged.
        /// </summary>
        private WindowList m_oSelectedWindows = new WindowList();
        private AWindowGroup m_oSourceWindowGroup = null;
        private AWindow m_oSourceWindow = null;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel panel1;
        private DrawControl ctlDrawControl;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.RadioButton radMirror;
        private System.Windows.Forms.RadioButton radCopy;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.CheckBox chkShowAdvancedOptions;
        private System.Windows.Forms.Panel pnlAdvancedOptions;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.CheckBox chkCopyGrilleApp;
        private System.Windows.Forms.CheckBox chkCopyGrillePattern;
        private System.Windows.Forms.CheckBox chkCopyGrilleAppQA;
        private System.Windows.Forms.CheckBox chkCopyGrillePatternQA;
        private System.Windows.Forms.Panel panel4;

        #endregion

        #region Constructors ==================================================
        public GrilleCopyMirrorForm(AWindowGroup NewSourceWindowGroup, ParadigmPlusAppConfig AppConfig
            ,bool FromUXConfigurator , AWindow SourceWindow)
        {
            // Must run first, because every following line uses the controls it creates.
            InitializeComponent();

            // Applies the designer's initial state of the checkbox. This also runs
            // FilterAdvancedOptions, so the checkboxes match the default Copy action before the
            // form is shown.
            SetAdvancedOptionVisibility(this.chkShowAdvancedOptions.Checked);
            #region Help provider
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this,
                System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            #endregion

            //setup the color for the highlighted object
            ctlDrawControl.HotColor = AppConfig.DrawingHighlightColor;
            ctlDrawControl.FallbackBackgroundColor = AppConfig.DrawingBackgroundColor;
            ctlDrawControl.WindowFillOption = AppConfig.DrawingWindowFillOption;
            ctlDrawControl.WindowFillInnerColor = AppConfig.DrawingWindowFillInnerColor;
            ctlDrawControl.WindowFillOuterColor = AppConfig.DrawingWindowFillOuterColor;
            ctlDrawControl.WindowFillWithHotColor = AppConfig.DrawingWindowFillWithHotColor;
            ctlDrawControl.LineColorInsteadOfWhite = AppConfig.DrawingLineColorInsteadOfWhite;

            // Only stored here. UpdateDrawing applies this dimmed opacity to the drawing control
            // once at least one window is selected.
            this.m_oNotHotOpacity = AppConfig.DrawingUnhighlightOpacity;

            ctlDrawControl.SkipDuplicateCustomBackgroundSettings = FromUXConfigurator;

            // The group is assigned before the source window, so OnSourceWindowGroupChanged sets
            // up the drawing while SourceWindow is still null. Handlers of
            // SourceWindowGroupChanged raised here cannot rely on SourceWindow yet.
            SourceWindowGroup = NewSourceWindowGroup;
            this.SourceWindow = SourceWindow; 
        }

        #endregion

        #region Properties ====================================================

        /// <summary>
        /// Gets the source window group from which grilles are copy or mirror to selected target windows (ReadWrite)
        /// </summary>
        public AWindowGroup SourceWindowGroup
        {
            get
            {
                return this.m_oSourceWindowGroup;
            }
            set
            {
                // Assigning the current group again does nothing, so the drawing is not rebuilt.
                // To refresh after changing the same group object, a derived class has to call
                // OnSourceWindowGroupChanged directly.
                if(this.m_oSourceWindowGroup != value)
                {
                    this.m_oSourceWindowGroup = value;
                    OnSourceWindowGroupChanged();
                }
            }
        }

        /// <summary>
        /// Gets the window involved
        /// </summary>
        private AWindow SourceWindow
        {
            get
            {
                return this.m_oSourceWindow;
            }
            set
            {
                // Same guard as SourceWindowGroup: only a different value raises
                // SourceWindowChanged.
                if (this.m_oSourceWindow != value)
                {
                    this.m_oSourceWindow = value;
                    OnSourceWindowChanged();
                }
            }
        }

        /// <summary>
        /// Gets the list of target windows (ReadOnly)
        /// </summary>
        public WindowList TargetWindows
        {
            get { return this.m_oTargetWindows; }
        }

        /// <summary>
        /// Gets copy grille options
        /// </summary>
        public CopyGrilleOptions CopyOptions
        {
            get { return this.m_oCopyOptions; }
        }

        /// <summary>
        /// Gets mirror grille options
        /// </summary>
        public MirrorGrilleOptions MirrorOptions
        {
            get { return this.m_oMirrorOptions; }
        }

        /// <summary>
        /// Returns the live list, not a copy; UpdateSelectedIDs clears and refills it in place.
        /// </summary>
        protected List<Guid> SelectedIDs
        {
            get { return this.m_gSelectedIDs; }
        }

        protected WindowList SelectedWindows
        {
            get { return this.m_oSelectedWindows;  }
        }

        /// <summary>
        /// Gets selected action copy or mirror (ReadWrite)
        /// </summary>
        public GrilleCopyMirrorActions SelectedAction
        {
            // Reads the radio buttons on each call, so the value always follows the UI.
            // NotSpecified comes back only when neither button is checked.
            get
            {
                if(this.radCopy.Checked == true)
                {
                    return GrilleCopyMirrorActions.Copy;
                }
                if(this.radMirror.Checked == true)
                {
                    return GrilleCopyMirrorActions.Mirror;
                }
                return GrilleCopyMirrorActions.NotSpecified;
            }
            set
            {
                // NotSpecified matches no case and leaves the buttons as they are. Checking one
                // radio button unchecks the other, because both sit in panel2, and both
                // CheckedChanged handlers then run.
                switch(value)
                {
                    case GrilleCopyMirrorActions.Copy:
                        this.radCopy.Checked = true;
                        break;
                    case GrilleCopyMirrorActions.Mirror:
                        this.radMirror.Checked = true;
                        break;
                }
            }
        }

        #endregion

        #region Methods and Functions =========================================
        /// <summary>
        /// Gets alignment type between source window and specified target window
        /// for Copy or Mirror the grilles
        /// </summary>
        /// <param ID="TargetWindow"></param>
        /// <returns></returns>
        public MirroringAlignmentTypes GetWindowAlignmentType(AWindow TargetWindow)
        {
            // Both helpers compare the target with SourceWindow. ShowCopyMirrorGrilleForm asks for
            // the mirror direction of each target when mirroring.
            return BusinessLogicGrilleCopyMirrorForm.GetWindowAlignmentType(TargetWindow, this.SourceWindow);
        }
        public MirrorGrilleDirections GetWindowMirrorDirection(AWindow TargetWindow)
        {
            return BusinessLogicGrilleCopyMirrorForm.GetWindowMirrorDirection(TargetWindow, this.SourceWindow);
        }

        /// <summary>
        /// Errors receives the messages the business logic adds; btnOK_Click shows them when this
        /// returns false.
        /// </summary>
        private bool ValidateTargetWindows(IList<string> Errors)
        {
            return BusinessLogicGrilleCopyMirrorForm.ValidateTargetWindows(Errors, this.TargetWindows, this.SourceWindow);
        }

        private void UpdateSelectedIDs(IList<Guid> SourceIDs)
        {
            // Cleared before AddRange so the list always equals the latest selection and never
            // keeps IDs from an earlier one.
            this.SelectedIDs.Clear();
            this.SelectedIDs.AddRange(SourceIDs);

            OnSelectedIDsChanged();
        }

        /// <summary>
        /// Dimmed opacity for items that are not highlighted. It stays 255 until the constructor
        /// loads it from the configuration.
        /// </summary>
        private byte m_oNotHotOpacity = 255;
        private void UpdateDrawing()
        {
            // Example: with a configured opacity of 100, selecting two windows sets NotHotOpacity
            // to 100. Clearing the selection returns it to 255, fully opaque, so nothing is dimmed
            // while nothing is picked.
            this.ctlDrawControl.NotHotOpacity = this.SelectedWindows.Count > 0 ? m_oNotHotOpacity : (byte)255;
        }


        /// <summary>
        /// Showing or hiding the panel runs FilterAdvancedOptions again, so the checkboxes' enabled
        /// and checked states match the current action.
        /// </summary>
        private void SetAdvancedOptionVisibility(bool Visible)
        {
            this.pnlAdvancedOptions.Visible = Visible;
            FilterAdvancedOptions();
        }

        private void LoadAdvancedOptions()
        {
            // Only Copy loads stored values; under Mirror or NotSpecified the checkboxes keep
            // their state. At Load the action is the designer default Copy, unless a caller set
            // SelectedAction to Mirror first.
            GrilleCopyMirrorActions oSelectedAction = this.SelectedAction;
            switch (oSelectedAction)
            {
                case GrilleCopyMirrorActions.Copy:
                    this.chkCopyGrilleApp.Checked = this.CopyOptions.CopyGrilleApp;
                    this.chkCopyGrillePattern.Checked = this.CopyOptions.CopyGrillePattern;
                    this.chkCopyGrilleAppQA.Checked = this.CopyOptions.CopyGrilleAppQnA;
                    this.chkCopyGrillePatternQA.Checked = this.CopyOptions.CopyGrillePatternQnA;
                    break;
            }
        }

        private void SaveAdvancedOptions()
        {
            // Writes the checkbox states whatever the action. Because FilterAdvancedOptions checks
            // all four under Mirror, closing in Mirror mode stores all four as true in
            // CopyOptions.
            this.CopyOptions.CopyGrilleApp = this.chkCopyGrilleApp.Checked;
            this.CopyOptions.CopyGrillePattern = this.chkCopyGrillePattern.Checked;
            this.CopyOptions.CopyGrilleAppQnA = this.chkCopyGrilleAppQA.Checked;
            this.CopyOptions.CopyGrillePatternQnA = this.chkCopyGrillePatternQA.Checked;
        }

        private void FilterAdvancedOptions()
        {
            GrilleCopyMirrorActions oSelectedAction = this.SelectedAction;
            // NotSpecified matches no case and leaves the checkboxes untouched.
            switch (oSelectedAction)
            {
                case GrilleCopyMirrorActions.Copy:
                    this.chkCopyGrilleApp.Enabled = true;
                    this.chkCopyGrillePattern.Enabled = true;
                    this.chkCopyGrilleAppQA.Enabled = true;
                    this.chkCopyGrillePatternQA.Enabled = true;
                    break;
                case GrilleCopyMirrorActions.Mirror:
                    // Under Mirror the four boxes are locked and forced on. Switching back to Copy
                    // enables them again but leaves them checked.
                    this.chkCopyGrilleApp.Enabled = false;
                    this.chkCopyGrillePattern.Enabled = false;
                    this.chkCopyGrilleAppQA.Enabled = false;
                    this.chkCopyGrillePatternQA.Enabled = false;

                    this.chkCopyGrilleApp.Checked = true;
                    this.chkCopyGrillePattern.Checked = true;
                    this.chkCopyGrilleAppQA.Checked = true;
                    this.chkCopyGrillePatternQA.Checked = true;
                    break;
            }
        }


        #region Events Handlers ===============================================
        
        public event EventHandler SourceWindowGroupChanged;
        /// <summary>
        /// Gets called when the window group is assigned
        /// the first time, or the window group is updated
        /// in the caller and then let the form know
        /// </summary>
        protected virtual void OnSourceWindowGroupChanged()
        {
            // The drawing is rebuilt from the group and redrawn before listeners are told about
            // the change.
            this.ctlDrawControl.Initialize(this.SourceWindowGroup);
            this.ctlDrawControl.Update();

            if(this.SourceWindowGroupChanged != null)
            {
                this.SourceWindowGroupChanged(this, new EventArgs());
            }
        }

        public event EventHandler SourceWindowChanged;
        /// <summary>
        /// Gets called when assigning source window 
        /// </summary>
        protected virtual void OnSourceWindowChanged()
        {
            if (this.SourceWindowChanged != null)
            {
                this.SourceWindowChanged(this, new EventArgs());
            }
        }

        public event EventHandler TargetWindowsChanged;
        /// <summary>
        /// Gets called when the target windows' list has been changed
        /// </summary>
        protected virtual void OnTargetWindowsChanged()
        {
            // With no targets, the Mirror button keeps its current enabled state.
            if (this.TargetWindows.Count > 0)
            {
                if (BusinessLogicGrilleCopyMirrorForm.OnTargetWindowsChanges(this.TargetWindows, this.SourceWindow))
                {
                    this.radMirror.Enabled = true;
                }
                else
                {
                    // When the business logic rejects mirroring for these targets, Mirror is
                    // disabled and Copy is checked. That fires radCopy_CheckedChanged, which
                    // filters the advanced options again.
                    this.radMirror.Enabled = false;
                    this.radCopy.Checked = true;
                }
            }

            if (this.TargetWindowsChanged != null)
            {
                this.TargetWindowsChanged(this, new EventArgs());
            }
        }
         
        protected virtual void OnSelectedIDsChanged()
        {
            // Without a group there is nothing to resolve the IDs against, so SelectedWindows,
            // TargetWindows and the drawing opacity stay as they were.
            if(this.SourceWindowGroup != null)
            {
                // The business logic receives SelectedWindows, the group and the IDs; whatever it
                // leaves in SelectedWindows becomes the new target list.
                BusinessLogicGrilleCopyMirrorForm.OnSelectedIDsChanges(this.SelectedWindows, this.SourceWindowGroup, this.SelectedIDs);
                OnSelectedWindowsChanged();
            }
        }
        protected virtual void OnSelectedWindowsChanged()
        {
            UpdateDrawing();

            // TargetWindows is replaced as a whole, so the targets are always exactly the current
            // selection and never pile up across clicks.
            this.TargetWindows.Clear();
            this.TargetWindows.AddRange(this.SelectedWindows);

            OnTargetWindowsChanged();
        }

        public event EventHandler ActionChanged;
        protected virtual void OnActionChanged()
        {
            // Both radio buttons' CheckedChanged handlers lead here, so one switch between Copy
            // and Mirror can run this once per button.
            FilterAdvancedOptions();

            if(this.ActionChanged != null)
            {
                this.ActionChanged(this, new EventArgs());
            }
        }

        protected virtual void OnShowAdvancedOptionsChanged()
        {
            SetAdvancedOptionVisibility(this.chkShowAdvancedOptions.Checked);
        }

        /// <summary>
        /// Does nothing in this class. The four checkbox handlers call it so a derived form can
        /// react to edits.
        /// </summary>
        protected virtual void OnAdvancedOptionModified()
        {
        }

        protected virtual void OnNotHotOpacityChanged()
        {
            UpdateDrawing();
        }

        #endregion
        #endregion

        #region Controls Manipulation =========================================

        private void GrilleCopyMirrorForm_Load(object sender, EventArgs e)
        {
            // Runs after the constructor, so the stored CopyOptions replace whatever
            // FilterAdvancedOptions set there.
            LoadAdvancedOptions();
        }
        private void GrilleCopyMirrorForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Runs however the form closes, including Cancel and the title bar, so checkbox edits
            // reach CopyOptions even when the dialog is dismissed.
            SaveAdvancedOptions();
        }
        private void btnOK_Click(object sender, EventArgs e)
        {
            List<string> oErrors = new List<string>();
            // On failure the form stays open so the user can change the selection. The errors are
            // joined with CRLF after the heading text.
            if (ValidateTargetWindows(oErrors))
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            else
            {
                MessageBox.Show(Strings.CouldNotCopyMirrorTheGrilles + string.Join("\r\n", oErrors.ToArray()), Strings.GrilleCopyMirrorValidation, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // btnCancel also carries DialogResult.Cancel from the designer; setting it here and
            // closing gives the same result.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void ctlDrawControl_SelectedImages(List<Guid> IDS, Guid LatestSelection)
        {
            // Only the full ID list is used; LatestSelection plays no part.
            UpdateSelectedIDs(IDS);
        }

        private void chkShowAdvancedOptions_CheckedChanged(object sender, EventArgs e)
        {
            OnShowAdvancedOptionsChanged();
        }

        private void chkCopyGrilleApp_CheckedChanged(object sender, EventArgs e)
        {
            OnAdvancedOptionModified();
        }

        private void chkCopyGrillePattern_CheckedChanged(object sender, EventArgs e)
        {
            OnAdvancedOptionModified();
        }

        private void chkCopyGrilleAppQA_CheckedChanged(object sender, EventArgs e)
        {
            OnAdvancedOptionModified();
        }

        private void chkGrillePatternQA_CheckedChanged(object sender, EventArgs e)
        {
            OnAdvancedOptionModified();
        }

        private void radCopy_CheckedChanged(object sender, EventArgs e)
        {
            OnActionChanged();
        }

        private void radMirror_CheckedChanged(object sender, EventArgs e)
        {
            OnActionChanged();
        }
        #endregion =============================================================

        #region Static Functions ==============================================
        /// <summary>
        /// Show copy/mirror grille form, and after OK selected,
        /// does copy or mirror grille to target windows.
        /// </summary>
        /// <param ID="WindowGroup"></param>
        /// <param ID="AppConfig"></param>
        /// <param ID="SourceWindowID"></param>
        /// <param ID="ErrorMessage"></param>
        public static void ShowCopyMirrorGrilleForm(AWindowGroup WindowGroup, ParadigmPlusAppConfig AppConfig, Guid SourceWindowID, bool FromUXConfigurator, out string ErrorMessage)
        {
            // Stays null when there is no grille engine, when the dialog is cancelled, or when
            // every target can be and is copied or mirrored.
            ErrorMessage = null;

            // Without a grille engine the method returns at once, shows no dialog and leaves
            // ErrorMessage null.
            if (WindowGroup.GrilleEngine != null)
            {
                AWindow oSourceWindow = null;
                // Linear search by ID. If no window matches, oSourceWindow stays null and is still
                // handed to the form and the engine.
                foreach (AWindow oWindow in WindowGroup.GetAllWindows())
                {
                    if (oWindow.ID == SourceWindowID)
                    {
                        oSourceWindow = oWindow;
                        break;
                    }
                }

                GrilleCopyMirrorForm oCopyMirrorForm = new GrilleCopyMirrorForm(WindowGroup, AppConfig
                    ,FromUXConfigurator,oSourceWindow);
                // Any result other than OK, such as Cancel or closing the window, applies nothing.
                if (oCopyMirrorForm.ShowDialog() == DialogResult.OK)
                {
                    // One failed target marks the whole run as failed. The loop still continues,
                    // so every target is attempted and its errors are collected.
                    bool bSuccess = true;
                    var vErrors = new List<string>();
                    // NotSpecified matches neither case, so nothing runs and bSuccess stays true.
                    switch (oCopyMirrorForm.SelectedAction)
                    {
                        case GrilleCopyMirrorActions.Copy:
                            foreach (AWindow oTargetWindow in oCopyMirrorForm.TargetWindows)
                            {
                                // CanCopyGrilles is checked for each target; when it refuses, a
                                // generic message is added instead of calling CopyGrilles.
                                if (WindowGroup.GrilleEngine.CanCopyGrilles(oSourceWindow, oTargetWindow))
                                {
                                    if (!WindowGroup.GrilleEngine.CopyGrilles(oSourceWindow, oTargetWindow, oCopyMirrorForm.CopyOptions, vErrors))
                                    {
                                        bSuccess = false;
                                    }
                                }
                                else
                                {
                                    vErrors.Add(Strings.CannotCopyGrille);
                                    bSuccess = false;
                                }
                            }
                            break;
                        case GrilleCopyMirrorActions.Mirror:
                            foreach (AWindow oTargetWindow in oCopyMirrorForm.TargetWindows)
                            {
                                if (WindowGroup.GrilleEngine.CanMirrorGrilles(oSourceWindow, oTargetWindow))
                                {
                                    // The mirror direction is worked out per target against the
                                    // source window before each MirrorGrilles call.
                                    if (!WindowGroup.GrilleEngine.MirrorGrilles(oSourceWindow, oTargetWindow, oCopyMirrorForm.MirrorOptions, oCopyMirrorForm.GetWindowMirrorDirection(oTargetWindow), vErrors))
                                    {
                                        bSuccess = false;
                                    }
                                }
                                else
                                {
                                    vErrors.Add(Strings.CannotMirrorGrille);
                                    bSuccess = false;
                                }
                            }
                            break;
                    }

                    if (bSuccess == false)
                    {
                        // Example: with errors "A" and "B", ErrorMessage is the heading, a blank
                        // line, the details label, a newline, then "A", a newline and "B".
                        ErrorMessage = Strings.ErrorOccurredWhileAttemptingToCopyMirrorTheGrilles + Environment.NewLine + Environment.NewLine + Strings.ErrorCopyMirrorGrilleDetails + Environment.NewLine + string.Join(Environment.NewLine, vErrors.ToArray());
                    }
                }

            }
        }
        #endregion

        #region Windows Form Designer generated code =========================

        /// <summary>
        /// Disposes the designer's component container before the base form releases its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if ((components != null))
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: radCopy starts checked, and the drawing allows multi-selection with
        /// layers not selectable. AcceptButton and CancelButton map Enter to btnOK and Escape to
        /// btnCancel.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GrilleCopyMirrorForm));
            this.panel1 = new System.Windows.Forms.Panel();
            this.chkShowAdvancedOptions = new System.Windows.Forms.CheckBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.radMirror = new System.Windows.Forms.RadioButton();
            this.radCopy = new System.Windows.Forms.RadioButton();
            this.label1 = new System.Windows.Forms.Label();
            this.panel3 = new System.Windows.Forms.Panel();
            this.btnOK = new System.Windows.Forms.Button();
            this.panel4 = new System.Windows.Forms.Panel();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlAdvancedOptions = new System.Windows.Forms.Panel();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.chkCopyGrilleApp = new System.Windows.Forms.CheckBox();
            this.chkCopyGrillePattern = new System.Windows.Forms.CheckBox();
            this.chkCopyGrilleAppQA = new System.Windows.Forms.CheckBox();
            this.chkCopyGrillePatternQA = new System.Windows.Forms.CheckBox();
            this.ctlDrawControl = new WeltaRia.DEC.DrawControl();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.pnlAdvancedOptions.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.chkShowAdvancedOptions);
            this.panel1.Controls.Add(this.panel2);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // chkShowAdvancedOptions
            // 
            resources.ApplyResources(this.chkShowAdvancedOptions, "chkShowAdvancedOptions");
            this.chkShowAdvancedOptions.Name = "chkShowAdvancedOptions";
            this.chkShowAdvancedOptions.UseVisualStyleBackColor = true;
            this.chkShowAdvancedOptions.CheckedChanged += new System.EventHandler(this.chkShowAdvancedOptions_CheckedChanged);
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.radMirror);
            this.panel2.Controls.Add(this.radCopy);
            this.panel2.Controls.Add(this.label1);
            this.panel2.Name = "panel2";
            // 
            // radMirror
            // 
            resources.ApplyResources(this.radMirror, "radMirror");
            this.radMirror.Name = "radMirror";
            this.radMirror.UseVisualStyleBackColor = true;
            this.radMirror.CheckedChanged += new System.EventHandler(this.radMirror_CheckedChanged);
            // 
            // radCopy
            // 
            resources.ApplyResources(this.radCopy, "radCopy");
            this.radCopy.Checked = true;
            this.radCopy.Name = "radCopy";
            this.radCopy.TabStop = true;
            this.radCopy.UseVisualStyleBackColor = true;
            this.radCopy.CheckedChanged += new System.EventHandler(this.radCopy_CheckedChanged);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // panel3
            // 
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Controls.Add(this.btnOK);
            this.panel3.Controls.Add(this.panel4);
            this.panel3.Controls.Add(this.btnCancel);
            this.panel3.Name = "panel3";
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // panel4
            // 
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // pnlAdvancedOptions
            // 
            this.pnlAdvancedOptions.Controls.Add(this.groupBox1);
            resources.ApplyResources(this.pnlAdvancedOptions, "pnlAdvancedOptions");
            this.pnlAdvancedOptions.Name = "pnlAdvancedOptions";
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.flowLayoutPanel1);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.chkCopyGrilleApp);
            this.flowLayoutPanel1.Controls.Add(this.chkCopyGrillePattern);
            this.flowLayoutPanel1.Controls.Add(this.chkCopyGrilleAppQA);
            this.flowLayoutPanel1.Controls.Add(this.chkCopyGrillePatternQA);
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // chkCopyGrilleApp
            // 
            resources.ApplyResources(this.chkCopyGrilleApp, "chkCopyGrilleApp");
            this.chkCopyGrilleApp.Name = "chkCopyGrilleApp";
            this.chkCopyGrilleApp.UseVisualStyleBackColor = true;
            this.chkCopyGrilleApp.CheckedChanged += new System.EventHandler(this.chkCopyGrilleApp_CheckedChanged);
            // 
            // chkCopyGrillePattern
            // 
            resources.ApplyResources(this.chkCopyGrillePattern, "chkCopyGrillePattern");
            this.chkCopyGrillePattern.Name = "chkCopyGrillePattern";
            this.chkCopyGrillePattern.UseVisualStyleBackColor = true;
            this.chkCopyGrillePattern.CheckedChanged += new System.EventHandler(this.chkCopyGrillePattern_CheckedChanged);
            // 
            // chkCopyGrilleAppQA
            // 
            resources.ApplyResources(this.chkCopyGrilleAppQA, "chkCopyGrilleAppQA");
            this.chkCopyGrilleAppQA.Name = "chkCopyGrilleAppQA";
            this.chkCopyGrilleAppQA.UseVisualStyleBackColor = true;
            this.chkCopyGrilleAppQA.CheckedChanged += new System.EventHandler(this.chkCopyGrilleAppQA_CheckedChanged);
            // 
            // chkCopyGrillePatternQA
            // 
            resources.ApplyResources(this.chkCopyGrillePatternQA, "chkCopyGrillePatternQA");
            this.chkCopyGrillePatternQA.Name = "chkCopyGrillePatternQA";
            this.chkCopyGrillePatternQA.UseVisualStyleBackColor = true;
            this.chkCopyGrillePatternQA.CheckedChanged += new System.EventHandler(this.chkGrillePatternQA_CheckedChanged);
            // 
            // ctlDrawControl
            // 
            resources.ApplyResources(this.ctlDrawControl, "ctlDrawControl");
            this.ctlDrawControl.BackColor = System.Drawing.SystemColors.Control;
            this.ctlDrawControl.HotLayerSelectable = false;
            this.ctlDrawControl.LayerSelectable = false;
            this.ctlDrawControl.MultiSelect = true;
            this.ctlDrawControl.Name = "ctlDrawControl";
            this.ctlDrawControl.NotHotOpacity = ((byte)(255));
            this.ctlDrawControl.ShowTabsIfAvailable = false;
            this.ctlDrawControl.StandardlyDisplayDimensions = false;
            this.ctlDrawControl.UseStandardLogicForDisplayingDimensions = false;
            this.ctlDrawControl.SelectedImages += new WeltaRia.DEC.DrawControl.OnSelectedImagesHandler(this.ctlDrawControl_SelectedImages);
            // 
            // GrilleCopyMirrorForm
            // 
            this.AcceptButton = this.btnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.ctlDrawControl);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.pnlAdvancedOptions);
            this.Controls.Add(this.panel3);
            this.Name = "GrilleCopyMirrorForm";
            this.ShowInTaskbar = false;
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.GrilleCopyMirrorForm_FormClosed);
            this.Load += new System.EventHandler(this.GrilleCopyMirrorForm_Load);
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            this.panel3.ResumeLayout(false);
            this.panel3.PerformLayout();
            this.pnlAdvancedOptions.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.flowLayoutPanel1.ResumeLayout(false);
            this.flowLayoutPanel1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
