/*
 * Holds the data for one cluster piece: name, part data, bounding-box sizes, caming and glass
 * counts, an optional image and optional DXF bytes. An instance is either filled from a render
 * layer container, taking its name, color, ID, prime list and box size, or created empty and then
 * filled by LoadSerialization. GetSerialization writes every value as a child element with a
 * single Value attribute, and LoadSerialization reads the same layout back. On load the prime list
 * is re-attached by matching the stored ClusterID against the layer containers passed in, so those
 * containers must already exist. Setting PartNumber also writes the number into that prime list.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Xml;

namespace WeltaRia
{

  public class ClusterPiece : AClusterPiece
  {
    /// <summary>
    /// Written as the Version attribute on the ClusterPiece root element.
    /// </summary>
    private const int SerializationVersion = 0;
    private Guid m_oClusterID;
    private int m_iFriendlyID;
    private string m_sName;
    private string m_sPartName;
    private string m_sPartNumber;
    private string m_sClusterType;
    private string m_sDescription;
    /// <summary>
    /// Raw DXF bytes; they are turned into text with Encoding.Default when written and back into
    /// bytes the same way when loaded.
    /// </summary>
    private byte[] m_sDXF;
    private Single m_fThickness;
    private Single m_fBoxWidth;
    private Single m_fBoxHeight;
    private bool m_bHasBevel;
    /// <summary>
    /// Refers to the same list object as the layer container it came from. PartNumber's setter and
    /// the constructor pass it by ref to SGFunctions, which may change or replace it.
    /// </summary>
    private ArrayList m_alPrimes;
    private Color m_oLineColor;
    private Image m_oImage;
    /// <summary>
    /// Area and BoxArea both read and write this field, and Perimeter and BoxPerimeter both use
    /// m_fBoxPerimeter, so setting one of a pair changes the other.
    /// </summary>
    private Single m_fBoxArea;
    private Single m_fBoxPerimeter;
    private int m_iSolderCount;
    private int m_iGlassPieces;
    private int m_iCamingTotalLength;
    private int m_iCamingArchedPieces;
    private int m_iCamingPieces;

    /// <summary>
    /// Chains with null, so every field keeps its default: null strings, zero sizes and counts, and
    /// an empty Guid. LoadSerialization can then fill them.
    /// </summary>
    public ClusterPiece() : this(null)
    {
    }
    
    public ClusterPiece(Controls.RenderControl.Primes.LayerContainer layerContainer)
    {
      // With no container there is nothing to copy; the object stays in its default state.
      if (layerContainer == null)
        return;

      m_sName = layerContainer.sLayerName;
      m_oLineColor = layerContainer.color;
      m_oClusterID = layerContainer.oLayerID;
      // Keeps the container's own prime list rather than a copy, so changes made through this
      // piece are visible on the layer.
      m_alPrimes = layerContainer.oPrimes;

      m_sPartName = "";
      m_sPartNumber = "";
      m_sDescription = "";

      // Box values come from the layer limits. For example, a 10 by 4 limit gives a perimeter of
      // 2*(10+4)=28 and an area of 40.
      m_fBoxWidth = layerContainer.Limits.Width;
      m_fBoxHeight = layerContainer.Limits.Height;
      m_fBoxPerimeter = 2 * (layerContainer.Limits.Width + layerContainer.Limits.Height);	
      m_fBoxArea = layerContainer.Limits.Width * layerContainer.Limits.Height;
      // Thickness, bevel, cluster type, solder count and image are not set here and keep their
      // defaults.
      m_iGlassPieces = 0;
      m_iCamingTotalLength = 0;
      m_iCamingArchedPieces = 0;
      m_iCamingPieces = 0;

      int iCharacterCount = 0;
      // Takes the part number from the primes, replacing the empty string set just above. The
      // returned character count is not used.
      SGFunctions.ReadPartNumber(ref m_alPrimes, out m_sPartNumber, out iCharacterCount);
    }

    /// <summary>
    /// Builds the XML in a StringBuilder and returns it as a string. Floats use the invariant
    /// culture, while ints and the bool use plain ToString. The DXF and Image elements are left out
    /// when their field is null.
    /// </summary>
    public override string GetSerialization()
    {

      System.Text.StringBuilder sX = new System.Text.StringBuilder();
      XmlWriter owriter = XmlWriter.Create(sX, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

      owriter.WriteStartElement("ClusterPiece");

      owriter.WriteAttributeString("Version", SerializationVersion.ToString());

      // Used only for the float values below.
      System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

      owriter.WriteStartElement("ClusterID");
      owriter.WriteAttributeString("Value", m_oClusterID.ToString());
      owriter.WriteEndElement();

      owriter.WriteStartElement("FriendlyID");
      owriter.WriteAttributeString("Value", m_iFriendlyID.ToString());
      owriter.WriteEndElement();

      owriter.WriteStartElement("Name");
      owriter.WriteAttributeString("Value", m_sName);
      owriter.WriteEndElement();

      owriter.WriteStartElement("PartName");
      owriter.WriteAttributeString("Value", m_sPartName);
      owriter.WriteEndElement();

      owriter.WriteStartElement("PartNumber");
      owriter.WriteAttributeString("Value", m_sPartNumber);
      owriter.WriteEndElement();

      owriter.WriteStartElement("ClusterType");
      owriter.WriteAttributeString("Value", m_sClusterType);
      owriter.WriteEndElement();

      owriter.WriteStartElement("Description");
      owriter.WriteAttributeString("Value", m_sDescription);
      owriter.WriteEndElement();

      if (m_sDXF != null)
      {
        owriter.WriteStartElement("DXF");
        // LoadSerialization turns this text back into bytes with the same Encoding.Default, so
        // both sides depend on the same default code page.
        owriter.WriteAttributeString("Value", System.Text.Encoding.Default.GetString(m_sDXF));
        owriter.WriteEndElement();
      }

      owriter.WriteStartElement("HasBevel");
      owriter.WriteAttributeString("Value", m_bHasBevel.ToString());
      owriter.WriteEndElement();

      owriter.WriteStartElement("Thickness");
      owriter.WriteAttributeString("Value", m_fThickness.ToString(provider));
      owriter.WriteEndElement();

      owriter.WriteStartElement("BoxWidth");
      owriter.WriteAttributeString("Value", m_fBoxWidth.ToString(provider));
      owriter.WriteEndElement();

      owriter.WriteStartElement("BoxHeight");
      owriter.WriteAttributeString("Value", m_fBoxHeight.ToString(provider));
      owriter.WriteEndElement();

      owriter.WriteStartElement("BoxArea");
      owriter.WriteAttributeString("Value", m_fBoxArea.ToString(provider));
      owriter.WriteEndElement();

      owriter.WriteStartElement("BoxPerimeter");
      owriter.WriteAttributeString("Value", m_fBoxPerimeter.ToString(provider));
      owriter.WriteEndElement();

      owriter.WriteStartElement("LineColor");
      // Written as the value from Color2ACI; LoadSerialization turns it back with ACI2Color.
      owriter.WriteAttributeString("Value", Controls.RenderControl.Primes.MyUtility.Color2ACI(m_oLineColor));
      owriter.WriteEndElement();

      owriter.WriteStartElement("GlassPieces");
      owriter.WriteAttributeString("Value", m_iGlassPieces.ToString());
      owriter.WriteEndElement();

      owriter.WriteStartElement("CamingTotalLength");
      owriter.WriteAttributeString("Value", m_iCamingTotalLength.ToString());
      owriter.WriteEndElement();

      owriter.WriteStartElement("CamingArchedPieces");
      owriter.WriteAttributeString("Value", m_iCamingArchedPieces.ToString());
      owriter.WriteEndElement();

      owriter.WriteStartElement("CamingPieces");
      owriter.WriteAttributeString("Value", m_iCamingPieces.ToString());
      owriter.WriteEndElement();

      if (m_oImage != null)
      {
        System.IO.MemoryStream mstream = new System.IO.MemoryStream();
        // The image is stored as a BMP and then written as a base64 text attribute.
        m_oImage.Save(mstream, System.Drawing.Imaging.ImageFormat.Bmp);
        string sMem = Convert.ToBase64String(mstream.ToArray());

        owriter.WriteStartElement("Image");
        owriter.WriteAttributeString("Value", sMem);
        owriter.WriteEndElement();
      }


      // Closes the ClusterPiece root opened at the top.
      owriter.WriteEndElement();

      // Flush and Close must run before the builder is read, or buffered output would be missing
      // from the result.
      owriter.Flush();
      owriter.Close();

      return sX.ToString();
    }

    /// <summary>
    /// Returns an empty string on success, or the exception text if any step throws. Fields
    /// assigned before the failing step keep their new values.
    /// </summary>
    public sealed override string LoadSerialization(XmlNode clusterpiecenode, System.Collections.ArrayList alLayerContainers)
    {
      try
      {
        XmlNode node;
        System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
        // The optional CultureInfo attribute on the root picks the culture used to parse floats.
        // GetSerialization does not write it, so XML from this class is parsed with the invariant
        // culture it was written in.
        if (clusterpiecenode.Attributes != null)
        {
          node = clusterpiecenode.Attributes.GetNamedItem("CultureInfo");
          if (node != null)
          {
            provider = new System.Globalization.CultureInfo(node.Value, true);//ignorecase:true
          }
        }
        node = clusterpiecenode.SelectSingleNode("ClusterID");
        // ClusterID is read first because the prime lookup below depends on it.
        m_oClusterID = new Guid(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0));

        // The first container whose layer ID equals the stored GUID supplies the primes. If none
        // match, m_alPrimes keeps its current value, which is null on a fresh instance.
        foreach (Controls.RenderControl.Primes.LayerContainer layerContainer in alLayerContainers)
        {
          if (layerContainer.oLayerID.Equals(m_oClusterID))
          {
            m_alPrimes = layerContainer.oPrimes;
            break;
          }
        }

        node = clusterpiecenode.SelectSingleNode("FriendlyID");
        m_iFriendlyID = Convert.ToInt32(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0));

        node = clusterpiecenode.SelectSingleNode("Name");
        m_sName = Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0);

        node = clusterpiecenode.SelectSingleNode("PartName");
        m_sPartName = Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0);

        node = clusterpiecenode.SelectSingleNode("PartNumber");
        m_sPartNumber = Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0);

        node = clusterpiecenode.SelectSingleNode("ClusterType");
        m_sClusterType = Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0);

        node = clusterpiecenode.SelectSingleNode("Description");
        m_sDescription = Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0);

        // DXF, BoxWidth, BoxHeight, the four count elements and Image are optional and keep their
        // current values when absent. The other elements are read without a null check.
        node = clusterpiecenode.SelectSingleNode("DXF");
        if (node != null)
        {
          m_sDXF = System.Text.Encoding.Default.GetBytes(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0));
        }

        node = clusterpiecenode.SelectSingleNode("HasBevel");
        // Accepts "True" or "False", as written by bool.ToString in GetSerialization.
        m_bHasBevel = Convert.ToBoolean(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0));

        node = clusterpiecenode.SelectSingleNode("Thickness");
        m_fThickness = Convert.ToSingle(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0), provider);

        node = clusterpiecenode.SelectSingleNode("BoxWidth");
        // If BoxWidth is missing the field stays zero, and the BoxWidth getter then works it out
        // from the primes.
        if (node != null)
        {
          m_fBoxWidth = Convert.ToSingle(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0), provider);
        }

        node = clusterpiecenode.SelectSingleNode("BoxHeight");
        if (node != null)
        {
          m_fBoxHeight = Convert.ToSingle(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0), provider);
        }

        node = clusterpiecenode.SelectSingleNode("BoxArea");
        m_fBoxArea = Convert.ToSingle(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0), provider);

        node = clusterpiecenode.SelectSingleNode("BoxPerimeter");
        m_fBoxPerimeter = Convert.ToSingle(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0), provider);

        node = clusterpiecenode.SelectSingleNode("LineColor");
        m_oLineColor = Controls.RenderControl.Primes.MyUtility.ACI2Color(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0));

        node = clusterpiecenode.SelectSingleNode("GlassPieces");
        if (node != null)
        {
          m_iGlassPieces = int.Parse(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0));
        }

        node = clusterpiecenode.SelectSingleNode("CamingTotalLength");
        if (node != null)
        {
          m_iCamingTotalLength = int.Parse(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0));
        }

        node = clusterpiecenode.SelectSingleNode("CamingArchedPieces");
        if (node != null)
        {
          m_iCamingArchedPieces = int.Parse(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0));
        }

        node = clusterpiecenode.SelectSingleNode("CamingPieces");
        if (node != null)
        {
          m_iCamingPieces = int.Parse(Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0));
        }

        node = clusterpiecenode.SelectSingleNode("Image");
        if (node != null)
        {
          string sMem = Controls.RenderControl.Primes.MyUtility.GetAttrValue(node, 0);
          // An empty Image value is skipped, so m_oImage keeps its current value.
          if (sMem.Length > 0)
          {
            System.IO.MemoryStream mstream = new System.IO.MemoryStream(Convert.FromBase64String(sMem));
            // The memory stream is not disposed because Image.FromStream needs the stream open for
            // as long as the image lives.
            m_oImage = Image.FromStream(mstream)as  System.Drawing.Bitmap;
          }
        }
      }
      catch (Exception ex)
      {
        // Callers detect failure by a non-empty return value, not by an exception.
        return ex.ToString();
      }
      return "";
    }

    public override Guid ID
    {
      set { m_oClusterID = value; }
      get { return m_oClusterID; }
    }

    public override int FriendlyID
    {
      set { m_iFriendlyID = value; }
      get { return m_iFriendlyID; }
    }

    public override string Name
    {
      set { m_sName = value; }
      get { return m_sName; }
    }

    public override string PartName
    {
      set { m_sPartName = value; }
      get { return m_sPartName; }
    }

    public override string PartNumber
    {
      set
      {
        // The new number is stored first, so SetPartNumber below receives it through
        // m_sPartNumber.
        m_sPartNumber = value;
        if (m_alPrimes != null)
        {
          // The bounds are recalculated from the current primes on each set, so the part number is
          // placed using the piece's present geometry and line color.
          System.Drawing.RectangleF layerRect = Controls.RenderControl.Primes.PrimeHelper.RecalculateLimitsPrimes(m_alPrimes);
          int iCharacterCount = 0;
          SGFunctions.SetPartNumber(layerRect, this.LineColor, ref m_alPrimes, m_sPartNumber, ref iCharacterCount);
        }
      }
      get { return m_sPartNumber; }
    }

    public override byte[] DXF
    {
      set
      {
        m_sDXF = value;
      }
      get
      {
        return m_sDXF;
      }
    }

    public override Single BoxWidth
    {
      get
      {
        // A value of zero or less means unknown. In that case the width is taken from the line and
        // arc limits of the primes and stored. For example, after loading XML without BoxWidth,
        // the first read computes and caches the width. If the limits are also zero, it is
        // recomputed on every read.
        if (m_fBoxWidth <= 0) {
          RectangleF layerRect = Controls.RenderControl.Primes.PrimeHelper.GetLimitsLineArc(this.Primes);
          m_fBoxWidth = layerRect.Width;
        }

        return m_fBoxWidth;
      } 

      set
      {
        m_fBoxWidth = value;
      } 
    }

    public override Single BoxHeight
    {
      get
      {
        // Same lazy rule as BoxWidth, using the height of the line and arc limits.
        if (m_fBoxHeight <= 0) {
          RectangleF layerRect = Controls.RenderControl.Primes.PrimeHelper.GetLimitsLineArc(this.Primes);
          m_fBoxHeight = layerRect.Height;
        }

        return m_fBoxHeight;
      } 

      set
      {
        m_fBoxHeight = value;
      } 
    }

    /// <summary>
    /// Reads and writes m_fBoxArea, the same field as BoxArea.
    /// </summary>
    public override Single Area
    {
      get
      {
        return m_fBoxArea;
      }
      set
      {
        m_fBoxArea = value;
      }
    }

    /// <summary>
    /// Reads and writes m_fBoxPerimeter, the same field as BoxPerimeter.
    /// </summary>
    public override Single Perimeter
    {
      get
      {
        return m_fBoxPerimeter;
      }
      set
      {
        m_fBoxPerimeter = value;
      }
    }

    public override Single BoxArea
    {
      get
      {
        return m_fBoxArea;
      }
      set
      {
        m_fBoxArea = value;
      }
    }

    public override Single BoxPerimeter
    {
      get
      {
        return m_fBoxPerimeter;
      }
      set
      {
        m_fBoxPerimeter = value;
      }
    }


    public override string ClusterType
    {
      set { m_sClusterType = value; }
      get { return m_sClusterType; }
    }

    public override string Description
    {
      set { m_sDescription = value; }
      get { return m_sDescription; }
    }

    public override Single Thickness
    {
      set { m_fThickness = value; }
      get { return m_fThickness; }
    }

    public override bool HasBevel
    {
      set { m_bHasBevel = value; }
      get { return m_bHasBevel; }
    }
    
    public override ArrayList Primes
    {
      // Replacing the list does not recompute the stored box width, height, area or perimeter.
      set { m_alPrimes = value; }
      get { return m_alPrimes; }
    }

    public override Color LineColor
    {
      set { m_oLineColor = value; }
      get { return m_oLineColor; }
    }

    public override Image Image
    {
      set { m_oImage = value; }
      get { return m_oImage; }
    }

    public override int SolderCount
    {
      set { m_iSolderCount = value; }
      get { return m_iSolderCount; }
    }

    public override int GlassPieces
    {
      set { m_iGlassPieces = value; }
      get { return m_iGlassPieces; }
    }

    public override int CamingPieces
    {
      set { m_iCamingPieces = value; }
      get { return m_iCamingPieces; }
    }

    public override int CamingTotalLength
    {
      set { m_iCamingTotalLength = value; }
      get { return m_iCamingTotalLength; }
    }

    public override int CamingArchedPieces
    {
      set { m_iCamingArchedPieces = value; }
      get { return m_iCamingArchedPieces; }
    }

  }
}
