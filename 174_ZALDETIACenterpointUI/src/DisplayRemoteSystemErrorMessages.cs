/*
 * Shows a read-only, scrollable list of vendor messages, one per line. The two public constructors
 * turn remote errors, or dealer/vendor messages, into text lines and pass them to the private
 * constructor, which builds the window.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WeltaRia;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Lists the messages a vendor's system sent back (its remote errors, or the dealer/vendor messages of a
    /// quote), one a line, with a Close button.
    /// </summary>
    public class DisplayRemoteSystemErrorMessages : Form
    {
        private readonly TextBox textBoxMessages;

        public DisplayRemoteSystemErrorMessages(Icon icon, RemoteErrorMessageList errors)
            : this(icon, errors.Select(e => e.Message))
        {
        }

        /// <summary>
        /// A message with vendor name X and text Y shows as "X: Y". A message without a name shows
        /// only its text.
        /// </summary>
        public DisplayRemoteSystemErrorMessages(Icon icon, DealerVendorMessageList messages)
            : this(icon, messages.Select(m => string.IsNullOrEmpty(m.DealerVendorName) ? m.Message : m.DealerVendorName + ": " + m.Message))
        {
        }

        private DisplayRemoteSystemErrorMessages(Icon icon, IEnumerable<string> lines)
        {
            Icon = icon;
            Text = "Vendor System Messages";
            StartPosition = FormStartPosition.CenterParent;
            Size = new Size(500, 300);
            textBoxMessages = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill };
            textBoxMessages.Lines = lines.ToArray();
            Button buttonClose = new Button { Text = "&Close", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            Controls.Add(textBoxMessages);
            Controls.Add(buttonClose);
            // Close is both the accept and cancel button, so Enter and Esc both close the dialog
            // with OK.
            AcceptButton = buttonClose;
            CancelButton = buttonClose;
        }
    }
}
