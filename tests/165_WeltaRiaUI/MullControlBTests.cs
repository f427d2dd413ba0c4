/*
 * Paints a mull's property control on a real form and checks that drawing after a mull is
 * displayed raises no exception. The window group runs on mocked data access, with an empty
 * library object and a default configuration. The control is initialized with the group before
 * DisplayMull is called.
 */
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DorroTo.PropControl;
using Moq;
using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.UI;
using Xunit;
using ZALDETIA.CommonLibrary;
using Rectangle = System.Drawing.Rectangle;

namespace Suite.Tests
{
    public class MullControlBTests
    {
        // A mull's property list with alternate values off (the configuration's default): its first paint shows the mull's
        // questions with their own values.
        [Fact]
        public void AMullsPropertyListPaintsWithAlternateValuesOff()
        {
            // DefaultValue.Mock makes members with no setup return a mock where the return type
            // allows it, instead of null.
            var da = new Mock<IAppDataAccess> { DefaultValue = DefaultValue.Mock };
            da.Setup(d => d.GetGrilleEngine()).Returns(new Mock<AGrilleEngine>().Object);
            var config = new ParadigmPlusAppConfig((string)null);
            var group = new WindowGroup(da.Object, null) { LibraryObject = new VSALibrary(), ParadigmPlusAppConfig = config };
            var mull = new Mull(MullOrientations.Vertical) { Value = 1 };
            var display = new NumericDisplayParameters(ManufacturerMeasurementTypes.ImperialInches, ManufacturerMeasurementTypes.ImperialInches, CommonFunctions.GetTolerance(MeasurementTypesFractionTolerance.Sixteen));

            using (var form = new Form())
            using (var control = new MullControlB { Dock = DockStyle.Fill })
            using (var bitmap = new Bitmap(300, 200))
            {
                form.Controls.Add(control);
                control.Initialize(group, display, config);
                control.DisplayMull(mull);
                // Single fails if the control holds no property list or more than one.
                PropControl list = control.Controls.OfType<PropControl>().Single();
                Assert.NotEmpty(list.Categories);

                // No assertion follows: the test passes if drawing into the 300 by 200 bitmap
                // completes without an exception.
                list.DrawToBitmap(bitmap, new Rectangle(0, 0, 300, 200));
            }
        }
    }
}
