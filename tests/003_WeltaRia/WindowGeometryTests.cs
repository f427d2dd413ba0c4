using System.Collections;
using System.Linq;
using DorroTo.RenderControl.Primes;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class WindowGeometryTests
    {
        private static PrimeContainer Container(string layerName, params object[] primes)
        {
            LayerContainer layer = new LayerContainer { sLayerName = layerName };
            foreach (object prime in primes)
                layer.AddPrime(prime);
            PrimeContainer container = new PrimeContainer();
            container.AddLayer(layer);
            return container;
        }

        [Fact]
        public void HalfRoundBackerArcIsCutAtBothPointsWhereItsBaseCrossesIt()
        {
            // A half-round backer: the arc over its 20 wide base line.
            StainedGlass sg = new StainedGlass(new ArrayList { Container("Backer", new DrawArc(10f, 0f, 10f, 0f, 180f), new DrawLine(0, 0, 20, 0)) });
            Truncation truncation = sg.Backer.Truncation;
            truncation.Extend = ExtendFrom.Center;

            truncation.SetWidth(1f);

            // The inner arc (radius 9.5) meets the inner base line (y = 0.5) near both of its ends.
            DrawArc inner = truncation.PieceList.Cast<TruncationPiece>().SelectMany(p => p.Pair.OfType<DrawArc>()).Single(a => a.Radius < 10f);
            Assert.Equal(0.5f, inner.Y1, 3);
            Assert.Equal(0.5f, inner.Y2, 3);
        }

        [Fact]
        public void SuperSpacerBarsThatOverrunTheirCornerAreTrimmedToTheOtherBarsOuterFace()
        {
            // An L corner whose bars each run 1.7 past the other.
            StainedGlass sg = new StainedGlass(new ArrayList { Container("Spacer Single", new DrawLine(-1.7f, 0, 20, 0), new DrawLine(0, 20, 0, -1.7f)) });
            sg.Spacer.Type = "Super Spacer";

            sg.Spacer.SetWidth(1f);

            TruncationPiece[] pieces = sg.Spacer.Truncation.PieceList.Cast<TruncationPiece>().ToArray();
            Assert.All(pieces[0].Pair.Cast<DrawLine>(), l => Assert.Equal(-0.5f, l.X1, 3));
            Assert.All(pieces[1].Pair.Cast<DrawLine>(), l => Assert.Equal(-0.5f, l.Y2, 3));
        }
    }
}
