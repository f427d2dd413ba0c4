/*
 * Drives AuthControl on a shown form. The Login handler reads back the text typed into the user
 * name and password boxes, through UserName and Password, when OK is clicked. Clicking Cancel
 * raises Cancel.
 */
using System.Windows.Forms;
using Xunit;
using ZALDETIA.Authenticate;

namespace Suite.Tests
{
    public class AuthControlTests
    {
        // The login control hands on what the user typed (the user name without quotes) on OK, and Cancel on Cancel.
        [Fact]
        public void OkRaisesLoginWithTheTypedCredentialsAndCancelRaisesCancel()
        {
            using (var form = new Form())
            using (var auth = new AuthControl())
            {
                form.Controls.Add(auth);
                form.Show();
                ((TextBox)auth.Controls.Find("txtUserName", true)[0]).Text = "o'brien";
                ((TextBox)auth.Controls.Find("txtPassword", true)[0]).Text = "pass'word";
                string user = null, password = null;
                bool cancelled = false;
                auth.Login += (s, e) => { user = auth.UserName; password = auth.Password; };
                auth.Cancel += (s, e) => cancelled = true;

                auth.btnOK.PerformClick();
                auth.btnCancel.PerformClick();

                // The apostrophe is removed from the user name but kept in the password.
                Assert.Equal("obrien", user);
                Assert.Equal("pass'word", password);
                Assert.True(cancelled);
            }
        }
    }
}
