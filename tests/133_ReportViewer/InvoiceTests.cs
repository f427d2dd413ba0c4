/*
 * Generates a report with one text box from an inline layout and a bare quote XML, shows it in an
 * Invoice form in tablet mode, and clicks the tablet Cancel button. The test checks the page
 * count, that signing is disabled for a read-only quote, and that Cancel raises InvoiceClosing. It
 * also checks that Cancel resets TabletModeAction from Email to None and leaves FormLocation at
 * the point set before display.
 */
using System.Windows.Forms;
using ReportViewer;
using Xunit;
using ZALDETIA.ActiveReports;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Reporting;

namespace Suite.Tests
{
    public class InvoiceTests
    {
        /// <summary>
        /// A single Detail section holding one text box, which gives a report of one page.
        /// </summary>
        private const string Layout = "<Report><Section Name=\"Detail\"><Control Type=\"TextBox\" Name=\"t\" Text=\"Order 17\"/></Section></Report>";

        // The viewer shows a generated report; in tablet mode a read-only quote cannot be signed, and Cancel closes the
        // window with no tablet action, reporting where the window was.
        [Fact]
        public void TabletCancelClosesWithNoActionAfterShowingTheReport()
        {
            ActiveReportWrapper report = ReportHelper.GenerateReport("<Quote/>", false, Layout, "//Quote", new ActiveReportList(), false,
                ActiveReportLayoutType.Version9, null, null);
            using (Invoice invoice = new Invoice())
            {
                invoice.InTabletMode = true;
                // Email is set first so that the check after Cancel shows the action being cleared
                // to None.
                invoice.TabletModeAction = TabletReportViewerAction.Email;
                invoice.Initialize(new ReportViewerArgs { Width = 640, Height = 480, QuoteIsReadOnly = true });
                invoice.FormLocation = new System.Drawing.Point(20, 30);
                invoice.DisplayReport(report);
                Assert.True(invoice.ReportViewed);
                Assert.Equal(1, invoice.PageCount);

                bool closing = false;
                // The handler is attached before Show so that the close raised by Cancel is
                // observed.
                invoice.InvoiceClosing += (s, e) => closing = true;
                invoice.Show();
                Assert.False(((Button)invoice.Controls.Find("btnTabletSign", true)[0]).Enabled);
                ((Button)invoice.Controls.Find("btnTabletCancel", true)[0]).PerformClick();

                Assert.True(closing);
                Assert.Equal(TabletReportViewerAction.None, invoice.TabletModeAction);
                Assert.Equal(new System.Drawing.Point(20, 30), invoice.FormLocation);
            }
        }
    }
}
