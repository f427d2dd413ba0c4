using ZALDETIA.ObrazoShapeIdentifier;
using Xunit;

namespace Suite.Tests
{
    public class IsoscelesTriangleTests
    {
        // A gable of two equal 25-long sides over a 30-wide base stands 20 high.
        [Fact]
        public void IsoscelesTriangleGetsItsBaseAndHeight()
        {
            clsObrazoShape shape = new clsObrazoShapeConverter().IdentifyShape(ShapeIdentifierTests.Outline(0, 0, 15, 20, 30, 0));

            Assert.Equal(EObrazoShapes.IsoscelesTriangle, shape.ObrazoShape);
            Assert.Equal(7, shape.ShapeNumber);
            Assert.Equal(30f, shape.BDimension, 3);
            Assert.Equal(20f, shape.LDimension, 3);
        }
    }
}
