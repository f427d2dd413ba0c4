/*
 * A user control that shows a window group's drawings in a wrapped RenderControl, with one tab per
 * drawing section. Initialize stores the window group, and Update then rebuilds the section list
 * and tabs, marks every drawing out of date and refreshes the prime containers of the sections
 * that feed the overall view. It finishes by showing the previously selected tab. DisplayDrawing
 * fetches primes only for tabs that are still out of date, swapping in a text box for overridden
 * drawings with no primes. Hidden defers an update and SkipUpdates drops it. Selection, rotation
 * and custom-menu events from the RenderControl are raised again as this control's own events.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using DorroTo.RenderControl;
using WeltaRia;
using DorroTo.RenderControl.Primes;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DEC
{

    public class DrawControl : System.Windows.Forms.UserControl
    {
        public delegate void OnSelectedImageHandler(Guid gID);
        public delegate void OnImageRotationHandler(float Image);
        public delegate void OnSelectedImagesHandler(List<Guid> IDS, Guid LatestSelection);
        /// <summary>
        /// Subscribers return false to veto a selection change and may supply extra IDs through
        /// AdditionalEntries; the RenderControl's CtrlClick flag is not passed on.
        /// </summary>
        public delegate bool BeforeSelectedOrUnselectedImageHandler(Guid LatestSelection, bool WasSelected, out List<Guid> AdditionalEntries);
        
        public event OnSelectedImageHandler SelectedImage;
        public event OnSelectedImagesHandler SelectedImages;
        public event BeforeSelectedOrUnselectedImageHandler BeforeSelectedOrUnselectedImage;
        public event OnImageRotationHandler ImageRotation;
        public event EventHandler ShowTabsIfAvailableChanged;
        public event EventHandler<CustomMenuItemClickedEventArgs> CustomMenuItemClicked;

        /// <summary>
        /// Set by Initialize; while it is null, Update does nothing and DisplayDrawing shows an
        /// empty drawing.
        /// </summary>
        private AWindowGroup oWG;

        /// <summary>
        /// While true, every Update call returns at once and is not remembered, unlike m_Hidden.
        /// </summary>
        private bool m_SkipUpdates;
        /// <summary>
        /// While hidden, Update only records in m_UpdateCalledWhileHidden that it was called;
        /// setting Hidden back to false runs the deferred update once.
        /// </summary>
        bool m_Hidden;
        bool m_UpdateCalledWhileHidden;

        private System.ComponentModel.Container components = null;

        private RenderControl drawControl1;

        /// <summary>
        /// One DCDrawing per tab in tab order, so a tab index is also an index into this list;
        /// rebuilt from scratch on every UpdateTabsFromWG.
        /// </summary>
        private DCDrawingList m_lDrawings;
        private System.Windows.Forms.TextBox textBoxOverridden;
        /// <summary>
        /// True while tabs are rebuilt or selected from code, so SelectedIndexChanged does not call
        /// DisplayDrawing in the middle of an update. It starts true so no drawing is shown before
        /// the first Update.
        /// </summary>
        private bool m_IgnoreTabSelect;
        private bool m_bShowTabsIfAvailable = true;
        private TableLayoutPanel tableLayoutPanel1;
        private TabControl tabControl1;

        public string CustomRenderBackground
        {
            set { drawControl1.CustomBackgroundImage = value; }
        }


        public DrawControl()
        {
            InitializeComponent();
            m_SkipUpdates = false;
            m_lDrawings = null;
            m_IgnoreTabSelect = true;
            drawControl1.OnSelectedImage += new DorroTo.RenderControl.RenderControl.OnSelectedImageHandler(OnSelectedImage);
            drawControl1.OnImageRotation += new DorroTo.RenderControl.RenderControl.OnImageRotationHandler(OnImageRotation);
            drawControl1.OnSelectedImages += new DorroTo.RenderControl.RenderControl.OnSelectedImagesHandler(drawControl1_OnSelectedImages);
            drawControl1.BeforeSelectedOrUnselectedImage += new DorroTo.RenderControl.RenderControl.BeforeSelectedOrUnselectedImageHandler(drawControl1_BeforeSelectedOrUnselectedImage);
            tabControl1.SelectedIndexChanged += new EventHandler(tabControl1_SelectedIndexChanged);
            tabControl1.SizeChanged += new EventHandler(tabControl1_SizeChanged);
        }

        /// <summary>
        /// With no subscriber the change is allowed (true) and AdditionalEntries stays null.
        /// </summary>
        private bool drawControl1_BeforeSelectedOrUnselectedImage(Guid LatestSelection, bool WasSelected, bool CtrlClick, out List<Guid> AdditionalEntries)
        {
            bool Result = true;
            AdditionalEntries = null;
            if (BeforeSelectedOrUnselectedImage != null)
            {
                Result = BeforeSelectedOrUnselectedImage(LatestSelection, WasSelected, out AdditionalEntries);
            }
            return Result;
        }

        protected override void Dispose( bool disposing )
        {
            if (disposing)
            {
                // The RenderControl event handlers are detached before the control is disposed.
                if (drawControl1 != null)
                {
                    drawControl1.OnSelectedImage -= new DorroTo.RenderControl.RenderControl.OnSelectedImageHandler(OnSelectedImage);
                    drawControl1.OnImageRotation -= new DorroTo.RenderControl.RenderControl.OnImageRotationHandler(OnImageRotation);
                    drawControl1.OnSelectedImages -= new DorroTo.RenderControl.RenderControl.OnSelectedImagesHandler(drawControl1_OnSelectedImages);
                    drawControl1.Dispose();
                }
                if (oWG != null)
                {
                    oWG = null;
                }

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Property Setting

        /// <summary>
        /// These properties forward straight to the RenderControl; this control keeps no copy of
        /// their values.
        /// </summary>
        public bool AllowRotation
        {
            set { drawControl1.AllowRotation = value; }
        }

        //------------------------------------------------------------------------
        public bool MultiSelect
        {
            get { return drawControl1.MultiSelect; }
            set { drawControl1.MultiSelect = value; }
        }
        public bool HotLayerSelectable
        {
            get { return drawControl1.HotLayerSelectable; }
            set { drawControl1.HotLayerSelectable = value; }
        }
        public bool LayerSelectable
        {
            get { return drawControl1.HotLayerSelectable; }
            set { drawControl1.HotLayerSelectable = value; }
        }
        
		///<summary>
		/// Property: UseStandardLogicForDisplayingDimensions
		/// Whether the user would like the width and height dimension lines to be determined exclusively
		///    on whether any association requires them or whether the additional check for whether StandardlyDisplayDimensions is true
		///    should be done
		///</summary>
        public bool UseStandardLogicForDisplayingDimensions { get; set; }

        ///<summary>
		/// Property: StandardlyDisplayDimensions
		/// Whether the width and height dimension lines should be displayed depending only
        ///    on whether any attached component requires them
		///</summary>
        public bool StandardlyDisplayDimensions { get; set; }
        
        public WindowFillOptions WindowFillOption
        {
            set { drawControl1.WindowFillOption = value; }
        }
        public Color WindowFillInnerColor
        {
            set { drawControl1.WindowFillInnerColor = value; }
        }
        public Color WindowFillOuterColor
        {
            set { drawControl1.WindowFillOuterColor = value; }
        }
        public bool WindowFillWithHotColor
        {
            set { drawControl1.WindowFillWithHotColor = value; }
        }

        public Color LineColorInsteadOfWhite
        {
            set { drawControl1.LineColorInsteadOfWhite = value; }
        }

        public Color FallbackBackgroundColor
        {
            set { drawControl1.FallbackBackgroundColor = value; }
        }

        public bool SkipDuplicateCustomBackgroundSettings
        {
            set { drawControl1.SkipDuplicateCustomBackgroundSettings = value; }
        }

        public Color HotColor
        {
            set { drawControl1.HotColor = value; }
        }

        public byte NotHotOpacity
        {
            get { return drawControl1.NotHotOpacity; }
            set { drawControl1.NotHotOpacity = value; }
        }

        //--------------------------------------------------------------------
        public void SetActiveImageItem(Guid gID)
        {
            drawControl1.SelectedImageID = gID;
        }
        public void SetActiveImageItems(List<Guid> alWindows, bool ForceRedraw)
        {
            // Without ForceRedraw, the RenderControl is called only when the selection differs
            // from the current one, ignoring order. For example, current {A, B} and new {B, A}
            // have equal counts and every new ID is present, so no redraw happens.
            if (!ForceRedraw)
            {
                bool SameItemsAsBefore = false;
                List<Guid> CurrentSelectedImages = drawControl1.SelectedImageIDs;
                if (CurrentSelectedImages.Count == alWindows.Count)
                {
                    SameItemsAsBefore = true;
                    foreach (Guid gID in alWindows)
                    {
                        if (!CurrentSelectedImages.Contains(gID))
                        {
                            SameItemsAsBefore = false;
                            break;
                        }
                    }
                }

                ForceRedraw = !SameItemsAsBefore;
            }

            if (ForceRedraw)
            {
                drawControl1.SetActiveImageItems(alWindows);
            }
        }
        public void SetActiveImageItems(List<Guid> alWindows)
        {
            SetActiveImageItems(alWindows, false);
        }
        #endregion

        #region Property retreival
        public Guid SelectedImageID()
        {
            // Returns Guid.Empty when drawControl1 is null.
            if (drawControl1 != null)
            {
                return drawControl1.SelectedImageID;
            }
            else
            {
                return Guid.Empty;
            }
        }

        public List<Guid> SelectedImageIDs()
        {
            if (drawControl1 != null)
            {
                // Returns the RenderControl's own list rather than a copy made here, or null when
                // drawControl1 is null.
                return drawControl1.SelectedImageIDs;
            }
            else
            {
                return null;
            }
        }
        #endregion
        #region Control Initialize
        //------------------------------------------------------------------------
        public void Initialize(AWindowGroup oWG)
        {
            // Only stores the window group; nothing is drawn until Update is called.
            this.oWG = oWG; 
        }
        #endregion

        #region Control Update
        public void SetRotationAngle(float Angle)
        {
            drawControl1.SetRotationAngle(Angle);
        }

        //------------------------------------------------------------------------
        public bool SkipUpdates
        {
            // Write-only; see m_SkipUpdates.
            set { m_SkipUpdates = value; }
        }

        public bool Hidden
        {
            set
            {
				// On a hidden-to-visible change with a pending update, both flags are cleared
				// before Update runs so that call is not deferred again. For example, Hidden =
				// true, then Update() only records the call, then Hidden = false redraws once.
				if (m_Hidden && !value && m_UpdateCalledWhileHidden)
				{
					m_Hidden = false;
					m_UpdateCalledWhileHidden = false;
					this.Update();
				}
				m_Hidden = value;
            }
        }

        /// <summary>
        /// Declared with new, so a call through a Control reference reaches Control.Update rather
        /// than this method.
        /// </summary>
        public new void Update()
        {
			// if the User Control wants to skip updates then don't update
			if (m_SkipUpdates)
			{
				return;
			}

            if (m_Hidden)
            {
                m_UpdateCalledWhileHidden = true;
                return;
            }

            //--Is there an oWG to display?
            if (oWG == null)
				return;


            // The selected index is captured before the tabs are rebuilt so the same position is
            // shown again afterwards; DisplayDrawing falls back to tab 0 if it no longer exists.
            int iSelectedTab = tabControl1.SelectedIndex;
            // Suppresses SelectedIndexChanged while UpdateTabsFromWG clears and refills the tab
            // pages.
            m_IgnoreTabSelect = true;

            //--Discover how many tabs still available for drawing.
            UpdateTabsFromWG();

            //--All former drawings are now suspect.
            m_lDrawings.SetOutOfDate(true);
            this.AutoScroll = true;
            DCDrawing dcdSkipMyPrimes = null;
            //--PointPositioning needs to be calculated in scope of overall assembly.
            foreach (DCDrawing dcd in this.m_lDrawings)
            {
                // If several drawings have DrawMeNumber 0, only the last one found is kept.
                if (dcd.DS.DrawMeNumber == 0)
                {
                    dcdSkipMyPrimes = dcd; //--Unlikely, since PC not drawn into 1, 4 or 5.
                }
				else if (dcd.DS.DrawsIntoPrimaryPC)
                {
                    //--Don't need to draw myPrimes for an open tab; all the other open tabs
                    //   will have drawn into myPrimes already.
                    GetLatestPrimes(dcd);
                }
            }
			// Either way, this runs after the loop so the overall drawing is produced once the
			// other sections have drawn into the shared primes.
			if (dcdSkipMyPrimes == null)
				oWG.DrawMe();	//--No overall view, draw basic myPrimes
			else
				GetLatestPrimes(dcdSkipMyPrimes); //--Draw myPrimes from other drawing with most complete primes.

            //--Reset any changes that occurred during this refresh.

            m_IgnoreTabSelect = false;
            //--Show current drawing contents when done.
            DisplayDrawing(iSelectedTab);
        }
        //------------------------------------------------------------------------
        public void UpdateGrilles(ArrayList oPCS)
        {
            // An empty list is ignored and the current picture is kept. The containers go straight
            // to the RenderControl without touching m_lDrawings, so the next Update replaces them.
            if (oPCS.Count > 0)
            {
                drawControl1.PrimeContainers = oPCS;
                drawControl1.Refresh();
            }
        }
        public bool IsImageRotated
        {
            get
            {
                return drawControl1.ImageRotated;
            }
        }
        #endregion

        [DefaultValue(true)]
        public bool ShowTabsIfAvailable
        {
            get
            {
                return m_bShowTabsIfAvailable;
            }
            set
            {
                // Acts only on a real change; Update runs first so the tabs are already rebuilt
                // when subscribers are notified.
                if (m_bShowTabsIfAvailable != value)
                {
                    m_bShowTabsIfAvailable = value;
                    OnShowTabsIfAvailableChanged();
                }
            }
        }

        [DefaultValue(false)]
        public bool GrilleCopyMirrorOptionVisible
        {
            get
            {
                return drawControl1.GrilleCopyMirrorOptionVisible;
            }
            set
            {
                drawControl1.GrilleCopyMirrorOptionVisible = value;
            }
        }


        protected virtual void OnShowTabsIfAvailableChanged()
        {
            Update();

            if (ShowTabsIfAvailableChanged != null)
            {
                ShowTabsIfAvailableChanged(this, new EventArgs());
            }
        }

        protected virtual void OnCustomMenuItemClicked(RenderControlCustomMenuItem MenuItemName)
        {
            if (CustomMenuItemClicked != null)
            {
                CustomMenuItemClicked(this, new CustomMenuItemClickedEventArgs(MenuItemName));
            }
        }

        //./=============================================================================================
        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Tab changes made by the user fetch and show the chosen drawing; changes made during
            // an update are ignored.
            if (m_IgnoreTabSelect)
                return;

            DisplayDrawing(tabControl1.SelectedIndex);
        }

        //./=============================================================================================
        #region Events
        private void OnSelectedImage(object o)
        {
            // The sender is the RenderControl, and the ID is read from it.
            RenderControl rc = (RenderControl)o;
            if (this.SelectedImage != null)
                SelectedImage(rc.SelectedImageID);
        }
        private void OnImageRotation(float Angle)
        {
            if (ImageRotation != null)
                ImageRotation(Angle);
        }

        private void drawControl1_OnSelectedImages(List<Guid> Ids, Guid LatestSelection)
        {
            if (SelectedImages != null)
                SelectedImages(Ids, LatestSelection);
        }
        #endregion 

        private void DisplayDrawing(int iSelectedTab)
        {
            // Any missing piece (no window group, no drawings or no tabs) clears the RenderControl
            // with an empty container list.
            if (m_lDrawings == null || m_lDrawings.Count == 0 || this.tabControl1.TabCount == 0 || oWG == null)
            {
                drawControl1.PrimeContainers = new PrimeContainerList();
                drawControl1.Refresh();
                return;
            }

            // An invalid index, such as -1 when no tab is selected, falls back to the first tab.
            if (iSelectedTab < 0 || iSelectedTab >= m_lDrawings.Count)
            {
                iSelectedTab = 0;
            }

            DCDrawing dcd;
            if (iSelectedTab != tabControl1.SelectedIndex)
            {
                // The previous flag value is restored rather than set to false, so a caller that
                // was already ignoring tab changes keeps doing so.
                bool bIgnoreChangeValue = m_IgnoreTabSelect;
                m_IgnoreTabSelect = true;
                tabControl1.SelectedIndex = iSelectedTab;
                m_IgnoreTabSelect = bIgnoreChangeValue;
            }

            dcd = m_lDrawings[iSelectedTab];

            //--We'll only redraw what is necessary.
            if (dcd.OutOfDate)
            {
                // Drawings refreshed earlier in Update are no longer out of date and are not
                // fetched again.
                GetLatestPrimes(dcd);
            }

            // An overridden (special-order) drawing with no primes shows the read-only text box in
            // place of the RenderControl.
            if (dcd.Overridden && dcd.oPCS == null)
            {
                this.textBoxOverridden.Visible = true;
                this.drawControl1.Visible = false;
                drawControl1.PrimeContainers = new PrimeContainerList();

                drawControl1.Redraw();
                return;
            }
            else
            {
                drawControl1.PrimeContainers = dcd.oPCS;

                // Only when both this control and the section opt in does
                // StandardlyDisplayDimensions decide; otherwise the section's own flag does. For
                // example, StandardlyDisplayDimensions = true gives HideDimensions = false.
                if (UseStandardLogicForDisplayingDimensions && dcd.DS.UseStandardLogicForWhetherToDisplayDimensions)
                {
                    drawControl1.HideDimensions = !StandardlyDisplayDimensions;
                }
                else
                {
                    drawControl1.HideDimensions = dcd.DS.HideDimensionLinesOnDEC;
                }
            }

            drawControl1.Redraw();
            this.drawControl1.Visible = true;
            this.textBoxOverridden.Visible = false;
        }

        private void GetLatestPrimes(DCDrawing dcd)
        {
            // A special-order drawing takes precedence over the computed one and marks the drawing
            // Overridden. Its containers may be null, which DisplayDrawing shows as the text box,
            // whereas a null regular result becomes an empty list.
            if (oWG.HasSpecialOrderDrawing(dcd.DS))
            {
                dcd.Overridden = true;
                dcd.oPCS = oWG.GetSpecialOrderDrawing(dcd.DS);
            }
            else
            {
                dcd.Overridden = false;
                dcd.oPCS = oWG.GetPrimeContainers(dcd.DS);
                if (dcd.oPCS == null)
                    dcd.oPCS = new PrimeContainerList();
                
            }
            dcd.OutOfDate = false;
        }
        private void UpdateTabsFromWG()
        {
            DrawingSectionList dsl = null;
            // With tabs enabled, every drawing available for the window group is listed; otherwise
            // a single-entry list gets the configured default drawing.
            if (ShowTabsIfAvailable)
            {
                dsl = BusinessLogicDEC.GetAvailableDrawingsForDEC(this.oWG, null, true);
            }
            else
            {
                dsl = new DrawingSectionList(1);

                BusinessLogicDEC.AddDefaultDrawingIfMissing(dsl, oWG.ParadigmPlusAppConfig);
            }

            // Tabs are rebuilt when the count differs or any position changes DrawMeNumber,
            // DisplayName or WindowDisplayString. m_lDrawings is rebuilt in every case, so all
            // drawings start without primes.
            bool bInvalidateTabs = (m_lDrawings == null || !(m_lDrawings.Count == dsl.Count));
            
            if (!bInvalidateTabs)
            {
                for (int i = 0; i < m_lDrawings.Count; ++i)
                {
                    WeltaRia.DrawingSection ds = (WeltaRia.DrawingSection)dsl[i];
                    WeltaRia.DrawingSection dsOld = (WeltaRia.DrawingSection)(((DCDrawing)m_lDrawings[i]).DS);
                    if ( ds.DrawMeNumber != dsOld.DrawMeNumber ||
                         ds.DisplayName != dsOld.DisplayName ||
                         ds.WindowDisplayString != dsOld.WindowDisplayString)
                    {
                        //--Something has changed, update the tabs.
                        bInvalidateTabs = true;
                    }
                }
            }
            //--Build a list of the available drawings.
            m_lDrawings = new DCDrawingList(dsl.Count);
            
            foreach(DrawingSection ds in dsl)
            {
                m_lDrawings.Add(new DCDrawing(ds));
            }

            if (bInvalidateTabs)
            {
                // With one section or fewer the strip is hidden before the pages are cleared and
                // stays hidden; otherwise it is shown again after rebuilding.
                bool bVisible = dsl.Count > 1;
                if (!bVisible)
                {
                    this.tabControl1.Visible = false;
                }
                this.tabControl1.TabPages.Clear();
                //--Now build the tab list.
                int maxWidth = 0;
                foreach (WeltaRia.DrawingSection ds in dsl)
                {
                    // The page key is the DrawMeNumber text, which the tooltip loop below uses to
                    // find the page.
                    this.tabControl1.TabPages.Add(ds.DrawMeNumber.ToString(), ds.DisplayName);
                    // Fixed-size tabs are as wide as the widest display name plus 5 pixels and 21
                    // pixels high; measuring goes through Parent, so the control needs a parent
                    // whenever the tabs are rebuilt.
                    if (this.Parent.CreateGraphics().MeasureString(ds.DisplayName, this.tabControl1.Font).Width + 5 > maxWidth)
                    {
                        maxWidth = (int)this.Parent.CreateGraphics().MeasureString(ds.DisplayName, this.tabControl1.Font).Width + 5;
                    }
                }
                this.tabControl1.ItemSize = new Size(maxWidth, 21);
                if (bVisible)
                {
                    this.tabControl1.Visible = true;
                }
            }

            // Tooltips are applied on every update, including when the tabs were not rebuilt.
            foreach (WeltaRia.DrawingSection ds in dsl)
            {
                if (!string.IsNullOrEmpty(ds.WindowDisplayString))
                {
                    this.tabControl1.TabPages[ds.DrawMeNumber.ToString()].ToolTipText = ds.WindowDisplayString;
                }
            }


        }

        /// <summary>
        /// Raises this control's CustomMenuItemClicked with the RenderControl's item.
        /// </summary>
        private void drawControl1_CustomMenuItemClicked(object sender, CustomMenuItemClickedEventArgs e)
        {
            OnCustomMenuItemClicked(e.CustomMenuItem);
        }

        private void tabControl1_SizeChanged(object sender, EventArgs e)
        {
            // Runs only when the strip is taller than one tab.
            if (tabControl1.Height > tabControl1.ItemSize.Height)
            {
                // Counts how many tab heights (each plus 3 pixels) fit in the current height and
                // widens the control to that many tab widths. For example, 10 tabs of height 21 in
                // 120 pixels give 240 / 120 = 2.0, and Math.Round(1.5) rounds to even, giving 2.
                // Adding 1 gives 3, so the width is 3 × (ItemSize.Width + 3).
                int Rows = ((int)Math.Round((double)((tabControl1.ItemSize.Height + 3) * tabControl1.TabPages.Count) / (double)tabControl1.Height - 0.5)) + 1;
                tabControl1.Width = ((tabControl1.ItemSize.Width + 3) * Rows);
            }
        }

        //./=============================================================================================
        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DrawControl));
            this.drawControl1 = new DorroTo.RenderControl.RenderControl();
            this.textBoxOverridden = new System.Windows.Forms.TextBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // drawControl1
            // 
            this.drawControl1.AllowRotation = true;
            this.drawControl1.BackColor = System.Drawing.SystemColors.Control;
            this.drawControl1.BlackOnWhite = false;
            this.drawControl1.CloseTolerance = 0.1F;
            this.drawControl1.CopyPrimeContainers = true;
            this.drawControl1.DisableHotSelect = false;
            resources.ApplyResources(this.drawControl1, "drawControl1");
            this.drawControl1.DragDropTempFileName = "";
            this.drawControl1.EnableDragDrop = true;
            this.drawControl1.ExportDimensionLine = true;
            this.drawControl1.ExportDXFLayerInfo = false;
            this.drawControl1.ExportPolylineAsLineArcs = false;
            this.drawControl1.FallbackBackgroundColor = System.Drawing.Color.Black;
            this.drawControl1.HideDimensions = true;
            this.drawControl1.HideTextPrimes = false;
            this.drawControl1.HotColor = System.Drawing.Color.Red;
            this.drawControl1.HotLayerSelectable = false;
            this.drawControl1.LineColorInsteadOfWhite = System.Drawing.Color.White;
            this.drawControl1.MultiSelect = false;
            this.drawControl1.Name = "drawControl1";
            this.drawControl1.NotHotOpacity = ((byte)(255));
            this.drawControl1.OffsetX = 0;
            this.drawControl1.OffsetY = 0;
            this.drawControl1.PCasLayer = false;
            this.drawControl1.PrimeContainers = null;
            this.drawControl1.RemoveLeadingSpace = false;
            this.drawControl1.SelectedImageID = new System.Guid("00000000-0000-0000-0000-000000000000");
            this.drawControl1.ShowCursorPosition = false;
            this.drawControl1.SkipDuplicateCustomBackgroundSettings = false;
            this.drawControl1.UseVectorDrawLib = false;
            this.drawControl1.WindowFillInnerColor = System.Drawing.Color.White;
            this.drawControl1.WindowFillOption = DorroTo.RenderControl.Primes.WindowFillOptions.None;
            this.drawControl1.WindowFillOuterColor = System.Drawing.Color.Blue;
            this.drawControl1.WindowFillWithHotColor = true;
            this.drawControl1.WireOnly = false;
            this.drawControl1.ZeroStartPoint = true;
            this.drawControl1.Zoom = ((double)(1));
            this.drawControl1.CustomMenuItemClicked += new System.EventHandler<DorroTo.RenderControl.CustomMenuItemClickedEventArgs>(this.drawControl1_CustomMenuItemClicked);
            // 
            // textBoxOverridden
            // 
            resources.ApplyResources(this.textBoxOverridden, "textBoxOverridden");
            this.textBoxOverridden.BackColor = System.Drawing.Color.Black;
            this.textBoxOverridden.ForeColor = System.Drawing.Color.White;
            this.textBoxOverridden.Name = "textBoxOverridden";
            this.textBoxOverridden.ReadOnly = true;
            this.textBoxOverridden.TabStop = false;
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.tabControl1, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.drawControl1, 1, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // tabControl1
            // 
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Multiline = true;
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed;
            // 
            // DrawControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Controls.Add(this.textBoxOverridden);
            this.Name = "DrawControl";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

    }
}
