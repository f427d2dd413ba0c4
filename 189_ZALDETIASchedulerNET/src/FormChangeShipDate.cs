// FormChangeShipDate (used by WorkOrderManager's ship, completion, load and start date changes): asks for a date, and
// with communication notes on, the notes sent with the change.
using System;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET
{
	public class FormChangeShipDate : Form
	{
		private Label labelDate = new Label();
		private DateTimePicker dtDate = new DateTimePicker();
		private Label labelNotes = new Label();
		private TextBox textNotes = new TextBox();
		private Button buttonOK = new Button();
		private Button buttonCancel = new Button();

		public FormChangeShipDate(bool bCommunicationNotes)
		{
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.StartPosition = FormStartPosition.CenterParent;
			this.MinimizeBox = this.MaximizeBox = false;
			this.ClientSize = new System.Drawing.Size(320, bCommunicationNotes ? 170 : 80);
			this.labelDate.SetBounds(8, 12, 120, 20);
			this.dtDate.SetBounds(130, 8, 180, 20);
			this.labelNotes.SetBounds(8, 40, 300, 16);
			this.labelNotes.Text = "Communication notes:";
			this.textNotes.SetBounds(8, 58, 302, 70);
			this.textNotes.Multiline = true;
			this.labelNotes.Visible = this.textNotes.Visible = bCommunicationNotes;
			this.buttonOK.Text = "OK";
			this.buttonOK.DialogResult = DialogResult.OK;
			this.buttonOK.SetBounds(154, this.ClientSize.Height - 32, 75, 24);
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.DialogResult = DialogResult.Cancel;
			this.buttonCancel.SetBounds(235, this.ClientSize.Height - 32, 75, 24);
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.Controls.AddRange(new Control[] { this.labelDate, this.dtDate, this.labelNotes, this.textNotes, this.buttonOK, this.buttonCancel });
		}

		public string LabelText
		{
			get { return this.labelDate.Text; }
			set { this.labelDate.Text = value; }
		}

		public string FormTitle
		{
			get { return this.Text; }
			set { this.Text = value; }
		}

		public DateTime SelectedDate
		{
			get { return this.dtDate.Value; }
			set { this.dtDate.Value = value; }
		}

		/// <summary>The notes sent with a changed ship date; empty when the form offers none.</summary>
		public string CommunicationNotes
		{
			get { return this.textNotes.Visible ? this.textNotes.Text : string.Empty; }
		}

		/// <summary>Hides the date, for when the form only collects a note.</summary>
		public void HideDateTimePicker()
		{
			this.labelDate.Visible = this.dtDate.Visible = false;
		}
	}
}
