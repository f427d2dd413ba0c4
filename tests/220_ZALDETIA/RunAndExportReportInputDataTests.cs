/*
 * Round-trips the runner's input through GetSerialization and LoadSerialization and compares the
 * fields. The constructor's arguments, in order, are export type, report source, whether that
 * source is a file path, XML data, record set pattern, report list, destination file, layout type,
 * script references and timeout. An empty instance is then filled by loading the XML.
 */
using System.Collections.Generic;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IReportInterface;
using ZALDETIA.Reporting;

namespace Suite.Tests
{
    public class RunAndExportReportInputDataTests
    {
        // The client hands the out-of-process report runner its job as XML: what it writes, the runner reads back whole.
        [Fact]
        public void TheRunnersInputSurvivesItsXml()
        {
            var sent = new RunAndExportReportInputData(ReportExportTypes.UncompressedTiff, @"C:\reports\ack.rpx", true,
                "<quote/>", "Quote/LineItems", new ActiveReportList(), "out.tif", ActiveReportLayoutType.ActiveReportsNine,
                new List<ScriptReference>(), 90);

            var read = new RunAndExportReportInputData();
            read.LoadSerialization(sent.GetSerialization());

            Assert.Equal(ReportExportTypes.UncompressedTiff, read.ExportType);
            Assert.Equal(@"C:\reports\ack.rpx", read.ReportSource);
            Assert.True(read.ReportSourceIsFile);
            Assert.Equal("<quote/>", read.XMLDefinition);
            Assert.Equal("Quote/LineItems", read.RecordSetPattern);
            Assert.Equal("out.tif", read.DestinationFileName);
            Assert.Equal(ActiveReportLayoutType.ActiveReportsNine, read.LayoutType);
            Assert.Equal(90, read.ActiveReportsTimeout);
            // For the report list only presence is checked, not contents, and the script
            // references are not checked at all.
            Assert.NotNull(read.AllActiveReports);
        }
    }
}
