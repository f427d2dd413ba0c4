/*
 * Checks the stained glass model built from drawn layers. Two glass layers whose names differ only
 * in their last character must stay separate entries. A cabinet glass must come out of a caming
 * that has no outer caming. Cloning a caming must keep its part data and truncation settings, and
 * its truncation pieces must point at the clone's own lines. Every input comes from Square: a
 * container holding one named layer.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Linq;
using DorroTo.RenderControl.Primes;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class StainedGlassDrawingTests
    {
        /// <summary>
        /// Draws a closed square as four lines running round from (x, 0). For example, x 20 and
        /// size 10 give corners (20,0), (30,0), (30,10), (20,10). The layer name is the only other
        /// input StainedGlass gets.
        /// </summary>
        private static PrimeContainer Square(string layerName, float x, float size)
        {
            LayerContainer layer = new LayerContainer { sLayerName = layerName };
            layer.AddPrime(new DrawLine(x, 0, x + size, 0));
            layer.AddPrime(new DrawLine(x + size, 0, x + size, size));
            layer.AddPrime(new DrawLine(x + size, size, x, size));
            layer.AddPrime(new DrawLine(x, size, x, 0));
            PrimeContainer container = new PrimeContainer();
            container.AddLayer(layer);
            return container;
        }

        [Fact]
        public void GlassLayersWhoseNamesDifferInTheLastCharacterStayApart()
        {
            // The squares do not overlap (0..10 and 20..30), so only the names are being compared.
            StainedGlass sg = new StainedGlass(new ArrayList { Square("Glass 03", 0, 10), Square("Glass 04", 20, 10) });

            Assert.Equal(2, sg.SGList.Count);
            Assert.Contains(sg.SGList.Cast<ASGLayer>(), l => l.Name == "Glass 03");
            Assert.Contains(sg.SGList.Cast<ASGLayer>(), l => l.Name == "Glass 04");
        }

        [Fact]
        public void CabinetGlassIsGeneratedForACamingWithoutOuterCaming()
        {
            // A 20-unit square split by a vertical line at x 10. The test first asserts that this
            // layer yields no OuterCaming.
            PrimeContainer caming = Square("Caming Single", 0, 20);
            ((LayerContainer)caming.oLayers[0]).AddPrime(new DrawLine(10, 0, 10, 20));
            StainedGlass sg = new StainedGlass(new ArrayList { caming });
            Assert.Null(sg.Caming.OuterCaming);

            Assert.NotNull(new SGGenerator().GenerateGlassCabinet("Glass", sg, 0.5f, 0.25f, Color.Blue, false, false, 0f, false, 0f));
        }

        [Fact]
        public void CamingCloneKeepsItsPartAndCutsItsOwnLines()
        {
            Caming caming = new Caming(Square("Caming Single", 0, 20)) { PartNumber = "C-12", Material = "Lead" };
            caming.Width = 0.25f;
            // The Width set on the caming is expected back as Truncation.Width on the clone.
            caming.Truncation.Remove = RemovePair.Both;

            Caming clone = (Caming)caming.GetClone();

            Assert.Equal("C-12", clone.PartNumber);
            Assert.Equal("Lead", clone.Material);
            Assert.Equal(0.25f, clone.Truncation.Width);
            Assert.Equal(RemovePair.Both, clone.Truncation.Remove);
            ArrayList lines = ((LayerContainer)clone.PC.oLayers[0]).oPrimes;
            // The square has four lines, and the test expects one truncation piece for each. Each
            // piece's origin must be found among the clone's own line objects.
            Assert.Equal(4, clone.Truncation.PieceList.Count);
            foreach (TruncationPiece piece in clone.Truncation.PieceList)
            {
                object origin;
                piece.GetOrigin(out origin);
                Assert.Contains(origin, lines.Cast<object>());
            }
        }
    }
}
