using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Security;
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
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            var data = new Mock<ARemoteDataAccessSQL>();
            data.Setup(d => d.GetLimitedUserList()).Returns(new GuidNameList());
            data.Setup(d => d.GetLimitedMachineList()).Returns(new GuidNameList());
            AuditRemotingMessageLogSearch asked = null;
            data.Setup(d => d.GetRemotingMessageLogForDisplay(It.IsAny<AuditRemotingMessageLogSearch>()))
                .Callback<AuditRemotingMessageLogSearch>(s => asked = s)
                .Returns(new AuditRemotingMessageLogDisplayList());
            app.RemoteDataAccessSQL = data.Object;
            using (var form = new WeltaRia.RemotingAuditLog(null, app))
            {
                form.Show();
                var box = (TextBox)typeof(WeltaRia.RemotingAuditLog).GetField("textMaxRecords", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                box.Text = "100";
                box.SelectionStart = 1;
                var key = new KeyPressEventArgs(' ');
                typeof(WeltaRia.RemotingAuditLog).GetMethod("KeyPressedInt", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { box, key });
                if (!key.Handled)
                    box.SelectedText = " "; // what the box does with a key the handler lets through
                typeof(WeltaRia.RemotingAuditLog).GetMethod("butSearch_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
            }
            Assert.Equal(100, asked.MaxRecords);
            Directory.Delete(dir, true);
        }
    }
}
