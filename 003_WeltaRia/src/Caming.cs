/*
 * Turns one prime container into a caming. The constructor takes the first layer's primes, name
 * and color. It measures their total length and bounding box, and it builds a Truncation over the
 * container that holds the width and the per-piece extend and remove settings. Width, SetWidth,
 * MakeOuterCamingGrowInside and the RD setter all work through that Truncation, so it must exist
 * before any of them is used. GetSerialization writes the fields, the truncation XML, an original
 * cabinet container ID and any nested outer caming. LoadSerialization reads them back and re-links
 * the primes by matching container IDs in the list it is given. GetClone rebuilds from a cloned
 * container and then copies what the constructor cannot recover.
 */
using System;
using System.Text;
using System.Text.RegularExpressions;
using System.Collections;
using System.Xml;
using System.Drawing;
using System.Windows;
using System.ComponentModel;
using System.Globalization;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
    public class Caming : ACaming
    {
        #region Private Variables
        /// <summary>
        /// Takes the container's ID at construction. LoadSerialization uses it to find the matching
        /// container in the supplied list, so a caming and its container stay paired by ID.
        /// </summary>
        private Guid m_oCamingID;
        private int m_iFriendlyID;
        private string m_sName;
        private string m_sPartName;
        private string m_sPartNumber;
        private string m_sDescription;
        private string m_sMaterial;
        /// <summary>
        /// Numeric width. The Width setter also pushes it into the truncation, so this field and
        /// the truncation's width stay equal whenever the property is used.
        /// </summary>
        private float m_fWidth;
        private float m_fBoxWidth;
        private float m_fBoxHeight;
        /// <summary>
        /// Text values serialized as WidthInch and HeartlineInch. Nothing here converts between
        /// them and the numeric width.
        /// </summary>
        private string m_sWidth;
        private string m_sHeartline;

        /// <summary>
        /// Computed from the primes when the container is given to the constructor. On load these
        /// values come from the XML and are not recomputed.
        /// </summary>
        private float m_fTotalLength;
        /// <summary>
        /// Area and Perimeter share these backing fields with BoxArea and BoxPerimeter, so setting
        /// either property of a pair changes both.
        /// </summary>
        private float m_fBoxArea;
        private float m_fBoxPerimeter; 
        private ArrayList m_alPrimes;
        private Color m_oLineColor;
        private PrimeContainer m_oPC;
        private DorroTo.RenderControl.RenderControl m_oRD;
        /// <summary>
        /// Null on an instance built without a container until LoadSerialization replaces it.
        /// Width, SetWidth and MakeOuterCamingGrowInside dereference it.
        /// </summary>
        private Truncation m_oT;
        private bool m_bNeedNoChannel;
        private AStainedGlass m_oSG;

        /// <summary>
        /// Optional nested caming. It is written as a Caming child element inside this one's XML
        /// and is loaded recursively from there.
        /// </summary>
        private ACaming m_oOuterCaming;
        /// <summary>
        /// Starts as an empty container. It is serialized only by ID, and only once it has at least
        /// one layer.
        /// </summary>
        private PrimeContainer m_oOriginalCabinetPrimes; 
        #endregion Private Variables

        #region Serialization Section
        /// <summary>
        /// Written as the Version attribute. LoadSerialization does not read it back.
        /// </summary>
        private const int SerializationVersion = 0; 

        #endregion Serialization Section

        #region Constructor And Destructor
        public Caming(PrimeContainer oPC, DorroTo.RenderControl.RenderControl oRD):base()
        {
            // With a null container every field keeps its default, including a null truncation.
            // The parameterless constructor ends up here and relies on LoadSerialization to fill
            // the object.
            if (oPC == null) return;

            m_oRD = oRD;
            m_oSG = null;
            m_oPC = oPC;

            // Only the first layer is used. If the container has no layers, this new empty
            // LayerContainer supplies the primes, name and color instead.
            LayerContainer oLC = new LayerContainer();
            if (oPC.oLayers.Count > 0) //只考慮第一層
            {
                oLC = (LayerContainer)(oPC.oLayers[0]); //不用考慮直接就拿第一層，結構在殼子內就碰過了
            }
            m_alPrimes = oLC.oPrimes;
            m_sName = oLC.sLayerName;
            // An unnamed container takes the layer's name, so the caming and its container report
            // the same name.
            if (oPC.sName.Length <= 0) oPC.sName = oLC.sLayerName;
            m_oLineColor = oLC.color;
			
            m_oCamingID = oPC.ID;
            m_sPartName = "";
            m_sPartNumber = "";
            m_sDescription = "";
            m_bNeedNoChannel = false;

            SGFunctions.CalcPerimeter(ref m_fTotalLength, m_alPrimes);
            // For example, primes spanning 3 by 2 give a box area of 6 and a box perimeter of 2 *
            // (3 + 2) = 10.
            RectangleF rf = PrimeHelper.GetLimitsLineArc(oLC.oPrimes);
            m_fBoxWidth = rf.Width;
            m_fBoxHeight = rf.Height;
            m_fBoxArea = rf.Width * rf.Height;
            m_fBoxPerimeter = 2 * (rf.Width + rf.Height);

            // The truncation covers the whole container and starts out extending from the outside.
            // MakeOuterCamingGrowInside later switches selected pieces to extend from the inside.
            m_oT = new Truncation(oPC, oRD, ExtendFrom.Outside, false, TruncationPiece.
                                                                      ParentTypes.Caming);
            m_sWidth = "";
            m_sHeartline = "";

            m_oOriginalCabinetPrimes = new PrimeContainer();
        }

        public Caming(PrimeContainer oPC) : this(oPC, null) { }
        public Caming()
            : this(null)
        { }
        #endregion Constructor And Destructor

        #region Interface Functions

        /// <summary>
        /// 產生本Caming的一份拷貝。
        /// </summary>
        /// <returns></returns>
        public override object GetClone()
        {
            // Building from the cloned container re-derives the name, color, total length, box
            // figures and a fresh Truncation. The lines below copy only the settings the
            // constructor cannot recover. SG is not copied, so the clone starts without one.
            Caming loRet = new Caming(m_oPC.GetClone(), m_oRD);
            loRet.NeedNoChannel = m_bNeedNoChannel;
            loRet.m_iFriendlyID = m_iFriendlyID;
            loRet.m_sPartName = m_sPartName;
            loRet.m_sPartNumber = m_sPartNumber;
            loRet.m_sDescription = m_sDescription;
            loRet.m_sMaterial = m_sMaterial;
            loRet.m_sWidth = m_sWidth;
            loRet.m_sHeartline = m_sHeartline;
            // The truncation built from the cloned primes takes this one's width, extension and
            // removal settings.
            loRet.Width = m_fWidth;
            loRet.m_oT.Extend = m_oT.Extend;
            loRet.m_oT.Remove = m_oT.Remove;
            // The original cabinet container and the outer caming are cloned as well, so the copy
            // does not share them with this instance.
            if (m_oOriginalCabinetPrimes != null)
                loRet.OriginalCabinetPrimes = m_oOriginalCabinetPrimes.GetClone();
            if (m_oOuterCaming != null)
                loRet.OuterCaming = (ACaming)m_oOuterCaming.GetClone();

            return loRet;
        }
        /// <summary>
        /// Stained Glass Object，SG為其面板的集合，代表一個組合包。每個Caming在徑處理時，都要把 SG附加上去。
        /// </summary>
        public override AStainedGlass SG
        {
            get
            {
                return m_oSG; //殼子內的格子圖
            }
            set
            {
                m_oSG = value; //殼子內的格子圖
            }
        }

        public override string GetSerialization()
        {
            StringBuilder loRet = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(loRet, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            writer.WriteStartElement("Caming");
            writer.WriteAttributeString("Version", SerializationVersion.ToString());
            // Floats are written in the invariant culture. LoadSerialization parses them the same
            // way unless the node carries a CultureInfo attribute.
            IFormatProvider ci = CultureInfo.InvariantCulture;

            writer.WriteStartElement("CamingID");
            writer.WriteAttributeString("Value", m_oCamingID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("FriendlyID");
            writer.WriteAttributeString("Value", m_iFriendlyID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Name");
            writer.WriteAttributeString("Value", m_sName);
            writer.WriteEndElement();

            writer.WriteStartElement("PartName");
            writer.WriteAttributeString("Value", m_sPartName);
            writer.WriteEndElement();

            writer.WriteStartElement("PartNumber");
            writer.WriteAttributeString("Value", m_sPartNumber);
            writer.WriteEndElement();

            writer.WriteStartElement("Description");
            writer.WriteAttributeString("Value", m_sDescription);
            writer.WriteEndElement();

            writer.WriteStartElement("Material");
            writer.WriteAttributeString("Value", m_sMaterial);
            writer.WriteEndElement();

            writer.WriteStartElement("Width");
            writer.WriteAttributeString("Value", m_fWidth.ToString(ci));
            writer.WriteEndElement();

            writer.WriteStartElement("WidthInch");
            writer.WriteAttributeString("Value", m_sWidth);
            writer.WriteEndElement();

            writer.WriteStartElement("HeartlineInch");
            writer.WriteAttributeString("Value", m_sHeartline);
            writer.WriteEndElement();

            writer.WriteStartElement("BoxWidth");
            writer.WriteAttributeString("Value", m_fBoxWidth.ToString(ci));
            writer.WriteEndElement();

            writer.WriteStartElement("BoxHeight");
            writer.WriteAttributeString("Value", m_fBoxHeight.ToString(ci));
            writer.WriteEndElement();

            writer.WriteStartElement("BoxArea");
            writer.WriteAttributeString("Value", m_fBoxArea.ToString(ci));
            writer.WriteEndElement();

            writer.WriteStartElement("BoxPerimeter");
            writer.WriteAttributeString("Value", m_fBoxPerimeter.ToString(ci));
            writer.WriteEndElement();

            writer.WriteStartElement("TotalLength");
            writer.WriteAttributeString("Value", m_fTotalLength.ToString(ci));
            writer.WriteEndElement();

            writer.WriteStartElement("LineColor");
            writer.WriteAttributeString("Value", MyUtility.Color2ACI(m_oLineColor));
            writer.WriteEndElement();

            // Raw insert of the truncation's XML. LoadSerialization reads it back from the
            // Truncation child node.
            writer.WriteRaw(m_oT.GetSerialization());

            // Only the ID is stored here. The container itself must be in the list passed to
            // LoadSerialization, or the link is not restored.
            if (m_oOriginalCabinetPrimes != null && m_oOriginalCabinetPrimes.oLayers.Count > 0)
            {
                writer.WriteStartElement("OriginalCabinetPrimesID");
                writer.WriteAttributeString("Value", m_oOriginalCabinetPrimes.ID.ToString());
                writer.WriteEndElement();
            }

            //若有外圍，則附加其XML
            if (m_oOuterCaming != null)
                writer.WriteRaw(m_oOuterCaming.GetSerialization());

            // Closes the Caming element after the outer caming's XML, so the outer caming stays
            // nested as a child.
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return loRet.ToString();
        }

        /// <summary>
        /// Returns an empty string on success. On any exception it logs the text and returns it,
        /// leaving whatever fields were already read in place.
        /// </summary>
        public sealed override string LoadSerialization(XmlNode camingnode, ArrayList alPrimeContainers)
        {
            try
            {
                XmlNode tmp;
                IFormatProvider ci = CultureInfo.InvariantCulture;
                if (camingnode.Attributes != null)
                {
                    // An optional CultureInfo attribute on the node overrides the invariant
                    // culture for every float parsed below.
                    tmp = camingnode.Attributes.GetNamedItem("CultureInfo");
                    if (tmp != null)
                        ci = new CultureInfo(tmp.Value, true);
                }

                tmp = camingnode.SelectSingleNode("CamingID");
                this.m_oCamingID = new Guid(MyUtility.GetAttrValue(tmp, 0));

                tmp = camingnode.SelectSingleNode("FriendlyID");
                this.m_iFriendlyID = Convert.ToInt32(MyUtility.GetAttrValue(tmp, 0));

                tmp = camingnode.SelectSingleNode("Name");
                this.m_sName = MyUtility.GetAttrValue(tmp, 0);

                tmp = camingnode.SelectSingleNode("PartName");
                this.m_sPartName = MyUtility.GetAttrValue(tmp, 0);

                tmp = camingnode.SelectSingleNode("PartNumber");
                this.m_sPartNumber = MyUtility.GetAttrValue(tmp, 0);

                tmp = camingnode.SelectSingleNode("Description");
                this.m_sDescription = MyUtility.GetAttrValue(tmp, 0);

                tmp = camingnode.SelectSingleNode("Material");
                if (tmp != null)
                    this.m_sMaterial = MyUtility.GetAttrValue(tmp, 0);

                // The older Thickness element is read first, so a Width element, when both are
                // present, overrides it.
                tmp = camingnode.SelectSingleNode("Thickness"); //因為改名所以新版中找不到Thickness這個值
                if (tmp != null)
                    this.m_fWidth = Convert.ToSingle(MyUtility.GetAttrValue(tmp, 0), ci);

                tmp = camingnode.SelectSingleNode("Width");
                if (tmp != null)
                    this.m_fWidth = Convert.ToSingle(MyUtility.GetAttrValue(tmp, 0), ci);

                tmp = camingnode.SelectSingleNode("WidthInch");
                if (tmp != null)
                    this.m_sWidth = MyUtility.GetAttrValue(tmp, 0);

                if (tmp != null)
                    this.m_sWidth = MyUtility.GetAttrValue(tmp, 0);
                tmp = camingnode.SelectSingleNode("HeartlineInch");
                if (tmp != null)
                    this.m_sHeartline = MyUtility.GetAttrValue(tmp, 0);

                tmp = camingnode.SelectSingleNode("TotalLength");
                this.m_fTotalLength = Convert.ToSingle(MyUtility.GetAttrValue(tmp, 0), ci);

                // Each missing box element leaves its field unchanged rather than recomputing it
                // from the primes.
                tmp = camingnode.SelectSingleNode("BoxWidth");
                if (tmp != null)
                    this.m_fBoxWidth = Convert.ToSingle(MyUtility.GetAttrValue(tmp, 0), ci);

                tmp = camingnode.SelectSingleNode("BoxHeight");
                if (tmp != null)
                    this.m_fBoxHeight = Convert.ToSingle(MyUtility.GetAttrValue(tmp, 0), ci);

                tmp = camingnode.SelectSingleNode("BoxArea");
                if (tmp != null)
                    this.m_fBoxArea = Convert.ToSingle(MyUtility.GetAttrValue(tmp, 0), ci);

                tmp = camingnode.SelectSingleNode("BoxPerimeter");
                if (tmp != null)
                    this.m_fBoxPerimeter = Convert.ToSingle(MyUtility.GetAttrValue(tmp, 0), ci);

                tmp = camingnode.SelectSingleNode("LineColor");
                this.m_oLineColor = MyUtility.ACI2Color(MyUtility.GetAttrValue(tmp, 0));

                tmp = camingnode.SelectSingleNode("Truncation");
                m_oT = new Truncation();
                // Looks up the container whose ID equals the caming ID and takes only its first
                // layer's primes. If none matches, the container and primes keep their previous
                // values, which are null on a parameterless instance, and the truncation is loaded
                // against that.
                foreach (PrimeContainer oPC in alPrimeContainers)
                {
                    if (oPC.ID.Equals(m_oCamingID))
                    {
                        m_oPC = oPC;
                        LayerContainer oLC = (LayerContainer)oPC.oLayers[0]; //只拿第一個Layer
                        m_alPrimes = oLC.oPrimes;
                        break;
                    }
                }
                m_oT.LoadSerialization(tmp, m_oPC);

                tmp = camingnode.SelectSingleNode("OriginalCabinetPrimesID");
                if (tmp != null)
                {
                    Guid id = new Guid(MyUtility.GetAttrValue(tmp, 0));
                    foreach (PrimeContainer oPC in alPrimeContainers)
                    {
                        if (oPC.ID.Equals(id))
                        {
                            this.m_oOriginalCabinetPrimes = oPC;
                            break;
                        }
                    }
                }

                // Loads the outer caming recursively. It receives this instance's SG as it is at
                // this moment; assigning SG here later does not reach it.
                tmp = camingnode.SelectSingleNode("Caming");
                if (tmp != null)
                {
                    m_oOuterCaming = new Caming();
                    m_oOuterCaming.LoadSerialization(tmp, alPrimeContainers);
                    m_oOuterCaming.SG = m_oSG; //最外圍的Caming的SG屬性
                }
            }
            catch (Exception e)
            {
                SGFunctions.Log(e.ToString());
                return e.ToString();
            }

            return "";
        }

        /// <summary>
        /// Width goes through the property first, so the truncation already holds the new width
        /// when it builds the layer.
        /// </summary>
        public override LayerContainer SetWidth(float Width)
        {
            this.Width = Width;
            LayerContainer oLC = m_oT.SetWidth(Width);
            // For cabinet units the part number is appended to the layer name: with layer "Caming"
            // and PartNumber "7" the result is "Caming #7". With no SG or another unit type, the
            // name is unchanged.
            if (m_oSG != null && m_oSG.UnitType == SGUnitType.Cabinet)
                oLC.sLayerName = oLC.sLayerName + " #" + PartNumber;
            return oLC;
        }

        /// <summary>
        /// Finds the single-caming layer, takes the most frequent color among its outer primes as
        /// the outer color, and sets pieces built from primes of that color to extend from the
        /// inside. It can also mark them for removal. The other pieces are then divided into
        /// segments.
        /// </summary>
        public override void MakeOuterCamingGrowInside(bool RemoveOutside)
        {
            // Set before the layer search, so it stays true even when no matching layer is found
            // and the method returns early.
            m_bNeedNoChannel = true;

            Regex reCaming = new Regex(@"caming", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
            Regex reSingle = new Regex(@"single", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
            LayerContainer oLayer = null;
            // The first layer whose name contains both "caming" and "single" in any case is taken,
            // such as "Single Caming" or "CAMING_SINGLE".
            foreach (LayerContainer lc in m_oPC.oLayers)
            {
                if (reCaming.IsMatch(lc.sLayerName) && reSingle.IsMatch(lc.sLayerName))
                {
                    oLayer = lc;
                    break;
                }
            }

            if (oLayer == null)
                return;

            PrimeHelper.RecalculateLimits(oLayer);

            ArrayList alOuterPrimes = PrimeHelper.GetOuterPrimes(oLayer, false, 0.0200F);

            // Uses parallel lists of colors and counts. A color's first sighting stores 0, so
            // every count is its occurrences minus one. Because the offset is the same for every
            // color, the ranking is unchanged. Primes that are neither arcs nor lines count as
            // black.
            ArrayList alColors = new ArrayList();
            ArrayList alCounts = new ArrayList();
            for (int i = 0; i < alOuterPrimes.Count; i++)
            {
                Color oColor = Color.Black;
                if (alOuterPrimes[i] is DrawArc)
                    oColor = ((DrawArc)alOuterPrimes[i]).LineColor;
                else if (alOuterPrimes[i] is DrawLine)
                    oColor = ((DrawLine)alOuterPrimes[i]).LineColor;

                int index = alColors.IndexOf(oColor);
                if (index >= 0)
                {
                    int count = (int)alCounts[index];
                    alCounts[index] = count + 1;
                }
                else
                {
                    alColors.Add(oColor);
                    alCounts.Add(0);
                }
            }
            // Comparison is strictly greater, so on a tie the color seen first wins. For example,
            // the sequence red, blue, red gives counts red 1 and blue 0, so red is chosen.
            int iMaxIndex = 0;
            for (int i = 0; i < alCounts.Count; i++)
            {
                if ((int)alCounts[i] > (int)alCounts[iMaxIndex])
                    iMaxIndex = i;
            }
            Color oOuterColor = (Color)alColors[iMaxIndex];

            ArrayList alOuterPieces = new ArrayList();
            ArrayList alInnerPieces = new ArrayList();
            // Each piece is traced back to the prime it came from. The origin's class name suffix
            // decides which cast reads its color; any other origin counts as black.
            foreach (TruncationPiece p in m_oT.PieceList)
            {
                object oSource;
                string sClass = p.GetOrigin(out oSource);
                Color c = Color.Black;
                if (sClass.EndsWith("DrawArc"))
                    c = ((DrawArc)oSource).LineColor;
                else if (sClass.EndsWith("DrawLine"))
                    c = ((DrawLine)oSource).LineColor;

                // Pieces of the outer color extend from the inside. When RemoveOutside is true,
                // they are also marked with the internal end-start removal.
                if (c.Equals(oOuterColor))
                {
                    alOuterPieces.Add(p.ID);
                    p.Extend = ExtendFrom.Inside;
                    if (RemoveOutside)
                        p.Remove = RemovePair.InternalEndStart;
                }
            }

            // A second pass collects every piece whose ID was not marked as outer.
            foreach (TruncationPiece p in m_oT.PieceList)
            {
                if (!alOuterPieces.Contains(p.ID))
                    alInnerPieces.Add(p.ID);
            }

            // Only the inner pieces are divided. The outer pieces keep their settings from above.
            m_oT.DivideOriginToSegments(0.04F, 0.05F, alInnerPieces);
        }

        public override int CountSolderPoints()
        {
            int loRet = 0;
            // Returns zero when there is no truncation. Otherwise the count comes from the
            // truncation.
            if (this.Truncation != null)
                loRet = this.Truncation.GetSolderPointsCount(false);
            return loRet;
        }

        public int CountIntersectionPoints()
        {
            int loRet = 0;
            return loRet;
        }
        #endregion Interface Functions

        #region Properties
        public override System.Guid ID
		{
			get{ return this.m_oCamingID; }
			set{ this.m_oCamingID = value; }
		}

        public override int FriendlyID
		{
			get
			{
				 return this.m_iFriendlyID;
			}
			set
			{
				this.m_iFriendlyID = value;
			}
		}

        public override bool NeedNoChannel
		{
			get 
			{
                return this.m_bNeedNoChannel;
			}
			set
			{
                this.m_bNeedNoChannel = value;
			}
		}

		public override System.String  Name
		{
			get
			{
				 return this.m_sName;
			}
			set
			{
				// Also renames the container, keeping both names in step as the constructor does.
				// This needs a container to be set.
				this.m_sName = value; this.m_oPC.sName = value;
			}
		}

		public override System.String  PartName
		{
			get
			{
				 return this.m_sPartName;
			}
			set
			{
				this.m_sPartName = value;
			}
		}

		public override System.String  PartNumber
		{
			get
			{
				 return this.m_sPartNumber;
			}
			set
			{
				this.m_sPartNumber = value;
			}
		}

		public override System.String  Description
		{
			get
			{
				 return this.m_sDescription;
			}
			set
			{
				this.m_sDescription = value;
			}
		}

		public override System.String  Material
		{
			get
			{
				 return this.m_sMaterial;
			}
			set
			{
				this.m_sMaterial = value;
			}
		}

        public override float BoxWidth
        {
            get
            {
                return this.m_fBoxWidth;
            }
            set
            {
                this.m_fBoxWidth = value;
            }
        }

        public override float BoxHeight
        {
            get
            {
                return this.m_fBoxHeight;
            }
            set
            {
                this.m_fBoxHeight = value;
            }
        }

        public override float Area
        {
            get
            {
                return this.m_fBoxArea;
            }
            set
            {
                this.m_fBoxArea = value;
            }
        }

        public override float Perimeter
        {
            get
            {
                return this.m_fBoxPerimeter;
            }
            set
            {
                this.m_fBoxPerimeter = value;
            }
        }

        public override float BoxArea
        {
            get
            {
                return this.m_fBoxArea;
            }
            set
            {
                this.m_fBoxArea = value;
            }
        }

        public override float BoxPerimeter
        {
            get
            {
                return this.m_fBoxPerimeter;
            }
            set
            {
                this.m_fBoxPerimeter = value;
            }
        }

		public override float Width
		{
			get
			{
				 return this.m_fWidth;
			}
			set
			{
				this.m_fWidth = value;
                // Keeps the truncation's width equal to this one. This needs the truncation to
                // exist.
                this.m_oT.Width = this.m_fWidth;
			}
		}

		public override System.String  WidthInch
		{
			get
			{
				 return this.m_sWidth;
			}
			set
			{
				this.m_sWidth = value;
			}
		}

		public override System.String  HeartlineInch
		{
			get
			{
				 return this.m_sHeartline;
			}
			set
			{
				this.m_sHeartline = value;
			}
		}

        public override float TotalLength
		{
			get
			{
				 return this.m_fTotalLength;
			}
			set
			{
				this.m_fTotalLength = value;
			}
		}

        public override ArrayList Primes
		{
			get
			{
				 return m_alPrimes;
			}
			set
			{
				m_alPrimes = value;
			}
		}
        
        public override Color LineColor
		{
			get
			{
				 return this.m_oLineColor;
			}
			set
			{
				this.m_oLineColor = value;
			}
		}

        public override PrimeContainer PC
		{
			get
			{
				 return m_oPC;
			}
		}

        public override Truncation Truncation
		{
			get
			{
				 return m_oT;
			}
			set
			{
				m_oT = value;
			}
		}

        public override ACaming OuterCaming
		{
			get
			{
				 return m_oOuterCaming;
			}
			set
			{
				m_oOuterCaming = value;
			}
		}

        public override PrimeContainer OriginalCabinetPrimes
		{
			get
			{
				 return m_oOriginalCabinetPrimes;
			}
			set
			{
				m_oOriginalCabinetPrimes = value;
			}
		}

        /// <summary>
        /// Write-only. The render control is forwarded to the truncation as well, so both use the
        /// same one.
        /// </summary>
        public override DorroTo.RenderControl.RenderControl RD
        {
            set
            {
                m_oRD = value;
                m_oT.RD = value;
            }
        }
        #endregion Properties
    }
}
