/*
 * Opens the real main window on a new application folder after setting an open-quote limit of 1
 * and installing one culture, then opens Tools > Options. The menu click does not return while the
 * options window is open, so a timer polls every 100 ms for it. The timer reads the shown limit
 * and the language list, ticks Check for updates and clicks Save. After the click returns, the
 * test checks the values read and the stored Properties.xml.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;

namespace Suite.Tests
{
    public class MainWindowOptionsTests
    {
        // Tools > Options in the main window, made as CenterpointMain's RunMainForm makes it for a dealer on a new local
        // database: the window opens with the user's settings and installed languages, and what the user changes is stored
        // when Save closes it.
        [Fact]
        public void Options_OpenWithTheUsersSettings_AndSaveStoresTheChange()
        {
            string dir = Path.Combine(Path.GetTempPath(), "opt-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid());
            app.User.ApplicationPreferences.OpenQuoteLimit = 1;
            app.LocalDataAccess.UpdateInstalledLanguages(new[] { new FENMEROCultureInfo(1036) }.ToList());
            var form = new WeltaRia.ClientApplication.Form1(dir, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), System.Drawing.SystemIcons.Application,
                LoginState.LoginPass, false, DateTime.Now, TimeSpan.Zero);
            form.Show();
            string shownLimit = null;
            string[] languages = null;
            // This is the Windows Forms timer, so its ticks run on the UI thread inside the
            // options window's own message loop.
            var dialogs = new Timer { Interval = 100 };
            dialogs.Tick += delegate
            {
                frmPreferences options = Application.OpenForms.OfType<frmPreferences>().FirstOrDefault();
                if (options != null)
                {
                    // Stopping first keeps a later tick from handling the same window twice while
                    // Save runs.
                    dialogs.Stop();
                    shownLimit = options.Controls.Find("txtOpenQuoteLimit", true)[0].Text;
                    languages = ((ComboBox)options.Controls.Find("cboLanguage", true)[0]).Items.Cast<object>().Select(o => o.ToString()).ToArray();
                    ((CheckBox)options.Controls.Find("chkCheckForUpdates", true)[0]).Checked = true;
                    ((Button)options.Controls.Find("butSave", true)[0]).PerformClick();
                }
            };
            dialogs.Start();

            ((ToolStripMenuItem)form.MainMenuStrip.Items["mnuTools"]).DropDownItems["menuItemOptions"].PerformClick();

            Assert.Equal("1", shownLimit);
            // Only one culture was installed above, yet the list is expected to hold two entries.
            Assert.Equal(2, languages.Length);
            var stored = new System.Xml.XmlDocument();
            stored.Load(Path.Combine(dir, "Properties.xml"));
            // "True" is how a true bool prints; the stored element is CheckForUpdatesOnLogoff,
            // although the checkbox is named chkCheckForUpdates.
            Assert.Equal("True", stored.DocumentElement["CheckForUpdatesOnLogoff"].InnerText);
            Assert.Equal("1", stored.DocumentElement["OpenQuoteLimit"].InnerText);
            form.Close();
            // The folder is removed only after Close, once the window has finished with
            // Properties.xml.
            Directory.Delete(dir, true);
        }
    }
}
