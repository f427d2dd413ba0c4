/*
 * Runs the user management window and the global permission change window against a local
 * DealerServer. The server's folder holds a users file, an associations file and one user record.
 * After the change is applied, a user's record is read back from the server to confirm the added
 * permission. The windows are driven through private fields and the private ApplyCurrentChanges
 * method by reflection, and a timer closes the confirmation box that appears during the call.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using WeltaRia.WebCommon;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using ZALDETIA.UserManagement;

namespace Suite.Tests
{
    public class FormUserManagementTests
    {
        // Tools > User management lists the users the server associates with the signed-in user (itself and those of the
        // server's associations.txt, not the others), and a permission added to one of them through the global permission
        // change, which the window opens for the users chosen, reaches the server: her record read back holds it.
        [Fact]
        public void TheWindowListsTheManagedUsers_AndAPermissionAddedForOneReachesTheServer()
        {
            using (var server = new DealerServer())
            {
                string folder = Path.Combine(server.Folder, "server");
                Directory.CreateDirectory(Path.Combine(folder, "users"));
                // Three users with passwords; the associations line links the signed-in user to
                // the second user only, so the third is left out of the list.
                File.WriteAllText(Path.Combine(folder, "users.txt"), "jdoe s3cret\nann s3cret\nbob s3cret\n");
                File.WriteAllText(Path.Combine(folder, "associations.txt"), "jdoe ann\n");
                // The signed-in user's own record holds an XML-escaped security block that grants
                // one setting.
                File.WriteAllText(Path.Combine(folder, "users", "jdoe.xml"), "<User><SecurityXML>&lt;ZALDETIASecurity&gt;&lt;ManageClients value=\"1\"/&gt;&lt;/ZALDETIASecurity&gt;</SecurityXML></User>");
                server.Start();
                var config = UserManagementDataAccessTests.Configuration(server);
                var jdoe = new clsUser { UserID = UserManagementDataAccessTests.Id("jdoe"), UserName = "jdoe" };
                var app = new clsApplicationObject(new ApplicationObjectCreationParams { AppPath = server.Folder, AppConfig = config, User = jdoe, SkipLocalDataAccessInitialization = true });
                T Field<T>(object form, string name) => (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);

                using (var window = new frmUserManagement(jdoe.UserID, config, jdoe, app, null, null))
                {
                    ListView users = Field<ListView>(window, "lvUsers");
                    Assert.Equal(new[] { "jdoe", "ann" }, users.Items.Cast<ListViewItem>().Select(i => i.Text));
                    // Each list item's Tag holds that user's UserDataMgt, and both listed users
                    // are passed to the change window as the chosen users.
                    List<UserDataMgt> chosen = users.Items.Cast<ListViewItem>().Select(i => (UserDataMgt)i.Tag).ToList();
                    using (var change = new FormGlobalPermissionChange(app, Field<UserDataMgt>(window, "m_oCurrentUser"), chosen, Field<GroupDataList>(window, "m_oGroupList")))
                    {
                        // Ticks only the second row of the users grid; each permission row is
                        // ticked only when the setting in its Tag is ManageClients.
                        Field<DataGridView>(change, "dgvUsers").Rows[1].Cells[0].Value = true;
                        foreach (DataGridViewRow row in Field<DataGridView>(change, "dgvPermissions").Rows)
                            row.Cells[0].Value = ((SecuritySettings)row.Tag).SecurityName == "ManageClients";
                        var confirm = new System.Windows.Forms.Timer { Interval = 200 };   // the user closes the message that the changes are applied
                        // A WinForms timer fires on the UI thread, so it runs inside the message
                        // box's modal loop. ToArray copies the open forms first because closing
                        // one changes Application.OpenForms during the loop.
                        confirm.Tick += delegate { foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.Text == "Global Security Settings").ToArray()) box.Close(); };
                        confirm.Start();
                        typeof(FormGlobalPermissionChange).GetMethod("ApplyCurrentChanges", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(change, null);
                        confirm.Stop();
                    }
                }
                // Reads the second user's record back from the server with a fresh clsUser, so the
                // check sees only what reached the server.
                Assert.Contains("ManageClients", ClassLibrary.GetUserInfo(config, new clsUser { UserID = UserManagementDataAccessTests.Id("ann"), UserName = "ann" }).SecurityXML);
            }
        }
    }
}
