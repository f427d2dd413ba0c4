/*
 * Drives ExportManager end to end with a test exporter. The test writes an ExportManager.config
 * next to the ExportManager assembly naming RecordingExporter, then builds the manager and checks
 * that exactly one exporter was loaded. It passes a certified quote through the manager and opens
 * FormExportMain to find the exporter on the first tab. RecordingExporter records its calls in
 * static fields, which the test reads after the manager and the form have called it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using WeltaRia;
using Xunit;
using ApplicationObject = ZALDETIA.ApplicationObject;

namespace Suite.Tests
{
    // An exporter as ExportManager.config names it (Assembly, Class): a Form-type one is a UserControl.
    public class RecordingExporter : UserControl, IExportManager
    {
        /// <summary>
        /// These fields are static so the test can see calls made on whatever instance the manager
        /// creates. Certified is cleared in the test's finally block, and Refreshed is only
        /// compared with the value it had before the form opened.
        /// </summary>
        public static readonly List<Guid> Certified = new List<Guid>();
        public static int Refreshed;
        public ApplicationObject.clsApplicationObject AppObject { get; set; }
        public string DisplayName { get; set; }
        public ExportObjectType ObjectType { get; set; }
        public ProductCodeFields ProductCodeField { get; set; }
        public void QuoteCertified(Guid QuoteID) { Certified.Add(QuoteID); }
        public void QuoteOrderAck(Guid QuoteID) { }
        public void ReFreshData() { Refreshed++; }
    }

    public class ExportManagerTests
    {
        // The manager loads the exporters its config file names, tells them of a certified quote, and the
        // export window shows each Form-type exporter on a tab of its display name.
        [Fact]
        public void ConfiguredExporterIsLoadedNotifiedAndShownOnItsTab()
        {
            string config = Path.Combine(Path.GetDirectoryName(typeof(ExportManager).Assembly.Location), "ExportManager.config");
            // The Class element is written in lower case while the type is
            // Suite.Tests.RecordingExporter, so the assertions hold only if the class is found
            // regardless of case.
            File.WriteAllText(config, "<ExportManager><Exporters><Exporter><DisplayName>Dealer XML</DisplayName><Assembly>"
                + typeof(RecordingExporter).Assembly.GetName().Name + "</Assembly><Class>suite.tests.recordingexporter</Class>"
                + "<Type>0</Type></Exporter></Exporters></ExportManager>");
            try
            {
                var manager = new ExportManager(null);
                Assert.Single(manager.ExportObjects);
                Assert.Equal("Dealer XML", manager.ExportObjects[0].DisplayName);

                Guid quote = Guid.NewGuid();
                manager.QuoteCertified(quote);
                Assert.Contains(quote, RecordingExporter.Certified);

                // The counter is read just before the form is built, so the later check counts
                // only the one refresh that the form's lifetime brings.
                int refreshed = RecordingExporter.Refreshed;
                using (var form = new FormExportMain(null, manager))
                {
                    var tabs = (TabControl)form.Controls[0];
                    Assert.Equal("Dealer XML", tabs.TabPages[0].Text);
                    Assert.Same(manager.ExportObjects[0], tabs.TabPages[0].Controls[0]);
                }
                Assert.Equal(refreshed + 1, RecordingExporter.Refreshed);
            }
            finally
            {
                // Removing the config file keeps this exporter out of any ExportManager built
                // later from the same folder.
                File.Delete(config);
                RecordingExporter.Certified.Clear();
            }
        }
    }
}
