/*
 * Checks the related quotes dialog's Add child against links that form a loop. Two saved quotes,
 * "Other parent" and "Quote", each list the same two child IDs, and a third saved quote carries
 * its own number, 1005. The dialog opens on "Quote" with an empty link, the number is typed in and
 * OK is clicked. The dialog must end with OK and the new link's child must be the unrelated quote.
 * Quotes are saved through SimpleQuoteOperations on an application object kept in a fresh temp
 * folder.
 */
using System;
using System.IO;
using System.Windows.Forms;
using WeltaRia;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class RelatedQuotesTests
    {
        // The quote's Related quotes tab, Add child, on a quote that shares its two children with another parent quote (the
        // links form a loop): the number of a quote related to none of them is accepted as the new child.
        [Fact]
        public void AddChildAcceptsAnUnrelatedQuoteWhenTheRelatedQuotesFormALoop()
        {
            // The GUID in "N" format gives each run its own folder, so saved quotes from earlier
            // runs cannot collide with these.
            string dir = Path.Combine(Path.GetTempPath(), "rq-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid());
            var sqo = new SimpleQuoteOperations(app);
            PersonalInfoTag tag;
            tag.gUserID = app.User.UserID;
            tag.gMachineID = app.User.MachineID;
            Guid firstChild = Guid.NewGuid(), secondChild = Guid.NewGuid();
            clsQuotation quote = null;
            // Both quotes get the same two child IDs, which builds the loop; after the loop, quote
            // refers to "Quote", the one the dialog edits.
            foreach (string name in new[] { "Other parent", "Quote" })
            {
                quote = new clsQuotation(tag) { QuotationName = name };
                quote.ChildQuotes.Add(new QuoteRelationShip { ParentID = quote.QuotationID, ChildID = firstChild });
                quote.ChildQuotes.Add(new QuoteRelationShip { ParentID = quote.QuotationID, ChildID = secondChild });
                Assert.True(sqo.SaveQuote(quote, true, true));
            }
            var unrelated = new clsQuotation(tag) { QuotationName = "Garage", UserQuoteNumber = "1005" };
            Assert.True(sqo.SaveQuote(unrelated, true, true));

            // IsQuoteOpen is a static event, so the handler is unhooked in finally; otherwise
            // later tests in the process would still see every quote as not open.
            EditRelatedQuote.OnIsQuoteOpenHandler notOpen = id => false;
            EditRelatedQuote.IsQuoteOpen += notOpen;
            try
            {
                // Only the parent is set here; ChildID is left for the dialog to fill from the
                // number typed at 110.
                var link = new QuoteRelationShip { ParentID = quote.QuotationID };
                using (var form = new EditRelatedQuote(ref link, false, app, quote, false))
                {
                    form.Show();
                    form.Controls.Find("textQuoteNumber", true)[0].Text = "1005";
                    ((Button)form.Controls.Find("butOK", true)[0]).PerformClick();

                    Assert.Equal(DialogResult.OK, form.DialogResult);
                    Assert.Equal(unrelated.QuotationID, form.QuoteRelationShipObject.ChildID);
                }
            }
            finally
            {
                EditRelatedQuote.IsQuoteOpen -= notOpen;
            }
            Directory.Delete(dir, true);
        }
    }
}
