// FormViewQuoteHeaderError: baseShipDateControl shows the ship date errors of a quote header in it, modal, with the
// screen's icon.
using System.Drawing;
using System.Windows.Forms;

namespace WeltaRia
{
    public class FormViewQuoteHeaderError : Form
    {
        public FormViewQuoteHeaderError(Icon icon, string errors)
        {
            Icon = icon;
            Text = BaseQuoteHeaderResources.Strings.ShipDate;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(420, 240);
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            var text = new TextBox { Text = errors, Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical, Dock = DockStyle.Fill };
            Controls.Add(text);
            Controls.Add(ok);
            AcceptButton = ok;
        }
    }
}
