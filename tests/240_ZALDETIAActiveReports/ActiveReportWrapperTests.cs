/*
 * Runs ActiveReportWrapper.LoadSubReports three times over the same parent layout, whose one
 * SubReport control names the report "Lines". With a stored "Lines" in the wrapper's Version2
 * layout, the subreport is filled and listed by name. The same entry switched to Version9 makes
 * the call throw a "conflicts" exception. An empty list throws "Can't find subreport Lines".
 */
using System;
using Xunit;
using ZALDETIA.ActiveReports;
using ZALDETIA.CommonLibrary;

namespace Suite.Tests
{
    public class ActiveReportWrapperTests
    {
        /// <summary>
        /// ReportName, not the control name "sub", is what is matched against the stored reports'
        /// Name.
        /// </summary>
        private const string Parent = "<Report><Section Name=\"Detail\"><Control Type=\"SubReport\" Name=\"sub\" ReportName=\"Lines\"/></Section></Report>";
        private const string Child = "<Report><Section Name=\"Detail\"><Control Type=\"TextBox\" Name=\"t\" Text=\"line\"/></Section></Report>";

        // A report's subreports are filled by name from the stored reports (with the same data); one that is not
        // stored, or stored in the other layout version, stops the report.
        [Fact]
        public void SubReportsAreFilledByNameFromTheStoredReports()
        {
            var stored = new ActiveReportList { new ActiveReport { Name = "Lines", Definition = Child, LayoutType = ActiveReportLayoutType.Version2 } };
            using (var report = new ActiveReportWrapper(ActiveReportLayoutType.Version2, null, Parent, false, "//Quote", "<Quote/>", false))
            {
                report.LoadSubReports("<Quote/>", false, stored);
                // Controls[0] is the subreport control, the only control in the parent's Detail
                // section.
                object sub = ((DataDynamics.ActiveReports.ActiveReport)report.ReportObject).Sections["Detail"].Controls[0];
                // The child's first control is the TextBox "t" from Child, which shows Child's
                // definition was loaded into the subreport.
                var child = (DataDynamics.ActiveReports.ActiveReport)report.GetSubReportReport(sub);
                Assert.Equal("t", child.Sections["Detail"].Controls[0].Name);
                Assert.Equal(new[] { "Lines" }, report.GetSubReportNames("{0}"));
            }

            // This mutates the same list entry, so only the layout version differs from the first
            // run.
            stored[0].LayoutType = ActiveReportLayoutType.Version9;
            using (var report = new ActiveReportWrapper(ActiveReportLayoutType.Version2, null, Parent, false, "//Quote", "<Quote/>", false))
                Assert.Contains("conflicts", Assert.Throws<Exception>(() => report.LoadSubReports("<Quote/>", false, stored)).Message);

            using (var report = new ActiveReportWrapper(ActiveReportLayoutType.Version2, null, Parent, false, "//Quote", "<Quote/>", false))
                Assert.Contains("Can't find subreport Lines", Assert.Throws<Exception>(() => report.LoadSubReports("<Quote/>", false, new ActiveReportList())).Message);
        }
    }
}
