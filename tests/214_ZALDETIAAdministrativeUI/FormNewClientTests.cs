/*
 * Builds a throwaway application around the client window, then checks the window's starting state
 * and its default ship-to button. A temp folder gets an encrypted main config and a plain IP
 * config. The configuration and the application object are built from that folder, with local data
 * access skipped. A Moq remote data access stands in for the server. Private fields and the click
 * handler are reached by reflection by name, so renaming them in formNewClient breaks the test.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using Xunit;
using ZALDETIA.AdministrativeUI;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using WeltaRia.ProgrammingPoints;

namespace Suite.Tests
{
    public class FormNewClientTests
    {
        // The client window (009's client list and 078's new quote open it): a new client gets a fresh ID, offers the
        // invoice methods with email chosen, and its ship-to list marks the picked address as the default.
        [Fact]
        public void NewClientWindowOpensWithEmailInvoicesAndMovesTheDefaultShipAddress()
        {
            string dir = Path.Combine(Path.GetTempPath(), "nc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // The main config is written through the library's own Encryption class, and
            // clsApplicationConfiguration then loads it from this folder.
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var config = new clsApplicationConfiguration(dir);
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = config, SkipLocalDataAccessInitialization = true });
            // DefaultValue.Mock makes any member that has no setup return another mock instead of
            // null, so the form's loading calls get objects back rather than nulls.
            var data = new Mock<ARemoteDataAccessSQL> { DefaultValue = DefaultValue.Mock };
            app.RemoteDataAccessSQL = data.Object;
            var user = new clsUser();
            app.User = user;

            using (var form = new formNewClient(true, config, user, data.Object, null, app, new Mock<AProgrammingPoints> { CallBase = true }.Object))
            {
                // GetField returns null for an unknown name, so a misspelled field name fails here
                // when GetValue is called, not at an assert.
                T Field<T>(string name) => (T)typeof(formNewClient).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                Assert.NotEqual(Guid.Empty, Field<Guid>("m_gClientID"));
                ComboBox invoiceMethod = Field<ComboBox>("cbbInvoiceMethod");
                Assert.Equal(FaxEmailMethods.Email, invoiceMethod.SelectedItem);
                Assert.Contains(FaxEmailMethods.EDIInvoice, invoiceMethod.Items.Cast<object>());

                ListView shipping = Field<ListView>("listViewShipping");
                Guid first = Guid.NewGuid(), second = Guid.NewGuid();
                shipping.Items.Add(new ListViewItem(new[] { "Main", true.ToString() }) { Tag = first });
                shipping.Items.Add(new ListViewItem(new[] { "Yard", false.ToString() }) { Tag = second });
                // Showing the form and reading Handle create the native list control, so the
                // selection set next is the one the click handler sees.
                form.Show();
                IntPtr handle = shipping.Handle;
                shipping.Items[1].Selected = true;
                // The handler is invoked directly with a null sender. The asserts below expect it
                // to take the selected row's Tag as the new default and to rewrite the second
                // column of every row.
                typeof(formNewClient).GetMethod("butDefault_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
                Assert.Equal(second, Field<Guid>("m_gDefaultShipAddress"));
                Assert.Equal(false.ToString(), shipping.Items[0].SubItems[1].Text);
                Assert.Equal(true.ToString(), shipping.Items[1].SubItems[1].Text);
            }
            // This line is reached only when every assert passes, so a failure leaves the temp
            // folder behind.
            Directory.Delete(dir, true);
        }
    }
}
