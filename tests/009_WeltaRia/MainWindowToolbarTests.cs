using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using ZALDETIA.QuoteManagement;

namespace Suite.Tests
{
    // The dealer's main window, made as CenterpointMain's RunMainForm makes it, on a new local database that the login's
    // synchronisation has enabled; the test answers the windows it opens as the user would.
    public class MainWindowToolbarTests
    {
        // (With a server, the dealer's installation that works with it; without one, a new installation with the settings.)
        internal static WeltaRia.ClientApplication.Form1 MainWindow(out clsApplicationObject app, out Guid clientID, DealerServer server = null, string settings = "")
        {
            string dir = server == null ? Path.Combine(Path.GetTempPath(), "mwt-" + Guid.NewGuid().ToString("N")) : Path.Combine(server.Folder, "office");
            Directory.CreateDirectory(dir);
            app = server == null ? ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid(), settings) : server.Installation("office");
            clientID = Guid.NewGuid();
            app.LocalDataAccess.InsertUsersToClientsRecord(app.User.UserID, clientID);
            Assert.True(app.LocalDataAccess.AddUser(app.User));
            app.LocalDataAccess.UpdateUserLastServerLoginTime(app.User.UserID, DateTime.Now);
            app.LocalDataAccess.GetMID();
            app.LocalDataAccess.SaveServerTimeStamp(DateTime.Now);
            app.TranslationConfig = new ZALDETIA.ApplicationConfiguration.TranslationConfiguration(Application.CurrentCulture.Name);   // as the start sets it
            var form = new WeltaRia.ClientApplication.Form1(dir, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), System.Drawing.SystemIcons.Application,
                LoginState.LoginPass, false, DateTime.Now, TimeSpan.Zero);
            return form;
        }

        internal static clsQuotation Save(clsApplicationObject app, Guid clientID, string number, ChildQuoteTypes childType, QuoteStatus status = QuoteStatus.Ordered, QuoteErrors error = QuoteErrors.None,
            clsLineItemMaster line = null)
        {
            PersonalInfoTag tag;
            tag.gUserID = app.User.UserID;
            tag.gMachineID = app.User.MachineID;
            var quote = new clsQuotation(tag) { QuoteNumber = number, UserQuoteNumber = number, QuotationName = number, ProjectName = "Lee",
                ClientID = clientID, ChildType = childType, Status = status, QuoteError = error };
            if (line != null)
                quote.AddLineItemMaster(line);
            Assert.True(new WeltaRia.SimpleQuoteOperations(app).SaveQuote(quote, true, true));
            return quote;
        }

        // Clicks a toolbar button whose job picks a quote in the quote search (the quote numbered so), and gives what the
        // windows opened after it said: a message's text, or the name of the window's class; each is closed as it opens.
        static List<string> PickQuote(WeltaRia.ClientApplication.Form1 form, string button, string number)
        {
            var seen = new List<string>();
            var dialogs = new Timer { Interval = 100 };
            dialogs.Tick += delegate
            {
                foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f != form && f.Visible).ToArray())
                {
                    var search = open as FormQuoteSearch;
                    if (search != null && seen.Count > 0)
                        search.Close();   // Contract Adj asks again after its answer: the user cancels
                    else if (search != null)
                    {
                        QuoteSearch qs = search.Controls.Find("ctlQuoteSearch", true).OfType<QuoteSearch>().Single();
                        qs.FindButton.PerformClick();
                        ListView list = qs.Controls.Find("listView1", true).OfType<ListView>().Single();
                        list.SelectedItems.Clear();
                        list.Items.Cast<ListViewItem>().Single(i => i.Text == number).Selected = true;
                        ((Button)qs.Controls.Find("butOpen", true).Single()).PerformClick();
                    }
                    else
                    {
                        var box = open as ZALDETIAMessageBox;
                        seen.Add(box != null ? box.Controls.Find("textBox1", true)[0].Text : open.GetType().Name);
                        foreach (DataGridView grid in open.Controls.Find("dataGridViewLI", true))   // the return window's available quantities
                            seen.AddRange(grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["columnAvailableQuantity"].Value).Where(v => v != null).Select(Convert.ToString));
                        open.Close();
                    }
                }
            };
            dialogs.Start();
            // A mouse click on the button raises the toolbar's ItemClicked (Mono's PerformClick doesn't).
            var toolbar = (ToolStrip)form.Controls.Find("toolBar1", true)[0];
            typeof(ToolStrip).GetMethod("OnItemClicked", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                .Invoke(toolbar, new object[] { new ToolStripItemClickedEventArgs(toolbar.Items[button]) });
            dialogs.Stop();
            return seen;
        }

        // Contract Adj takes a saved ordinary quote (ChildType None) past its check of the quote's type: it goes on to ask
        // whether the client allows adjustments (the server's SQL data access, here a mock that answers no); a child quote of
        // another type (a remake) is refused by it and by New Return (which takes an ordinary one, below). The toolbar shows
        // Contract Adj only to a manufacturer with the feature and its right: not to this dealer; and Reject only for an open quote.
        [Fact]
        public void NewReturnAndContractAdj_TakeAnOrdinaryQuote_AndRefuseAChildQuoteOfAnotherType()
        {
            clsApplicationObject app;
            Guid clientID;
            using (WeltaRia.ClientApplication.Form1 form = MainWindow(out app, out clientID))
            {
                Save(app, clientID, "Q-1", ChildQuoteTypes.None);
                Save(app, clientID, "Q-2", ChildQuoteTypes.Remake);
                app.RemoteDataAccessSQL = new Moq.Mock<ZALDETIA.IDataAccess.ARemoteDataAccessSQL>().Object;
                form.Show();

                var toolbar = (ToolStrip)form.Controls.Find("toolBar1", true)[0];
                Assert.False(toolbar.Items["toolBarButtonContractAdjustment"].Available);
                Assert.False(toolbar.Items["toolBarButtonReject"].Available);   // no quote open to reject
                Assert.Equal(new[] { "MessageBoxForm" }, PickQuote(form, "toolBarButtonNewReturn", "Q-2"));
                Assert.Equal(new[] { "Contract adjustments are not enabled for this client" }, PickQuote(form, "toolBarButtonContractAdjustment", "Q-1"));
                Assert.Equal(new[] { "Cannot create a contract adjustment for a Remake" }, PickQuote(form, "toolBarButtonContractAdjustment", "Q-2"));
            }
        }

        // A dealer's New Return on an ordered ordinary quote that the server holds: the return window shows each line's
        // available quantity, what the server's returns of the quote have not taken of it (the dealer asks the server through
        // its remote data access).
        [Fact]
        public void DealersNewReturn_ShowsWhatTheServersReturnsLeftOfEachLine()
        {
            using (var server = new DealerServer())
            {
                server.Start();
                clsApplicationObject app;
                Guid clientID;
                using (WeltaRia.ClientApplication.Form1 form = MainWindow(out app, out clientID, server))
                {
                    var door = new clsLineItem { Quantity = 5 };
                    var lim = new clsLineItemMaster { Quantity = 5 };
                    lim.AddLineItem(door);
                    clsQuotation order = Save(app, clientID, "Q-4", ChildQuoteTypes.None, line: lim);
                    lim = new clsLineItemMaster { Quantity = -2 };
                    lim.AddLineItem(new clsLineItem { Quantity = -2, SourceLineItem = door.LineItemID });
                    clsQuotation earlier = Save(app, clientID, "Q-4-R1", ChildQuoteTypes.Return, line: lim);
                    earlier.ParentQuotes.Add(new QuoteRelationShip { ParentID = order.QuotationID, ChildID = earlier.QuotationID });
                    string error = "";
                    Assert.True(new QuoteServerSave(app).DoServerSave(order, ref error, true), error);
                    Assert.True(new QuoteServerSave(app).DoServerSave(earlier, ref error, true), error);
                    form.Show();

                    Assert.Equal(new[] { "FormLISelect", "3" }, PickQuote(form, "toolBarButtonNewReturn", "Q-4").SkipWhile(s => s != "FormLISelect"));
                }
            }
        }

        // New Return on a return that the quote search finds but that cannot be returned here, as its order is not on this
        // computer or it has none: the return window does not open (for a return with no order, no window at all), and the
        // return is left unlocked.
        [Fact]
        public void DealersNewReturn_OnAReturnWhoseOrderIsNotHere_OpensNothing_AndUnlocksIt()
        {
            clsApplicationObject app;
            Guid clientID;
            using (WeltaRia.ClientApplication.Form1 form = MainWindow(out app, out clientID))
            {
                PersonalInfoTag tag;
                tag.gUserID = app.User.UserID;
                tag.gMachineID = app.User.MachineID;
                var orphan = new clsQuotation(tag) { QuoteNumber = "R-1", UserQuoteNumber = "R-1", QuotationName = "R-1", ProjectName = "Lee", ClientID = clientID, ChildType = ChildQuoteTypes.Return };
                orphan.ParentQuotes.Add(new QuoteRelationShip { ParentID = Guid.NewGuid(), ChildID = orphan.QuotationID, ChildType = ChildQuoteTypes.Return });
                Assert.True(new WeltaRia.SimpleQuoteOperations(app).SaveQuote(orphan, true, true));
                clsQuotation standalone = Save(app, clientID, "R-2", ChildQuoteTypes.Return, QuoteStatus.None);
                form.Show();

                Assert.DoesNotContain("FormLISelect", PickQuote(form, "toolBarButtonNewReturn", "R-1"));   // (loading the missing order reports it)
                Assert.False(app.LocalDataAccess.QuoteIsLocked(orphan.QuotationID));
                Assert.Empty(PickQuote(form, "toolBarButtonNewReturn", "R-2"));
                Assert.False(app.LocalDataAccess.QuoteIsLocked(standalone.QuotationID));
            }
        }

        // The project list's Remove certification, answered Yes, makes a dealer's certified quote open again (None) in the
        // local data, so that it can be certified again.
        [Fact]
        public void RemoveCertification_MakesADealersCertifiedQuoteOpenAgain()
        {
            clsApplicationObject app;
            Guid clientID;
            using (WeltaRia.ClientApplication.Form1 form = MainWindow(out app, out clientID))
            {
                clsQuotation quote = Save(app, clientID, "Q-5", ChildQuoteTypes.None, QuoteStatus.Certified);
                form.Show();
                var dialogs = new Timer { Interval = 100 };
                dialogs.Tick += delegate
                {
                    foreach (ZALDETIAMessageBox box in Application.OpenForms.OfType<ZALDETIAMessageBox>().ToArray())
                        box.DialogResult = DialogResult.Yes;
                };
                dialogs.Start();
                form.RemoveCertify(quote.QuotationID);
                dialogs.Stop();
                Assert.Equal(QuoteStatus.None, app.LocalDataAccess.LoadQuote(quote.QuotationID, false).Status);
            }
        }

        // Deleting a dealer's return from the project list: a delete the user cancels leaves the original's line master marked
        // as taken by a return, and so does one that goes ahead while another return still takes another line of it.
        [Fact]
        public void DeletingAReturn_KeepsTheOriginalsReturnMark_WhileAReturnStillTakesFromIt()
        {
            clsApplicationObject app;
            Guid clientID;
            using (WeltaRia.ClientApplication.Form1 form = MainWindow(out app, out clientID))
            {
                var lim = new clsLineItemMaster { Quantity = 1, ReturnLIM = ReturnLIMTypes.ExistingLIMReferencedForReturn };
                lim.AddLineItem(new clsLineItem { Quantity = 1 });
                lim.AddLineItem(new clsLineItem { Quantity = 1 });
                clsQuotation order = Save(app, clientID, "Q-6", ChildQuoteTypes.None, line: lim);
                var returns = new List<clsQuotation>();
                foreach (clsLineItem taken in lim.LineItems)
                {
                    var rlim = new clsLineItemMaster { Quantity = -1, ReturnLIM = ReturnLIMTypes.Return, SourceLineItemMaster = lim.LineItemMasterID };
                    rlim.AddLineItem(new clsLineItem { Quantity = -1, SourceLineItem = taken.LineItemID });
                    clsQuotation ret = Save(app, clientID, "Q-6-R" + (returns.Count + 1), ChildQuoteTypes.Return, QuoteStatus.None, line: rlim);
                    ret.ParentQuotes.Add(new QuoteRelationShip { ParentID = order.QuotationID, ChildID = ret.QuotationID, ChildType = ChildQuoteTypes.Return });
                    Assert.True(new WeltaRia.SimpleQuoteOperations(app).SaveQuote(ret, true, true));
                    returns.Add(ret);
                }
                Func<ReturnLIMTypes> mark = () => new WeltaRia.SimpleQuoteOperations(app)
                    .LoadQuote(order.QuotationID, false, false, app.AppConfig.ApplicationName, false).LineItemMasters[0].ReturnLIM;
                form.Show();
                var dialogs = new Timer { Interval = 100 };
                dialogs.Tick += delegate
                {
                    foreach (ZALDETIAMessageBox box in Application.OpenForms.OfType<ZALDETIAMessageBox>().ToArray())
                        box.DialogResult = DialogResult.Cancel;
                };
                dialogs.Start();
                form.OnDeleteQuote(returns[0].QuotationID);
                dialogs.Stop();
                Assert.NotNull(app.LocalDataAccess.LoadQuote(returns[0].QuotationID, false, false));
                Assert.Equal(ReturnLIMTypes.ExistingLIMReferencedForReturn, mark());

                form.OnDeleteQuote(returns[0].QuotationID, true);
                Assert.Null(app.LocalDataAccess.LoadQuote(returns[0].QuotationID, false, false));
                Assert.Equal(ReturnLIMTypes.ExistingLIMReferencedForReturn, mark());
            }
        }

        // Closing a dealer's main window while a quote waits to be sent to the server asks about it; Cancel there keeps the
        // window open, and with it the quotes saved only for the session (temporarily), which a close removes.
        [Fact]
        public void CancelledClose_KeepsTheTemporarilySavedQuotes()
        {
            using (var server = new DealerServer())
            {
                server.Start();
                clsApplicationObject app;
                Guid clientID;
                using (WeltaRia.ClientApplication.Form1 form = MainWindow(out app, out clientID, server))
                {
                    clsQuotation unsent = Save(app, clientID, "Q-7", ChildQuoteTypes.None, QuoteStatus.None);
                    clsQuotation temporary = Save(app, clientID, "Q-8", ChildQuoteTypes.None, QuoteStatus.None);
                    app.LocalDataAccess.UpdateQuoteDirtyBit(unsent.QuotationID, LocalQuoteDirtyBit.UploadToServer);
                    app.LocalDataAccess.UpdateQuoteDirtyBit(temporary.QuotationID, LocalQuoteDirtyBit.TemporarySave);
                    form.Show();
                    app.StartNetworkMonitor();   // (the start's background thread starts it after its preloads)
                    for (DateTime end = DateTime.Now.AddSeconds(30); !app.NetworkIsAvailable && DateTime.Now < end; System.Threading.Thread.Sleep(100))
                        Application.DoEvents();
                    int asked = 0;
                    var dialogs = new Timer { Interval = 100 };
                    dialogs.Tick += delegate
                    {
                        foreach (ZALDETIA.CenterpointUI.FormDirtyQuotes dirty in Application.OpenForms.OfType<ZALDETIA.CenterpointUI.FormDirtyQuotes>().ToArray())
                        {
                            asked++;
                            dirty.Close();
                        }
                    };
                    dialogs.Start();
                    form.Close();
                    dialogs.Stop();
                    app.StopNetworkMonitor();

                    Assert.Equal(1, asked);
                    Assert.False(form.IsDisposed);
                    Assert.NotNull(app.LocalDataAccess.LoadQuote(temporary.QuotationID, false, false));
                }
            }
        }

        // "View Retail Quotes with errors" above the project list shows the user's quotes with errors (the main window's
        // ViewQuoteErrors, which also shows them when the window is first shown); once shown, the main window no longer
        // stays on top, so the dialogs it opens show above it.
        [Fact]
        public void ViewQuotesWithErrors_ShowsThem_AndTheShownMainWindowIsNotOnTop()
        {
            clsApplicationObject app;
            Guid clientID;
            using (WeltaRia.ClientApplication.Form1 form = MainWindow(out app, out clientID))
            {
                Save(app, clientID, "Q-3", ChildQuoteTypes.None, QuoteStatus.None, QuoteErrors.Pricing);
                int shown = 0;
                var dialogs = new Timer { Interval = 100 };
                dialogs.Tick += delegate
                {
                    foreach (WeltaRia.FormQuoteErrors errors in Application.OpenForms.OfType<WeltaRia.FormQuoteErrors>().ToArray())
                    {
                        shown++;
                        errors.Close();
                    }
                };
                dialogs.Start();
                form.Show();
                for (DateTime end = DateTime.Now.AddSeconds(5); shown == 0 && DateTime.Now < end; System.Threading.Thread.Sleep(50))
                    Application.DoEvents();
                Assert.Equal(1, shown);
                Assert.False(form.TopMost);

                ((Button)form.Controls.Find("projectControl1", true)[0].Controls.Find("button1", true)[0]).PerformClick();
                Assert.Equal(2, shown);
                dialogs.Stop();
            }
        }
    }
}
