/*
 * Builds a minimal application object in a temporary folder: an encrypted config whose remote
 * server is an unreachable local port, an empty IP config, and no local data access
 * initialization. Two preference tabs then run against a user whose preferences are set in code.
 * Each test initializes a control, calls Save and reads the result from
 * app.User.ApplicationPreferences, so Save has to write into that same preferences object.
 */
using System;
using System.Data;
using System.IO;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;

namespace Suite.Tests
{
    public class DefaultShippingControlTests
    {
        // The preferences' default shipping tab: one address is the default (checking another unchecks it), and Save
        // keeps the checked one in the user's preferences.
        [Fact]
        public void CheckingAnAddressMakesItTheOneDefaultSaved()
        {
            // Both config files are written before clsApplicationConfiguration is built from the
            // same folder.
            string dir = Path.Combine(Path.GetTempPath(), "ds-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            Guid home = Guid.NewGuid(), yard = Guid.NewGuid();
            app.User = new ZALDETIA.User.clsUser();
            // Home starts as the default, so the first list row is expected to be checked after
            // Initialize.
            app.User.ApplicationPreferences = new ApplicationPrefs(QuoteTabs.RequiredData, false, LineItemControlViews.Full, false, 0) { DefaultShippingAddress = home };
            var ds = new DataSet();
            // Rows keep the order they were added in, so home is list item 0 and yard is item 1;
            // the ID column carries the Guid that Save stores.
            DataTable table = ds.Tables.Add("ClientsShipAddresses");
            table.Columns.Add("ID", typeof(Guid));
            table.Columns.Add("Name", typeof(string));
            table.Rows.Add(home, "Home");
            table.Rows.Add(yard, "Yard");

            using (var control = new DefaultShippingControl())
            {
                control.CreateControl();
                control.Initialize(app, ds, false);
                // The list view is taken as the control's first child, and the cast fails if
                // another control comes first.
                var list = (ListView)control.Controls[0];
                Assert.True(list.Items[0].Checked);
                // Checking yard must clear home and leave a single default; Save then stores
                // yard's ID in place of home's.
                list.Items[1].Checked = true;
                Assert.False(list.Items[0].Checked);
                control.Save();
            }

            Assert.Equal(yard, app.User.ApplicationPreferences.DefaultShippingAddress);
            Directory.Delete(dir, true);
        }

        // The preferences' default start tab is saved as the tab chosen, also where a hidden tab shifts the others up the
        // list: with Sold To hidden, Line Items stays Line Items, the tab the quote window knows.
        [Fact]
        public void StartTabIsSavedAsTheTabChosenWhenATabIsHidden()
        {
            string dir = Path.Combine(Path.GetTempPath(), "st-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            app.User = new ZALDETIA.User.clsUser();
            // LineItems is set as the start tab beforehand; with an empty configurator choice
            // list, the test expects Save to write back the same tab.
            app.User.ApplicationPreferences = new ApplicationPrefs(QuoteTabs.LineItems, false, LineItemControlViews.Full, false, 0);

            using (var control = new QuoteControl())
            {
                control.CreateControl();
                control.Initialize(app, new System.Collections.Generic.List<ConfiguratorChoice>(), false, true, false);
                control.Save();
            }

            Assert.Equal(QuoteTabs.LineItems, app.User.ApplicationPreferences.DefaultStartTab);
            Directory.Delete(dir, true);
        }
    }
}
