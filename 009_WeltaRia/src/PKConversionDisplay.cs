using System.Drawing;
using System.Windows.Forms;
using WeltaRia.CenterpointResources;

namespace WeltaRia
{
    /// <summary>
    /// Shows the log of a product-knowledge conversion that did not succeed (the text UpdatePKToLatest
    /// hands back) and lets the user accept the converted line anyway (OK) or drop it (Cancel).
    /// Written from its caller, CopyLIToQuoteShared.
    /// </summary>
    public class PKConversionDisplay : Form
    {
        public PKConversionDisplay(string conversionData)
        {
            TextBox txtResults = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill, Text = conversionData ?? string.Empty };
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Anchor = AnchorStyles.Top | AnchorStyles.Right };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Top | AnchorStyles.Right };
            Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 40 };
            buttons.Controls.Add(btnOK);
            buttons.Controls.Add(btnCancel);
            Controls.Add(txtResults);
            Controls.Add(buttons);
            ClientSize = new Size(600, 400);
            btnCancel.Location = new System.Drawing.Point(ClientSize.Width - btnCancel.Width - 10, 8);
            btnOK.Location = new System.Drawing.Point(btnCancel.Left - btnOK.Width - 6, 8);
            Text = Strings.PKConversion;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = MaximizeBox = false;
            AcceptButton = btnOK;
            CancelButton = btnCancel;
        }
    }
}
