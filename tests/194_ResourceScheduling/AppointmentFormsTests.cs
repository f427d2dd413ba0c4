/*
 * Exercises four scheduling dialogs: new appointment, appointment cancellation, the cancellation
 * reasons set-up and the schedulable users list. Each test mocks the scheduling data access, shows
 * the form, fills controls found by name and clicks OK. It then checks the form's result or
 * verifies the save call. The shared user carries licence ID "7" for resource scheduling, and the
 * tests that look up reasons or users mock those lookups with licence 7 to match.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Moq;
using ResourceScheduling;
using ResourceSchedulingClassLibrary;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class AppointmentFormsTests
    {
        /// <summary>
        /// Gives each test a user with a fresh random ID whose only licence entry is the resource
        /// scheduling module with ID "7".
        /// </summary>
        private static clsUser User()
        {
            var user = new clsUser { UserID = Guid.NewGuid(), UserName = "planner" };
            user.LicenseIDs = new clsNameValueList();
            user.LicenseIDs.Add(new clsNameValue(LicensedModules.ResourceScheduling.ToString(), "7"));
            return user;
        }

        /// <summary>
        /// Searches every nested container for the first control with the given name. No match
        /// throws an index error, and a control of another type throws an invalid cast.
        /// </summary>
        private static T Find<T>(Form form, string name) where T : Control
        {
            return (T)form.Controls.Find(name, true)[0];
        }

        // A new appointment takes the entered subject, details and times and the ticked contacts.
        [Fact]
        public void NewAppointmentTakesTheEntriesAndTheTickedContacts()
        {
            var ann = new ContactObject { Id = "1", Name = "Ann" };
            var bob = new ContactObject { Id = "2", Name = "Bob" };
            // Two days ahead at 09:00, so the slot runs from 09:00 to 11:00 on that day.
            DateTime start = DateTime.Today.AddDays(2).AddHours(9);
            using (var form = new AppointmentForm())
            {
                // Ann and Bob are both offered, and only Bob is passed in the second list, which
                // is the list the appointment's contacts are expected to equal.
                form.Initialize(new Mock<IResourceSchedulingDataAccess>().Object, null, null, new List<ContactObject> { ann, bob },
                    new List<ContactObject> { bob }, start, start.AddHours(2), null, User(), false, true, false, null, null, null);
                // Button.PerformClick does nothing unless the button can be selected, which needs
                // a visible form. The same holds for every test here.
                form.Show();
                Find<TextBox>(form, "txtSubject").Text = "Measure";
                Find<TextBox>(form, "txtDetails").Text = "Kitchen windows";
                Find<Button>(form, "btnOK").PerformClick();

                Assert.Equal(DialogResult.OK, form.DialogResult);
                AppointmentObject appt = form.Appointment;
                Assert.Equal("Measure", appt.Subject);
                Assert.Equal(start, appt.StartTime);
                Assert.Equal(start.AddHours(2), appt.EndTime);
                Assert.Equal(new[] { bob }, appt.Contacts.ToArray());
                Assert.Equal(AppointmentStatus.Scheduled, appt.Status);
            }
        }

        // Cancelling records the chosen reason of the user's licence, the notes and the user, then cancels through the data access.
        [Fact]
        public void CancellationRecordsTheChosenReasonAndCancels()
        {
            var reasons = new DataTable();
            reasons.Columns.Add("ReasonID", typeof(int));
            reasons.Columns.Add("Reason", typeof(string));
            // The combo box lists the reasons in row order, so index 1 is "Weather" with ID 4.
            reasons.Rows.Add(3, "Customer not home");
            reasons.Rows.Add(4, "Weather");
            var data = new Mock<IResourceSchedulingDataAccess>();
            // The lookup is mocked for licence 7 only, the licence that User() gives.
            data.Setup(d => d.GetAppointmentCancellationReasons(7)).Returns(reasons);
            var appt = new AppointmentObject();
            clsUser user = User();

            using (var form = new AppointmentCancellationForm())
            {
                form.Initialize(appt, user, data.Object);
                form.Show();
                Find<ComboBox>(form, "cboReason").SelectedIndex = 1;
                Find<TextBox>(form, "txtNotes").Text = "Rain";
                Find<Button>(form, "btnOK").PerformClick();
            }

            // The cancel call must carry the same appointment object and the user's context cast
            // to int, and it must happen exactly once.
            data.Verify(d => d.CancelAppointment(appt, (int)user.UserContext), Times.Once());
            Assert.Equal(4, appt.CancellationInformation.ReasonID);
            Assert.Equal("Weather", appt.CancellationInformation.Reason);
            Assert.Equal("Rain", appt.CancellationInformation.Notes);
            Assert.Equal(user.UserID, appt.CancellationInformation.UserID);
        }

        // The reasons set-up writes back the reasons table once a reason was added.
        [Fact]
        public void ReasonsSetupSavesAnAddedReason()
        {
            var reasons = new DataTable();
            reasons.Columns.Add("ReasonID", typeof(int));
            reasons.Columns.Add("Reason", typeof(string));
            reasons.Columns.Add("LicenseID", typeof(int));
            reasons.Rows.Add(3, "Customer not home", 7);
            // AcceptChanges marks the existing row as unchanged, so the row added later is the
            // only new one.
            reasons.AcceptChanges();
            var data = new Mock<IResourceSchedulingDataAccess>();
            data.Setup(d => d.GetAppointmentCancellationReasons(7)).Returns(reasons);

            using (var form = new AppointmentCancellationReasonsSetupForm())
            {
                form.Initialize(data.Object, Color.White, 7);
                form.Show();
                // The reason is added straight to the bound table after the form is shown, with no
                // ID and no licence. The form is expected to stamp licence 7 on it when OK is
                // clicked.
                DataRow added = reasons.Rows.Add(null, "Weather");
                Find<Button>(form, "btnOK").PerformClick();
                Assert.Equal(7, added["LicenseID"]);
            }
            // The save receives the same table instance the lookup returned.
            data.Verify(d => d.SaveAppointmentCancellationReasons(reasons), Times.Once());
        }

        // Changing a user's flag in the schedulable users list saves the users and reports changes.
        [Fact]
        public void SchedulableUsersSavesAChangedFlag()
        {
            var users = new DataTable();
            users.Columns.Add("userid", typeof(Guid));
            users.Columns.Add("Name", typeof(string));
            users.Columns.Add("Schedulable", typeof(bool));
            users.Rows.Add(Guid.NewGuid(), "Ann", false);
            // Accepting the loaded row first means the flag change below is the only modification
            // in the table.
            users.AcceptChanges();
            var data = new Mock<IResourceSchedulingDataAccess>();
            // The mock answers only for the arguments 0, true and licence 7, the last of which
            // matches the licence passed to Initialize.
            data.Setup(d => d.GetAllUsers(0, true, 7)).Returns(users);

            using (var form = new SchedulableUsersForm())
            {
                form.Initialize(data.Object, Color.White, null, null, false, "me@example.com", true, 7);
                form.Show();
                users.Rows[0]["Schedulable"] = true;
                Find<Button>(form, "btnOK").PerformClick();
                Assert.True(form.HasChanges);
            }
            data.Verify(d => d.SaveUsers(users), Times.Once());
        }
    }
}
