using System;
using System.Drawing;
using DorroTo.RenderControl.Primes;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class GrilleBarGeometryTests
    {
        private static PointF Meet(ISegment a, ISegment b, out bool found)
        {
            PointF p = PointF.Empty;
            found = GrilleBarHelper.FindIntersectionPoint(ref p, a, b);
            return p;
        }

        [Fact]
        public void GrilleBarsMeetWhereTheirLinesAndArcsCross()
        {
            bool found;
            // a vertical and a horizontal bar cross at (5, 4)
            PointF p = Meet(new LineSegment(5, 0, 5, 10), new LineSegment(0, 4, 10, 4), out found);
            Assert.True(found);
            Assert.Equal(5f, p.X, 3);
            Assert.Equal(4f, p.Y, 3);

            // a vertical line through the centre of an upper half circle of radius 10 meets it at the top only
            p = Meet(new LineSegment(0, -20, 0, 20), new RadiusSegment(10, 0, 0, 0, (float)Math.PI), out found);
            Assert.True(found);
            Assert.Equal(0f, p.X, 3);
            Assert.Equal(10f, p.Y, 3);

            // parallel bars never meet
            Meet(new LineSegment(0, 0, 10, 0), new LineSegment(0, 2, 10, 2), out found);
            Assert.False(found);

            // two crossing circles: neither crossing point lies on both half arcs
            Meet(new RadiusSegment(5, 0, 0, (float)Math.PI, (float)Math.PI), new RadiusSegment(5, 8, 0, 0, (float)Math.PI), out found);
            Assert.False(found);
        }

        [Fact]
        public void TwoLinesOfOneGroupJoinedStraightMakeNoSolderPoint()
        {
            Node straight = new Node(new PointF(5, 0)), bent = new Node(new PointF(5, 0));
            straight.LinesPrime.AddRange(new[] { new DrawLine(0, 0, 5, 0), new DrawLine(5, 0, 10, 0) });
            bent.LinesPrime.AddRange(new[] { new DrawLine(0, 0, 5, 0), new DrawLine(5, 0, 5, 5) });
            straight.GroupNums.AddRange(new[] { 1, 1 });
            bent.GroupNums.AddRange(new[] { 1, 1 });

            Assert.False(straight.IsSolderPoint());
            Assert.True(bent.IsSolderPoint());
        }
    }
}
