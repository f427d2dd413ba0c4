/*
 * Shows a window group for editing and reports how the dialog ended through IDecInterface. Change
 * events from the windowset control and the window control all lead to UpdateTheWorld.
 * UpdateTheWorld recalculates the group, then redraws both drawings, the limitation list and both
 * question controls. Tab changes and clicks in the drawing keep the same window item active across
 * the controls. The caller reads DecDialogResult after the form closes, and reads
 * QuickCodeForSwitch and TypeForSwitch only when the result is SwitchConfigurator.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.Wrap;
using DorroTo.LimitationControl;

namespace WeltaRia.DEC
{
    /// <summary>
    /// The classic DEC form, the configurator's screen when the graphic one (UseGraphicDec) is not set: the group's
    /// windowset and mull tabs (WindowsetControl) above the unit, mull and wrapping questions (WindowControl), beside
    /// the unit drawing or the wrapping drawing and the group's limitations. Every change draws the group again.
    /// </summary>
    public class DECForm : Form, IDecInterface
    {
        /// <summary>
        /// The group is edited in place, and every child control is initialized with this same
        /// instance.
        /// </summary>
        private AWindowGroup m_oWG;
        /// <summary>
        /// Set only by the constructor. While it is true, UpdateTheWorld returns at once, including
        /// the call that ends the constructor.
        /// </summary>
        private bool m_bPreLoad;
        private Limitations m_oLimitation;
        /// <summary>
        /// The windowset tab last selected. It stays Guid.Empty until the windowset control raises
        /// TabChanged, and while it is empty the Parts button does nothing.
        /// </summary>
        private Guid m_gCurrentID = Guid.Empty;
        /// <summary>
        /// Starts as Cancel, so the Cancel button, Esc or closing the window all report Cancel
        /// without any handler setting it.
        /// </summary>
        private DecDialogResults m_eDecResult = DecDialogResults.Cancel;
        /// <summary>
        /// Filled in only by btnParts_Click, together with m_TypeForSwitch.
        /// </summary>
        private string m_sQuickCodeForSwitch;
        private ConfiguratorTypes m_TypeForSwitch;

        private WindowsetControl windowsetControl1;
        private WindowControl windowControl1;
        private DrawControl drawControl1;
        private WrapDrawControl wrapDrawControl1;
        private LimitationContainer limitationContainer;
        private Button btnAccept, btnAcceptNew, btnCancel, btnParts;

        public DECForm(AWindowGroup oWG, bool AddingStandard, NumericDisplayParameters NumericDisplayParameters, Icon AppIcon, bool Debug,
            bool AddingWindowsetStandard, clsUser User, SpecialOrderStatus Status, int PKVersion, bool ReadOnly, int TokenID, bool Edit,
            bool DisableAddDelete, ConfiguratorAppObject oConfigApp, bool PreLoad, ConfigurationSessionPerformanceInfo PerformanceInfo,
            Limitations oLimitation)
        {
            this.m_oWG = oWG;
            this.m_bPreLoad = PreLoad;
            this.m_oLimitation = oLimitation;
            // Must run first, because every line below uses controls that InitializeComponent
            // creates.
            this.InitializeComponent();
            this.Icon = AppIcon;
            // ReadOnly disables only the two accept buttons; Cancel and Parts stay usable.
            this.btnAccept.Enabled = !ReadOnly;
            this.btnAcceptNew.Enabled = !ReadOnly;

            this.windowsetControl1.Initialize(oWG, oWG.DataAccess, NumericDisplayParameters, oWG.ParadigmPlusAppConfig, false, false, oConfigApp);
            this.windowControl1.Initialize(oWG, oWG.DataAccess, NumericDisplayParameters, AppIcon, Debug, oWG.ParadigmPlusAppConfig, false, oConfigApp);
            this.drawControl1.Initialize(oWG);
            this.wrapDrawControl1.Initialize(oWG);

            // UpdateTheWorld takes no arguments, so it can be bound directly only to parameterless
            // events; the anonymous delegates below drop the arguments of the other events.
            this.windowsetControl1.PropertyChanged += new WindowsetControl.OnPropertyChangeHandler(this.UpdateTheWorld);
            this.windowsetControl1.MajorChanged += delegate(Guid gID) { this.UpdateTheWorld(); };
            this.windowsetControl1.TabChanged += new WindowsetControl.OnTabChangeHandler(this.windowsetControl1_TabChanged);
            // The WindowDimension and ResetGrilleTruncation flags are ignored here, so every
            // change gets the same full update.
            this.windowControl1.PropertyChanged += delegate(bool WindowDimension, bool ResetGrilleTruncation) { this.UpdateTheWorld(); };
            this.windowControl1.WrapPropertyChanged += new WindowControl.OnWrapPropertyChangeHandler(this.UpdateTheWorld);
            this.windowControl1.TabChanged += new WindowControl.OnTabChangeHandler(this.windowControl1_TabChanged);
            // Mull tab changes share the window tab handler, which highlights the item with that
            // ID in the unit drawing.
            this.windowControl1.MullTabChanged += new WindowControl.OnTabChangeHandler(this.windowControl1_TabChanged);
            // Setting Selected on the wrap drawing also redraws it, so a wrap tab change shows
            // that mull group at once.
            this.windowControl1.WrapTabChanged += delegate(int ix) { this.wrapDrawControl1.Selected = ix; };
            this.windowControl1.ShowDrawControl += delegate { this.ShowDrawing(false); };
            this.windowControl1.ShowWrapDrawControl += delegate { this.ShowDrawing(true); };
            this.drawControl1.SelectedImage += new DrawControl.OnSelectedImageHandler(this.drawControl1_SelectedImage);
            this.Shown += new EventHandler(this.DECForm_Shown);

            // Runs before the first update so the wrap drawing starts hidden; its redraw inside
            // UpdateTheWorld is then held until the wrap drawing is shown.
            this.ShowDrawing(false);
            this.UpdateTheWorld();
        }

        #region IDecInterface

        public string QuickCodeForSwitch
        {
            get { return this.m_sQuickCodeForSwitch; }
        }

        public ConfiguratorTypes TypeForSwitch
        {
            get { return this.m_TypeForSwitch; }
        }

        /// <summary>
        /// Set-only. The Parts and Accept and New buttons start hidden in InitializeComponent, and
        /// only the caller can show them.
        /// </summary>
        public bool PartsButtonVisible
        {
            set { this.btnParts.Visible = value; }
        }

        public bool AcceptNewVisible
        {
            set { this.btnAcceptNew.Visible = value; }
        }

        /// <summary>
        /// Accept and AcceptNew both close the form with DialogResult.OK, and SwitchConfigurator
        /// and Cancel both close it with DialogResult.Cancel; this value tells each pair apart.
        /// </summary>
        public DecDialogResults DecDialogResult
        {
            get { return this.m_eDecResult; }
        }

        /// <summary>This form applies no preferences, so it counts none.</summary>
        public int GrillePrefsUsed
        {
            get { return 0; }
        }

        public int WindowPrefsUsed
        {
            get { return 0; }
        }

        public int WrapPrefsUsed
        {
            get { return 0; }
        }

        #endregion

        /// <summary>
        /// The group is grouped, drawn and its grilles applied again, then every control shows it. Nothing runs while
        /// the form is preloaded.
        /// </summary>
        private void UpdateTheWorld()
        {
            if (this.m_bPreLoad)
            {
                return;
            }
            // Rebuilds mullWindowGroups first, because the wrap drawing's Update indexes that list
            // further down.
            this.m_oWG.CalcMullWindowGroups(false);
            this.m_oWG.DrawMe();
            this.m_oWG.GrilleEngine.ApplyGrilles();
            // Limitations are calculated only after the group has been redrawn and its grilles
            // applied.
            ArrayList alLimitations = this.m_oWG.CalcAllLimitations(false, false);

            this.drawControl1.Update();
            this.wrapDrawControl1.Update();
            // The limitation list is replaced with the freshly calculated one on every update.
            this.limitationContainer.Initialize(alLimitations, false);
            this.windowsetControl1.Refresh();
            this.windowControl1.Refresh();
        }

        /// <summary>
        /// Hidden is set before Visible. When the wrap drawing goes from hidden to shown with an
        /// update pending, its Hidden setter redraws it first; for example, ShowDrawing(true) draws
        /// the pending wrap image and then makes the control visible.
        /// </summary>
        private void ShowDrawing(bool Wrapping)
        {
            this.drawControl1.Hidden = Wrapping;
            this.drawControl1.Visible = !Wrapping;
            this.wrapDrawControl1.Hidden = !Wrapping;
            this.wrapDrawControl1.Visible = Wrapping;
        }

        /// <summary>
        /// Remembers the windowset for the Parts button and moves the window control to that
        /// windowset.
        /// </summary>
        private void windowsetControl1_TabChanged(string sText, Guid gID)
        {
            this.m_gCurrentID = gID;
            this.windowControl1.UpdateMe(gID);
        }

        private void windowControl1_TabChanged(string sText, Guid gID)
        {
            this.drawControl1.SetActiveImageItems(new List<Guid> { gID });
        }

        /// <summary>
        /// A click in the drawing makes that item active in both question controls.
        /// </summary>
        private void drawControl1_SelectedImage(Guid gID)
        {
            this.windowsetControl1.SetActiveWindowItem(gID);
            this.windowControl1.SetActiveWindowItem(gID);
        }

        /// <summary>The limitation the caller opened the form for (the sunroom's) selects its question or dimension.</summary>
        private void DECForm_Shown(object sender, EventArgs e)
        {
            // A question takes precedence over a dimension. A dimension with no owning window is
            // selected in the windowset control instead, and a question with no window selects
            // nothing.
            if (this.m_oLimitation != null)
            {
                Question oQuestion = this.m_oLimitation.ReferenceToSource as Question;
                Dimension oDimension = this.m_oLimitation.ReferenceToSource as Dimension;
                AWindow oWindow = oQuestion != null ? BusinessLogicDEC.GetWindowForQuestion(oQuestion, this.m_oWG)
                    : oDimension != null ? BusinessLogicDEC.GetWindowForDimension(oDimension, this.m_oWG) : null;
                if (oWindow != null)
                {
                    this.windowControl1.SetActiveWindowItem(oWindow.ID);
                    if (oQuestion != null) this.windowControl1.SelectQuestion(oWindow.ID, oQuestion);
                    else this.windowControl1.SelectDimension(oWindow.ID, oDimension);
                }
                else if (oDimension != null)
                {
                    this.windowsetControl1.SelectDimension(oDimension);
                }
            }
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            // Both accept buttons share this handler, and the sender tells them apart. Setting
            // DialogResult closes the modal form.
            this.m_eDecResult = sender == this.btnAcceptNew ? DecDialogResults.AcceptNew : DecDialogResults.Accept;
            this.DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Switches to the parts configurator for the windowset on show, as the graphic form does: the caller reads
        /// QuickCodeForSwitch ("TREEID12|WSID7") and TypeForSwitch.
        /// </summary>
        private void btnParts_Click(object sender, EventArgs e)
        {
            // If no windowset tab has been selected yet, the click does nothing and the form stays
            // open.
            AWindowset oWindowSet = this.m_gCurrentID == Guid.Empty ? null : this.m_oWG.WindowSets[this.m_gCurrentID];
            if (oWindowSet != null)
            {
                this.m_eDecResult = DecDialogResults.SwitchConfigurator;
                this.m_sQuickCodeForSwitch = "TREEID" + oWindowSet.TreeID.ToString() + "|WSID" + oWindowSet.WSID.ToString();
                this.m_TypeForSwitch = ConfiguratorTypes.Part;
                // Closes with DialogResult.Cancel; the caller has to check DecDialogResult to see
                // that a switch was asked for.
                this.DialogResult = DialogResult.Cancel;
            }
        }

        /// <summary>
        /// Fill controls are added before their Top or Bottom siblings. WinForms docks from the end
        /// of each Controls collection, so the Fill control gets only the space left over;
        /// reversing that order would let it cover the others. With RightToLeft flow, Cancel sits
        /// at the far right, followed by Accept, Accept and New, and Parts.
        /// </summary>
        private void InitializeComponent()
        {
            SplitContainer split = new SplitContainer();
            FlowLayoutPanel buttons = new FlowLayoutPanel();
            this.windowsetControl1 = new WindowsetControl();
            this.windowControl1 = new WindowControl();
            this.drawControl1 = new DrawControl();
            this.wrapDrawControl1 = new WrapDrawControl();
            this.limitationContainer = new LimitationContainer();
            this.btnAccept = new Button();
            this.btnAcceptNew = new Button();
            this.btnCancel = new Button();
            this.btnParts = new Button();
            split.SuspendLayout();
            this.SuspendLayout();

            this.windowsetControl1.Dock = DockStyle.Top;
            this.windowsetControl1.Height = 220;
            this.windowControl1.Dock = DockStyle.Fill;
            split.Panel1.Controls.Add(this.windowControl1);
            split.Panel1.Controls.Add(this.windowsetControl1);
            this.drawControl1.Dock = DockStyle.Fill;
            this.wrapDrawControl1.Dock = DockStyle.Fill;
            this.limitationContainer.Dock = DockStyle.Bottom;
            this.limitationContainer.Height = 120;
            split.Panel2.Controls.Add(this.drawControl1);
            split.Panel2.Controls.Add(this.wrapDrawControl1);
            split.Panel2.Controls.Add(this.limitationContainer);
            split.Dock = DockStyle.Fill;

            this.btnAccept.Name = "btnAccept";
            this.btnAccept.Text = "Accept";
            this.btnAccept.Click += new EventHandler(this.btnAccept_Click);
            this.btnAcceptNew.Name = "btnAcceptNew";
            this.btnAcceptNew.Text = "Accept and New";
            this.btnAcceptNew.AutoSize = true;
            this.btnAcceptNew.Visible = false;
            this.btnAcceptNew.Click += new EventHandler(this.btnAccept_Click);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Text = "Cancel";
            this.btnCancel.DialogResult = DialogResult.Cancel;
            this.btnParts.Name = "btnParts";
            this.btnParts.Text = "Parts";
            this.btnParts.Visible = false;
            this.btnParts.Click += new EventHandler(this.btnParts_Click);
            buttons.FlowDirection = FlowDirection.RightToLeft;
            buttons.Dock = DockStyle.Bottom;
            buttons.AutoSize = true;
            buttons.Controls.AddRange(new Control[] { this.btnCancel, this.btnAccept, this.btnAcceptNew, this.btnParts });

            this.AcceptButton = this.btnAccept;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new Size(1000, 700);
            this.Controls.Add(split);
            this.Controls.Add(buttons);
            this.Name = "DECForm";
            this.StartPosition = FormStartPosition.CenterParent;
            split.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
