#region

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;

#endregion

namespace DorroTo.RenderControl.Primes {
    /// <summary>
    ///     EllipticalArch primevector class.
    /// </summary>
    [Serializable]
    public class DrawEllipticalArc : ADrawItems, ISerializable, IComparable {
        #region Data Members / Properties

        /// <summary>
        /// Written first in the binary stream. LoadBinarySerialization rejects any stream whose
        /// version is higher than this, or is 0 or below.
        /// </summary>
        private const short m_iBinarySerializeVersion = 2;

        /// <summary>
        ///     Rectangle that defines this EllipticalArc
        /// </summary>
        private RectangleF rRectangle;

        private RectangleF rOrigBounds;

        /// <summary>
        ///     Angle of rotation (about the center point of this arc)
        /// </summary>
        private float fRotateAngle;

        private float fStartAngle;
        private float fSweepAngle;

        private float fLineWidth;
        private Color cLineColor;
        private short sLineStyle;

        private GraphicsPath oGP = new GraphicsPath();

        #endregion

        #region Constructors

        /// <summary>
        ///     DrawEllipticalArc constructor
        /// </summary>
        /// <param name="Rect">RectangleF</param>
        /// <param name="RotateAngle">float</param>
        /// <param name="StartAngle">float</param>
        /// <param name="SweepAngle">float</param>
        /// <param name="LineWidth">float</param>
        /// <param name="LineStyle">short</param>
        /// <param name="LineColor">Color</param>
        public DrawEllipticalArc(RectangleF Rect, float RotateAngle, float StartAngle, float SweepAngle, float LineWidth,
            short LineStyle, Color LineColor) {
            rRectangle = Rect;
            fRotateAngle = RotateAngle;
            fStartAngle = StartAngle;
            fSweepAngle = SweepAngle;
            fLineWidth = LineWidth;
            cLineColor = LineColor;
            // A style of 0 is stored as 5 here only; the LineStyle setter and both loaders keep 0
            // as given.
            sLineStyle = LineStyle == 0 ? (short) 5 : LineStyle;

            UpdateGP();
        }

        /// <summary>
        ///     DrawEllipticalArc default constructor
        /// </summary>
        public DrawEllipticalArc() : this(new RectangleF(0, 0, 0, 0), 0, 0, 0, 0, 0, Color.Empty) { }

        /// <summary>
        ///     DrawEllipticalArc constructor based upon an (X,Y) location.
        ///     DrawEllipseElements are drawn from the upper-left hand corner to
        ///     the lower right (though only when no rotation applied)
        /// </summary>
        /// <param name="X">float</param>
        /// <param name="Y">float</param>
        /// <param name="Width">float</param>
        /// <param name="Height">float</param>
        /// <param name="RotateAngle">float</param>
        /// <param name="StartAngle">float</param>
        /// <param name="SweepAngle">float</param>
        /// <param name="LineWidth">float</param>
        /// <param name="LineStyle">short</param>
        /// <param name="LineColor">Color</param>
        public DrawEllipticalArc(float X, float Y, float Width, float Height, float RotateAngle, float StartAngle,
            float SweepAngle, float LineWidth, short LineStyle, Color LineColor) : this(
            new RectangleF(X, Y, Width, Height), RotateAngle, StartAngle, SweepAngle, LineWidth, LineStyle, LineColor) {
        }

        #endregion

        #region From ADrawItems

        /// <summary>
        ///     Returns the Type of this DrawEllipse element
        /// </summary>
        public override PrimeTypes PrimeType => PrimeTypes.DrawEllipticalArc;


        /// <summary>
        ///     Procedure to get the data that is ready to write to a serialization binary file
        /// </summary>
        /// <param name="writer">SerializationWriter class</param>
        /// <param name="CalledFromParent">Boolean true if called directly, or false if called from a parent class</param>
        /// <returns>Byte array</returns>
        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent) {
            // The version must come first so the reader can check it before reading any field. The
            // fields after it must be written in exactly the order LoadBinarySerialization reads
            // them.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            #region Write this element

            GetBaseSerialization(writer);

            writer.Write(X);
            writer.Write(Y);
            writer.Write(rRectangle.Width);
            writer.Write(rRectangle.Height);
            writer.Write(RotateAngle);
            writer.Write(StartAngle);
            writer.Write(SweepAngle);
            writer.Write(LineWidth);
            writer.Write(MyUtility.ConvertColorToString(LineColor));
            writer.Write(LineStyle);

            #endregion

            // CalledFromParent decides whether the writer's data is finished and returned here or
            // left for the parent to continue.
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        ///     Procedure to rebuild this prime vector from a serialization object. All properties will be set to what
        ///     they should be
        /// </summary>
        /// <param name="reader">SerializationReader class containing the binary data</param>
        /// <param name="CalledFromParent">Boolean true if called directly, or false if called from a parent class</param>
        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent) {
            Int16 iVersion = reader.ReadOptimizedInt16();

            // Older positive versions fall through and load with the current field layout. Only
            // the colour loader below is given the version, so it can handle layout differences.
            if (iVersion != m_iBinarySerializeVersion) {
                // If this asset is backwards compatible, the code should be put
                // in here to set the proper values
                if (iVersion > m_iBinarySerializeVersion || iVersion <= 0)
                    throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            #region Load this element

            ReadBaseSerialization(reader);
            float fX = reader.ReadSingle();
            float fY = reader.ReadSingle();
            rRectangle = new RectangleF(fX, fY, reader.ReadSingle(), reader.ReadSingle());
            RotateAngle = reader.ReadSingle();
            StartAngle = reader.ReadSingle();
            SweepAngle = reader.ReadSingle();
            LineWidth = reader.ReadSingle();

            // The stream version goes to the colour loader because the colour encoding may differ
            // between versions.
            LineColor = MyUtility.LoadColorSerialization(reader, iVersion, LineColor);
            LineStyle = reader.ReadInt16();

            #endregion

            // Only a top-level load closes the reader. A parent that embeds this element still
            // needs the stream to read what follows.
            if (!CalledFromParent) {
                reader.Close();
            }
        }

        /// <summary>
        ///     Procedure to deep copy this DrawEllipse element
        /// </summary>
        /// <returns>DrawEllipse element</returns>
        public override object Clone() {
            // The constructor rebuilds the path from these values. FillClone then copies the
            // base-class state.
            DrawEllipticalArc oDEllipR = new DrawEllipticalArc(Rectangle, RotateAngle, StartAngle, SweepAngle, LineWidth, LineStyle, LineColor);
            FillClone(oDEllipR);

            return oDEllipR;
        }

        /// <summary>
        /// These are the bounds of the arc before rotation, captured in UpdateGP. GetThisPrimeRect
        /// returns the rotated bounds.
        /// </summary>
        public RectangleF OriginalBounds => rOrigBounds;

        #endregion

        #region Prime DrawEllipse / Arc properties

        /// <summary>
        ///     Rectangle that defines this EllipticalArc
        /// </summary>
        public RectangleF Rectangle {
            get { return rRectangle; }
            set {
                rRectangle = value;
                UpdateGP();
            }
        }

        /// <summary>
        ///     Horizontal coordinate of the upper left hand corner of the top level bounding rectangle for
        ///     this EllipticalArc
        /// </summary>
        public float X {
            get { return rRectangle.X; }
            set {
                rRectangle.X = value;
                UpdateGP();
            }
        }

        /// <summary>
        ///     Vertical coordinate of the upper left hand corner of the top level bounding rectangle for
        ///     this EllipticalArc
        /// </summary>
        public float Y {
            get { return rRectangle.Y; }
            set {
                rRectangle.Y = value;
                UpdateGP();
            }
        }

        /// <summary>
        ///     Angle of rotation (about the center point of this arc)
        /// </summary>
        public float RotateAngle {
            get { return fRotateAngle; }
            set {
                fRotateAngle = value;
                UpdateGP();
            }
        }

        /// <summary>
        ///     Angle of rotation from the horizontal at which the arc
        ///     is starting to be drawn.
        /// </summary>
        public float StartAngle {
            get { return fStartAngle; }
            set {
                fStartAngle = value;
                UpdateGP();
            }
        }

        /// <summary>
        ///     Amount of degrees from the starting point, that this
        ///     arc is drawn
        /// </summary>
        public float SweepAngle {
            get { return fSweepAngle; }
            set {
                fSweepAngle = value;
                UpdateGP();
            }
        }

        /// <summary>
        ///     Prime DrawEllipticalArc specific getter / setter for X1.  Note that X1 
        ///     while supported, indicates the starting point on the Graphics Path.
        /// </summary>
        public override float X1 {
            // This reads the first point of the rotated path, so it moves whenever the rectangle,
            // angles or rotation change.
            get { return oGP.PathPoints[0].X; }
            set { throw new NotSupportedException("DrawEllipticalArc does not support setting X1"); }
        }

        /// <summary>
        ///     Prime DrawEllipticalArc specific getter / setter for Y1.  Note that Y1 
        ///     while supported, indicates the starting point on the Graphics Path.
        /// </summary>
        public override float Y1 {
            get { return oGP.PathPoints[0].Y; }
            set { throw new NotSupportedException("DrawEllipticalArc does not support setting Y1"); }
        }

        /// <summary>
        ///     Prime DrawEllipticalArc specific getter / setter for X2.  Note that X2 
        ///     while supported, indicates the end point on the Graphics Path.
        /// </summary>
        public override float X2 {
            // The last path point is the arc's end after rotation.
            get { return oGP.PathPoints[oGP.PointCount - 1].X; }
            set { throw new NotSupportedException("DrawEllipticalArc does not support setting X2"); }
        }

        /// <summary>
        ///     Prime DrawEllipticalArc specific getter / setter for Y2.  Note that Y2 
        ///     while supported, indicates the end point on the Graphics Path.
        /// </summary>
        public override float Y2 {
            get { return oGP.PathPoints[oGP.PointCount - 1].Y; }
            set { throw new NotSupportedException("DrawEllipticalArc does not support setting Y2"); }
        }

        /// <summary>
        ///     Measurement of the width of the line drawn here in virtual screen object
        /// </summary>
        public float LineWidth {
            // The path does not depend on line width, colour or style, so these setters do not
            // call UpdateGP.
            get { return fLineWidth; }
            set { fLineWidth = value; }
        }

        /// <summary>
        ///     Color of the line drawn here
        /// </summary>
        public Color LineColor {
            get { return cLineColor; }
            set { cLineColor = value; }
        }

        /// <summary>
        ///     LineStyle of the line drawn here
        /// </summary>
        public short LineStyle {
            get { return sLineStyle; }
            set { sLineStyle = value; }
        }

        /// <summary>
        ///     Internal call to update the internal graphical representation
        /// </summary>
        private void UpdateGP() {
            // RectangleF.IsEmpty is true when the width or height is 0 or less. In that case no
            // new path is built and the previous oGP is kept.
            if (!rRectangle.IsEmpty) {
                oGP = new GraphicsPath();  
                
                // DrawEllipse this as a circle of not complete arc
                if (SweepAngle == 360) // If this is a circle (or a full ellipse?)
                {                    
                    // Why the 359.99?  Well below we are considering saving this
                    // path which according to MSDN is saved with line segments
                    // so up close it matters!   More points is more accuracy.
                    PrimeHelper.AddArcIfValid(oGP, rRectangle, StartAngle, 359.99f);
                }
                else {
                    // The arc is built in the unrotated rectangle. Rotation is applied afterwards
                    // so that rOrigBounds can be taken first.
                    PrimeHelper.AddArcIfValid(oGP, rRectangle, StartAngle, SweepAngle);
                }

                // Taken before the transform, so this holds the unrotated bounds.
                rOrigBounds = oGP.GetBounds();

                Matrix oM = new Matrix();
                // The rotation is about the rectangle centre, not the arc centre or the origin.
                // This keeps a full ellipse in place when rotated.
                oM.RotateAt(RotateAngle,
                    new PointF(rRectangle.X + (rRectangle.Width / 2),
                        rRectangle.Y + (rRectangle.Height / 2)),
                    MatrixOrder.Append);
                oGP.Transform(oM);
            }
        }

        #endregion

        #region ISerializable

        private DrawEllipticalArc(SerializationInfo info, StreamingContext c) : base(info, c) { }

        public void GetObjectData(SerializationInfo info, StreamingContext context) {
        }

        #endregion

        #region IComparable

        public int CompareTo(object obj) {
            Int32 iRetVal = 0;

            if (obj is DrawEllipticalArc) {
                DrawEllipticalArc oDA = (DrawEllipticalArc) obj;
                // This is used as an equality test: 0 only when every drawing field matches,
                // otherwise always -1, never 1. Colours are compared by ARGB value, so a named
                // colour and an unnamed colour with the same components are equal.
                if (!oDA.Rectangle.Equals(Rectangle)) iRetVal = -1;
                else if (oDA.LineColor.ToArgb() != LineColor.ToArgb()) iRetVal = -1;
                else if (oDA.LineStyle != LineStyle) iRetVal = -1;
                else if (oDA.LineWidth != LineWidth) iRetVal = -1;
                else if (oDA.RotateAngle != RotateAngle) iRetVal = -1;
                else if (oDA.StartAngle != StartAngle) iRetVal = -1;
                else if (oDA.SweepAngle != SweepAngle) iRetVal = -1;
            }
            else {
                // Non-arcs, including null, always compare as -1.
                iRetVal = -1;
            }

            return iRetVal;
        }

        #endregion

        #region Methods to return specific information about this prime

        /// <summary>
        ///     Returns the smallest rectangle that bounds this object
        /// </summary>
        /// <returns>RectangleF</returns>
        public override RectangleF GetThisPrimeRect() {
            // These bounds come from the rotated path, unlike OriginalBounds.
            return oGP.GetBounds();
        }

        #endregion

        #region Helper Functions (for DrawThisPrimeDXF)

        /// <summary>
        ///     Helper function for DrawThisPrimeDXF.  Returns two intersection points, where 
        ///     a line segment (L) intersects an elipse
        /// </summary>
        /// <param name="ctr">Elipse center</param>
        /// <param name="width">Elipse horizontal diameter</param>
        /// <param name="height">Elipse vertical diameter</param>
        /// <param name="oL">Line segment</param>
        /// <returns>Two points in an array</returns>
        private PointF[] intersect(PointF ctr, float width, float height, DrawLine oL) {
            // The line is taken as passing through ctr with slope _m. The two roots are the points
            // where that line crosses the ellipse with semi-axes _a and _b. _x1 uses the minus
            // root and _x2 the plus root.
            double _a = width / 2;
            double _b = height / 2;
            double _m = (oL.Y2 - oL.Y1) / (oL.X2 - oL.X1);
            double _esqrbl = s(_b) + s(_a) * s(_m) - s(_m) * s(ctr.X) - s(_m) * s(oL.X1) - s(ctr.Y) - s(oL.Y1) +
                             2 * s(_m) * ctr.X * oL.X1 + 2 * _m * ctr.X * ctr.Y - 2 * _m * oL.X1 * ctr.Y -
                             2 * _m * ctr.X * oL.Y1 + 2 * _m * oL.X1 * oL.Y1 + 2 * ctr.Y * oL.Y1;
            double _x1 = (s(_m) * oL.X1 * s(_a) + _m * ctr.Y * s(_a) - _m * oL.Y1 * s(_a) -
                          _a * _b * Math.Sqrt(_esqrbl) + s(_b) * ctr.X) / (s(_b) + s(_a) * s(_m));
            double _y1 = _m * (_x1 - oL.X1) + oL.Y1;
            double _x2 = (s(_m) * oL.X1 * s(_a) + _m * ctr.Y * s(_a) - _m * oL.Y1 * s(_a) +
                          _a * _b * Math.Sqrt(_esqrbl) + s(_b) * ctr.X) / (s(_b) + s(_a) * s(_m));
            double _y2 = _m * (_x2 - oL.X1) + oL.Y1;
            return new[] {new PointF((float) _x1, (float) _y1), new PointF((float) _x2, (float) _y2)};
        }

        private void IterateX(float rad, PointF ctr, float ix, float startX, float endX, int axis, float tw, float th,
            bool watchslope, ref float xLast, LayerContainer LC) {
            PointF tmp = PointF.Empty;
            PointF tmp2 = PointF.Empty;
            Boolean steep = true;
            // The sign of ix sets the direction: positive steps upward until X reaches endX,
            // negative steps downward.
            for (float X = startX; ix > 0 ? X < endX : X > endX; X += ix) {
                tmp.X = X;
                // This is the circle y = ctr.Y ± sqrt(r² − (X − ctr.X)²) with the square expanded.
                // For example, with rad 5, centre (0,0) and X 3, y = 4 × axis.
                tmp.Y = axis *
                        (float) Math.Sqrt(Math.Pow(rad, 2) - Math.Pow(X, 2) - Math.Pow(ctr.X, 2) + 2 * X * ctr.X) + ctr.Y;
                // Points are computed on a circle and then stretched by tw and th into the
                // ellipse.
                PrimeHelper.Transform(ref tmp, tw, th);
                // The first pass only seeds tmp2. A segment is emitted only from the second point
                // on.
                if (!tmp2.IsEmpty) {
                    DrawLine l = new DrawLine(tmp2.X, tmp2.Y, tmp.X, tmp.Y, 0, cLineColor, 0);
                    // Once a segment gets steeper than 45°, equal X steps spread the points too
                    // far apart. The loop stops so the IterateY pass can take over from xLast.
                    if (watchslope && Math.Abs((l.Y2 - l.Y1) / (l.X2 - l.X1)) > 1) {
                        steep = false;
                        break;
                    }

                    LC.AddPrime(l);
                }

                tmp2 = tmp;
                xLast = X;
            }

            // This closes the gap to the exact axis point, which the stepping loop stops short of.
            // It is only done when the run ended on the centre line and did not break on slope.
            if (steep && endX == ctr.X) {
                tmp = new PointF(endX, ctr.Y + axis * rad);
                xLast = endX;
                PrimeHelper.Transform(ref tmp, tw, th);
                LC.AddPrime(new DrawLine(tmp2.X, tmp2.Y, tmp.X, tmp.Y, 0, Color.Red, 0));
            }
        }

        private void IterateY(float rad, PointF ctr, float iy, float startY, float endY, int axis, float tw, float th,
            bool watchslope, ref float yLast, LayerContainer LC) {
            PointF tmp = PointF.Empty;
            PointF tmp2 = PointF.Empty;
            Boolean steep = true;
            for (float Y = startY; iy > 0 ? Y < endY : Y > endY; Y += iy) {
                // This mirrors IterateX with the axes swapped: x = ctr.X ± sqrt(r² − (Y −
                // ctr.Y)²).
                tmp.X = axis *
                        (float) Math.Sqrt(Math.Pow(rad, 2) - Math.Pow(Y, 2) - Math.Pow(ctr.Y, 2) + 2 * Y * ctr.Y) + ctr.X;
                tmp.Y = Y;
                PrimeHelper.Transform(ref tmp, tw, th);
                if (!tmp2.IsEmpty) {
                    DrawLine l = new DrawLine(tmp2.X, tmp2.Y, tmp.X, tmp.Y, 0, cLineColor, 0);
                    // Here the hand-off happens when the slope drops below 1, which is where
                    // stepping in X gives even spacing again.
                    if (watchslope && Math.Abs((l.Y2 - l.Y1) / (l.X2 - l.X1)) < 1) {
                        steep = false;
                        break;
                    }


                    LC.AddPrime(l);
                }

                tmp2 = tmp;
                yLast = Y;
            }

            // This closes to the axis point once endY has reached the centre line.
            if (steep && endY == ctr.Y) {
                tmp = new PointF(ctr.X + axis * rad, endY);
                yLast = endY;
                PrimeHelper.Transform(ref tmp, tw, th);
                LC.AddPrime(new DrawLine(tmp2.X, tmp2.Y, tmp.X, tmp.Y, 0, Color.Red, 0));
            }
        }

        /// <summary>
        /// This squares its argument.
        /// </summary>
        private double s(double a) {
            return Math.Pow(a, 2);
        }

        #endregion

        #region Methods to draw this PrimeVector

        public override void DrawThisPrimeDXF(ref StringBuilder sb, String LayerName) {
            LayerContainer LC = new LayerContainer();

            // The arc is first broken into line primes in a temporary container. Each of those
            // then writes its own DXF.
            DrawDXF(LC);

            foreach (IDrawItems item in LC.oPrimes) {
                item.DrawThisPrimeDXF(ref sb, LayerName);
            }
        }

        public void DrawDXF(LayerContainer LC) {
            #region Aliases

            DrawEllipticalArc e = this;
            float ew = e.Rectangle.Width;
            float eh = e.Rectangle.Height;

            // The work is done on a circle with radius half the smaller side, which is later
            // stretched. For example, with width 10 and height 4: rad 2, step 0.02, e_tw 2.5, e_th
            // 1.
            float e_rad = (ew < eh ? ew : eh) / 2;
            float e_ix = e_rad / 100;
            float e_iy = e_rad / 100;

            float e_tw = ew > eh ? ew / eh : 1;
            float e_th = eh > ew ? eh / ew : 1;

            PointF pt;
            PointF ctr = new PointF(0, 0);
            float full_angle = e.StartAngle + e.SweepAngle;

            // A full 360° sweep marks the container's polyline as closed.
            if (e.SweepAngle == 360)
                LC.bClosePoly = true;

            #endregion

            // NaN means "not set yet". Each quadrant falls back to the start point until a
            // previous quadrant has left its last coordinate.
            float xLast = float.NaN;
            float yLast = float.NaN;
            float xEnd = float.NaN;
            float yEnd = float.NaN;

            #region Set the end point info

            // 0.0174532925 converts degrees to radians. The end points are taken on the
            // unit-scaled circle around ctr.
            float x1 = (float) (ctr.X + e_rad * Math.Cos(e.StartAngle * .0174532925));
            float y1 = (float) (ctr.Y + e_rad * Math.Sin(e.StartAngle * .0174532925));
            float x2a = (float) (ctr.X + e_rad * Math.Cos(full_angle * .0174532925));
            float y2a = (float) (ctr.Y + e_rad * Math.Sin(full_angle * .0174532925));

            DrawLine l1 = new DrawLine(ctr.X, ctr.Y, x1, y1, 0, Color.Red, 0);
            DrawLine l2 = new DrawLine(ctr.X, ctr.Y, x2a, y2a, 0, Color.Red, 0);

            // The rays through the start and end angles are crossed with the real ellipse. This
            // gives the true end points for the stretched shape.
            PointF[] x = intersect(ctr, ew, eh, l1);
            PointF[] y = intersect(ctr, ew, eh, l2);

            double z;

            #region Find nearest points

            // Of the two crossings, the one nearer the circle point is on the same side as the
            // angle.
            z = Math.Sqrt(s(x[0].X - l1.X2) + s(x[0].Y - l1.Y2));
            double a = Math.Sqrt(s(x[1].X - l1.X2) + s(x[1].Y - l1.Y2));
            PointF p = z < a ? x[0] : x[1];
            z = Math.Sqrt(s(y[0].X - l2.X2) + s(y[0].Y - l2.Y2));
            a = Math.Sqrt(s(y[1].X - l2.X2) + s(y[1].Y - l2.Y2));
            PointF q = z < a ? y[0] : y[1];

            // Dividing by the stretch factors brings the ellipse points back into circle space.
            // The quadrant walkers later stretch them again.
            PrimeHelper.Transform(ref p, 1 / e_tw, 1 / e_th);
            PrimeHelper.Transform(ref q, 1 / e_tw, 1 / e_th);

            x1 = p.X;
            y1 = p.Y;
            x2a = q.X;
            y2a = q.Y;

            #endregion

            #endregion

            // There is one pass per full turn covered. For example, start 300 with sweep 120 gives
            // full_angle 420, which is two passes, so the run through 0° is drawn.
            for (int twoPi = 0; twoPi <= (int) full_angle / 360; twoPi++) //add a full arc for values greater than 360
            {
                // On the first pass, a quadrant before the start angle is skipped. Later passes
                // draw every quadrant.
                if (e.StartAngle < 90 || twoPi > 0)
                    #region I

                {
                    if (full_angle > 0) {
                        //Upper RIGHT QUADRANT
                        xEnd = xLast;
                        if (float.IsNaN(xEnd)) xEnd = y1;
                        yEnd = ctr.Y + e_rad;
                        // The run stops at the arc end only in the quadrant where full_angle (mod
                        // 360 on later passes) falls. Otherwise it runs to the top of the circle.
                        if (full_angle < 90 || twoPi > 0 && full_angle % 360 < 90) yEnd = y2a;
                        IterateY(e_rad, ctr, e_iy, xEnd, yEnd, 1, e_tw, e_th, true, ref xLast, LC);
                        // This recovers x on the circle from the last y reached, so that the X
                        // pass starts where the Y pass stopped.
                        xEnd = (float) Math.Sqrt(Math.Pow(e_rad, 2) - Math.Pow(xLast, 2) - Math.Pow(ctr.Y, 2) +
                                                 2 * xLast * ctr.Y) + ctr.X;
                        yEnd = ctr.X;
                        if (full_angle < 90 || twoPi > 0 && full_angle % 360 < 90) yEnd = x2a;
                        IterateX(e_rad, ctr, -e_ix, xEnd, yEnd, 1, e_tw, e_th, false, ref yLast, LC);
                    }
                }

                #endregion

                if (e.StartAngle < 180 || twoPi > 0)
                    #region II

                {
                    if (full_angle > 90) {
                        xEnd = yLast;
                        if (float.IsNaN(xEnd)) xEnd = x1;
                        yEnd = ctr.X - e_rad;
                        if (full_angle < 180 || twoPi > 0 && full_angle % 360 < 180) yEnd = x2a;
                        IterateX(e_rad, ctr, -e_ix, xEnd, yEnd, 1, e_tw, e_th, true, ref yLast, LC);
                        xEnd = (float) Math.Sqrt(Math.Pow(e_rad, 2) - Math.Pow(yLast, 2) - Math.Pow(ctr.X, 2) +
                                                 2 * yLast * ctr.X) + ctr.Y;
                        yEnd = ctr.Y;
                        if (full_angle < 180 || twoPi > 0 && full_angle % 360 < 180) yEnd = y2a;
                        IterateY(e_rad, ctr, -e_iy, xEnd, yEnd, -1, e_tw, e_th, false, ref xLast, LC);
                    }
                }

                #endregion

                if (e.StartAngle < 270 || twoPi > 0)
                    #region III

                {
                    if (full_angle > 180) {
                        xEnd = xLast;
                        if (float.IsNaN(xEnd)) xEnd = y1;
                        yEnd = ctr.Y - e_rad;
                        if (full_angle < 270 || twoPi > 0 && full_angle % 360 < 270) yEnd = y2a;
                        IterateY(e_rad, ctr, -e_iy, xEnd, yEnd, -1, e_tw, e_th, true, ref xLast, LC);
                        xEnd = -(float) Math.Sqrt(Math.Pow(e_rad, 2) - Math.Pow(xLast, 2) - Math.Pow(ctr.Y, 2) +
                                                  2 * xLast * ctr.Y) + ctr.X;
                        yEnd = ctr.X;
                        if (full_angle < 270 || twoPi > 0 && full_angle % 360 < 270) yEnd = x2a;
                        IterateX(e_rad, ctr, e_ix, xEnd, yEnd, -1, e_tw, e_th, false, ref yLast, LC);
                    }
                }

                #endregion

                // This quadrant's gate uses twoPi > 1, not > 0 as the other three do.
                if (e.StartAngle < 360 || twoPi > 1)
                    #region IV

                {
                    if (full_angle > 270) {
                        xEnd = yLast;
                        if (float.IsNaN(xEnd)) xEnd = x1;
                        yEnd = ctr.X + e_rad;
                        if (full_angle < 360 || twoPi > 0 && full_angle % 360 < 360) yEnd = x2a;
                        IterateX(e_rad, ctr, e_ix, xEnd, yEnd, -1, e_tw, e_th, true, ref yLast, LC);
                        xEnd = -(float) Math.Sqrt(Math.Pow(e_rad, 2) - Math.Pow(yLast, 2) - Math.Pow(ctr.X, 2) +
                                                  2 * yLast * ctr.X) + ctr.Y;
                        yEnd = ctr.Y;
                        // Reaching the end angle here bumps twoPi so the outer loop ends after
                        // this quadrant.
                        if (full_angle <= 360 || twoPi > 0 && full_angle % 360 < 360) {
                            yEnd = y2a;
                            twoPi++;
                        }

                        IterateY(e_rad, ctr, e_iy, xEnd, yEnd, 1, e_tw, e_th, false, ref xLast, LC);
                    }
                }

                #endregion
            }

            #region Reset starting point

            // Reset the first point...
            pt = new PointF(e.X + ew / 2, e.Y + eh / 2);

            PrimeHelper.SetPrimesStartPointBy(ref LC.oPrimes, pt.X, pt.Y);

            // This is the same rotation UpdateGP applies to the screen path, taken about the
            // rectangle centre.
            PrimeHelper.Rotate(LC, e.RotateAngle, pt);

            PrimeHelper.RecalculateLimits(LC);

            #endregion
        }

        /// <summary>
        ///     Draws this element using Graphics for screen display
        /// </summary>
        /// <param name="graph">Graphics class to use</param>
        /// <param name="oRP">RenderParams class that conatins current picture information</param>
        /// <param name="fHot">Is this prime hot</param>
        public override Boolean DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, Boolean fHot) {
            // Smoothing is only switched on, never reset, so the Graphics keeps HighQuality after
            // this call.
            if (oRP.UseSmoothing) {
                graph.SmoothingMode = SmoothingMode.HighQuality;
            }

            float w, h;
            float x, y;

            float sweep = fSweepAngle;

            w = rRectangle.Width * oRP.PixelsPerUnitOfMeasurment;
            h = rRectangle.Height * oRP.PixelsPerUnitOfMeasurment;
            // A line width of 0 draws as a 1-pixel line regardless of scale.
            float iLineWidthPrime = fLineWidth == 0 ? 1 : fLineWidth * oRP.PixelsPerUnitOfMeasurment;

            x = (rRectangle.X * oRP.PixelsPerUnitOfMeasurment) + oRP.MarginPixelsSide;
            // The Y position is flipped against the canvas height, and h is subtracted so the
            // top-left corner is still the rectangle's origin on screen.
            y = new PrimeHelper().ReturnCorrectYPos(rRectangle.Y * oRP.PixelsPerUnitOfMeasurment,
                oRP.TotalCanvasHeight) - h - oRP.MarginPixelsTop;

            float originX = oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment;
            float originY = oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment;

            Pen oPen = new Pen((ADrawItems.GetDrawingColor(fHot ? ADrawItems.HotOption.IsSelected : ADrawItems.HotOption.IsNotSelected, cLineColor, oRP)), iLineWidthPrime);
            oPen.DashStyle = new PrimeHelper().ReturnDashStyle(sLineStyle);

            // So this is repeated here in code because setting the rRectangle.Width 
            // shoots through and changes this independently.
            if (sweep == 360) {
                sweep = 359.99F;
            }
            
            // Account for the starting thought process in real life...
            float s = 360 - (this.fStartAngle + sweep);
            // This keeps the sweep in the range 0 to 360 for sweeps above −360. For example, −90
            // becomes 270.
            float sw = ((360 + sweep) % 360);

            var p = new RectangleF(x - originX, y + originY, w, h);            
            Matrix m = new Matrix();

            // The rotation is about the on-screen rectangle centre, matching the model-space
            // rotation in UpdateGP.
            m.RotateAt(this.RotateAngle, new PointF(p.X + (p.Width/2), p.Y + (p.Height/2)), MatrixOrder.Append);
            
            GraphicsPath pathTemp = new GraphicsPath();

            PrimeHelper.AddArcIfValid(pathTemp,p,s,sw);

            pathTemp.Transform(m);

            // Really we END up drawing this as 1 or more line's as these
            // are logically anti-aliased.
            graph.DrawPath(oPen,pathTemp);
            
            return true;
        }

        #endregion

        #region Primes serialization

        /// <summary>
        ///     Procedure to build an XML serialization the represents this prime
        /// </summary>
        /// <param name="myXmlTextWriter">out value that stores the XML serialization</param>
        public override void GetSerialization(XmlWriter myXmlTextWriter) {
            // The invariant culture together with "G9" gives enough digits for every float to
            // round-trip exactly, whatever culture the host runs under.
            IFormatProvider culture = CultureInfo.InvariantCulture;
            myXmlTextWriter.WriteStartElement("DrawEllipticalArc");
            // This version attribute is separate from the binary version constant.
            myXmlTextWriter.WriteAttributeString("version", "1");

            // singles need to be written with sufficient number of significant digits to ensure
            // consistent results when re-reading.

            base.GetSerialization(myXmlTextWriter);

            myXmlTextWriter.WriteStartElement("X", null);
            myXmlTextWriter.WriteAttributeString("value", X.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Y", null);
            myXmlTextWriter.WriteAttributeString("value", Y.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Width", null);
            myXmlTextWriter.WriteAttributeString("value", rRectangle.Width.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Height", null);
            myXmlTextWriter.WriteAttributeString("value", rRectangle.Height.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("RotationAngle", null);
            myXmlTextWriter.WriteAttributeString("value", RotateAngle.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("StartAngle", null);
            myXmlTextWriter.WriteAttributeString("value", StartAngle.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("SweepAngle", null);
            myXmlTextWriter.WriteAttributeString("value", SweepAngle.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineWidth", null);
            myXmlTextWriter.WriteAttributeString("value", LineWidth.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineColor", null);
            myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(LineColor));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineStyle", null);
            myXmlTextWriter.WriteAttributeString("value", LineStyle.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        ///     Procedure to rebuild this prime based upon the XML serialization passed in.  Note that all properties
        ///     will be set to what they should based upon the serialization
        /// </summary>
        /// <param name="node">XmlNode that contains the serialization</param>
        public override void LoadSerialization(XmlNode node) {
            base.LoadSerialization(node);

            var culture = CultureInfo.InvariantCulture;
            if (node.Attributes != null) {
                // A "CultureInfo" attribute on the node overrides the invariant culture, so files
                // written under a local culture can still be parsed.
                var def = node.Attributes.GetNamedItem("CultureInfo");
                if (def != null) {
                    culture = new CultureInfo(def.Value, true);
                }
            }

            XmlNode oNode;
            oNode = node.SelectSingleNode("X");
            var x = float.Parse(MyUtility.GetAttrValue(oNode, 0), culture);
            oNode = node.SelectSingleNode("Y");
            var y = float.Parse(MyUtility.GetAttrValue(oNode, 0), culture);
            oNode = node.SelectSingleNode("Width");
            var w = float.Parse(MyUtility.GetAttrValue(oNode, 0), culture);
            oNode = node.SelectSingleNode("Height");
            var h = float.Parse(MyUtility.GetAttrValue(oNode, 0), culture);
            // The rectangle is set in one step so the path is rebuilt once with all four values.
            // The later property setters rebuild it again.
            Rectangle = new RectangleF(x, y, w, h);
            oNode = node.SelectSingleNode("RotationAngle");
            RotateAngle = float.Parse(MyUtility.GetAttrValue(oNode, 0), culture);
            oNode = node.SelectSingleNode("StartAngle");
            StartAngle = float.Parse(MyUtility.GetAttrValue(oNode, 0), culture);
            oNode = node.SelectSingleNode("SweepAngle");
            SweepAngle = float.Parse(MyUtility.GetAttrValue(oNode, 0), culture);

            oNode = node.SelectSingleNode("LineWidth");
            LineWidth = float.Parse(MyUtility.GetAttrValue(oNode, 0), culture);

            // The colour is read by name from the node itself, not through a single child element
            // as the other fields are.
            LineColor = MyUtility.LoadColorSerialization(node, LineColor, "linecolorname", "LineColor");

            oNode = node.SelectSingleNode("LineStyle");
            LineStyle = short.Parse(MyUtility.GetAttrValue(oNode, 0));
        }

        #endregion
    } // End Class
} // End Namespace
