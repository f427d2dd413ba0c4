using System;
using System.Drawing;
using Xunit;
using ResourceSchedulingClassLibrary;

namespace Suite.Tests
{
    public class AppointmentReloadTests
    {
        // A completed appointment that was never confirmed, saved as XML and read back, is drawn in the completed colours.
        [Fact]
        public void CompletedAppointmentReadFromXmlIsDrawnCompleted()
        {
            var appointment = new AppointmentObject { Id = "A2", Subject = "Service",
                StartTime = new DateTime(2026, 3, 2, 8, 0, 0), EndTime = new DateTime(2026, 3, 2, 10, 0, 0),
                Status = AppointmentStatus.Completed };

            var loaded = new AppointmentObject();
            loaded.LoadSerialization(appointment.GetSerialization());

            Assert.Equal(AppointmentStatus.Completed, loaded.Status);
            Assert.Equal(Color.DarkGoldenrod, loaded.Style.FillColor);
        }

        // A service whose type is not known yet is described by its quote alone.
        [Fact]
        public void ServiceWithoutATypeIsDescribedByItsQuote()
        {
            var service = new ServiceInformation(new QuoteInformation { QuoteNumber = "Q-42" }, null, "Lee", "C7", 1, 2, 30, 60, 0, null);

            Assert.Equal(" For Quote: Q-42", service.ToString());
        }
    }
}
