/*
 * Tests the message store and processor built on the local data access. Each test opens a local
 * database in a temp folder and sets a user ID, then wraps it in the message store. The first test
 * saves messages, one of them twice, and counts unread ones. The second queues one message and
 * processes it through the processor. Each test disposes the data access before deleting its
 * folder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;

namespace Suite.Tests
{
    public class DaltaRixTests
    {
        [Fact]
        public void ServerMessagesAreStoredOnceAndOnlyDisplayMessagesCountAsUnread()
        {
            string folder = Path.Combine(Path.GetTempPath(), "dx" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            clsApplicationConfiguration appConfig = new clsApplicationConfiguration(folder, true);
            clsDataAccess lda = new clsDataAccess(appConfig.ClientTaxCodeLocation, folder, appConfig.BrandFilter, appConfig);
            // The local database file is named inside the temp folder.
            lda.Initialize(folder + @"\centerpoint.db3");
            // Messages below carry this user ID, so they belong to the same user the store counts
            // for.
            lda.UserID = Guid.NewGuid();
            var messages = new WeltaRia.DaltaRix.LocalDataAccess(lda);

            // The note is to be shown to the user.
            Message note = new Message { MessageID = Guid.NewGuid(), UserID = lda.UserID, MessageDate = DateTime.Now,
                MessageName = "usermessage", MessageText = "<ZALDETIAMessage type=\"usermessage\" />", DisplayMessageToUser = true };
            // A background-processing message that is not to be shown.
            Message work = new Message { MessageID = Guid.NewGuid(), UserID = lda.UserID, MessageDate = DateTime.Now,
                MessageName = "leadtime", MessageText = "<ZALDETIAMessage type=\"leadtime\" />", BackGroundProcessing = true };
            Assert.True(messages.SaveMessages(new List<Message> { note, work }));
            // Saving the note again under the same MessageID still succeeds, and the count below
            // stays at one.
            Assert.True(messages.SaveMessages(new List<Message> { note }));

            // the note once (saved twice), the unfinished background message not
            Assert.Equal(1, messages.GetUnreadMessageCount());
            // Dispose comes before Delete so the database file is released.
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        // A message the server sends the user, as the message thread processes it each round: once processed it leaves the
        // queue, so the next round doesn't process it again.
        [Fact]
        public void ProcessedUserMessage_LeavesTheQueue()
        {
            // The helper returns a ready data access and hands back its folder through out.
            clsDataAccess lda = LocalDataAccessTests.CreateLocalDataAccess(out string folder);
            var queue = new WeltaRia.DaltaRix.LocalDataAccess(lda);
            Assert.True(queue.SaveMessages(new List<Message> { new Message { MessageID = Guid.NewGuid(), UserID = lda.UserID, MessageDate = DateTime.Now,
                MessageName = "usermessage", MessageText = "<ZALDETIAMessage type=\"usermessage\" />", BackGroundProcessing = true } }));
            // The same data access fills several of the processor's parameters; the nulls are
            // parts this path is not given.
            var processor = new WeltaRia.DaltaRix.Messages(lda, queue, null, new List<ZALDETIA.CommonLibrary.Quotation.clsQuotation>(), lda.UserID, false, null, lda, lda, null, null);
            bool refresh = false;

            // GetNextMessage returns the one queued message, and ProcessMessage reports success
            // for it.
            Assert.True(processor.ProcessMessage(queue.GetNextMessage(), ref refresh));
            // Once processed, the message has left the queue, so the next call finds none.
            Assert.Null(queue.GetNextMessage());
            lda.Dispose();
            Directory.Delete(folder, true);
        }
    }
}
