/*
 * An outlined, optionally filled rectangle set by a corner (X1,Y1) and a width and height in
 * drawing units, with line width, dash style, line color, fill color and fill kind. Every
 * constructor goes through UniveralDrawRectangle, which also turns a line style of 0 into 5.
 * DrawThisPrimeGraphics converts the rectangle to pixels through PrimeHelper, fills it unless
 * wire-only, and strokes it. DrawThisPrimeDXF writes its edges as four DXF LINE entities. The
 * fields are saved and restored through three matched pairs: ISerializable, XML, and a binary
 * format at version 2 that still reads version 1.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Xml;

namespace DorroTo.RenderControl.Primes
{
    // ===========================================================================
    /// <summary>
    /// Inherits from generic 'ADrawItems' class
    /// </summary>
    [Serializable()]
    public class DrawRectangle : ADrawItems, ISerializable, IComparable
    {
        // ===========================================================================
        #region Member variables
        // ===========================================================================
        private const short m_iBinarySerializeVersion = 2;
        /// <summary>
        /// Corner in drawing units. X2 and Y2 add width and height to it.
        /// </summary>
        private float p1x;
        private float p1y;
        private float width;
        private float height;
        /// <summary>
        /// In drawing units. A value of 0 means a 1-pixel pen when drawing.
        /// </summary>
        private float linewidth;
        /// <summary>
        /// Dash style code handed to PrimeHelper.ReturnDashStyle. The constructors turn 0 into 5.
        /// </summary>
        private short linestyle;
        private Color linecolor;
        /// <summary>
        /// Fill color. Constructors that take no fill color set Color.Empty.
        /// </summary>
        private Color cFill;
        /// <summary>
        /// Fill kind, handed to ADrawItems.GetFillBrush together with cFill.
        /// </summary>
        private PrimeFill eFill;
        // ===========================================================================
        #endregion Member variables

        // ===========================================================================
        #region GetInfo
        // ===========================================================================
        private void UniveralDrawRectangle(float p1x, float p1y, float width, float height, Color linecolor, short linestyle, 
            float linewidth, PrimeFill eFill, Color cFill)
        {
            // Shared body of every constructor. It assigns all nine fields at once, so no
            // constructor leaves one unset.
            this.p1x = p1x;
            this.p1y = p1y;
            this.width = width;
            this.height = height;
            this.linewidth = linewidth;
            // A style of 0, which is the default parameter value, becomes 5. Only the constructors
            // apply this; the LineStyle setter and the three loaders store whatever value they
            // get.
            this.linestyle = linestyle == 0 ? (short)5 : linestyle;
            this.linecolor = linecolor;
            this.cFill = cFill;
            this.eFill = eFill;
        }

        // ===========================================================================
        #endregion GetInfo

        // ===========================================================================
        #region Constructors
        // ===========================================================================
        public DrawRectangle() : this(0, 0, 0, 0, Color.Black, 0, 0f, PrimeFill.None) { }

        /// <summary>
        /// Outline only: fill kind None and an empty fill color.
        /// </summary>
        public DrawRectangle(float p1x, float p1y, float width, float height, Color linecolor, short linestyle = 0, float linewidth = 0)
        {
            UniveralDrawRectangle(p1x, p1y, width, height, linecolor, linestyle, linewidth, PrimeFill.None, Color.Empty);
        }

        /// <summary>
        /// The parameterless constructor lands here, giving zero size, a black line, style 0 turned
        /// into 5, line width 0 and no fill.
        /// </summary>
        public DrawRectangle(float p1x, float p1y, float width, float height, Color linecolor, short linestyle,
            float linewidth, PrimeFill eFill)
        {
            UniveralDrawRectangle(p1x, p1y, width, height, linecolor, linestyle, linewidth, eFill, Color.Empty);
        }


        /// <summary>
        /// The fill color is given and the fill kind stays None. GetFillBrush receives both.
        /// </summary>
        public DrawRectangle(float p1x, float p1y, float width, float height, Color linecolor, short linestyle, 
            float linewidth, Color cFill)
        {
            UniveralDrawRectangle(p1x, p1y, width, height, linecolor, linestyle, linewidth, PrimeFill.None, cFill);
        }

        /// <summary>
        /// Takes StartX, StartY, Width and Height from the ZALDETIARectangleF. The three overloads
        /// mirror the ones above.
        /// </summary>
        public DrawRectangle(ZALDETIARectangleF rect, Color linecolor, short linestyle, float linewidth)
        {
            UniveralDrawRectangle(rect.StartX, rect.StartY, rect.Width, rect.Height, linecolor, linestyle, linewidth, PrimeFill.None, Color.Empty);
        }

        public DrawRectangle(ZALDETIARectangleF rect, Color linecolor, short linestyle, float linewidth, PrimeFill eFill)
        {
            UniveralDrawRectangle(rect.StartX, rect.StartY, rect.Width, rect.Height, linecolor, linestyle, linewidth, eFill, Color.Empty);
        }


        public DrawRectangle(ZALDETIARectangleF rect, Color linecolor, short linestyle, float linewidth, Color cFill)
        {
            UniveralDrawRectangle(rect.StartX, rect.StartY, rect.Width, rect.Height, linecolor, linestyle, linewidth, PrimeFill.None, cFill);
        }

        // ===========================================================================
        #endregion Constructors

        // ===========================================================================
        #region Member Functions
        // ===========================================================================
        // Identity property
        public override PrimeTypes PrimeType
        {
            get { return PrimeTypes.DrawRectangle; }
        }

        // ===========================================================================
        /// <summary>
        /// Virtual override of the generic GetBinarySerialization that is implemented in subclasses
        /// </summary>
        // ===========================================================================
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Writes the version first, then the base data through GetBaseSerialization, then the
            // fields in the order LoadBinarySerialization reads them. Colors are written as
            // strings and the fill kind as an int.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            GetBaseSerialization(writer);

            writer.Write(p1x);
            writer.Write(p1y);
            writer.Write(width);
            writer.Write(height);
            writer.Write(linewidth);
            writer.Write(linestyle);

            writer.Write(MyUtility.ConvertColorToString(linecolor));
            writer.Write(MyUtility.ConvertColorToString(cFill));
            writer.Write(Convert.ToInt32(this.eFill));

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        // ===========================================================================
        /// <summary>
        /// Virtual override of the generic LoadSerialization that is implemented in subclasses
        /// </summary>
        // ===========================================================================
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iBVer = reader.ReadOptimizedInt16();

            // Accepts any version from 1 up to the current 2. A version of 0, a negative version
            // or a newer version throws before any field is read.
            if (iBVer > m_iBinarySerializeVersion || iBVer <= 0)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            // ++++ Get Base Info
            ReadBaseSerialization(reader);

            p1x = reader.ReadSingle();
            p1y = reader.ReadSingle();
            width = reader.ReadSingle();
            height = reader.ReadSingle();
            linewidth = reader.ReadSingle();
            linestyle = reader.ReadInt16();

            // The stored version and the field's current value are passed to
            // LoadColorSerialization, once for each color.
            linecolor = MyUtility.LoadColorSerialization(reader, iBVer, this.linecolor);
            cFill = MyUtility.LoadColorSerialization(reader, iBVer, this.cFill);
            
            // The int written through Convert.ToInt32 is cast back to PrimeFill.
            eFill = (PrimeFill)reader.ReadInt32();


            // ++++
            if (!CalledFromParent)
            {
                // A nested call leaves the reader open for the caller that owns it.
                reader.Close();
            }

        }
        // ===========================================================================
        /// <summary>
        /// CLONE:  Create a new DrawRectangle from an existing one
        /// </summary>
        /// <returns>New Prime (DrawRectangle)</returns>
        // ===========================================================================
        public override object Clone()
        {
            // Starts from the parameterless constructor, so LineStyle begins as 5 until the copied
            // value overwrites it. All nine fields are copied through properties, and then
            // FillClone receives the copy.
            DrawRectangle newRect = new DrawRectangle();
            newRect.X1 = this.X1;
            newRect.Y1 = this.Y1;
            newRect.Fill = this.Fill;
            newRect.FillPrime = this.FillPrime;
            newRect.Height = this.Height;
            newRect.LineColor = this.LineColor;
            newRect.LineStyle = this.LineStyle;
            newRect.LineWidth = this.LineWidth;
            newRect.Width = this.Width;

            FillClone(newRect);

            return newRect;

        }

        // ===========================================================================
        /// <summary>
        /// Implement CompareTo to determine equality
        /// </summary>
        /// <param name="obj">Object being tested</param>
        /// <returns>0 if the two objects are equal. -1 if they are not</returns>
        // ===========================================================================
        public int CompareTo(object obj)
        {
            // Tests equality only. It returns 0 when fill color, height, line color, line style,
            // line width, width, X1 and Y1 all match, and −1 otherwise. Colors are compared by
            // ARGB value and floats exactly, so 1.0 and 1.0000001 differ.
            int iRtn = 0;
            if (obj is DrawRectangle)
            {
                DrawRectangle rect = (DrawRectangle)obj;
                if (rect.Fill.ToArgb() != this.Fill.ToArgb()) { iRtn = -1; }
                else if (rect.Height != this.Height) { iRtn = -1; }
                else if (rect.LineColor.ToArgb() != this.LineColor.ToArgb()) { iRtn = -1; }
                else if (rect.LineStyle != this.LineStyle) { iRtn = -1; }
                else if (rect.LineWidth != this.LineWidth) { iRtn = -1; }
                else if (rect.Width != this.Width) { iRtn = -1; }
                else if (rect.X1 != this.X1) { iRtn = -1; }
                else if (rect.Y1 != this.Y1) { iRtn = -1; }

            }
            else
                iRtn = -1;

            return iRtn;
        }


        // ===========================================================================
        /// <summary>
        /// Serialization constructor:
        /// All classes must implement this constructor as private.
        /// This calls the base constructor and recreates this classe's instance variables.
        /// <param name="info">Reference to the SerializationInfo needed to reconstitu</param>
        /// <param name="c">Unused</param>
        /// </summary>
        // ===========================================================================
        private DrawRectangle(SerializationInfo info, StreamingContext c)
            : base(info, c)
        {
            // Reads each key that GetObjectData writes. GetValue throws if a key is absent, so
            // data missing any of the nine keys cannot be restored.
            object obj;
            obj = info.GetValue("p1x", typeof(float));
            p1x = (float)obj;

            obj = info.GetValue("p1y", typeof(float));
            p1y = (float)obj;

            obj = info.GetValue("width", typeof(float));
            width = (float)obj;

            obj = info.GetValue("height", typeof(float));
            height = (float)obj;

            obj = info.GetValue("linewidth", typeof(float));
            linewidth = (float)obj;

            obj = info.GetValue("linestyle", typeof(short));
            linestyle = (short)obj;

            obj = info.GetValue("linecolor", typeof(Color));
            linecolor = (Color)obj;

            obj = info.GetValue("cFill", typeof(Color));
            cFill = (Color)obj;

            obj = info.GetValue("eFill", typeof(PrimeFill));
            eFill = (PrimeFill)obj;

        }

        // ===========================================================================
        /// <summary>
        /// Serialization routine for 'DrawRectagle'
        /// </summary>
        /// <param name="info">SerializationInfo Object</param>
        /// <param name="context">Streaming Context Object</param>
        // ===========================================================================
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Key names and types must match the serialization constructor's GetValue calls
            // exactly.
            info.AddValue("p1x", p1x);
            info.AddValue("p1y", p1y);
            info.AddValue("width", width);
            info.AddValue("height", height);
            info.AddValue("linewidth", linewidth);
            info.AddValue("linestyle", linestyle);
            info.AddValue("linecolor", this.linecolor);
            info.AddValue("cFill", this.cFill);
            info.AddValue("eFill", this.eFill);

        }
        // ===========================================================================
        #endregion Member Functions

        // ===========================================================================
        #region Properties
        // ===========================================================================
        // ++++ Address points
        public override float X1
        {
            get 
            { 
                return p1x; 
            }
            set 
            { 
                p1x = value; 
            }
        }

        public override float Y1
        {
            get 
            { 
                return p1y; 
            }
            set 
            { 
                p1y = value; 
            }
        }

        public override float X2
        {
            get 
            { 
                // Derived from the corner and size; for example, X1 5 and width 10 give 15. The
                // setter throws, so change the size through Width.
                return p1x + width; 
            }
            set 
            { 
                throw new NotSupportedException("DrawRectangle does not support setting X2"); 
            }
        }

        public override float Y2
        {
            get 
            { 
                // Derived from Y1 plus height. The setter throws, so change the size through
                // Height.
                return p1y + height; 
            }
            set 
            {
                throw new NotSupportedException("DrawRectangle does not support setting Y2"); 
            }
        }

        public float Width
        {
            get 
            { 
                return width; 
            }
            set 
            { 
                width = value; 
            }
        }


        public float Height
        {
            get 
            { 
                return height; 
            }
            set 
            { 
                height = value; 
            }
        }

        public float LineWidth
        {
            get 
            { 
                return linewidth; 
            }
            set 
            { 
                linewidth = value; 
            }
        }

        public short LineStyle
        {
            get 
            { 
                return linestyle; 
            }
            set 
            { 
                linestyle = value; 
            }
        }

        public Color LineColor
        {
            get 
            { 
                return linecolor; 
            }
            set 
            { 
                linecolor = value; 
            }
        }

        public Color Fill
        {
            get 
            { 
                return cFill; 
            }
            set 
            { 
                cFill = value; 
            }
        }

        public PrimeFill FillPrime
        {
            get 
            { 
                return eFill; 
            }
            set 
            { 
                eFill = value; 
            }
        }
        
        // ===========================================================================
        #endregion Properties

        // ===========================================================================
        #region Private Members
        // ===========================================================================

        public override RectangleF GetThisPrimeRect()
        {
            // The same corner and size as the fields, in drawing units.
            return new RectangleF(p1x, p1y, width, height);
        }

        public override void DrawThisPrimeDXF(ref System.Text.StringBuilder sb, string LayerName)
        {
            // Edges are written in drawing units, with no pixel scaling or Y flip.
            float left, top, right, bottom;

            left = p1x;
            top = p1y;
            right = p1x + width;
            bottom = p1y + height;

            // DXF group codes used here: 0 starts an entity, 8 names the layer, 62 sets a color
            // index, 10/20 give the start point and 11/21 the end point.
            string sHeader = "0\nLINE\n8\n" + LayerName + "\n";

            if (LayerName.IndexOf("Glass") > -1)
            {
                sHeader += "62\n" + 1.ToString() + "\n";
            }
            else if (LayerName == "Internal Grille")
            {
                sHeader += "62\n" + 2.ToString() + "\n";
            }

            sb.Append(sHeader);
            // Four separate LINE entities are written here: top, left, bottom and right. Each
            // entity repeats the header. Numbers use the invariant culture, so the DXF text
            // always has a period as the decimal mark.
            System.IFormatProvider dxfCulture = System.Globalization.CultureInfo.InvariantCulture;
            sb.Append("10\n" + left.ToString(dxfCulture) + "\n" + "20\n" + top.ToString(dxfCulture) + "\n" +
                      "11\n" + right.ToString(dxfCulture) + "\n" + "21\n" + top.ToString(dxfCulture) + "\n");

            sb.Append(sHeader);
            sb.Append("10\n" + left.ToString(dxfCulture) + "\n" + "20\n" + top.ToString(dxfCulture) + "\n" +
                      "11\n" + left.ToString(dxfCulture) + "\n" + "21\n" + bottom.ToString(dxfCulture) + "\n");

            sb.Append(sHeader);
            sb.Append("10\n" + left.ToString(dxfCulture) + "\n" + "20\n" + bottom.ToString(dxfCulture) + "\n" +
                      "11\n" + right.ToString(dxfCulture) + "\n" + "21\n" + bottom.ToString(dxfCulture) + "\n");

            sb.Append(sHeader);
            sb.Append("10\n" + right.ToString(dxfCulture) + "\n" + "20\n" + top.ToString(dxfCulture) + "\n" +
                      "11\n" + right.ToString(dxfCulture) + "\n" + "21\n" + bottom.ToString(dxfCulture) + "\n");
        }


        public override bool DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, bool fHot)
        {
            if (oRP.UseSmoothing == true)
                graph.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality;

            // Example: a line width of 0.5 at 4 pixels per unit gives a 2-pixel pen. A line width
            // of 0 gives a 1-pixel pen whatever the scale.
            float penWidth = (this.linewidth == 0f) ? 1f : this.linewidth * oRP.PixelsPerUnitOfMeasurment;

            // fHot selects the selected-item color through GetDrawingColor for both the pen and
            // the fill brush.
            ADrawItems.HotOption FinalHotOption = (fHot == true) ? ADrawItems.HotOption.IsSelected : ADrawItems.HotOption.IsNotSelected;

            Pen p = new Pen(ADrawItems.GetDrawingColor(FinalHotOption, this.linecolor, oRP), penWidth);
            // The stored style code is mapped to a GDI+ DashStyle by PrimeHelper.
            p.DashStyle = new PrimeHelper().ReturnDashStyle(this.linestyle);

            // The world rectangle is converted to an integer pixel Rectangle. Both the fill and
            // the outline use it.
            Rectangle rectReturn = PrimeHelper.ConvertToPixelCoordinates(new ZALDETIARectangleF(p1x, p1y, width, height), oRP);

            if (!oRP.WireOnly)
            {
                // A rectangle zero pixels wide or tall gets no fill but is still outlined, and
                // wire-only mode skips the fill altogether. A null brush from GetFillBrush also
                // means no fill.
                if ((rectReturn.Width != 0) && (rectReturn.Height != 0))
                {
                    // Fill
                    Brush b = null;
                    b = ADrawItems.GetFillBrush(this.eFill, rectReturn, null, FinalHotOption, oRP, this.cFill);
                    if (b != null)
                    {
                        graph.FillRectangle(b, rectReturn);
                    }
                }
            }

            // draw outline
            graph.DrawRectangle(p, rectReturn);
            // Always returns true.
            return true;
        }
    #endregion Private Members

        public override void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // G9 keeps enough digits for a float to round-trip, and the invariant culture fixes
            // the decimal mark.
            string sFormat = "G9";
            System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("DrawRectangle");
            myXmlTextWriter.WriteAttributeString("version", "1");

            // The base data is written inside the DrawRectangle element, before this class's child
            // elements.
            base.GetSerialization(myXmlTextWriter);

            /* float */
            myXmlTextWriter.WriteStartElement("p1x");
            myXmlTextWriter.WriteAttributeString("value", p1x.ToString(sFormat, provider));
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("p1y");
            myXmlTextWriter.WriteAttributeString("value", p1y.ToString(sFormat, provider));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("width");
            myXmlTextWriter.WriteAttributeString("value", width.ToString(sFormat, provider));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("height");
            myXmlTextWriter.WriteAttributeString("value", height.ToString(sFormat, provider));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("linewidth");
            myXmlTextWriter.WriteAttributeString("value", linewidth.ToString(sFormat, provider));
            myXmlTextWriter.WriteEndElement();

            /* short */
            myXmlTextWriter.WriteStartElement("linestyle");
            // The short is written with ToString() in the current culture, and LoadSerialization
            // parses it the same way.
            myXmlTextWriter.WriteAttributeString("value", linestyle.ToString());
            myXmlTextWriter.WriteEndElement();

            /* color */
            myXmlTextWriter.WriteStartElement("linecolor");
            // Colors are written as strings by MyUtility.ConvertColorToString. They are read back
            // by MyUtility.LoadColorSerialization.
            myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(linecolor));
            myXmlTextWriter.WriteEndElement();

            /* color */
            myXmlTextWriter.WriteStartElement("cFill");
            myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(cFill));
            myXmlTextWriter.WriteEndElement();

            /* enum Fill */
            myXmlTextWriter.WriteStartElement("eFill");
            // The fill kind is written as its integer value, not its name.
            myXmlTextWriter.WriteAttributeString("value", ((int)eFill).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public override void LoadSerialization(XmlNode node)
        {
            base.LoadSerialization(node);

            // ++++ DrawRectangle
            System.Xml.XmlNode nd;

            System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
            // A CultureInfo attribute on the element replaces the invariant culture for the float
            // fields below. The integer fields are parsed without it.
            if (node.Attributes != null)
            {
                nd = node.Attributes.GetNamedItem("CultureInfo");

                if (nd != null)
                    provider = new System.Globalization.CultureInfo(nd.Value, true);
            }

            /* float */
            nd = node.SelectSingleNode("p1x");
            // float.Parse throws on text that is not a number in the chosen culture. A bad value
            // ends the load, with the fields before it already set.
            p1x = float.Parse(MyUtility.GetAttrValue(nd, 0), provider);
            nd = node.SelectSingleNode("p1y");
            p1y = float.Parse(MyUtility.GetAttrValue(nd, 0), provider);

            nd = node.SelectSingleNode("width");
            width = float.Parse(MyUtility.GetAttrValue(nd, 0), provider);

            nd = node.SelectSingleNode("height");
            height = float.Parse(MyUtility.GetAttrValue(nd, 0), provider);

            nd = node.SelectSingleNode("linewidth");
            linewidth = float.Parse(MyUtility.GetAttrValue(nd, 0), provider);

            /* short */
            nd = node.SelectSingleNode("linestyle");
            linestyle = short.Parse(MyUtility.GetAttrValue(nd, 0));

            // The line color gets two element names, linecolorname and linecolor, plus its current
            // value. The fill color gets only cFill.
            this.linecolor = MyUtility.LoadColorSerialization(node, this.linecolor, "linecolorname", "linecolor");
            this.cFill = MyUtility.LoadColorSerialization(node, this.cFill, "cFill", null);
            
            /* enum */
            nd = node.SelectSingleNode("eFill");
            // Parsed as an int and cast to PrimeFill, matching the integer written by
            // GetSerialization.
            eFill = (PrimeFill)int.Parse(MyUtility.GetAttrValue(nd, 0));
            
        }

    } //CLASS - End ==============================================================

}
