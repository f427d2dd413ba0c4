// FormLineItemNotes, used by the notes column of the selected quote data grid, which opens it for one line. One box
// for each note the configuration shows at line level; OK writes the edited
// notes back into the line's LINotes, in the form the quote's notes have (a root holding note1 to note6, each with its
// text, lastmodifieddatetime and lastmodifiedusername), the form the history reads.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.CenterpointUI
{
    public class FormLineItemNotes : Form
    {
        private readonly clsApplicationObject m_oAppObject;
        private readonly clsLineItem m_oLineItem;
        private readonly List<NoteRuntimeInformation> m_oNotes;
        private readonly TextBox[] m_atxtNotes;
        private readonly bool m_bReadOnly;

        public FormLineItemNotes(Icon icon, clsApplicationObject appObject, clsLineItem lineItem, clsQuotation quote,
            List<NoteRuntimeInformation> notes, clsLineItemMaster lineItemMaster, AProgrammingPoints programmingPoints)
        {
            m_oAppObject = appObject;
            m_oLineItem = lineItem;
            m_oNotes = notes;
            m_atxtNotes = new TextBox[notes.Count];

            Icon = icon;
            Text = appObject.AppConfig.NotesDisplayName;
            StartPosition = FormStartPosition.CenterParent;
            Size = new Size(480, 420);

            // A line past its last revision date, or waiting for engineering, shows why and keeps its notes as they are.
            string disabledMessage = appObject.GetLineItemNotesAreDisabledMessage(quote, lineItemMaster, lineItem);
            m_bReadOnly = !string.IsNullOrEmpty(disabledMessage);

            Panel buttons = new Panel { Dock = DockStyle.Bottom, Height = 36 };
            Button cancel = new Button { Text = CenterpointUIResources.Strings.Cancel, DialogResult = DialogResult.Cancel, Anchor = AnchorStyles.Top | AnchorStyles.Right };
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Anchor = AnchorStyles.Top | AnchorStyles.Right };
            cancel.Location = new Point(buttons.Width - cancel.Width - 8, 6);
            ok.Location = new Point(cancel.Left - ok.Width - 8, 6);
            ok.Click += new EventHandler(OnOkClick);
            buttons.Controls.Add(ok);
            buttons.Controls.Add(cancel);
            AcceptButton = ok;
            CancelButton = cancel;

            Panel boxes = new Panel { Dock = DockStyle.Fill, AutoScroll = true };
            XmlDocument doc = LoadNotes(lineItem.LINotes);
            for (int i = notes.Count - 1; i >= 0; i--)
            {
                if (!notes[i].IsVisible)
                    continue;
                XmlNode node = doc.DocumentElement.SelectSingleNode("note" + (i + 1));
                TextBox box = new TextBox { Name = "txtNote" + (i + 1), Multiline = true, ScrollBars = ScrollBars.Vertical, Dock = DockStyle.Top, Height = 60 };
                box.Text = node == null ? string.Empty : node.InnerText;
                box.ReadOnly = m_bReadOnly || !notes[i].IsEnabled;
                if (notes[i].NoteConfiguration.MaxCharactersForLineItemNotes > 0)
                    box.MaxLength = notes[i].NoteConfiguration.MaxCharactersForLineItemNotes;
                boxes.Controls.Add(box);
                boxes.Controls.Add(new Label { Text = notes[i].NoteConfiguration.Name, Dock = DockStyle.Top, Height = 16 });
                m_atxtNotes[i] = box;
            }

            Controls.Add(boxes);
            if (m_bReadOnly)
                Controls.Add(new Label { Text = disabledMessage, Dock = DockStyle.Top, Height = 32, ForeColor = Color.Red });
            Controls.Add(buttons);
        }

        /// <summary>
        /// Stamps the date and user on each note whose text changed; when no note holds text, the line keeps no notes
        /// record (an empty LINotes).
        /// </summary>
        private void OnOkClick(object sender, EventArgs e)
        {
            if (m_bReadOnly)
                return;
            XmlDocument doc = LoadNotes(m_oLineItem.LINotes);
            XmlElement root = doc.DocumentElement;
            bool anyText = false;
            for (int i = 0; i < m_atxtNotes.Length; i++)
            {
                XmlElement note = root.SelectSingleNode("note" + (i + 1)) as XmlElement;
                if (m_atxtNotes[i] != null && !m_atxtNotes[i].ReadOnly)
                {
                    string text = m_atxtNotes[i].Text.Trim();
                    if (text != (note == null ? string.Empty : note.InnerText))
                    {
                        if (note == null)
                            note = (XmlElement)root.AppendChild(doc.CreateElement("note" + (i + 1)));
                        note.InnerText = text;
                        note.SetAttribute("lastmodifieddatetime", DateTime.Now.ToString("g"));
                        note.SetAttribute("lastmodifiedusername", m_oAppObject.User.UserName);
                    }
                }
                anyText |= note != null && note.InnerText.Length > 0;
            }
            m_oLineItem.LINotes = anyText ? root.OuterXml : string.Empty;
        }

        private static XmlDocument LoadNotes(string xml)
        {
            XmlDocument doc = new XmlDocument();
            try
            {
                if (!string.IsNullOrEmpty(xml))
                    doc.LoadXml(xml);
            }
            catch (XmlException)
            {
                doc = new XmlDocument();
            }
            if (doc.DocumentElement == null)
                doc.AppendChild(doc.CreateElement("notes"));
            return doc;
        }
    }
}
