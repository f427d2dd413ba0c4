/*
 * Describes a drawable region built from an ordered list of line, arc, text and image pieces. It
 * renders the region to a GDI+ Graphics surface and to DXF text, and writes and reads it as XML
 * and as a versioned binary stream. Each nested Region* class holds one piece and serializes
 * itself in both formats. RegionItem pairs a piece with a RegionType tag, and every switch here
 * uses that tag to choose the cast. Lines and arcs form the outline path, and their bounding
 * rectangle places images, the applied image and text. Binary loads must read fields in the exact
 * order they were written, and nested pieces share the parent's reader.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections;
using System.Runtime.Serialization;
using System.Xml;
using System.Drawing.Imaging;

namespace DorroTo.RenderControl.Primes
{
  /// <summary>
  /// Holds the ordered piece list together with fill kind, fill colour, dash style, line colour, an
  /// optional applied image and a selection-colour flag. CompareTo here serves as an equality test
  /// and returns only 0 or -1.
  /// </summary>
  [Serializable()]
  public class DrawRegion : ADrawItems, ISerializable, IComparable
  {
    #region respective DrawRegion pieces

    /// <summary>
    /// Tagged wrapper: eType names which of RegionArc, RegionLine, RegionText or RegionImage oItem
    /// holds, and every serializer, Clone and drawing switch casts oItem by that tag, so a
    /// mismatched pair throws InvalidCastException there. A default-constructed item is Arc with a
    /// null oItem and must be given a matching piece before it is written or drawn.
    /// </summary>
    [Serializable()]
    public class RegionItem : WELLERIARenderControlBinarySerialization, IComparable
    {
      /// <summary>
      /// Binary format version of the item wrapper; LoadBinarySerialization accepts only this exact
      /// value.
      /// </summary>
      protected const Int16 m_iBinarySerializeVersion = 1;

      public RegionType eType;
      /// <summary>
      /// Typed as object, so nothing but the code that sets it keeps it in step with eType.
      /// </summary>
      public object oItem;

      public RegionItem()
      {
        eType = RegionType.Arc;
        oItem = null;
      }

      public RegionItem(RegionImage item)
      {
        eType = RegionType.Image;
        oItem = item;
      }

      /// <summary>
      /// Used as an equality test: 0 when obj is a RegionItem of the same type whose piece gives 0
      /// when compared with this piece, otherwise -1; it never returns a positive value. The
      /// comparison runs on the other item's piece against this one. A piece that is not
      /// IComparable, including a null piece, never matches.
      /// </summary>
      public int CompareTo(object obj)
      {
        int Value = 0;
        if (obj is RegionItem)
        {
          RegionItem oRI = (RegionItem)obj;
          if (oRI.Type != this.Type) { Value = -1; }
          if (Value == 0)
          {
            if ((oRI.Item is IComparable) && (this.Item is IComparable))
            {
              IComparable oComp1 = (IComparable)oRI.Item;
              if (oComp1.CompareTo(this.Item) != 0) { Value = -1; }
            }
            else
            {
              Value = -1;
            }
          }
        }
        else
        {
          Value = -1;
        }

        return Value;
      }

      public RegionType Type
      {
        get { return eType; }
        set { eType = value; }
      }
      public object Item
      {
        get { return oItem; }
        set { oItem = value; }
      }
      /// <summary>
      /// Writes the item to a standalone XML string; the writer is flushed and closed before the
      /// StringBuilder is read so no buffered output is left out.
      /// </summary>
      public string GetSerialization()
      {
        System.Text.StringBuilder oSB = new System.Text.StringBuilder();
        XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
        GetSerialization(myXmlTextWriter);
        myXmlTextWriter.Flush();
        myXmlTextWriter.Close();
        return oSB.ToString();
      }
      public void GetSerialization(XmlWriter myXmlTextWriter)
      {
        myXmlTextWriter.WriteStartElement("RegionItem");
        myXmlTextWriter.WriteAttributeString("version", "1");

        myXmlTextWriter.WriteStartElement("eType");
        myXmlTextWriter.WriteAttributeString("value", ((int)eType).ToString());
        myXmlTextWriter.WriteEndElement();

        #region eITem
        myXmlTextWriter.WriteStartElement("oItem");
        switch (eType)
        {
          case RegionType.Arc:// Arcs.
            RegionArc oRA = (RegionArc)oItem;
            oRA.GetSerialization(myXmlTextWriter);
            break;
          case RegionType.Line:
            RegionLine oRL = (RegionLine)oItem;
            oRL.GetSerialization(myXmlTextWriter);
            break;
          case RegionType.Text:
            RegionText oRT = (RegionText)oItem;
            oRT.GetSerialization(myXmlTextWriter);
            break;
          case RegionType.Image:
            RegionImage oRI = (RegionImage)oItem;
            oRI.GetSerialization(myXmlTextWriter);
            break;
        }
        myXmlTextWriter.WriteEndElement();
        #endregion

        myXmlTextWriter.WriteEndElement();
      }
      /// <summary>
      /// Parses a string from GetSerialization; a null XmlResolver keeps LoadXml from fetching
      /// external DTDs or entities, and the document element goes to the node overload.
      /// </summary>
      public void LoadSerialization(string serializedData)
      {
        XmlDocument oDoc = new XmlDocument();
        oDoc.XmlResolver = null;
        oDoc.LoadXml(serializedData);
        XmlNode oParentNode = oDoc.DocumentElement;
        LoadSerialization(oParentNode);
      }
      /// <summary>
      /// Reads the type first because it decides which child of oItem is parsed; for an unlisted
      /// type oItem keeps whatever it held. The oItem element is required: without it the
      /// SelectSingleNode call on the null node throws NullReferenceException.
      /// </summary>
      public void LoadSerialization(XmlNode node)
      {
        XmlNode S1Node;

        S1Node = node.SelectSingleNode("eType");
        eType = (RegionType)int.Parse(MyUtility.GetAttrValue(S1Node, 0));

        S1Node = node.SelectSingleNode("oItem");
        switch (eType)
        {
          case RegionType.Arc:
            RegionArc oRA = new RegionArc();
            S1Node = S1Node.SelectSingleNode("RegionArc");
            oRA.LoadSerialization(S1Node);
            oItem = oRA;
            break;
          case RegionType.Line:
            RegionLine oRL = new RegionLine();
            S1Node = S1Node.SelectSingleNode("RegionLine");
            oRL.LoadSerialization(S1Node);
            oItem = oRL;
            break;
          case RegionType.Text:
            RegionText oRT = new RegionText();
            S1Node = S1Node.SelectSingleNode("RegionText");
            oRT.LoadSerialization(S1Node);
            oItem = oRT;
            break;
          case RegionType.Image:
            RegionImage oRI = new RegionImage();
            S1Node = S1Node.SelectSingleNode("RegionImage");
            oRI.LoadSerialization(S1Node);
            oItem =oRI;
            break;
        }
      }

      #region WELLERIARenderControlBinarySerialization

      /// <summary>
      /// Writes the version, the type as Int32, then the piece's own binary block, the exact order
      /// LoadBinarySerialization reads. Types without a case write no piece data.
      /// SerializationWriter.ReturnData receives the writer and CalledFromParent and produces the
      /// return value.
      /// </summary>
      protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
      {
        writer.WriteOptimized((Int16)m_iBinarySerializeVersion);
        writer.Write(Convert.ToInt32(this.eType));
        switch (this.eType)
        {
          case RegionType.Arc:
            ((RegionArc)this.oItem).GetBinarySerialization(writer);              
            break;
          case RegionType.Line:
            ((RegionLine)this.oItem).GetBinarySerialization(writer);
            break;
          case RegionType.Text:
            ((RegionText)this.oItem).GetBinarySerialization(writer);
            break;
          case RegionType.Image:
            ((RegionImage)this.oItem).GetBinarySerialization(writer);
            break;
        }      
        return SerializationWriter.ReturnData(writer, CalledFromParent);
      }

      /// <summary>
      /// Mirrors GetBinarySerialization: version check, type, then a fresh piece of that type loads
      /// from the same reader. The reader is closed only for a top-level call, because a parent
      /// DrawRegion keeps reading further items from the same stream.
      /// </summary>
      protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
      {
        Int16 version = reader.ReadOptimizedInt16();

        if (version != m_iBinarySerializeVersion)
        {
          throw new Exception(SerializationReader.GetVersionMismatchMessage());
        }

        this.eType = (RegionType)reader.ReadInt32();
        switch (this.eType)
        {
          case RegionType.Arc:
            RegionArc oRegionArc = new RegionArc();
            oRegionArc.LoadBinarySerialization(reader);
            this.oItem = oRegionArc;
            break;
          case RegionType.Line:
            RegionLine oRegionLine = new RegionLine();
            oRegionLine.LoadBinarySerialization(reader);
            this.oItem = oRegionLine;
            break;
          case RegionType.Text:
            RegionText oRegionText = new RegionText();
            oRegionText.LoadBinarySerialization(reader);
            this.oItem = oRegionText;
            break;
          case RegionType.Image:
            RegionImage oRegionImage = new RegionImage();
            oRegionImage.LoadBinarySerialization(reader);
            this.oItem = oRegionImage;
            break;
        }

        if (!CalledFromParent)
        {
          reader.Close();
        }
      }

      #endregion
    }

    /// <summary>
    /// Arc piece: centre, radius and two angles in the form DrawRegion.AddArc stores them, plus a
    /// bounding rectangle that GetThisPrimeRect unions into the region's bounds. Tag lives only in
    /// memory: neither serializer writes it and DrawRegion.Clone does not copy it.
    /// </summary>
    [Serializable()]
    public class RegionArc : WELLERIARenderControlBinarySerialization, IComparable
    {
      protected const Int16 m_iBinarySerializeVersion = 1;

      /// <summary>
      /// Model-unit centre and radius; AssembleAndAddArc turns them into the pixel bounding square
      /// of the full circle.
      /// </summary>
      protected float xCenter, yCenter, radius;
      /// <summary>
      /// As filled by DrawRegion.AddArc, startangle is 360 minus the caller's start minus end, and
      /// endangle is the caller's end unchanged; AddArcDxf reverses the first step.
      /// </summary>
      protected float startangle, endangle;
      /// <summary>
      /// Public field that nothing here recomputes from the centre and radius; it holds whatever
      /// the constructor or a loader was given.
      /// </summary>
      public RectangleF rect;

      private object _Tag;

      public RegionArc() : this(0, 0, 0, 0, 0, RectangleF.Empty) { }
      public RegionArc(float xCenter, float yCenter, float radius, float startangle, float endangle, RectangleF rect)
      {
        this.xCenter = xCenter;
        this.yCenter = yCenter;
        this.radius = radius;
        this.startangle = startangle;
        this.rect = rect;
        this.endangle = endangle;
      }

      /// <summary>
      /// Equality test on centre and radius only, so arcs with different angles or rectangles still
      /// give 0. Floats are compared exactly: 1.0f and 1.0000001f differ.
      /// </summary>
      public int CompareTo(object obj)
      {
        int Value = 0;
        if (obj is RegionArc)
        {
          RegionArc arc = (RegionArc)obj;
          if (arc.CenterX != this.CenterX) { Value = -1; }
          else if (arc.CenterY != this.CenterY) { Value = -1; }
          else if (arc.Radius != this.Radius) { Value = -1; }
        }
        else
        {
          Value = -1;
        }

        return Value;
      }

      public float CenterX
      {
        get { return xCenter; }
        set { xCenter = value; }
      }
      public float CenterY
      {
        get { return yCenter; }
        set { yCenter = value; }
      }
      public float Radius
      {
        get { return radius; }
        set { radius = value; }
      }
      public float StartAngle
      {
        get { return startangle; }
        set { startangle = value; }
      }
      public float EndAngle
      {
        get { return endangle; }
        set { endangle = value; }
      }
      public object Tag
      {
        get { return _Tag; }
        set { _Tag = value; }
      }
      public string GetSerialization()
      {
        System.Text.StringBuilder oSB = new System.Text.StringBuilder();
        XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
        GetSerialization(myXmlTextWriter);
        myXmlTextWriter.Flush();
        myXmlTextWriter.Close();
        return oSB.ToString();
      }
      /// <summary>
      /// Each value is written with G9 and the invariant culture, enough digits for a float to read
      /// back unchanged; the rectangle goes into one attribute through
      /// MyUtility.ConvertRectFToString.
      /// </summary>
      public void GetSerialization(XmlWriter myXmlTextWriter)
      {
        myXmlTextWriter.WriteStartElement("RegionArc");
        myXmlTextWriter.WriteAttributeString("version", "1");
        IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;

        myXmlTextWriter.WriteStartElement("xCenter");
        myXmlTextWriter.WriteAttributeString("value", xCenter.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("yCenter");
        myXmlTextWriter.WriteAttributeString("value", yCenter.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("radius");
        myXmlTextWriter.WriteAttributeString("value", radius.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("startangle");
        myXmlTextWriter.WriteAttributeString("value", startangle.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("endangle");
        myXmlTextWriter.WriteAttributeString("value", endangle.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("rect");
        myXmlTextWriter.WriteStartAttribute("value");
        MyUtility.ConvertRectFToString(this.rect, fp, myXmlTextWriter);
        myXmlTextWriter.WriteEndAttribute();
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteEndElement();
      }
      public void LoadSerialization(string serializedData)
      {
        XmlDocument oDoc = new XmlDocument();
        oDoc.XmlResolver = null;
        oDoc.LoadXml(serializedData);
        XmlNode oParentNode = oDoc.DocumentElement;
        LoadSerialization(oParentNode);
      }
      /// <summary>
      /// Parses with the invariant culture unless the element carries a CultureInfo attribute,
      /// which GetSerialization never writes; CultureInfo(name, true) lets user overrides of that
      /// culture apply. Every child element is required.
      /// </summary>
      public void LoadSerialization(XmlNode node)
      {
        XmlNode S1Node;
        IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;
        if( node.Attributes != null )
        {
          S1Node = node.Attributes.GetNamedItem("CultureInfo");
          if (S1Node != null)
          {
            fp = new System.Globalization.CultureInfo(S1Node.Value, true);
          }
        }
        S1Node = node.SelectSingleNode("xCenter");
        this.xCenter = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        S1Node = node.SelectSingleNode("yCenter");
        this.yCenter = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        S1Node = node.SelectSingleNode("radius");
        this.radius = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        S1Node = node.SelectSingleNode("startangle");
        this.startangle = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        S1Node = node.SelectSingleNode("endangle");
        this.endangle = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        S1Node = node.SelectSingleNode("rect");
        this.rect = MyUtility.ConvertStringToRectF( MyUtility.GetAttrValue(S1Node, 0), fp);
      }

      #region WELLERIARenderControlBinarySerialization

      /// <summary>
      /// Fixed layout: version, five floats, then rect X, Y, Width and Height, nine values after
      /// the version that LoadBinarySerialization reads back in this order.
      /// </summary>
      protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
      {
        writer.WriteOptimized((Int16)m_iBinarySerializeVersion);
        writer.Write(this.xCenter);
        writer.Write(this.yCenter);
        writer.Write(this.radius);
        writer.Write(this.startangle);
        writer.Write(this.endangle);
        writer.Write(this.rect.X);
        writer.Write(this.rect.Y);
        writer.Write(this.rect.Width);
        writer.Write(this.rect.Height);

        return SerializationWriter.ReturnData(writer, CalledFromParent);
      }

      /// <summary>
      /// Rejects any version other than 1; the four trailing singles become the rectangle in X, Y,
      /// Width, Height order because C# evaluates constructor arguments left to right.
      /// </summary>
      protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
      {
        Int16 version = reader.ReadOptimizedInt16();

        if (version != m_iBinarySerializeVersion)
        {
          throw new Exception(SerializationReader.GetVersionMismatchMessage());
        }

        this.xCenter = reader.ReadSingle();
        this.yCenter = reader.ReadSingle();
        this.radius = reader.ReadSingle();
        this.startangle = reader.ReadSingle();
        this.endangle = reader.ReadSingle();
        this.rect = new RectangleF(reader.ReadSingle(), reader.ReadSingle(), reader.ReadSingle(), reader.ReadSingle());

        if (!CalledFromParent)
        {
          reader.Close();
        }
      }

      #endregion
    }

    /// <summary>
    /// Text piece drawn inside one of nine cells of the region's pixel bounds. Its binary format is
    /// version 2 while the XML element says version 1; the two numbers are independent.
    /// </summary>
    [Serializable()]
    public class RegionText : WELLERIARenderControlBinarySerialization, IComparable
    {
      /// <summary>
      /// Version 1 streams are also accepted by LoadBinarySerialization; the version goes to the
      /// colour reader, so only the colour's encoding can differ between them.
      /// </summary>
      protected const Int16 m_iBinarySerializeVersion = 2;

      protected float m_fSize;
      protected Color cFontColor;
      protected string sTextToDraw, sFace;
      /// <summary>
      /// nStyle holds FontStyle bits as an int and is cast back for PrimeHelper.GetFont and passed
      /// to GraphicsPath.AddString.
      /// </summary>
      protected int nAngle, nStyle;

      protected bool m_bShowText;
      protected RegionTextLocation m_eLocation;
      public RegionText() : this(0, Color.Black, "", "", 0, 0, RegionTextLocation.LowerLeft, false) { }
      public RegionText(float size, System.Drawing.Color c, string text, string face, int angle, int style, RegionTextLocation location, bool showText)
      {
        this.m_fSize = size;
        this.cFontColor = c;
        this.sTextToDraw = text;
        this.sFace = face;
        this.nAngle = angle;
        // Only styles 0 to 4 are kept; anything else becomes FontStyle.Regular (0). With Bold 1,
        // Italic 2 and Underline 4, this keeps 3 (bold italic) but turns 5 (bold underline) or 8
        // (strikeout) into Regular. The Style setter and both loaders assign without this check.
        this.nStyle = ((style < 0) || (style > 4)) ? (int)FontStyle.Regular : style;
        this.m_eLocation = location;
        this.m_bShowText = showText;
      }

      /// <summary>
      /// Returns 0 for any other RegionText whatever its content, so two text pieces always count
      /// as equal in RegionItem and DrawRegion comparisons.
      /// </summary>
      public int CompareTo(object obj)
      {
        int Value = 0;
        if (!(obj is RegionText))
        {
          Value = -1;
        }

        return Value;
      }

      public float Size
      {
        get { return m_fSize; }
        set { m_fSize = value; }
      }

      public int Angle
      {
        get { return nAngle; }
        set { nAngle = value; }
      }
      public int Style
      {
        get { return nStyle; }
        set { nStyle = value; }
      }
      public string Face
      {
        get { return sFace; }
        set { sFace = value; }
      }
      public string TextToDraw
      {
        get { return sTextToDraw; }
        set { sTextToDraw = value; }
      }
      public Color FontColor
      {
        get { return cFontColor; }
        set { cFontColor = value; }
      }
      public RegionTextLocation Location
      {
        get { return m_eLocation; }
        set { m_eLocation = value; }
      }
      public bool ShowText
      {
        get { return m_bShowText; }
        set { m_bShowText = value; }
      }
      public string GetSerialization()
      {
        System.Text.StringBuilder oSB = new System.Text.StringBuilder();
        XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
        GetSerialization(myXmlTextWriter);
        myXmlTextWriter.Flush();
        myXmlTextWriter.Close();
        return oSB.ToString();
      }
      /// <summary>
      /// Writes every field unconditionally; booleans come out as True or False, which bool.Parse
      /// in the loader accepts.
      /// </summary>
      public void GetSerialization(XmlWriter myXmlTextWriter)
      {
        myXmlTextWriter.WriteStartElement("RegionText");
        myXmlTextWriter.WriteAttributeString("version", "1");
        IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;

        myXmlTextWriter.WriteStartElement("size");
        myXmlTextWriter.WriteAttributeString("value", m_fSize.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("fontcolor");
        myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(cFontColor));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("texttodraw");
        myXmlTextWriter.WriteAttributeString("value", sTextToDraw.ToString());
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("face");
        myXmlTextWriter.WriteAttributeString("value", sFace.ToString());
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("angle");
        myXmlTextWriter.WriteAttributeString("value", Angle.ToString());
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("style");
        myXmlTextWriter.WriteAttributeString("value", nStyle.ToString());
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("location");
        myXmlTextWriter.WriteAttributeString("value", ((int)m_eLocation).ToString());
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("showtext");
        myXmlTextWriter.WriteAttributeString("value", m_bShowText.ToString());
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteEndElement();
      }
      public void LoadSerialization(string serializedData)
      {
        XmlDocument oDoc = new XmlDocument();
        oDoc.XmlResolver = null;
        oDoc.LoadXml(serializedData);
        XmlNode oParentNode = oDoc.DocumentElement;
        LoadSerialization(oParentNode);
      }
      /// <summary>
      /// showtext is the only optional element: data without it loads with the text visible, unlike
      /// the parameterless constructor's false. The colour goes through
      /// MyUtility.LoadColorSerialization with the element names fontcolorname and fontcolor and
      /// the current colour.
      /// </summary>
      public void LoadSerialization(System.Xml.XmlNode node)
      {
        XmlNode S1Node;
        IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;
        if( node.Attributes != null )
        {
          S1Node = node.Attributes.GetNamedItem("CultureInfo");
          if (S1Node != null)
          {
            fp = new System.Globalization.CultureInfo(S1Node.Value, true);
          }
        }

        S1Node = node.SelectSingleNode("size");
        this.m_fSize = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        cFontColor = MyUtility.LoadColorSerialization(node, cFontColor, "fontcolorname", "fontcolor");

        S1Node = node.SelectSingleNode("texttodraw");
        this.sTextToDraw = MyUtility.GetAttrValue(S1Node, 0);

        S1Node = node.SelectSingleNode("face");
        this.sFace = MyUtility.GetAttrValue(S1Node, 0);

        S1Node = node.SelectSingleNode("angle");
        this.Angle = int.Parse(MyUtility.GetAttrValue(S1Node, 0));

        S1Node = node.SelectSingleNode("style");
        this.nStyle = int.Parse(MyUtility.GetAttrValue(S1Node, 0));
        
        S1Node = node.SelectSingleNode("location");
        this.m_eLocation = (RegionTextLocation)int.Parse(MyUtility.GetAttrValue(S1Node, 0));

        S1Node = node.SelectSingleNode("showtext");
        if (S1Node == null)
        {
          this.m_bShowText = true;
        }
        else
        {
          this.m_bShowText = bool.Parse(MyUtility.GetAttrValue(S1Node, 0));
        }
      }

      #region WELLERIARenderControlBinarySerialization

      /// <summary>
      /// Field order here is the contract with LoadBinarySerialization; the colour is stored as the
      /// string from MyUtility.ConvertColorToString.
      /// </summary>
      protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
      {
        writer.WriteOptimized((Int16)m_iBinarySerializeVersion);
        writer.Write(m_fSize);
        writer.Write(MyUtility.ConvertColorToString(cFontColor));
        writer.Write(sTextToDraw);
        writer.Write(sFace);
        writer.Write(Angle);
        writer.Write(nStyle);
        writer.Write(Convert.ToInt32(m_eLocation));
        writer.Write(m_bShowText);
        return SerializationWriter.ReturnData(writer, CalledFromParent);
      }

      /// <summary>
      /// Accepts versions 1 and 2 and rejects zero, negative and newer values; a stream tagged 3
      /// throws with the mismatch message.
      /// </summary>
      protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
      {
        Int16 version = reader.ReadOptimizedInt16();

        if (version != m_iBinarySerializeVersion)
        {
          if ((version > m_iBinarySerializeVersion) || version <= 0)
          {
            throw new Exception(SerializationReader.GetVersionMismatchMessage());
          }
        }

        m_fSize = reader.ReadSingle();
        cFontColor = MyUtility.LoadColorSerialization(reader, version, cFontColor);
        sTextToDraw = reader.ReadString();
        sFace = reader.ReadString();
        Angle = reader.ReadInt32();
        nStyle = reader.ReadInt32();
        m_eLocation = (RegionTextLocation)reader.ReadInt32();
        m_bShowText = reader.ReadBoolean();

        if (!CalledFromParent)
        {
          reader.Close();
        }
      }

      #endregion
    }

    /// <summary>
    /// Image piece located by a root directory, relative path and file name, with optional tiling,
    /// opacity shading, colour matrix and rotate/flip that DrawRegion applies before drawing the
    /// picture into the region.
    /// </summary>
    [Serializable()]
    public class RegionImage : WELLERIARenderControlBinarySerialization, IComparable
    {
      /// <summary>
      /// Version 3 streams carry a colour matrix string and version 2 and up a rotate/flip value;
      /// LoadBinarySerialization reads those only when the version has them.
      /// </summary>
      protected const Int16 m_iBinarySerializeVersion = 3;

      protected string m_sFilename;
      /// <summary>
      /// Static, so one root directory is shared by every RegionImage; each constructor passes
      /// ImageOverRidePath and the current value to ImagePrimeHelper.GetRootDir and stores the
      /// result for all instances.
      /// </summary>
      protected static string m_sRootDir;
      protected string m_sRelativePath;
      protected bool m_bShowImage;
      protected bool m_bTileImage;
      protected float m_fTileWidth;
      protected float m_fTileHeight;
      protected WrapMode m_WrapMode;
      protected bool m_UseColorShading;
      protected RotateFlipType m_rotateFlipType;
      /// <summary>
      /// Handed to PrimeHelper.BuildColorMatrix at draw time; null means no matrix, and then the
      /// shading settings may apply instead.
      /// </summary>
      protected float[,] m_colorMatrix;

      /// <summary>
      /// The parameterless form starts hidden (showImage false); the file-name form starts shown
      /// with an empty relative path.
      /// </summary>
      public RegionImage() : this("", "", false) { }
      public RegionImage(string filename) : this("", filename, true) { }

      /// <summary>
      /// These initializers run before the body of the constructor that is chained to, so every new
      /// image starts with transparent shading and full opacity, the same values GetSerialization
      /// leaves out.
      /// </summary>
      protected Color m_ColorShading = Color.Transparent;
      protected float m_fOpacity = 1f;

      public RegionImage(string relativePath, string filename, bool showImage)
      {
        m_sRootDir = ImagePrimeHelper.GetRootDir(ImageOverRidePath, m_sRootDir);
        m_sFilename = filename;
        m_sRelativePath = relativePath;
        m_bShowImage = showImage;
      }

      /// <summary>
      /// Equality test by file name only; relative path, tiling and shading are ignored, so one
      /// file with two different settings compares 0.
      /// </summary>
      public int CompareTo(object obj)
      {
        int Value = 0;
        if (obj is RegionImage)
        {
          string sFilename = ((RegionImage)obj).Filename;
          if (sFilename != this.Filename)
          {
            Value = -1;
          }
        }
        else
        {
          Value = -1;
        }

        return Value;
      }
      public string RootDir
      {
        get { return m_sRootDir; }
      }
      public string Filename
      {
        get { return m_sFilename; }
        set { m_sFilename = value; }
      }
      public string RelativePath
      {
        get { return m_sRelativePath; }
        set { m_sRelativePath = value; }
      }
      public bool ShowImage
      {
        get { return m_bShowImage; }
        set { m_bShowImage = value; }
      }
      public bool TileImage
      {
        get { return m_bTileImage; }
        set { m_bTileImage = value; }
      }
     
      public float TileWidth
      {
        get { return m_fTileWidth; }
        set { m_fTileWidth = value; }
      }

      public float TileHeight
      {
        get { return m_fTileHeight; }
        set { m_fTileHeight = value; }
      }

      public WrapMode WrapMode
      {
        get { return m_WrapMode; }
        set { m_WrapMode = value; }
      }

      public bool UseColorShading
      {
        get { return m_UseColorShading; }
        set { m_UseColorShading = value; }
      }

      public Color ColorShading
      {
        get { return m_ColorShading; }
        set { m_ColorShading = value; }
      }

      public float Opacity
      {
        get { return m_fOpacity; }
        set { m_fOpacity = value; }
      }

      public RotateFlipType RotateFlip
      {
        get { return m_rotateFlipType; }
        set { m_rotateFlipType = value; }
      }

      public float[,] ColorMatrix
      {
        get { return m_colorMatrix; }
        set { m_colorMatrix = value; }
      }

      /// <summary>
      /// Copies every setting into a new instance; the colour matrix array is duplicated so the
      /// copy's matrix can change independently, and a null matrix stays null. The constructor
      /// recomputes the shared static root directory.
      /// </summary>
      public RegionImage Clone()
      {
        RegionImage oRSI = new RegionImage(this.RelativePath, this.Filename, this.ShowImage)
        {
          ShowImage = this.ShowImage,
          UseColorShading = this.UseColorShading,
          Opacity = this.Opacity,
          ColorShading = this.ColorShading,
          WrapMode = this.WrapMode,
          TileImage = this.TileImage,
          TileWidth = this.TileWidth,
          TileHeight = this.TileHeight,
          RotateFlip = this.RotateFlip,
          ColorMatrix = (float[,])this.ColorMatrix?.Clone(),
        };

        return oRSI;
      }

      /// <summary>
      /// Static and read by every constructor when it refreshes the shared root directory.
      /// </summary>
      public static string ImageOverRidePath { get; set; }

      public string GetSerialization()
      {
        System.Text.StringBuilder oSB = new System.Text.StringBuilder();
        XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
        GetSerialization(myXmlTextWriter);
        myXmlTextWriter.Flush();
        myXmlTextWriter.Close();
        return oSB.ToString();
      }

      /// <summary>
      /// Builds the key DrawThisPrimeGraphics uses to look up and store pre-rendered bitmaps: every
      /// setting that changes the picture, joined by semicolons, with the shading colour as an ARGB
      /// int and rotate/flip as its number. The root directory is not part of the key. Floats are
      /// formatted by string interpolation in the current culture.
      /// </summary>
      public string GetHashString()
      {
        return $"{m_sFilename};{m_sRelativePath};{m_bShowImage};{m_bTileImage};{m_UseColorShading};" +
          $"{m_WrapMode};{m_fOpacity};{m_fTileWidth};{m_fTileHeight};{ColorShading.ToArgb()};{(int)m_rotateFlipType};" +
          $"{PrimeHelper.ConvertMatrixToString(m_colorMatrix)}";
      }

      /// <summary>
      /// Only filename, relativepath and showimage are always written; every other element appears
      /// only when its value differs from what a new instance starts with: false, Tile, 1, 0,
      /// Transparent, RotateNoneFlipNone or null.
      /// </summary>
      public void GetSerialization(XmlWriter myXmlTextWriter)
      {
        myXmlTextWriter.WriteStartElement("RegionImage");
        myXmlTextWriter.WriteAttributeString("version", "1");

        myXmlTextWriter.WriteStartElement("filename");
        myXmlTextWriter.WriteAttributeString("value", m_sFilename);
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("relativepath");
        myXmlTextWriter.WriteAttributeString("value", m_sRelativePath);
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("showimage");
        myXmlTextWriter.WriteAttributeString("value", m_bShowImage.ToString());
        myXmlTextWriter.WriteEndElement();

        if (m_bTileImage)
        {
          myXmlTextWriter.WriteStartElement("tileimage");
          myXmlTextWriter.WriteAttributeString("value", m_bTileImage.ToString());
          myXmlTextWriter.WriteEndElement();
        }

        if (m_UseColorShading)
        {
          myXmlTextWriter.WriteStartElement("usecolorshading");
          myXmlTextWriter.WriteAttributeString("value", m_UseColorShading.ToString());
          myXmlTextWriter.WriteEndElement();
        }
        
        // WrapMode.Tile is 0, the value the field holds on a new instance, so omitting it here and
        // skipping it on load agree.
        if (m_WrapMode != WrapMode.Tile)//WrapMode.Tile is the default
        {
          myXmlTextWriter.WriteStartElement("wrapmode");
          myXmlTextWriter.WriteAttributeString("value", ((int)m_WrapMode).ToString());
          myXmlTextWriter.WriteEndElement();
        }

        if (m_fOpacity != 1f)
        {
          myXmlTextWriter.WriteStartElement("opacity");
          myXmlTextWriter.WriteAttributeString("value", m_fOpacity.ToString("G9", System.Globalization.CultureInfo.InvariantCulture));
          myXmlTextWriter.WriteEndElement();
        }

        if (m_fTileWidth != 0f)
        {
          myXmlTextWriter.WriteStartElement("tilewidth");
          myXmlTextWriter.WriteAttributeString("value", m_fTileWidth.ToString("G9", System.Globalization.CultureInfo.InvariantCulture));
          myXmlTextWriter.WriteEndElement();
        }
        if (m_fTileHeight != 0f)
        {
          myXmlTextWriter.WriteStartElement("tileheight");
          myXmlTextWriter.WriteAttributeString("value", m_fTileHeight.ToString("G9", System.Globalization.CultureInfo.InvariantCulture));
          myXmlTextWriter.WriteEndElement();
        }
        if (ColorShading != Color.Transparent)
        {
          myXmlTextWriter.WriteStartElement("colorshading");
          myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(this.m_ColorShading));
          myXmlTextWriter.WriteEndElement();
        }
        if (m_rotateFlipType != RotateFlipType.RotateNoneFlipNone)
        {
          myXmlTextWriter.WriteStartElement("rotateFlipType");
          myXmlTextWriter.WriteAttributeString("value", ((int)m_rotateFlipType).ToString());
          myXmlTextWriter.WriteEndElement();
        }
        if (m_colorMatrix != null)
        {
          myXmlTextWriter.WriteStartElement("colorMatrix");
          myXmlTextWriter.WriteAttributeString("value", PrimeHelper.ConvertMatrixToString(this.ColorMatrix));
          myXmlTextWriter.WriteEndElement();
        }
        myXmlTextWriter.WriteEndElement();
      }

      public void LoadSerialization(string serializedData)
      {
        XmlDocument oDoc = new XmlDocument();
        oDoc.XmlResolver = null;
        oDoc.LoadXml(serializedData);
        XmlNode oParentNode = oDoc.DocumentElement;
        LoadSerialization(oParentNode);
      }

      /// <summary>
      /// Required: filename, relativepath and showimage. tileimage and usecolorshading reset to
      /// false when absent; the other optional elements leave the field untouched, which equals the
      /// writer's omitted default only on a fresh instance. Numbers use the invariant culture, with
      /// no CultureInfo attribute override.
      /// </summary>
      public void LoadSerialization(XmlNode node)
      {
        IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;
        XmlNode S1Node = node.SelectSingleNode("filename");
        this.m_sFilename = MyUtility.GetAttrValue(S1Node, 0);

        S1Node = node.SelectSingleNode("relativepath");
        this.m_sRelativePath = MyUtility.GetAttrValue(S1Node, 0);

        S1Node = node.SelectSingleNode("showimage");
        this.m_bShowImage = bool.Parse(MyUtility.GetAttrValue(S1Node, 0));

        S1Node = node.SelectSingleNode("tileimage");
        if (S1Node != null)
          this.m_bTileImage = bool.Parse(MyUtility.GetAttrValue(S1Node, 0));
        else
          this.m_bTileImage = false;
        S1Node = node.SelectSingleNode("usecolorshading");
        if (S1Node != null)
          this.m_UseColorShading = bool.Parse(MyUtility.GetAttrValue(S1Node, 0));
        else
          this.m_UseColorShading = false;
        S1Node = node.SelectSingleNode("wrapmode");
        if (S1Node != null)
          this.m_WrapMode = (WrapMode)int.Parse(MyUtility.GetAttrValue(S1Node, 0));
        S1Node = node.SelectSingleNode("opacity");
        if (S1Node != null)
          this.m_fOpacity = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);
        
        S1Node = node.SelectSingleNode("tilewidth");
        if (S1Node != null)
          this.m_fTileWidth = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);
        S1Node = node.SelectSingleNode("tileheight");
        if (S1Node != null)
          this.m_fTileHeight = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        this.m_ColorShading = MyUtility.LoadColorSerialization(node, this.m_ColorShading, "colorshading", null); 

        S1Node = node.SelectSingleNode("rotateFlipType");
        if (S1Node != null)
          this.m_rotateFlipType = (RotateFlipType)int.Parse(MyUtility.GetAttrValue(S1Node, 0));

        S1Node = node.SelectSingleNode("colorMatrix");
        if (S1Node != null)
          this.m_colorMatrix = PrimeHelper.ConvertStringToMatrix(MyUtility.GetAttrValue(S1Node, 0));

      }

      #region WELLERIARenderControlBinarySerialization

      /// <summary>
      /// Writes all twelve fields every time, defaults included, ending with the matrix as a
      /// string; the order must match LoadBinarySerialization.
      /// </summary>
      protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
      {
        writer.WriteOptimized((Int16)m_iBinarySerializeVersion);
        writer.Write(this.m_sFilename);
        writer.Write(this.m_sRelativePath);
        writer.Write(this.m_bShowImage);
        writer.Write(this.m_bTileImage);
        writer.Write(this.m_UseColorShading);
        writer.Write(Convert.ToInt32(this.m_WrapMode));
        writer.Write(this.m_fOpacity);
        writer.Write(this.m_fTileWidth);
        writer.Write(this.m_fTileHeight);
        writer.Write(MyUtility.ConvertColorToString(this.m_ColorShading));
        writer.Write(Convert.ToInt32(this.m_rotateFlipType));
        writer.Write(PrimeHelper.ConvertMatrixToString(this.m_colorMatrix));

        return SerializationWriter.ReturnData(writer, CalledFromParent);
      }

      /// <summary>
      /// Accepts versions 1 to 3. A version 1 stream ends after the shading colour, leaving
      /// rotate/flip and the matrix at their current values; version 2 adds rotate/flip and version
      /// 3 adds the matrix. The version also goes to the colour reader.
      /// </summary>
      protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
      {
        Int16 version = reader.ReadOptimizedInt16();

        if (version != m_iBinarySerializeVersion)
        {
          if ((version > m_iBinarySerializeVersion) || version <= 0)
          {
            throw new Exception(SerializationReader.GetVersionMismatchMessage());
          }
        }
        
        this.m_sFilename = reader.ReadString();
        this.m_sRelativePath = reader.ReadString();
        this.m_bShowImage = reader.ReadBoolean();
        this.m_bTileImage = reader.ReadBoolean();
        this.m_UseColorShading = reader.ReadBoolean();
        this.m_WrapMode = (WrapMode)reader.ReadInt32();
        this.m_fOpacity = reader.ReadSingle();
        this.m_fTileWidth = reader.ReadSingle();
        this.m_fTileHeight = reader.ReadSingle();
        this.m_ColorShading = MyUtility.LoadColorSerialization(reader, version, this.m_ColorShading);
        if (version > 1)
          this.m_rotateFlipType = (RotateFlipType)reader.ReadInt32();
        if (version > 2)
          this.ColorMatrix = PrimeHelper.ConvertStringToMatrix(reader.ReadString());


        if (!CalledFromParent)
        {
          reader.Close();
        }
      }

      #endregion
    }

    /// <summary>
    /// Straight segment from (x1, y1) to (x2, y2) in model units plus a stored bounding rectangle
    /// that GetThisPrimeRect uses. Changing an end point through the setters leaves rect as it was
    /// until RecalcRect runs.
    /// </summary>
    [Serializable()]
    public class RegionLine : WELLERIARenderControlBinarySerialization, IComparable
    {
      protected const Int16 m_iBinarySerializeVersion = 1;

      protected float x1, y1, x2, y2;
      public RectangleF rect;

      public RegionLine() : this(0, 0, 0, 0, RectangleF.Empty) { }
      public RegionLine(float x1, float y1, float x2, float y2, RectangleF rect)
      {
        this.x1 = x1;
        this.y1 = y1;
        this.x2 = x2;
        this.y2 = y2;
        this.rect = rect;
      }

      /// <summary>
      /// Equality test after rounding each coordinate to a whole number with Math.Round's
      /// round-half-to-even rule: 2.4 and 1.6 both round to 2 and match, while 2.5 rounds to 2 and
      /// 3.5 to 4. The rectangle is not compared.
      /// </summary>
      public int CompareTo(object obj)
      {
        int Value = 0;
        if (obj is RegionLine)
        {
          RegionLine oRL = (RegionLine)obj;
          if (Math.Round(oRL.x1) != Math.Round(this.x1)) { Value = -1; }
          else if (Math.Round(oRL.x2) != Math.Round(this.x2)) { Value = -1; }
          else if (Math.Round(oRL.Y1) != Math.Round(this.Y1)) { Value = -1; }
          else if (Math.Round(oRL.Y2) != Math.Round(this.Y2)) { Value = -1; }
        }
        else
        {
          Value = -1;
        }

        return Value;
      }

      public float X1
      {
        get { return x1; }
        set { x1 = value; }
      }
      public float Y1
      {
        get { return y1; }
        set { y1 = value; }
      }
      public float X2
      {
        get { return x2; }
        set { x2 = value; }
      }
      public float Y2
      {
        get { return y2; }
        set { y2 = value; }
      }
      /// <summary>
      /// Normalises the end points into a rectangle of non-negative size, stores it in rect and
      /// returns it. Example: (5, 2) to (1, 8) gives X 1, Y 2, Width 4, Height 6.
      /// </summary>
      public RectangleF RecalcRect()
      {
        float FarX = x1 > x2 ? x1 : x2;
        float NearX = x1 < x2 ? x1 : x2;
        float FarY = y1 > y2 ? y1 : y2;
        float NearY = y1 < y2 ? y1 : y2;

        RectangleF rect = new RectangleF(NearX, NearY, FarX - NearX, FarY - NearY);
        this.rect = rect;
        return rect;
      }
      public string GetSerialization()
      {
        System.Text.StringBuilder oSB = new System.Text.StringBuilder();
        XmlWriter myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
        GetSerialization(myXmlTextWriter);
        myXmlTextWriter.Flush();
        myXmlTextWriter.Close();
        return oSB.ToString();
      }
      public void GetSerialization(XmlWriter myXmlTextWriter)
      {
        myXmlTextWriter.WriteStartElement("RegionLine");
        myXmlTextWriter.WriteAttributeString("version", "1");
        IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;

        myXmlTextWriter.WriteStartElement("x1");
        myXmlTextWriter.WriteAttributeString("value", x1.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("y1");
        myXmlTextWriter.WriteAttributeString("value", y1.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("x2");
        myXmlTextWriter.WriteAttributeString("value", x2.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("y2");
        myXmlTextWriter.WriteAttributeString("value", y2.ToString("G9", fp));
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteStartElement("rect");
        myXmlTextWriter.WriteStartAttribute("value");
        MyUtility.ConvertRectFToString(this.rect, fp, myXmlTextWriter);
        myXmlTextWriter.WriteEndAttribute();
        myXmlTextWriter.WriteEndElement();

        myXmlTextWriter.WriteEndElement();
      }
      public void LoadSerialization(string serializedData)
      {
        XmlDocument oDoc = new XmlDocument();
        oDoc.XmlResolver = null;
        oDoc.LoadXml(serializedData);
        XmlNode oParentNode = oDoc.DocumentElement;
        LoadSerialization(oParentNode);
      }
      /// <summary>
      /// Same parsing rules as RegionArc.LoadSerialization: invariant culture unless a CultureInfo
      /// attribute is present, and all five child elements are required.
      /// </summary>
      public void LoadSerialization(XmlNode node)
      {
        XmlNode S1Node;
        IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;
        if( node.Attributes != null )
        {
          S1Node = node.Attributes.GetNamedItem("CultureInfo");
          if (S1Node != null)
          {
            fp = new System.Globalization.CultureInfo(S1Node.Value, true);
          }
        }
        S1Node = node.SelectSingleNode("x1");
        this.x1 = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        S1Node = node.SelectSingleNode("y1");
        this.y1 = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        S1Node = node.SelectSingleNode("x2");
        this.x2 = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        S1Node = node.SelectSingleNode("y2");
        this.y2 = float.Parse(MyUtility.GetAttrValue(S1Node, 0), fp);

        S1Node = node.SelectSingleNode("rect");
        this.rect = MyUtility.ConvertStringToRectF(MyUtility.GetAttrValue(S1Node, 0), fp);
      }


      #region WELLERIARenderControlBinarySerialization

      /// <summary>
      /// Same layout as RegionArc's binary block minus the angles: version, four end-point floats,
      /// then the rectangle's four values.
      /// </summary>
      protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
      {
        writer.WriteOptimized((Int16)m_iBinarySerializeVersion);
        writer.Write(this.x1);
        writer.Write(this.y1);
        writer.Write(this.x2);
        writer.Write(this.y2);
        writer.Write(this.rect.X);
        writer.Write(this.rect.Y);
        writer.Write(this.rect.Width);
        writer.Write(this.rect.Height);

        return SerializationWriter.ReturnData(writer, CalledFromParent);
      }

      /// <summary>
      /// Only version 1 is accepted; the rectangle is rebuilt from four singles read in X, Y,
      /// Width, Height order.
      /// </summary>
      protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
      {
        Int16 version = reader.ReadOptimizedInt16();

        if (version != m_iBinarySerializeVersion)
        {
          throw new Exception(SerializationReader.GetVersionMismatchMessage());
        }

        this.x1 = reader.ReadSingle();
        this.y1 = reader.ReadSingle();
        this.x2 = reader.ReadSingle();
        this.y2 = reader.ReadSingle();
        this.rect = new RectangleF(reader.ReadSingle(), reader.ReadSingle(), reader.ReadSingle(), reader.ReadSingle());

        if (!CalledFromParent)
        {
          reader.Close();
        }
      }

      #endregion
    }
    #region enums
    public enum RegionType
    {
      Line, Arc, Text, Image,
        // Members the PK libraries name (appended).
        ImageMask = 5,
    }
    /// <summary>
    /// Nine cells of a 3 by 3 grid, stored as integers 0 to 8; CalculateTextStartPoint maps each to
    /// its cell.
    /// </summary>
    public enum RegionTextLocation
    {
      LowerLeft, CenterLeft, UpperLeft,
      LowerMiddle, CenterMiddle, UpperMiddle,
      LowerRight, CenterRight, UpperRight
    }
    #endregion
    #endregion

    #region univeral initialization
    /// <summary>
    /// Shared setup for the public constructors: an empty piece list, dash style 5 and a white line
    /// colour, the same defaults the serialization constructor falls back to and the XML writer
    /// leaves out for the colour.
    /// </summary>
    protected void UniveralDrawRegion(PrimeFill eFill, Color cFill)
    {
      this.eFill = eFill;
      this.cFill = cFill;
      this.oAL = new ArrayList();
      this.linestyle = 5;
      this.LineColor = Color.White;
    }
    #endregion

    #region constructors

    /// <summary>
    /// DrawRegion's own binary version; LoadBinarySerialization also accepts version 1 and passes
    /// the version to every colour read.
    /// </summary>
    protected const Int16 m_iBinarySerializeVersion = 2;

    public DrawRegion() : this(PrimeFill.None) { }

    /// <summary>
    /// Starts true, which is also the value the XML writer leaves out and the serialization
    /// constructor falls back to.
    /// </summary>
    bool m_bSerializeAppliedImage = true; 
 
    public DrawRegion(PrimeFill eFill)
    {
      UniveralDrawRegion(eFill, Color.Empty);
    }

    /// <summary>
    /// When true, hovering draws with the unselected colour; XML stores it only when true, binary
    /// always.
    /// </summary>
    public bool KeepColorWhenSelected { get; set; }

    #endregion

    #region ADrawItems members
    public override PrimeTypes PrimeType
    {
      get { return PrimeTypes.DrawRegion; }
    }

    /// <summary>
    /// After the version and base data: fill kind, fill colour string, item count, each item, dash
    /// style, a flag saying whether an image string follows, that string if so, then
    /// SerializeAppliedImage, KeepColorWhenSelected and the line colour. The flag is false when
    /// image serialization is off, there is no image or the image helper fails, so the reader never
    /// expects a string that was not written.
    /// </summary>
    protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
    {
      writer.WriteOptimized((Int16)m_iBinarySerializeVersion);
      GetBaseSerialization(writer);
      writer.Write(Convert.ToInt32(this.eFill));
      writer.Write(MyUtility.ConvertColorToString(this.cFill));
      writer.Write(this.oAL.Count);
      for (int i = 0; i < this.oAL.Count; i++)
      {
        ((RegionItem)this.oAL[i]).GetBinarySerialization(writer);
      }
      writer.Write(this.linestyle);

      if (this.SerializeAppliedImage)
      {
        if (this.AppliedImage != null)
        {
          string sData = null;
          if (ImageSerializationHelpers.GetImageSerialization(this.AppliedImage, ref sData))
          {
            writer.Write(true);
            writer.Write(sData);
          }
          else
          {
            writer.Write(false);
          }
        }
        else
        {
          writer.Write(false);
        }
      }
      else
      {
        writer.Write(false);
      }

      writer.Write(this.SerializeAppliedImage);
      writer.Write(this.KeepColorWhenSelected);
      writer.Write(MyUtility.ConvertColorToString(this.LineColor));

      return SerializationWriter.ReturnData(writer, CalledFromParent);
    }

    /// <summary>
    /// Reads exactly the layout GetBinarySerialization writes. Items are appended to the existing
    /// oAL rather than replacing it, so a region that already holds pieces keeps them in front.
    /// linestyle is read as Int16 to match the Int16 field that was written.
    /// </summary>
    protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
    {
      Int16 version = reader.ReadOptimizedInt16();

      if (version != m_iBinarySerializeVersion)
      {
        if ((version > m_iBinarySerializeVersion) || version <= 0)
        {
          throw new Exception(SerializationReader.GetVersionMismatchMessage());
        }
      }

      ReadBaseSerialization(reader);
      this.eFill = (PrimeFill)reader.ReadInt32();
      this.cFill = MyUtility.LoadColorSerialization(reader, version, this.cFill);

      int Count = reader.ReadInt32();
      for (int i = 0; i < Count; i++)
      {
        RegionItem oRI = new RegionItem();
        oRI.LoadBinarySerialization(reader);
        this.oAL.Add(oRI);
      }

      this.linestyle = reader.ReadInt16();
      if (reader.ReadBoolean())
      {
        Image imgAppliedImage = null;
        if (ImageSerializationHelpers.LoadImageSerialization(reader.ReadString(), ref imgAppliedImage))
        {
          AppliedImage = imgAppliedImage;
        }
      }
      SerializeAppliedImage = reader.ReadBoolean();

      KeepColorWhenSelected = reader.ReadBoolean();

      this.LineColor = MyUtility.LoadColorSerialization(reader, version, this.LineColor);

      if (!CalledFromParent)
      {
        reader.Close();
      }
    }

    /// <summary>
    /// Linear scan; true as soon as one item carries the given tag, false for an empty list.
    /// </summary>
    public bool ContainsRegion(RegionType type)
    {
      foreach (object oRI in this.oAL)
      {
        if (((RegionItem)oRI).eType == type) { return true; }
      }
      return false;
    }

    /// <summary>
    /// Builds a new region and copies each piece by type: arcs, lines and texts through their
    /// constructors, images through RegionImage.Clone and the applied image through Image.Clone.
    /// Arc Tag values are not carried over, text style is rechecked by the RegionText constructor,
    /// and items of other types are dropped. FillClone runs last with the new region.
    /// </summary>
    public override object Clone()
    {
      DrawRegion oRI = new DrawRegion();
      oRI.Fill = this.Fill;
      oRI.FillPrime = this.FillPrime;
      oRI.LineStyle = this.LineStyle;
      oRI.LineColor = this.LineColor;
      oRI.KeepColorWhenSelected = this.KeepColorWhenSelected;

      if (this.AppliedImage != null)
      {
        oRI.AppliedImage = (Image)this.AppliedImage.Clone(); 
      }
      oRI.SerializeAppliedImage = this.SerializeAppliedImage;

      ArrayList oalRegion = this.RegionItems;
      for (int i = 0; i < oalRegion.Count; i++)
      {
        RegionItem oCriteria = (RegionItem)oalRegion[i];
        switch (oCriteria.Type)
        {
          case RegionType.Arc:
            RegionArc oRA = (RegionArc)oCriteria.Item;
            RegionItem oRICopy = new RegionItem();
            oRICopy.eType = RegionType.Arc;
            oRICopy.oItem = new RegionArc(oRA.CenterX, oRA.CenterY, oRA.Radius, oRA.StartAngle, oRA.EndAngle, oRA.rect);
            oRI.RegionItems.Add(oRICopy);
            break;
          case RegionType.Image:
            RegionImage oImageInfo = (RegionImage)oCriteria.Item;
            RegionItem oRiItem = new RegionItem
            {
              eType = RegionType.Image,
              oItem = oImageInfo.Clone()
            };

            oRI.RegionItems.Add(oRiItem);
            break;
          case RegionType.Line:
            RegionLine oRL = (RegionLine)oCriteria.Item;
            RegionItem oRICopyLine = new RegionItem();
            oRICopyLine.eType = RegionType.Line;
            oRICopyLine.oItem = new RegionLine(oRL.X1, oRL.Y1, oRL.X2, oRL.Y2, oRL.rect);
            oRI.RegionItems.Add(oRICopyLine);
            break;
          case RegionType.Text:
            RegionText oRT = (RegionText)oCriteria.Item;
            RegionItem oRIClone = new RegionItem();
            oRIClone.eType = RegionType.Text;
            oRIClone.oItem = new RegionText(oRT.Size, oRT.FontColor, oRT.TextToDraw, oRT.Face, oRT.Angle, oRT.Style, oRT.Location, oRT.ShowText);
            oRI.RegionItems.Add(oRIClone);
            break;
        }
      }
      FillClone(oRI);

      return oRI;
    }

    /// <summary>
    /// Equality test: 0 when the fill colours share an ARGB value, both lists have equal length and
    /// every item here matches at least one item there by RegionItem.CompareTo. Matching is not
    /// one-to-one: [A, A] against [A, B] gives 0, while [A, B] against [A, A] gives -1 when B
    /// matches neither. Fill kind, dash style and line colour are not compared.
    /// </summary>
    public int CompareTo(object obj)
    {
      int Value = 0;

      if (obj is DrawRegion)
      {
        DrawRegion oDR = (DrawRegion)obj;
        if (oDR.Fill.ToArgb() != this.Fill.ToArgb()) { Value = -1; }
        if ((Value == 0) && (oDR.oAL.Count == this.oAL.Count))
        {
          for (int i = 0; i < this.oAL.Count; i++)
          {
            bool bFound = false;
            object oLeft = this.oAL[i];
            if (oLeft is IComparable)
            {
              IComparable oCompLeft = (IComparable)oLeft;
              for (int x = 0; x < oDR.oAL.Count; x++)
              {
                object oRight = oDR.oAL[x];
                if (oRight is IComparable)
                {
                  IComparable oCompRight = (IComparable)oRight;
                  if (oCompLeft.CompareTo(oCompRight) == 0)
                  {
                    bFound = true;
                  }
                }
              }
            }

            if (!bFound)
            {
              Value = -1;
              break;
            }
          }
        }
        else
        {
          Value = -1;
        }
      }
      else
      {
        Value = -1;
      }
      return Value;
    }
    #region x1-x2 property overrides
    /// <summary>
    /// The region has no single pair of end points, so all four coordinate getters return NaN and
    /// the setters throw NotSupportedException; every comparison with NaN is false.
    /// </summary>
    public override float X1
    {
      get { return float.NaN; }
      set { throw new NotSupportedException("DrawRegion does not support setting X1"); }
    }

    public override float Y1
    {
      get { return float.NaN; }
      set { throw new NotSupportedException("DrawRegion does not support setting Y1"); }
    }

    public override float X2
    {
      get { return float.NaN; }
      set { throw new NotSupportedException("DrawRegion does not support setting X2"); }
    }

    public override float Y2
    {
      get { return float.NaN; }
      set { throw new NotSupportedException("DrawRegion does not support setting Y2"); }
    }

    #endregion

    #endregion

    #region serialization
    /// <summary>
    /// Serialization constructor: eFill, cFill and oAL are required and GetValue throws when one is
    /// missing. Each later field is read in its own try, so data without it falls back to dash
    /// style 5, white, no image and true. KeepColorWhenSelected is not part of this data and stays
    /// false.
    /// </summary>
    protected DrawRegion(SerializationInfo info, StreamingContext c) : base(info, c)
    {
      object oValue;
      oValue = info.GetValue("eFill", typeof(PrimeFill));
      eFill = (PrimeFill)oValue;
      oValue = info.GetValue("cFill", typeof(Color));
      cFill = (Color)oValue;
      oValue = info.GetValue("oAL", typeof(System.Collections.ArrayList));
      oAL = (ArrayList)oValue;

      try
      {
        oValue = info.GetValue("linestyle", typeof(Int16));
        linestyle = (Int16)oValue;
      }
      catch
      {
        this.linestyle = 5;
      }

      try
      {
        oValue = info.GetValue("LineColor", typeof(Color));
        LineColor = (Color)oValue;
      }
      catch
      {
        this.LineColor = Color.White;
      }

      try
      {
        oValue = info.GetValue("AppliedImage", typeof(Image));
        AppliedImage = (Image)oValue;
      }
      catch
      {
        this.AppliedImage = null;
      }

      try
      {
        oValue = info.GetValue("SerializeAppliedImage", typeof(bool));
        SerializeAppliedImage = (bool)oValue;
      }
      catch
      {
        this.SerializeAppliedImage = true;
      }
    }

    /// <summary>
    /// Adds the values under the same names the serialization constructor reads; the item list and
    /// image go to the formatter as objects.
    /// </summary>
    public void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      info.AddValue("eFill", eFill);
      info.AddValue("cFill", cFill);
      info.AddValue("oAL", oAL);
      info.AddValue("linestyle", linestyle);
      info.AddValue("AppliedImage", this.AppliedImage);
      info.AddValue("SerializeAppliedImage", this.SerializeAppliedImage);
      info.AddValue("LineColor", this.LineColor);
    }

    #endregion

    #region member handling
    /// <summary>
    /// Returns the live list, not a copy; callers that add to it change the region directly, as
    /// Clone does.
    /// </summary>
    public ArrayList RegionItems
    {
      get { return oAL; }
      set { oAL = value; }
    }

    public System.Drawing.Color Fill
    {
      get { return cFill; }
      set { cFill = value; }
    }

    public PrimeFill FillPrime
    {
      get { return eFill; }
      set { eFill = value; }
    }

    /// <summary>
    /// Dash style number that DrawThisPrimeGraphics passes to PrimeHelper.ReturnDashStyle.
    /// </summary>
    public short LineStyle
    {
      get { return linestyle; }
      set { linestyle = value; }
    }

    public Color LineColor
    {
      get;
      set;
    }

    /// <summary>
    /// The setter stores the reference, so the caller and the region share one Image object.
    /// </summary>
    public Image AppliedImage
    {
      get { return m_oAppliedImage; }
      set
      {
        if (m_oAppliedImage != value)
        {
          m_oAppliedImage = value;
        }
      }
    }
    public bool SerializeAppliedImage
    {
      get { return m_bSerializeAppliedImage; }
      set
      {
        if (m_bSerializeAppliedImage != value)
        {
          m_bSerializeAppliedImage = value;
        }
      }
    }
    #endregion

    #region ADrawItems specifice functionality

    protected Int16 linestyle;
    /// <summary>
    /// Marked obsolete with the error flag set, so any code that reads or writes this field fails
    /// to compile.
    /// </summary>
    [Obsolete("The WebConfig feature for the DesignPoint application has been discontinued. This property is ignored.", true)]
    protected int regseg;
    protected PrimeFill eFill;
    protected Color cFill;
    /// <summary>
    /// Ordered RegionItem list; lines and arcs join the outline path in this order, and images and
    /// texts are drawn in this order.
    /// </summary>
    protected ArrayList oAL;


    protected Image m_oAppliedImage;

    /// <summary>
    /// Unions the stored rectangles of line and arc pieces in model units; text, image and other
    /// pieces add nothing. The first rectangle replaces the zero start value, so (0, 0) is not
    /// pulled into the union. Example: line rect (1, 2, 4, 6) and arc rect (3, 0, 2, 2) give (1, 0,
    /// 4, 8). With no lines or arcs the result is the empty rectangle at the origin.
    /// </summary>
    public override RectangleF GetThisPrimeRect()
    {
      RectangleF oRet = new RectangleF(0, 0, 0, 0);
      int Count = 1;
      foreach (RegionItem oRI in this.oAL)
      {
        RectangleF oTempRectF = oRet;
        bool bRect = false;
        switch (oRI.eType)
        {
          case RegionType.Arc:
            oTempRectF = ((RegionArc)oRI.oItem).rect;
            bRect = true;
            break;
          case RegionType.Line:
            oTempRectF = ((RegionLine)oRI.oItem).rect;
            bRect = true;
            break;
          case RegionType.Text:
            continue;
        }
        if (bRect)
        {
          if (Count == 1) { oRet = oTempRectF; }
          else { oRet = RectangleF.Union(oRet, oTempRectF); }
          Count++;
        }
      }
      return oRet;
    }

    /// <summary>
    /// Appends a line with its bounding rectangle computed as RegionLine.RecalcRect does, so the
    /// end points may come in either order.
    /// </summary>
    public void AddLine(float x1, float y1, float x2, float y2)
    {
      float FarX = x1 > x2 ? x1 : x2;
      float NearX = x1 < x2 ? x1 : x2;
      float FarY = y1 > y2 ? y1 : y2;
      float NearY = y1 < y2 ? y1 : y2;
      RectangleF rect = new RectangleF(NearX, NearY, FarX - NearX, FarY - NearY);
      RegionItem oRI = new RegionItem();
      oRI.eType = RegionType.Line;
      oRI.oItem = new RegionLine(x1, y1, x2, y2, rect);
      this.oAL.Add(oRI);
    }

    /// <summary>
    /// Only use this method if you measure your angles in radians.
    /// </summary>
    /// <param name="xCenter">X-Coordinate</param>
    /// <param name="yCenter">Y-Coordinate</param>
    /// <param name="radius"></param>
    /// <param name="startradians"></param>
    /// <param name="endradians"></param>
    public void AddArc(float xCenter, float yCenter, float radius, float startradians, float endradians)
    {
      // Converts both angles with PrimeHelper.ConvertRadiansToDegrees before adding the arc;
      // centre and radius pass through unchanged.
      AddArc(xCenter, yCenter, radius, PrimeHelper.ConvertRadiansToDegrees(startradians), PrimeHelper.ConvertRadiansToDegrees(endradians));
    }

    /// <summary>
    /// The radians form for callers that measure in double (the parametric shapes).
    /// </summary>
    public void AddArc(double xCenter, double yCenter, double radius, double startradians, double endradians)
    {
      // Narrowing every argument to float selects the float radians overload above, so the angles
      // here are radians as well.
      AddArc((float)xCenter, (float)yCenter, (float)radius, (float)startradians, (float)endradians);
    }

    /// <summary>
    /// Only use this method if you measure your angles in degrees (0 is far right, 180 far left).
    /// </summary>
    /// <param name="xCenter"></param>
    /// <param name="yCenter"></param>
    /// <param name="radius"></param>
    /// <param name="startangle"></param>
    /// <param name="endangle"></param>
    public void AddArc(float xCenter, float yCenter, float radius, double startangle, double endangle)
    {
      // GetArcWidthHeight gets the angles in radians and returns the rectangle stored with the
      // arc. The stored start is 360 minus start minus end and the stored end is the caller's end:
      // start 30 and end 90 store 240 and 90, which AddArcDxf turns back into 30 and 120.
      PrimeHelper oPH = new PrimeHelper();
      RectangleF oRectF = oPH.GetArcWidthHeight(xCenter, yCenter, radius, PrimeHelper.ConvertDegreesToRadians(startangle), PrimeHelper.ConvertDegreesToRadians(endangle));
      RegionItem oRI = new RegionItem();
      oRI.eType = RegionType.Arc;
      oRI.oItem = new RegionArc(xCenter, yCenter, radius, System.Convert.ToSingle(360 - startangle - endangle), System.Convert.ToSingle(endangle), oRectF);
      this.oAL.Add(oRI);
    }

    /// <summary>
    /// Same as the eight-argument overload with showText true.
    /// </summary>
    public void AddText(float size, Color c, string text, string face, int angle, int style, RegionTextLocation location)
    {
      RegionItem oRI = new RegionItem();
      oRI.eType = RegionType.Text;
      oRI.oItem = new RegionText(size, c, text, face, angle, style, location, true);
      this.oAL.Add(oRI);
    }

    public void AddText(float size, Color c, string text, string face, int angle, int style, RegionTextLocation location, bool showText)
    {
      RegionItem oRI = new RegionItem();
      oRI.eType = RegionType.Text;
      oRI.oItem = new RegionText(size, c, text, face, angle, style, location, showText);
      this.oAL.Add(oRI);
    }

    /// <summary>
    /// Appends a new image item rather than replacing earlier ones; every image in the list is
    /// drawn, in list order.
    /// </summary>
    public void SetImage(string filename)
    {
      this.oAL.Add(new RegionItem(new RegionImage(filename)));
    }

    public void SetImage(string relativePath,  string filename, bool showImage)
    {
      this.oAL.Add(new RegionItem(new RegionImage(relativePath, filename, showImage)));
    }

    /// <summary>
    /// Turns tiling on; tile sizes are in model units and are multiplied by
    /// PixelsPerUnitOfMeasurment at draw time, and a tile whose pixel size is zero or negative is
    /// not drawn.
    /// </summary>
    public void SetImage(string filename, WrapMode wrapMode, float tileWidth, float tileHeight)
    {
      RegionImage image = new RegionImage(filename);
      image.TileImage = true;
      image.WrapMode = wrapMode;
      image.TileWidth = tileWidth;
      image.TileHeight = tileHeight;
      this.oAL.Add(new RegionItem(image));
    }

    /// <summary>
    /// Turns shading on: opacity scales the image's alpha, then the colour is painted over the
    /// whole bitmap unless it is Transparent.
    /// </summary>
    public void SetImage(string filename, Color colorShading, float opacity)
    {
      RegionImage image = new RegionImage(filename);
      image.UseColorShading = true;
      image.ColorShading = colorShading;
      image.Opacity = opacity;
      this.oAL.Add(new RegionItem(image));
    }

    public void SetImage(string filename, WrapMode wrapMode, float tileWidth, float tileHeight, Color colorShading, float opacity)
    {
      RegionImage image = new RegionImage(filename);
      image.UseColorShading = true;
      image.ColorShading = colorShading;
      image.Opacity = opacity;
      image.TileImage = true;
      image.WrapMode = wrapMode;
      image.TileWidth = tileWidth;
      image.TileHeight = tileHeight;
      this.oAL.Add(new RegionItem(image));
    }

    /// <summary>
    /// Writes this object to the StringBuilder with the correct AutoCAD syntax.
    /// </summary>
    /// <param name="sb">the StringBuilder to write to </param>
    /// <param name="LayerName">the "Glass" layer name</param>
    public override void DrawThisPrimeDXF(ref System.Text.StringBuilder sb, string LayerName)
    {
      // Writes DXF entities for lines, arcs and texts in list order; image and other pieces
      // produce nothing.
      foreach (RegionItem oRI in this.oAL)
      {
        switch (oRI.eType)
        {
          case RegionType.Line:
            this.AddLineDxf(ref sb, (RegionLine)oRI.oItem, LayerName);
            break;
          case RegionType.Arc:
            this.AddArcDxf(ref sb, (RegionArc)oRI.oItem, LayerName);
            break;
          case RegionType.Text:
            this.AddTextDxf(ref sb, (RegionText)oRI.oItem, LayerName);
            break;
        }
      }
    }

    /// <summary>
    /// Emits a DXF LINE: group 0 entity type, 8 layer, 62 colour number, 10/20 start and 11/21 end,
    /// numbers in invariant culture so decimals use a dot. Layers containing Glass get colour 1,
    /// the exact name Internal Grille colour 2, any other layer the line colour through
    /// MyUtility.Color2ACI. LayerName must not be null because IndexOf is called on it.
    /// </summary>
    protected virtual void AddLineDxf(ref System.Text.StringBuilder sb, RegionLine oRL, string LayerName)
    {
      string t = "0\nLINE\n8\n" + LayerName + "\n";
      if (LayerName.IndexOf("Glass") > -1)
        t += "62\n" + (1).ToString() + "\n";
      else if (LayerName == "Internal Grille")
        t += "62\n" + (2).ToString() + "\n";
      else
        t += " 62\n" + MyUtility.Color2ACI(this.LineColor) + "\n";
      sb.Append(t);
      sb.Append("10\n" + oRL.X1.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n20\n" + oRL.Y1.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n" + "11\n" + oRL.X2.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n21\n" + oRL.Y2.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n");
    }

    /// <summary>
    /// Emits a DXF ARC with centre 10/20, radius 40 and angles 50/51 in degrees. The stored pair is
    /// turned back into start and end: 240 and 90 give 30 and 120. A negative stored end puts the
    /// end below the start and the swap keeps 50 the smaller value: stored 420 and -90 give 30 and
    /// -60, written as 50 = -60 and 51 = 30.
    /// </summary>
    protected virtual void AddArcDxf(ref System.Text.StringBuilder sb, RegionArc oRA, string LayerName)
    {
      double dStart = 360 - oRA.StartAngle - oRA.EndAngle;
      string t = "0\nARC\n8\n" + LayerName + "\n";
      if (LayerName.IndexOf("Glass") > -1)
        t += "62\n" + (1).ToString() + "\n";
      else if (LayerName == "Internal Grille")
        t += "62\n" + (2).ToString() + "\n";
      else
        t += " 62\n" + MyUtility.Color2ACI(this.LineColor) + "\n";
      sb.Append(t);
      double dEnd = dStart + oRA.EndAngle;
      if (dStart > dEnd)
      {
        double d = dStart;
        dStart = dEnd;
        dEnd = d;
      }
      sb.Append("10\n" + oRA.CenterX.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n20\n" + oRA.CenterY.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n40\n" + oRA.Radius.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n50\n" + dStart.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n51\n" + dEnd.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n");
    }

    /// <summary>
    /// Emits a DXF TEXT on layer 0 whatever LayerName is, placed at the X and Y of the whole
    /// region's model bounds with group 40 height one third of the bounds' height; bounds 9 high
    /// give height 3. Group 1 carries the text itself.
    /// </summary>
    protected virtual void AddTextDxf(ref System.Text.StringBuilder sb, RegionText oRT, string LayerName)
    {
      string t = "0\nTEXT\n8\n0\n";
      System.Windows.Forms.PictureBox dlFormPicture = new System.Windows.Forms.PictureBox();
      Graphics dlAbstract = dlFormPicture.CreateGraphics();
      PrimeHelper oPH = new PrimeHelper();
      Font font = oPH.GetFont(oRT.Face, oRT.Size, (FontStyle)oRT.Style);
      RectangleF oRectF = this.GetThisPrimeRect();
      float sz = oRectF.Height / 3;
      sb.Append(t);
      float xTemp = oRectF.X;
      float yTemp = oRectF.Y;
      sb.Append("10\n" + xTemp.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n20\n" + yTemp.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n40\n " + sz.ToString(System.Globalization.CultureInfo.InvariantCulture) + "\n1\n" + oRT.TextToDraw + "\n");
    }

    /// <summary>
    /// This draws each PrimeItem that makes up a DrawRegion.
    /// </summary>
    /// <param name="graph">the Graphics surface to be drawn on.</param>
    /// <param name="oRP">the renderparams object with propertites needed to perform conversion on values</param>
    /// <param name="fHot">is this PrimeItem hot (ie, a mouse is currently hovering over it)?</param>
    public override bool DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, bool fHot)
    {
      // Changes the caller's Graphics; the mode is not restored on return.
      if (oRP.UseSmoothing)
      {
        graph.SmoothingMode = SmoothingMode.HighQuality;
      }

      RectangleF regionBounds;
      using (GraphicsPath graphicsPath = new GraphicsPath())
      {
        // Only lines and arcs join the path, in list order, so the outline's shape depends on that
        // order; images and texts are handled further down.
        for (Int32 Count = 0; Count < oAL.Count; Count++)
        {
          RegionItem item2 = (RegionItem)oAL[Count];
          switch (item2.eType)
          {
            case RegionType.Line:
              AssembleAndAddLine(graphicsPath, oRP, (RegionLine)item2.oItem);
              break;
            case RegionType.Arc:
              AssembleAndAddArc(graphicsPath, oRP, (RegionArc)item2.oItem);
              break;
          }
        }
        // Closing every figure lets DrawPath and FillPath treat an open chain of segments as a
        // closed shape.
        graphicsPath.CloseAllFigures();

        // Hovering shows the selection colour unless KeepColorWhenSelected is set, in which case
        // HotOption.SelectedButDisplaysAsUnselected is passed instead.
        HotOption hotOption = (fHot) ? ( KeepColorWhenSelected ?  HotOption.SelectedButDisplaysAsUnselected : HotOption.IsSelected ) : HotOption.IsNotSelected;

        Color lineColortouse;
        // Grille regions always outline in black, made partly transparent with NotHotOpacity when
        // not hovered and that value is below 255; other fills take their colour from
        // ADrawItems.GetDrawingColor.
        if (this.FillPrime == PrimeFill.Grille)
        {
          lineColortouse = Color.Black;
          if (hotOption == HotOption.IsNotSelected)
            if( oRP.NotHotOpacity < 255)
              lineColortouse = Color.FromArgb((int)oRP.NotHotOpacity, lineColortouse);
        }
        else
        {
          lineColortouse = ADrawItems.GetDrawingColor(hotOption, this.LineColor, oRP);
        }

        using (Pen pen = new Pen(lineColortouse))
        {
          pen.DashStyle = new PrimeHelper().ReturnDashStyle(this.linestyle);
          graph.DrawPath(pen, graphicsPath);
        }
        // WireOnly skips the fill; GetFillBrush may return null, and then nothing is filled.
        if (!oRP.WireOnly)
        {
          using (Brush brush = GetFillBrush(this.FillPrime, null, graphicsPath, hotOption, oRP, this.cFill))
          {
            if (brush != null)
            {
              graph.FillPath(brush, graphicsPath);
            }
          }
        }
        // Converts the model-unit bounds to a pixel rectangle with Y flipped: top = canvas height
        // - top margin - (Y - origin Y) * scale - height * scale. Example: bounds (10, 5, 20, 10),
        // origin (0, 0), scale 2, margins 5, canvas height 200 give left 25, top 165, size 40 by
        // 20. Images, the applied image and text are placed in this rectangle, so it must stay
        // consistent with the line and arc conversions.
        regionBounds = this.GetThisPrimeRect();
        float ImgLft = oRP.MarginPixelsSide + (regionBounds.X - oRP.Origin.X) * oRP.PixelsPerUnitOfMeasurment;
        float ImgTop = oRP.TotalCanvasHeight - oRP.MarginPixelsTop - ((regionBounds.Y - oRP.Origin.Y) * oRP.PixelsPerUnitOfMeasurment);
        ImgTop = ImgTop - (regionBounds.Height * oRP.PixelsPerUnitOfMeasurment);
        regionBounds = new RectangleF(ImgLft, ImgTop, regionBounds.Width * oRP.PixelsPerUnitOfMeasurment, regionBounds.Height * oRP.PixelsPerUnitOfMeasurment);

        for (int j = 0; j < this.oAL.Count; j++)
        {
          RegionItem item3 = (RegionItem)this.oAL[j];
          if (item3.eType == RegionType.Image)
          {
            RegionImage image = (RegionImage)item3.Item;
            if (!image.ShowImage)
              continue;

            // A cached bitmap for the same hash string is drawn directly and disposed here,
            // skipping loading and every effect.
            Bitmap originalImage = ImageCacheHelper.GetPrerenderedImage(oRP,image.GetHashString());
            if (originalImage is not null)
            {
              using (originalImage)
              {
                PrimeHelper.DoDrawImage(originalImage, graph, regionBounds, graphicsPath);
              }
              continue;
            }
 
            // Loads the source bitmap from the shared root directory, relative path and file name;
            // a null result skips the image.
            string imagePath = ImagePrimeHelper.CombineImagePath(image.RootDir, image.RelativePath, image.Filename);

            using (Bitmap imageItem = ImageCacheHelper.GetImage(oRP, imagePath))
            {
              if (imageItem != null)
              {
                Bitmap targetImage = null;
                try
                {
                  // Effects are exclusive: a colour matrix wins over shading, shading applies only
                  // without a matrix, and with neither the loaded bitmap is used as it is.
                  if (image.ColorMatrix != null)
                  {
                    targetImage = new Bitmap(imageItem.Width, imageItem.Height);
                    using (var colorMatrixGraphic = Graphics.FromImage(targetImage))
                    {
                      var colorMatrix = PrimeHelper.BuildColorMatrix(image.ColorMatrix);

                      if (colorMatrix != null)
                      {
                        var imageAttributes = new ImageAttributes();
                        imageAttributes.SetColorMatrix(colorMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
                        colorMatrixGraphic.DrawImage(imageItem,
                          new Rectangle(0, 0, targetImage.Width, targetImage.Height),
                          0, 0, imageItem.Width, imageItem.Height,
                          GraphicsUnit.Pixel, imageAttributes);
                      }
                      else
                      {
                        // When BuildColorMatrix gives null, the unmodified source bitmap is used.
                        targetImage = imageItem;
                      }
                    }
                  }
                  else if (image.UseColorShading)
                  {
                    targetImage = new Bitmap(imageItem.Width, imageItem.Height);

                    float opacity = image.Opacity;
                    using (var tempgraphic = Graphics.FromImage(targetImage))
                    {
                      ColorMatrix oCM = new ColorMatrix();
                      // Matrix33 scales alpha, so opacity 0.5 halves each pixel's alpha before the
                      // shading colour is painted over the whole bitmap.
                      oCM.Matrix33 = opacity;
                      ImageAttributes imageAttributes = new ImageAttributes();
                      imageAttributes.SetColorMatrix(oCM, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
                      tempgraphic.DrawImage(imageItem,
                      new Rectangle(0, 0, targetImage.Width, targetImage.Height),
                      0, 0, imageItem.Width,
                      imageItem.Height,
                      GraphicsUnit.Pixel, imageAttributes);
                      Color colortouse = image.ColorShading;

                      if (colortouse != Color.Transparent)
                      {
                        using (SolidBrush brush = new SolidBrush(colortouse))
                        {
                          tempgraphic.FillRectangle(brush, 0, 0, targetImage.Width, targetImage.Height);
                        }
                      }
                    }
                  }
                  else
                  {
                    targetImage = imageItem;
                  }


                  // Rotation or flipping is applied in place to the bitmap chosen above.
                  if (image.RotateFlip != RotateFlipType.RotateNoneFlipNone)
                  {
                    targetImage.RotateFlip(image.RotateFlip);
                  }              
                  if (image.TileImage)
                  {
                    // Tile size in pixels; 2.5 units at 40 pixels per unit is a 100-pixel tile.
                    // Convert.ToInt32 rounds halves to even.
                    int nWidth = Convert.ToInt32(image.TileWidth * oRP.PixelsPerUnitOfMeasurment);
                    int nHeight = Convert.ToInt32(image.TileHeight * oRP.PixelsPerUnitOfMeasurment);

                    // Only the part of the region inside the visible clip matters; less than one
                    // pixel in either direction skips the image. This continue is inside the try,
                    // so the finally block still disposes targetImage.
                    RectangleF clippingRectangle = RectangleF.Intersect(graph.VisibleClipBounds, regionBounds);
                    if( clippingRectangle.Width < 1 || clippingRectangle.Height < 1 )
                      continue;
                  
                    // Caps the tile at 3500 by 3500 pixels: 4000 by 2000 (8,000,000) is drawn,
                    // 5000 by 2500 (12,500,000) is skipped. A zero or negative side also skips.
                    int pixelArea = nWidth * nHeight;
                    if (nWidth <= 0 || nHeight <= 0 || pixelArea >= Math.Pow(3500,2))
                    {
                      continue;
                    }
                    // GDI+ throws OutOfMemoryException or ArgumentException for bitmaps it cannot
                    // create; either one only skips this image.
                    try
                    {
                      using (Bitmap imageTileBitmap = new Bitmap(nWidth, nHeight))
                      {
                        using (Graphics tileGraphic = Graphics.FromImage(imageTileBitmap))
                        {
                          // Nearest-neighbour scaling with half-pixel offset draws the source into
                          // one tile without blending neighbouring pixels.
                          tileGraphic.InterpolationMode = InterpolationMode.NearestNeighbor;
                          tileGraphic.PixelOffsetMode = PixelOffsetMode.Half;
                          tileGraphic.DrawImage(targetImage, 0, 0, nWidth, nHeight);
                          using (TextureBrush imageTileBrush = new TextureBrush(imageTileBitmap, image.WrapMode))
                          {
                            float x = 0;
                            float y = 0;
                            float width = imageTileBrush.Image.Width;
                            float height = imageTileBrush.Image.Width;
                            bool flipXtrue = false;
                            bool flipYtrue = false;
                            // The pattern starts at the region's left edge when that lies inside
                            // the visible area; otherwise x steps from that edge in tile widths to
                            // the last tile start at or before the clip's left edge, counting
                            // steps. Example: region X -250, clip X 0, tile 100: -250, -150, -50,
                            // so x = -50 after 3 steps.
                            if (regionBounds.X > graph.VisibleClipBounds.X)
                            {
                              x = regionBounds.X;
                            }
                            else
                            {
                              Int32 numTranslations = 0;
                              float mult = regionBounds.X;
                              while (mult <= clippingRectangle.X)
                              {
                                x = mult;
                                numTranslations += 1;
                                mult += imageTileBrush.Image.Width;
                              }
                              // An odd step count marks the tile at x as one the flip modes
                              // mirror, which the brush shift below accounts for.
                              if (numTranslations % 2 != 0)
                              {
                                flipXtrue = true;
                              }
                            }
                            if (regionBounds.Y > graph.VisibleClipBounds.Y)
                            {
                              y = regionBounds.Y;
                            }
                            else
                            {
                              Int32 numTranslations = 0;
                              float mult = regionBounds.Y;
                              while (mult <= clippingRectangle.Y)
                              {
                                y = mult;
                                numTranslations += 1;
                                mult += imageTileBrush.Image.Height;
                              }
                              if (numTranslations % 2 != 0)
                              {
                                flipYtrue = true;
                              }
                            }
                            // Width is the region's width when its right edge is inside the
                            // visible area; otherwise it grows from one tile width by tile widths
                            // until it passes the clip's right edge.
                            if ((regionBounds.X + regionBounds.Width) <
                                (graph.VisibleClipBounds.X + graph.VisibleClipBounds.Width))
                            {
                              width = regionBounds.Width;
                            }
                            else
                            {
                              float mult = x;
                              while (mult <= (clippingRectangle.X + clippingRectangle.Width))
                              {
                                width += imageTileBrush.Image.Width;
                                mult += imageTileBrush.Image.Width;
                              }
                            }
                            if ((regionBounds.Y + regionBounds.Height) <
                                (graph.VisibleClipBounds.Y + graph.VisibleClipBounds.Height))
                            {
                              height = regionBounds.Height;
                            }
                            else
                            {
                              float mult = y;
                              while (mult <= (clippingRectangle.Y + clippingRectangle.Height))
                              {
                                height += imageTileBrush.Image.Height;
                                mult += imageTileBrush.Image.Height;
                              }
                            }
                            // The brush pattern starts at the temporary bitmap's origin, which
                            // sits at x and y; after an odd step count it is shifted by one tile
                            // so that mirrored and plain tiles alternate in step with the region's
                            // own edge.
                            if (image.WrapMode == WrapMode.TileFlipX && flipXtrue)
                            {
                              imageTileBrush.TranslateTransform(imageTileBrush.Image.Width, 0);
                            }
                            if (image.WrapMode == WrapMode.TileFlipY && flipYtrue)
                            {
                              imageTileBrush.TranslateTransform(0, imageTileBrush.Image.Height);
                            }
                            if (image.WrapMode == WrapMode.TileFlipXY)
                            {
                              if (flipXtrue && flipYtrue)
                              {
                                imageTileBrush.TranslateTransform(imageTileBrush.Image.Width, imageTileBrush.Image.Height);
                              }
                              else if (flipYtrue)
                              {
                                imageTileBrush.TranslateTransform(0, imageTileBrush.Image.Height);
                              }
                              else if (flipXtrue)
                              {
                                imageTileBrush.TranslateTransform(imageTileBrush.Image.Width, 0);
                              }
                            }
                            // The tiled area is rendered once into a bitmap of the computed size,
                            // drawn at (x, y) and stored in the cache under the image's hash
                            // string.
                            using (Bitmap imageTile = new Bitmap(Convert.ToInt32(width), Convert.ToInt32(height)))
                            {

                              using (Graphics tempgraphic = Graphics.FromImage(imageTile))
                              {
                                tempgraphic.FillRectangle(imageTileBrush, 0, 0, Convert.ToInt32(width), Convert.ToInt32(height));
                              }
                              PrimeHelper.DoDrawImage(imageTile, graph, new RectangleF(x, y, width, height), graphicsPath);
                              ImageCacheHelper.SavePrerenderedImage(oRP, image.GetHashString(), imageTile);
                            }
                          }
                        }
                      }
                    }
                    catch (OutOfMemoryException)
                    {
                    }
                    catch(ArgumentException)
                    {
                    }
                  }
                  else
                  {
                    // Untiled images are stretched over the whole pixel bounds and cached under
                    // their hash string.
                    PrimeHelper.DoDrawImage(targetImage, graph, regionBounds, graphicsPath);
                    ImageCacheHelper.SavePrerenderedImage(oRP, image.GetHashString(), targetImage);
                  }
                }
                finally
                {
                  // Disposes the effect bitmap, or the loaded bitmap itself when no effect was
                  // applied.
                  targetImage?.Dispose();
                }
              }
            }
          }
        }

        // The applied image is drawn after every region image, so it lies on top, and it leaves
        // the caller's Graphics set to high-quality interpolation and anti-aliasing.
        if( this.AppliedImage != null )
        {
          graph.InterpolationMode = InterpolationMode.High;
          graph.SmoothingMode = SmoothingMode.AntiAlias;
          PrimeHelper.DoDrawImage(this.AppliedImage, graph, regionBounds, graphicsPath);
        }
      }
      // draw text seperately.  text draw in GDI+ always show up bold-ish.  anti-alliasing behaves differently when drawing texts as gdi-plus paths.  thus every GraphicsPath, other than for drawing
      // text, is drawn before this point
      using (GraphicsPath pathText = new GraphicsPath())
      {
        // Texts are placed in the pixel bounds computed above, so they land in the same rectangle
        // as the images; a text with ShowText false is still laid out but not filled.
        for (int j = 0; j < this.oAL.Count; j++)
        {
          RegionItem item3 = (RegionItem)this.oAL[j];
          if (item3.eType == RegionType.Text)
          {
            // pathText is cleared before each item, so each FillPath fills only the current text.
            pathText.Reset();
            AssembleAndAddText(pathText, oRP, (RegionText)item3.oItem, regionBounds);
            if( ((RegionText)item3.oItem).ShowText )
            {
              using (SolidBrush brush2 = new SolidBrush(((RegionText)item3.oItem).FontColor))
              {
                graph.FillPath(brush2, pathText);
              }
            }
          }
        }
      }
      // Always returns true.
      return true;
    }

    /// <summary>
    /// Converts a model-unit line to pixels: x * scale + side margin - origin X * scale; y is
    /// scaled, passed with the canvas height through PrimeHelper.ReturnCorrectYPos, then the top
    /// margin is subtracted and origin Y * scale added. With scale 2, margin 5 and origin (0, 0), x
    /// 10 becomes 25.
    /// </summary>
    protected void AssembleAndAddLine(GraphicsPath oGP, RenderParams oRP, RegionLine oRL)
    {
      
      float X1 = oRL.X1 * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
      float Y1 = new PrimeHelper().ReturnCorrectYPos(oRL.Y1 * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - oRP.MarginPixelsTop;
      float X2 = oRL.X2 * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
      float Y2 = new PrimeHelper().ReturnCorrectYPos(oRL.Y2 * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - oRP.MarginPixelsTop;

        float OffsetX = oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment;
        float OffsetY = oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment;

      oGP.AddLine(X1- OffsetX, Y1+ OffsetY, X2- OffsetX, Y2+ OffsetY);
    }

    /// <summary>
    /// Works from the full circle's bounding square: centre (10, 10) and radius 5 give the square
    /// from (5, 5) sized 10 by 10, which at scale 2 is 20 by 20 pixels. The top goes through
    /// ReturnCorrectYPos and is then reduced by the square's pixel height and the top margin; the
    /// stored angles go unchanged to PrimeHelper.AddArcIfValid.
    /// </summary>
    protected void AssembleAndAddArc(GraphicsPath oGP, RenderParams oRP, RegionArc oRA)
    {
      float fLeft = oRA.CenterX - oRA.Radius;
      float fTop = oRA.CenterY - oRA.Radius;
      float fWidth = oRA.Radius * 2;
      float fHeight = oRA.Radius * 2;

      float X1, X2;
      float Y1, Y2;
      float Width = fWidth * oRP.PixelsPerUnitOfMeasurment;
      float Height = fHeight * oRP.PixelsPerUnitOfMeasurment;
      X1 = fLeft * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
      Y1 = new PrimeHelper().ReturnCorrectYPos(fTop * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - Height - oRP.MarginPixelsTop;
      X2 = (X1 - (oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment));
      Y2 = (Y1 + (oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment));

      PrimeHelper.AddArcIfValid(oGP, X2, Y2, Width, Height, oRA.StartAngle, oRA.EndAngle);
    }

    /// <summary>
    /// Measures the text with its font on a throwaway 100 by 100 bitmap, picks the cell for its
    /// location, centres the measured size there and adds the glyph outlines to the path. oRT.Size
    /// goes to AddString unscaled, so text size does not follow PixelsPerUnitOfMeasurment.
    /// </summary>
    protected void AssembleAndAddText(GraphicsPath oGP, RenderParams oRP, RegionText oRT, RectangleF RegionBounds)
    {
      RectangleF pathRect, textRect;

      PrimeHelper oPH = new PrimeHelper();
      Font font = oPH.GetFont(oRT.Face, oRT.Size, (FontStyle)oRT.Style);

      SizeF textSize;
      using (Graphics graphics = Graphics.FromImage(new Bitmap(100,100)))
      {
        textSize = graphics.MeasureString(oRT.TextToDraw, font);
      }
      pathRect = this.CalculateTextStartPoint(RegionBounds, oRT.Location);
      textRect = PositionTextInBound(RegionBounds, pathRect, textSize);
      oGP.AddString(oRT.TextToDraw, font.FontFamily, oRT.Style, oRT.Size, textRect, StringFormat.GenericDefault);
    }

    /// <summary>
    /// Starts with the measured size at the cell's corner. If it fits, it is centred in the cell:
    /// cell 100 by 40 and text 60 by 20 shift by 20 and 10. Wider cell but too tall: centred
    /// horizontally in the cell and vertically in the whole region, or given the region's height
    /// when that is too small. Too wide but fitting in height: centred horizontally in the region
    /// or given its width. Every other case, such as an exact width match with too much height,
    /// takes the region's size at the cell corner.
    /// </summary>
    protected RectangleF PositionTextInBound(RectangleF regionBound, RectangleF textBound, SizeF textSize)
    {
      RectangleF retRect = new RectangleF(textBound.Location, textSize);
      float WidthDiff = textBound.Width - retRect.Width;
      float HeightDiff = textBound.Height - retRect.Height;
      if( WidthDiff >= 0 && HeightDiff >= 0 )
      {
        retRect.X += ( WidthDiff/2 );
        retRect.Y += ( HeightDiff/2 );
      }
      else if( WidthDiff > 0 && HeightDiff < 0 )
      {
        retRect.X += (WidthDiff / 2);
        retRect.Height = textBound.Height;
        float RegionHeightDiff;
        if (regionBound.Height > textSize.Height)
        {
          RegionHeightDiff = regionBound.Height - textSize.Height;
          retRect.Y = regionBound.Y + (RegionHeightDiff / 2);
        }
        else
        {
          retRect.Height = regionBound.Height;
          retRect.Y = regionBound.Y;
        }
      }
      else if( WidthDiff < 0 && HeightDiff > 0 )
      {
        float RegionWidthDiff;
        if (regionBound.Width > textSize.Width)
        {
          RegionWidthDiff = regionBound.Width - textSize.Width;
          retRect.X = regionBound.X + (RegionWidthDiff / 2);
        }
        else
        {
          retRect.Width = regionBound.Width;
          retRect.X = regionBound.X;
        }
      }
      else
      {
        retRect.Size = regionBound.Size;
      }

      return retRect;
    }

    /// <summary>
    /// Main algorithm to determine where the desired text should be drawn.
    /// </summary>
    /// <param name="RegionBounds">Main Region bounds rectangle</param>
    /// <param name="Location">Location enum value</param>
    /// <returns>RectangleF to be used as the text bound</returns>
    protected RectangleF CalculateTextStartPoint(RectangleF RegionBounds, RegionTextLocation Location)
    {
      RectangleF oRet = new RectangleF(0, 0, 0, 0);
      PointF oPointF = new PointF(0, 0);
      // Splits the pixel bounds into thirds; Y grows downward on screen, so the Lower row starts
      // two thirds down. Bounds (0, 0, 90, 60) give 30 by 20 cells, and LowerRight returns (60,
      // 40, 30, 20). A value outside the enum leaves the cell at (0, 0).
      float PartialH = ((float)RegionBounds.Height/3);
      float PartialW = ((float)RegionBounds.Width/3);

      float Left1 = ((float)0 * PartialW) + (float)RegionBounds.Left;
      float Left2 = ((float)1 * PartialW) + (float)RegionBounds.Left;
      float Left3 = ((float)2 * PartialW) + (float)RegionBounds.Left;
      float Top1 = ((float)2 * PartialH) + (float)RegionBounds.Top;
      float Top2 = ((float)1 * PartialH) + (float)RegionBounds.Top;
      float Top3 = ((float)0 * PartialH) + (float)RegionBounds.Top;

      switch( Location )
      {
        case RegionTextLocation.CenterLeft:
          oPointF.X = Left1;
          oPointF.Y = Top2;
          break;
        case RegionTextLocation.CenterMiddle:
          oPointF.X = Left2;
          oPointF.Y = Top2;
          break;
        case RegionTextLocation.CenterRight:
          oPointF.X = Left3;
          oPointF.Y = Top2;
          break;
        case RegionTextLocation.LowerLeft:
          oPointF.X = Left1;
          oPointF.Y = Top1;
          break;
        case RegionTextLocation.LowerMiddle:
          oPointF.X = Left2;
          oPointF.Y = Top1;
          break;
        case RegionTextLocation.LowerRight:
          oPointF.X = Left3;
          oPointF.Y = Top1;
          break;
        case RegionTextLocation.UpperLeft:
          oPointF.X = Left1;
          oPointF.Y = Top3;
          break;
        case RegionTextLocation.UpperMiddle:
          oPointF.X = Left2;
          oPointF.Y = Top3;
          break;
        case RegionTextLocation.UpperRight:
          oPointF.X = Left3;
          oPointF.Y = Top3;
          break;
      }
      oRet.Location = oPointF;
      oRet.Width = PartialW;
      oRet.Height = PartialH;

      return oRet;
    }

    #endregion

    /// <summary>
    /// Writes a DrawRegion element with version 1: the base class's elements first, then fill kind,
    /// fill colour, every item inside oAL and linestyle. Optional elements follow only when they
    /// differ from defaults: the image as CDATA when kept and encodable, SerializeAppliedImage only
    /// when false, KeepColorWhenSelected only when true, LineColor only when not Color.White.
    /// </summary>
    public override void GetSerialization(XmlWriter myXmlTextWriter)
    {
      myXmlTextWriter.WriteStartElement("DrawRegion");
      myXmlTextWriter.WriteAttributeString("version", "1");
      base.GetSerialization(myXmlTextWriter);

      myXmlTextWriter.WriteStartElement("eFill");
      myXmlTextWriter.WriteAttributeString("value", ((int)this.eFill).ToString());
      myXmlTextWriter.WriteEndElement();

      myXmlTextWriter.WriteStartElement("cFill");
      myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(this.cFill));
      myXmlTextWriter.WriteEndElement();

       myXmlTextWriter.WriteStartElement("oAL");
      for (int i = 0; i < oAL.Count; i++)
      {
        RegionItem oRI = (RegionItem)this.oAL[i];
        oRI.GetSerialization(myXmlTextWriter);
      }
      myXmlTextWriter.WriteEndElement();

      myXmlTextWriter.WriteStartElement("linestyle");
      myXmlTextWriter.WriteAttributeString("value", linestyle.ToString());
      myXmlTextWriter.WriteEndElement();

      if (this.SerializeAppliedImage)
      {
        if (this.AppliedImage != null)
        {
          string sBase64String = null;
          if (ImageSerializationHelpers.GetImageSerialization(this.AppliedImage, ref sBase64String))
          {
            myXmlTextWriter.WriteStartElement("AppliedImage");
            myXmlTextWriter.WriteCData(sBase64String);
            myXmlTextWriter.WriteEndElement();
          }
        }
      }
      if (!this.SerializeAppliedImage)// dont write it out if the value is true - true is the default
      {
        myXmlTextWriter.WriteStartElement("SerializeAppliedImage");
        myXmlTextWriter.WriteAttributeString("value", this.SerializeAppliedImage.ToString());
      myXmlTextWriter.WriteEndElement();
      }

      if (this.KeepColorWhenSelected)
      {
        myXmlTextWriter.WriteStartElement("KeepColorWhenSelected");
        myXmlTextWriter.WriteAttributeString("value", KeepColorWhenSelected.ToString());
        myXmlTextWriter.WriteEndElement();
      }

      // Color equality also compares how a colour was made, so white built with
      // Color.FromArgb(255, 255, 255) differs from Color.White and is written.
      if (this.LineColor != Color.White)
      {
        myXmlTextWriter.WriteStartElement("LineColor");
        myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(LineColor));
        myXmlTextWriter.WriteEndElement();
      }

      myXmlTextWriter.WriteEndElement();
    }
    /// <summary>
    /// Base fields load first. eFill and oAL are required, and each child of oAL becomes an item
    /// appended to the existing list. linestyle and SerializeAppliedImage keep their current values
    /// when absent, KeepColorWhenSelected becomes false, and the image is read only from a CDATA
    /// first child.
    /// </summary>
    public override void LoadSerialization(XmlNode node)
    {
      base.LoadSerialization(node);
      IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;
      if (node.Attributes != null)
      {
        XmlNode fpNode = node.Attributes.GetNamedItem("CultureInfo");
        if (fpNode != null)
        {
          fp = new System.Globalization.CultureInfo(fpNode.Value, true);
        }
      }
      XmlNode oNode = node.SelectSingleNode("eFill");
      this.eFill = (PrimeFill)int.Parse(MyUtility.GetAttrValue(oNode, 0));

      // The fill colour goes through MyUtility.LoadColorSerialization with the element name cFill
      // and the current colour.
      this.cFill = MyUtility.LoadColorSerialization(node, this.cFill, "cFill", null);

      oNode = node.SelectSingleNode("oAL");
      for (int i = 0; i < oNode.ChildNodes.Count; i++)
      {
        XmlNode oChild = oNode.ChildNodes[i];
        RegionItem oRI = new RegionItem();
        oRI.LoadSerialization(oChild);
        this.oAL.Add(oRI);
      }
      oNode = node.SelectSingleNode("linestyle");
      if (oNode != null)
        this.linestyle = Int16.Parse(MyUtility.GetAttrValue(oNode, 0));

      // The CDATA text is handed to ImageSerializationHelpers.LoadImageSerialization; AppliedImage
      // changes only when that call reports success.
      oNode = node.SelectSingleNode("AppliedImage");
      if (oNode != null)
      {
        XmlCDataSection oCData = null;
        if (oNode.ChildNodes.Count > 0)
        {
          if (oNode.ChildNodes[0] is XmlCDataSection)
          {
            oCData = oNode.ChildNodes[0] as XmlCDataSection;
          }
        }
        if (oCData != null)
        {
          Image oRetval = null;
          if (ImageSerializationHelpers.LoadImageSerialization(oCData.Value, ref oRetval))
          {
            this.AppliedImage = oRetval;
          }
        }
      }
      oNode = node.SelectSingleNode("SerializeAppliedImage");
      if (oNode != null)
        SerializeAppliedImage = bool.Parse(MyUtility.GetAttrValue(oNode, 0));

      oNode = node.SelectSingleNode("KeepColorWhenSelected");
      this.KeepColorWhenSelected = (oNode != null) ? bool.Parse(MyUtility.GetAttrValue(oNode, 0)) : false;

      //colors
      this.LineColor = MyUtility.LoadColorSerialization(node, this.LineColor, "linecolorname", "LineColor");
    }
  }
}
