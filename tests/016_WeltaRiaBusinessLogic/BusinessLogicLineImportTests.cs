using System;
using WeltaRia;
using WeltaRia.BusinessLogic;
using Xunit;

namespace Suite.Tests
{
    public class BusinessLogicLineImportTests
    {
        [Fact]
        public void ImportConditionsMatchByTheirMatchType()
        {
            Assert.True(BusinessLogicLineImport.StringMatches("Casement", "cas", FENMEROImportMatchTypes.StartsWith));
            Assert.False(BusinessLogicLineImport.StringMatches("Casement", "cas", FENMEROImportMatchTypes.EndsWith));
            Assert.True(BusinessLogicLineImport.StringMatches(null, "x", FENMEROImportMatchTypes.Any));
            Assert.True(BusinessLogicLineImport.StringMatches("20", "", FENMEROImportMatchTypes.Range, "10", "20"));
            Assert.False(BusinessLogicLineImport.StringMatches("5", "", FENMEROImportMatchTypes.GreaterThan, "5", ""));
            Assert.Throws<ArgumentException>(() => BusinessLogicLineImport.StringMatches("5", "5", FENMEROImportMatchTypes.LessThan));
        }
    }
}
