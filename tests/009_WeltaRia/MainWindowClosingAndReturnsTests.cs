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

namespace Suite.Tests
{
    // The dealer's main window, made as CenterpointMain's RunMainForm makes it (as in MainWindowToolbarTests), and its returns.
    public class MainWindowClosingAndReturnsTests
    {
        // New Return (the toolbar's) on a return that the quote search finds but that cannot be returned here, as its order is
        // not on this computer or it has none: the return window does not open (for a return with no order, no window at all),
        // and the return is left unlocked.
        [Fact]
        public void DealersNewReturn_OnAReturnWhoseOrderIsNotHere_OpensNothing_AndUnlocksIt()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mwc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid());
            Guid clientID = Guid.NewGuid();
            app.LocalDataAccess.InsertUsersToClientsRecord(app.User.UserID, clientID);
            Assert.True(app.LocalDataAccess.AddUser(app.User));
            app.LocalDataAccess.UpdateUserLastServerLoginTime(app.User.UserID, DateTime.Now);
            app.LocalDataAccess.GetMID();
            app.LocalDataAccess.SaveServerTimeStamp(DateTime.Now);
            app.TranslationConfig = new ZALDETIA.ApplicationConfiguration.TranslationConfiguration(Application.CurrentCulture.Name);
            using (var form = new WeltaRia.ClientApplication.Form1(dir, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), System.Drawing.SystemIcons.Application,
                LoginState.LoginPass, false, DateTime.Now, TimeSpan.Zero))
            {
                PersonalInfoTag tag;
                tag.gUserID = app.User.UserID;
                tag.gMachineID = app.User.MachineID;
                var orphan = new clsQuotation(tag) { QuoteNumber = "R-1", UserQuoteNumber = "R-1", QuotationName = "R-1", ProjectName = "Lee", ClientID = clientID, ChildType = ChildQuoteTypes.Return };
                orphan.ParentQuotes.Add(new QuoteRelationShip { ParentID = Guid.NewGuid(), ChildID = orphan.QuotationID, ChildType = ChildQuoteTypes.Return });
                var standalone = new clsQuotation(tag) { QuoteNumber = "R-2", UserQuoteNumber = "R-2", QuotationName = "R-2", ProjectName = "Lee", ClientID = clientID, ChildType = ChildQuoteTypes.Return };
                Assert.True(new WeltaRia.SimpleQuoteOperations(app).SaveQuote(orphan, true, true));
                Assert.True(new WeltaRia.SimpleQuoteOperations(app).SaveQuote(standalone, true, true));
                form.Show();

                Func<clsQuotation, List<string>> newReturn = ret =>
                {
                    var seen = new List<string>();
                    var dialogs = new Timer { Interval = 100 };
                    dialogs.Tick += delegate
                    {
                        foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f != form && f.Visible).ToArray())
                        {
                            var search = open as FormQuoteSearch;
                            if (search != null)
                            {
                                QuoteSearch qs = search.Controls.Find("ctlQuoteSearch", true).OfType<QuoteSearch>().Single();
                                qs.FindButton.PerformClick();
                                ListView list = qs.Controls.Find("listView1", true).OfType<ListView>().Single();
                                list.SelectedItems.Clear();
                                list.Items.Cast<ListViewItem>().Single(i => i.Text == ret.UserQuoteNumber).Selected = true;
                                ((Button)qs.Controls.Find("butOpen", true).Single()).PerformClick();
                            }
                            else
                            {
                                seen.Add(open.GetType().Name);
                                open.Close();
                            }
                        }
                    };
                    dialogs.Start();
                    var toolbar = (ToolStrip)form.Controls.Find("toolBar1", true)[0];
                    try
                    {
                        typeof(ToolStrip).GetMethod("OnItemClicked", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                            .Invoke(toolbar, new object[] { new ToolStripItemClickedEventArgs(toolbar.Items["toolBarButtonNewReturn"]) });
                    }
                    finally
                    {
                        dialogs.Stop();
                    }
                    return seen;
                };

                Assert.DoesNotContain("FormLISelect", newReturn(orphan));   // (loading the missing order reports it)
                Assert.False(app.LocalDataAccess.QuoteIsLocked(orphan.QuotationID));
                Assert.Empty(newReturn(standalone));
                Assert.False(app.LocalDataAccess.QuoteIsLocked(standalone.QuotationID));
            }
        }
    }
}
