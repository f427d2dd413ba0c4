/*
 * Checks how the line import matches input values. StringMatches tests one value against a
 * condition by its match type and optional bounds. GenerateImportScriptFromInput reads its mapping
 * from a mocked data access and turns a line's name-value pairs into question groups.
 */
using System;
using System.Linq;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using Xunit;

namespace Suite.Tests
{
    public class BusinessLogicLineImportTests
    {
        [Fact]
        public void ImportConditionsMatchByTheirMatchType()
        {
            // "cas" matches "Casement" as a prefix despite the capital C, and the same pair fails
            // as a suffix.
            Assert.True(BusinessLogicLineImport.StringMatches("Casement", "cas", FENMEROImportMatchTypes.StartsWith));
            Assert.False(BusinessLogicLineImport.StringMatches("Casement", "cas", FENMEROImportMatchTypes.EndsWith));
            // Any matches even a null value.
            Assert.True(BusinessLogicLineImport.StringMatches(null, "x", FENMEROImportMatchTypes.Any));
            // The Range upper bound is inclusive: 20 lies within 10 to 20.
            Assert.True(BusinessLogicLineImport.StringMatches("20", "", FENMEROImportMatchTypes.Range, "10", "20"));
            // GreaterThan is strict: 5 is not above 5.
            Assert.False(BusinessLogicLineImport.StringMatches("5", "", FENMEROImportMatchTypes.GreaterThan, "5", ""));
            // LessThan called without its bound arguments throws ArgumentException instead of
            // returning false.
            Assert.Throws<ArgumentException>(() => BusinessLogicLineImport.StringMatches("5", "5", FENMEROImportMatchTypes.LessThan));
        }

        [Fact]
        public void MatchesThatNameEachOtherAsFallbackAreEachImportedOnce()
        {
            var condition = new FENMEROImportCondition { Name = "Color" };
            // The first pass adds Main with Backup as its fallback, and the second adds Backup
            // with Main as its fallback, so the fallbacks form a cycle.
            foreach (var names in new[] { new[] { "Main", "Backup" }, new[] { "Backup", "Main" } })
            {
                var match = new FENMEROImportMatch { Name = names[0], UseFallBackOnOutputFailure = names[1] };
                var output = new FENMEROImportOutput { OutputHandling = FENMEROImportSpecialOutputValues.SetQuestion };
                output.Name.Name = names[0] + "Color";
                output.Value.Value = "White";
                match.Outputs.Add(output);
                condition.Matches.Add(match);
            }
            var map = new FENMEROImportMapping();
            map.Conditions.Add(condition);
            var da = new Mock<IAppDataAccess>();
            // The mapping is handed over as its serialization, so the import reads it back the way
            // it would from storage.
            da.Setup(d => d.GetImportMapping()).Returns(map.GetSerialization());
            var line = new FENMEROLineData();
            line.NameValues.Add("Color", "White");

            var script = new BusinessLogicLineImport().GenerateImportScriptFromInput(line, da.Object, new FENMEROUnitImportLog(false));

            // The cycle does not repeat or loop: each match gives one group, in the order the
            // condition holds them.
            Assert.Equal(new[] { "Main", "Backup" }, script.QuestionGroups.Select(g => g.Name).ToArray());
        }
    }
}
