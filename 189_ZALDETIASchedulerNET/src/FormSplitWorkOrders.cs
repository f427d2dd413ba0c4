// FormSplitWorkOrders (used by WorkOrderManager's split of a work order that is not split per unit): lists the order's
// units and the user checks those that go to a new work order.
using System.Collections;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
	public class FormSplitWorkOrders : Form
	{
		private Label labelUnits = new Label();
		private CheckedListBox listUnits = new CheckedListBox();
		private Button buttonOK = new Button();
		private Button buttonCancel = new Button();

		public FormSplitWorkOrders(WorkOrder order)
		{
			this.Text = "Split WorkOrder #" + order.WorkOrderNumber;
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.StartPosition = FormStartPosition.CenterParent;
			this.MinimizeBox = this.MaximizeBox = false;
			this.ClientSize = new System.Drawing.Size(260, 240);
			this.labelUnits.Text = "Units to move to a new work order:";
			this.labelUnits.SetBounds(8, 8, 244, 16);
			this.listUnits.CheckOnClick = true;
			this.listUnits.SetBounds(8, 28, 244, 170);
			for (int i = 1; i <= order.WorkOrderQty; i++)
				this.listUnits.Items.Add(i);
			this.listUnits.ItemCheck += new ItemCheckEventHandler(listUnits_ItemCheck);
			this.buttonOK.Text = "OK";
			this.buttonOK.DialogResult = DialogResult.OK;
			this.buttonOK.Enabled = false;
			this.buttonOK.SetBounds(96, 208, 75, 24);
			this.buttonCancel.Text = "Cancel";
			this.buttonCancel.DialogResult = DialogResult.Cancel;
			this.buttonCancel.SetBounds(177, 208, 75, 24);
			this.AcceptButton = this.buttonOK;
			this.CancelButton = this.buttonCancel;
			this.Controls.AddRange(new Control[] { this.labelUnits, this.listUnits, this.buttonOK, this.buttonCancel });
		}

		/// <summary>A split moves at least one unit and leaves at least one.</summary>
		private void listUnits_ItemCheck(object sender, ItemCheckEventArgs e)
		{
			int count = this.listUnits.CheckedItems.Count + (e.NewValue == CheckState.Checked ? 1 : -1);
			this.buttonOK.Enabled = count > 0 && count < this.listUnits.Items.Count;
		}

		/// <summary>The numbers (1 to the order's quantity) of the units checked.</summary>
		public ArrayList ArrayListNumber
		{
			get { return new ArrayList(this.listUnits.CheckedItems); }
		}
	}
}
