/*
 * Tests TELDATOR core elements that are left partly unset. Radius and line components with no
 * radius, angle or length still return empty pre and post statement lists, and a line deep-clones
 * with its unset values kept null. The deepest-child lookup passes over text and comment nodes,
 * and a property binding without a target property fails validation. Each test builds its objects
 * directly and checks them with asserts; the tests share only the Point helper.
 */
using System.Xml;
using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORCore.Elements.Component.LineComponent;
using ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using Xunit;

namespace Suite.Tests
{
    public class UnsetValuesAndCodeGenerationTests
    {
        /// <summary>
        /// Builds a point from two coordinate strings, each wrapped as a static value tagged
        /// "Double", so the tests need not repeat the value construction.
        /// </summary>
        private static TwoDimensionalPoint Point(string x, string y)
        {
            return new TwoDimensionalPoint(new StaticValue(x, "Double"), new StaticValue(y, "Double"));
        }

        // An arch whose radius or angles are not chosen yet passes validation, so generating its code must not fail.
        [Fact]
        public void RadiusComponentsWithAnUnsetRadiusOrAngle_GenerateTheirStatements()
        {
            // IsElementValid takes the message by ref; it starts empty, and the test checks only
            // the returned flag.
            string sMessage = "";
            var arch = new LastPointRadiusEndPointRadiusComponent { EndPoint = Point("0", "0") };
            // Validation is asserted first, so the empty-statement checks that follow cover an
            // arch the component itself accepts while its radius is unset.
            Assert.True(arch.IsElementValid(ref sMessage));
            Assert.Empty(arch.GeneratePreStatements());
            Assert.Empty(arch.GeneratePostStatements());

            // Built with no arguments, so the radius and both angles stay unset.
            var angled = new LastPointRadiusStartAngleEndAngleRadiusComponent();
            Assert.Empty(angled.GeneratePreStatements());
            Assert.Empty(angled.GeneratePostStatements());

            var centered = new CenterPointRadiusStartEndRadiusComponentRadiusComponent(Point("5", "5"));
            Assert.Empty(centered.GeneratePreStatements());
            Assert.Empty(centered.GeneratePostStatements());

            var startEnd = new StartPointRadiusEndPointRadiusComponent { StartPoint = Point("0", "0"), EndPoint = Point("10", "0") };
            Assert.Empty(startEnd.GeneratePreStatements());
            Assert.Empty(startEnd.GeneratePostStatements());
        }

        [Fact]
        public void ALineWithoutLengthOrAngle_IsDeepClonedAndGeneratesItsStatements()
        {
            var line = new StartPointLengthAngleLineComponent { StartPoint = Point("0", "0") };

            // The clone must keep the unset length and angle as null rather than failing or
            // filling them.
            var copy = (StartPointLengthAngleLineComponent)line.DeepClone();

            Assert.Null(copy.Length);
            Assert.Null(copy.Angle);
            Assert.Empty(line.GeneratePreStatements());
            Assert.Empty(line.GeneratePostStatements());
        }

        [Fact]
        public void TheDeepestChildIsFoundPastTextAndCommentNodes()
        {
            XmlDocument document = new XmlDocument();
            // Line sits behind a newline text node and a comment, and holds text of its own; the
            // lookup must skip these non-element nodes to return Line.
            document.LoadXml("<Component>\n<!-- note --><Line LineComponentType=\"StartPointEndPoint\">text</Line></Component>");

            Assert.Equal("Line", CoreRoutines.GetDeepestChild(document.DocumentElement).Name);
        }

        [Fact]
        public void APropertyBindingWithoutATargetProperty_IsNotValid()
        {
            string sMessage = "";
            // Only the target element is set and the target property keeps its default, which
            // IsElementValid is expected to reject.
            var binding = new PropertyBindingValue { TargetElement = "[CURRENT]" };

            Assert.False(binding.IsElementValid(ref sMessage));
        }
    }
}
