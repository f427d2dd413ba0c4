// FormChangeShipMethod (used by WorkOrderManager.ChangeShipMethod): asks for a ship method, out of those the data
// access holds.
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// Set LabelText and FormTitle before the form is shown; after OK, read ShippingMethod.
	/// </summary>
	public class FormChangeShipMethod : Form
	{
		private Label labelMethod = new Label();
		private ComboBox comboMethod = new ComboBox();
		private Button buttonOK = new Button();
		private Button buttonCancel = new Button();

		public FormChangeShipMethod(BaseDataAccess oDataAccess)
		{
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.StartPosition = FormStartPosition.CenterParent;
			this.MinimizeBox = this.MaximizeBox = false;
			this.ClientSize = new System.Drawing.Size(320, 76);
			this.labelMethod.SetBounds(8, 12, 120, 20);
			// DropDownList allows only the listed methods, and DisplayMember shows each item's
			// Name property.
			this.comboMethod.DropDownStyle = ComboBoxStyle.DropDownList;
			this.comboMethod.DisplayMember = "Name";
			this.comboMethod.SetBounds(130, 8, 180, 21);
			// The list is read once, here, in the order the data access returns it; methods added
			// later appear only in a newly built form.
			this.comboMethod.Items.AddRange(oDataAccess.GetAllShippingMethods().ToArray());
			// The first method is preselected so that OK without a pick still gives one; with an
			// empty list nothing is selected.
			if (this.comboMethod.Items.Count > 0)
				this.comboMethod.SelectedIndex = 0;
			this.buttonOK.Text = "OK";
			this.buttonOK.DialogResult = DialogResult.OK;
			this.buttonOK.SetBounds(154, 44, 75, 24);
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.DialogResult = DialogResult.Cancel;
			this.buttonCancel.SetBounds(235, 44, 75, 24);
			// Enter acts as OK and Esc as Cancel; each button's DialogResult closes a modal dialog
			// with that result.
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.Controls.AddRange(new Control[] { this.labelMethod, this.comboMethod, this.buttonOK, this.buttonCancel });
		}

		public string LabelText
		{
			get { return this.labelMethod.Text; }
			set { this.labelMethod.Text = value; }
		}

		public string FormTitle
		{
			get { return this.Text; }
			set { this.Text = value; }
		}

		/// <summary>The ship method chosen; null when there is none to choose.</summary>
		public ShippingMethod ShippingMethod
		{
			get { return (ShippingMethod)this.comboMethod.SelectedItem; }
		}
	}
}
