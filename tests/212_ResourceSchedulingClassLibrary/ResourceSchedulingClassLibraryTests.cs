/*
 * Round-trips an appointment through its binary serialization and checks that subject, end time,
 * status, its one contact and the fill colour chosen by status all come back. A second test shows
 * AppointmentHelper.CheckConstraints failing an appointment that starts on a day one of its
 * contacts lists as unavailable, with the contact named in the message.
 */
using System;
using System.Drawing;
using Xunit;
using ResourceSchedulingClassLibrary;

namespace Suite.Tests
{
    public class ResourceSchedulingClassLibraryTests
    {
        [Fact]
        public void AppointmentTravelsToTheServerAndBackWithItsContactsAndStyle()
        {
            var appointment = new AppointmentObject { Id = "A1", Subject = "Install", Details = "3 windows",
                StartTime = new DateTime(2026, 3, 2, 8, 0, 0), EndTime = new DateTime(2026, 3, 2, 12, 0, 0),
                Status = AppointmentStatus.Confirmed, ConfirmationDate = new DateTime(2026, 3, 1) };
            appointment.Contacts.Add(new ContactObject { Id = "C7", FirstName = "Ann", LastName = "Lee", Email = "ann@example.com" });

            var loaded = new AppointmentObject();
            // The loaded object starts empty, so every value checked below must come from the
            // bytes.
            loaded.LoadBinarySerialization(appointment.GetBinarySerialization());

            Assert.Equal("Install", loaded.Subject);
            Assert.Equal(appointment.EndTime, loaded.EndTime);
            Assert.Equal(AppointmentStatus.Confirmed, loaded.Status);
            // Single fails if the contact list came back empty or with extra entries, and IsType
            // checks the entry is still a ContactObject.
            Assert.Equal("ann@example.com", Assert.IsType<ContactObject>(Assert.Single(loaded.Contacts)).Email);
            Assert.Equal(Color.Navy, loaded.Style.FillColor); // a confirmed appointment is drawn in the confirmation colours
        }

        [Fact]
        public void AppointmentCannotBeBookedOnADayAContactIsUnavailable()
        {
            var contact = new ContactObject { FirstName = "Ann", LastName = "Lee" };
            // The unavailable date has no time of day while the appointment starts at 8:00, so the
            // check must compare by day for this to fail.
            contact.UnavailableDates.Add(new DateTime(2026, 3, 2));
            var appointment = new AppointmentObject { StartTime = new DateTime(2026, 3, 2, 8, 0, 0) };
            appointment.Contacts.Add(contact);
            string message = "";

            Assert.Equal(ConstraintCheck.Fail, AppointmentHelper.CheckConstraints(appointment, ref message));
            // The message gives the contact last name first, then a comma and the first name.
            Assert.Contains("Lee, Ann", message);
        }
    }
}
