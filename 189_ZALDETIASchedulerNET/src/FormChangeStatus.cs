// FormChangeStatus (used by WorkOrderManager.ChangeStatus): asks for a work order's new scheduled status, starting at
// the one given.
using System;
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// Set Status before the form is shown to preselect a status, and read it after OK.
	/// </summary>
	public class FormChangeStatus : Form
	{
		private ComboBox comboStatus = new ComboBox();
		private Button buttonOK = new Button();
		private Button buttonCancel = new Button();

		public FormChangeStatus()
		{
			this.Text = "Change Status";
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.StartPosition = FormStartPosition.CenterParent;
			this.MinimizeBox = this.MaximizeBox = false;
			this.ClientSize = new System.Drawing.Size(260, 76);
			this.comboStatus.DropDownStyle = ComboBoxStyle.DropDownList;
			this.comboStatus.SetBounds(8, 8, 244, 21);
			ArrayList statuses = new ArrayList();
			// Enum.GetValues gives one entry per named member, so members sharing a value would
			// repeat; Contains compares the boxed values and keeps each value once.
			foreach (ScheduledStatus status in Enum.GetValues(typeof(ScheduledStatus)))
				if (!statuses.Contains(status))
					statuses.Add(status);
			this.comboStatus.Items.AddRange(statuses.ToArray());
			this.buttonOK.Text = "OK";
			this.buttonOK.DialogResult = DialogResult.OK;
			this.buttonOK.SetBounds(96, 44, 75, 24);
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.DialogResult = DialogResult.Cancel;
			this.buttonCancel.SetBounds(177, 44, 75, 24);
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.Controls.AddRange(new Control[] { this.comboStatus, this.buttonOK, this.buttonCancel });
		}

		public ScheduledStatus Status
		{
			// A status must have been set or picked before this is read: the cast needs a selected
			// item.
			get { return (ScheduledStatus)this.comboStatus.SelectedItem; }
			set { this.comboStatus.SelectedItem = value; }
		}
	}
}
