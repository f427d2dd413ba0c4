/*
 * Builds text about an appointment in two forms, an iCalendar VCALENDAR/VEVENT string and a plain
 * email body, and checks whether an appointment may be scheduled or changed. Both text builders
 * read the same AppointmentObject values, including the ShippingLocation and ContactInfo strings
 * it assembles from its service quote. They leave those sections out when the values come back
 * empty. The two CheckConstraints overloads return Pass or Fail and report the reason through a
 * ref string: one takes a whole appointment, the other the separate values a caller may hold
 * before an appointment object exists.
 */
using System;
using MindFusion.Scheduling;
using System.Globalization;

namespace ResourceSchedulingClassLibrary
{
    public class AppointmentHelper
    {
        public AppointmentHelper()
        {
        }

        public static string GenerateICalendarAppointment(AppointmentObject appointment)
        {
            string appointmentBody = string.Empty;
            string description = string.Empty;
            string shippingLocation = appointment.ShippingLocation;
            string contactInfo = appointment.ContactInfo;
            
            // Location and Client are skipped when the appointment has no service, no quote, or a
            // quote whose parts are all empty, because both properties return string.Empty in
            // those cases.
            if(shippingLocation != string.Empty)
            {
                description += "Location: " +shippingLocation + Environment.NewLine + Environment.NewLine;
            }
            if(contactInfo != string.Empty)
            {
                description += "Client: " + contactInfo + Environment.NewLine + Environment.NewLine;
            }
            description += "Details: " + appointment.Details + Environment.NewLine + Environment.NewLine +
                "Status: " + appointment.Status.ToString() + Environment.NewLine + Environment.NewLine + 
                "Users: ";
            // Contact names follow "Users: " one per line, in collection order; with no contacts
            // the description ends at "Users: ".
            foreach (ContactObject oContact in appointment.Contacts)
            {
                description += Environment.NewLine + oContact.Name;
            }

            // Turns the multi-line text into escapes for the single DESCRIPTION line. Where
            // Environment.NewLine is "\r\n", this Replace turns each break into a literal
            // backslash-n followed by a real "\n". The later Replace then turns that "\n" into a
            // second literal backslash-n, so each break ends up as two escapes.
            description = description.Replace("\r", "\\n");

            // Lines are joined with bare "\n", and Subject and Location are inserted as they
            // stand. Each timestamp is converted to UTC and written as year, month, day, a literal
            // T, 24-hour time and a literal Z. RRULE's UNTIL gets the same value as DTSTART. UID
            // is a new Guid on every call, so two calls for one appointment produce different
            // UIDs.
            appointmentBody = "BEGIN:VCALENDAR\n"
                + "VERSION:2.0\n"
                + "PRODID:-//ZContent.net//Zap Calendar 1.0//EN\n"
                + "CALSCALE:GREGORIAN\n"
                + "METHOD:PUBLISH\n"
                + "BEGIN:VEVENT\n"
                + "SUMMARY;ENCODING=QUOTED-PRINTABLE:" + appointment.Subject + "\n"
                + "UID:" + Guid.NewGuid().ToString() + "\n"
                + "SEQUENCE:0\n"
                + "STATUS:CONFIRMED\n"
                + "TRANSP:TRANSPARENT\n"
                + "RRULE:FREQ=DAILY;UNTIL="
                    + appointment.StartTime.ToUniversalTime().ToString("yyyyMMddTHHmmssZ")
                    + "\n"
                + "DTSTART:"
                    + appointment.StartTime.ToUniversalTime().ToString("yyyyMMddTHHmmssZ")
                    + "\n"
                + "DTEND:"
                    + appointment.EndTime.ToUniversalTime().ToString("yyyyMMddTHHmmssZ")
                    + "\n"
                + "DTSTAMP:"
                    + DateTime.Now.ToUniversalTime().ToString("yyyyMMddTHHmmssZ")
                    + "\n"
                + "CATEGORIES:\n"
                + "LOCATION;ENCODING=QUOTED-PRINTABLE:" + appointment.Location
                + "\nGEO:37.5739497;-85.7399606\n"
                + "DESCRIPTION:" + description.Replace("\n", "\\n") + " \n"
                + "URL:\n"
                + "END:VEVENT\n"
                + "END:VCALENDAR";
            return appointmentBody;
        }

        /// <summary>
        /// Each label is separated from its value by a bare "\r", and sections by two
        /// Environment.NewLine breaks. Start and end times use the current culture's default
        /// DateTime text, and each contact name is preceded by "\r".
        /// </summary>
        public static string GenerateAppointmentEmailBody(AppointmentObject appointment)
        {
            string appointmentBody = string.Empty;

            appointmentBody += "You are scheduled for the following appointment: " + Environment.NewLine + Environment.NewLine +
                "Subject: \r" + appointment.Subject + Environment.NewLine + Environment.NewLine;
            string shippingLocation = appointment.ShippingLocation;
            if (shippingLocation != string.Empty)
            {
                appointmentBody += "Location: \r" + shippingLocation + Environment.NewLine + Environment.NewLine;
            }
            string contactInfo = appointment.ContactInfo;
            if(contactInfo != string.Empty)
            {
                appointmentBody += "Client: \r" + contactInfo + Environment.NewLine + Environment.NewLine;
            }
            appointmentBody += "Start Time: \r" + appointment.StartTime.ToString() + Environment.NewLine + Environment.NewLine +
                "End Time: \r" + appointment.EndTime.ToString() + Environment.NewLine + Environment.NewLine +
                "Details: \r" + appointment.Details + Environment.NewLine + Environment.NewLine +
                "Status: \r" + appointment.Status.ToString() + Environment.NewLine + Environment.NewLine +
                "Users: \r";
            foreach (ContactObject oContact in appointment.Contacts)
            {
                appointmentBody += "\r" + oContact.Name;
            }
            return appointmentBody;
        }

        /// <summary>
        /// Cancelled is tested before Completed, and either one returns at once and overwrites
        /// errorMessage. Otherwise every contact is checked and all unavailable ones are listed,
        /// one "LastName, FirstName" per line; in that case the heading is appended to whatever
        /// errorMessage already held. A contact counts as unavailable when the start date (time
        /// dropped) is in its UnavailableDates, or when either brush in its CustomBrushes is set.
        /// With no contacts the result is Pass.
        /// </summary>
        public static ConstraintCheck CheckConstraints(AppointmentObject appointment, ref string errorMessage)
        {
            if (appointment.Status == AppointmentStatus.Cancelled)
            {
                errorMessage = "This appointment is cancelled and cannot be changed.";
                return ConstraintCheck.Fail;
            }
            if (appointment.Status == AppointmentStatus.Completed)
            {
                errorMessage = "This appointment is completed and cannot be changed.";
                return ConstraintCheck.Fail;
            }
            string sUnavailable = string.Empty;
            foreach (ContactObject oCont in appointment.Contacts)
            {
                if (oCont.UnavailableDates.Contains(appointment.StartTime.Date) ||
                    oCont.CustomBrushes.SecondaryBrush != null ||
                    oCont.CustomBrushes.PrimaryBrush != null)
                {
                    sUnavailable += oCont.LastName + ", " + oCont.FirstName + Environment.NewLine;
                }
            }
            if (sUnavailable != string.Empty)
            {
                errorMessage += "The following users are unavailable on this day to be scheduled for an appointment: "
                    + Environment.NewLine + Environment.NewLine;
                errorMessage += sUnavailable;
                return ConstraintCheck.Fail;
            }
            return ConstraintCheck.Pass;
        }

        /// <summary>
        /// Same order and messages as the appointment overload, but driven by explicit flags and a
        /// contact list, and only UnavailableDates is consulted. Example: if two list entries are
        /// the same contact and startDate.Date is in its UnavailableDates, the result is Fail and
        /// the name is listed twice.
        /// </summary>
        public static ConstraintCheck CheckConstraints(System.Collections.Generic.List<ContactObject> contacts, DateTime startDate, bool isCanceled, bool isCompleted, ref string errorMessage)
        {
            if (isCanceled)
            {
                errorMessage = "This appointment is cancelled, and cannot be changed.";
                return ConstraintCheck.Fail;
            }
            if (isCompleted)
            {
                errorMessage = "This appointment is completed, and cannot be changed.";
                return ConstraintCheck.Fail;
            }
            string sUnavailable = string.Empty;
            foreach (ContactObject oCont in contacts)
            {
                if (oCont.UnavailableDates.Contains(startDate.Date))
                {
                    sUnavailable += oCont.LastName + ", " + oCont.FirstName + Environment.NewLine;
                }
            }
            if (sUnavailable != string.Empty)
            {
                errorMessage += "The following users are unavailable on this day to be scheduled for an appointment: "
                    + Environment.NewLine + Environment.NewLine;
                errorMessage += sUnavailable;
                return ConstraintCheck.Fail;
            }
            return ConstraintCheck.Pass;
        }
    }
}
