/*
 * Exercises the CenterpointUI reporting and notes windows in process against throwaway temp
 * folders. Each test builds an application object through App or another test class's helper,
 * drives a real form or report class, and checks what it wrote back, recorded or displayed. Shared
 * state is handled explicitly: the static performance recorder is swapped for a mock and restored,
 * and every test deletes its folder in finally. Modal windows are closed from a WinForms timer so
 * that blocking calls can return, and private members are reached by reflection.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using Moq;
using ReportViewer;
using Xunit;
using ZALDETIA.ActiveReports;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using ZALDETIA.Reporting;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class ReportingAndNotesTests
    {
        /// <summary>
        /// Creates dir, writes an encrypted settings file and an empty plain config file into it,
        /// and builds an application object that skips local data access and has a fresh user named
        /// ann. That user name is the stamp the notes test expects on an edited note. The caller
        /// owns dir and must delete it.
        /// </summary>
        internal static clsApplicationObject App(string dir)
        {
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            return new clsApplicationObject(new ApplicationObjectCreationParams
            {
                AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true,
                User = new clsUser { UserID = Guid.NewGuid(), UserName = "ann" }
            });
        }

        // Showing a prepared report opens the viewer window in process; once it is closed, one report view is recorded.
        [Fact]
        public void DisplayingAReportShowsTheViewerAndRecordsOneView()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pqr-" + Guid.NewGuid().ToString("N"));
            // The recorder is static and shared, so the original is kept here and put back in
            // finally; otherwise later tests would keep reporting into this mock.
            IAddPerformanceData saved = AddPerformanceDataStatic.AddPerformanceDataObject;
            var performance = new Mock<IAddPerformanceData>();
            AddPerformanceDataStatic.AddPerformanceDataObject = performance.Object;
            // Display blocks in a modal viewer. This WinForms timer ticks on the UI thread while
            // that modal loop pumps messages, and every 200 ms it closes any modal Invoice form so
            // PrintReport can return. ToList copies the matches first because closing a form
            // changes Application.OpenForms.
            Timer closer = new Timer { Interval = 200 };
            closer.Tick += (s, e) => { foreach (Invoice open in Application.OpenForms.OfType<Invoice>().Where(f => f.Modal).ToList()) open.Close(); };
            try
            {
                clsApplicationObject app = App(dir);
                ActiveReportWrapper report = ReportHelper.GenerateReport("<Quote/>", false,
                    "<Report><Section Name=\"Detail\"><Control Type=\"TextBox\" Name=\"t\" Text=\"Order 17\"/></Section></Report>", "//Quote",
                    new ActiveReportList(), false, ActiveReportLayoutType.Version9, null, null);
                using (PrintQuoteReport printing = new PrintQuoteReport(app, dir, null, null))
                {
                    // Started just before the blocking call; its ticks arrive while the viewer's
                    // modal loop runs.
                    closer.Start();
                    // R1, the last argument, is the value the verification below expects to see in
                    // the recorded view.
                    printing.PrintReport(QuotePrintOptions.Display, report, "Acknowledgement",
                        new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "17" }, false, null, "R1");
                }
                // Exactly one view with count 1 and R1; no print record may appear, because
                // Display only shows the report.
                performance.Verify(p => p.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportViewed, true, ConfiguratorTypes.CenterpointReports, 1, false, null, "R1"), Times.Once());
                performance.Verify(p => p.InsertPerformanceRecordOperationTotals(OperationType.QuoteReportPrinted, It.IsAny<bool>(), It.IsAny<ConfiguratorTypes>(), It.IsAny<int>(), It.IsAny<bool>(), It.IsAny<int?>(), It.IsAny<string>()), Times.Never());
            }
            finally
            {
                closer.Dispose();
                AddPerformanceDataStatic.AddPerformanceDataObject = saved;
                Directory.Delete(dir, true);
            }
        }

        // A dealer prints a quote (the main window's Print, PrintChosenReportSingle, which Mono must be able to compile): its
        // data is packaged beside the program, whose path under Mono has no backslash, encrypted as the default settings ask
        // (EncryptReportingXMLFile), and the quote report is laid out from it in process, as PrintQuoteReport runs it.
        [Fact]
        public void PrintingAQuote_LaysOutTheQuoteReportFromItsEncryptedData()
        {
            // Taking the function pointer makes the runtime JIT-compile the private
            // Form1.PrintChosenReportSingle, so a body the runtime cannot compile fails here; a
            // null from GetMethod would also fail.
            typeof(WeltaRia.ClientApplication.Form1).GetMethod("PrintChosenReportSingle", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                .MethodHandle.GetFunctionPointer();
            string dir = Path.Combine(Path.GetTempPath(), "pqe-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                // The extra config entries name the invoice XML assembly and class for this app.
                clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid(), "<config InvoiceXMLAssembly=\"BaseInvoiceCreator\"/><config InvoiceXMLClass=\"WeltaRia.BaseInvoiceCreator\"/>");
                var quote = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "Q-2040" };
                var line = new clsLineItemMaster { LineItemMasterName = "Casement window 36x48", Quantity = 2 };
                line.AddLineItem(new clsLineItem { Description = "Casement window 36x48", Quantity = 2 });
                quote.AddLineItemMaster(line);
                string data = null;
                // Only the folder of this program path matters. Path.Combine uses the platform
                // separator, so under Mono the path has no backslash, and PackageQuote hands the
                // packaged file's path back through data.
                using (var printing = new PrintQuoteReport(app, Path.Combine(dir, "SeldaVex.exe"), null, null))
                    printing.PackageQuote(ref data, quote, null, null, null);
                Assert.EndsWith(".xml.enc", data);

                string bin = Path.GetDirectoryName(typeof(ReportingAndNotesTests).Assembly.Location);
                // Quote.rpx comes from the test assembly's folder. The report is laid out over the
                // encrypted data with one record per LineItem and exported as HTML into dir, so
                // the quote number and the line description must appear in the file.
                ReportHelper.RunAndExportReport(ReportExportTypes.Html, data, true, File.ReadAllText(Path.Combine(bin, "Quote.rpx")),
                    "/Order/LineItemMasters/LineItemMaster/LineItems/LineItem", new ActiveReportList(), Path.Combine(dir, "quote.html"), ActiveReportLayoutType.ActiveReportsNine, null, null);
                string report = File.ReadAllText(Path.Combine(dir, "quote.html"));
                Assert.Contains("Q-2040", report);
                Assert.Contains("Casement window 36x48", report);
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        // The line's notes window edits the notes the configuration shows at line level: OK stamps the edited note with
        // the user, and the notes it cannot edit or does not show keep their text.
        [Fact]
        public void LineNotesWindowStampsTheEditedNoteAndKeepsTheOthers()
        {
            string dir = Path.Combine(Path.GetTempPath(), "lin-" + Guid.NewGuid().ToString("N"));
            try
            {
                clsApplicationObject app = App(dir);
                // Starting notes: note2 was last edited by bob, note3 has old text, and note1 is
                // absent.
                var line = new clsLineItem { LINotes = "<notes><note2 lastmodifiedusername=\"bob\">Gate code 4411</note2><note3>Old</note3></notes>" };
                // note1 is visible and editable, note2 is visible but disabled, and note3 is
                // enabled but hidden. The asserts expect note2 to be read-only, no txtNote3 box at
                // all, and both of those notes unchanged in the saved XML.
                var notes = new List<NoteRuntimeInformation>
                {
                    new NoteRuntimeInformation(new QuoteNoteConfiguration(NoteTypes.Note1)) { IsVisible = true, IsEnabled = true },
                    new NoteRuntimeInformation(new QuoteNoteConfiguration(NoteTypes.Note2)) { IsVisible = true, IsEnabled = false },
                    new NoteRuntimeInformation(new QuoteNoteConfiguration(NoteTypes.Note3)) { IsVisible = false, IsEnabled = true },
                };
                using (var form = new FormLineItemNotes(null, app, line, null, notes, new clsLineItemMaster(), null))
                {
                    // Show creates the window and its controls before they are searched.
                    form.Show();
                    Assert.True(((TextBox)form.Controls.Find("txtNote2", true)[0]).ReadOnly);
                    Assert.Empty(form.Controls.Find("txtNote3", true));
                    ((TextBox)form.Controls.Find("txtNote1", true)[0]).Text = " Measure again ";
                    ((Button)form.AcceptButton).PerformClick();
                }

                XmlDocument doc = new XmlDocument();
                doc.LoadXml(line.LINotes);
                // The typed text had spaces around it; the saved note is trimmed and stamped with
                // ann, the user from App.
                Assert.Equal("Measure again", doc.DocumentElement["note1"].InnerText);
                Assert.Equal("ann", doc.DocumentElement["note1"].GetAttribute("lastmodifiedusername"));
                Assert.Equal("Gate code 4411", doc.DocumentElement["note2"].InnerText);
                Assert.Equal("bob", doc.DocumentElement["note2"].GetAttribute("lastmodifiedusername"));
                Assert.Equal("Old", doc.DocumentElement["note3"].InnerText);
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        // A dealer opening the notes of a line that waits for engineering (the quote sent to engineering after the line's
        // last engineering) finds them read only.
        [Fact]
        public void LineNotesWindowIsReadOnlyForADealerWhileTheLineWaitsForEngineering()
        {
            string dir = Path.Combine(Path.GetTempPath(), "lin-" + Guid.NewGuid().ToString("N"));
            try
            {
                clsApplicationObject app = App(dir);
                // Engineering date now and last engineering an hour earlier: the quote went to
                // engineering after the line's last engineering.
                var quote = new clsQuotation { Status = QuoteStatus.Engineering, EngineeringDate = DateTime.Now };
                var lim = new clsLineItemMaster { LastEngineeringTime = DateTime.Now.AddHours(-1) };
                var notes = new List<NoteRuntimeInformation> { new NoteRuntimeInformation(new QuoteNoteConfiguration(NoteTypes.Note1)) { IsVisible = true, IsEnabled = true } };
                // The note is visible and enabled, so the read-only state can only come from the
                // quote and line master passed here.
                using (var form = new FormLineItemNotes(null, app, new clsLineItem(), quote, notes, lim, null))
                {
                    form.Show();
                    Assert.True(((TextBox)form.Controls.Find("txtNote1", true)[0]).ReadOnly);
                }
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }
            /// <summary>
            /// Searches the whole control tree and casts the first match. No match throws
            /// IndexOutOfRangeException from the empty array; a wrong type throws
            /// InvalidCastException.
            /// </summary>
            private static T Find<T>(Control form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, true)[0];
        }

        // A user outside the manufacturer without access to the fax queue gets the e-mail form only, with the subject left
        // to fill in; the manufacturer gets the subject filled in.
        [Fact]
        public void AnOutsideUserOnlyEmailsAndOnlyTheManufacturerGetsTheSubject()
        {
            string dir = Path.Combine(Path.GetTempPath(), "fx-" + Guid.NewGuid().ToString("N"));
            try
            {
                clsApplicationObject app = App(dir);
                // A loose mock with no setups, so every data call returns its type's default.
                app.DataAccess = new Mock<IDataAccess>().Object;
                // Builds an identical form each time, so the Manufacturer flag set below is the
                // only difference between the two checks.
                Func<FormEditFax> open = () => new FormEditFax(null, app, "quote.xml", "Acknowledgement", "<Report/>", "//Quote", new ActiveReportList(),
                    FaxDataParentIDTypes.NoneSelected, new clsQuotation(), "Order Confirmation for 17", ActiveReportLayoutType.Version9, null, "R1", null);
                using (FormEditFax form = open())
                {
                    // The title shows the e-mail form, and the suggested subject is not filled in
                    // for this user.
                    Assert.Equal(CenterpointUIResources.Strings.Email, form.Text);
                    Assert.Equal(string.Empty, Find<TextBox>(form, "textSubject").Text);
                }
                app.User.Manufacturer = true;
                using (FormEditFax form = open())
                    Assert.Equal("Order Confirmation for 17", Find<TextBox>(form, "textSubject").Text);
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        // Quotes added to the batch are listed once each, with their client, however often they are picked.
        [Fact]
        public void BatchPrintingListsEachPickedQuoteOnceWithItsClient()
        {
            string dir = Path.Combine(Path.GetTempPath(), "bp-" + Guid.NewGuid().ToString("N"));
            try
            {
                clsApplicationObject app = App(dir);
                var first = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "101", ClientID = Guid.NewGuid() };
                // Both quotes share one client ID, so the single GetClientName setup serves both.
                var second = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "102", ClientID = first.ClientID };
                var data = new Mock<IDataAccess>();
                data.Setup(d => d.GetClientsForUser(It.IsAny<Guid>(), false, false)).Returns(new NameGUIDList());
                data.Setup(d => d.LoadQuote(first.QuotationID)).Returns(first);
                data.Setup(d => d.LoadQuote(second.QuotationID)).Returns(second);
                data.Setup(d => d.GetClientName(first.ClientID)).Returns("Smith Windows");
                app.DataAccess = data.Object;
                using (var form = new FormBatchReportPrinting(app, dir, null, null, null))
                {
                    // UpdateQuotesListView is private and reached by reflection. The first quote
                    // is picked twice but must still give a single row.
                    typeof(FormBatchReportPrinting).GetMethod("UpdateQuotesListView", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                        .Invoke(form, new object[] { new ArrayList { first.QuotationID, second.QuotationID, first.QuotationID }, true });
                    ListView quotes = Find<ListView>(form, "lsvQuotes");
                    // Rows follow the order of first pick: 101, then 102.
                    Assert.Equal(new[] { "101", "102" }, quotes.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray());
                    // The second column of the second row holds the client name looked up by the
                    // shared client ID.
                    Assert.Equal("Smith Windows", quotes.Items[1].SubItems[1].Text);
                }
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }
    }
}
