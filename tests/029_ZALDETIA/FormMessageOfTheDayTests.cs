/*
 * Builds an application object in a temporary folder and replaces its remote data access with a
 * Moq mock that returns four messages. The message of the day form is then initialized as one
 * application, with one message already acknowledged. The form is expected to filter and order the
 * rest into Messages, and to pass the fetched list once to GetMessageOfTheDayToApplications.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Moq;
using WeltaRia;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class FormMessageOfTheDayTests
    {
        // The message of the day editor's preview: it shows the messages of the named application and those linked to
        // none, leaves out other applications' and acknowledged ones, newest first.
        [Fact]
        public void PreviewShowsTheApplicationsUnacknowledgedMessagesNewestFirst()
        {
            string dir = Path.Combine(Path.GetTempPath(), "motd-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });

            // A message given an application gets one link keyed by its own ID; a null application
            // leaves the links empty, so the message is linked to none.
            clsMessageOfTheDay Message(string title, int day, string application)
            {
                var m = new clsMessageOfTheDay { ID = Guid.NewGuid(), Title = title, Contents = title, LastUpdated = new DateTime(2026, 3, day) };
                if (application != null)
                    m.MessagesToApplications.Add(m.ID, new Dictionary<Guid, string> { { Guid.NewGuid(), application } });
                return m;
            }
            // Traced outcome: Ours (day 1, this application) and Everyone (day 5, no link) stay;
            // Scheduler (day 9, another application) and Seen (day 7, acknowledged) drop out;
            // newest first gives Everyone, then Ours.
            var ours = Message("Ours", 1, "ePMPlusUI");
            var everyone = Message("Everyone", 5, null);
            var scheduler = Message("Scheduler", 9, "Calnovio");
            var seen = Message("Seen", 7, null);
            var list = new clsMessageOfTheDayList { ours, everyone, scheduler, seen };
            // Moq can mock only the virtual members of this abstract class; a member with no setup
            // returns its default value.
            var data = new Mock<ARemoteDataAccessSQL>();
            data.Setup(d => d.GetAllMessageOfTheDay()).Returns(list);
            app.RemoteDataAccessSQL = data.Object;

            using (var form = new FormMessageOfTheDay())
            {
                bool hasMessage;
                form.Initialize(app, null, new List<Guid> { seen.ID }, "ePMPlusUI", true, out hasMessage);

                Assert.True(hasMessage);
                Assert.Equal(new[] { "Everyone", "Ours" }, form.Messages.Select(m => m.Title));
            }
            // The check runs after the form is disposed and requires the exact list instance
            // returned by the mock.
            data.Verify(d => d.GetMessageOfTheDayToApplications(list), Times.Once());
            Directory.Delete(dir, true);
        }
    }
}
