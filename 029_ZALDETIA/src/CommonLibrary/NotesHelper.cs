// NotesHelper (used by 029 ucLineItemNotes, the touch screen line item notes; 132's assessment views read with it
// too). A line's notes (clsLineItem.LINotes) are XML in the form the quote's notes have and the invoice creator,
// history and notes windows read: a root "notes" holding note1 to note6 (note n is NoteTypes n-1), each with its
// text and, under NoteStructureVersion.PlainTextWithLastUpdated, the attributes lastmodifieddatetime and
// lastmodifiedusername. The root's "notestructure" attribute records the structure the notes were written in, and
// "assessmentcolumns" the assessment grid columns whose notes button wrote them (ColumnID, Header,
// SpecialColumnType).
using System;
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public static class NotesHelper
    {
        private const string RootElement = "notes";
        private const string StructureAttribute = "notestructure";
        private const string DateAttribute = "lastmodifieddatetime";
        private const string UserAttribute = "lastmodifiedusername";
        private const string ColumnsElement = "assessmentcolumns";
        private const string ColumnElement = "column";

        /// <summary>One note to write: its text, who changed it last and when (as shown), and which note it is.</summary>
        public class NoteData
        {
            public NoteData(string text, string lastModifiedBy, string lastModifiedTime, NoteTypes noteType)
            {
                Text = text;
                LastModifiedBy = lastModifiedBy;
                LastModifiedTime = lastModifiedTime;
                NoteType = noteType;
            }

            public string Text { get; private set; }
            public string LastModifiedBy { get; private set; }
            public string LastModifiedTime { get; private set; }
            public NoteTypes NoteType { get; private set; }
        }

        /// <summary>
        /// The structure the notes were written in: the root's notestructure attribute (Error when it holds no known
        /// structure); notes without it are PlainTextWithLastUpdated when a note carries who changed it, else
        /// PlainText. A document with no notes (empty or unreadable) gives Error.
        /// </summary>
        public static NoteStructureVersion GetDataStructure(XmlDocument document)
        {
            XmlElement root = document == null ? null : document.DocumentElement;
            if (root == null)
                return NoteStructureVersion.Error;

            if (root.HasAttribute(StructureAttribute))
            {
                int value;
                if (int.TryParse(root.GetAttribute(StructureAttribute), out value) && value != 0 && Enum.IsDefined(typeof(NoteStructureVersion), value))
                    return (NoteStructureVersion)value;
                return NoteStructureVersion.Error;
            }

            foreach (XmlNode node in root.ChildNodes)
            {
                XmlElement note = node as XmlElement;
                if (note != null && note.Name != ColumnsElement && (note.HasAttribute(UserAttribute) || note.HasAttribute(DateAttribute)))
                    return NoteStructureVersion.PlainTextWithLastUpdated;
            }
            return NoteStructureVersion.PlainText;
        }

        /// <summary>The assessment grid columns recorded with the notes; null when none are.</summary>
        public static List<AssessmentTQColumn> GetAssessmentColumnsFromXML(XmlDocument document)
        {
            XmlElement root = document == null ? null : document.DocumentElement;
            XmlNode columnsNode = root == null ? null : root.SelectSingleNode(ColumnsElement);
            if (columnsNode == null)
                return null;

            List<AssessmentTQColumn> columns = new List<AssessmentTQColumn>();
            foreach (XmlNode node in columnsNode.SelectNodes(ColumnElement))
            {
                XmlElement element = (XmlElement)node;
                AssessmentTQColumn column = new AssessmentTQColumn();
                Guid id;
                if (Guid.TryParse(element.GetAttribute("id"), out id))
                    column.ColumnID = id;
                column.Header = element.HasAttribute("header") ? element.GetAttribute("header") : null;
                AssessmentTQSpecialColumnType type;
                if (Enum.TryParse(element.GetAttribute("specialtype"), out type))
                    column.SpecialColumnType = type;
                else
                    column.SpecialColumnType = AssessmentTQSpecialColumnType.None;
                columns.Add(column);
            }
            return columns;
        }

        /// <summary>
        /// Reads note NoteNumber (1 to 6). Every value is set (null when the note has none). Where the notes and the
        /// configuration both keep who changed a note (PlainTextWithLastUpdated), a note another user wrote last is
        /// locked: it comes back as LockedText (shown under the editable text, kept below it on save) and the
        /// editable MainText starts empty; otherwise the whole text is MainText. Notes in an unknown structure (Error)
        /// read as empty.
        /// </summary>
        public static void DetermineNoteTextFromXML(XmlDocument document, int NoteNumber, NoteStructureVersion dataStructure,
            NoteStructureVersion currentStructure, string userName,
            ref string MainText, ref string LastModifiedBy, ref string LastModifiedTime, ref string LockedText)
        {
            MainText = null;
            LastModifiedBy = null;
            LastModifiedTime = null;
            LockedText = null;

            XmlElement root = document == null ? null : document.DocumentElement;
            if (root == null || dataStructure == NoteStructureVersion.Error)
                return;
            XmlElement note = root.SelectSingleNode("note" + NoteNumber) as XmlElement;
            if (note == null)
                return;

            string text = note.InnerText;
            if (note.HasAttribute(UserAttribute))
                LastModifiedBy = note.GetAttribute(UserAttribute);
            if (note.HasAttribute(DateAttribute))
                LastModifiedTime = note.GetAttribute(DateAttribute);

            if (dataStructure == NoteStructureVersion.PlainTextWithLastUpdated
                && currentStructure == NoteStructureVersion.PlainTextWithLastUpdated
                && !string.IsNullOrEmpty(LastModifiedBy)
                && !string.Equals(LastModifiedBy, userName, StringComparison.OrdinalIgnoreCase))
            {
                LockedText = text;
                MainText = string.Empty;
            }
            else
            {
                MainText = text;
            }
        }

        /// <summary>
        /// Writes the notes in the current structure: one element for each note with text (trimmed), with who changed
        /// it and when under PlainTextWithLastUpdated, and the assessment columns when there are any. The notes come
        /// already read out of the stored structure (dataStructure), so they are written anew whatever it was.
        /// </summary>
        public static string GenerateNotesXML(NoteStructureVersion dataStructure, NoteStructureVersion currentStructure, string userName,
            IEnumerable<NoteData> notes, List<AssessmentTQColumn> assessmentColumns)
        {
            XmlDocument document = new XmlDocument();
            XmlElement root = document.CreateElement(RootElement);
            document.AppendChild(root);
            root.SetAttribute(StructureAttribute, ((int)currentStructure).ToString());

            bool keepLastModified = currentStructure == NoteStructureVersion.PlainTextWithLastUpdated;
            foreach (NoteData note in notes)
            {
                string text = note.Text == null ? string.Empty : note.Text.Trim();
                if (text.Length == 0)
                    continue;
                XmlElement element = document.CreateElement("note" + ((int)note.NoteType + 1));
                element.InnerText = text;
                if (keepLastModified)
                {
                    if (!string.IsNullOrEmpty(note.LastModifiedTime))
                        element.SetAttribute(DateAttribute, note.LastModifiedTime);
                    if (!string.IsNullOrEmpty(note.LastModifiedBy))
                        element.SetAttribute(UserAttribute, note.LastModifiedBy);
                }
                root.AppendChild(element);
            }

            if (assessmentColumns != null && assessmentColumns.Count > 0)
            {
                XmlElement columns = document.CreateElement(ColumnsElement);
                foreach (AssessmentTQColumn column in assessmentColumns)
                {
                    XmlElement element = document.CreateElement(ColumnElement);
                    element.SetAttribute("id", column.ColumnID.ToString());
                    if (column.Header != null)
                        element.SetAttribute("header", column.Header);
                    element.SetAttribute("specialtype", column.SpecialColumnType.ToString());
                    columns.AppendChild(element);
                }
                root.AppendChild(columns);
            }
            return root.OuterXml;
        }
    }
}
