/*
 * Creates a conformance rule from a module name and a class name, the class matched ignoring case.
 * Running it with an empty parameter list throws InvalidRuleParameterException naming
 * MinVerticalResolution. An unknown class name gives null instead of a rule.
 */
using PKConformanceRulesLibrary;
using WeltaRia;
using Xunit;
using ZALDETIA.CommonLibrary.PKConformanceRules;

namespace Suite.Tests
{
    public class PKConformanceRulesTests
    {
        [Fact]
        public void ARuleCreatedByItsStoredNamesRefusesMissingParametersBeforeAnyDatabaseCall()
        {
            // The names as a rule's record stores them; the class name matches ignoring case.
            ARunPKConformanceRule rule = PKConformanceRulesStatic.CreateRunConformanceRule("Configurator", "pkconformancerulesLibrary.generalimagesmeetspecifications");
            Assert.IsType<GeneralImagesMeetSpecifications>(rule);

            rule.ConformanceRule = new PKConformanceRule { Parameters = new PKConformanceRuleParameterList() };
            rule.Environment = new PKEnvironment("Server=127.0.0.1;Database=none", System.IO.Path.GetTempPath());
            var error = Assert.Throws<InvalidRuleParameterException>(() => rule.Conforms(out string message, out int failed));
            Assert.Contains("MinVerticalResolution", error.Message);

            // The same module with a class name that matches no rule yields null rather than an
            // exception.
            Assert.Null(PKConformanceRulesStatic.CreateRunConformanceRule("Configurator", "PKConformanceRulesLibrary.NoSuchRule"));
        }
    }
}
