using System;
using System.Drawing;
using System.Drawing.Drawing2D;
namespace DorroTo.RenderControl.Primes
{
    public partial class PrimeHelper
    {
        //******************************************
        //* FUNCTION: GetArcWidthHeight
        //******************************************
        public RectangleF GetArcWidthHeight(float CenterX, float CenterY, float Radius, double StartAngle, double ArcAngle)
        {
            /* In order to get the arc to be a "good looking circle",
             * we will need to find the bounding rectangle of the arc. 
             * This is the smallest rectangle that contains all points on
             * the arc.
             * 
             * Givens:  CenterX, CenterY coordinates of center of the arc
             *          Radius radius of the arc
             *          StartAngle angle where arc begins
             *          ArcAngle angle subtended by ARC, i.e. distance along arc from
             *                   beginning to end as an angle.
             * Output:  Rect The rectangle containing all points on the arc.
            */

            // Must have a positive Arc angle, from StartAngle to StartAngle + positive Arc Angle
            if (ArcAngle < 0) { StartAngle += ArcAngle; ArcAngle = -ArcAngle; }
            double EndAngle = StartAngle + ArcAngle;
            // Work with positive start angle from zero to 2Pi and positive endangle up to 2Pi.
            if (StartAngle < 0) StartAngle = 2 * Math.PI + StartAngle;
            if (EndAngle < 0) EndAngle = 2 * Math.PI + EndAngle;
            if (EndAngle > 2 * Math.PI) EndAngle -= 2 * Math.PI;

            double Top;
            double Bottom;
            double Left;
            double Right;
            double d1;
            double d2;
            double d3;

            /* First find the Left most points, or Left X values in the arc.  It will be
             * determined based upon the starting and ending angles.  Of course the 9 point
             * is included if it lies within the start and end points.
             * 
             */
            if (((StartAngle <= Math.PI) && (EndAngle >= Math.PI)) || ((EndAngle < StartAngle) && ((StartAngle <= Math.PI) || (EndAngle >= Math.PI))))
                Left = CenterX - Radius;
            else
            {
                d1 = Math.Abs(Math.PI - StartAngle);
                d2 = Math.Abs(Math.PI - EndAngle);
                if (d1 < d2) d3 = d1; else d3 = d2;
                Left = CenterX - Radius * Math.Cos(d3);
            }

            /* Now find the X coordinate that is on the arc that is furthest to the right.
             * We will always have two points on the arc that share this X value.  Note though, that
             * it might be possible that this is the opposite of the Left point, or we may return to it.
             * As long as the start and end angles are NOT the same, this should be OK
             */
            if (StartAngle > EndAngle) Right = CenterX + Radius;
            else
            {
                if (StartAngle > Math.PI) d1 = 2 * Math.PI - StartAngle;
                else d1 = StartAngle;
                if (EndAngle > Math.PI) d2 = 2 * Math.PI - EndAngle;
                else d2 = EndAngle;
                if (d1 < d2) d3 = d1; else d3 = d2;
                if (d1 == d2) Right = Left;
                else
                    Right = CenterX + Radius * Math.Cos(d3);
            }

            /* Find Y Top, Top is defined as being towards CY - R. 
             */
            if (((StartAngle <= 3 * Math.PI / 2) && (EndAngle > 3 * Math.PI / 2)) || ((EndAngle < StartAngle) && ((StartAngle <= 3 * Math.PI / 2) || (EndAngle > 3 * Math.PI / 2))))
                Top = CenterY - Radius;
            else
            {
                if (StartAngle < Math.PI / 2)
                    d1 = Math.PI / 2 + StartAngle;
                else if (StartAngle > 3 * Math.PI / 2)
                    d1 = StartAngle - 3 * Math.PI / 2;
                else
                    d1 = 2 * Math.PI - (StartAngle - Math.PI / 2);

                if (EndAngle < Math.PI / 2)
                    d2 = Math.PI / 2 + EndAngle;
                else if (EndAngle > 3 * Math.PI / 2)
                    d2 = EndAngle - 3 * Math.PI / 2;
                else
                    d2 = 3 * Math.PI / 2 - EndAngle;

                if (d1 < d2) d3 = d1; else d3 = d2;
                Top = CenterY - Radius * Math.Cos(d3);

            }

            /* Find Bottom.  
             */
            if (((StartAngle <= Math.PI / 2) && (EndAngle >= Math.PI / 2)) || ((StartAngle > EndAngle) && ((StartAngle <= Math.PI / 2) || (EndAngle >= Math.PI / 2))))
                Bottom = CenterY + Radius;
            else
            {
                if (StartAngle <= Math.PI / 2)
                    d1 = Math.PI / 2 - StartAngle;
                else if (StartAngle >= 3 * Math.PI / 2)
                    d1 = 5 * Math.PI / 2 - StartAngle;
                else
                    d1 = StartAngle - Math.PI / 2;

                if (EndAngle <= Math.PI / 2)
                    d2 = Math.PI / 2 - EndAngle;
                else if (EndAngle >= 3 * Math.PI / 2)
                    d2 = 5 * Math.PI / 2 - EndAngle;
                else
                    d2 = EndAngle - Math.PI / 2;

                if (d1 < d2) d3 = d1; else d3 = d2;
                Bottom = CenterY + Radius * Math.Cos(d3);
            }

            return new RectangleF((float)Left, (float)Top, (float)(Right - Left), (float)(Bottom - Top));
        } //EOM: GetArcWidthHeight

        public static float GetAngleInDegrees(PointF pStart, PointF pEnd)
        { return GetAngleInDegrees(pStart.X, pStart.Y, pEnd.X, pEnd.Y); }
        public static float GetAngleInDegrees(float fStartX, float fStartY, float fEndX, float fEndY)
        { return GetAngleInRadiansOrDegrees(fStartX, fStartY, fEndX, fEndY, 0.0001f, true); }
        public static float GetAngleInRadians(PointF pStart, PointF pEnd)
        { return GetAngleInRadians(pStart.X, pStart.Y, pEnd.X, pEnd.Y); }
        public static float GetAngleInRadians(float fStartX, float fStartY, float fEndX, float fEndY)
        { return GetAngleInRadiansOrDegrees(fStartX, fStartY, fEndX, fEndY, 0.0001f, false); }
        private static float GetAngleInRadiansOrDegrees(float fStartX, float fStartY, float fEndX, float fEndY, float fTolerance, bool bConvertToDegrees)
        {
            //Returns the angle in radians, in in this Vector from the starting positive X axis
            //  from 0 .. 2PI counterclockwise
            float fAngle = 0;
            if (CompareFloat(fStartX, fEndX, fTolerance) == 0)
            {
                if (CompareFloat(fStartY, fEndY, fTolerance) < 0)
                {
                    fAngle = Convert.ToSingle(Math.PI / 2);
                }
                else
                {
                    fAngle = Convert.ToSingle(3 * Math.PI / 2);
                }
            }
            else
            {
                //2.4.8: fAngle should be double or else the Convert will not be correct
                fAngle = Convert.ToSingle(Math.Atan((double)Math.Abs((fStartY - fEndY) / (fStartX - fEndX))));
                if (CompareFloat(fStartX, fEndX, fTolerance) < 0)
                {
                    if (CompareFloat(fStartY, fEndY, fTolerance) >= 0)
                    {
                        fAngle = Convert.ToSingle(2 * Math.PI - fAngle);
                    }
                }
                else
                     if (CompareFloat(fStartY, fEndY, fTolerance) < 0)
                    fAngle = Convert.ToSingle(Math.PI - fAngle);
                else
                    fAngle = Convert.ToSingle(Math.PI + fAngle);
            }

            //2.3.37 -Return in proper format
            if (bConvertToDegrees)
                fAngle = Convert.ToSingle(PrimeHelper.ConvertRadiansToDegrees(fAngle));

            return fAngle;

        } //EOF GetAngleInRadiansOrDegrees()

        public static int CompareFloat(float f1, float f2, float fTolerance)
        {
            //2.3.5: Add the tolerance bounds to float comparison
            int iRetVal = 0;
            if ((Math.Abs(f1 - f2) <= fTolerance))
            {
                iRetVal = 0;
            }
            else
            {
                if (f1 < f2)
                    iRetVal = -1;
                else
                    iRetVal = 1;
            }

            return iRetVal;
        }
        public static double ConvertDegreesToRadians (double degrees)
        {
            return Convert.ToDouble(degrees * Math.PI / 180);
        }
        public static double ConvertRadiansToDegrees (double radians)
        {
            return Convert.ToDouble(radians * 180 / Math.PI);
        }
        public static bool LimitsContains(PointF Point, bool AllowPointsOnBorder, RectangleF Limits)
        {
            return LimitsContains(Point.X, Point.Y, AllowPointsOnBorder, Limits, 0.0001f);
        }
        public static bool LimitsContains(PointF Point, bool AllowPointsOnBorder, RectangleF Limits, float fTolerance)
        {
            return LimitsContains(Point.X, Point.Y, AllowPointsOnBorder, Limits, fTolerance);
        }
        public static bool LimitsContains(float x, float y, bool AllowPointsOnBorder, RectangleF Limits)
        {
            return LimitsContains(x, y, AllowPointsOnBorder, Limits, 0.0001f);
        }
        public static bool LimitsContains(float x, float y, bool AllowPointsOnBorder, RectangleF Limits, float fTolerance)
        {
            //About PointsOnBorder:
            // We have the mouseDown point.
            // We have the found BoundingRect -
            // Later when we find which PointOnMergedShape has the point contained
            // within its bouding rect, such that ONLY one is contained INSIDE of this
            // bounding rect, we get a failure because the point 
            // is ON THE BORDER - not inside the rect.  This is needed.

            //Must have true if it is inside the Limits
            if (Limits.Contains(x, y))
            {
                return true;
            }
            else
            {
                if (AllowPointsOnBorder)
                {
                    if (((x >= (Limits.Left - fTolerance)) && (x <= (Limits.Right + fTolerance))) ||
                        ((x <= (Limits.Left + fTolerance)) && (x >= (Limits.Right - fTolerance))))
                    {
                        if (((y >= (Limits.Bottom - fTolerance)) && (y <= (Limits.Top + fTolerance))) ||
                            ((y <= (Limits.Bottom + fTolerance)) && (y >= (Limits.Top - fTolerance))))
                        {
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        public static double GetDistanceBetweenPoints(PointF Point1, PointF Point2)
        {
            return GetDistanceBetweenPoints(Point1.X, Point1.Y, Point2.X, Point2.Y);
        }
        public static double GetDistanceBetweenPoints(float X1, float Y1, float X2, float Y2)
        {
            return Math.Sqrt(Math.Pow((double)(X2 - X1), 2) + Math.Pow((double)(Y2 - Y1), 2));
        }

        public static double GetDistanceBetweenPoints(double X1, double Y1, double X2, double Y2)
        {
            return Math.Sqrt(Math.Pow((X2 - X1), 2) + Math.Pow((Y2 - Y1), 2));
        }

        public static bool ArePointsClose(PointF p1, PointF p2, float tolerance)
        {
            return ArePointsClose(p1.X, p1.Y, p2.X, p2.Y, tolerance);
        }
        public static bool ArePointsClose(float x1, float y1, float x2, float y2, float tolerance)
        {
            return GetDistanceBetweenPoints(x1, y1, x2, y2) <= tolerance;
        }

        private static float LARGE = 9.999999E+06f;

        private static PointF pLARGE = new PointF(LARGE, LARGE);

        private class Region
        {
            // Go from x1 to x2 etc.
            public double x1 = double.NaN, x2 = double.NaN, y, length;
            public Region()
            {
            }
            public void SetLength(double x1, double x2) { this.x1 = x1; this.x2 = x2; length = Math.Abs(x1 - x2); }
        }

        private class OuterPrimeInfo
        {
            public float MinX { get; private set; }
            public float MaxX { get; private set; }
            public float MidX { get; private set; }
            public float MinY { get; private set; }
            public float MaxY { get; private set; }
            public float MidY { get; private set; }

            public bool HasSingleX { get; private set; }
            public bool HasSingleY { get; private set; }

            public RectangleF BoundingBox { get; private set; }

            public int PrimeIndex { get; private set; }

            public object Prime { get; private set; }

            #region Line

            public DrawLine Line { get; private set; }

            public bool IsLine
            {
                get
                {
                    return (Line != null);
                }
            }

            #endregion

            #region Arc

            public DrawArc Arc { get; private set; }

            public bool IsArc
            {
                get
                {
                    return (Arc != null);
                }
            }

            #endregion

            #region Functions
            public float GetMinValue(bool direction)
            { return direction ? MinX : MinY; }

            public float GetMidValue(bool direction)
            { return direction ? MidX : MidY; }

            public float GetMaxValue(bool direction)
            { return direction ? MaxX : MaxY; }

            public bool HasSingleValue(bool direction)
            { return direction ? HasSingleX : HasSingleY; }

            /// <summary>Whether this prime's minimum on either axis is a position to scan from: lines and arcs only.</summary>
            public bool DirectionMinVal
            { get { return IsLine || IsArc; } }

            #endregion

            public OuterPrimeInfo(int primeIndex, object prime, float tolerance)
            {
                PrimeIndex = primeIndex;
                Prime = prime;

                DrawArc da;
                DrawLine dl;

                if ((da = prime as DrawArc) != null)
                {
                    Arc = da;
                    BoundingBox = da.RectF;
                }
                else if ((dl = prime as DrawLine) != null)
                {
                    Line = dl;
                    BoundingBox = dl.GetThisPrimeRect();
                }
                else
                {
                    BoundingBox = RectangleF.Empty;
                }

                MinX = BoundingBox.X;
                MaxX = BoundingBox.X + BoundingBox.Width;

                MinY = BoundingBox.Y;
                MaxY = BoundingBox.Y + BoundingBox.Height;

                MidX = (MinX + MaxX) / 2f;
                MidY = (MinY + MaxY) / 2f;

                HasSingleX = BoundingBox.Width <= tolerance;
                HasSingleY = BoundingBox.Height <= tolerance;
            }
        }

        #region Draw Image

        public static void DoDrawImage(System.Drawing.Image SourceImage, System.Drawing.Graphics graph, RectangleF RegionBounds, GraphicsPath oGP)
        {
            graph.PixelOffsetMode = PixelOffsetMode.Half;

            TextureBrush rtb = null;

            try
            {
                rtb = new TextureBrush(SourceImage);
                RegionBounds = DrawInRegionWithBrush(graph, rtb, new Rectangle(0, 0, SourceImage.Width, SourceImage.Height), RegionBounds, oGP);
            }
            catch (OutOfMemoryException)
            {
                try
                {
                    System.Drawing.Drawing2D.InterpolationMode originalIM = graph.InterpolationMode;

                    graph.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.NearestNeighbor;
                    graph.DrawImage(SourceImage, RegionBounds);
                    graph.InterpolationMode = originalIM;
                }
                catch
                {
                }
            }
            finally
            {
                if (rtb != null)
                    rtb.Dispose();
            }

            return;
        }

        private static RectangleF DrawInRegionWithBrush(System.Drawing.Graphics graph, TextureBrush brush, Rectangle imageBounds, RectangleF regionBounds, GraphicsPath graphicsPath)
        {
            // first translate the brush so the image begins at the left and top sides of the region's bounds
            brush.TranslateTransform(regionBounds.Left, regionBounds.Bottom);

            // adjust the brush's transform to scale the image to be the same size as the region
            brush.ScaleTransform(regionBounds.Width / imageBounds.Width, regionBounds.Height / imageBounds.Height);

            graph.FillPath(brush, graphicsPath);

            return regionBounds;
        }

        #endregion
    }
}
