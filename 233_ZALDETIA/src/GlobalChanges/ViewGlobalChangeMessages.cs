/*
 * A dialog that joins an error message, the message elements of an XML fragment and update text in
 * one rich text box. It also opens a fixed help topic on F1. The constructor only stores the
 * strings. The Load handler, wired up in the designer code, builds the text when the form loads.
 */
using System;
using System.IO;
using System.Xml;
using System.Windows.Forms;
using System.Drawing;

namespace ZALDETIA.GlobalChanges
{
    public partial class ViewGlobalChangeMessages : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        /// <summary>
        /// Page inside the .chm. Because HelpNavigator.Topic is set, help opens this page directly.
        /// </summary>
        private const string HELP_FILE_TOPIC = "CenterPoint/Global_Changes/Global_Change_Series_Status_Form.htm";
        private string LimitationsXML { get; set; }
        private string PKUpdateMessages { get; set; }
        private string ErrorMessage { get; set; }

        public ViewGlobalChangeMessages(string LimitationsXML, string PKUpdateMessages, 
            string ErrorMessage, string FormTitle, Icon FormIcon)
        {
            this.InitializeComponent();
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = ViewGlobalChangeMessages.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword((Control)this, ViewGlobalChangeMessages.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator((Control)this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp((Control)this, true);
            this.Text = FormTitle;
            this.Icon = FormIcon;
            this.LimitationsXML = LimitationsXML;
            this.PKUpdateMessages = PKUpdateMessages;
            this.ErrorMessage = ErrorMessage;
        }

        private void ViewGlobalChangeLimit_Load(object sender, EventArgs e)
        {
            string Limitation = string.Empty;
            // The error and each message are followed by a blank line. The update text comes last,
            // with no gap after it.
            if (String.IsNullOrEmpty(this.ErrorMessage) == false)
            {
                Limitation += this.ErrorMessage + Environment.NewLine + Environment.NewLine;
            }
            if (String.IsNullOrEmpty(this.LimitationsXML) == false)
            {
                XmlReaderSettings settings1 = new XmlReaderSettings();
                // Fragment conformance accepts several top-level elements, which a document-level
                // reader would reject.
                settings1.ConformanceLevel = ConformanceLevel.Fragment;
                XmlReader reader1 = XmlReader.Create(new StringReader(this.LimitationsXML), settings1);
                // ReadToFollowing finds message elements at any depth. ReadElementContentAsString
                // moves past each one, so "<message>A</message><message>B</message>" yields A and
                // B, each followed by a blank line.
                while (reader1.ReadToFollowing("message"))
                {
                    string message = reader1.ReadElementContentAsString();
                    Limitation += message + Environment.NewLine + Environment.NewLine;
                }
            }
            if (String.IsNullOrEmpty(this.PKUpdateMessages) == false)
            {
                Limitation += this.PKUpdateMessages;
            }
            // This sets Text rather than Rtf, so any RTF markup in the strings appears as literal
            // text.
            this.richTextBox1.Text = Limitation;
        }
    }
}
