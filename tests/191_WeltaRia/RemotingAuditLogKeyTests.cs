using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class RemotingAuditLogKeyTests
    {
        // A space typed inside the maximum record count ("1 00") is judged where it lands, not at the end ("100 ",
        // which parses), so it is refused and the search still runs with 100.
        [Fact]
        public void ASpaceTypedInsideMaxRecordsIsRefusedAndTheSearchRuns()
        {
            string dir = Path.Combine(Path.GetTempPath(), "rk-" + Guid.NewGuid().ToString("N"));
            var data = new Mock<ARemoteDataAccessSQL>();
            data.Setup(d => d.GetLimitedUserList()).Returns(new GuidNameList());
            data.Setup(d => d.GetLimitedMachineList()).Returns(new GuidNameList());
            AuditRemotingMessageLogSearch asked = null;
            data.Setup(d => d.GetRemotingMessageLogForDisplay(It.IsAny<AuditRemotingMessageLogSearch>()))
                .Callback<AuditRemotingMessageLogSearch>(s => asked = s)
                .Returns(new AuditRemotingMessageLogDisplayList());
            using (var form = new WeltaRia.RemotingAuditLog(null, ServerLogsTests.App(dir, data.Object)))
            {
                form.Show();
                var box = ServerLogsTests.Field<TextBox>(form, "textMaxRecords");
                box.Text = "100";
                box.SelectionStart = 1;
                var key = new KeyPressEventArgs(' ');
                typeof(WeltaRia.RemotingAuditLog).GetMethod("KeyPressedInt", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { box, key });
                if (!key.Handled)
                    box.SelectedText = " "; // what the box does with a key the handler lets through
                ServerLogsTests.Call(form, "butSearch_Click");
            }
            Assert.Equal(100, asked.MaxRecords);
            Directory.Delete(dir, true);
        }
    }
}
