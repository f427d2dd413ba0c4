using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Xunit;
using WeltaRia;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class CenterpointUITests
    {
        // A note set from the quote header lands in the quote's notes XML (all six notes, in order, the stamped one
        // with its user attribute), and the notes already there keep their text.
        [Fact]
        public void SetNoteIsWrittenIntoTheQuoteNotesBesideTheExistingOnes()
        {
            clsQuotation quote = new clsQuotation();
            quote.Notes = "<notes><note2 lastmodifiedusername=\"ann\">Gate code 4411</note2></notes>";
            bool dirty = false;
            NotesControl.OnQuoteSetDirtyHandler handler = (heavy, q) => dirty = true;
            NotesControl.QuoteSetDirty += handler;
            try
            {
                using (NotesControl notes = new NotesControl())
                {
                    notes.NoteLocation = QuoteNoteControlLocation.QuoteStatus;
                    notes.Initialize(quote);

                    Assert.True(notes.SetNote(3, "Deliver to the back door"));
                    Assert.False(notes.SetNote(7, "no such box"));
                    notes.AcquireDirtyData(quote);
                }
            }
            finally
            {
                NotesControl.QuoteSetDirty -= handler;
            }

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(quote.Notes);
            Assert.Equal(new[] { "note1", "note2", "note3", "note4", "note5", "note6" },
                doc.DocumentElement.ChildNodes.Cast<XmlNode>().Select(n => n.Name).ToArray());
            Assert.Equal("Gate code 4411", doc.DocumentElement["note2"].InnerText);
            Assert.Equal("ann", doc.DocumentElement["note2"].GetAttribute("lastmodifiedusername"));
            Assert.Equal("Deliver to the back door", doc.DocumentElement["note3"].InnerText);
            Assert.True(doc.DocumentElement["note3"].HasAttribute("lastmodifieddatetime"));
            Assert.False(dirty); // set by the program, not typed: the quote is not marked dirty by the control
        }

        // The card number shows masked but for its last four characters, and the Edit button asks the host for a new one.
        [Fact]
        public void CardNumberIsMaskedAndEditAsksTheHost()
        {
            using (Form form = new Form())
            using (MaskEditControl mask = new MaskEditControl())
            {
                form.Controls.Add(mask);
                form.Show();
                bool asked = false;
                mask.NumberEdit += () => asked = true;
                mask.UnMaskLastFourCharacters = true;
                mask.Number = "4111111111111234";

                TextBox box = mask.Controls.OfType<TextBox>().Single();
                Assert.Equal("************1234", box.Text);
                Assert.Equal("4111111111111234", mask.Number);
                mask.Controls.OfType<Button>().Single(b => b.Text == "Edit").PerformClick();
                Assert.True(asked);
            }
        }
    }
}
