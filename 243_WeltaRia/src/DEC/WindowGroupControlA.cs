/*
 * Shows a window group through one WindowGroupControlB placed on a single tab page, re-raising
 * that child's PropertyChanged as its own. Initialize only stores its arguments and picks the tab
 * control or the label by HideTabs; UpdateMe, which must come after it, discards the current page
 * and builds a fresh child from the stored values. Refresh, selection and focus calls reach the
 * child through the first control of a page, so selection needs UpdateMe to have run.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;


using WeltaRia;
using WeltaRia.DEC;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DEC
{
	public class WindowGroupControlA : System.Windows.Forms.UserControl
	{
		public delegate void OnPropertyChangeHandler();
		public event OnPropertyChangeHandler PropertyChanged;
		private AWindowGroup oWG;
		private WeltaRia.Data.IDataAccess oIDA;
		private NumericDisplayParameters m_oNumericDisplayParameters;
		private System.Windows.Forms.Label lblSelected;
		private ParadigmPlusAppConfig AppConfig;
		private ConfiguratorAppObject m_oConfigApp;

		private System.Windows.Forms.TabControl tabControl1;


		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		public WindowGroupControlA()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}
		public void Initialize (AWindowGroup oWG, WeltaRia.Data.IDataAccess oIDA,
														BusinessLogic.NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig appConfig, bool HideTabs,
														ConfiguratorAppObject oConfigApp)
		{
			this.oWG = oWG;
			this.oIDA = oIDA;
			AppConfig = appConfig;
			m_oConfigApp = oConfigApp;
			m_oNumericDisplayParameters = NumericDisplayParameters;
			// Exactly one of the tab control and the label is visible.
			tabControl1.Visible = !HideTabs;
			lblSelected.Visible = HideTabs;
		}
		public void Refresh ()
		{
			if (tabControl1.TabPages.Count > 0)
			{
				((WindowGroupControlB)tabControl1.TabPages[0].Controls[0]).Refresh();
			}

		}
		public void UpdateMe ()
		{
			Clear();
			WindowGroupControlB ctl = new WindowGroupControlB();
			ctl.PropertyChanged += new WindowGroupControlB.OnPropertyChangeHandler(OnPropertyChanged);
			// oWG is passed by reference, so the child can replace the window group this control
			// holds.
			ctl.Initialize(ref oWG, oIDA, m_oNumericDisplayParameters, AppConfig, m_oConfigApp);
			// The child is docked to fill its tab page so it lies in the page's visible area and
			// resizes with this control.
			ctl.Dock = DockStyle.Fill;
			ctl.Update();
			ctl.Visible = true;

			System.Windows.Forms.TabPage tabPage = new System.Windows.Forms.TabPage();
			tabPage.Name = "tabPage1";
			tabPage.UseVisualStyleBackColor = true;
			tabPage.ImageIndex = -1;
			// The page title is copied from the label text at the moment the page is built.
			tabPage.Text = lblSelected.Text;
			tabPage.Controls.Add(ctl);
			tabControl1.TabPages.Add(tabPage);
		}

		public void SelectQuestion (Question q)
		{
			((WindowGroupControlB)tabControl1.TabPages[0].Controls[0]).SelectQuestion(q);
		}
		public void SelectDimension (Dimension d)
		{
			((WindowGroupControlB)tabControl1.TabPages[0].Controls[0]).SelectDimension(d);
		}
		public void SetFocusToFirstItem ()
		{
			// Any failure, such as no selected page giving index -1, is swallowed, so the call
			// then does nothing.
			try
			{
				((WindowGroupControlB)tabControl1.TabPages[tabControl1.SelectedIndex].Controls[0]).SetFocusToFirstItem();
			}
			catch {}
		}

		private void Clear()
		{
			foreach (TabPage tab in tabControl1.TabPages)
			{
				WindowGroupControlB ctl = (WindowGroupControlB)tab.Controls[0];
				// The handler is detached before disposal so the disposed child keeps no reference
				// back to this control.
				ctl.PropertyChanged -= new WindowGroupControlB.OnPropertyChangeHandler(OnPropertyChanged);
				ctl.Dispose();
				this.Controls.Remove(ctl);
			}
			tabControl1.TabPages.Clear();
		}
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// The child is detached and disposed before the stored references are dropped.
				if (tabControl1.TabPages.Count > 0)
					Clear();
				if (oWG != null)
					oWG = null;
				if (oIDA != null)
					oIDA = null;
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		// Required method for Designer support - do not modify
		// the contents of this method with the code editor.
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WindowGroupControlA));
			this.lblSelected = new System.Windows.Forms.Label();
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.SuspendLayout();
			// 
			// lblSelected
			// 
			resources.ApplyResources(this.lblSelected, "lblSelected");
			this.lblSelected.BackColor = System.Drawing.SystemColors.Highlight;
			this.lblSelected.ForeColor = System.Drawing.SystemColors.HighlightText;
			this.lblSelected.Name = "lblSelected";
			// 
			// tabControl1
			// 
			resources.ApplyResources(this.tabControl1, "tabControl1");
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			// 
			// WindowGroupControlA
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.tabControl1);
			this.Controls.Add(this.lblSelected);
			this.Name = "WindowGroupControlA";
			this.ResumeLayout(false);

		}
		#endregion

		private void OnPropertyChanged()
		{
			if (PropertyChanged != null)
				PropertyChanged();
		}
	}
}
