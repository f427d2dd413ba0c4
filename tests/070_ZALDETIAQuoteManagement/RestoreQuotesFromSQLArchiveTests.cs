/*
 * Runs RestoreQuotesFromSQLArchive against a mocked ARemoteDataAccessSQL, with an application
 * object made from a temporary folder. The mock gives two archived quotes their numbers, grants
 * the restore lock of the first with key 7 and refuses the second's. A timer reads and closes the
 * report window that the restore opens, so the run goes on without a user. Afterwards the test
 * checks which quotes were restored, that the lock was released with its key, and the report's
 * rows.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Moq;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using ZALDETIA.QuoteManagement;

namespace Suite.Tests
{
    public class RestoreQuotesFromSQLArchiveTests
    {
        // Restoring archived quotes: a quote whose restore lock is taken is restored (and unlocked after), one whose lock
        // is refused is not, and the report that follows lists each quote with what happened to it.
        [Fact]
        public void RestoreQuotes_RestoresTheLockedQuote_AndReportsTheRefusedOne()
        {
            string dir = Path.Combine(Path.GetTempPath(), "rq-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // Both configuration files are written before the application object is made from this
            // folder. SkipLocalDataAccessInitialization keeps it from opening a local database.
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            Guid first = Guid.NewGuid(), second = Guid.NewGuid();
            // In Moq, an out variable's value at Setup time is what the mocked call hands back.
            // Locking Q-100 therefore yields key 7, which UnlockRestoreQuote must later receive.
            int lockKey = 7, noKey = 0;
            var data = new Mock<ARemoteDataAccessSQL>();
            data.Setup(d => d.GetArchiveQuoteNumber(first)).Returns("Q-100");
            data.Setup(d => d.GetArchiveQuoteNumber(second)).Returns("Q-200");
            data.Setup(d => d.LockRestoreQuote("Q-100", -1, out lockKey)).Returns(true);
            data.Setup(d => d.LockRestoreQuote("Q-200", -1, out noKey)).Returns(false);
            data.Setup(d => d.RestoreQuoteFromArchive("Q-100", null, null)).Returns(true);
            // This user name is expected at the end of the refused quote's report row.
            data.Setup(d => d.GetRestoreQuoteUser()).Returns("bob");
            app.RemoteDataAccessSQL = data.Object;

            var rows = new List<string>();
            // The Windows Forms timer ticks every 100 ms while the restore runs, looking among the
            // open forms for the report.
            var closer = new Timer { Interval = 100 };
            closer.Tick += delegate
            {
                foreach (Form open in Application.OpenForms)
                {
                    if (open is RestoreQuotesFromArchiveReport)
                    {
                        // The timer is stopped before the report is read, so a later tick does not
                        // handle the same window again.
                        closer.Stop();
                        foreach (Control c in open.Controls)
                            if (c is ListView list)
                                foreach (ListViewItem item in list.Items) rows.Add(item.Text + ": " + item.SubItems[1].Text);
                        open.Close();
                        break;
                    }
                }
            };
            closer.Start();
            var restore = new RestoreQuotesFromSQLArchive(app);
            try
            {
                restore.RestoreQuotes(new List<Guid> { first, second }, null);
            }
            finally
            {
                // The timer is disposed and the folder removed even if the restore throws.
                closer.Dispose();
                Directory.Delete(dir, true);
            }

            Assert.Equal(new List<Guid> { first }, restore.RestoredQuoteGuids);
            data.Verify(d => d.UnlockRestoreQuote(7), Times.Once());
            // Q-200's lock was refused, so it must never reach RestoreQuoteFromArchive.
            data.Verify(d => d.RestoreQuoteFromArchive("Q-200", It.IsAny<int?>(), It.IsAny<List<string>>()), Times.Never());
            Assert.Equal(2, rows.Count);
            Assert.Equal("Q-100: OK", rows[0]);
            Assert.StartsWith("Q-200: Unable to restore this quote", rows[1]);
            Assert.EndsWith("bob", rows[1]);
        }
    }
}
