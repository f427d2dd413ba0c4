/*
 * Writes a two-line DXF file to the temp folder with RenderDXF and imports it with a
 * DXFImportControl hosted on a shown form. The test fills the control's path box, chooses linked
 * length-and-angle import and clicks Import, then checks the imported components. The result
 * arrives through DXFImportComplete, so the test pumps window messages until that event fires or
 * 20 seconds pass.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DorroTo.RenderControl.DrawDXF;
using DorroTo.RenderControl.Primes;
using ZALDETIA.TELDATORCore.Elements.Component.LineComponent;
using ZALDETIA.TELDATORCore.Elements.Value;
using ZALDETIA.TELDATORDesigner.Controls;
using Xunit;

namespace Suite.Tests
{
    public class DXFImportControlTests
    {
        [Fact]
        public void TheDXFImportChainsEachLineFromTheLastPointWhenLinkedByLengthAndAngle()
        {
            LayerContainer layer = new LayerContainer { sLayerName = "Frame" };
            layer.AddPrime(new DrawLine(0, 0, 10, 0, 0, Color.Red, 1));
            // The two lines meet at (10, 0), and the asserts below expect lengths of 10 and 6.
            layer.AddPrime(new DrawLine(10, 0, 10, 6, 0, Color.Red, 1));
            PrimeContainer container = new PrimeContainer();
            container.AddLayer(layer);
            // A GUID in the file name keeps separate runs from sharing one file.
            string path = Path.Combine(Path.GetTempPath(), "dxfimport-" + Guid.NewGuid().ToString("N") + ".dxf");
            File.WriteAllText(path, new RenderDXF(new ArrayList { container }).DrawPrimesDXF());

            using (Form form = new Form())
            {
                DXFImportControl import = new DXFImportControl { Dock = DockStyle.Fill };
                form.Controls.Add(import);
                form.Show();
                DXFImportItem[] imported = null;
                import.DXFImportComplete += (sender, e) => imported = e.ImportedModels;

                import.Controls.Find("tbxDXFPath", true)[0].Text = path;
                ((RadioButton)import.Controls.Find("radLinkedLengthAngleImport", true)[0]).Checked = true;
                ((Button)import.Controls.Find("btnImport", true)[0]).PerformClick();
                // If the event never fires, imported stays null and the asserts below fail.
                for (DateTime until = DateTime.Now.AddSeconds(20); imported == null && DateTime.Now < until; )
                    Application.DoEvents();
                // The file is deleted before the asserts, so a failing assert does not leave it
                // behind.
                File.Delete(path);

                DXFImportItem item = Assert.Single(imported);
                Assert.Equal(path, item.FileName);
                Assert.Equal(2, item.LoadedComponents.Length);
                // Only the first line starts from a point of its own; the second is chained from
                // the previous line's end.
                Assert.IsType<StartPointLengthAngleLineComponent>(item.LoadedComponents[0]);
                LastPointLengthAngleLineComponent linked = Assert.IsType<LastPointLengthAngleLineComponent>(item.LoadedComponents[1]);
                Assert.Equal("Line 2", linked.ID);
                // Both lengths are parsed from their StaticValue text and sorted, so the check
                // does not depend on which line the import handled first.
                double[] lengths = { double.Parse(((StaticValue)((StartPointLengthAngleLineComponent)item.LoadedComponents[0]).Length).Value), double.Parse(((StaticValue)linked.Length).Value) };
                Array.Sort(lengths);
                Assert.Equal(new[] { 6d, 10d }, lengths);
            }
        }
    }
}
