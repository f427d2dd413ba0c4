using System;
using System.Linq;
using System.Runtime.Serialization;
using System.Windows.Forms;
using Moq;
using WeltaRia;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class QuoteBillingAndFaxTabsTests
    {
        // The billing tab's tax code button: the client's active tax codes are offered, and the one picked comes back.
        [Fact]
        public void TaxCodePickerOffersTheClientsActiveCodes()
        {
            Guid client = Guid.NewGuid();
            var state = new TaxCodeBilling { TaxCodeID = 4, Code = "ST", Description = "State", Active = true };
            var data = new Mock<IDataAccess>();
            data.Setup(d => d.GetTaxCodeBillingList(client)).Returns(new TaxCodeBillingList
                { new TaxCodeBilling { TaxCodeID = 3, Code = "OLD", Description = "Retired", Active = false }, state });
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            app.DataAccess = data.Object;

            using (var form = new FormTaxCode(app, client))
            {
                form.Show();
                var list = (ListView)form.Controls.Find("lvTaxCodes", true)[0];
                Assert.Equal(new[] { "ST" }, list.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
                list.Items[0].Selected = true;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Same(state, form.TaxCodeObject);
            }
        }

        // The fax tab of a manufacturer's quote lists the quote's entries in the fax queue.
        [Fact]
        public void FaxTabListsTheQuotesFaxQueue()
        {
            var quote = new clsQuotation();
            var sent = new FaxQueueData { FaxNumber = "555-0101", QueueDate = new DateTime(2026, 3, 2, 9, 0, 0), SentDate = new DateTime(2026, 3, 2, 9, 5, 0), TryCount = 1 };
            var data = new Mock<ARemoteDataAccessSQL>();
            data.Setup(d => d.GetFaxQueueForDisplay(quote.QuotationID, FaxStatuses.ALL)).Returns(new FaxQueueDataList { sent });
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            var user = (clsUser)FormatterServices.GetUninitializedObject(typeof(clsUser));
            user.Manufacturer = true;
            app.User = user;
            app.RemoteDataAccessSQL = data.Object;

            using (var control = new FaxStatusControl())
            {
                control.AppObject = app;
                control.Initialize(true, quote, true);
                var list = (ListView)control.Controls.Find("lvFaxes", true)[0];
                Assert.Equal(1, list.Items.Count);
                Assert.Equal("555-0101", list.Items[0].SubItems[2].Text);
                Assert.Equal(sent.SentDate.ToString("g"), list.Items[0].SubItems[1].Text);
            }
        }
    }
}
