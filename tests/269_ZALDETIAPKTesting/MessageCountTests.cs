using System.Collections.Generic;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.PKTesting;

namespace Suite.Tests
{
    public class PKTestingMessageCountTests
    {
        // A PK conversion's changes XML (one child per message: text, then level number) is grouped by level in
        // document order; the test run and the PK conversion window count fatal errors from this.
        [Fact]
        public void MessageCountGroupsConversionMessagesByLevel()
        {
            string xml = "<Changes><Change Text=\"Color dropped\" Level=\"1\" /><Change Text=\"No frame\" Level=\"2\" />" +
                         "<Change Text=\"Grid moved\" Level=\"1\" /></Changes>";

            Dictionary<PKConversionErrorLevels, List<string>> messages = UnitTestProcess.MessageCount(xml, PKConversionErrorLevels.FatalError);

            Assert.Equal(2, messages.Count);
            Assert.Equal(new[] { "Color dropped", "Grid moved" }, messages[PKConversionErrorLevels.Warning]);
            Assert.Equal(new[] { "No frame" }, messages[PKConversionErrorLevels.FatalError]);
        }
    }
}
