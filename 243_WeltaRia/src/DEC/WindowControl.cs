/*
 * Hosts a tabbed editor for a window group with a units page, an optional vertical mulls page and
 * a wrap page, each a child control built in Initialize, which must run before any other public
 * method. Events from the children are re-raised through this control's own events, but unit and
 * mull events are dropped while Refresh runs, guarded by fRefreshing. The m_iTabIndex fields map
 * tab positions back to children so that tab selection, activation requests and tab release find
 * the right child. When a tab's controls are released, the handlers attached in Initialize are
 * detached and the controls disposed.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using WeltaRia;
using WeltaRia.UI;
using WeltaRia.BusinessLogic;
using WeltaRia.Wrap;
using WeltaRia.Data;
namespace WeltaRia.DEC
{
	public class WindowControl : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// WindowDimension and ResetGrilleTruncation come unchanged from the child controls;
		/// children whose handlers send fewer flags have the missing ones passed on as false.
		/// </summary>
		public delegate void OnPropertyChangeHandler(bool WindowDimension, bool ResetGrilleTruncation);
		public event OnPropertyChangeHandler PropertyChanged;
		public delegate void OnTabChangeHandler(string sText, Guid gID);
		public event OnTabChangeHandler TabChanged;
		public event OnTabChangeHandler MullTabChanged;
		public delegate void OnWrapPropertyChangeHandler();
		public event OnWrapPropertyChangeHandler WrapPropertyChanged;
		public delegate void OnWrapTabChangeHandler(int ix);
		public event OnWrapTabChangeHandler WrapTabChanged;
		public delegate void OnShowDrawControl();
		public event OnShowDrawControl ShowDrawControl;
		public event OnShowWrapDrawControl ShowWrapDrawControl;
		public delegate void OnShowWrapDrawControl();
		private WindowQuestionControlA m_oWindowControl;
		private WindowMullControlA m_oMullControl;
		private WrapQuestionControlA m_oWrapControl;
		/// <summary>
		/// True only for the duration of Refresh, so unit and mull change and tab events raised by
		/// children during a refresh are not forwarded.
		/// </summary>
		private bool fRefreshing = false;

		/// <summary>
		/// Tab positions follow the order tabs are added in Initialize; the unit tab is always
		/// added first, so its index stays at the default 0.
		/// </summary>
		private int m_iTabIndexUnit;
		private int m_iTabIndexMull = 1;
		private int m_iTabIndexWrap = 2;

		
		private TabOrLabelControl tabOrLabelControl1;
		private ConfiguratorAppObject m_oConfigApp;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public WindowControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// SelectedIndexChanged is detached before Clear so any selection change while
				// clearing does not reach children being released, while ReleaseTabControls is
				// detached only after Clear so releases raised while clearing still unhook and
				// dispose child controls.
				tabOrLabelControl1.SelectedIndexChanged -= new System.EventHandler(this.tabOrLabelControl1_SelectedIndexChanged);
				tabOrLabelControl1.Clear();
				tabOrLabelControl1.ReleaseTabControls -= new TabOrLabelControl.ReleaseTabControlsHandler(tabOrLabelControl1_ReleaseTabControls);
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		public void Initialize (AWindowGroup oWG, IDataAccess oIDA,
														BusinessLogic.NumericDisplayParameters NumericDisplayParameters,
														Icon AppIcon, bool bDebug,
														ParadigmPlusAppConfig appConfig,
														bool HideTabs,
														ConfiguratorAppObject oConfigApp)
		{
			tabOrLabelControl1.Initialize(HideTabs, true, false);
			tabOrLabelControl1.ReleaseTabControls += new TabOrLabelControl.ReleaseTabControlsHandler(tabOrLabelControl1_ReleaseTabControls);
			m_oWindowControl = new WindowQuestionControlA();
			m_oWindowControl.Initialize(oWG, oIDA,
																	NumericDisplayParameters,
																	AppIcon, bDebug, appConfig, HideTabs, oConfigApp);
			m_oWindowControl.PropertyChanged += new WindowQuestionControlA.OnPropertyChangeHandler(OnPropertyChanged);
			m_oWindowControl.TabChanged += new WindowQuestionControlA.OnTabChangeHandler(OnTabChanged);

			TabOrLabelControl.TabInfo tab = new TabOrLabelControl.TabInfo(m_oWindowControl, "Units", "Units", Guid.Empty);
			tab.NeedsRefreshing = false;
			tabOrLabelControl1.AddTab(tab);

			// Assigned after the unit control is initialized, which receives the parameter directly,
			// and before the wrap control, so both receive the host's object.
			m_oConfigApp = oConfigApp;
			if (oWG.WSMullsInWindowGroup)
			{
				// -99 matches no selected index, so the mull branches in the selection and release
				// handlers are never taken and the null mull control is never touched; tabs become
				// Units 0 and Wrap 1, against Units 0, Vert Mulls 1 and Wrap 2 otherwise.
				m_iTabIndexMull = -99;
				m_iTabIndexWrap = 1;
				m_oMullControl = null;
			}
			else
			{
				m_iTabIndexMull = 1;
				m_iTabIndexWrap = 2;
				m_oMullControl = new WindowMullControlA();
				m_oMullControl.Initialize(oWG, NumericDisplayParameters, appConfig, HideTabs);
				m_oMullControl.PropertyChanged += new WindowMullControlA.OnPropertyChangeHandler(OnPropertyChanged);
				m_oMullControl.TabChanged += new WindowMullControlA.OnTabChangeHandler(OnMullTabChanged);

				tab = new TabOrLabelControl.TabInfo (m_oMullControl, "Vert Mulls", "Vert Mulls", Guid.Empty);
				tab.NeedsRefreshing = false;
				tabOrLabelControl1.AddTab(tab);
			}
			m_oWrapControl = new WrapQuestionControlA ();
			// The wrap control takes its app config from the window group, not from the appConfig
			// argument.
			m_oWrapControl.Initialize(oWG, NumericDisplayParameters, oWG.ParadigmPlusAppConfig, HideTabs, m_oConfigApp);
			m_oWrapControl.TabChanged += new WrapQuestionControlA.OnTabChangeHandler (OnTabChange);
			m_oWrapControl.PropertyChanged += new WrapQuestionControlA.OnPropertyChangeHandler (OnPropertyChange);

			tab = new TabOrLabelControl.TabInfo(m_oWrapControl, "Wrap", "Wrap", Guid.Empty);
			tab.NeedsRefreshing = false;
			tabOrLabelControl1.AddTab(tab);

			// Attached only after every tab exists, so the handler never sees a selection before
			// all children are created.
			tabOrLabelControl1.SelectedIndexChanged += new System.EventHandler(this.tabOrLabelControl1_SelectedIndexChanged);
		}

		public void Refresh()
		{
			// The fRefreshing checks swallow unit and mull events raised while the children
			// refresh; wrap events go through OnTabChange and OnPropertyChange, which do not check
			// the flag.
			fRefreshing = true;
			if (m_oMullControl != null)
			{
				m_oMullControl.Refresh();
			}
			m_oWindowControl.Refresh();
			m_oWrapControl.Refresh();
			fRefreshing = false;
		}
		public void UpdateMe (Guid gWSID)
		{
			if (m_oMullControl != null)
			{
				m_oMullControl.UpdateMe(gWSID);
			}
			m_oWindowControl.UpdateMe(gWSID);
			m_oWrapControl.Update();
		}

		private void OnTabChange(int ix)
		{
			if (WrapTabChanged != null)
				WrapTabChanged (ix);
		}
		private void OnPropertyChange ()
		{
			if (WrapPropertyChanged != null)
				WrapPropertyChanged ();
		}

		public void SetActiveWrap (System.Guid MullWindowGroupID)
		{
			// The wrap tab is selected after the group is activated; the index check avoids
			// assigning SelectedIndex the value it already holds.
			m_oWrapControl.SetMullGroupActive (MullWindowGroupID);
			if (tabOrLabelControl1.SelectedIndex != m_iTabIndexWrap)
				tabOrLabelControl1.SelectedIndex = m_iTabIndexWrap;
		}
		public void SetActiveMull (Guid MullID)
		{
			// The tab switches only when a mull control exists and reports that it found MullID;
			// otherwise nothing changes.
			if (m_oMullControl != null && m_oMullControl.SetActiveWindowItem(MullID))
			{
				if (tabOrLabelControl1.SelectedIndex != m_iTabIndexMull)
					tabOrLabelControl1.SelectedIndex = m_iTabIndexMull;
			}
		}
		public void SetActiveWindowItem (Guid gID)
		{
			// The unit control is tried first and an ID it rejects falls through to the mull
			// control, so one call can activate an item on either tab.
			if (m_oWindowControl.SetActiveWindowItem(gID))
			{
				if (tabOrLabelControl1.SelectedIndex != m_iTabIndexUnit)
					tabOrLabelControl1.SelectedIndex = m_iTabIndexUnit;
			}
			else
				SetActiveMull(gID);
		}
		public void SelectQuestion (Guid WindowID, Question q)
		{
			m_oWindowControl.SelectQuestion(WindowID, q);
		}
		public void SelectDimension (Guid WindowID, Dimension d)
		{
			m_oWindowControl.SelectDimension(WindowID, d);
		}
		public void SetFocusToFirstWindowItem()
		{
			if (tabOrLabelControl1.SelectedIndex != m_iTabIndexUnit)
				tabOrLabelControl1.SelectedIndex = m_iTabIndexUnit;
			m_oWindowControl.SetFocusToFirstItem();
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowControl));
			this.tabOrLabelControl1 = new WeltaRia.UI.TabOrLabelControl();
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
			// WindowControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tabOrLabelControl1);
			this.Name = "WindowControl";
			this.ResumeLayout(false);

		}
		#endregion

		
		/// <summary>
		/// The three overloads let each child's handler delegate bind to the one whose parameters
		/// match.
		/// </summary>
		private void OnPropertyChanged()
		{
			if (!fRefreshing)
				PropertyChanged(false, false);
		}
		private void OnPropertyChanged(bool WindowDimension)
		{
			if (!fRefreshing)
				PropertyChanged(WindowDimension, false);
		}
		private void OnPropertyChanged(bool WindowDimension, bool ResetGrilleTruncation)
		{
			if (!fRefreshing)
				PropertyChanged(WindowDimension, ResetGrilleTruncation);
		}
		private void OnTabChanged (string sText, Guid gID)
		{
			if (!fRefreshing)
				TabChanged(sText, gID);
		}
		private void OnMullTabChanged (string sText, Guid gID)
		{
			if (!fRefreshing)
				MullTabChanged(sText, gID);
		}
		private void tabOrLabelControl1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// ix is -1 when nothing is selected and then matches no branch; unit and mull tabs let
			// their child apply the selection before raising ShowDrawControl, while the wrap tab
			// raises ShowWrapDrawControl.
			int ix = tabOrLabelControl1.SelectedIndex;
			if (ix == m_iTabIndexUnit)
			{
				m_oWindowControl.ApplyTabSelect();
				ShowDrawControl();
			}
			else if (ix == m_iTabIndexMull)
			{
				m_oMullControl.ApplyTabSelect();
				ShowDrawControl();
			}
			else if (ix == m_iTabIndexWrap)
			{
				ShowWrapDrawControl();
			}

		}

		private void tabOrLabelControl1_ReleaseTabControls(TabOrLabelControl.TabInfo tab)
		{
			if (tab.ControlA != null)
			{
				// The tab's Index is checked against the same index fields used for selection, so
				// the handlers detached are the ones Initialize attached to that tab's child.
				int ix = tab.Index;
				if (ix == m_iTabIndexUnit)
				{
					m_oWindowControl.PropertyChanged -= new WindowQuestionControlA.OnPropertyChangeHandler(OnPropertyChanged);
					m_oWindowControl.TabChanged -= new WindowQuestionControlA.OnTabChangeHandler(OnTabChanged);
				}
				else if (ix == m_iTabIndexMull)
				{
					m_oMullControl.PropertyChanged -= new WindowMullControlA.OnPropertyChangeHandler(OnPropertyChanged);
					m_oMullControl.TabChanged -= new WindowMullControlA.OnTabChangeHandler(OnMullTabChanged);
				}
				else if (ix == m_iTabIndexWrap)
				{
					m_oWrapControl.TabChanged -= new WrapQuestionControlA.OnTabChangeHandler (OnTabChange);
					m_oWrapControl.PropertyChanged -= new WrapQuestionControlA.OnPropertyChangeHandler (OnPropertyChange);
				}
				tab.ControlA.Dispose();
			}
			if (tab.ControlB != null)
			{
				tab.ControlB.Dispose();
			}
		}

	}
}
