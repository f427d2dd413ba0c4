/*
 * Checks ExactMatchesCompare across product versions. A saved result and a PK 1 result answer the
 * same two questions differently, one answer per version V1 and V2. The compare must fail and
 * report the unmapped saved answer for each version, not only the last.
 */
using System.Collections.Generic;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.PKTesting;

namespace Suite.Tests
{
    public class ProductSearchCompareTests
    {
        // The product search compare of a test run reports the mismatches of every product version, not only the last.
        [Fact]
        public void ExactMatchesCompareReportsMismatchesOfEveryVersion()
        {
            var saved = new NomenclaturePKTestResultData
            {
                Questions = new List<string> { "Color", "Grid" },
                NomenclatureAnswers = new List<string> { "White", "Colonial" },
                NomenclatureAnswerVersion = new List<string> { "V1", "V2" }
            };
            var pk1 = new NomenclaturePKTestResultData
            {
                Questions = new List<string> { "Color", "Grid" },
                NomenclatureAnswers = new List<string> { "Tan", "Prairie" },
                NomenclatureAnswerVersion = new List<string> { "V1", "V2" }
            };

            string errors;
            // The two labels are the names the messages use, as the expected "PK 1's V1" text
            // shows.
            bool matches = ProductSearchResultsControl.ExactMatchesCompare(saved, pk1, "Saved", "PK 1", out errors);

            Assert.False(matches);
            Assert.Contains("'White' was not mapped in PK 1's V1.", errors);
            Assert.Contains("'Colonial' was not mapped in PK 1's V2.", errors);
        }
    }
}
