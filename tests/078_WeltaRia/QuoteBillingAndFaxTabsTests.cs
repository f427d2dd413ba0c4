/*
 * Covers three quote tabs: the billing tab's tax code picker, the workflow tab on a read-only
 * quote, and the fax tab. The picker and fax tests give the application object mocked data access,
 * while the workflow test builds a real application in a temporary folder and deletes it
 * afterwards. Each test shows the form or control and reads its controls by name.
 */
using System;
using System.IO;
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
using ZALDETIA.WorkflowProject;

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
            // The list holds an inactive code ("OLD") ahead of the active one. The picker is
            // expected to drop the inactive one, leaving a single row.
            data.Setup(d => d.GetTaxCodeBillingList(client)).Returns(new TaxCodeBillingList
                { new TaxCodeBilling { TaxCodeID = 3, Code = "OLD", Description = "Retired", Active = false }, state });
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            app.DataAccess = data.Object;

            using (var form = new FormTaxCode(app, client))
            {
                form.Show();
                var list = (ListView)form.Controls.Find("lvTaxCodes", true)[0];
                // Only the active code's Code appears as item text.
                Assert.Equal(new[] { "ST" }, list.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
                list.Items[0].Selected = true;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();
                Assert.Equal(DialogResult.OK, form.DialogResult);
                // The picked code is the same object the data access returned, not a copy made
                // from the row.
                Assert.Same(state, form.TaxCodeObject);
            }
        }

        // The workflow tab of a quote opened read-only: selecting its active task leaves Complete and Dismiss off.
        [Fact]
        public void AReadOnlyQuotesActiveTaskCannotBeCompletedOrDismissed()
        {
            string dir = Path.Combine(Path.GetTempPath(), "wf-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // This builds a real application object whose local data lives in the new folder. The
            // user id is fresh each run.
            clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid());
            var quote = new clsQuotation();
            // The task is made Active with today's start date, so it counts as the quote's active
            // task.
            quote.QuoteWFInfo.Tasks.Add(new QuoteTask { Name = "Check measurements", Type = TaskTypes.Normal, Status = QuoteTaskStatuses.Active, StartDate = DateTime.Today });

            using (var form = new Form())
            {
                // WorkflowHelper is set before Initialize is called.
                var control = new WorkflowQueueControl { WorkflowHelper = new WorkflowHelper(app, quote) };
                form.Controls.Add(control);
                form.Show();
                // The second argument is true here; per the test's own description, this opens the
                // quote read-only.
                control.Initialize(quote, true, app, null);
                ((TabControl)control.Controls.Find("tabControl1", true)[0]).SelectedTab = (TabPage)control.Controls.Find("tabTasks", true)[0];
                var tasks = (TenTec.Windows.iGridLib.iGrid)control.Controls.Find("iGridTasks", true)[0];
                // Only rows with a Tag hold a task, so the first tagged row is the task added
                // above.
                tasks.Rows.Cast<TenTec.Windows.iGridLib.iGRow>().First(r => r.Tag != null).Selected = true;

                var buttons = ((ToolStrip)control.Controls.Find("toolStripTasks", true)[0]).Items;
                Assert.False(buttons["btnCompleteTask"].Enabled);
                Assert.False(buttons["btnDismissTask"].Enabled);
            }
            // Runs after the form is disposed. It is skipped if an assertion fails.
            Directory.Delete(dir, true);
        }

        // The fax tab of a manufacturer's quote lists the quote's entries in the fax queue.
        [Fact]
        public void FaxTabListsTheQuotesFaxQueue()
        {
            var quote = new clsQuotation();
            var sent = new FaxQueueData { FaxNumber = "555-0101", QueueDate = new DateTime(2026, 3, 2, 9, 0, 0), SentDate = new DateTime(2026, 3, 2, 9, 5, 0), TryCount = 1 };
            var data = new Mock<ARemoteDataAccessSQL>();
            // The mock answers only for this quote's id with FaxStatuses.ALL; any other arguments
            // get Moq's default.
            data.Setup(d => d.GetFaxQueueForDisplay(quote.QuotationID, FaxStatuses.ALL)).Returns(new FaxQueueDataList { sent });
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            var user = (clsUser)FormatterServices.GetUninitializedObject(typeof(clsUser));
            // The user is set as a manufacturer because a manufacturer's fax queue comes from
            // RemoteDataAccessSQL.
            user.Manufacturer = true;
            app.User = user;
            app.RemoteDataAccessSQL = data.Object;

            using (var control = new FaxStatusControl())
            {
                control.AppObject = app;
                // The quote is passed between two true flags, whose meaning is defined in
                // FaxStatusControl.
                control.Initialize(true, quote, true);
                var list = (ListView)control.Controls.Find("lvFaxes", true)[0];
                Assert.Equal(1, list.Items.Count);
                // The third column holds the fax number.
                Assert.Equal("555-0101", list.Items[0].SubItems[2].Text);
                // The second column shows the sent date in the "g" format (short date and time) of
                // the current culture.
                Assert.Equal(sent.SentDate.ToString("g"), list.Items[0].SubItems[1].Text);
            }
        }
    }
}
