/*
 * Shows long text in a modal window. The static Show builds the form, sets the caption and text,
 * shows it owned by Owner, and disposes it once it closes, returning the dialog result. The
 * read-only multi-line box scrolls both ways without wrapping, so long lines stay whole.
 */
using System.Drawing;
using System.Windows.Forms;

namespace ZALDETIA.TELDATORDesigner.Controls.Forms
{
    /// <summary>
    /// A message box whose text scrolls, for long messages such as a model's compile errors
    /// (written from its callers, ModelControl and ComplexModelControl).
    /// </summary>
    public class ScrollableMessageBoxForm : Form
    {
        private TextBox tbxMessage;
        private Button btnOK;

        public ScrollableMessageBoxForm()
        {
            tbxMessage = new TextBox();
            tbxMessage.Multiline = true;
            tbxMessage.ReadOnly = true;
            tbxMessage.ScrollBars = ScrollBars.Both;
            // Without wrapping, long lines get the horizontal scroll bar instead of being broken.
            tbxMessage.WordWrap = false;
            tbxMessage.Dock = DockStyle.Fill;

            btnOK = new Button();
            btnOK.Text = "OK";
            btnOK.DialogResult = DialogResult.OK;
            // OK is added after the text box, so it is docked first along the bottom and the text
            // box fills the rest.
            btnOK.Dock = DockStyle.Bottom;

            Controls.Add(tbxMessage);
            Controls.Add(btnOK);
            AcceptButton = btnOK;
            ClientSize = new Size(500, 350);
            StartPosition = FormStartPosition.CenterParent;
        }

        public static DialogResult Show(IWin32Window Owner, string Caption, string Text)
        {
            using (ScrollableMessageBoxForm oForm = new ScrollableMessageBoxForm())
            {
                oForm.Text = Caption;
                oForm.tbxMessage.Text = Text;
                // This puts the caret at the start with nothing selected.
                oForm.tbxMessage.Select(0, 0);
                // The using block disposes the form after ShowDialog returns, so the result is
                // read before disposal.
                return oForm.ShowDialog(Owner);
            }
        }
    }
}
