/*
 * Opens the exclusion dates form on an application object whose data access lists one excluded
 * Sunday, sets a Monday-to-Sunday range with Saturday and Sunday ticked and the exclude option
 * chosen, then runs the private Add handler by reflection. Verification shows AddExclusionDate was
 * called once, for the Saturday only, and that the excluded dates were read twice in all.
 */
using System;
using System.IO;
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

namespace Suite.Tests
{
    public class FormExclusionDatesTests
    {
        // The main window's exclusion dates screen: excluding the weekends of a week adds each weekend day not yet
        // excluded, and leaves the one already on the server alone.
        [Fact]
        public void ExcludingAWeeksWeekendAddsOnlyTheDaysNotYetExcluded()
        {
            string dir = Path.Combine(Path.GetTempPath(), "ex-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            // 2 March 2026 is a Monday, so adding 5 and 6 days gives that week's Saturday and
            // Sunday.
            DateTime monday = new DateTime(2026, 3, 2), saturday = monday.AddDays(5), sunday = monday.AddDays(6);
            // Without DefaultValue.Mock, calls that are not set up return Moq's empty defaults.
            var data = new Mock<ARemoteDataAccessSQL>();
            data.Setup(d => d.GetAllExcludedDates()).Returns(new ExcludedDatesList { new ExcludedDates { ID = 7, ExcludedDay = sunday } });
            app.RemoteDataAccessSQL = data.Object;

            using (var form = new FormExclusionDates())
            {
                form.Initialize(app, null);
                T Field<T>(string name) => (T)typeof(FormExclusionDates).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                Field<ComboBox>("cboDateType").SelectedIndex = 1;
                Field<DateTimePicker>("dtpFrom").Value = monday;
                Field<DateTimePicker>("dtpTo").Value = sunday;
                Field<CheckBox>("chkSaturday").Checked = true;
                Field<CheckBox>("chkSunday").Checked = true;
                Field<RadioButton>("optExclude").Checked = true;
                // The handler is private and is invoked with a null sender.
                typeof(FormExclusionDates).GetMethod("btnAdd_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
            }

            // The Saturday must be sent exactly once, with -1 as the second argument.
            data.Verify(d => d.AddExclusionDate(saturday, -1), Times.Once());
            // One call for any date at all confirms the Sunday already on the list was not sent
            // again.
            data.Verify(d => d.AddExclusionDate(It.IsAny<DateTime>(), It.IsAny<int>()), Times.Once());
            // The excluded dates are read twice across Initialize and the Add.
            data.Verify(d => d.GetAllExcludedDates(), Times.Exactly(2));
            Directory.Delete(dir, true);
        }
    }
}
