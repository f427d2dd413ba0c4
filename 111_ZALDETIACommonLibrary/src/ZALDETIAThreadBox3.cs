// ZALDETIAThreadBox3, used by 269's FormCreateSizingGrids: the modal progress dialog a worker thread writes its status
// lines to through Invoke; the lines stay in a log the user reads and closes with OK (Cancel, where offered, stops the
// work).
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.CommonLibrary
{
    public class ZALDETIAThreadBox3 : Form
    {
        public delegate void UpdateStatusMessageDelegate(string messageText);

        private readonly TextBox txtLog;

        public ZALDETIAThreadBox3(string message, string caption, Icon icon, bool allowCancel)
        {
            txtLog = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill };
            Label lblMessage = new Label { Dock = DockStyle.Top, Text = message, Height = 24 };
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Anchor = AnchorStyles.Top | AnchorStyles.Right };
            Button btnCancel = new Button { Text = "Cancel", Anchor = AnchorStyles.Top | AnchorStyles.Right, Visible = allowCancel };
            btnCancel.Click += (s, e) => { Canceled = true; DialogResult = DialogResult.Cancel; };
            Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 40 };
            buttons.Controls.Add(btnOK);
            buttons.Controls.Add(btnCancel);
            Controls.Add(txtLog);
            Controls.Add(lblMessage);
            Controls.Add(buttons);
            ClientSize = new Size(600, 400);
            btnCancel.Location = new Point(ClientSize.Width - btnCancel.Width - 10, 8);
            btnOK.Location = new Point(btnCancel.Left - btnOK.Width - 6, 8);
            Text = caption;
            if (icon != null)
                Icon = icon;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            AcceptButton = btnOK;
            // The handle is made on the caller's thread so that the worker can Invoke on the dialog before ShowDialog.
            CreateHandle();
            UICreated = true;
        }

        /// <summary>True once the dialog can take Invoke calls.</summary>
        public bool UICreated { get; private set; }

        /// <summary>True once the user pressed Cancel.</summary>
        public bool Canceled { get; private set; }

        /// <summary>Adds one status line to the log.</summary>
        public void SetTextByDelegateOnly(string messageText)
        {
            txtLog.AppendText((messageText ?? string.Empty) + System.Environment.NewLine);
        }
    }
}
