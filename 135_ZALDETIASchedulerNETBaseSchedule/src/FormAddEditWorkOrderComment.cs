// A work order's comment (opened by the list's Add/Edit Comment): the comment as it stands, saved as edited on OK.
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    public class FormAddEditWorkOrderComment : System.Windows.Forms.Form
    {
        private readonly TextBox txtComment = new TextBox();
        private BaseDataAccess m_oDataAccess;
        private string m_sWorkOrderID;

        public FormAddEditWorkOrderComment()
        {
            Text = "Work Order Comment";
            Size = new Size(420, 240);
            StartPosition = FormStartPosition.CenterParent;
            txtComment.Name = "txtComment";
            txtComment.Multiline = true;
            txtComment.Dock = DockStyle.Fill;
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 34 };
            Button btnOK = new Button { Text = "OK", Name = "btnOK", DialogResult = DialogResult.OK, Left = 236, Top = 5 };
            // The comment is written on the OK click itself, before the dialog closes with
            // DialogResult.OK. Initialize must have run first, or m_oDataAccess is still null
            // here.
            btnOK.Click += delegate { m_oDataAccess.UpdateWorkOrderComment(m_sWorkOrderID, txtComment.Text); };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Left = 318, Top = 5 };
            pnlButtons.Controls.Add(btnOK);
            pnlButtons.Controls.Add(btnCancel);
            Controls.Add(txtComment);
            Controls.Add(pnlButtons);
            // Escape triggers Cancel, which closes the form without writing the comment.
            CancelButton = btnCancel;
        }

        /// <summary>
        /// Keeps the data access and work order ID for the OK handler and fills the box with the
        /// stored comment, so pressing OK without changes writes the same text back.
        /// </summary>
        public void Initialize(BaseDataAccess oDataAccess, string workOrderID)
        {
            m_oDataAccess = oDataAccess;
            m_sWorkOrderID = workOrderID;
            txtComment.Text = oDataAccess.GetWorkOrderComment(workOrderID);
        }
    }
}
