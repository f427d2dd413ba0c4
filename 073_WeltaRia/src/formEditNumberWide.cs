// formEditNumberWide, used by formUnitTest (the Edit Number Wide button): a dialog that shows a unit's number wide and
// gives back the one the user sets.
using System.Windows.Forms;

namespace WeltaRia
{
	public class formEditNumberWide : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.NumericUpDown numNumberWide;
		private System.Windows.Forms.Button butOK;
		private System.Windows.Forms.Button butCancel;

		public formEditNumberWide(int NumberWide)
		{
			InitializeComponent();
			// The control's Minimum is 1 and its Maximum keeps the default of 100; a value outside
			// that range throws here instead of being clamped.
			numNumberWide.Value = NumberWide;
		}

		/// <summary>
		/// The number wide the dialog closed with.
		/// </summary>
		public int NumberWide
		{
			// Cancel does not reset the control, so this value means something only after the
			// dialog returned OK.
			get { return (int)numNumberWide.Value; }
		}

		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.numNumberWide = new System.Windows.Forms.NumericUpDown();
			this.butOK = new System.Windows.Forms.Button();
			this.butCancel = new System.Windows.Forms.Button();
			this.label1.Text = "Number Wide:";
			this.label1.SetBounds(12, 15, 90, 20);
			this.numNumberWide.Minimum = 1;
			this.numNumberWide.SetBounds(105, 12, 80, 20);
			this.butOK.Text = "OK";
			this.butOK.DialogResult = DialogResult.OK;
			this.butOK.SetBounds(30, 45, 75, 23);
			this.butCancel.Text = "Cancel";
			this.butCancel.DialogResult = DialogResult.Cancel;
			this.butCancel.SetBounds(110, 45, 75, 23);
			this.Controls.AddRange(new Control[] { this.label1, this.numNumberWide, this.butOK, this.butCancel });
			this.AcceptButton = this.butOK;
			this.CancelButton = this.butCancel;
			this.ClientSize = new System.Drawing.Size(200, 80);
			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.StartPosition = FormStartPosition.CenterParent;
			this.Text = "Edit Number Wide";
			this.Name = "formEditNumberWide";
		}
	}
}
