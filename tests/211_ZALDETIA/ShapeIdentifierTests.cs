/*
 * Builds closed outlines from corner lists and checks what clsObrazoShapeConverter.IdentifyShape
 * makes of them: a four-cornered rectangle becomes catalogue shape 0 with its two sides, and a
 * six-sided outline falls back to a DXF drawing numbered 100. Outline is also used by the
 * isosceles triangle tests.
 */
using System.Collections;
using DorroTo.RenderControl.Primes;
using ZALDETIA.ObrazoShapeIdentifier;
using Xunit;

namespace Suite.Tests
{
    public class ShapeIdentifierTests
    {
        /// <summary>
        /// Corners come as x,y pairs and each is joined to the next, the last back to the first;
        /// for (0,0, 0,20, 30,20, 30,0) the fourth line runs from (30,0) to (0,0) because next
        /// wraps to index 0. An odd count would index past the end.
        /// </summary>
        internal static ArrayList Outline(params float[] corners)
        {
            DrawRegion region = new DrawRegion();
            for (int i = 0; i < corners.Length; i += 2)
            {
                int next = (i + 2) % corners.Length;
                region.AddLine(corners[i], corners[i + 1], corners[next], corners[next + 1]);
            }
            return new ArrayList { region };
        }

        [Fact]
        public void RectangleOutlineBecomesTheCatalogueRectangleWithItsSides()
        {
            // The outline starts on its height, as a window's is drawn.
            clsObrazoShape shape = new clsObrazoShapeConverter().IdentifyShape(Outline(0, 0, 0, 20, 30, 20, 30, 0));

            Assert.Equal(EObrazoShapes.Rectangle, shape.ObrazoShape);
            Assert.Equal(0, shape.ShapeNumber);
            // The 20-long upright is reported as LDimension and the 30-long base as BDimension.
            Assert.Equal(20f, shape.LDimension, 3);
            Assert.Equal(30f, shape.BDimension, 3);
        }

        [Fact]
        public void UnrecognisedOutlineGoesOnAsADxfDrawing()
        {
            // Six sides match no shape of the identifier.
            clsObrazoShape shape = new clsObrazoShapeConverter().IdentifyShape(Outline(0, 0, 10, 0, 15, 5, 10, 10, 0, 10, -5, 5));

            Assert.Equal(EObrazoShapes.AutoCAD_DXF, shape.ObrazoShape);
            Assert.Equal(100, shape.ShapeNumber);
        }
    }
}
