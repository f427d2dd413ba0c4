/*
 * Loads a BaseQuoteHeaderConfiguration from inline XML that mixes comments with field elements. It
 * checks that only the named fields become keys and that shipping lengths are kept just where an
 * entry gives one.
 */
using System.Collections.Generic;
using System.Linq;
using Xunit;
using ZALDETIA.ApplicationConfiguration;

namespace Suite.Tests
{
    public class BaseQuoteHeaderConfigurationTests
    {
        // A header configuration with comments among its fields loads its fields; a shipping entry without a
        // maximum length sets none.
        [Fact]
        public void AHeaderWithCommentsLoadsItsFieldsAndOnlyTheShippingLengthsItGives()
        {
            var config = new BaseQuoteHeaderConfiguration(
                "<QuoteHeader><!-- shown on every quote --><PONumber><Name>PO #</Name><Visible>true</Visible></PONumber>" +
                "<!-- sales --><BusinessSegment><Name>Segment</Name><Visible>false</Visible></BusinessSegment>" +
                "<ShippingTabConfiguration><Entry><Field>Address1</Field><MaxLength>30</MaxLength></Entry>" +
                "<Entry><Field>City</Field></Entry></ShippingTabConfiguration></QuoteHeader>");

            // Keys are sorted before comparing because the dictionary's order is not relied on;
            // the comments add no keys.
            Assert.Equal(new[] { "BusinessSegment", "PONumber" }, config.ConfigValues.Keys.OrderBy(k => k));
            // The City entry has no MaxLength, so Address1 with 30 is the only pair.
            Assert.Equal(new[] { new KeyValuePair<string, int>("Address1", 30) }, config.ShippingFieldLength);
        }
    }
}
