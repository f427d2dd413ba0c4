// The options dialog shown before the drawing is saved as an image:
// black and white, and whether dimension lines are drawn.
using System.Windows.Forms;

namespace DorroTo.RenderControl
{
	public class FormImageOptions : Form
	{
		private readonly CheckBox checkBoxBlackAndWhite = new CheckBox { Text = "Black and white", Top = 10, Left = 10, Width = 200 };
		private readonly CheckBox checkBoxDimensionLines = new CheckBox { Text = "Dimension lines", Top = 40, Left = 10, Width = 200 };

		public FormImageOptions()
		{
			Text = "Image Options";
			StartPosition = FormStartPosition.CenterParent;
			ClientSize = new System.Drawing.Size(230, 110);
			Button buttonOK = new Button { Text = "OK", Top = 75, Left = 10, DialogResult = DialogResult.OK };
			Button buttonCancel = new Button { Text = "Cancel", Top = 75, Left = 120, DialogResult = DialogResult.Cancel };
			Controls.AddRange(new Control[] { checkBoxBlackAndWhite, checkBoxDimensionLines, buttonOK, buttonCancel });
			AcceptButton = buttonOK;
			CancelButton = buttonCancel;
		}

		public bool BlackAndWhite { get; set; }

		public bool DimensionLines { get; set; }

		/// <summary>Shows the values set before the dialog opens; OK takes the checked values back.</summary>
		public void Initialize()
		{
			checkBoxBlackAndWhite.Checked = BlackAndWhite;
			checkBoxDimensionLines.Checked = DimensionLines;
		}

		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			if (DialogResult == DialogResult.OK)
			{
				BlackAndWhite = checkBoxBlackAndWhite.Checked;
				DimensionLines = checkBoxDimensionLines.Checked;
			}
			base.OnFormClosing(e);
		}
	}
}
