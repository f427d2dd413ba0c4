/*
 * Builds an application object from a temporary folder of configuration files and replaces its
 * remote data access with a Moq mock that returns one group and two security settings. It then
 * opens the group security form, selects the first group, and checks the rows of the security list
 * view. The group's XML gives EditQuote the value 2 and MyPoint the value 1; DeleteQuote appears
 * only in the settings list, and MyPoint appears only in the XML.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using Xunit;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using ZALDETIA.UserManagement;

namespace Suite.Tests
{
    public class FormManageGroupSecurityTests
    {
        // The main window's group security screen: choosing a group lists every known setting, checked with the value
        // the group's security XML gives it, and adds the group's own (custom) points after them.
        [Fact]
        public void ChoosingAGroupListsItsSettingsWithTheirValues()
        {
            string dir = Path.Combine(Path.GetTempPath(), "gs-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            // DefaultValue.Mock makes every member without a setup return a mock of its type where
            // Moq can create one, so the form's other calls do not get null back.
            var data = new Mock<ARemoteDataAccessSQL> { DefaultValue = DefaultValue.Mock };
            var groups = new GroupSecuritysList();
            groups.Add(new GroupSecuritys { GroupID = Guid.NewGuid(), GroupName = "Sales",
                GroupSecurityXML = "<ZALDETIASecurity><EditQuote value=\"2\"/><MyPoint value=\"1\"/></ZALDETIASecurity>" });
            var settings = new SecuritySettingsList();
            settings.Add(new SecuritySettings { SecuritySettingID = Guid.NewGuid(), SecurityName = "EditQuote", ShortDescription = "Edit quotes" });
            settings.Add(new SecuritySettings { SecuritySettingID = Guid.NewGuid(), SecurityName = "DeleteQuote", ShortDescription = "Delete quotes" });
            data.Setup(d => d.GetGroupSecuritys()).Returns(groups);
            data.Setup(d => d.GetSecuritySettings()).Returns(settings);
            data.Setup(d => d.GetApplications()).Returns(new ApplicationsList());
            app.RemoteDataAccessSQL = data.Object;

            // With CallBase, the programming points mock runs the base class's own member bodies
            // for anything not set up.
            using (var form = new FormManageGroupSecurity(app, null, new Mock<AProgrammingPoints> { CallBase = true }.Object))
            {
                // Reads the form's private control fields by name; if a field is renamed, GetField
                // returns null and the test fails.
                T Field<T>(string name) => (T)typeof(FormManageGroupSecurity).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                Field<ComboBox>("cbochooseGroup").SelectedIndex = 0;
                ListView rows = Field<ListView>("lvSecurity");
                Assert.Equal(3, rows.Items.Count);
                ListViewItem edit = null, delete = null, custom = null;
                foreach (ListViewItem row in rows.Items)
                {
                    if (row.Text == "EditQuote") edit = row;
                    if (row.Text == "DeleteQuote") delete = row;
                    if (row.Text == "MyPoint") custom = row;
                }
                Assert.True(edit.Checked);
                Assert.Equal("2", edit.SubItems[2].Text);
                Assert.False(delete.Checked);
                // A known setting that the group's XML does not mention is unchecked and shows N/A
                // in sub-item 2, the value column.
                Assert.Equal("N/A", delete.SubItems[2].Text);
                Assert.True(custom.Checked);
                Assert.Equal("1", custom.SubItems[2].Text);
            }
            Directory.Delete(dir, true);
        }
    }
}
