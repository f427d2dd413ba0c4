using System;
using System.Collections;
using System.IO;
using System.Linq;
using DorroTo.RenderControl.Primes;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    // The C# parametric shape (PDoubleHung.dll), loaded as the configurator loads the parametrics: TelvoTia, set up with the
    // configurator's PK folder, opens P + the moniker's last part + .dll from its p\ folder.
    public class DoubleHungTests
    {
        private static Parametric Load()
        {
            DirectoryInfo dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (!Directory.Exists(Path.Combine(dir.FullName, "bin", "Configurators", "PP", "PP1")))
                dir = dir.Parent;
            string configurator = Path.Combine(dir.FullName, "bin", "Configurators", "PP", "PP1");
            TelvoTia factory = new TelvoTia();
            factory.Initialize(false, null, configurator + "\\PK1", null, configurator, null, (int)CompiledPKDLLTypes.VBNET, null, null, 1,
                false, false, null, false, false, ZALDETIA.CommonLibrary.PKCacheLogLevels.None, false);
            return (Parametric)factory.GetObject("parametric", "DoubleHung", "com.asicode://paradigmplus//Parametric//DoubleHung", 0);
        }

        private static string[] Draw(Parametric p, string proportionType, string drawLowerGlass)
        {
            p.AddParameter("Proportion Type", proportionType);
            p.AddParameter("Draw Lower Glass", drawLowerGlass);
            foreach (string key in new[] { "StartX", "StartY" })
                p.AddParameter(key, 0f);
            p.AddParameter("Frame Width", 30f);
            p.AddParameter("Frame Height", 60f);
            p.AddParameter("Proportion", 25f);
            foreach (string pane in new[] { "Lower", "Upper" })
            {
                foreach (string side in new[] { "Sill", "Left Side", "Right Side", "Head" })
                {
                    p.AddParameter("Glass " + pane + " " + side + " Offset", 1f);
                    p.AddParameter("Daylight Opening " + pane + " " + side + " Offset from Glass", 0.5f);
                }
            }
            ArrayList layers = new ArrayList();
            p.DrawMeLayers(ref layers);
            return layers.Cast<LayerContainer>().Select(l => l.sLayerName).ToArray();
        }

        // Measured from the bottom, the proportion is the lower pane's glass height: the sash splits at 25 + its sill and
        // head offsets, and each pane's glass and daylight opening are laid out on its side of the split.
        [Fact]
        public void DrawsTwoSashesSplitAtTheLowerGlassHeight()
        {
            Parametric p = Load();
            Assert.Equal("WeltaRia.Parametrics.DoubleHung", p.GetType().FullName);
            string[] layers = Draw(p, "Glass Height Bottom", "True");

            Assert.Equal(new[] { "Outside Of Frame", "Bottom Glass", "Top Glass", "Bottom Daylight Opening", "Top Daylight Opening" }, layers);
            Glass lower = p.glass[0], upper = p.glass[1];
            Assert.Equal(new float[] { 1, 1, 28, 25 }, new[] { lower.StartX, lower.StartY, lower.Width, lower.Height });
            Assert.Equal(new float[] { 28, 31 }, new[] { upper.StartY, upper.Height });
            Assert.Equal(new float[] { 1.5f, 1.5f, 27, 24 }, new[] { lower.DOStartX, lower.DOStartY, lower.DOWidth, lower.DOHeight });
        }

        // A pane that is not drawn gets no glass: the upper pane's glass is then the first.
        [Fact]
        public void WithoutTheLowerGlassTheUpperPaneIsTheOnlyGlass()
        {
            Parametric p = Load();
            string[] layers = Draw(p, "Glass Height Bottom", "False");

            Assert.DoesNotContain("Bottom Glass", layers);
            Assert.Single(p.glass);
            Assert.Equal(28f, p.glass[0].StartY);
        }

        // Measured from the top, the proportion is the upper pane's glass height: the upper glass is 25 high, and the
        // sash splits below it by the upper pane's glass offsets alone.
        [Fact]
        public void MeasuredFromTheTopTheUpperGlassHasTheGivenHeight()
        {
            Parametric p = Load();
            Draw(p, "Glass Height Top", "True");

            Glass upper = p.glass[1];
            Assert.Equal(new float[] { 34, 25 }, new[] { upper.StartY, upper.Height });
        }
    }
}
