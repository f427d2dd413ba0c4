// FormSideBySideNumberWide, used by FormSideBySideWindowSets (the custom mulling grid) and 193's room configurator grid:
// before a window set takes the cells chosen for it, its layout questions are asked here. The grid's cells give the unit
// its size in units, so the number wide question is not shown; in the room configurator several cells take either one
// unit across them or a unit in each.
using System;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.Data;

namespace WeltaRia.UI
{
	/// <summary>
	/// Asks the layout questions of one window set added to the custom mulling grid.
	/// </summary>
	public class FormSideBySideNumberWide : Form
	{
		/// <summary>Where the dialog is opened from.</summary>
		public enum SideBySideNumberWideContext { CustomMullingGrid, RoomConfigurator }

		private AWindowset m_oWS;
		private bool m_bOfferUnitInEachCell;
		private CustomControl customControl1;
		private CheckBox chkUnitInEachCell;
		private Button btnOK;
		private Button btnCancel;

		public FormSideBySideNumberWide(Icon icon, int windowSetID, IDataAccess dataAccess, int numberHigh, int numberWide, SideBySideNumberWideContext context, ParadigmPlusAppConfig appConfig)
		{
			InitializeComponent();
			this.Icon = icon;
			m_oWS = (AWindowset)dataAccess.GetWindowSet(windowSetID, false);
			customControl1.Initialize(m_oWS, false, null, false, null, null);
			m_bOfferUnitInEachCell = context == SideBySideNumberWideContext.RoomConfigurator && numberHigh * numberWide > 1;
			chkUnitInEachCell.Visible = m_bOfferUnitInEachCell;
			// Nothing to ask: the caller takes the answers as they are without showing the dialog.
			DisplayUI = m_bOfferUnitInEachCell || (m_oWS.ShowLayoutQuestions && customControl1.HasAnyQuestionsOtherThanNumberWide);
		}

		/// <summary>True when the window set has layout questions to ask.</summary>
		public bool DisplayUI { get; private set; }

		/// <summary>True when each selected cell takes its own unit rather than one unit across them.</summary>
		public bool UnitInEachSelectedCellIsSelected
		{
			get { return m_bOfferUnitInEachCell && chkUnitInEachCell.Checked; }
		}

		/// <summary>The window set's layout questions with the answers given.</summary>
		public QuestionList AnsweredLayoutQuestions
		{
			get { return m_oWS.LayoutQuestions; }
		}

		private void InitializeComponent()
		{
			this.customControl1 = new CustomControl();
			this.btnOK = new Button();
			this.btnCancel = new Button();
			this.chkUnitInEachCell = new CheckBox();
			this.SuspendLayout();
			this.chkUnitInEachCell.Text = "A unit in each selected cell";
			this.chkUnitInEachCell.AutoSize = true;
			this.chkUnitInEachCell.Location = new System.Drawing.Point(8, 306);
			this.customControl1.Dock = DockStyle.Top;
			this.customControl1.Height = 300;
			this.btnOK.DialogResult = DialogResult.OK;
			this.btnOK.Text = "OK";
			this.btnOK.Location = new System.Drawing.Point(160, 336);
			this.btnCancel.DialogResult = DialogResult.Cancel;
			this.btnCancel.Text = "Cancel";
			this.btnCancel.Location = new System.Drawing.Point(245, 336);
			this.AcceptButton = this.btnOK;
			this.CancelButton = this.btnCancel;
			this.ClientSize = new Size(330, 370);
			this.Controls.Add(this.customControl1);
			this.Controls.Add(this.btnOK);
			this.Controls.Add(this.btnCancel);
			this.Controls.Add(this.chkUnitInEachCell);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Layout Questions";
			this.ResumeLayout(false);
		}
	}
}
