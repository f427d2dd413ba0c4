/*
 * Checks that two mulled windows, drawn by a stub library that turns each window into its outline
 * rectangle, come out in the report's picture with the right shape. AddUnit builds a window set
 * and a window with the same width and height dimensions and start. The test adds two units and a
 * vertical mull in the gap between them and converts the group's prime containers to a stream. It
 * hands that stream to the invoice drawing, finds the bounding box of the dark pixels, then
 * samples inside it in the group's own units.
 */
using System;
using System.Drawing;
using DorroTo.RenderControl.Primes;
using Moq;
using Rectangle = System.Drawing.Rectangle;
using WeltaRia;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    public class LineDrawingTests
    {
        // Stands for the product knowledge's drawing logic: a window is drawn as its outline.
        private class OutlineLibrary : VSALibrary
        {
            /// <summary>
            /// Clearing first makes a second draw replace the outline instead of adding another
            /// rectangle to it.
            /// </summary>
            public override void DrawWindow(AWindow window)
            {
                window.oPC.ClearPrimes();
                window.oPC.AddPrime(new DrawRectangle(window.StartX, window.StartY, window.Width, window.Height, Color.White, 0, 0f));
            }
        }

        /// <summary>
        /// startX places the unit across the group; the set and its window get the same size and
        /// start, so both cover one area.
        /// </summary>
        private static void AddUnit(WindowGroup group, float startX, float width, float height)
        {
            Windowset ws = new Windowset(group.DataAccess);
            Window w = new Window { SubUnitType = SubUnitTypes.NotSpecified, ID = Guid.NewGuid() };
            // The inner array is built anew on each outer pass, so the set and the window get
            // separate Dimension objects.
            foreach (DimensionList dimensions in new[] { ws.Dimensions, w.Dimensions })
                foreach (Dimension d in new[] { new Dimension("Width", MeasurementTypes.Width, QuestionTypes.FreeNumeric), new Dimension("Height", MeasurementTypes.Height, QuestionTypes.FreeNumeric) })
                {
                    // The width dimension takes width, the height dimension takes height.
                    d.Value = d.MeasurementKind == MeasurementTypes.Width ? width : height;
                    dimensions.Add(d);
                }
            ws.StartX = w.StartX = startX;
            // Both hold the group's library object, which is the OutlineLibrary stub.
            ws.LibraryObject = w.LibraryObject = group.LibraryObject;
            group.WindowSets.Add(ws);
            ws.Windows.Add(w);
        }

        [Fact]
        public void TheLinesDrawingOfTwoMulledWindowsIsRenderedIntoTheReportsPicture()
        {
            Mock<IAppDataAccess> da = new Mock<IAppDataAccess>();
            da.Setup(d => d.GetGrilleEngine()).Returns(new clsGrilleEngine());
            WindowGroup group = new WindowGroup(da.Object, null) { LibraryObject = new OutlineLibrary(), ParadigmPlusAppConfig = new ParadigmPlusAppConfig((string)null) };
            // The first unit spans 0 to 36 and the second 40 to 70, leaving 36 to 40 for the mull;
            // the whole group is 70 by 48.
            AddUnit(group, 0, 36, 48);
            AddUnit(group, 40, 30, 48);
            group.UpdateGrilleEngine();
            // Starting at 36 with width 4, the mull exactly fills the gap between the two units.
            group.mulls.Add(new Mull(MullOrientations.Vertical) { StartX = 36, Width = 4, Height = 48 });
            group.mullWindowGroups = new MullWindowGroupList { new MullWindowGroups { CommonDLL = new VSACommon(), WrappingDLL = new VSAWrapping() } };

            // The line keeps the group's drawing as the configurator stores it; the report draws its picture from that.
            IDisposable cache = null;
            BaseInvoiceCreator.InvoiceDrawing picture = new BaseInvoiceCreator.InvoiceDrawing(new PrimeConverter().ConvertPrimeToStream(group.GetPrimeContainers()),
                "1", "", true, true, false, true, 280, 200, ref cache);

            Bitmap bitmap = (Bitmap)picture.DrawingAsImage;
            Rectangle drawn = Rectangle.Empty;
            // Every pixel with brightness under 0.5 is joined into the box, so drawn ends as the
            // smallest rectangle holding all dark pixels.
            for (int y = 0; y < bitmap.Height; y++)
                for (int x = 0; x < bitmap.Width; x++)
                    if (bitmap.GetPixel(x, y).GetBrightness() < 0.5f)
                        drawn = drawn.IsEmpty ? new Rectangle(x, y, 1, 1) : Rectangle.Union(drawn, new Rectangle(x, y, 1, 1));
            // Maps group units (0 to 70 across, 0 to 48 down) onto that box; e.g. ux 38 on a box
            // 141 pixels wide gives an offset of (int)(38 / 70 * 140) = 76.
            Func<float, float, float> brightnessAt = (ux, uy) => bitmap.GetPixel(drawn.X + (int)(ux / 70 * (drawn.Width - 1)), drawn.Y + (int)(uy / 48 * (drawn.Height - 1))).GetBrightness();

            // A white top-left corner shows the drawing does not reach the picture's edge there.
            Assert.Equal(Color.White.ToArgb(), bitmap.GetPixel(0, 0).ToArgb());
            // The box must keep the group's 70 to 48 proportion (about 1.46), compared to one
            // decimal place.
            Assert.Equal(70f / 48f, (float)drawn.Width / drawn.Height, 1);
            // The windows' outer sides and the mull's ends between them are drawn; inside the windows and the mull is background.
            Assert.True(brightnessAt(0, 24) < 0.5f && brightnessAt(70, 24) < 0.5f && brightnessAt(38, 0) < 0.5f && brightnessAt(38, 48) < 0.5f);
            // Points 18 and 55 are the middles of the two windows and 38 the middle of the mull.
            Assert.True(brightnessAt(18, 24) > 0.5f && brightnessAt(55, 24) > 0.5f && brightnessAt(38, 24) > 0.5f);
        }
    }
}
