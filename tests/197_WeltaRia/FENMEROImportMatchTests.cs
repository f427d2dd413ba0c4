/*
 * Loads a serialized colour match whose Inputs and Outputs each start with an XML comment, and
 * checks the parsed counts and the first values.
 */
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class FENMEROImportMatchTests
    {
        // A match whose inputs and outputs carry a comment loads one input and one output, the comments skipped.
        [Fact]
        public void CommentsBesideInputsAndOutputsAreSkipped()
        {
            var match = new FENMEROImportMatch();
            // The comment nodes come first inside Inputs and Outputs, so the parser must count
            // only the Input and Output elements.
            match.LoadSerialization(
                "<Match Name='Colour'>" +
                "<Inputs><!-- exterior --><Input><Name MatchType='0'>COLOR</Name><Value MatchType='0'>WHITE</Value></Input></Inputs>" +
                "<Outputs><!-- exterior --><Output ApplyType='0' OutputHandling='0' ID='1' ParentID='' QuestionClass='' SectionType=''>" +
                "<Name>ExteriorColor</Name><Value>White</Value></Output></Outputs>" +
                "</Match>");

            Assert.Single(match.Inputs);
            Assert.Equal("COLOR", match.Inputs[0].Name.Value);
            Assert.Single(match.Outputs);
            // The ID is read from the Output element's attribute and kept as the string "1".
            Assert.Equal("1", match.Outputs[0].ID);
        }
    }
}
