/*
 * Writes a plain message and an exception with an inner exception through LogUtility, then reads
 * the log file back. Both the message and each exception's "Error Message" line must have been
 * appended.
 */
using System;
using System.IO;
using WeltaRia.Log;
using Xunit;

namespace Suite.Tests
{
    public class LogUtilityTests
    {
        [Fact]
        public void LogUtilityAppendsMessagesAndNestedExceptionsToItsFile()
        {
            // The directory is not created here; the later read shows that LogUtility writes into
            // it anyway.
            string dir = Path.Combine(Path.GetTempPath(), "log" + Guid.NewGuid().ToString("N")) + "\\";
            var log = new LogUtility(dir, "test.log", false);
            log.PostMessage("first");
            log.PostMessage(new InvalidOperationException("outer", new ArgumentException("inner")));
            string text = File.ReadAllText(log.LogFileDirectory + log.LogFileName);
            Assert.Contains("first", text);
            Assert.Contains("Error Message : outer", text);
            Assert.Contains("Error Message : inner", text);
        }
    }
}
