using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    // The dealer's main window (MainWindowToolbarTests') saving a quote; the test answers the windows it opens as the user would.
    public class MainWindowQuoteFlowTests
    {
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
            using (WeltaRia.ClientApplication.Form1 form = MainWindowToolbarTests.MainWindow(out app, out clientID, settings: "<config RestartOrderProcessOnHeldReorder=\"true\"/>"))
            {
                clsQuotation order = MainWindowToolbarTests.Save(app, clientID, "Q-2", ChildQuoteTypes.None, QuoteStatus.OrderHeld);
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
