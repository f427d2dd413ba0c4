// FormEditText and FormNameValueContainer, used by ClientInfo here and 214's formNewClient: a dialog editing a
// client's comment or terms text, and one editing the XML fragment of a client's configurator name values or product
// tree tags (as 105's UserSecurityParser keeps it, one element).
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;

namespace ZALDETIA.UserManagement
{
    /// <summary>Edits a text; OK leaves the edited text in EditedText.</summary>
    public class FormEditText : Form
    {
        private readonly TextBox txtText = new TextBox { Multiline = true, ScrollBars = ScrollBars.Vertical, AcceptsReturn = true, Dock = DockStyle.Fill };

        public FormEditText(string text, string caption, Icon icon)
        {
            Text = caption;
            Icon = icon;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(420, 260);
            txtText.Text = text;
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK };
            buttons.Controls.Add(btnCancel);
            buttons.Controls.Add(btnOK);
            Controls.Add(txtText);
            Controls.Add(buttons);
            CancelButton = btnCancel;
        }

        public string EditedText
        {
            get { return txtText.Text; }
        }
    }

    /// <summary>
    /// Edits an XML fragment: the configurator name values (forNameValues) or the product tree tags. OK is taken only
    /// when the text is empty or one well-formed element.
    /// </summary>
    public class FormNameValueContainer : Form
    {
        private readonly TextBox txtXml = new TextBox { Multiline = true, ScrollBars = ScrollBars.Both, WordWrap = false, AcceptsReturn = true, Dock = DockStyle.Fill };

        public FormNameValueContainer(string xml, bool forNameValues)
        {
            Text = forNameValues ? "Configurator Name Values" : "Tree Tags";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(520, 360);
            txtXml.Text = xml;
            FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft };
            Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            Button btnOK = new Button { Text = "OK" };
            btnOK.Click += delegate
            {
                if (IsValidFragment(txtXml.Text))
                    DialogResult = DialogResult.OK;
                else
                    MessageBox.Show(this, "The text is not one XML element.", Text);
            };
            buttons.Controls.Add(btnCancel);
            buttons.Controls.Add(btnOK);
            Controls.Add(txtXml);
            Controls.Add(buttons);
            CancelButton = btnCancel;
        }

        private static bool IsValidFragment(string xml)
        {
            if (string.IsNullOrWhiteSpace(xml))
                return true;
            try
            {
                new XmlDocument().LoadXml(xml);
                return true;
            }
            catch (XmlException)
            {
                return false;
            }
        }

        /// <summary>The edited configurator name values (null when left empty).</summary>
        public string GetConfiguratorNameValueXML()
        {
            return string.IsNullOrWhiteSpace(txtXml.Text) ? null : txtXml.Text.Trim();
        }

        /// <summary>The edited product tree tags (null when left empty).</summary>
        public string GetTreeTagsXML()
        {
            return GetConfiguratorNameValueXML();
        }
    }
}
