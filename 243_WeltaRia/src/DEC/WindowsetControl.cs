/*
 * Hosts a tab control holding up to four editors for one window group: group dimensions, windowset
 * dimensions, and horizontal and vertical mulls. Initialize decides which tabs exist, creates a
 * child control for each, subscribes to its events and stores the tab's index; an index of -1
 * marks a tab that was not created. Public methods route selection, refresh and update requests to
 * the right child and switch to its tab. The children's change events are passed on to this
 * control's own events, except while Refresh is running. When the tab control releases a tab, the
 * matching child's handlers are removed and its controls disposed.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

using WeltaRia;
using WeltaRia.Data;
using WeltaRia.BusinessLogic;
using WeltaRia.BusinessLogic.Resources;     // added for bug 1599 to localize strings
using WeltaRia.UI;

namespace WeltaRia.DEC
{
	public class WindowsetControl : System.Windows.Forms.UserControl
	{
		#region Types

		/// <summary>
		/// Signatures of the events passed on from the child controls; the Guid identifies the item
		/// that changed.
		/// </summary>
		public delegate void OnMajorChangeHandler(System.Guid gID);
		public delegate void OnPropertyChangeHandler();
		public delegate void OnTabChangeHandler(string sText, Guid gID);

		#endregion

		#region Events

		public event OnPropertyChangeHandler PropertyChanged;
		public event OnMajorChangeHandler MajorChanged;
		public event OnTabChangeHandler TabChanged;
		/// <summary>
		/// Raised for tab changes from the mull controls, while TabChanged carries those from the
		/// windowset control.
		/// </summary>
		public event OnTabChangeHandler MullTabChanged;

		#endregion

		#region Members

		/// <summary>
		/// Window group edited by every child control; set to null on dispose.
		/// </summary>
		private AWindowGroup oWG = null;
		
		/// <summary>
		/// True only while Refresh(bool) runs; the forwarding handlers check it so that refreshing
		/// the children does not raise this control's events.
		/// </summary>
		private bool fRefreshing = false;

		// tab position constants
		private int TAB_INDEX_WGDIM = 0;
		/// <summary>
		/// These defaults are replaced by AddTab's return values in Initialize, or by -1 when the
		/// tab is not created.
		/// </summary>
		private int TAB_INDEX_WSDIM = 1;
		private int TAB_INDEX_HMULL = 2;
		private int TAB_INDEX_VMULL = 3;
		
		/// <summary>
		/// When true, Initialize creates only the windowset tab.
		/// </summary>
		private Boolean m_bHideMulls;

		private ParadigmPlusAppConfig m_oAppConfig;			// stored by reference only
		private WindowsetControlA m_oSetControl = null;
		private WindowsetMullControlA m_oHorzMullControl = null;
		private WindowsetMullControlA m_oVertMullControl = null;
		private WindowGroupControlA m_oGroupControl = null;
		private WeltaRia.UI.TabOrLabelControl tabOrLabelControl1;
		private WeltaRia.ConfiguratorAppObject m_oConfigApp;	// Bug 3049

		private System.ComponentModel.Container components = null;

		#endregion //Members

		#region Public Services

		/// <summary>
		/// The two handlers hooked here are removed again in Dispose.
		/// </summary>
		public WindowsetControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
			// added for climb 159 & 3769
			this.tabOrLabelControl1.ReleaseTabControls += new TabOrLabelControl.ReleaseTabControlsHandler(tabOrLabelControl1_ReleaseTabControls);
			this.tabOrLabelControl1.SelectedIndexChanged += new EventHandler(tabOrLabelControl1_SelectedIndexChanged);
		}

		/// <summary>
		/// Call once, before any other public member: most of them use m_oSetControl, which is
		/// created here.
		/// </summary>
		public void Initialize(AWindowGroup WG, IDataAccess oIDA, NumericDisplayParameters NumericDisplayParameters,
			ParadigmPlusAppConfig appConfig, Boolean HideMulls, Boolean HideTabs, ConfiguratorAppObject oConfigApp)
		{
			this.oWG = WG;
			this.m_bHideMulls = HideMulls;
			this.m_oAppConfig = appConfig;
			m_oConfigApp = oConfigApp;
			// Tabs are hidden when either HideTabs or HideMulls is set.
			this.tabOrLabelControl1.Initialize(HideTabs | HideMulls,true/*use animation*/,false/*labels are always on the bottom*/);

            // BUG 4073 - never call SuspendLayout - it leads to some of the windowset settings not being displayed after clicking on a tab

			string sText = Strings.DimensionsSection;   // default text
			// With mulls shown, tabs are added in this order: group dimensions if configured,
			// windowset dimensions, then one or two mull tabs.
			if (m_bHideMulls == false)
			{
				TabOrLabelControl.TabInfo tColWGDim;
                TabOrLabelControl.TabInfo tColWSTab;
				if (m_oAppConfig.ShowWindowGroupDimensions)
				{
					m_oGroupControl = new WindowGroupControlA();
					m_oGroupControl.Initialize(this.oWG, oIDA, NumericDisplayParameters, appConfig, HideTabs, m_oConfigApp);
					m_oGroupControl.PropertyChanged += new WindowGroupControlA.OnPropertyChangeHandler(OnPropertyChanged);
                    tColWGDim = new TabOrLabelControl.TabInfo(m_oGroupControl, "WG Dimensions", "WG Dimensions", Guid.Empty);
					tColWGDim.NeedsRefreshing = false; //dont set this flag
					this.TAB_INDEX_WGDIM = this.tabOrLabelControl1.AddTab(tColWGDim);
					// When a separate group tab exists, the windowset tab is captioned "WS
					// Dimensions" instead of the localized default.
					sText = "WS Dimensions";
				}
				else
				{
					this.TAB_INDEX_WGDIM = -1;
				}
				this.m_oSetControl = new WindowsetControlA();
				// The sixth argument is false here, while the hide-mulls branch passes
				// ShowWindowGroupDimensions; only this branch can create a separate group tab.
				this.m_oSetControl.Initialize(this.oWG, oIDA, NumericDisplayParameters, appConfig, HideTabs, false, m_oConfigApp);
                // BUG 4073 - Don't Squelch events
                this.m_oSetControl.PropertyChanged +=new WindowsetControlA.OnPropertyChangeHandler(OnPropertyChanged);
                this.m_oSetControl.MajorChanged +=new WindowsetControlA.OnMajorChangeHandler(OnMajorChanged);
                this.m_oSetControl.TabChanged +=new WindowsetControlA.OnTabChangeHandler(OnTabChanged);
				this.m_oSetControl.TabChangedAfterSortWindowsets += new WindowsetControlA.OnTabChangeHandler(m_oSetControl_TabChangedAfterSortWindowsets);
                tColWSTab = new TabOrLabelControl.TabInfo(this.m_oSetControl, sText, sText, Guid.Empty);
				tColWSTab.NeedsRefreshing = false; //dont set this flag
                this.TAB_INDEX_WSDIM = this.tabOrLabelControl1.AddTab(tColWSTab);
				// Separate horizontal and vertical mull tabs are built when the group has custom
				// mull units or windowset mulls; otherwise one control gets both orientations.
				if (oWG.HasCustomMullUnits()|| oWG.WSMullsInWindowGroup )
				{
					ArrayList alHorzMullUnits = new ArrayList();
					ArrayList alVertMullUnits = new ArrayList();
					// Each list holds one orientation, which tells its control which mulls to
					// show.
					alHorzMullUnits.Add(MullOrientations.Horizontal);
					alVertMullUnits.Add(MullOrientations.Vertical);
					this.m_oHorzMullControl = new WindowsetMullControlA();
					this.m_oHorzMullControl.Initialize(oWG, NumericDisplayParameters, appConfig, alHorzMullUnits, HideTabs);
					this.m_oHorzMullControl.PropertyChanged +=new WindowsetMullControlA.OnPropertyChangeHandler(OnPropertyChanged);
					this.m_oHorzMullControl.TabChanged +=new WindowsetMullControlA.OnTabChangeHandler(OnMullTabChanged);
                    TabOrLabelControl.TabInfo tColWSHMull = new TabOrLabelControl.TabInfo(this.m_oHorzMullControl, "Horz Mulls", "Horz Mulls", Guid.Empty);
					tColWSHMull.NeedsRefreshing = false; //dont set this flag
                    this.TAB_INDEX_HMULL = this.tabOrLabelControl1.AddTab(tColWSHMull);
                    this.m_oVertMullControl = new WindowsetMullControlA();
					this.m_oVertMullControl.Initialize(oWG, NumericDisplayParameters, appConfig, alVertMullUnits, HideTabs);
					this.m_oVertMullControl.PropertyChanged +=new WindowsetMullControlA.OnPropertyChangeHandler(OnPropertyChanged);
					this.m_oVertMullControl.TabChanged +=new WindowsetMullControlA.OnTabChangeHandler(OnMullTabChanged);
                    TabOrLabelControl.TabInfo tColWSVMull = new TabOrLabelControl.TabInfo(this.m_oVertMullControl, "Vert Mulls", "Vert Mulls", Guid.Empty);
					tColWSVMull.NeedsRefreshing = false; //dont set this flag
                    this.TAB_INDEX_VMULL = this.tabOrLabelControl1.AddTab(tColWSVMull);
				}
				else
				{
					// One control handles both orientations on the "Horz Mulls" tab, so
					// TAB_INDEX_VMULL is set to -1 and m_oVertMullControl stays null.
					ArrayList alMullUnits = new ArrayList();
					alMullUnits.Add(MullOrientations.Horizontal);
					alMullUnits.Add(MullOrientations.Vertical);
					this.m_oHorzMullControl = new WindowsetMullControlA();
					this.m_oHorzMullControl.Initialize(oWG, NumericDisplayParameters, appConfig, alMullUnits, HideTabs);
					this.m_oHorzMullControl.PropertyChanged +=new WindowsetMullControlA.OnPropertyChangeHandler(OnPropertyChanged);
					this.m_oHorzMullControl.TabChanged +=new WindowsetMullControlA.OnTabChangeHandler(OnMullTabChanged);
                    TabOrLabelControl.TabInfo tColHorztMull = new TabOrLabelControl.TabInfo(this.m_oHorzMullControl, "Horz Mulls", "Horz Mulls", Guid.Empty);
					tColHorztMull.NeedsRefreshing = false; //dont set this flag
                    this.TAB_INDEX_HMULL = this.tabOrLabelControl1.AddTab(tColHorztMull);
					this.TAB_INDEX_VMULL = -1;
				}
                // Opens on the windowset tab whatever tab was selected while tabs were being
                // added.
                if (this.tabOrLabelControl1.SelectedIndex != TAB_INDEX_WSDIM)
				{
					this.tabOrLabelControl1.SelectedIndex = this.TAB_INDEX_WSDIM;
				}
			}
			else
			{
				// Hide-mulls mode has only the windowset tab, so the other indices are -1 and
				// those child fields stay null.
				this.TAB_INDEX_WGDIM = -1;
				this.TAB_INDEX_HMULL = -1;
				this.TAB_INDEX_VMULL = -1;
				this.m_oSetControl = new WindowsetControlA();
				this.m_oSetControl.Initialize(this.oWG, oIDA, NumericDisplayParameters, appConfig, HideTabs, appConfig.ShowWindowGroupDimensions, m_oConfigApp);
				this.m_oSetControl.PropertyChanged +=new WindowsetControlA.OnPropertyChangeHandler(OnPropertyChanged);
				this.m_oSetControl.MajorChanged +=new WindowsetControlA.OnMajorChangeHandler(OnMajorChanged);
				this.m_oSetControl.TabChanged +=new WindowsetControlA.OnTabChangeHandler(OnTabChanged);
				this.m_oSetControl.TabChangedAfterSortWindowsets += new WindowsetControlA.OnTabChangeHandler(m_oSetControl_TabChangedAfterSortWindowsets);
                TabOrLabelControl.TabInfo tColWSWStab = new TabOrLabelControl.TabInfo(this.m_oSetControl, sText, sText, Guid.Empty);
				tColWSWStab.NeedsRefreshing = false; //dont set this flag
				this.TAB_INDEX_WSDIM = this.tabOrLabelControl1.AddTab(tColWSWStab);	
			}
        }

        public bool SelectFirstWindowSetThatNeedsDimensions()
        {
            // we don't care what tab is current, because we are looking for dimensions i.e. window set tab.
                // this also deals with the cases where there are no mull tabs
            return this.m_oSetControl.SelectFirstWindowSetThatNeedsDimensions();
        }

		/// <summary>
		/// Asks the child on the newly selected tab to raise its tab event, which comes back
		/// through OnTabChanged or OnMullTabChanged; the group tab has no case, so selecting it
		/// raises nothing.
		/// </summary>
		private void tabOrLabelControl1_SelectedIndexChanged(object sender, EventArgs e)
		{
			int selectedIndex = this.tabOrLabelControl1.SelectedIndex;
			if (selectedIndex == this.TAB_INDEX_WSDIM)
			{
				this.m_oSetControl.FireTabChanged();
			}
			else
				if (selectedIndex == this.TAB_INDEX_HMULL)
			{
				this.m_oHorzMullControl.FireTabChanged();
			}
			else 
				if (selectedIndex == this.TAB_INDEX_VMULL)
			{
				this.m_oVertMullControl.FireTabChanged();
			}
		}

		/// <summary>
		/// Switches to the windowset tab before the windowset control focuses its selection.
		/// </summary>
		public void FocusOnSelectedWindowset()
		{
            if (this.tabOrLabelControl1.SelectedIndex != TAB_INDEX_WSDIM)
            {
                this.tabOrLabelControl1.SelectedIndex = this.TAB_INDEX_WSDIM;
            }
            this.m_oSetControl.FocusOnSelectedWindowset();
		}

		/// <summary>
		/// Same as Refresh(false).
		/// </summary>
		public void Refresh()
		{
			this.Refresh(false);
		}

		/// <summary>
		/// Refreshes the mull controls, the windowset control, then the group control, while
		/// fRefreshing suppresses the events they raise.
		/// </summary>
		public void Refresh(Boolean WindowDimension)
		{
			fRefreshing = true;
			if (this.m_oHorzMullControl != null) 
			{
				this.m_oHorzMullControl.Refresh();
			}
			if (this.m_oVertMullControl != null) 
			{
				this.m_oVertMullControl.Refresh();
			}
			this.m_oSetControl.Refresh(WindowDimension);

			if (m_oGroupControl != null)
			{
				m_oGroupControl.Refresh();
			}
			fRefreshing = false;
		}

		/// <summary>
		/// Updates the children in the same order as Refresh, but without setting fRefreshing, so
		/// their events are passed on.
		/// </summary>
		public void UpdateMe ()
		{
			if (this.m_oHorzMullControl != null) 
			{
				this.m_oHorzMullControl.UpdateMe();
			}
			if (this.m_oVertMullControl != null) 
			{
				this.m_oVertMullControl.UpdateMe();
			}
			this.m_oSetControl.UpdateMe();

			if (m_oGroupControl != null)
			{
				m_oGroupControl.UpdateMe();
			}
		}

		/// <summary>
		/// The group tab is used only when it exists and the dimension belongs to the window
		/// group's Dimensions; any other dimension, including null, goes to the windowset control
		/// on its tab.
		/// </summary>
		public void SelectDimension(Dimension d)
		{
			if (m_oGroupControl != null && oWG!=null && d!=null && oWG.Dimensions.Contains(d))
			{
				SetWindowGroupActive();
				m_oGroupControl.SelectDimension(d);
			}
			else
			{
                if (tabOrLabelControl1.SelectedIndex != TAB_INDEX_WSDIM)
                {
                    tabOrLabelControl1.SelectedIndex = TAB_INDEX_WSDIM;
                }
                m_oSetControl.SelectDimension(d);
			}
		}

		public void SetFocusToFirstItem()
		{
			this.m_oSetControl.SetFocusToFirstItem();
		}

		/// <summary>
		/// Activates the windowset first, then shows its tab if it is not already showing.
		/// </summary>
		public void SetActiveWindowSet(System.Guid gWSID)
		{
			this.m_oSetControl.SetActiveWindowSet(gWSID);
		    if (tabOrLabelControl1.SelectedIndex != TAB_INDEX_WSDIM)
		    {
		        tabOrLabelControl1.SelectedIndex = TAB_INDEX_WSDIM;
		    }
		}

		public Guid GetActiveWindowSetID()
		{
			return m_oSetControl.GetActiveWindowSetID();
		}

		/// <summary>
		/// The horizontal control is tried first; SetActiveWindowItem returning true means that
		/// control accepted the mull, and its tab is shown. If neither accepts it, the tab stays as
		/// it was.
		/// </summary>
		public void SetActiveMull(System.Guid MullID)
		{
			// set the active mull, and change tab if it wasn't in the currently selected tab
			if (m_oHorzMullControl != null && m_oHorzMullControl.SetActiveWindowItem(MullID))
			{
				if (tabOrLabelControl1.SelectedIndex != this.TAB_INDEX_HMULL)
				{
					tabOrLabelControl1.SelectedIndex = this.TAB_INDEX_HMULL;
				}
			}
			// set the active mull, and change tab if it wasn't in the currently selected tab
			else if (m_oVertMullControl != null && m_oVertMullControl.SetActiveWindowItem(MullID))
			{
				if (tabOrLabelControl1.SelectedIndex != TAB_INDEX_VMULL)
				{
					tabOrLabelControl1.SelectedIndex = TAB_INDEX_VMULL;
				}
			}
		}

		/// <summary>
		/// The ID is looked up as a window first, then as a mull; the windowset returned through
		/// the out parameter is the one activated.
		/// </summary>
		public void SetActiveWindowItem(Guid gID)
		{
			AWindowset wsWindowItem;
			if (this.oWG.FindWindowByID(gID,out wsWindowItem) != null)
			{
				this.m_oSetControl.SetActiveWindowSet(wsWindowItem.ID);
				// did not use the set method due to risk of a recursive loop
				if (tabOrLabelControl1.SelectedIndex != TAB_INDEX_WSDIM)
				{
					tabOrLabelControl1.SelectedIndex = this.TAB_INDEX_WSDIM;
				}
			}
			else if (this.oWG.FindMullByID(gID, out wsWindowItem) != null)
			{
				// With no windowset returned, the mull is activated through the mull tabs instead.
				if (wsWindowItem == null)
					this.SetActiveMull(gID);
				else
				{
					this.m_oSetControl.SetActiveWindowSet(wsWindowItem.ID);
					// did not use the set method due to risk of a recursive loop
					if (tabOrLabelControl1.SelectedIndex != TAB_INDEX_WSDIM)
					{
						tabOrLabelControl1.SelectedIndex = TAB_INDEX_WSDIM;
					}
				}
			}
		}

		/// <summary>
		/// Does nothing when no group tab was created.
		/// </summary>
		public void SetWindowGroupActive()
		{
			// change to the window group tab if it isn't the currently selected tab
			if (m_oGroupControl != null)
			{
				if (tabOrLabelControl1.SelectedIndex != TAB_INDEX_WGDIM)
				{
					tabOrLabelControl1.SelectedIndex = TAB_INDEX_WGDIM;
				}
			}
		}

		#endregion //Public Services

		#region Protected Services
		/// <summary>
		/// Handlers are removed after Clear, so any ReleaseTabControls raised by Clear still
		/// reaches this control and disposes the child controls.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
                this.tabOrLabelControl1.Clear();
			    this.tabOrLabelControl1.ReleaseTabControls -= new TabOrLabelControl.ReleaseTabControlsHandler(tabOrLabelControl1_ReleaseTabControls);
				this.tabOrLabelControl1.SelectedIndexChanged -= new EventHandler(tabOrLabelControl1_SelectedIndexChanged);
				this.oWG = null;
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion //Protected Services

		#region Event Handling
		/// <summary>
		/// Passes the event on only when not refreshing and someone is subscribed; the two handlers
		/// below follow the same rule.
		/// </summary>
		private void OnPropertyChanged()
		{
			if ( fRefreshing == false && PropertyChanged != null)
				PropertyChanged();
		}
		
		private void OnMajorChanged(System.Guid gID)
		{
			if ( fRefreshing == false && MajorChanged != null)
				MajorChanged(gID);
		}

		private void OnTabChanged(string sText, Guid gID)
		{
			if ( fRefreshing == false && TabChanged != null)
				TabChanged(sText, gID);
		}

		/// <summary>
		/// Subscribed only to the windowset control, and passed on to TabChanged rather than a
		/// separate event.
		/// </summary>
		private void m_oSetControl_TabChangedAfterSortWindowsets(string sText, Guid gID)
		{
			// fire the event even if this is refreshing because the refresh came from here...
			if (TabChanged != null)
				TabChanged(sText, gID);
		}

		/// <summary>
		/// Both mull controls share this handler, so listeners cannot tell from the event which one
		/// raised it.
		/// </summary>
		private void OnMullTabChanged(string sText, Guid gID)
		{
			if ( fRefreshing == false && MullTabChanged != null)
				MullTabChanged(sText, gID);
		}
		#endregion //Event Handling


        /// <summary>
        /// The tab's Index is matched against the stored indices to find the child whose handlers
        /// must be removed; with a single mull control only TAB_INDEX_HMULL can match. Both
        /// ControlA and ControlB are disposed when present, whether or not an index matched.
        /// </summary>
        private void tabOrLabelControl1_ReleaseTabControls(TabOrLabelControl.TabInfo tab)
        {
            // the controls are owned by this class, so they are disposed here
            if (tab.ControlA != null)
            {
                if (tab.Index == this.TAB_INDEX_WSDIM)
                {
                    // remove event listener
                    if (this.m_oSetControl != null)
                    {
                        this.m_oSetControl.PropertyChanged -= new WindowsetControlA.OnPropertyChangeHandler(OnPropertyChanged);
                        this.m_oSetControl.MajorChanged -= new WindowsetControlA.OnMajorChangeHandler(OnMajorChanged);
                        this.m_oSetControl.TabChanged -= new WindowsetControlA.OnTabChangeHandler(OnTabChanged);
                        this.m_oSetControl.TabChangedAfterSortWindowsets -= new WindowsetControlA.OnTabChangeHandler(m_oSetControl_TabChangedAfterSortWindowsets);
                    }
                }
                else if (tab.Index == this.TAB_INDEX_HMULL)
                {
                    // remove event listener
                    if (this.m_oHorzMullControl != null)
                    {
                        this.m_oHorzMullControl.PropertyChanged -= new WindowsetMullControlA.OnPropertyChangeHandler(OnPropertyChanged);
                        this.m_oHorzMullControl.TabChanged -= new WindowsetMullControlA.OnTabChangeHandler(OnMullTabChanged);
                    }
                }
                else if (tab.Index == this.TAB_INDEX_VMULL)
                {
                    // remove event listener
                    if (this.m_oVertMullControl != null)
                    {
                        this.m_oVertMullControl.PropertyChanged -= new WindowsetMullControlA.OnPropertyChangeHandler(OnPropertyChanged);
                        this.m_oVertMullControl.TabChanged -= new WindowsetMullControlA.OnTabChangeHandler(OnMullTabChanged);
                    }
                }
                else if (tab.Index == this.TAB_INDEX_WGDIM)
                {
                    // remove event listener
                    if (this.m_oGroupControl != null)
                    {
                        this.m_oGroupControl.PropertyChanged -= new WindowGroupControlA.OnPropertyChangeHandler(OnPropertyChanged);
                    }
                }
                tab.ControlA.Dispose();
            }
            if (tab.ControlB != null)
            {
                tab.ControlB.Dispose();
            }

        }

        #region Code generated by the Forms Designer
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowsetControl));
            this.tabOrLabelControl1 = new TabOrLabelControl();
            this.SuspendLayout();
            // 
            // tabOrLabelControl1
            // 
            resources.ApplyResources(this.tabOrLabelControl1, "tabOrLabelControl1");
            this.tabOrLabelControl1.Name = "tabOrLabelControl1";
            this.tabOrLabelControl1.SelectedIndex = -1;
            this.tabOrLabelControl1.SelectedTab = null;
            this.tabOrLabelControl1.ShowAlternateControls = false;
            // 
            // WindowsetControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabOrLabelControl1);
            this.Name = "WindowsetControl";
            this.ResumeLayout(false);

		}
		#endregion
	}
}
