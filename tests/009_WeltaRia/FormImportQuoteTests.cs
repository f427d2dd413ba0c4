using System;
using System.Windows.Forms;
using Moq;
using Xunit;
using WeltaRia.ClientApplication;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.AdvancedSearch;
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
            SearchResult result = new SearchResult();
            FieldCollection row = new FieldCollection();
            row.FieldsList.Add(new Field("QuoteID", quoteID.ToString()));
            result.Add(row);
            byte[] bytes = result.GetBinarySerialization();
            var remote = new Mock<IRemoteDataAccess>();
            remote.Setup(r => r.DoAdvanceSearchBinary2(It.Is<FieldCollection>(f => f.FieldsList[0].FieldName == "QuoteNumber" && f.FieldsList[0].Value == "Q-1001"),
                userID, false, out bytes, QuoteSearchContext.General));

            using (var form = new FormImportQuote(remote.Object, null, userID, "", Guid.Empty, null))
            {
                form.Show();
                foreach (Control c in form.Controls)
                    if (c is TextBox) c.Text = " Q-1001 ";
                ((Button)form.AcceptButton).PerformClick();
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal(quoteID, form.ImportedQuote.QuotationID);
            }
        }
    }
}
