/*
 * Tests how error XML becomes a list of errors that can be filtered by level, and checks that a
 * result dictionary keyed by Guid comes through its binary serialization intact.
 */
using System;
using System.Linq;
using Xunit;
using ZALDETIA.UpdatePKBusinessLogic;
using PKConversionErrorLevels = WeltaRia.PKConversionErrorLevels;

namespace Suite.Tests
{
    public class UpdatePKBusinessLogicTests
    {
        /// <summary>
        /// Level 1 maps to Warning and level 0 to Error, in document order. The second entry's
        /// message joins its Value attribute and its inner text with a newline.
        /// </summary>
        const string Xml = "<Errors><E ErrorLevel=\"1\" Value=\"width changed\"/><E ErrorLevel=\"0\" Value=\"no glass\">retry</E></Errors>";

        [Fact]
        public void ConfiguratorErrorXmlBecomesErrorsFilteredByLevel()
        {
            var all = UpdatePKBusinessLogic.GetResultErrors(Xml);
            Assert.Equal(new[] { PKConversionErrorLevels.Warning, PKConversionErrorLevels.Error }, all.Select(e => e.ErrorLevel).ToArray());
            Assert.Equal("no glass\nretry", all[1].Message);
            var errors = UpdatePKBusinessLogic.GetResultErrors(Xml, PKConversionErrorLevels.Error);
            Assert.Equal("no glass\nretry", Assert.Single(errors).Message);
            // Input of only whitespace yields an empty list, not a parse failure.
            Assert.Empty(UpdatePKBusinessLogic.GetResultErrors("  "));
        }

        [Fact]
        public void ResultsOfAQuoteSurviveTheBinaryTripToTheClient()
        {
            var id = Guid.NewGuid();
            var result = new UpdatePKResult();
            result.Errors.AddRange(UpdatePKBusinessLogic.GetResultErrors(Xml));
            var sent = new UpdatePKResultDictionary { { id, result } };
            var got = new UpdatePKResultDictionary();
            // The filled dictionary is serialized and loaded into a fresh, empty one, so the
            // asserts read only what passed through the bytes.
            got.LoadBinarySerialization(sent.GetBinarySerialization());
            Assert.Equal(new[] { "width changed", "no glass\nretry" }, got[id].Errors.Select(e => e.Message).ToArray());
            Assert.Equal(PKConversionErrorLevels.Error, got[id].Errors[1].ErrorLevel);
        }
    }
}
