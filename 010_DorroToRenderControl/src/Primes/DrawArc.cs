using System;
using System.Text;
using System.Drawing;
using System.Xml;
using System.Drawing.Text;
using System.Runtime.Serialization;

namespace DorroTo.RenderControl.Primes
{
    #region DrawArc

    /// <summary>
    /// Summary description for DrawArc.
    /// </summary>
    [Serializable]
    public class DrawArc : ADrawItems, ISerializable, IComparable
    {
        /// <summary>
        /// Increment this number if the class changes from prior versions of the code!
        /// </summary>
        protected const short m_iBinarySerializeVersion = 2;

        protected float
            x1,
            y1,
            x2,
            y2;
       protected double length;

        /// <summary>
        /// The x-coordinate (from the upper right corner) of the "center" of the 'whole' ellipse
        /// </summary>
        protected float xCenter;

        /// <summary>
        /// The y-coordinate (from the upper right corner) of the "center" of the 'whole' ellipse
        /// </summary>
        protected float yCenter;

        /// <summary>
        /// The width of the ellipse defined by this arc.
        /// </summary>
        protected float width;

        /// <summary>
        /// The height of the ellipse defined by this arc.
        /// </summary>
        protected float height;

        protected float linewidth;
        protected double sAngle;
        protected double eAngle;
        protected double sAngleR;
        protected double eAngleR;
        protected float sAngleRaw;
        protected float eAngleRaw;
        protected float xCorner;
        protected float yCorner;

        /// <summary>
        /// The color of this arc.
        /// </summary>
        protected Color linecolor;

        /// <summary>
        /// The style used to draw the arc - for more information, see the helper class RenderControl.Primes.PrimeHelper.
        /// </summary>
        protected short linestyle;

        protected RectangleF rectMe;

        /// <summary>
        /// Used to "group" multiple Primes together.  This is unused by Renderer itself, but only for 
        /// the use of developers to expand upon the object.
        /// </summary>
        protected int group;

		/// <summary>
		/// An ID that is created with 'System.Guid.NewGuid()' on construction.
        /// </summary>
		protected Guid id;

		/// <summary>This property may be used by your application to allow you to have "parent and child" polys, i.e. where a Prime may belong to a larger (composite) Prime.  This property is NOT used by the Renderer </summary>
		protected int polyGroup;

        /// <summary>
        /// Added for V2.6009, this was necesary to provide for when we need to 'loop around' the
        /// start and end drawing angles causes us to be 'Hyper Extended', i.e., when you start at 
        /// 350 degrees and end at 15 degrees, the actual drawing will pass over 360 degrees and 
        /// map correctly, but this property need to be set for the 'hit testing' to work.
        /// </summary>
        protected bool bHyperExtended;

        /// <summary>
        /// Added for VectorDraw 7.0, this tag is user-defined and totally up to you as to how or 
        /// why you use it, the Renderer will never touch this field.
        /// </summary>
        protected object _Tag;

        #region Newly added properties


        /// <summary>
        /// If this approximate helper-line is IsSelected, should we keep the same
        /// color settings or highlight it according to the current Renderer settings
        /// 2011-04-18
        /// </summary>
        public bool KeepColorWhenSelected { get; set; }

        /// <summary>
        /// This property allows me to avoid calling the ".GetType()==typeof(..)" calls, as
        /// inherited objects don't seem to allow for this behavior.  It helps the DrawAll
        /// to allow for only being drawn on orgho or perspective views
        /// </summary>
        public override PrimeTypes PrimeType => PrimeTypes.DrawArc;
        #endregion

        #region Class Construction and Dispose

        /// <summary>
        /// Responsible for gnerating correct settings given a arc within a circle
        /// as a DrawArc object.
        /// </summary>
        /// <param name="NewCenterX"></param>
        /// <param name="NewCenterY"></param>
        /// <param name="NewRadius"></param>
        /// <param name="NewStartAngle"></param>
        /// <param name="NewEndAngle"></param>
        /// <param name="HyperExtended">This is very important, if we are greater than 360deg, then
        /// the renders show an arc BUT the hit-testing uses raw angle comparrison, thus we need to know if we are going over (360deg+)...</param>
        /// <param name="NewLineWidth"></param>
        /// <param name="NewLineColor"></param>
        /// <param name="NewLineStyle"></param>
        /// <returns></returns>
        public static DrawArc GenerateFromAbsoluteStartEndAngles(
            float NewCenterX, float NewCenterY, float NewRadius,
            float NewStartAngle, float NewEndAngle, bool HyperExtended,
            float NewLineWidth, Color NewLineColor, short NewLineStyle)
        {
            // An end angle below 0 or at 360 or more means the arc wraps past 0/360 degrees. In
            // that case the hyper-extended flag is forced on, whatever the caller passed.
            if (NewEndAngle < 0)
            {
                HyperExtended = true;
            }
            else if (NewEndAngle >= 360f)
            {
                HyperExtended = true;
            }

            // Both angles are brought into a single turn here. The wrap can only be detected
            // before this step, which is why the checks above come first.
            NewStartAngle = PrimeHelper.GetAbsoluteAngleInDegrees(NewStartAngle);
            NewEndAngle = PrimeHelper.GetAbsoluteAngleInDegrees(NewEndAngle);

            // For a wrapping arc the end must come numerically after the start, one turn further
            // on. For example, 350 to 15 becomes 350 to 375.
            if (HyperExtended)
            {
                // need to swap, as we are Hyper extending the draw past 360 deg...
                if (NewEndAngle > NewStartAngle)
                {
                    // This swap happens only when the normalised end is already greater than the
                    // start. The larger value then becomes the start before 360 is added to the
                    // end.
                    PrimeHelper.Swap<float>(ref NewStartAngle, ref NewEndAngle);
                }
                NewEndAngle += 360f;
            }

            // The constructor works out HyperExtended again from the raw angles, so the flag
            // computed here has no direct effect on the result.
            return new DrawArc(NewCenterX, NewCenterY, NewRadius
                , NewStartAngle, NewEndAngle
                , NewLineWidth, NewLineColor, NewLineStyle);
        }

        /// <summary>
        /// Used to initialize all fields.  Needed for default public (or protected) constructor.
        /// </summary>
        public DrawArc()
            : this(0f, 0f, 0f, 0, 0, 0f, Color.Black, 0) { }

        /// <summary>
        /// The error flag is true, so any call to this constructor fails at compile time. The
        /// parameterless constructor chains to it, so its arguments must still resolve to this
        /// overload.
        /// </summary>
        [Obsolete("This constructor doesn't correctly populate some properies such as Length and StartAngleRaw. Use the other constructors.", true)]
        public DrawArc(float xCenter, float yCenter, float radius, double startradians, double endradians, float linewidth, Color c, short linestyle)
        {
            this.group = 0;
			this.id = Guid.NewGuid();
			this.polyGroup = 0;
            this.rectMe = (new PrimeHelper()).GetArcWidthHeight(xCenter, yCenter, radius, startradians, endradians);
            float w, h;
            w = radius * 2;
            h = radius * 2;

            this.xCenter = xCenter;
            this.yCenter = yCenter;
            this.xCorner = xCenter - radius;
            this.yCorner = yCenter - radius;
            this.width = w;
            this.height = h;
            this.eAngle = PrimeHelper.ConvertRadiansToDegrees(endradians);
            // This overload takes radians and converts them to degrees, so its mirroring formula
            // differs from RecalculateAngles.
            this.sAngle = 360.0 - PrimeHelper.ConvertRadiansToDegrees(startradians) - this.eAngle;
            this.linewidth = linewidth;
            this.linecolor = c;
            this.linestyle = linestyle == 0 ? (short)5 : linestyle;
        }
        #endregion

        #region Binary serialization

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The version is written first because the reader checks it before it reads anything
            // else.
            writer.WriteOptimized((short)m_iBinarySerializeVersion);
            this.GetBaseSerialization(writer);

            writer.Write(this.xCenter);
            writer.Write(this.yCenter);
            writer.Write(this.xCorner);
            writer.Write(this.yCorner);
            writer.Write(this.width);
            writer.Write(this.height);
            writer.Write(this.linewidth);
            writer.Write(this.sAngle);
            writer.Write(this.eAngle);
            writer.Write(MyUtility.ConvertColorToString(this.linecolor));
            writer.Write(this.linestyle);
            writer.Write(this.rectMe.X);
            writer.Write(this.rectMe.Y);
            writer.Write(this.rectMe.Width);
            writer.Write(this.rectMe.Height);
            writer.Write(this.length);
            writer.Write(this.x1);
            writer.Write(this.y1);
            writer.Write(this.x2);
            writer.Write(this.y2);
            writer.Write(this.sAngleR);
            writer.Write(this.eAngleR);
            writer.Write(this.sAngleRaw);
            writer.Write(this.eAngleRaw);
            // 2008-11-05 ... don't save if we are calculating the hashcode
            writer.Write(this.group);
            writer.Write(this.polyGroup);
            // The id is left out while GeneratingHashCode is set, so two arcs with the same
            // geometry hash the same. A stream written in that mode cannot be read back, because
            // the loader always reads a Guid here.
            if (!this.GeneratingHashCode) writer.Write(this.id);
            writer.Write(this.KeepColorWhenSelected);
            writer.Write(this.HyperExtended);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        





        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // The reader accepts versions from 1 up to the current one. A newer or non-positive
            // version throws before any field is read.
            short iVersion = reader.ReadOptimizedInt16();

            if (iVersion != m_iBinarySerializeVersion)
            {
                if (iVersion <= m_iBinarySerializeVersion && iVersion > 0)
                {
                    // we're okay - can load earlier versions
                }
                else throw new System.Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.ReadBaseSerialization(reader);

            // Fields must be read in exactly the order GetBinarySerialization writes them. The
            // stream carries no field names, so adding or reordering fields means bumping the
            // version.
            this.xCenter = reader.ReadSingle();
            this.yCenter = reader.ReadSingle();
            this.xCorner = reader.ReadSingle();
            this.yCorner = reader.ReadSingle();
            this.width = reader.ReadSingle();
            this.height = reader.ReadSingle();
            this.linewidth = reader.ReadSingle();
            this.sAngle = reader.ReadDouble();
            this.eAngle = reader.ReadDouble();
            // iVersion is passed along so the colour reader can handle older colour encodings.
            this.linecolor = MyUtility.LoadColorSerialization(reader, iVersion, this.linecolor);
            this.linestyle = reader.ReadInt16();
            this.rectMe = new RectangleF(reader.ReadSingle(), reader.ReadSingle(),
                reader.ReadSingle(), reader.ReadSingle());
            this.length = reader.ReadDouble();
            this.x1 = reader.ReadSingle();
            this.y1 = reader.ReadSingle();
            this.x2 = reader.ReadSingle();
            this.y2 = reader.ReadSingle();
            this.sAngleR = reader.ReadDouble();
            this.eAngleR = reader.ReadDouble();
            this.sAngleRaw = reader.ReadSingle();
            this.eAngleRaw = reader.ReadSingle();
            this.group = reader.ReadInt32();
            this.polyGroup = reader.ReadInt32();
            this.id = reader.ReadGuid();
            this.KeepColorWhenSelected = reader.ReadBoolean();
            this.HyperExtended = reader.ReadBoolean();


            // 2009-05-06
            if (!CalledFromParent)
            {
                // nasty new code - close our reader after we're done...
                reader.Close();
            }
        }
        #endregion

        /// <summary>
        /// Helper methods to duplicate an object.
        /// </summary>
        /// <returns></returns>
        public override object Clone()
        {
            return new DrawArc(this);
        }

        /// <summary>
        /// Every field is copied except id, which gets a new Guid so a clone never shares an
        /// identity with its source. _Tag is not copied.
        /// </summary>
        private DrawArc(DrawArc orig)
        {
            bHyperExtended = orig.bHyperExtended;
            eAngle = orig.eAngle;
            eAngleR = orig.eAngleR;
            eAngleRaw = orig.eAngleRaw;
            group = orig.group;
            height = orig.height;
            id = System.Guid.NewGuid();
            KeepColorWhenSelected = orig.KeepColorWhenSelected;
            length = orig.length;
            linecolor = orig.linecolor;
            linestyle = orig.linestyle;
            linewidth = orig.linewidth;
            polyGroup = orig.polyGroup;
            rectMe = orig.rectMe;
            sAngle = orig.sAngle;
            sAngleR = orig.sAngleR;
            sAngleRaw = orig.sAngleRaw;
            width = orig.width;
            x1 = orig.x1;
            x2 = orig.x2;
            xCenter = orig.xCenter;
            xCorner = orig.xCorner;
            y1 = orig.y1;
            y2 = orig.y2;
            yCenter = orig.yCenter;
            yCorner = orig.yCorner;
            // FillClone copies the base-class state. It runs last, after this class's fields are
            // set.
            orig.FillClone(this);
        }

        #region Compare methods

        public int ComparePointsTo(object obj)
        {
            int iRet = -1;

            if (obj is DrawArc)
            {
                DrawArc dl = (DrawArc)obj;
                // This overload uses a fixed tolerance of 0.004 drawing units.
                return this.ComparePointsTo(dl, 0.004f);
            }

            return iRet;
        }

        /// <summary>
        /// Helper method to ignore the Color stuff completely.
        /// </summary>
        /// <param name="input"></param>
        /// <param name="tolerance"></param>
        /// <returns></returns>
        public int ComparePointsTo(DrawArc input, float tolerance)
        {
            // The method returns 0 for a match and -1 otherwise. It never returns a positive
            // value, so it only reports equality and cannot be used to sort.
            int iRet = -1;
            if (input != null)
            {
                bool bCenter = false;
                // The centres must match within the tolerance before the endpoints are checked.
                if ((Math.Abs(input.CenterX - CenterX) < tolerance)
                    && (Math.Abs(input.CenterY - CenterY) < tolerance))
                {
                    bCenter = true;
                }
                else
                {
                    return iRet;
                }

                bool bAPoint = false;
                // Each endpoint may match either endpoint of the other arc. That way an arc and
                // the same arc with its direction reversed count as equal.
                if ((Math.Abs(input.X1 - X1) < tolerance && Math.Abs(input.Y1 - Y1) < tolerance)
                    || (Math.Abs(input.X1 - X2) < tolerance && Math.Abs(input.Y1 - Y2) < tolerance))
                {
                    bAPoint = true;
                }

                bool bBPoint = false;
                if ((Math.Abs(input.X2 - X1) < tolerance && Math.Abs(input.Y2 - Y1) < tolerance)
                    || (Math.Abs(input.X2 - X2) < tolerance && Math.Abs(input.Y2 - Y2) < tolerance))
                {
                    bBPoint = true;
                }



                if (bCenter && bAPoint && bBPoint)
                {
                    iRet = 0;
                }
            }
            return iRet;
        }

        /// <summary>
        /// Our 'CompareTo' method, ignoring Color differences
        /// </summary>
        /// <param name="obj">Must be a DrawArc object</param>
		/// <remarks>This really duplicates functionality with the GetHashCode methods, we should consider depricating it.  The purpose of this method is that it allows you
		/// to see "WHAT" has changed instead of just failing to compare equal...</remarks>
        /// <returns></returns>
        public int CompareTo(object obj)
        {
            // assume we're identical
            int iRet = 0;
            if (obj is DrawArc)
            {
                DrawArc da = (DrawArc)obj;
                // Any difference gives -1, and a match or a non-DrawArc argument gives the pair 0
                // or -1. This breaks the ordering contract of IComparable. Unlike the summary
                // says, the line colour is compared.
                if (this.CenterX != da.CenterX) iRet = -1;
                else if (this.CenterY != da.CenterY) iRet = -1;
                else if (this.CornerX != da.CornerX) iRet = -1;
                else if (this.CornerY != da.CornerY) iRet = -1;
                else if (Math.Round(da.EndAngle) != Math.Round(this.EndAngle)) iRet = -1;
                else if (this.EndAngleR != da.EndAngleR) iRet = -1;
                else if (this.EndAngleRaw != da.EndAngleRaw) iRet = -1;
                else if (this.Group != da.Group) iRet = -1;
                else if (this.PolyGroup != da.PolyGroup) iRet = -1;
                else if (this.Height != da.Height) iRet = -1;
                else if (this.Length != da.Length) iRet = -1;
                else if (this.LineColor.ToArgb() != da.LineColor.ToArgb()) iRet = -1;
                else if (this.LineStyle != da.LineStyle) iRet = -1;
                else if (this.LineWidth != da.LineWidth) iRet = -1;
                else if (this.StartAngle != da.StartAngle) iRet = -1;
                else if (this.StartAngleR != da.StartAngleR) iRet = -1;
                else if (this.StartAngleRaw != da.StartAngleRaw) iRet = -1;
                else if (this.Width != da.Width) iRet = -1;
                else if (this.X1 != da.X1) iRet = -1;
                else if (this.X2 != da.X2) iRet = -1;
                else if (this.xCenter != da.xCenter) iRet = -1;
                else if (this.xCorner != da.xCorner) iRet = -1;
                else if (this.Y1 != da.Y1) iRet = -1;
                else if (this.Y2 != da.Y2) iRet = -1;
                else if (this.yCenter != da.yCenter) iRet = -1;
                else if (this.yCorner != da.yCorner) iRet = -1;
            }
            else iRet = -1;
            return iRet;
        }
        #endregion

        #region Serialization

        /// <summary>
        /// The fields up to rectMe are required. A missing key throws from GetValue. Later keys are
        /// optional, and each one falls back to a value derived from fields already read.
        /// </summary>
        protected DrawArc(SerializationInfo info, StreamingContext c) : base(info, c)
        {
            Object o;
            // x
            o = info.GetValue("xCenter", typeof(float));
            this.xCenter = (float)o;

            // y
            o = info.GetValue("yCenter", typeof(float));
            this.yCenter = (float)o;

            // width
            o = info.GetValue("width", typeof(float));
            this.width = (float)o;

            // height
            o = info.GetValue("height", typeof(float));
            this.height = (float)o;

            // linewidth
            o = info.GetValue("linewidth", typeof(float));
            this.linewidth = (float)o;

            // startangle
            o = info.GetValue("sAngle", typeof(double));
            this.sAngle = (double)o;

            // endangle
            o = info.GetValue("eAngle", typeof(double));
            this.eAngle = (double)o;

            // x2
            o = info.GetValue("xCorner", typeof(float));
            this.xCorner = (float)o;

            // y2
            try
            {
                o = info.GetValue("yCorner", typeof(float));
                this.yCorner = (float)o;
            }
            catch
            {
                // The fallback rebuilds the corner from the centre and half the height, so this
                // key needs the centre and height already loaded.
                this.yCorner = this.yCenter - this.height / 2f;
            }

            // outline color
            o = info.GetValue("linecolor", typeof(Color));
            this.linecolor = (Color)(o);

            // line style
            o = info.GetValue("linestyle", typeof(short));
            this.linestyle = (short)o;

            // rectMe
            o = info.GetValue("rectMe", typeof(RectangleF));
            this.rectMe = (RectangleF)o;

            #region New in V4.0M.2, backward compatible
            try
            {
                o = info.GetValue("length", typeof(double));
                this.length = (double)o;
            }
            catch
            {
                // CalculateLength needs height and eAngle, and both are already read at this
                // point.
                this.length = this.CalculateLength();
            }

            try
            {
                o = info.GetValue("x1", typeof(float));
                this.x1 = (float)o;
            }
            catch
            {
                // These fallbacks use sAngleRaw and eAngleRaw before those fields are read further
                // down. They always see the field's default value here, which is 0.
                x1 = (float)(height / 2f
                    * Math.Cos(sAngleRaw * 0.0174532925)
                    + xCenter);
            }

            try
            {
                o = info.GetValue("y1", typeof(float));
                this.y1 = (float)o;
            }
            catch
            {
                y1 = (float)(height / 2f
                    * Math.Sin(sAngleRaw * 0.0174532925)
                    + yCenter);
            }

            try
            {
                o = info.GetValue("x2", typeof(float));
                this.x2 = (float)o;
            }
            catch
            {
                x2 = (float)(height / 2f
                    * Math.Cos(eAngleRaw * 0.0174532925)
                    + xCenter);
            }

            try
            {
                o = info.GetValue("y2", typeof(float));
                this.y2 = (float)o;
            }
            catch
            {
                y2 = (float)(height / 2f
                    * Math.Sin(eAngleRaw * 0.0174532925)
                    + yCenter);
            }

            try
            {
                o = info.GetValue("sAngleR", typeof(double));
                this.sAngleR = (double)o;
            }
            catch
            {
                // The radian fallbacks are taken from the degree angles that were read earlier.
                sAngleR = PrimeHelper.ConvertDegreesToRadians(sAngle);
            }

            try
            {
                o = info.GetValue("eAngleR", typeof(double));
                this.eAngleR = (double)o;
            }
            catch
            {
                eAngleR = PrimeHelper.ConvertDegreesToRadians(eAngle);
            }

            try
            {
                o = info.GetValue("eAngleRaw", typeof(float));
                this.eAngleRaw = (float)o;
            }
            catch
            {
                eAngleRaw = 0f;
            }

            try
            {
                o = info.GetValue("sAngleRaw", typeof(float));
                this.sAngleRaw = (float)o;
            }
            catch
            {
                sAngleRaw = 0f;
            }

            try
            {
                o = info.GetValue("group", typeof(int));
                this.group = (int)o;
            }
            catch
            {
                group = 0;
            }

            try
            {
                o = info.GetValue("polyGroup", typeof(int));
                this.polyGroup = (int)o;
            }
            catch
            {
                polyGroup = 0;
            }

            try
            {
                o = info.GetValue("ID", typeof(string));
                // The id is stored as a string, matching GetObjectData. If it is missing or cannot
                // be parsed, a new Guid is created.
                this.id = new System.Guid((string)o);
            }
            catch
            {
                id = System.Guid.NewGuid();
            }
            #endregion
        }

        /// <summary>
        /// KeepColorWhenSelected and HyperExtended are not written here, so this path loses them.
        /// The key names must stay in step with the deserialisation constructor.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // x
            info.AddValue("xCenter", this.xCenter);
            // y
            info.AddValue("yCenter", this.yCenter);
            // width
            info.AddValue("width", this.width);
            // height
            info.AddValue("height", this.height);
            // linewidth
            info.AddValue("linewidth", this.linewidth);
            // startangle
            info.AddValue("sAngle", this.sAngle);
            // endangle
            info.AddValue("eAngle", this.eAngle);
            // x2
            info.AddValue("xCorner", this.xCorner);
            // y2
            info.AddValue("yCorner", this.yCorner);
            // outline color
            info.AddValue("linecolor", this.linecolor);            
            // line style
            info.AddValue("linestyle", this.linestyle);
            // rectMe
            info.AddValue("rectMe", this.rectMe);

            #region New in V4.0m.2
            info.AddValue("length", this.length);
            info.AddValue("x1", this.x1);
            info.AddValue("y1", this.y1);
            info.AddValue("x2", this.x2);
            info.AddValue("y2", this.y2);
            info.AddValue("sAngleR", this.sAngleR);
            info.AddValue("eAngleR", this.eAngleR);
            info.AddValue("sAngleRaw", this.sAngleRaw);
            info.AddValue("eAngleRaw", this.eAngleRaw);
            info.AddValue("group", this.group);
            info.AddValue("polyGroup", this.polyGroup);
            // The id is saved as a string so the reader can parse it with new Guid(string).
            info.AddValue("ID", this.id.ToString());
            #endregion
        }    

        #endregion

        #region Length functions

        /// <summary>
        /// Returns the length of the annotation's parent arc.
        /// </summary>
        public double Length
        {
            get { return length; }
            set { length = value; }
        }

        /// <summary>
        /// The result is the circumference times sweep / 360. For example, radius 10 with a
        /// 90-degree sweep gives 2*pi*10*0.25, about 15.71. Math.Abs keeps a negative sweep from
        /// giving a negative length. Height stands in for the diameter.
        /// </summary>
        public double CalculateLength()
        {
            return Math.Abs(
                Math.PI * 2 /* circle */
                * height / 2
                * (eAngle / 360)
                );
        }

        #endregion



        #region Properties
        public override float X1
        {
            get { return x1; }
            set { x1 = value; }
        }

        public override float Y1
        {
            get { return y1; }
            set { y1 = value; }
        }

        public override float X2
        {
            get { return x2; }
            set { x2 = value; }
        }

        public override float Y2
        {
            get { return y2; }
            set { y2 = value; }
        }

		/// <summary>
		/// The x-coordinate (from the upper right corner) of the "center" of the 'whole' ellipse
		/// <para>The distance is measured from the top right corner of the canvas I believe.</para></summary>
		public float CenterX
        {
            get { return this.xCenter; }
            set { this.xCenter = value; }
        }

		/// <summary>
		/// The y-coordinate (from the upper right corner) of the "center" of the 'whole' ellipse
		/// <para>The distance is measured from the top right corner of the canvas I believe.</para></summary>
		public float CenterY
        {
            get { return this.yCenter; }
            set { this.yCenter = value; }
        }

        public float Width
        {
            get { return this.width; }
            set { this.width = value; }
        }

        public float Height
        {
            get { return this.height; }
            set { this.height = value; }
        }

        public float LineWidth
        {
            get { return this.linewidth; }
            set { this.linewidth = value; }
        }

        public float CornerX
        {
            get { return this.xCorner; }
            set { this.xCorner = value; }
        }

        public float CornerY
        {
            get { return this.yCorner; }
            set { this.yCorner = value; }
        }

		/// <summary>Please use the StartAngleR property instead!  This property is a duplicate of the StartAngleR.</summary>
		public double StartAngle
        {
            get { return this.sAngle; }
            set { this.sAngle = value; }
        }

		/// <summary>Please use the EndAngleR property instead!  This property is a duplicate of the EndAngleR.</summary>
		public double EndAngle
        {
            get { return this.eAngle; }
            set { this.eAngle = value; }
        }

        public double StartAngleR
        {
            get { return this.sAngleR; }
            set { this.sAngleR = value; }
        }

        public double EndAngleR
        {
            get { return this.eAngleR; }
            set { this.eAngleR = value; }
        }

        public float StartAngleRaw
        {
            get { return this.sAngleRaw; }
            set { this.sAngleRaw = value; }
        }

        public float EndAngleRaw
        {
            get { return this.eAngleRaw; }
            set { this.eAngleRaw = value; }
        }

        public short LineStyle
        {
            get { return this.linestyle; }
            set { this.linestyle = value; }
        }

		public Color LineColor
        {
            get { return this.linecolor; }
            set { this.linecolor = value; }
        }

        public Guid ID
        {
            get { return this.id; }
            set { this.id = value; }
        }

        public int Group
        {
            get { return this.group; }
            set { this.group = value; }
        }

        public int PolyGroup
        {
            get { return this.polyGroup; }
            set { this.polyGroup = value; }
        }

        /// <summary>
        /// Returns the RectangleF that describes this arc at its extents
        /// </summary>
        public RectangleF RectF
        {
            get { return this.rectMe; }
            set { this.rectMe = value; }
        }

        /// <summary>
        /// Added for V2.6009, this was necesary to provide for when we need to 'loop around' the
        /// start and end drawing angles causes us to be 'Hyper Extended', i.e., when you start at 
        /// 350 degrees and end at 15 degrees, the actual drawing will pass over 360 degrees and 
        /// map correctly, but this property need to be set for the 'hit testing' to work.
        /// </summary>
        public bool HyperExtended
        {
            get { return this.bHyperExtended; }
            set
            {
                // Assigning the same value does nothing, so any code added later for an actual
                // change runs only when the value really changes.
                if (this.bHyperExtended != value)
                {
                    this.bHyperExtended = value;
                }
            }
        }
        #endregion



        #region Constructors
        public DrawArc(float xCenter, float yCenter, float radius, float startangle, float endangle)
            : this(xCenter, yCenter, radius, startangle, endangle, 0f, Color.Black, 0)
        { }

        public DrawArc(float xCenter, float yCenter, float radius, int startangle, int endangle, float linewidth, Color c, short linestyle) 
            : this(xCenter, yCenter, radius, Convert.ToSingle(startangle), Convert.ToSingle(endangle), linewidth, c, linestyle)
        { }


		/// <summary>
		/// This 'main' constructor sets all the 'guts' of the class.  
		/// </summary>
		/// <param name="xCenter"></param>
		/// <param name="yCenter"></param>
		/// <param name="radius"></param>
		/// <param name="startangle"></param>
		/// <param name="endangle"></param>
		/// <param name="linewidth"></param>
		/// <param name="c"></param>
		/// <param name="linestyle"></param>
		public DrawArc(float xCenter, float yCenter, float radius, float startangle, float endangle, float linewidth, Color c, short linestyle)
        {
            this.id = Guid.NewGuid();
            this.group = 0;
			this.polyGroup = 0;
            // The angles must be stored before anything else. CalculateLength reads eAngle, and
            // GetArcBounds and RecalculateHyperExtended read the stored angle fields.
            RecalculateAngles(startangle, endangle);
            float w, h;
            w = radius * 2;
            h = radius * 2;

            this.xCenter = xCenter;
            this.yCenter = yCenter;
            this.xCorner = xCenter - radius;
            this.yCorner = yCenter - radius;
            this.width = w;
            this.height = h;
            // 0.0174532925 is pi/180, the conversion from degrees to radians. The endpoints come
            // from the raw angles, before any mirroring.
            this.x1 = (float)(radius *
                Math.Cos(startangle * 0.0174532925) + xCenter);
            this.y1 = (float)(radius *
                Math.Sin(startangle * 0.0174532925) + yCenter);
            this.x2 = (float)(radius *
                Math.Cos(endangle * 0.0174532925) + xCenter);
            this.y2 = (float)(radius *
                Math.Sin(endangle * 0.0174532925) + yCenter);
            // The length must come after height is set, because CalculateLength uses height / 2 as
            // the radius.
            this.length = this.CalculateLength();
            // GetArcBounds receives this object, so every geometry field has to be filled in
            // before this call.
            this.rectMe = (new PrimeHelper()).GetArcBounds(this);
            this.linewidth = linewidth;
            this.linecolor = c;
            // A line style of 0 is replaced with 5, so a stored style is never 0 when it comes
            // through the constructors.
            this.linestyle = linestyle == 0 ? (short)5 : linestyle;
            this.RecalculateHyperExtended();
        }

        private void RecalculateAngles(float startangle, float endangle)
        {
            this.sAngleRaw = startangle;
            this.eAngleRaw = endangle;
            // The sweep is mirrored because the drawing flips Y, so the arc is laid out from the
            // raw end angle going the other way. Raw 30 to 120 gives sAngle 240 and a sweep of 90,
            // which covers 240 to 330.
            this.sAngle = 360.0 - (double)endangle;
            // EndAngle holds the sweep, not an absolute end: raw 30 to 120 gives eAngle 90.
            // StartAngle is 360 minus the raw end, so 120 gives 240. It is measured from the far
            // end of the arc, not from the raw start.
            this.eAngle = endangle - (double)startangle;
            this.sAngleR = PrimeHelper.ConvertDegreesToRadians(this.sAngle);
            this.eAngleR = PrimeHelper.ConvertDegreesToRadians(this.eAngle);
        }

        public void RecalculateHyperExtended()
        {
            float newStartAngle = this.StartAngleRaw;
            float newEndAngle = this.EndAngleRaw;

            PrimeHelper.SimplifyArcAnglesInDegrees(ref newStartAngle, ref newEndAngle);

            // The arc counts as hyper-extended when its simplified end lands at or beyond 360
            // degrees. Hit-testing compares raw angles and relies on this flag for arcs that cross
            // 0.
            this.HyperExtended = (newEndAngle >= 360f);
        }

        /// <summary>
        /// Properly typed radius, radius of the ELLIPSE I believe it 'belongs' to.
        /// </summary>
        public float Radius
        {
            get
            {
                // The radius comes from height alone. For an ellipse with a different width, this
                // is half the vertical axis.
                return this.height / 2;
            }
        }
        #endregion

        public override RectangleF GetThisPrimeRect()
        {
            return rectMe;
        }


        /// <summary>
        /// Better bounds for the overall "arc" (the rectMe fields merely shows the rect to 
        /// draw the shortest side in for the overall ellipse)
        /// </summary>
        /// <returns></returns>
        public RectangleF GetThisPrimeBounds()
        {
            // Unlike RectF, these bounds are recalculated from the current fields on every call.
            return new PrimeHelper().GetArcBounds(this);
        }


        #region Render methods
        public override void DrawThisPrimeDXF(ref System.Text.StringBuilder sb, string LayerName)
        {
            float theRadius = this.width / 2;
            // This undoes the mirroring from RecalculateAngles and recovers the raw start angle.
            // sAngle 240 with sweep 90 gives 360 - 240 - 90 = 30, which is the raw start passed to
            // the constructor.
            double theSAngle = 360.0 - this.sAngle - this.eAngle;

            // 2008-12-23
            string sSection =
                "  0\nARC\n  8\n" + LayerName + "\n";
            // The "Glass" and "Internal Grille" layers get a fixed colour index, 1 and 2 in that
            // order. Every other layer maps the line colour to an ACI value.
            if (LayerName.IndexOf("Glass")>-1)
            { 
                // highlight these...    
                sSection += " 62\n"+1.ToString()+"\n";
            }
            else if (LayerName=="Internal Grille")
            { 
                sSection += " 62\n"+2.ToString()+"\n";
            }            
            else sSection += " 62\n" + MyUtility.Color2ACI(this.linecolor) + "\n";
            sb.Append(sSection);
            // Adding the sweep gives the raw end angle, so 30 + 90 = 120. A hyper-extended arc can
            // end past 360 in this field.
            double theEAngle = theSAngle + this.eAngle;

            // A negative sweep would put the end before the start. Swapping keeps group 50 at or
            // below group 51.
            if (theSAngle > theEAngle)
            {
                // switch things...
                double iSwap = theSAngle;
                theSAngle = theEAngle;
                theEAngle = iSwap;
            }

            // The numbers go through ToString() with the invariant culture, so the DXF text always
            // uses a period as the decimal mark.
            IFormatProvider dxfCulture = System.Globalization.CultureInfo.InvariantCulture;
            sb.Append(" 10\n" + this.xCenter.ToString(dxfCulture) + "\n 20\n"
                + this.yCenter.ToString(dxfCulture) + "\n 40\n" + theRadius.ToString(dxfCulture) + "\n 50\n"
                + theSAngle.ToString(dxfCulture) + "\n 51\n" + theEAngle.ToString(dxfCulture) + "\n"
            );
        }

        /// <summary>
        /// Draws us into a Graphics object...
        /// </summary>
        /// <param name="graph">The Graphics object we are drawing into</param>
        /// <param name="oRP">The RenderParams (common from the Renderer)</param>
        /// <param name="fHot">The Hot-Tracking mode (whether we are in HotTrack or not, determines whether we draw highlighted dots or not)</param>
        /// <returns>a boolean value indicating if the draw was successful or not</returns>
        public override bool DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, bool fHot)
        {
            if (oRP.UseSmoothing)
            {
                graph.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;
            }

            float x, y, startx, starty, w, h, iWidth;

            w = this.width * oRP.PixelsPerUnitOfMeasurment;
            h = this.height * oRP.PixelsPerUnitOfMeasurment;
		    // A line width of 0 means a 1-pixel pen. Any other width is scaled by
		    // PixelsPerUnitOfMeasurment.
		    iWidth = this.linewidth == 0f ? 1f : this.linewidth * oRP.PixelsPerUnitOfMeasurment;
            
            // used to be x1 and y1, but it should be corner but that 
            // didn't work for semi-circles for some reason
            x = this.xCorner * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;

            // ReturnCorrectYPos flips the Y axis against the canvas height. Subtracting h
            // afterwards moves from the bottom edge of the bounding box to its top, which is what
            // GDI+ expects.
            y = ((new PrimeHelper()).ReturnCorrectYPos(yCorner * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - h) - oRP.MarginPixelsTop;

            startx = oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment;
            starty = oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment;

            Pen oPen = new Pen(ADrawItems.GetDrawingColor(
                fHot ? (KeepColorWhenSelected ? HotOption.SelectedButDisplaysAsUnselected : HotOption.IsSelected) 
                : HotOption.IsNotSelected, this.linecolor, oRP), iWidth);
            
            // The pen is never disposed in this method.
            oPen.DashStyle = new PrimeHelper().ReturnDashStyle(this.linestyle);

            // IsValid values
            if ((w > 0) && (h > 0))
            {
                RectangleF drawarc = new RectangleF(x - startx, y + starty, w, h);

                try
                {
                    // GDI+ angles run clockwise in degrees. The mirrored sAngle and the eAngle
                    // sweep are passed straight through.
                    PrimeHelper.DrawArcIfValid(graph, oPen, drawarc
                        , Convert.ToSingle(this.sAngle), Convert.ToSingle(this.eAngle));
                }
                catch 
				{
				// Sometimes we can't draw the prime if we're not 'Valid'
				}
            }

            // This returns true even when nothing was drawn or the draw threw an exception.
            return true;
        }
        #endregion

        #region Serialization stuff

		/// <summary>
		/// Used to "persist" (save) the object to the XmlWriter
		/// </summary>
		/// <param name="myXmlTextWriter"></param>
		public override void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // The invariant culture, together with G9 for floats and G17 for doubles, lets values
            // round-trip exactly and independently of the machine's locale.
            IFormatProvider myCultureInfo = System.Globalization.CultureInfo.InvariantCulture;
            myXmlTextWriter.WriteStartElement("DrawArc"); // DrawArc
            myXmlTextWriter.WriteAttributeString("version", "1");
            base.GetSerialization(myXmlTextWriter); // the primes ADrawItem part

            // x
            myXmlTextWriter.WriteStartElement("xCenter"); // xCenter
            myXmlTextWriter.WriteAttributeString("value",
                this.xCenter.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // xCenter
            // y
            myXmlTextWriter.WriteStartElement("yCenter"); // yCenter
            myXmlTextWriter.WriteAttributeString("value",
                this.yCenter.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // yCenter
            // x
            myXmlTextWriter.WriteStartElement("xCorner"); // xCorner
            myXmlTextWriter.WriteAttributeString("value",
                this.xCorner.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // xCorner
            // y
            myXmlTextWriter.WriteStartElement("yCorner"); // yCorner
            myXmlTextWriter.WriteAttributeString("value",
                this.yCorner.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // yCorner

            // width
            myXmlTextWriter.WriteStartElement("width"); // width
            myXmlTextWriter.WriteAttributeString("value",
                this.width.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // width
            // height
            myXmlTextWriter.WriteStartElement("height"); // height
            myXmlTextWriter.WriteAttributeString("value",
                this.height.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // height
            // linewidth
            myXmlTextWriter.WriteStartElement("linewidth"); // linewidth
            myXmlTextWriter.WriteAttributeString("value",
                this.linewidth.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // linewidth
            // startangle
            myXmlTextWriter.WriteStartElement("startangle"); // startangle
            myXmlTextWriter.WriteAttributeString("value",
                this.sAngle.ToString("G17", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // startangle
            // endangle
            myXmlTextWriter.WriteStartElement("endangle"); // endangle
            myXmlTextWriter.WriteAttributeString("value",
                this.eAngle.ToString("G17", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // endangle

            // outline color
            myXmlTextWriter.WriteStartElement("linecolor"); // linecolor
            myXmlTextWriter.WriteAttributeString("value",
                MyUtility.ConvertColorToString(this.linecolor));
            myXmlTextWriter.WriteEndElement(); // linecolor

            // line style
            myXmlTextWriter.WriteStartElement("linestyle"); // linestyle
            myXmlTextWriter.WriteAttributeString("value",
                this.linestyle.ToString());
            myXmlTextWriter.WriteEndElement(); // linestyle

            // rectMe ... just output it...
            myXmlTextWriter.WriteStartElement("rectMe"); // rectMe
            // The rectangle is written into an open attribute by a helper, so this start and end
            // pair must stay around that call.
            myXmlTextWriter.WriteStartAttribute("value"); // -dim1
            MyUtility.ConvertRectFToString(this.rectMe, myCultureInfo,
                myXmlTextWriter);
            myXmlTextWriter.WriteEndAttribute(); // -dim1
            myXmlTextWriter.WriteEndElement(); // rectMe


            #region New in V4.0m.2
            myXmlTextWriter.WriteStartElement("length"); // length
            myXmlTextWriter.WriteAttributeString("value",
                this.length.ToString("G17", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // length

            myXmlTextWriter.WriteStartElement("x1"); // x1
            myXmlTextWriter.WriteAttributeString("value",
                this.x1.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // x1

            myXmlTextWriter.WriteStartElement("y1"); // y1
            myXmlTextWriter.WriteAttributeString("value",
                this.y1.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // y1

            myXmlTextWriter.WriteStartElement("x2"); // x2
            myXmlTextWriter.WriteAttributeString("value",
                this.x2.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // x2

            myXmlTextWriter.WriteStartElement("y2"); // y2
            myXmlTextWriter.WriteAttributeString("value",
                this.y2.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // y2

            myXmlTextWriter.WriteStartElement("sAngleR"); // sAngleR
            myXmlTextWriter.WriteAttributeString("value",
                this.sAngleR.ToString("G17", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // sAngleR

            myXmlTextWriter.WriteStartElement("eAngleR"); // eAngleR
            myXmlTextWriter.WriteAttributeString("value",
                this.eAngleR.ToString("G17", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // eAngleR

            myXmlTextWriter.WriteStartElement("sAngleRaw"); // sAngleRaw
            myXmlTextWriter.WriteAttributeString("value",
                this.sAngleRaw.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // sAngleRaw

            myXmlTextWriter.WriteStartElement("eAngleRaw"); // eAngleRaw
            myXmlTextWriter.WriteAttributeString("value",
                this.eAngleRaw.ToString("G9", myCultureInfo));
            myXmlTextWriter.WriteEndElement(); // eAngleRaw

            myXmlTextWriter.WriteStartElement("group"); // group
            myXmlTextWriter.WriteAttributeString("value", this.group.ToString());
            myXmlTextWriter.WriteEndElement(); // group

            myXmlTextWriter.WriteStartElement("polyGroup"); // polyGroup
            myXmlTextWriter.WriteAttributeString("value", this.polyGroup.ToString());
            myXmlTextWriter.WriteEndElement(); // polyGroup

            myXmlTextWriter.WriteStartElement("ID"); // id
            myXmlTextWriter.WriteAttributeString("value", 
                this.id.ToString());
            myXmlTextWriter.WriteEndElement(); // id

            #region New in V6.5 Patch
            // This element is written only when the flag is true. The loader reads a missing
            // element as false.
            if (KeepColorWhenSelected)
            {
                myXmlTextWriter.WriteStartElement("KeepColorWhenSelected");
                myXmlTextWriter.WriteAttributeString("value",
                    KeepColorWhenSelected.ToString());
                myXmlTextWriter.WriteEndElement();
            }
            #endregion
            #endregion

            myXmlTextWriter.WriteStartElement("HyperExtended"); // HyperExtended
            myXmlTextWriter.WriteAttributeString("value", this.HyperExtended.ToString());
            myXmlTextWriter.WriteEndElement(); // HyperExtended


            myXmlTextWriter.WriteEndElement(); // DrawArc
        }

		/// <summary>
		/// Used to "fill" the Prime object with the values saved with an "XmlNode"...
		/// </summary>
		/// <param name="node"></param>
		public override void LoadSerialization(XmlNode node)
        {
            base.LoadSerialization(node); // Load ADrawItems stuff

            IFormatProvider myCultureInfo =
                System.Globalization.CultureInfo.InvariantCulture;

            XmlNode temp;

            // A CultureInfo attribute on the node replaces the invariant culture for every parse
            // that follows. It supports files written in a local format.
            if (node.Attributes != null)
            {
                temp = node.Attributes.GetNamedItem("CultureInfo");
                if (temp != null) myCultureInfo =
                    new System.Globalization.CultureInfo(temp.Value, true);
            }

            // x
            temp = node.SelectSingleNode("xCenter");
            // The elements up to rectMe are required, and a missing node makes the parse fail. The
            // ones after it are optional and keep their current value when absent.
            this.xCenter = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            // y
            temp = node.SelectSingleNode("yCenter");
            this.yCenter = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            // xCorner
            temp = node.SelectSingleNode("xCorner");
            this.xCorner = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            // yCorner
            temp = node.SelectSingleNode("yCorner");
            this.yCorner = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            // width
            temp = node.SelectSingleNode("width");
            this.width = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            // height
            temp = node.SelectSingleNode("height");
            this.height = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            // linewidth
            temp = node.SelectSingleNode("linewidth");
            this.linewidth = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            // startangle
            temp = node.SelectSingleNode("startangle");
            this.sAngle = double.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            // endangle
            temp = node.SelectSingleNode("endangle");
            this.eAngle = double.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            // outline color
            this.linecolor = MyUtility.LoadColorSerialization(node, this.linecolor,
                "linecolorname", "linecolor");
            // line style
            temp = node.SelectSingleNode("linestyle");
            // The line style, group and polyGroup are parsed without the culture, because they are
            // plain integers.
            this.linestyle = short.Parse(MyUtility.GetAttrValue(temp, 0));
            // rectMe
            temp = node.SelectSingleNode("rectMe");
            this.rectMe = MyUtility.ConvertStringToRectF(
                MyUtility.GetAttrValue(temp, 0), myCultureInfo);

            #region New in V4.0m.2
            temp = node.SelectSingleNode("length");
            if (temp != null)
            {
                this.length = double.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            }

            temp = node.SelectSingleNode("x1");
            if (temp != null)
            {
                this.x1 = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            }

            temp = node.SelectSingleNode("y1");
            if (temp != null)
            {
                this.y1 = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            }

            temp = node.SelectSingleNode("x2");
            if (temp != null)
            {
                this.x2 = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            }

            temp = node.SelectSingleNode("y2");
            if (temp != null)
            {
                this.y2 = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            }

            temp = node.SelectSingleNode("sAngleR");
            if (temp != null)
            {
                this.sAngleR = double.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            }

            temp = node.SelectSingleNode("eAngleR");
            if (temp != null)
            {
                this.eAngleR = double.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            }

            temp = node.SelectSingleNode("sAngleRaw");
            if (temp != null)
            {
                this.sAngleRaw = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            }

            temp = node.SelectSingleNode("eAngleRaw");
            if (temp != null)
            {
                this.eAngleRaw = float.Parse(MyUtility.GetAttrValue(temp, 0), myCultureInfo);
            }

            temp = node.SelectSingleNode("group");
            if (temp != null)
            {
                this.group = int.Parse(MyUtility.GetAttrValue(temp, 0));
            }
            else
            {
                this.group = 0;
            }

            temp = node.SelectSingleNode("polyGroup");
            if (temp != null)
            {
                this.polyGroup = int.Parse(MyUtility.GetAttrValue(temp, 0));
            }
            else
            {
                this.polyGroup = 0;
            }

            temp = node.SelectSingleNode("ID");
            if (temp != null)
            {
                this.id = new System.Guid(MyUtility.GetAttrValue(temp, 0));
            }
            else
            {
                this.id = System.Guid.NewGuid();
            }

            #region New in V6.5 Patch
            temp = node.SelectSingleNode("KeepColorWhenSelected");
            this.KeepColorWhenSelected = (temp != null) ? bool.Parse(MyUtility.GetAttrValue(temp, 0)) : false;
            #endregion
            #endregion

            // If this element is missing, the flag is set to false. It is not recalculated from
            // the loaded angles.
            temp = node.SelectSingleNode("HyperExtended");
            if (temp != null)
            {
                this.HyperExtended = bool.Parse(MyUtility.GetAttrValue(temp, 0));
            }
            else
            {
                // default to 'off'
                this.HyperExtended = false;
            }
        }
        #endregion

		/// <summary>
		/// This property <strong>is part of the Tag implementation</strong> and is made available to you so you can "associate" a 'user type' object with the Prime - note, this "Tag" property is <strong>NOT serialized</strong> and will be lost on 'saving' the object!
		/// </summary>
		public object Tag
        {
            // Tag is not included in any serialisation path or in Clone.
            get { return this._Tag; }
            set { this._Tag = value; }
        }
    }
    #endregion
}
