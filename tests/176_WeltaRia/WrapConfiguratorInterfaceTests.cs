/*
 * Checks that WrapConfiguratorInterface.GetBrands serializes the brand list to text, passes it to
 * the configurator's GetBrandsSerialized, and rebuilds new Brand objects from the text that comes
 * back. The mock records what it receives and swaps Oak for Elm, so an Elm name proves the result
 * was parsed from the returned text.
 */
using Moq;
using WeltaRia;
using Xunit;
using ZALDETIA.CommonLibrary.Brands;

namespace Suite.Tests
{
    public class WrapConfiguratorInterfaceTests
    {
        [Fact]
        public void BrandsCrossToTheSerializedConfiguratorAsTextAndComeBack()
        {
            var configurator = new Mock<IConfigurator>();
            string sent = null;
            configurator.Setup(c => c.GetBrandsSerialized(It.IsAny<string>(), true))
                .Returns((string s, bool allow) => { sent = s; return s.Replace("Oak", "Elm"); });

            var brands = new BrandList { new Brand { BrandID = 7, DisplayName = "Oak" } };
            BrandList result = new WrapConfiguratorInterface(configurator.Object).GetBrands(brands, true);

            Assert.Contains("Oak", sent);
            Assert.Equal(7, result.Find(7).BrandID);
            Assert.Equal("Elm", result.Find(7).DisplayName);
            Assert.NotSame(brands[0], result[0]);
        }
    }
}
