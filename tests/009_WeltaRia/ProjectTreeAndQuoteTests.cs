using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using WeltaRia;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.User;

namespace Suite.Tests
{
    // The main window's project list (ProjectControl with its project tree, as Form1 drives it) and its quotes, on the local
    // database the application object makes in a new folder.
    public class ProjectTreeAndQuoteTests
    {
        internal static clsApplicationObject CreateApp(string dir, Guid userID, string settings = "")
        {
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/>" + settings + "</CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), User = new clsUser { UserID = userID } });
            app.LocalDataAccess.UserID = userID;
            app.DataAccess = app.LocalDataAccess;   // a dealer works on the local data (CenterpointMain's RunMainForm)
            return app;
        }

        private static readonly Guid DealerClientID = Guid.NewGuid();

        // The user's client (the login's synchronisation writes it), which the new quote window gives the quote: the list shows
        // the quotes of the user's clients.
        private static clsApplicationObject CreateAppWithClient(string dir, Guid userID, string settings = "")
        {
            clsApplicationObject app = CreateApp(dir, userID, settings);
            app.LocalDataAccess.InsertUsersToClientsRecord(userID, DealerClientID);
            return app;
        }

        // A quote as File > New > New quote makes it (Current_NewQuote) and Save stores it (Form_SaveQuoteThread).
        private static clsQuotation SaveNewQuote(clsApplicationObject app, SimpleQuoteOperations sqo, string project, string name)
        {
            PersonalInfoTag tag;
            tag.gUserID = app.User.UserID;
            tag.gMachineID = app.User.MachineID;
            var quote = new clsQuotation(tag) { QuotationName = name, ProjectName = project, ClientID = DealerClientID };
            Assert.True(sqo.SaveQuote(quote, true, true));
            return quote;
        }

        private static ProjectControl ShowProjectControl(Form form, clsApplicationObject app, SimpleQuoteOperations sqo)
        {
            var pc = new ProjectControl { Dock = DockStyle.Fill };
            form.Controls.Add(pc);
            form.Show();
            pc.Initialize(app, sqo, false, false, new WeltaRia.ProgrammingPoints.ProgrammingPoints());
            return pc;
        }

        private static TreeView TreeOf(Control c)
        {
            if (c is TreeView) return (TreeView)c;
            foreach (Control child in c.Controls)
            {
                TreeView t = TreeOf(child);
                if (t != null) return t;
            }
            return null;
        }

        // File > New > New project adds a project to the list; renaming a project renames its quotes (the open ones through
        // RenameProject, the others in the local database); a list built anew shows the made project again (it is kept in the
        // user's preferences, ProjectsXML, which the main window stores when it closes).
        [Fact]
        public void NewProject_IsListed_ARenamedProjectRenamesItsQuotes_AndANewListShowsItAgain()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            Guid userID = Guid.NewGuid();
            clsApplicationObject app = CreateAppWithClient(dir, userID);
            var sqo = new SimpleQuoteOperations(app);
            clsQuotation quote = SaveNewQuote(app, sqo, "Smith", "Kitchen");
            var renamed = new List<Guid>();
            using (var form = new Form())
            {
                ProjectControl pc = ShowProjectControl(form, app, sqo);
                pc.RenameProject += (id, name) => renamed.Add(id);
                Assert.Contains("Smith", pc.Projects.Cast<string>());

                pc.NewProject();
                Assert.Contains("Project", pc.Projects.Cast<string>());

                TreeNode smith = TreeOf(pc).Nodes.Cast<TreeNode>().First(n => n.Text == "Smith");
                Assert.Equal("Kitchen", smith.Nodes[0].Text);
                smith.BeginEdit();
                TreeOf(pc).Controls.OfType<TextBox>().First().Text = "Smith & Sons";
                smith.EndEdit(false);

                Assert.Equal(new[] { quote.QuotationID }, renamed);
                Assert.Contains("Smith & Sons", pc.Projects.Cast<string>());
                Assert.DoesNotContain("Smith", pc.Projects.Cast<string>());
                Assert.Equal("Smith & Sons", sqo.LoadQuote(quote.QuotationID, false, false, app.AppConfig.ApplicationName, false).ProjectName);
            }
            using (var form = new Form())
            {
                ProjectControl pc = ShowProjectControl(form, app, sqo);
                Assert.Equal(new[] { "Project", "Smith & Sons" }, pc.Projects.Cast<string>().OrderBy(p => p));
            }
        }

        // File > Exit: the main window, made as CenterpointMain's RunMainForm makes it for a dealer, closes and is disposed
        // without an exception (its Dispose names WPF's RenderCapability, which the PresentationCore stand-in serves under
        // Mono), and the project made in it (File > New > New project) is in the preferences it stored on closing.
        [Fact]
        public void MainWindow_ExitClosesIt_AndStoresTheProjectsMadeInIt()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = CreateAppWithClient(dir, Guid.NewGuid());
            var form = new WeltaRia.ClientApplication.Form1(dir, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), System.Drawing.SystemIcons.Application,
                LoginState.LoginPass, false, DateTime.Now, TimeSpan.Zero);
            form.Show();
            var file = (ToolStripMenuItem)form.MainMenuStrip.Items["mnuFile"];
            ((ToolStripMenuItem)file.DropDownItems["mnuNew"]).DropDownItems["mnuNewProject"].PerformClick();

            file.DropDownItems["mnuExit"].PerformClick();

            Assert.True(form.IsDisposed);
            var stored = new System.Xml.XmlDocument();
            stored.Load(Path.Combine(dir, "Properties.xml"));
            Assert.Equal("<Project>Project</Project>", stored.DocumentElement["ProjectsXML"].InnerText);
        }

        // File > Exit with the performance export on: today's performance data goes to ConfigurationPerformanceData.csv in the
        // working folder, each configurator session's rows together under one number, the sessions in the order they began,
        // although their rows were made interleaved.
        [Fact]
        public void MainWindow_ExitExportsEachConfiguratorSessionsRowsUnderOneNumber()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(dir, "BaseCampFiles"));
            clsApplicationObject app = CreateAppWithClient(dir, Guid.NewGuid(), "<config EnableConfiguratorDiscreteOperationPerformanceExport=\"true\"/>");
            var data = new ConfiguratorPerformanceData();
            Guid first = new Guid("00000000-0000-0000-0000-000000000001"), second = new Guid("00000000-0000-0000-0000-000000000002");
            foreach (Guid session in new[] { first, second, first })
                data.TimedInfo.Add(new TimedInfo { ConfiguratorSessionID = session, Operation = TimedInfoOperation.Login, CreationTime = DateTime.Today.AddMinutes(data.TimedInfo.Count) });
            Directory.CreateDirectory(Path.Combine(dir, "BaseCampFiles", app.User.UserID.ToString()));
            data.WriteFile(Path.Combine(dir, "BaseCampFiles", app.User.UserID.ToString(), "ConfiguratorPerformanceDataForExport_" + DateTime.Now.ToString("MMddyyyy", System.Globalization.CultureInfo.InvariantCulture)));
            string workingFolder = Environment.CurrentDirectory;
            Environment.CurrentDirectory = dir;
            try
            {
                var form = new WeltaRia.ClientApplication.Form1(dir, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), System.Drawing.SystemIcons.Application,
                    LoginState.LoginPass, false, DateTime.Now, TimeSpan.Zero);
                form.Show();
                ((ToolStripMenuItem)form.MainMenuStrip.Items["mnuFile"]).DropDownItems["mnuExit"].PerformClick();
            }
            finally
            {
                Environment.CurrentDirectory = workingFolder;
            }
            Assert.Equal(new[] { "1", "1", "2" }, File.ReadAllLines(Path.Combine(dir, "ConfigurationPerformanceData.csv")).Skip(1).Select(l => l.Split(',')[0]));
        }

        // The dealer's session is online while the server (its stand-in) answers: the main window, activated by the window
        // manager of the display (under Mono only one activates a window), starts the network monitor, which finds the server.
        [Fact]
        public void MainWindow_OnceActivated_FindsTheServerAndGoesOnline()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            var server = new DealerServer();
            server.Start();
            var manager = System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo("openbox") { UseShellExecute = false });
            try
            {
                clsApplicationObject app = CreateAppWithClient(dir, Guid.NewGuid(), "<config RemoteServer1=\"" + server.Address + "\"/><config SecureService=\"SecureServices.asmx\"/>" +
                    "<config PreloadQuoteControls=\"false\"/>");
                using (var form = new WeltaRia.ClientApplication.Form1(dir, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), System.Drawing.SystemIcons.Application,
                    LoginState.LoginPass, false, DateTime.Now, TimeSpan.Zero))
                {
                    Assert.False(app.NetworkIsAvailable);
                    form.Show();
                    for (DateTime end = DateTime.Now.AddSeconds(30); !app.NetworkIsAvailable && DateTime.Now < end; System.Threading.Thread.Sleep(100))
                        Application.DoEvents();
                    Assert.True(app.NetworkIsAvailable);
                    app.StopNetworkMonitor();
                }
            }
            finally
            {
                manager.Kill();
                server.Dispose();
            }
        }

        // A quote whose child quotes are not on this computer can be expanded: expanding it asks the main window for them
        // (LoadChildQuotesForTree, which offers to import them) instead of showing an empty branch.
        [Fact]
        public void ExpandingAQuoteWhoseChildQuotesAreNotLocal_AsksForThem()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = CreateAppWithClient(dir, Guid.NewGuid());
            var sqo = new SimpleQuoteOperations(app);
            PersonalInfoTag tag;
            tag.gUserID = app.User.UserID;
            tag.gMachineID = app.User.MachineID;
            var parent = new clsQuotation(tag) { QuotationName = "Order", ProjectName = "Lee", ClientID = DealerClientID };
            parent.ChildQuotes.Add(new QuoteRelationShip { ParentID = parent.QuotationID, ChildID = Guid.NewGuid() });
            Assert.True(sqo.SaveQuote(parent, true, true));
            var asked = new List<Guid>();
            using (var form = new Form())
            {
                ProjectControl pc = ShowProjectControl(form, app, sqo);
                pc.LoadChildQuotesForTree += id => asked.Add(id);
                TreeNode order = TreeOf(pc).Nodes.Cast<TreeNode>().First(n => n.Text == "Lee").Nodes[0];
                order.Expand();
                Assert.Equal(new[] { parent.QuotationID }, asked);
                Assert.False(order.IsExpanded);
            }
        }

        // An ordered quote with two child quotes (a return and a remake, as File > Import quote brings them with their parent):
        // its project shows it once, its child quotes once each under it, and both expand (the grid the tree is built from
        // takes the child rows out and puts them back under their parents when it groups its rows by project).
        [Fact]
        public void QuoteWithTwoChildQuotes_ShowsOnceUnderItsProject_WithEachChildOnceUnderIt()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = CreateAppWithClient(dir, Guid.NewGuid());
            var sqo = new SimpleQuoteOperations(app);
            PersonalInfoTag tag;
            tag.gUserID = app.User.UserID;
            tag.gMachineID = app.User.MachineID;
            var parent = new clsQuotation(tag) { QuotationName = "Porch order", ProjectName = "Lee", ClientID = DealerClientID, Status = QuoteStatus.Ordered };
            var children = new[] { ChildQuoteTypes.Return, ChildQuoteTypes.Remake }.Select(type =>
                new clsQuotation(tag) { QuotationName = type.ToString(), ProjectName = "Lee", ClientID = DealerClientID, ChildType = type }).ToArray();
            foreach (clsQuotation child in children)
            {
                parent.ChildQuotes.Add(new QuoteRelationShip { ParentID = parent.QuotationID, ChildID = child.QuotationID });
                child.ParentQuotes.Add(new QuoteRelationShip { ParentID = parent.QuotationID, ChildID = child.QuotationID });
            }
            foreach (clsQuotation quote in children.Prepend(parent))
                Assert.True(sqo.SaveQuote(quote, true, true));
            using (var form = new Form())
            {
                ProjectControl pc = ShowProjectControl(form, app, sqo);
                TreeNode lee = TreeOf(pc).Nodes.Cast<TreeNode>().Single(n => n.Text == "Lee");
                TreeNode order = Assert.Single(lee.Nodes.Cast<TreeNode>());
                Assert.Equal("Porch order", order.Text);
                Assert.Equal(new[] { "Remake", "Return" }, order.Nodes.Cast<TreeNode>().Select(n => n.Text).OrderBy(t => t));
                lee.Expand();
                order.Expand();
                Assert.True(order.IsExpanded);
            }
        }

        // A download folder the configuration shows (the quote shells): at login the tree asks the main window to download its
        // quotes, the quotes downloaded for it show under the folder, and logging off cancels the update while it runs.
        [Fact]
        public void QuoteShellFolder_IsUpdatedAtLogin_ShowsItsQuotes_AndItsRunningUpdateIsCancelled()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = CreateAppWithClient(dir, Guid.NewGuid(), "<config ShowQuoteShellFolder=\"true\"/>");
            var sqo = new SimpleQuoteOperations(app);
            clsQuotation shell = SaveNewQuote(app, sqo, "Brown", "Bay window");
            var started = new List<bool>();
            var cancelled = new List<ReasonForLocalDownloadMessage>();
            using (var form = new Form())
            {
                ProjectControl pc = ShowProjectControl(form, app, sqo);
                pc.UpdateQuoteShellFolder += onLogin => { started.Add(onLogin); return true; };
                pc.CancelProjectFolderUpdate += folder => cancelled.Add(folder);

                pc.UpdateQuoteShellFolderOnLogin();
                pc.MarkAsDownloadedForFolder(shell.QuotationID, ReasonForLocalDownloadMessage.QuoteShell);
                pc.UpdateMe();

                Assert.Equal(new[] { true }, started);
                TreeNode folder = TreeOf(pc).Nodes.Cast<TreeNode>().First(n => n.Text == ReasonForLocalDownloadMessage.QuoteShell.ToString());
                Assert.Equal("Bay window", folder.Nodes[0].Text);
                Assert.True(pc.CancelAllProjectFolderUpdates());
                Assert.True(pc.CancelAllProjectFolderUpdates());
                Assert.Equal(ReasonForLocalDownloadMessage.QuoteShell, Assert.Single(cancelled));
            }
        }

        // File > New > Contact: the contact the edit window gives is stored in the local database (clsContacts.Save) and
        // loads back.
        [Fact]
        public void NewContact_IsStoredLocally_AndLoadsBack()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            var contacts = new ZALDETIA.Contacts.clsContacts(new WeltaRia.ProgrammingPoints.ProgrammingPoints(), CreateApp(dir, Guid.NewGuid()));
            var contact = new ClientsStruct { ShipName = "Ann Lee", ShipCity = "Dover" };

            Assert.True(contacts.Save(ref contact, false, true));

            var loaded = new ClientsStruct();
            Assert.True(contacts.Load(contacts.GetContactID("Ann Lee"), ref loaded, false));
            Assert.Equal("Dover", loaded.ShipCity);
        }

        // Project info (the project list's OnViewProject) of a project with no questions: the window lays out its (empty) project
        // data and keeps its OK and Cancel buttons within its client area.
        [Fact]
        public void ProjectInfoWindow_WithNoQuestions_ShowsItsButtons()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            using (var form = new FormViewProjectData(CreateApp(dir, Guid.NewGuid()), new ProjectData("Jones")))
            {
                form.Show();
                Button ok = (Button)form.AcceptButton, cancel = (Button)form.CancelButton;
                Assert.True(form.ClientRectangle.Contains(form.RectangleToClient(ok.RectangleToScreen(ok.ClientRectangle))));
                Assert.True(form.ClientRectangle.Contains(form.RectangleToClient(cancel.RectangleToScreen(cancel.ClientRectangle))));
            }
        }

        // Remove from tree (the project list's Delete, DeleteIsAvailableForQuote) asks for the rights named after the quote's
        // status, "CanDeleteQuoteStatus" + status and "CannotDeleteQuoteStatus" + status: a certified quote's rights are named
        // Certified (its status grants the removal, which CannotDeleteQuoteStatusCertified withdraws), an ordered quote's
        // Ordered (a manufacturer may remove it with CanDeleteQuoteStatusOrdered), and a right under another name of the
        // status (qsCertified) is not theirs.
        [Theory]
        [InlineData(QuoteStatus.Certified, false, "CannotDeleteQuoteStatusCertified", false)]
        [InlineData(QuoteStatus.Certified, false, "CannotDeleteQuoteStatusqsCertified", true)]
        [InlineData(QuoteStatus.Ordered, true, "CanDeleteQuoteStatusOrdered", true)]
        public void RemoveFromTree_TakesTheRightsNamedAfterTheQuotesStatus(QuoteStatus status, bool manufacturer, string right, bool offered)
        {
            var user = new clsUser { Manufacturer = manufacturer, SecurityXML = "<Security><" + right + " value='true'/></Security>" };
            Assert.Equal(offered, ProjectControlTreeShared.DeleteIsAvailableForQuote(status, user, false));
        }

        // Remove from project tree on a child quote whose parent is listed but whose grandparent is not: the walk up its
        // parents stops at the missing one and asks (answered No here) instead of looping; a looping walk is let out after
        // ten seconds by listing the grandparent.
        [Fact]
        public void RemoveFromProjectTree_ChildWhoseGrandparentIsNotListed_AsksAndReturns()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = CreateAppWithClient(dir, Guid.NewGuid());
            var sqo = new SimpleQuoteOperations(app);
            PersonalInfoTag tag;
            tag.gUserID = app.User.UserID;
            tag.gMachineID = app.User.MachineID;
            Guid grandparentID = Guid.NewGuid();
            var parent = new clsQuotation(tag) { QuotationName = "Remake", ProjectName = "Lee", ClientID = DealerClientID, ChildType = ChildQuoteTypes.Remake };
            var child = new clsQuotation(tag) { QuotationName = "Return", ProjectName = "Lee", ClientID = DealerClientID, ChildType = ChildQuoteTypes.Return };
            parent.ParentQuotes.Add(new QuoteRelationShip { ParentID = grandparentID, ChildID = parent.QuotationID });
            child.ParentQuotes.Add(new QuoteRelationShip { ParentID = parent.QuotationID, ChildID = child.QuotationID });
            Assert.True(sqo.SaveQuote(parent, true, true));
            Assert.True(sqo.SaveQuote(child, true, true));
            using (var form = new Form())
            {
                ProjectControl pc = ShowProjectControl(form, app, sqo);
                ProjectControlGrid list = AllControls(pc).OfType<ProjectControlGrid>().First();
                var grid = (TenTec.Windows.iGridLib.iGrid)typeof(ProjectControlGrid).GetField("iGridProjects", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(list);
                Func<Guid, TenTec.Windows.iGridLib.iGRow> row = id => grid.Rows.First(r => r.Tag is ProjectGridDisplayQuoteInfo && ((ProjectGridDisplayQuoteInfo)r.Tag).QuoteID == id);
                var parentInfo = (ProjectGridDisplayQuoteInfo)row(parent.QuotationID).Tag;
                Assert.Equal(grandparentID, parentInfo.ParentQuoteID);
                row(child.QuotationID).Selected = true;
                int asked = 0;
                var dialogs = new Timer { Interval = 100 };
                dialogs.Tick += delegate
                {
                    foreach (ZALDETIAMessageBox box in Application.OpenForms.OfType<ZALDETIAMessageBox>().ToArray())
                    {
                        asked++;
                        box.DialogResult = DialogResult.No;
                    }
                };
                bool looped = false;
                dialogs.Start();
                using (new System.Threading.Timer(_ => { looped = true; parentInfo.ParentQuoteID = Guid.Empty; parentInfo.QuoteID = grandparentID; }, null, 10000, System.Threading.Timeout.Infinite))
                    typeof(ProjectControlGrid).GetMethod("mnuItemRemoveFromProjectTree_Click", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(list, new object[] { null, EventArgs.Empty });
                dialogs.Stop();
                Assert.False(looped);
                Assert.Equal(1, asked);
                Assert.False(row(parent.QuotationID).Selected);
            }
        }

        // A drag of line items (the quote's line list starts it, not a managed grid) over a grid the drag-and-drop manager
        // manages with its default setting (no moves within one grid): the quote row under the pointer takes the drop.
        [Fact]
        public void LineItemsDraggedOverAManagedGrid_FromOutsideIt_CanBeDropped()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            Type managerType = typeof(ProjectControlGrid).Assembly.GetType("WeltaRia.iGDragDropManager");
            object manager = Activator.CreateInstance(managerType);
            using (var form = new Form())
            {
                var grid = new TenTec.Windows.iGridLib.iGrid { Dock = DockStyle.Fill };
                form.Controls.Add(grid);
                form.Show();
                grid.Rows.Add().Tag = new ProjectGridDisplayQuoteInfo();
                managerType.GetMethod("Manage").Invoke(manager, new object[] { grid, false, true, CreateApp(dir, Guid.NewGuid()), new List<clsQuotation>(), form, null,
                    new WeltaRia.ProgrammingPoints.ProgrammingPoints() });
                System.Drawing.Point over = grid.PointToScreen(new System.Drawing.Point(10, grid.Rows[0].Y + 2));
                var e = new DragEventArgs(new DataObject(new LineItemMasterDragAndDrop()), 0, over.X, over.Y, DragDropEffects.Copy | DragDropEffects.Move, DragDropEffects.None);
                managerType.GetMethod("grid_DragOver", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(manager, new object[] { grid, e });
                Assert.Equal(DragDropEffects.Move, e.Effect);
            }
        }

        private static IEnumerable<Control> AllControls(Control c)
        {
            return c.Controls.Cast<Control>().SelectMany(child => new[] { child }.Concat(AllControls(child)));
        }

        // A new quote saved to the local database is listed under its project and, after a restart (a new application
        // object on the same folder), loads back with its names.
        [Fact]
        public void NewQuote_SavedLocally_IsListed_AndLoadsBackAfterARestart()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pct-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            Guid userID = Guid.NewGuid();
            clsApplicationObject app = CreateAppWithClient(dir, userID);
            clsQuotation quote = SaveNewQuote(app, new SimpleQuoteOperations(app), "Jones", "Porch doors");
            app.LocalDataAccess.Dispose();

            clsApplicationObject restarted = CreateApp(dir, userID);
            var sqo = new SimpleQuoteOperations(restarted);
            clsQuotation loaded = sqo.LoadQuote(quote.QuotationID, true, false, restarted.AppConfig.ApplicationName, false);
            Assert.Equal("Porch doors", loaded.QuotationName);
            Assert.Equal("Jones", loaded.ProjectName);
            using (var form = new Form())
            {
                ProjectControl pc = ShowProjectControl(form, restarted, sqo);
                Assert.Equal("Porch doors", TreeOf(pc).Nodes.Cast<TreeNode>().First(n => n.Text == "Jones").Nodes[0].Text);
            }
        }

        // The list's tooltip setting (ProjectTreeToolTip) may name a field by its own label: "QuoteNumber|Job No".
        [Fact]
        public void QuoteTooltip_NamesTheQuoteNumberByTheLabelTheSettingGives()
        {
            var node = new ProjectControlNodeStruct(ZALDETIAProjectTreeNodeType.QuoteName, Guid.NewGuid(), QuoteErrors.None, QuoteFlags.None, QuoteStatus.None, "Q-17");
            Assert.Equal("Job No: Q-17", ProjectControlTreeShared.GetToolTipForQuoteNode(node, null, false, "QuoteNumber|Job No", null));
        }
    }
}
