using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.UI;

namespace WeltaRia.DEC
{
	/// <summary>
	/// The dialog a CustomA property row opens to pick a standard (used by the window and window set controls): the
	/// row's standards listed in a StandardControl, OK and Cancel. SelectedStandard is the one the user chose.
	/// </summary>
	public class CustomA : Form
	{
		private StandardControl standardControl1;

		public CustomA(ArrayList values)
		{
			StandardList standards = new StandardList();
			foreach (object value in values)
			{
				if (value is Standard)
				{
					standards.Add(value);
				}
			}
			standardControl1 = new StandardControl();
			standardControl1.Dock = DockStyle.Fill;
			standardControl1.Initialize(standards);

			Button buttonOK = new Button();
			buttonOK.Text = "OK";
			buttonOK.DialogResult = DialogResult.OK;
			Button buttonCancel = new Button();
			buttonCancel.Text = "Cancel";
			buttonCancel.DialogResult = DialogResult.Cancel;
			FlowLayoutPanel buttons = new FlowLayoutPanel();
			buttons.Dock = DockStyle.Bottom;
			buttons.FlowDirection = FlowDirection.RightToLeft;
			buttons.Height = buttonOK.Height + 8;
			buttons.Controls.Add(buttonCancel);
			buttons.Controls.Add(buttonOK);

			Controls.Add(standardControl1);
			Controls.Add(buttons);
			AcceptButton = buttonOK;
			CancelButton = buttonCancel;
			StartPosition = FormStartPosition.CenterParent;
			Size = new Size(400, 300);
		}

		public Standard SelectedStandard
		{
			get { return standardControl1.SelectedStandard; }
		}
	}
}
