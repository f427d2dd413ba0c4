using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    // The dealer's main window (Form1, made as CenterpointMain's RunMainForm makes it, on a new local database that the
    // login's synchronisation has enabled) saving a quote; the test answers the windows it opens as the user would.
    public class MainWindowQuoteFlowTests
    {
        static WeltaRia.ClientApplication.Form1 MainWindow(out clsApplicationObject app, out Guid clientID, string settings = "")
        {
            string dir = Path.Combine(Path.GetTempPath(), "mwq-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid(), settings);
            clientID = Guid.NewGuid();
            app.LocalDataAccess.InsertUsersToClientsRecord(app.User.UserID, clientID);
            Assert.True(app.LocalDataAccess.AddUser(app.User));
            app.LocalDataAccess.UpdateUserLastServerLoginTime(app.User.UserID, DateTime.Now);
            app.LocalDataAccess.GetMID();
            app.LocalDataAccess.SaveServerTimeStamp(DateTime.Now);
            app.TranslationConfig = new ZALDETIA.ApplicationConfiguration.TranslationConfiguration(Application.CurrentCulture.Name);
            return new WeltaRia.ClientApplication.Form1(dir, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), System.Drawing.SystemIcons.Application,
                LoginState.LoginPass, false, DateTime.Now, TimeSpan.Zero);
        }

        static clsQuotation Save(clsApplicationObject app, Guid clientID, string number, QuoteStatus status)
        {
            PersonalInfoTag tag;
            tag.gUserID = app.User.UserID;
            tag.gMachineID = app.User.MachineID;
            var quote = new clsQuotation(tag) { QuoteNumber = number, UserQuoteNumber = number, QuotationName = number, ProjectName = "Lee",
                ClientID = clientID, Status = status };
            Assert.True(new WeltaRia.SimpleQuoteOperations(app).SaveQuote(quote, true, true));
            return quote;
        }

        // Calls one of the main window's own steps, closing each window it opens (as the user's OK) and giving their titles.
        static object Run(WeltaRia.ClientApplication.Form1 form, out List<string> seen, string method, params object[] args)
        {
            var shown = seen = new List<string>();
            var dialogs = new Timer { Interval = 100 };
            dialogs.Tick += delegate
            {
                foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f != form && f.Visible).ToArray())
                {
                    shown.Add(open.Text);
                    open.Close();
                }
            };
            dialogs.Start();
            try
            {
                MethodInfo step = typeof(WeltaRia.ClientApplication.Form1).GetMethods(BindingFlags.Instance | BindingFlags.NonPublic)
                    .Single(m => m.Name == method && m.GetParameters().Length == args.Length);
                return step.Invoke(form, args);
            }
            catch (TargetInvocationException e)
            {
                throw e.InnerException;
            }
            finally
            {
                dialogs.Stop();
            }
        }

        // Saving a held order in an impersonated session (an administrator's look at a user's session, which may save nothing):
        // the save is refused with the session's message, and the order stays as it was, held and in the order workflow, in
        // memory and on the server (the restart of the order process that a save of a held order makes is not begun).
        [Fact]
        public void SavingAHeldOrderInAnImpersonatedSession_IsRefused_AndLeavesTheOrderHeldInItsWorkflow()
        {
            clsApplicationObject app;
            Guid clientID;
            using (WeltaRia.ClientApplication.Form1 form = MainWindow(out app, out clientID, "<config RestartOrderProcessOnHeldReorder=\"true\"/>"))
            {
                clsQuotation order = Save(app, clientID, "Q-2", QuoteStatus.OrderHeld);
                form.Show();
                var server = new Moq.Mock<ZALDETIA.RemoteDataAccess.IRemoteDataAccess>();
                app.RemoteDataAccess = server.Object;
                app.User.SecurityXML = "<Security><CanEditHeldOrders value='true'/></Security>";
                app.User.ImpersonatedSession = true;

                List<string> seen;
                Assert.Equal(false, Run(form, out seen, "Current_SaveQuote", order, false, true, true, true, true, false, false, false, false, false, false,
                    QuoteSaveContext.StandardSave, false));
                Assert.Single(seen);
                Assert.Equal(QuoteStatus.OrderHeld, order.Status);
                server.Verify(r => r.DeleteQuoteWFInfo(order.QuotationID), Moq.Times.Never());
            }
        }
    }
}
