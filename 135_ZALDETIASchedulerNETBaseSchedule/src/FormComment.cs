// The hold's comment (opened by the main control's hold): the comment the items are held with, shown as it stands and
// handed back as edited.
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class FormComment : System.Windows.Forms.Form
    {
        private readonly TextBox txtComment = new TextBox();

        public FormComment(string comment)
        {
            Text = "Hold Comment";
            Size = new Size(420, 220);
            StartPosition = FormStartPosition.CenterParent;
            txtComment.Multiline = true;
            txtComment.Dock = DockStyle.Fill;
            txtComment.Text = comment;
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 34 };
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Left = 236, Top = 5 };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 318, Top = 5 };
            pnlButtons.Controls.Add(btnOK);
            pnlButtons.Controls.Add(btnCancel);
            Controls.Add(txtComment);
            Controls.Add(pnlButtons);
            CancelButton = btnCancel;
        }

        public string Comment
        {
            get { return txtComment.Text; }
        }
    }
}
