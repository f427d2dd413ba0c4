// The bin location of an assembly (opened by the main control's Set Bin Location): the cart and bin shown as they stand
// and handed back as entered.
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// Shown modally by its caller. Initialize fills the two boxes, and after the dialog closes,
    /// CartLocation and BinLocation return the boxes' text exactly as typed, with no trimming or
    /// checks and empty text included.
    /// </summary>
    public class FormSetBinLocation : System.Windows.Forms.Form
    {
        private readonly TextBox txtCart = new TextBox();
        private readonly TextBox txtBin = new TextBox();

        public FormSetBinLocation()
        {
            Text = "Set Bin Location";
            Size = new Size(300, 160);
            StartPosition = FormStartPosition.CenterParent;
            Controls.Add(new Label { Text = "Cart", Left = 10, Top = 14, Width = 60 });
            txtCart.SetBounds(80, 10, 190, 20);
            Controls.Add(new Label { Text = "Bin", Left = 10, Top = 44, Width = 60 });
            txtBin.SetBounds(80, 40, 190, 20);
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 114, Top = 80 };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 196, Top = 80 };
            // With ShowDialog, OK and Cancel close the form through their DialogResult values, and
            // Enter and Escape press them through AcceptButton and CancelButton.
            Controls.AddRange(new Control[] { txtCart, txtBin, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }

        public void Initialize(string cartLocation, string binLocation)
        {
            txtCart.Text = cartLocation;
            txtBin.Text = binLocation;
        }

        /// <summary>
        /// Read live from the box, so it also holds edits made before Cancel was pressed; the
        /// caller's check of the dialog result decides whether the value is used.
        /// </summary>
        public string CartLocation
        {
            get { return txtCart.Text; }
        }

        public string BinLocation
        {
            get { return txtBin.Text; }
        }
    }
}
