using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia
{
    /// <summary>
    /// The quote's six notes, one text box for each note the configuration names (AppConfig.QuoteNoteConfigs). The
    /// quote keeps them as XML in clsQuotation.Notes: a root element holding note1 to note6 in that order, each with
    /// its text and the attributes lastmodifieddatetime and lastmodifiedusername (the form the invoice creator and
    /// the service search read). The same notes show on the notes tab and in order verification: NoteLocation says
    /// where this copy sits, and the static events tell the other copies when one is edited.
    /// </summary>
    public class NotesControl : UserControl
    {
        public const int NoteCount = 6;
        private const string DATE_ATTRIBUTE = "lastmodifieddatetime";
        private const string USER_ATTRIBUTE = "lastmodifiedusername";

        public delegate void OnQuoteNotesControlDataChanged(QuoteNoteControlLocation noteLocation);
        public delegate void OnQuoteSetDirtyHandler(bool fHeavy, clsQuotation oQuote);

        /// <summary>Raised by any notes control when the user edits a note, with that control's location.</summary>
        public static event OnQuoteNotesControlDataChanged QuoteNotesChanged;
        public static event OnQuoteSetDirtyHandler QuoteSetDirty;

        private readonly string[] m_asNotes = new string[NoteCount];
        private readonly TextBox[] m_atxtNotes = new TextBox[NoteCount];
        private readonly bool[] m_abChanged = new bool[NoteCount];
        private clsQuotation m_oQuote;
        private bool m_bLoading;

        public NotesControl()
        {
            AutoScroll = true;
            NoteLocation = QuoteNoteControlLocation.None;
        }

        public clsApplicationObject AppObject { get; set; }
        public AProgrammingPoints ProgrammingPoints { get; set; }
        public QuoteNoteControlLocation NoteLocation { get; set; }

        /// <summary>Builds a box for each note shown at this location and fills them from the quote.</summary>
        public void Initialize(clsQuotation quote)
        {
            m_oQuote = quote;
            SuspendLayout();
            Controls.Clear();
            for (int i = NoteCount - 1; i >= 0; i--)
            {
                m_atxtNotes[i] = null;
                QuoteNoteConfiguration config = GetConfig(i);
                if (config == null || !IsVisibleHere(config))
                    continue;
                TextBox box = new TextBox { Multiline = true, ScrollBars = ScrollBars.Vertical, Dock = DockStyle.Top, Height = 60, Tag = i };
                if (config.MaxCharactersForGeneralNotes > 0)
                    box.MaxLength = config.MaxCharactersForGeneralNotes;
                box.ReadOnly = !string.IsNullOrEmpty(config.EditSecurityName) && AppObject != null && AppObject.User != null
                    && !AppObject.User.ValidateSecurity(config.EditSecurityName);
                box.TextChanged += new EventHandler(OnNoteTextChanged);
                Controls.Add(box);
                Controls.Add(new Label { Text = config.Name, Dock = DockStyle.Top, AutoSize = false, Height = 16 });
                m_atxtNotes[i] = box;
            }
            ResumeLayout(true);
            UpdateNotesFieldsFromQuoteObject();
        }

        /// <summary>Reloads the boxes from the quote's notes, dropping unsaved edits.</summary>
        public void UpdateNotesFieldsFromQuoteObject()
        {
            XmlDocument doc = LoadNotes(m_oQuote == null ? null : m_oQuote.Notes);
            m_bLoading = true;
            for (int i = 0; i < NoteCount; i++)
            {
                XmlNode node = doc.DocumentElement.SelectSingleNode("note" + (i + 1));
                m_asNotes[i] = node == null ? string.Empty : node.InnerText;
                m_abChanged[i] = false;
                if (m_atxtNotes[i] != null)
                    m_atxtNotes[i].Text = m_asNotes[i];
            }
            m_bLoading = false;
        }

        /// <summary>Writes the notes back into quote.Notes, stamping the date and user on each note that changed.</summary>
        public void AcquireDirtyData(clsQuotation quote)
        {
            if (quote == null)
                return;
            XmlDocument doc = LoadNotes(quote.Notes);
            XmlElement root = doc.DocumentElement;
            XmlElement[] notes = new XmlElement[NoteCount];
            for (int i = 0; i < NoteCount; i++)
            {
                XmlNode old = root.SelectSingleNode("note" + (i + 1));
                XmlElement note = doc.CreateElement("note" + (i + 1));
                if (old != null)
                {
                    foreach (XmlAttribute attribute in old.Attributes)
                        note.SetAttribute(attribute.Name, attribute.Value);
                    note.InnerText = old.InnerText;
                    root.RemoveChild(old);
                }
                if (m_abChanged[i])
                {
                    note.InnerText = m_asNotes[i] ?? string.Empty;
                    note.SetAttribute(DATE_ATTRIBUTE, DateTime.Now.ToString("g"));
                    note.SetAttribute(USER_ATTRIBUTE, (AppObject != null && AppObject.User != null) ? AppObject.User.UserName : string.Empty);
                }
                notes[i] = note;
            }
            // All six, in order, ahead of anything else the root holds.
            for (int i = NoteCount - 1; i >= 0; i--)
                root.PrependChild(notes[i]);
            quote.Notes = root.OuterXml;
            for (int i = 0; i < NoteCount; i++)
                m_abChanged[i] = false;
        }

        /// <summary>Puts text into note noteBox (1 to 6), as a quote header customization asks; false for another number.</summary>
        public bool SetNote(int noteBox, string note)
        {
            if (noteBox < 1 || noteBox > NoteCount)
                return false;
            int i = noteBox - 1;
            m_asNotes[i] = note ?? string.Empty;
            m_abChanged[i] = true;
            if (m_atxtNotes[i] != null)
            {
                m_bLoading = true;
                m_atxtNotes[i].Text = m_asNotes[i];
                m_bLoading = false;
            }
            return true;
        }

        private void OnNoteTextChanged(object sender, EventArgs e)
        {
            if (m_bLoading)
                return;
            int i = (int)((TextBox)sender).Tag;
            m_asNotes[i] = ((TextBox)sender).Text;
            m_abChanged[i] = true;
            if (QuoteSetDirty != null)
                QuoteSetDirty(true, m_oQuote);
            if (QuoteNotesChanged != null)
                QuoteNotesChanged(NoteLocation);
        }

        private QuoteNoteConfiguration GetConfig(int index)
        {
            if (AppObject == null || AppObject.AppConfig == null || AppObject.AppConfig.QuoteNoteConfigs == null)
                return null;
            IReadOnlyList<QuoteNoteConfiguration> configs = AppObject.AppConfig.QuoteNoteConfigs;
            return index < configs.Count ? configs[index] : null;
        }

        /// <summary>
        /// The copy inside order verification (location Notes, as the quote window reads it, or OrderVerificationTab)
        /// shows the notes meant for the verification tabs; every other copy the quote-level ones.
        /// </summary>
        private bool IsVisibleHere(QuoteNoteConfiguration config)
        {
            if (NoteLocation == QuoteNoteControlLocation.Notes || NoteLocation == QuoteNoteControlLocation.OrderVerificationTab)
                return config.VisibleAtVerificationTabLevel;
            return config.VisibleAtQuoteLevel;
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
