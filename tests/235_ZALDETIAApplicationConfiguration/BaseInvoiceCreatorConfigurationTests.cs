using Xunit;
using ZALDETIA.ApplicationConfiguration;

namespace Suite.Tests
{
    public class BaseInvoiceCreatorConfigurationTests
    {
        // A configuration with a comment and text among its elements still yields the units to convert, in order.
        [Fact]
        public void UnitsAreReadFromAConfigurationWithACommentAndText()
        {
            var config = new BaseInvoiceCreatorConfiguration(
                "<InvoiceCreator><!-- units shown converted --><ConvertMeasurement value=\"inch\"/>Units<ConvertMeasurement value=\" mm \"/></InvoiceCreator>");

            Assert.Equal(new[] { "inch", "mm" }, config.ConvertMeasurementList);
        }
    }
}
