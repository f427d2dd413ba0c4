/*
 * Tests the import quote dialog in two ways. One uses a mocked remote data access that hands back
 * a serialized search result. The other runs a DealerServer and checks that an unknown or empty
 * number imports nothing. Both fill every top-level TextBox on the form and click its
 * AcceptButton.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Moq;
using Xunit;
using WeltaRia.ClientApplication;
using WeltaRia.WebCommon;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.QuoteManagement;
using ZALDETIA.RemoteDataAccess;

namespace Suite.Tests
{
    public class FormImportQuoteTests
    {
        // Tools/Import Quote: OK searches the server by the typed quote number and hands back the quote found.
        [Fact]
        public void OK_FindsTheQuoteByNumber_AndGivesItAsImportedQuote()
        {
            Guid quoteID = Guid.NewGuid(), userID = Guid.NewGuid();
            // One result row carrying the QuoteID. Moq returns these bytes through the out
            // parameter, using the value the variable held at setup.
            SearchResult result = new SearchResult();
            FieldCollection row = new FieldCollection();
            row.FieldsList.Add(new Field("QuoteID", quoteID.ToString()));
            result.Add(row);
            byte[] bytes = result.GetBinarySerialization();
            var remote = new Mock<IRemoteDataAccess>();
            // This matches only when the first criterion is QuoteNumber "Q-1001". The text typed
            // below has spaces around it, so the form is expected to trim it.
            remote.Setup(r => r.DoAdvanceSearchBinary2(It.Is<FieldCollection>(f => f.FieldsList[0].FieldName == "QuoteNumber" && f.FieldsList[0].Value == "Q-1001"),
                userID, false, out bytes, QuoteSearchContext.General));

            using (var form = new FormImportQuote(remote.Object, null, userID, "", Guid.Empty, null))
            {
                form.Show();
                // form.Controls holds only direct children, so a TextBox inside a container would
                // not be filled.
                foreach (Control c in form.Controls)
                    if (c is TextBox) c.Text = " Q-1001 ";
                ((Button)form.AcceptButton).PerformClick();
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal(quoteID, form.ImportedQuote.QuotationID);
            }
        }

        // A number the server doesn't hold, or none, finds nothing ("No quote with that number was found.", closed here) and
        // imports no quote, though the server holds one (its search takes an empty number for no criterion).
        [Fact]
        public void NumberTheServerDoesNotHold_EmptyIncluded_FindsNothing()
        {
            using (var server = new DealerServer())
            using (var closer = new Timer { Interval = 200 })
            {
                server.Start();
                clsApplicationObject office = server.Installation("office");
                string error = "";
                // A quote is saved first so the server holds one; the assertion message shows the
                // error text if the save fails.
                Assert.True(new QuoteServerSave(office).DoServerSave(DealerServer.SaveNewQuote(office, "Porch doors"), ref error, true), error);
                // Every 200 ms, any modal form still open is closed, so the dialog shown when
                // nothing is found cannot block the test.
                closer.Tick += (s, e) => { foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList()) open.Close(); };
                closer.Start();
                foreach (string number in new[] { "", "999" })
                    using (var form = new FormImportQuote(office.RemoteDataAccess, office.LocalDataAccess, office.User.UserID, "", office.User.MachineID, office.User))
                    {
                        form.Show();
                        foreach (Control c in form.Controls)
                            if (c is TextBox) c.Text = number;
                        ((Button)form.AcceptButton).PerformClick();
                        Assert.Null(form.ImportedQuote);
                    }
            }
        }
    }
}
