using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.QuoteManagement
{
    /// <summary>
    /// Shows an error message too long for a message box (a server's save or order errors) in a read-only,
    /// scrollable box with an OK button.
    /// </summary>
    public class FormViewError : Form
    {
        public FormViewError(string errorMessage)
        {
            Text = "Error";
            StartPosition = FormStartPosition.CenterScreen;
            Size = new Size(500, 320);
            TextBox textBoxError = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill, Text = errorMessage };
            Button buttonOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(textBoxError);
            Controls.Add(buttonOK);
            AcceptButton = buttonOK;
            CancelButton = buttonOK;
        }
    }
}
