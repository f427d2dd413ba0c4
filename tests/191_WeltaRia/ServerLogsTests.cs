/*
 * Tests three server log viewer forms against a Moq mock of the remote data access. App builds a
 * minimal application object in a temporary directory; Field and Call reach private controls and
 * click handlers by reflection. Each test primes the mock, fills controls, invokes a handler and
 * then checks what the form shows. Search objects the form sends are caught by a mock callback so
 * their fields can be checked after the form is disposed. Each test deletes its directory at the
 * end.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class ServerLogsTests
    {
        /// <summary>
        /// Writes an encrypted configuration and an empty IP configuration into dir, builds the
        /// application object with local data access skipped, then puts the mock in place as its
        /// remote data access.
        /// </summary>
        internal static clsApplicationObject App(string dir, ARemoteDataAccessSQL data)
        {
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            app.RemoteDataAccessSQL = data;
            return app;
        }

        /// <summary>
        /// GetField returns null for a name with no private instance field, and GetValue on it then
        /// throws NullReferenceException, so a renamed control fails here.
        /// </summary>
        internal static T Field<T>(object form, string name) => (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        /// <summary>
        /// Handlers get a null sender and EventArgs.Empty, matching the standard event handler
        /// signature.
        /// </summary>
        internal static void Call(object form, string name) => form.GetType().GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });

        // The hash code log: a quote number lists its lines, a line lists its hash code audit records, and the diff of
        // two records' XML marks what only the first and only the second holds.
        [Fact]
        public void HashCodeLogListsALinesHashCodesAndDiffsTheirXml()
        {
            string dir = Path.Combine(Path.GetTempPath(), "hc-" + Guid.NewGuid().ToString("N"));
            Guid lim = Guid.NewGuid();
            var data = new Mock<ARemoteDataAccessSQL>();
            // Only quote "Q-17" is primed; its single line has LineNumber 3, which the list is
            // expected to show.
            data.Setup(d => d.GetLimitedLineItemMasterInfo("Q-17")).Returns(new LineItemMasterLimitedList { new LineItemMasterLimited { LineItemMasterID = lim, LineNumber = 3 } });
            data.Setup(d => d.GetLineItemMasterHashCodes(lim)).Returns(new LineItemMasterHashCodeAuditList { new LineItemMasterHashCodeAudit { ID = 5, HashCode = "ABC", Note = "saved" } });
            using (var form = new WeltaRia.HashCodeLog(null, App(dir, data.Object)))
            {
                Field<TextBox>(form, "textBoxQuoteNumber").Text = "Q-17";
                Call(form, "buttonSearch_Click");
                ListBox lines = Field<ListBox>(form, "listBoxLineItems");
                Assert.Equal("3", lines.Items[0].ToString());
                // Selecting the line is what fills the hash code list, read on the next line.
                lines.SelectedIndex = 0;
                ListViewItem row = Field<ListView>(form, "listViewHashCodes").Items[0];
                // Column 0 holds the hash code and sub-item 2 the note.
                Assert.Equal(new[] { "ABC", "saved" }, new[] { row.Text, row.SubItems[2].Text });
            }
            // Traced: the inputs use "\n" and "\r\n" line endings yet their common lines still
            // match. Unchanged lines get two spaces, "<b>1</b>" exists only in the first text and
            // gets "- ", and "<b>2</b>" and "<d/>" exist only in the second and get "+ ".
            Assert.Equal(new[] { "  <a>", "- <b>1</b>", "+ <b>2</b>", "  <c/>", "+ <d/>", "  </a>" },
                WeltaRia.HashCodeDiff.DiffLines("<a>\n<b>1</b>\n<c/>\n</a>", "<a>\r\n<b>2</b>\r\n<c/>\r\n<d/>\r\n</a>"));
            Directory.Delete(dir, true);
        }

        // The remoting audit log: a search for one login event over one day asks for that whole day and shows each
        // entry's event by name.
        [Fact]
        public void RemotingAuditLogSearchesWholeDaysAndNamesTheEvent()
        {
            string dir = Path.Combine(Path.GetTempPath(), "ra-" + Guid.NewGuid().ToString("N"));
            var data = new Mock<ARemoteDataAccessSQL>();
            data.Setup(d => d.GetLimitedUserList()).Returns(new GuidNameList());
            data.Setup(d => d.GetLimitedMachineList()).Returns(new GuidNameList());
            AuditRemotingMessageLogSearch asked = null;
            data.Setup(d => d.GetRemotingMessageLogForDisplay(It.IsAny<AuditRemotingMessageLogSearch>()))
                .Callback<AuditRemotingMessageLogSearch>(s => asked = s)
                .Returns(new AuditRemotingMessageLogDisplayList { new AuditRemotingMessageLogDisplay { TokenID = 9, UserName = "ann", Event = (int)LoginEvents.InvalidLogin } });
            using (var form = new WeltaRia.RemotingAuditLog(null, App(dir, data.Object)))
            {
                form.Show();
                Field<ComboBox>(form, "comboBoxEvent").SelectedItem = LoginEvents.InvalidLogin;
                // The start is in the afternoon and the end in the morning of the same day; the
                // search is still expected to run from that day's midnight to 23:59:59.
                Field<DateTimePicker>(form, "dtStart").Value = new DateTime(2026, 3, 2, 14, 0, 0);
                Field<DateTimePicker>(form, "DtEnd").Value = new DateTime(2026, 3, 2, 9, 0, 0);
                Call(form, "butSearch_Click");
                DataGridViewRow row = Field<DataGridView>(form, "dataGridViewFunctions").Rows[0];
                // The stored event integer is shown by its LoginEvents name.
                Assert.Equal("InvalidLogin", row.Cells[Field<DataGridViewColumn>(form, "ColumnEvent").Index].Value);
            }
            Assert.Equal((int)LoginEvents.InvalidLogin, asked.Event);
            Assert.Equal(new DateTime(2026, 3, 2), asked.StartDate);
            Assert.Equal(new DateTime(2026, 3, 2, 23, 59, 59), asked.StopDate);
            Directory.Delete(dir, true);
        }
        // The remoting function log: the function filter lists each remoted data-access function once; a search for one
        // lists its calls, and the first call's first message shows its name/value data.
        [Fact]
        public void RemotingFunctionLogShowsTheDataOfTheFirstCallFound()
        {
            string dir = Path.Combine(Path.GetTempPath(), "rf-" + Guid.NewGuid().ToString("N"));
            var data = new Mock<ARemoteDataAccessSQL>();
            data.Setup(d => d.GetLimitedUserList()).Returns(new GuidNameList());
            data.Setup(d => d.GetLimitedMachineList()).Returns(new GuidNameList());
            FunctionRemotingMessageLogSearch asked = null;
            data.Setup(d => d.GetRemotingMessageLogForDisplay(It.IsAny<FunctionRemotingMessageLogSearch>()))
                .Callback<FunctionRemotingMessageLogSearch>(s => asked = s)
                .Returns(new FunctionRemotingMessageLogDisplayList { new FunctionRemotingMessageLogDisplay { ID = 41, MethodName = "AddHashCodeAuditRecord" } });
            data.Setup(d => d.GetRemotingMessageLogDetailForDisplay(41)).Returns(new BaseRemotingMessageLogDetailDisplayList
                { new BaseRemotingMessageLogDetailDisplay { DetailData = new DetailDataList { new DetailData { Name = "HashCode", Value = "ABC" } } } });
            var form = new WeltaRia.RemotingFunctionLogViewer(null, App(dir, data.Object));
            {
                form.Show();
                ComboBox functions = Field<ComboBox>(form, "comboBoxFunctions");
                // Single with a predicate passes only if exactly one item has this name.
                Assert.Single(functions.Items.Cast<string>(), n => n == "AddHashCodeAuditRecord");
                functions.SelectedItem = "AddHashCodeAuditRecord";
                Call(form, "butSearch_Click");
                // The name/value grid holds the detail data of call 41, the first and only row the
                // search returned.
                DataGridViewRow pair = Field<DataGridView>(form, "dataGridViewFunctionNameValue").Rows[0];
                Assert.Equal("ABC", pair.Cells[Field<DataGridViewColumn>(form, "ColumnDetailValue").Index].Value);
                form.Hide(); // not disposed, as Form1 leaves it (Mono's grid disposal raises SelectionChanged on its rows)
            }
            Assert.Equal("AddHashCodeAuditRecord", asked.MethodName);
            Directory.Delete(dir, true);
        }
    }
}
