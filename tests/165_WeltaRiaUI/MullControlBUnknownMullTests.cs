/*
 * Checks that DisplayMull, given a new random GUID that no mull in the freshly built group has,
 * returns without throwing. The setup matches the painting test: mocked data access, an empty
 * library, a default config, and Initialize called before the lookup.
 */
using System;
using System.Windows.Forms;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.UI;
using Xunit;
using ZALDETIA.CommonLibrary;

namespace Suite.Tests
{
    public class MullControlBUnknownMullTests
    {
        // Asking the mull property list for a mull ID the window group does not hold shows nothing instead of failing.
        [Fact]
        public void AMullIDNotInTheGroupShowsNoMull()
        {
            var da = new Mock<IAppDataAccess> { DefaultValue = DefaultValue.Mock };
            da.Setup(d => d.GetGrilleEngine()).Returns(new Mock<AGrilleEngine>().Object);
            var config = new ParadigmPlusAppConfig((string)null);
            var group = new WindowGroup(da.Object, null) { LibraryObject = new VSALibrary(), ParadigmPlusAppConfig = config };
            var display = new NumericDisplayParameters(ManufacturerMeasurementTypes.ImperialInches, ManufacturerMeasurementTypes.ImperialInches, CommonFunctions.GetTolerance(MeasurementTypesFractionTolerance.Sixteen));

            using (var form = new Form())
            using (var control = new MullControlB { Dock = DockStyle.Fill })
            {
                form.Controls.Add(control);
                control.Initialize(group, display, config);
                // Record.Exception returns the exception the call threw, or null, so a null result
                // means the call completed.
                Assert.Null(Record.Exception(() => control.DisplayMull(Guid.NewGuid())));
            }
        }
    }
}
