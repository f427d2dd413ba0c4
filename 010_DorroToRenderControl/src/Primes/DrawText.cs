using System;
using System.Text;
using System.Drawing;
using System.Runtime.Serialization;
using System.Windows.Forms;

namespace DorroTo.RenderControl.Primes
{
    /// <summary>
    /// Helper class to draw text
    /// </summary>
    [Serializable()]
    public class DrawText : ADrawItems, ISerializable, IComparable
    {
        // version of class for serialization
        protected const Int16 m_iBinarySerializeVersion = 2;
        public bool KeepColorWhenSelected { get; set; }

        protected float p1x; // x pos
        protected float p1y; // y pos
        protected float m_fSize; // font size;
        protected System.Drawing.Color cFontColor; // font color
        protected string sTextToDraw; // the text string
        protected string sFace; // the font we are using
        protected int nAngle; // angle to draw text at
        protected int nStyle; // Style of text ( reg, italic, etc)
        protected bool bRotateAtCorner; // rotate font around corner (true) or center (false)
        protected bool bScaleSize; // scale or not the size when zooming

        /// <summary>
        /// Draw Text ...Default Constructor
        /// </summary>
        public DrawText()
            : this(0, 0, 0, Color.Black, "", "", 0, 0)
        {}

        /// <summary>
        /// Draw Text ...Constructor
        /// </summary>
        public DrawText(float x, float y, float size, System.Drawing.Color c, string text,
            string face, int angle = 0, int style = 0)
            : base()
        {
            this.p1x = x;
            this.p1y = y;
            this.m_fSize = size;
            this.cFontColor = c;
            this.sTextToDraw = text;
            this.sFace = face;
            this.nAngle = angle;
            // Any style outside 0-4 falls back to 0 (regular), because it is cast to FontStyle
            // when the font is built. The Style setter and both loaders do not apply this check.
            this.nStyle = ((style >= 0) && (style <= 4)) ? style : 0; // always have to be within 0-4
            this.bRotateAtCorner = false;
            this.bScaleSize = false;
        }

        /// <summary>
        ///  Return type of PrimeType
        /// </summary>
        public override PrimeTypes PrimeType
        {
            get { return PrimeTypes.DrawText; }
        }

        #region BINARY SERIALIZATION

        /// <summary>
        /// Serialize to a memorystream
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The version is written first, because the loader checks it before reading anything
            // else.
            writer.WriteOptimized(m_iBinarySerializeVersion);

            GetBaseSerialization(writer); // save base class stuff first

            writer.Write(p1x);
            writer.Write(p1y);
            writer.Write(m_fSize);
            writer.Write(MyUtility.ConvertColorToString(cFontColor));
            writer.Write(sTextToDraw);
            writer.Write(sFace);
            // Angle goes through the property and is written as an int, so the loader's ReadInt32
            // matches it.
            writer.Write(this.Angle);
            writer.Write(nStyle);
            writer.Write(bRotateAtCorner);
            writer.Write(bScaleSize);
            writer.Write(this.KeepColorWhenSelected);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Load from a memorystream
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 version;

            version = reader.ReadOptimizedInt16();
            // Any version from 1 to 2 is accepted. The field layout read below is the same for
            // each; only the colour reader gets the version, so it can handle older colour
            // formats.
            if (version == m_iBinarySerializeVersion || (version > 0 && version <= 2))
            {
                // use version 2
            }
            else
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            // The read order must match GetBinarySerialization exactly: version, base data, then
            // the fields in the same sequence. Adding a field means appending it in both places
            // and raising the version.
            ReadBaseSerialization(reader);

            p1x = reader.ReadSingle();
            p1y = reader.ReadSingle();
            m_fSize = reader.ReadSingle();
            cFontColor = MyUtility.LoadColorSerialization(reader, version, cFontColor);
            sTextToDraw = reader.ReadString();
            sFace = reader.ReadString();
            this.Angle = reader.ReadInt32();
            this.nStyle = reader.ReadInt32();
            this.bRotateAtCorner = reader.ReadBoolean();
            bScaleSize = reader.ReadBoolean();
            this.KeepColorWhenSelected = reader.ReadBoolean();
            // The reader is closed only for a top-level load; when a parent is loading, it still
            // owns the stream.
            if (CalledFromParent == false)
                reader.Close();
        }


        #endregion

        #region OVERRIDES AND MISC FUNCTIONS

        /// <summary>
        /// IClonable Override
        /// </summary>
        public override Object Clone()
        {
            DrawText item = new DrawText(X1, Y1, Size, this.FontColor, this.TextToDraw,
                this.Face, this.Angle, this.Style);
            // The constructor resets ScaleSize and leaves KeepColorWhenSelected unset, so both are
            // copied here, along with RotateAtCorner.
            item.ScaleSize = ScaleSize;
            item.RotateAtCorner = this.RotateAtCorner;
            item.KeepColorWhenSelected = this.KeepColorWhenSelected;
            FillClone(item);
            return item;
        }

        /// <summary>
        /// IComparable Override
        /// </summary>
        public int CompareTo(Object obj)
        {
            // Any DrawText compares equal to another, and anything else, including null, compares
            // as less.
            int i = 0;

            //check to see if what we are comparing to is null or not a Prime, if so it is < then this one
            if ((obj is DrawText) == false)
                i = -1;
            // if it is the same type, say they are equal
            return i;
        }

        /// <summary>
        /// ISerializable Override
        /// </summary>
        /// <param name="info"></param>
        /// <param name="c"></param>
        protected DrawText(SerializationInfo info, StreamingContext c)
            : base(info, c)
        {
            // Field names must match those written by GetObjectData. Position, size, colour, text,
            // face, angle and style are required, so a stream missing any of them fails here.
            object o = info.GetValue("p1x", typeof(float));
            p1x = (float)o;

            o = info.GetValue("p1y", typeof(float));
            p1y = (float)o;

            o = info.GetValue("m_fSize", typeof(float));
            m_fSize = (float)o;

            o = info.GetValue("FontColor", typeof(System.Drawing.Color));
            cFontColor = (System.Drawing.Color)o;

            o = info.GetValue("TextToDraw", typeof(string));
            sTextToDraw = (string)o;

            o = info.GetValue("Face", typeof(string));
            sFace = (string)o;

            o = info.GetValue("Angle", typeof(int));
            nAngle = (int)o;

            o = info.GetValue("Style", typeof(int));
            nStyle = (int)o;

            // check if ok for older versions
            try
            {
                o = info.GetValue("RotateAtCorner", typeof(bool));
                this.bRotateAtCorner = (bool)o;
            }
            catch
            {
                bRotateAtCorner = false;
            }

            // check if ok for older versions
            try
            {
                o = info.GetValue("ScaleSize", typeof(bool));
                bScaleSize = (bool)o;
            }
            catch
            {
                bScaleSize = false;
            }
        }
        
        /// <summary>
        /// ISerializable Override
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("p1x", p1x);
            info.AddValue("p1y", p1y);
            info.AddValue("m_fSize", m_fSize);
            info.AddValue("FontColor", cFontColor);
            info.AddValue("TextToDraw", sTextToDraw);
            info.AddValue("Face", sFace);
            info.AddValue("Angle", nAngle);
            info.AddValue("Style", nStyle);
            info.AddValue("RotateAtCorner", bRotateAtCorner);
            info.AddValue("ScaleSize", bScaleSize);
        }

        /// <summary>
        /// Return bounding Rect for this item in 1:1 scale units.
        /// Units must be in same units as project (inches, feet, meters etc..)
        /// Used for selecting
        /// </summary>
        public override RectangleF GetThisPrimeRect()
        {
            RectangleF r;
            // create a temp graphic object to measure the width/height of text
            using (Graphics graph = Graphics.FromImage(new Bitmap(100, 100)))
            {
                Font f;

                f = new PrimeHelper().GetFont(sFace, m_fSize, (FontStyle)nStyle);

                //ok...we are working with 1:1 here. 
                SizeF measuredSize = graph.MeasureString(sTextToDraw, f);

                // The box starts at the item position and extends by the measured text size, with
                // no account taken of Angle.
                r = new RectangleF(p1x, p1y, measuredSize.Width, measuredSize.Height);
            }
            return r;
        }

        /// <summary>
        /// Return DXF string for this item
        /// </summary>
        public override void DrawThisPrimeDXF(ref System.Text.StringBuilder sb, string LayerName)
        {
            string strDXF;
            float fHeight;

            SizeF measuredSize;
            string sColor;

            // This writes group codes: 0 starts the TEXT entity, 8 gives the layer, 62 the colour,
            // 10 and 20 the insertion point, 40 the height, and 1 the text.
            strDXF = "0\nTEXT\n8\n" + LayerName + "\n"; // add the layer name

            PictureBox pb = new PictureBox();
            Graphics graph = pb.CreateGraphics();
            Font f;

            f = new PrimeHelper().GetFont(sFace, m_fSize, (FontStyle)nStyle);

            measuredSize = graph.MeasureString(sTextToDraw, f);

            // Scaled text uses its font size directly as the height. Fixed-size text converts its
            // measured height from points, at 72 per unit; e.g. a measured height of 36 gives 0.5.
            if (this.bScaleSize == true)
                fHeight = this.m_fSize;
            else
                fHeight = measuredSize.Height / 72f; // 72 top level bounding height

            sColor = "62\n" + MyUtility.Color2ACI(cFontColor) + "\n";
            strDXF = strDXF + sColor;
            sb.Append(strDXF);

            // These numbers are written with the invariant culture, like the XML path.
            sb.Append("10\n" + this.p1x.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n20\n" + this.p1y.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n" +
                "40\n " + fHeight.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n1\n" + this.sTextToDraw + "\n");
        }



        /// <summary>
        /// Draw a the TEXT object to the passed graphics object using the passed rendering params
        /// </summary>
        public override bool DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, bool fHot)
        {
            float x, y;
            Font f;
            System.Drawing.RectangleF r;
            System.Drawing.Point c;

            r = new RectangleF();
            // The model point is converted to pixels and side margin here. The origin offset is
            // applied separately below when the box is placed.
            x = p1x * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;

            // Model Y grows upward while screen Y grows downward, so the helper flips it against
            // the total canvas height before the top margin is removed.
            y = new PrimeHelper().ReturnCorrectYPos(p1y * oRP.PixelsPerUnitOfMeasurment,
                oRP.TotalCanvasHeight) - oRP.MarginPixelsTop;


            float xOffsetPixels = oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment;
            float yOffsetPixels = oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment;

            f = new PrimeHelper().GetFont(sFace, m_fSize, (FontStyle)nStyle);


            // With scaling on, the font itself is built at the zoomed size, so the text grows with
            // zoom. The box is lifted by its own height so that p1y marks the bottom of the text.
            if (bScaleSize == true)
            {
                // This replaces the unscaled font built just above. For example, size 0.25 at 96
                // pixels per unit gives a 24 point font.
                f = new PrimeHelper().GetFont(sFace, m_fSize * oRP.PixelsPerUnitOfMeasurment, (FontStyle)nStyle);
                SizeF szMeasured = graph.MeasureString(this.sTextToDraw, f);
                r.Height = szMeasured.Height;
                r.Width = szMeasured.Width;
                r.X = x - xOffsetPixels;
                r.Y = y + yOffsetPixels - szMeasured.Height;
            }
            else
            {
                // Without scaling, the font keeps its fixed size and only the layout box is
                // multiplied by pixels per unit. The wider box lets the string wrap less, but the
                // glyphs stay the same size.
                SizeF szMeasured = graph.MeasureString(this.sTextToDraw, f);
                r.Height = szMeasured.Height * oRP.PixelsPerUnitOfMeasurment;
                r.Width = szMeasured.Width * oRP.PixelsPerUnitOfMeasurment;
                r.X = x - xOffsetPixels;
                r.Y = y + yOffsetPixels;
            }

            bool fResetTransForm = false;
            // this thing has a problem drawing large blocks of text
            try
            {
                // The pivot is a quarter of the way into the box, not its true centre; e.g. a box
                // at (100, 50) sized 80x20 pivots at (120, 55). Corner mode pivots on the
                // bottom-left corner instead.
                c = new System.Drawing.Point(Convert.ToInt32(r.X) + (Convert.ToInt32(r.Width) / 4), Convert.ToInt32(r.Y) + (Convert.ToInt32(r.Height) / 4));
                if (this.bRotateAtCorner)
                    c = new System.Drawing.Point(Convert.ToInt32(r.X), Convert.ToInt32(r.Y) + Convert.ToInt32(r.Height));

                // From here to ResetTransform the whole canvas is translated and rotated. The flag
                // records that the transform was changed, so it is only reset when a change was
                // made, even if drawing throws.
                graph.TranslateTransform(c.X, c.Y);
                fResetTransForm = true;
                graph.RotateTransform(this.Angle);
                // Both branches shift the box by the pivot so it is drawn relative to the
                // translated origin; after RotateTransform the text turns about the pivot.
                if (this.bRotateAtCorner)
                    r.Offset(-c.X, -c.Y);    // offset into out new origin
                else
                    r.Offset(-c.X, -c.Y);    // offset into out new origin

                // Selected items take the hot colour unless KeepColorWhenSelected is set;
                // otherwise the normal font colour is used.
                Color d = ADrawItems.GetDrawingColor(fHot == true ? KeepColorWhenSelected == true ? HotOption.SelectedButDisplaysAsUnselected : HotOption.IsSelected : HotOption.IsNotSelected, cFontColor, oRP);

                // Any exception thrown while building the pivot or drawing is swallowed, so a
                // failure here leaves this item undrawn without stopping the render. The method
                // still returns true.
                graph.DrawString(sTextToDraw, f, new SolidBrush(d), r);
            }
            catch
            {
                // ignore drawing errors
            }
            if (fResetTransForm == true)
                graph.ResetTransform();

            return true;
        }


        #endregion

        #region XML SERIALIZATION

        public override void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            // Numbers are written in the invariant culture with G9, so a float reloads to the same
            // value on any machine.
            System.IFormatProvider currentCulture = System.Globalization.CultureInfo.InvariantCulture;
            // create the root
            myXmlTextWriter.WriteStartElement("DrawText");
            myXmlTextWriter.WriteAttributeString("version", "2"); // we are writing version 2

            base.GetSerialization(myXmlTextWriter); // save base item first

            myXmlTextWriter.WriteStartElement("p1x");
            myXmlTextWriter.WriteAttributeString("value", this.p1x.ToString("G9", currentCulture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("p1y");
            myXmlTextWriter.WriteAttributeString("value", this.p1y.ToString("G9", currentCulture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("size");
            myXmlTextWriter.WriteAttributeString("value", this.m_fSize.ToString("G9", currentCulture));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("fontcolor");
            myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(this.cFontColor));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("texttodraw");
            myXmlTextWriter.WriteAttributeString("value", this.sTextToDraw.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("face");
            myXmlTextWriter.WriteAttributeString("value", this.sFace.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("angle");
            myXmlTextWriter.WriteAttributeString("value", this.Angle.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("style");
            myXmlTextWriter.WriteAttributeString("value", this.nStyle.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("rotateatcorner");
            myXmlTextWriter.WriteAttributeString("value", this.bRotateAtCorner.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("scalesize");
            myXmlTextWriter.WriteAttributeString("value", this.bScaleSize.ToString());
            myXmlTextWriter.WriteEndElement();

            // This element is written only when the flag is true; the loader treats a missing
            // element as false.
            if (KeepColorWhenSelected == true)
            {
                myXmlTextWriter.WriteStartElement("KeepColorWhenSelected");
                myXmlTextWriter.WriteAttributeString("value", this.KeepColorWhenSelected.ToString());
                myXmlTextWriter.WriteEndElement();
            }



            myXmlTextWriter.WriteEndElement();
        }

        public override void LoadSerialization(System.Xml.XmlNode node)
        {

            base.LoadSerialization(node);// get base item first


            System.IFormatProvider currentCulture = System.Globalization.CultureInfo.InvariantCulture;
            System.Xml.XmlNode n;
            // A CultureInfo attribute on the node overrides the invariant culture for parsing the
            // floats, so files written under another culture still load. Angle and style are
            // parsed with the current culture.
            if (node.Attributes != null)
            {
                n = node.Attributes.GetNamedItem("CultureInfo");
                if (n != null)
                    currentCulture = new System.Globalization.CultureInfo(n.Value, true);
            }

            n = node.SelectSingleNode("p1x"); // point 1
            p1x = float.Parse(MyUtility.GetAttrValue(n, 0), currentCulture);


            n = node.SelectSingleNode("p1y");
            p1y = float.Parse(MyUtility.GetAttrValue(n, 0), currentCulture);

            n = node.SelectSingleNode("size");
            m_fSize = float.Parse(MyUtility.GetAttrValue(n, 0), currentCulture);

            cFontColor = MyUtility.LoadColorSerialization(node, cFontColor, "fontcolorname", "fontcolor");

            n = node.SelectSingleNode("texttodraw");
            sTextToDraw = MyUtility.GetAttrValue(n, 0);

            n = node.SelectSingleNode("face");
            sFace = MyUtility.GetAttrValue(n, 0);

            n = node.SelectSingleNode("angle");
            this.Angle = int.Parse(MyUtility.GetAttrValue(n, 0));

            n = node.SelectSingleNode("style");
            nStyle = int.Parse(MyUtility.GetAttrValue(n, 0));

            // Optional elements fall back to false when absent, so files written before them still
            // load.
            n = node.SelectSingleNode("rotateatcorner");
            if (n != null)
                bRotateAtCorner = bool.Parse(MyUtility.GetAttrValue(n, 0));
            else
                bRotateAtCorner = false;

            n = node.SelectSingleNode("scalesize");
            if (n != null)
                bScaleSize = bool.Parse(MyUtility.GetAttrValue(n, 0));
            else
                bScaleSize = false;

            n = node.SelectSingleNode("KeepColorWhenSelected");
            if (n != null)
                this.KeepColorWhenSelected = bool.Parse(MyUtility.GetAttrValue(n, 0));
            else
                this.KeepColorWhenSelected = false;
        }

        #endregion

        #region PROPERTIES AND VARIABLES

        /// <summary>
        /// Get/Set X1 for this prime
        /// </summary>
        public override float X1
        {
            get { return p1x; }
            set { p1x = value; }
        }

        /// <summary>
        /// Get/Set y1 for this prime
        /// </summary>
        public override float Y1
        {
            get { return p1y; }
            set { p1y = value; }
        }

        /// <summary>
        /// Get/Set X2 for this prime, not valid for this type of prime, exception thrown
        /// </summary>
        public override float X2
        {
            // A text item has only one anchor point, so reading X2 gives NaN and setting it
            // throws.
            get { return float.NaN; }
            set { throw new NotSupportedException("DrawText does not support setting X2"); }
        }
        /// <summary>
        /// Get/Set Y2 for this prime, not valid for this type of prime, exception thrown
        /// </summary>
        public override float Y2
        {
            get { return float.NaN; }
            set { throw new NotSupportedException("DrawText does not support setting Y2"); }
        }

        public bool ScaleSize
        {
            get { return this.bScaleSize; }
            set { bScaleSize = value; }
        }

        // get/set the size property... which in this case is the font size
        public float Size
        {
            get { return m_fSize; }
            set { m_fSize = value; }
        }

        // get/set angle of text
        public int Angle
        {
            get { return nAngle; }
            set { nAngle = value; }
        }

        // get/set the rotate at corner variable
        public bool RotateAtCorner
        {
            get { return this.bRotateAtCorner; }
            set { this.bRotateAtCorner = value; }
        }


        // get/set style
        public int Style
        {
            get { return nStyle; }
            set { nStyle = value; }
        }

        // get/set face
        public string Face
        {
            get { return sFace; }
            set { sFace = value; }
        }

        // get/set text
        public string TextToDraw
        {
            get { return sTextToDraw; }
            set { sTextToDraw = value; }
        }

        // get/set the color used for font
        public System.Drawing.Color FontColor
        {
            get { return cFontColor; }
            set { cFontColor = value; }
        }



        #endregion

    }
}
