/*
 * Holds the settings for a grid (spacing, line width, line style, grid style, dot width and color)
 * as a drawing item, and stores them in three formats: a versioned binary stream through
 * SerializationWriter and SerializationReader, .NET ISerializable, and XML child elements. The
 * grid has no geometry of its own. Its endpoints read as NaN and refuse to be set, its bounding
 * rectangle is empty, and its drawing methods draw nothing and report success. The binary and XML
 * paths write base-class data before the grid fields, and each loader reads them back in that same
 * order.
 */
using System;
using System.Globalization;
using System.Drawing;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;

namespace DorroTo.RenderControl.Primes
{
    [Serializable()]
    public class DrawGrid : ADrawItems, ISerializable, IComparable
    {
        // SEED-Serialization Fields
        private const short m_iBinarySerializeVersion = 2;

        #region Constructor, Private Properties

        /// <summary>
        /// These fields are the grid's only state. Only the public constructor swaps zero values
        /// for defaults. Setters and loaders store whatever they are given, zero and negative
        /// values included.
        /// </summary>
        private float spacing;
        private float linewidth;
        private short linestyle;
        private short gridstyle;
        private short dotwidth;
        private Color linecolor;

        /// <summary>
        /// Default Constructor
        /// </summary>
        public DrawGrid() : this(0, 0, Color.Black, 0, 0, 0) { }
        /// <summary>
        /// Constructor
        /// </summary>
        public DrawGrid(float s, float lw, Color c, short ls, short gs, short dw)
        {
            spacing = s;
            linewidth = lw;
            // A zero line style becomes 5 and a zero dot width becomes 15, so the default
            // constructor produces spacing 0, line width 0, line style 5, grid style 0, dot width
            // 15 and black.
            linestyle = (ls == 0) ? (short)5 : ls;
            gridstyle = gs;
            dotwidth = (dw == 0) ? (short)15 : dw;
            linecolor = c;
        }
        public override PrimeTypes PrimeType
        {
            get { return PrimeTypes.DrawGrid; }
        }

        #endregion

        #region Binary Serialization Methods

        // SEED Serialialization
        protected override Byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // <SEED-Custom-BS>
            // Write out the  version of the data (and Base)
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // Write Out Base class Serialization here
            GetBaseSerialization(writer);

            // The write order here must match the read order in LoadBinarySerialization exactly.
            // The color is written as a string produced by MyUtility rather than as a struct.
            writer.Write(spacing); //-m_iBinarySerializeVersion ==1
            writer.Write(linewidth);
            writer.Write(linestyle);
            writer.Write(gridstyle);
            writer.Write(dotwidth);
            writer.Write(MyUtility.ConvertColorToString(linecolor));

            // </SEED-Custom-BS>
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // <SEED-Custom-BS>
            // Read the version of the data passed to me
            Int16 iVersion;
            // The version read here comes from the value that GetBinarySerialization writes before
            // the base data.
            iVersion = reader.ReadOptimizedInt16();

            if (iVersion != m_iBinarySerializeVersion)
            {
                // Trace: a stored version of 1 or 2 passes, while 3, 0 or a negative value throws
                // the version-mismatch message. Version 1 data is then read with the same field
                // sequence as version 2.
                if (iVersion > m_iBinarySerializeVersion || iVersion <= 0)
                    throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            // Read Out Base class Serialization here
            ReadBaseSerialization(reader);
            //-Version1
            spacing = reader.ReadSingle();
            linewidth = reader.ReadSingle();
            linestyle = reader.ReadInt16();
            gridstyle = reader.ReadInt16();
            dotwidth = reader.ReadInt16();
            // The stored version and the current color are both passed on, so the color reader can
            // fall back on the existing value.
            linecolor = MyUtility.LoadColorSerialization(reader, iVersion, linecolor);

            // The reader is closed only when this is the top-level call. A parent that passed the
            // reader in keeps using it after this method returns.
            if (!CalledFromParent)
                reader.Close();

            // </SEED-Custom-BS>
        }

        #endregion

        #region GetThis, Clone interface

        /// <summary>
        /// Public function to get a copy of me - Not a shallow copy.
        /// </summary>
        public override object Clone()
        {
            // The copy is built through the public constructor, so a source with LineStyle 0 or
            // DotWidth 0 produces a clone with 5 or 15. FillClone then copies the base-class
            // state.
            DrawGrid retVal = new DrawGrid(Spacing, LineWidth, LineColor, LineStyle, GridStyle, DotWidth);
            FillClone(retVal);
            return retVal;
        }
        public int CompareTo(object obj)
        {
            int iRetVal = 0;
            // Returns 0 only when obj is a DrawGrid whose six settings all match, and -1 in every
            // other case, including null. It never returns a positive value, so it tests equality
            // rather than ordering. Colors are compared by ARGB value, so a named color equals an
            // unnamed color with the same ARGB. Floats use !=, so a NaN spacing or width never
            // matches, not even against an identical grid.
            if (obj is DrawGrid)
            {
                DrawGrid dl = (DrawGrid)obj;
                if (dl.DotWidth != DotWidth)
                    iRetVal = -1;
                else if (dl.GridStyle != GridStyle)
                    iRetVal = -1;
                else if (dl.LineColor.ToArgb() != LineColor.ToArgb())
                    iRetVal = -1;
                else if (dl.LineStyle != LineStyle)
                    iRetVal = -1;
                else if (dl.LineWidth != LineWidth)
                    iRetVal = -1;
                else if (dl.Spacing != Spacing)
                    iRetVal = -1;
                else
                    iRetVal = 0;
            }
            else
                iRetVal = -1;

            return iRetVal;
        }
        /// <summary>
        /// None of the four endpoints has a meaning for a grid. Each getter returns NaN, and any
        /// caller that sets an endpoint gets NotSupportedException.
        /// </summary>
        public override float X1
        {
            get { return float.NaN; }
            set { throw new System.NotSupportedException("DrawGrid does not support setting X1"); }
        }
        public override float Y1
        {
            get { return float.NaN; }
            set { throw new System.NotSupportedException("DrawGrid does not support setting Y1"); }
        }
        public override float X2
        {
            get { return float.NaN; }
            set { throw new System.NotSupportedException("DrawGrid does not support setting X2"); }
        }
        public override float Y2
        {
            get { return float.NaN; }
            set { throw new System.NotSupportedException("DrawGrid does not support setting Y2"); }
        }

        #endregion
        
        #region ISerializable
        // special constructor called for deserialization
        private DrawGrid(SerializationInfo info, StreamingContext c)
            : base(info, c)
        {
            // Each key must match a name written in GetObjectData, because
            // SerializationInfo.GetValue throws when a key is absent. Unlike the binary and XML
            // paths, the color is stored here as a Color value rather than a string.
            object objrectgeneric;

            objrectgeneric = info.GetValue("spacing", typeof(float));
            spacing = (float)objrectgeneric;
            objrectgeneric = info.GetValue("linewidth", typeof(float));
            linewidth = (float)objrectgeneric;
            objrectgeneric = info.GetValue("linestyle", typeof(short));
            linestyle = (short)objrectgeneric;
            objrectgeneric = info.GetValue("gridstyle", typeof(short));
            gridstyle = (short)objrectgeneric;
            objrectgeneric = info.GetValue("dotwidth", typeof(short));
            dotwidth = (short)objrectgeneric;
            objrectgeneric = info.GetValue("linecolor", typeof(Color));
            linecolor = (Color)objrectgeneric;
        }
        /// <summary>
        /// Adds the six fields under the exact keys that the private deserialization constructor
        /// reads back.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("spacing", spacing);
            info.AddValue("linewidth", linewidth);
            info.AddValue("linestyle", linestyle);
            info.AddValue("gridstyle", gridstyle);
            info.AddValue("dotwidth", dotwidth);
            info.AddValue("linecolor", linecolor);
        }
        #endregion

        #region Autogenerated Properties
        #region Spacing attribute
        /// <summary>
        /// These accessors get and set the fields directly, with no range checks and no replacement
        /// of zero by a default.
        /// </summary>
        public float Spacing
        {
            get { return spacing; }
            set { spacing = value; }
        }
        #endregion
        #region LineWidth attribute
        public float LineWidth
        {
            get { return linewidth; }
            set { linewidth = value; }
        }
        #endregion
        #region LineStyle attribute
        public short LineStyle
        {
            get { return linestyle; }
            set { linestyle = value; }
        }
        #endregion
        #region GridStyle attribute
        public short GridStyle
        {
            get { return gridstyle; }
            set { gridstyle = value; }
        }
        #endregion
        #region DotWidth attribute
        public short DotWidth
        {
            get { return dotwidth; }
            set { dotwidth = value; }
        }
        #endregion
        #region LineColor attribute
        public Color LineColor
        {
            get { return linecolor; }
            set { linecolor = value; }
        }
        #endregion
        #endregion
        //SEED-DoNotEdit

        #region Methods that need to be implemented by me in derived class

        /// <summary>
        /// Returns the minimum and maximum X and Y for this item (no offsets)
        /// </summary>
        public override System.Drawing.RectangleF GetThisPrimeRect()
        {
            // An empty rectangle at the origin, so the grid adds no extent to any bounds computed
            // from its items.
            RectangleF rect = new RectangleF(0, 0, 0, 0);
            return rect;
        }

        public override void DrawThisPrimeDXF(ref StringBuilder sb, string LayerName)
        {
        }

        /// <summary>
        /// Draws nothing and always reports success. DrawThisPrimeDXF above likewise writes
        /// nothing, and DrawMeEx below also returns true without drawing.
        /// </summary>
        public override Boolean DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, Boolean fHot)
        {
            return true;
        }
        public Boolean DrawMeEx(Graphics graph)
        {
            return true;
        }

        #endregion

        #region Serialization Support
        public override void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // Floats are written in invariant culture with the G9 format, which holds enough
            // digits for a float to read back to the same value. The shorts use ToString with the
            // current culture. The version attribute "1" is unrelated to the binary version
            // constant.
            System.IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;
            myXmlTextWriter.WriteStartElement("DrawGrid");
            myXmlTextWriter.WriteAttributeString("version", "1");

            // Base data goes inside the DrawGrid element ahead of the grid's own child elements.
            base.GetSerialization(myXmlTextWriter);
            myXmlTextWriter.WriteStartElement("spacing");
            myXmlTextWriter.WriteAttributeString("value", spacing.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("linewidth");
            myXmlTextWriter.WriteAttributeString("value", linewidth.ToString("G9", culture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("linestyle");
            myXmlTextWriter.WriteAttributeString("value", linestyle.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("gridstyle");
            myXmlTextWriter.WriteAttributeString("value", gridstyle.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("dotwidth");
            myXmlTextWriter.WriteAttributeString("value", dotwidth.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("linecolor");
            myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(linecolor));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public override void LoadSerialization(System.Xml.XmlNode node)
        {
            base.LoadSerialization(node);

            System.Xml.XmlNode linenode;
            System.IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;

            // A CultureInfo attribute on the node replaces the invariant culture when the two
            // float fields are parsed. For example, "de-DE" would read "1,5" as 1.5. This writer
            // never adds that attribute, so its own output is parsed invariantly.
            if (node.Attributes != null)
            {
                linenode = node.Attributes.GetNamedItem("CultureInfo");
                if (linenode != null)
                    culture = new System.Globalization.CultureInfo(linenode.Value, true);
            }

            // Spacing
            linenode = node.SelectSingleNode("spacing");
            // Each setting is read from the first attribute of its child element, which matches
            // the single "value" attribute written by GetSerialization.
            spacing = System.Single.Parse(MyUtility.GetAttrValue(linenode, 0), culture);
            // Line Width
            linenode = node.SelectSingleNode("linewidth");
            linewidth = System.Single.Parse(MyUtility.GetAttrValue(linenode, 0), culture);
            // Line Stype
            linenode = node.SelectSingleNode("linestyle");
            // The short fields are parsed without the culture argument, so the current thread
            // culture applies to them.
            linestyle = System.Int16.Parse(MyUtility.GetAttrValue(linenode, 0));
            // Grid Style
            linenode = node.SelectSingleNode("gridstyle");
            gridstyle = System.Int16.Parse(MyUtility.GetAttrValue(linenode, 0));
            // Dot WIdth
            linenode = node.SelectSingleNode("dotwidth");
            // The color is read last, through MyUtility, with the current color passed in and both
            // the "linecolorname" and "linecolor" names supplied.
            dotwidth = System.Int16.Parse(MyUtility.GetAttrValue(linenode, 0));
            // Line Color
            linecolor = MyUtility.LoadColorSerialization(node, linecolor, "linecolorname", "linecolor");
        }
        #endregion

    }
}
