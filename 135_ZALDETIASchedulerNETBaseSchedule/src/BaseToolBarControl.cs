/*
 * Wraps a ToolStrip of buttons so a host screen can react to clicks through events instead of
 * touching the buttons directly. Each click handler raises its matching event only when something
 * has subscribed. Initialize must be called after construction: it looks up the user's rights and
 * enables the XML, Paperwork and Barcoding buttons to match, and until then those three stay
 * disabled. The Set… methods show, hide, enable or disable single buttons, and AddItem/AddItems
 * append extra items to the strip.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	public partial class BaseToolBarControl : UserControl
	{
		#region Fields

		/// <summary>
		/// These flags start false, so their buttons are disabled until a security lookup grants
		/// access.
		/// </summary>
		private bool m_bButtonXml;
		private bool m_bButtonReports;
		private bool m_bButtonBarcoding;
		/// <summary>
		/// Assigned only by Initialize and may stay null, in which case no security lookup happens.
		/// </summary>
		private clsApplicationObject m_clsAppObject;

		#endregion

		#region Events

		/// <summary>
		/// These three events are raised with no arguments, while the EventHandler events pass on
		/// the clicked button as sender along with its EventArgs.
		/// </summary>
		public event DisplayReportsEventHandler ReportButtonClick;
		public event ExportReportXmlEventHandler ReportXmlButtonClick;
		public event ModelEventHandler ModelButtonClick;
		public event EventHandler RefreshClick;
		public event EventHandler BarcodingClick;
		public event EventHandler ReleaseClick;
		public event EventHandler CompleteClick;
		public event EventHandler MoveUpClick;
		public event EventHandler MoveDownClick;
		public event RunMachinesEventHandler RunMachinesEvent;

		#endregion

		public BaseToolBarControl()
		{
			InitializeComponent();
		}

		#region Initialize()
		/// <summary>
		/// Stores the application object and applies the user's security to the toolbar buttons.
		/// </summary>
		/// <param name="ClsAppObject">The main application object</param>
		public void Initialize(clsApplicationObject ClsAppObject)
		{
			m_clsAppObject = ClsAppObject;
			SetUserSecurity();
		}
		#endregion

		#region Security

		private void SetUserSecurity()
		{
			// Applies the current flags before the lookups. On a first call they are still false,
			// so the three buttons start out disabled.
			SetSecurityToControl();
			// With a null application object the flags keep their earlier values, and the second
			// apply below repeats them unchanged.
			if (m_clsAppObject != null)
			{
				m_bButtonXml = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPSchXML");
				m_bButtonReports = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPSchPaperWork");
				m_bButtonBarcoding = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPSchBarCode");
			}
			// Applies the looked-up rights, which also covers a repeat Initialize call that
			// revokes a right.
			SetSecurityToControl();
		}

		private void SetSecurityToControl()
		{
			ToolStripButtonXml.Enabled = m_bButtonXml;
			ToolStripButtonReports.Enabled = m_bButtonReports;
			ToolStripButtonBarcoding.Enabled = m_bButtonBarcoding;
		}

		#endregion

		#region Visibility

		/// <summary>
		/// Visibility is separate from Enabled. Showing the XML button does not enable it when
		/// security denied the right.
		/// </summary>
		public void SetXmlVisibility(bool Visible)
		{
			ToolStripButtonXml.Visible = Visible;
		}

		public void SetReportsVisibility(bool Visible)
		{
			ToolStripButtonReports.Visible = Visible;
		}

		public void SetReleaseVisibility(bool Visible)
		{
			btnRelease.Visible = Visible;
		}

		public void SetReleaseEnabled(bool Enabled)
		{
			btnRelease.Enabled = Enabled;
		}

		public void SetCompleteVisibility(bool Visible)
		{
			btnComplete.Visible = Visible;
		}

		public void SetCompleteEnabled(bool Enabled)
		{
			btnComplete.Enabled = Enabled;
		}

		public void SetMoveUpVisibility(bool Visible)
		{
			btnUp.Visible = Visible;
		}

		public void SetMoveDownVisibility(bool Visible)
		{
			btnDown.Visible = Visible;
		}

		public void SetMachinesVisibility(bool Visible)
		{
			tsbtnMachines.Visible = Visible;
		}

		#endregion

		#region Button Handlers

		private void ToolStripButtonXml_Click(object sender, EventArgs e)
		{
			// The null check makes a click with no subscriber do nothing instead of throwing.
			if (ReportXmlButtonClick != null)
				ReportXmlButtonClick();
		}

		private void ToolStripButtonReports_Click(object sender, EventArgs e)
		{
			if (ReportButtonClick != null)
				ReportButtonClick();
		}

		private void ToolStripButtonModel_Click(object sender, EventArgs e)
		{
			if (ModelButtonClick != null)
				ModelButtonClick();
		}

		private void ToolStripButtonRefresh_Click(object sender, EventArgs e)
		{
			if (RefreshClick != null)
				RefreshClick(sender, e);
		}

		private void ToolStripButtonBarcoding_Click(object sender, EventArgs e)
		{
			if (BarcodingClick != null)
				BarcodingClick(sender, e);
		}

		private void btnComplete_Click(object sender, EventArgs e)
		{
			if (CompleteClick != null)
				CompleteClick(sender, e);
		}

		private void btnRelease_Click(object sender, EventArgs e)
		{
			if (ReleaseClick != null)
				ReleaseClick(sender, e);
		}

		private void btnUp_Click(object sender, EventArgs e)
		{
			if (MoveUpClick != null)
				MoveUpClick(sender, e);
		}

		private void btnDown_Click(object sender, EventArgs e)
		{
			if (MoveDownClick != null)
				MoveDownClick(sender, e);
		}

		/// <summary>
		/// Always raises RunMachinesEvent from WIP.
		/// </summary>
		private void tsbtnMachines_Click(object sender, EventArgs e)
		{
			if (RunMachinesEvent != null)
				RunMachinesEvent(ScheduleControlSource.FromWIP);
		}

		#endregion

		#region Items

		/// <summary>
		/// New items go after the ten designer buttons, and their clicks are not routed through
		/// this control's events.
		/// </summary>
		public void AddItem(ToolStripItem item)
		{
			ToolStrip1.Items.Add(item);
		}

		public void AddItems(ToolStripItem[] items)
		{
			ToolStrip1.Items.AddRange(items);
		}

		#endregion
	}
}
