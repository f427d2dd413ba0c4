/*
 * Checks that ParseXMLForLine flattens an exported line's XML into a flat list of attributes for
 * one window set. The list takes the window set's dimensions, the window's grille application ID
 * and questions, its subunits' questions and dimensions, and the wrapping questions, each stamped
 * with the window set ID. A line with no windowset element is refused.
 */
using System;
using System.Xml.Linq;
using WeltaRia.BusinessLogic;
using Xunit;

namespace Suite.Tests
{
    public class XMLLineParserTests
    {
        [Fact]
        public void ExportedLineBecomesAttributesOfItsWindowSet()
        {
            var line = XElement.Parse(
                "<line><windowset><windowsetid>42</windowsetid><dimensions>" +
                "<dimension><dimensionbackendname>Width</dimensionbackendname><value>36</value></dimension></dimensions></windowset>" +
                "<window><grilleappid>7</grilleappid><questions>" +
                "<question><questionbackendname>Color</questionbackendname><answerbackendname>White</answerbackendname><value>x</value></question>" +
                "<question><questionbackendname>Empty</questionbackendname></question></questions></window>" +
                "<wrapping><questions><question><questionbackendname>Wrap</questionbackendname><value>Yes</value></question></questions></wrapping></line>");

            // The element passed in is the line element itself.
            var item = XMLLineParser.ParseXMLForLine(line);

            Assert.Equal(42, item.WindowsetID);
            // Window-set dimensions come first, then the grille ID with no name, then the
            // questions, then the wrapping questions. A question takes its answer backend name
            // ("White"), not its value element ("x"), and the question with neither answer nor
            // value adds no attribute.
            Assert.Equal(new[] { "Width=36", "=7", "Color=White", "Wrap=Yes" },
                item.Attributes.ConvertAll(a => a.Name + "=" + a.Value).ToArray());
            // The wrapping question is marked by its type, not by its position or name.
            Assert.Equal(AttributeTypes.WrappingQuestion, item.Attributes[3].Type);
            // The window set's ID 42 is stamped on every attribute, including those from window
            // and wrapping elements.
            Assert.All(item.Attributes, a => Assert.Equal(42, a.WindowsetId));
        }

        [Fact]
        public void LineWithoutWindowSetIsRefused()
        {
            // Assert.Throws requires exactly Exception, not a subclass.
            Assert.Throws<Exception>(() => XMLLineParser.ParseXMLForLine(XElement.Parse("<line><window/></line>")));
        }

        [Fact]
        public void SubunitQuestionsAndDimensionsAreKept()
        {
            var line = XElement.Parse(
                "<line><windowset><windowsetid>42</windowsetid></windowset><window><subunits><subunit><subunittype>Casement</subunittype>" +
                "<questions><question><questionbackendname>Hinge</questionbackendname><answerbackendname>Left</answerbackendname></question></questions>" +
                "<dimensions><dimension><dimensionbackendname>Width</dimensionbackendname><value>20</value></dimension></dimensions>" +
                "</subunit></subunits></window></line>");

            var item = XMLLineParser.ParseXMLForLine(line);

            // Attributes without a name are filtered out, leaving the subunit question followed by
            // the subunit dimension.
            Assert.Equal(new[] { "Hinge=Left", "Width=20" },
                item.Attributes.FindAll(a => a.Name != null).ConvertAll(a => a.Name + "=" + a.Value).ToArray());
        }
    }
}
