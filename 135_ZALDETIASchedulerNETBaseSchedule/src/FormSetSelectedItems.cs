// A number set by the user (opened by the release's "Change Print Quantity"): shows the current number under the
// caller's caption and label and hands back the one chosen on OK.
using System;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// The caller sets FormText and Label, calls Initialize, shows the dialog and reads
    /// SelectedItems when it returns OK; FormText and Label are write-only.
    /// </summary>
    public class FormSetSelectedItems : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label lblItems;
        private System.Windows.Forms.NumericUpDown nudItems;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;

        public FormSetSelectedItems()
        {
            lblItems = new Label();
            lblItems.SetBounds(12, 15, 120, 20);
            nudItems = new NumericUpDown();
            nudItems.Name = "nudItems";
            // The minimum stays at the control's default of 0, and a maximum of int.MaxValue keeps
            // every value within the int range that SelectedItems casts to.
            nudItems.Maximum = int.MaxValue;
            nudItems.SetBounds(140, 12, 80, 20);
            btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "OK";
            btnOK.DialogResult = DialogResult.OK;
            btnOK.SetBounds(60, 45, 75, 23);
            btnCancel = new Button();
            btnCancel.Text = "Cancel";
            btnCancel.DialogResult = DialogResult.Cancel;
            btnCancel.SetBounds(145, 45, 75, 23);
            Controls.AddRange(new Control[] { lblItems, nudItems, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ClientSize = new System.Drawing.Size(235, 80);
        }

        public void Initialize(int selectedItems)
        {
            // Setting Value below Minimum would throw ArgumentOutOfRangeException, so negatives
            // are clamped first: -3 shows as 0, while 12 shows as 12.
            nudItems.Value = Math.Max(0, selectedItems);
        }

        public string FormText
        {
            set { Text = value; }
        }

        public string Label
        {
            set { lblItems.Text = value; }
        }

        public int SelectedItems
        {
            // Reads the current value whether or not OK was pressed; the cast cannot overflow
            // because Maximum is int.MaxValue.
            get { return (int)nudItems.Value; }
        }
    }
}
