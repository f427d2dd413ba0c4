/*
 * Drives the user-preferences window from start to finish. A dealer server folder holds one
 * configurator's preferences XML, and the login's synchronisation copies it into the local
 * database. A QuotePrefs form is then opened twice over that configurator. The first window starts
 * the question at "No Preference", gets "Low-E" in its grid's in-place combo box and is accepted.
 * The local store must then hold exactly that one answer, which the second, fresh window shows.
 */
using System;
using System.Data.Common;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DorroTo.PropControl;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.QuotePreferences;

namespace Suite.Tests
{
    public class QuotePrefsTests
    {
        // Tools > User preferences: the login's synchronisation brings the window and door configurator's preferences from the
        // server folder; the window opens as the main window opens it, for no quote (the user's own preferences), with the
        // configurator's question; the answer picked and Save are the user's preferences, which the window opens with again.
        [Fact]
        public void UserPreferences_OpenWithTheServersConfiguratorQuestions_AndKeepTheAnswerSaved()
        {
            using (var server = new DealerServer())
            {
                string folder = Path.Combine(server.Folder, "server", "configurators", "5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0001");
                // The file is written before server.Start(), so the synchronisation below finds it
                // in the server folder.
                Directory.CreateDirectory(folder);
                File.WriteAllText(Path.Combine(folder, "preferences.xml"), "<Preferences><Groups><Group name='Glass'><Headers><Header name='Glazing'>" +
                    "<Question name='Glass type'><Answer name='Clear' value='1'/><Answer name='Low-E' value='2'/></Question></Header></Headers></Group></Groups></Preferences>");
                server.Start();
                clsApplicationObject app = server.Installation("office");
                string error = "";
                // The error text is passed as the assertion message, so a failed synchronisation
                // reports its own reason.
                using (DbConnection connection = app.LocalDataAccess.GetDBConnection())
                    Assert.True(new LocalSynchronizationBusinessLogic(app.User, app.RemoteDataAccess, app.LocalDataAccess, app.AppConfig, connection)
                        .SyncPreferencesGlobalChanges(ref error, false), error);
                // Single throws unless exactly one configurator came with non-empty preferences.
                ConfiguratorStruct configurator = app.LocalDataAccess.GetAllConfigurators(false, true).Single(c => c.Preferences != "");

                // This is a factory and not one form, so the second opening reads the saved
                // preferences instead of the first window's state.
                Func<QuotePrefs> open = () => new QuotePrefs(app.LocalDataAccess, configurator, PreferenceTypes.DefaultPricing, null, app.User, false, false, false,
                    false, true, app.AppConfig, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints());
                Func<Control, PropControl> grid = null;
                // The recursive search needs grid assigned null first so the lambda can call
                // itself; it returns the first PropControl depth-first, or null if none.
                grid = c => c as PropControl ?? c.Controls.Cast<Control>().Select(grid).FirstOrDefault(g => g != null);
                using (QuotePrefs form = open())
                {
                    form.Show();
                    PropControl questions = grid(form);
                    PropAttributeItem glass = questions.FindCategory("Glazing").GetAttributeByLabel("Glass type", true);
                    Assert.Equal("No Preference", glass.Attribute);
                    // Selecting the row shows its editor, which must be the only visible ComboBox
                    // among the grid's controls.
                    Assert.True(questions.SelectControl(glass.ID));
                    questions.Controls.OfType<ComboBox>().Single(c => c.Visible).SelectedItem = "Low-E";
                    ((Button)form.AcceptButton).PerformClick();
                }

                // Assert.Single fails if saving stored no configurator preference or more than
                // one.
                Assert.Equal("Low-E", ((clsPreferences)Assert.Single(app.LocalDataAccess.GetUserPreferences().ConfiguratorPreferences)).AnswerName);
                using (QuotePrefs form = open())
                {
                    form.Show();
                    Assert.Equal("Low-E", grid(form).FindCategory("Glazing").GetAttributeByLabel("Glass type", true).Attribute);
                }
            }
        }
    }
}
