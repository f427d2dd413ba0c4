using System;
using Xunit;
using WeltaRia.TalbeNor;

namespace Suite.Tests
{
    public class HelperFunctionsTests
    {
        private const string Row = "<message><machineid>{0}</machineid><userid>{0}</userid><messagetext>{1}</messagetext>"
            + "<messagedate>{2}</messagedate><messagename>n</messagename><messageid>{0}</messageid><BackGroundProcessing>1</BackGroundProcessing>"
            + "<DisplayMessageToUser>0</DisplayMessageToUser><ProcessingFinished>0</ProcessingFinished><MessageRead>0</MessageRead></message>";

        [Fact]
        public void DownloadedMessagesAreReadInTheServersCultureAndOnlyADownloadQuoteMayOverwriteTheLocalQuote()
        {
            string id = Guid.NewGuid().ToString();
            string download = System.Security.SecurityElement.Escape("<ZALDETIAMessage type=\"downloadquote\"><OverwriteLocalQuote>true</OverwriteLocalQuote></ZALDETIAMessage>");
            string other = System.Security.SecurityElement.Escape("<ZALDETIAMessage type=\"leadtime\"><OverwriteLocalQuote>true</OverwriteLocalQuote></ZALDETIAMessage>");
            string xml = "<messages CultureInfo=\"de-DE\">" + string.Format(Row, id, download, "31.12.2025 13:45:00")
                + string.Format(Row, id, other, "01.02.2026 08:00:00") + "</messages>";

            var messages = HelperFunctions.ConvertMessageXMLToObjects(xml);

            Assert.Equal(2, messages.Count);
            Assert.Equal(new DateTime(2025, 12, 31, 13, 45, 0), messages[0].MessageDate);
            Assert.True(messages[0].BackGroundProcessing);
            Assert.True(messages[0].OverWriteLocalQuote);
            Assert.False(messages[1].OverWriteLocalQuote);
        }
    }
}
