/*
 * Paints line components through ComponentRenderControl's own paint handler into a bitmap, then
 * counts pixels by colour to see what was drawn. A subclass exposes the protected OnPaint, so no
 * message loop is involved. Pixels compares full ARGB values, so only exact pen colours are
 * counted. One test checks the default and selected pens, and the other checks how AutoFocus
 * scales a drawing that is taller than it is wide.
 */
using System.Drawing;
using WeltaRia.PKLibrary;
using ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl;
using Xunit;

namespace Suite.Tests
{
    public class ComponentRenderControlTests
    {
        // Paints the control as a window paints it (its Paint handler).
        private class PaintedRenderControl : ComponentRenderControl
        {
            /// <summary>
            /// Draws the control's client rectangle onto the bitmap with the same PaintEventArgs a
            /// window would pass. The bitmap may be larger than the control.
            /// </summary>
            public void PaintTo(Bitmap bitmap)
            {
                using (Graphics graphics = Graphics.FromImage(bitmap))
                    OnPaint(new System.Windows.Forms.PaintEventArgs(graphics, ClientRectangle));
            }
        }

        private static int Pixels(Bitmap bitmap, Color color)
        {
            int count = 0;
            for (int x = 0; x < bitmap.Width; x++)
                for (int y = 0; y < bitmap.Height; y++)
                    if (bitmap.GetPixel(x, y).ToArgb() == color.ToArgb())
                        count++;
            return count;
        }

        [Fact]
        public void TheRenderControlDrawsAModelsComponentsAndMarksTheSelectedOne()
        {
            // Two connected components, as a compiled TELDATOR model gives them: the jamb starts where the sill ends.
            LineComponent sill = new LineComponent(new PointD(0, 0), new PointD(10, 0)) { ID = "Sill" };
            LineComponent jamb = new LineComponent(sill.EndPoint, new PointD(10, 10)) { ID = "Jamb" };

            using (PaintedRenderControl control = new PaintedRenderControl { Size = new Size(120, 120), BackColor = Color.Black, ShowGuide = false, AutoFocus = true })
            using (Bitmap bitmap = new Bitmap(120, 120))
            {
                control.DefaultPen = new Pen(Color.Lime, 1f);
                control.SelectedComponentPen = new Pen(Color.Red, 1f);
                control.SourceComponents.Add(sill);
                control.SourceComponents.Add(jamb);
                // Selection goes by component ID, so the jamb should be drawn with
                // SelectedComponentPen and the sill with DefaultPen.
                control.SelectedComponentIDs.Add("Jamb");

                control.PaintTo(bitmap);

                // More than 20 pixels of each colour shows that both lines were drawn, the
                // selected one in its own pen.
                Assert.True(Pixels(bitmap, Color.Lime) > 20);
                Assert.True(Pixels(bitmap, Color.Red) > 20);
            }
        }

        [Fact]
        public void AutoFocusFitsADrawingTallerThanWideIntoATallControlByItsHeight()
        {
            // 10 wide and 40 tall, in a control 100 wide and 200 tall: the height limits, so the
            // drawing fills the control's height and no more.
            LineComponent sill = new LineComponent(new PointD(0, 0), new PointD(10, 0)) { ID = "Sill" };
            LineComponent jamb = new LineComponent(sill.EndPoint, new PointD(10, 40)) { ID = "Jamb" };

            using (PaintedRenderControl control = new PaintedRenderControl { Size = new Size(100, 200), BackColor = Color.Black, ShowGuide = false, AutoFocus = true })
            using (Bitmap bitmap = new Bitmap(100, 400))
            {
                control.DefaultPen = new Pen(Color.Lime, 1f);
                control.SourceComponents.Add(sill);
                control.SourceComponents.Add(jamb);

                control.PaintTo(bitmap);

                // lowest ends as the largest y of any lime pixel, which is the bottom edge of the
                // drawing.
                int lowest = 0;
                for (int x = 0; x < bitmap.Width; x++)
                    for (int y = 0; y < bitmap.Height; y++)
                        if (bitmap.GetPixel(x, y).ToArgb() == Color.Lime.ToArgb())
                            lowest = System.Math.Max(lowest, y);
                // Fitting by width would scale by 100 / 10 = 10 and make the drawing 400 tall.
                // Fitting by height scales by 200 / 40 = 5, giving 200 tall and 50 wide, so the
                // lowest pixel should sit near y = 199, with a few pixels allowed either way.
                Assert.InRange(lowest, 190, 202);
            }
        }
    }
}
