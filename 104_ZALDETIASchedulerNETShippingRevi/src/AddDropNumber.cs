// AddDropNumber, used by AddEditShipmentControl's drop number menu: asks for the drop number of the selected work order
// groups, starting from the highest they hold.
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    public class AddDropNumber : Form
    {
        /// <summary>
        /// NumericUpDown defaults to a minimum of 0, so negative drop numbers cannot be entered.
        /// </summary>
        private readonly NumericUpDown nudDropNumber = new NumericUpDown();

        public AddDropNumber()
        {
            this.Text = "Drop Number";
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.StartPosition = FormStartPosition.CenterParent;
            this.ClientSize = new System.Drawing.Size(220, 70);
            // Raising the default maximum of 100 to int.MaxValue keeps every value within int
            // range for the cast in DropNumber.
            nudDropNumber.Maximum = int.MaxValue;
            nudDropNumber.SetBounds(10, 10, 200, 20);
            Button btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.DialogResult = DialogResult.OK;
            btnOK.SetBounds(54, 40, 75, 23);
            Button btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(135, 40, 75, 23);
            // The buttons' DialogResult values close the form, and AcceptButton and CancelButton
            // map Enter and Escape to them.
            this.Controls.AddRange(new Control[] { nudDropNumber, btnOK, btnCancel });
            this.AcceptButton = btnOK;
            this.CancelButton = btnCancel;
        }

        public void Initialize(int dropNumber)
        {
            // The Value setter throws ArgumentOutOfRangeException outside 0 to int.MaxValue, so a
            // negative dropNumber fails here.
            nudDropNumber.Value = dropNumber;
        }

        public int DropNumber
        {
            // Value stays within 0 and int.MaxValue, so the cast does not overflow.
            get { return (int)nudDropNumber.Value; }
        }
    }
}
