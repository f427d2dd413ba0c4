using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using DorroTo.RenderControl;
using DorroTo.RenderControl.DrawDXF;
using DorroTo.RenderControl.Primes;
using Xunit;

namespace Suite.Tests
{
    public class RenderControlTests
    {
        private static ArrayList Drawing(params object[] primes)
        {
            LayerContainer layer = new LayerContainer { sLayerName = "Frame" };
            foreach (object prime in primes)
                layer.AddPrime(prime);
            PrimeContainer container = new PrimeContainer();
            container.AddLayer(layer);
            return new ArrayList { container };
        }

        [Fact]
        public void ControlDrawsItsPrimesIntoABitmap()
        {
            using (RenderControl control = new RenderControl { Size = new Size(100, 100) })
            using (Bitmap bitmap = new Bitmap(100, 100))
            {
                control.PrimeContainers = Drawing(new DrawLine(0, 0, 10, 10, 1, Color.Red, 5));
                control.DrawToBitmap(bitmap, new Rectangle(0, 0, 100, 100));

                Assert.Equal(Color.Red.ToArgb(), bitmap.GetPixel(50, 50).ToArgb());
                Assert.NotEqual(Color.Red.ToArgb(), bitmap.GetPixel(10, 10).ToArgb());
            }
        }

        [Fact]
        public void DxfWrittenAndReadBackKeepsLayersLinesAndArcs()
        {
            RenderDXF writer = new RenderDXF(Drawing(new DrawLine(1, 2, 5, 6, 0, Color.Red, 1),
                new DrawArc(3, 3, 2, 0f, 90f, 0, Color.Red, 1))) { SaveLayerInfo = true };
            string dxf = writer.DrawPrimesDXF();

            ArrayList read = new RenderDXF().RenderDXFDrawing(dxf);

            LayerContainer layer = (LayerContainer)((PrimeContainer)read[0]).oLayers[0];
            Assert.Equal("Frame", layer.sLayerName);
            DrawLine line = Assert.IsType<DrawLine>(layer.oPrimes[0]);
            Assert.Equal(new[] { 1f, 2f, 5f, 6f }, new[] { line.X1, line.Y1, line.X2, line.Y2 });
            DrawArc arc = Assert.IsType<DrawArc>(layer.oPrimes[1]);
            Assert.Equal(2f, arc.Radius, 3);
            Assert.Equal(90f, arc.EndAngleRaw - arc.StartAngleRaw, 3);
        }

        [Fact]
        public void BinarySerializationRestoresTheDrawing()
        {
            DrawLine original = new DrawLine(1, 2, 5, 6, 2, Color.Blue, 1);
            original.AddCustomDrawingInformation("Part", "Sash");
            PrimeContainer copy = new PrimeContainer();

            copy.LoadBinarySerialization(((PrimeContainer)Drawing(original)[0]).GetBinarySerialization());

            LayerContainer layer = (LayerContainer)copy.oLayers[0];
            DrawLine line = (DrawLine)layer.oPrimes[0];
            Assert.Equal("Frame", layer.sLayerName);
            Assert.Equal(new[] { 1f, 2f, 5f, 6f }, new[] { line.X1, line.Y1, line.X2, line.Y2 });
            Assert.Equal(Color.Blue.ToArgb(), line.LineColor.ToArgb());
            Assert.Equal(original.ID, line.ID);
            Assert.Equal("Sash", line.GetCustomDrawingInformationValue("Part"));
        }

        [Fact]
        public void LineAndArcCrossWhereBothRun()
        {
            DrawArc arc = new DrawArc(0, 0, 5, 0f, 90f, 0, Color.Black, 1);
            PointF p1 = PointF.Empty, p2 = PointF.Empty;
            float angle = 0;

            IntersectPoint hit = PrimeHelper.DoTheyIntersect(new DrawLine(-10, 3, 10, 3), arc, ref p1, ref p2, ref angle);

            Assert.Equal(IntersectPoint.OnTwo, hit);
            Assert.Equal(4f, p2.X, 3);
            Assert.Equal(36.87f, angle, 1);
            Assert.Equal(IntersectPoint.None, PrimeHelper.DoTheyIntersect(new DrawLine(-10, -3, 10, -3), arc, ref p1, ref p2, ref angle));
        }

        [Fact]
        public void EnclosingPrimesReturnWhenTheFirstRayHitsNothing()
        {
            LayerContainer layer = new LayerContainer();
            layer.AddPrime(new DrawLine(0, 0, 10, 0));
            layer.AddPrime(new DrawLine(0, 0, 0, 10));
            ArrayList found = null;

            // Nothing lies between (5,5) and the right edge of the limits.
            Assert.True(System.Threading.Tasks.Task.Run(() => found = PrimeHelper.GetEnclosingPrimes(5, 5, layer, false)).Wait(5000));
            Assert.Empty(found);
        }

        [Fact]
        public void DxfNumbersAreWrittenWithAPointUnderACommaCulture()
        {
            CultureInfo previous = Thread.CurrentThread.CurrentCulture;
            try
            {
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
                string dxf = new RenderDXF(Drawing(new DrawLine(1.5f, 2, 5, 6.25f, 0, Color.Red, 1))).DrawPrimesDXF();

                Assert.Contains("\n1.5\n", dxf);
                Assert.Contains("\n6.25\n", dxf);
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = previous;
            }
        }

        [Fact]
        public void DxfExportAsPolylinesSkipsAnEmptyLayer()
        {
            ArrayList drawing = Drawing(new DrawLine(1, 2, 5, 6, 0, Color.Red, 1));
            ((PrimeContainer)drawing[0]).AddLayer(new LayerContainer { sLayerName = "Glass", bSaveAsPoly = true });

            string dxf = new RenderDXF(drawing) { ExportPolylineAsLineArcs = false }.DrawPrimesDXF();

            LayerContainer layer = (LayerContainer)((PrimeContainer)new RenderDXF().RenderDXFDrawing(dxf)[0]).oLayers[0];
            DrawLine line = Assert.IsType<DrawLine>(layer.oPrimes[0]);
            Assert.Equal(new[] { 1f, 2f, 5f, 6f }, new[] { line.X1, line.Y1, line.X2, line.Y2 });
        }

        [Fact]
        public void AnImageSerializedWithTheFormatterKeepsItsPlaceSizeAndDrawOrder()
        {
            DrawImage original = new DrawImage("sash.png", 3f, 4f) { X1 = 10, Y1 = 20, DrawOrder = 2 };
            BinaryFormatter formatter = new BinaryFormatter();
            using (MemoryStream stream = new MemoryStream())
            {
                formatter.Serialize(stream, original);
                stream.Position = 0;
                DrawImage copy = (DrawImage)formatter.Deserialize(stream);

                Assert.Equal(new RectangleF(10, 20, 4, 3), copy.GetThisPrimeRect());
                Assert.Equal(2, copy.DrawOrder);
            }
        }
    }
}
