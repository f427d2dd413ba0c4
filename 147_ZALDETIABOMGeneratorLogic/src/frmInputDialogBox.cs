using System;
using System.Windows.Forms;

namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// Asks for one value (a connection string when the database can't be reached): InputValue is
    /// shown for editing and holds the text when the dialog closes.
    /// </summary>
    public class frmInputDialogBox : Form
    {
        private TextBox tbxInput = new TextBox();
        private Button btnOK = new Button();

        public frmInputDialogBox()
        {
            Text = "BOM Generator";
            ClientSize = new System.Drawing.Size(420, 60);
            tbxInput.SetBounds(8, 8, 404, 20);
            btnOK.SetBounds(337, 32, 75, 23);
            btnOK.Text = "OK";
            btnOK.DialogResult = DialogResult.OK;
            AcceptButton = btnOK;
            Controls.Add(tbxInput);
            Controls.Add(btnOK);
        }

        public string InputValue
        {
            get { return tbxInput.Text; }
            set { tbxInput.Text = value; }
        }
    }
}
