using System;
using System.Collections.Generic;
using System.Xml;
using Xunit;
using ZALDETIA.CommonLibrary;

namespace Suite.Tests
{
    public class NotesHelperTests
    {
        // The touch screen line notes (ucLineItemNotes) store through NotesHelper: notes written with who changed them
        // read back as that user's editable text, and as locked past notes for anyone else; empty notes are not kept,
        // and the assessment column that opened the notes is kept with them.
        [Fact]
        public void NotesWrittenByOneUserReadAsLockedForAnother()
        {
            var column = new AssessmentTQColumn { ColumnID = Guid.NewGuid(), Header = "Width", SpecialColumnType = AssessmentTQSpecialColumnType.None };
            string xml = NotesHelper.GenerateNotesXML(NoteStructureVersion.Error, NoteStructureVersion.PlainTextWithLastUpdated, "ann",
                new[] { new NotesHelper.NoteData(" Measure again ", "ann", "3/2/2026 9:00:00 AM", NoteTypes.Note1),
                        new NotesHelper.NoteData("", null, null, NoteTypes.Note2) },
                new List<AssessmentTQColumn> { column });
            var doc = new XmlDocument();
            doc.LoadXml(xml);

            NoteStructureVersion version = NotesHelper.GetDataStructure(doc);
            Assert.Equal(NoteStructureVersion.PlainTextWithLastUpdated, version);
            Assert.Null(doc.DocumentElement["note2"]);
            Assert.Equal("Width", Assert.Single(NotesHelper.GetAssessmentColumnsFromXML(doc)).Header);

            string main = null, by = null, time = null, locked = null;
            NotesHelper.DetermineNoteTextFromXML(doc, 1, version, NoteStructureVersion.PlainTextWithLastUpdated, "ann", ref main, ref by, ref time, ref locked);
            Assert.Equal("Measure again", main);
            Assert.Null(locked);
            Assert.Equal("3/2/2026 9:00:00 AM", time);

            NotesHelper.DetermineNoteTextFromXML(doc, 1, version, NoteStructureVersion.PlainTextWithLastUpdated, "bob", ref main, ref by, ref time, ref locked);
            Assert.Equal("", main);
            Assert.Equal("Measure again", locked);
            Assert.Equal("ann", by);
        }
    }
}
