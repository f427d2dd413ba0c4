using System;
using System.IO;
using WeltaRia.Log;
using Xunit;
using ZALDETIA.Exception;

namespace Suite.Tests
{
    public class ExceptionAndLogTests
    {
        [Fact]
        public void SolvaLinCarriesItsDescriptionAndSourceIntoTheMessage()
        {
            var e = new SolvaLin("Quote not found", "clsQuote.Load");
            Assert.Equal("clsQuote.Load", e.ErrorSource);
            Assert.EndsWith("Quote not found", e.Message);
            Assert.Equal(new SolvaLin().Message, new System.Exception().Message.Replace("System.Exception", "ZALDETIA.Exception.SolvaLin"));
        }

        [Fact]
        public void LogUtilityAppendsMessagesAndNestedExceptionsToItsFile()
        {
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
