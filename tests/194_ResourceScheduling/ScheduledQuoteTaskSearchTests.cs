/*
 * Builds a minimal application object from a temporary folder of configuration files, then shows
 * the scheduled quote task search with mocked scheduling and application data. The test sets the
 * task status and runs the search handler directly. A Moq callback captures the filter that is
 * sent, and the grid is checked for the returned rows. The folder is removed at the end.
 */
using System;
using System.Data;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using ResourceScheduling;
using ResourceSchedulingClassLibrary;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class ScheduledQuoteTaskSearchTests
    {
        // The scheduled task search sends the chosen status with "All" clients and types as no filter, and lists what comes back.
        [Fact]
        public void SearchSendsTheChosenStatusAndListsTheTasks()
        {
            // A fresh folder name for each run; the "N" format writes the GUID as 32 hex digits
            // with no hyphens.
            string dir = Path.Combine(Path.GetTempPath(), "rs-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // The configuration is written encrypted through the library's Encryption class. Its
            // only setting is a RemoteServer1 address on the loopback interface, port 1.
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            // Local data access setup is skipped, so the application object needs only the two
            // files written above.
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            // The security XML grants WorkflowAdmin, and the user is flagged as a manufacturer.
            app.User = new clsUser { SecurityXML = "<Security><WorkflowAdmin value='true'/></Security>", Manufacturer = true };

            var clients = new DataTable();
            clients.Columns.Add("ClientName");
            clients.Columns.Add("IntegrationID");
            clients.Rows.Add("Smith Homes", "SH1");
            var tasks = new DataTable();
            tasks.Columns.Add("TaskID", typeof(int));
            tasks.Columns.Add("QuoteNumber");
            tasks.Rows.Add(11, "Q-11");
            tasks.Rows.Add(12, "Q-12");
            // Filled by the callback below, so it stays null if the search never queries the data
            // access.
            AppointmentSearchFilter sent = null;
            var scheduling = new Mock<IResourceSchedulingDataAccess>();
            scheduling.Setup(d => d.GetClientsForScheduledQuoteTasks()).Returns(clients);
            scheduling.Setup(d => d.GetQuoteTaskSearchResults(It.IsAny<AppointmentSearchFilter>()))
                .Callback<AppointmentSearchFilter>(f => sent = f).Returns(tasks);
            var appData = new Mock<IDataAccess>();
            // An empty workflow group list is what the control receives from the application data.
            appData.Setup(d => d.GetAllWorkflowGroups()).Returns(new WorkflowGroupList());

            using (var form = new Form())
            using (var control = new ScheduledQuoteTaskSearchControl())
            {
                form.Controls.Add(control);
                control.Initialize(scheduling.Object, appData.Object, new ResourceSchedulingConfiguration(), app, null);
                form.Show();
                ((ComboBox)control.Controls.Find("cboTaskStatus", true)[0]).SelectedValue = 5;
                // The click handler is non-public, so it is called through reflection with a null
                // sender. If no such method is found, GetMethod returns null and the Invoke call
                // throws.
                typeof(ScheduledQuoteTaskSearchControl).GetMethod("btnSearch_Click", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(control, new object[] { null, EventArgs.Empty });

                Assert.Equal((QuoteTaskStatuses)5, sent.QuoteTaskStatus);
                // The client filter is left at its initial choice, which must reach the query as a
                // null client name.
                Assert.Null(sent.ClientName);
                // Two rows are expected, one for each task the mock returned.
                Assert.Equal(2, ((DataGridView)control.Controls.Find("dgvSearchResults", true)[0]).Rows.Count);
            }
            // Removes the temporary folder and the files written into it.
            Directory.Delete(dir, true);
        }
    }
}
