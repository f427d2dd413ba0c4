/*
 * Wraps one closed outline, held as the first layer of a PrimeContainer, as a box piece:
 * construction measures the outline's bounding size, area and perimeter and builds a BoxTruncation
 * over its line and arc primes. Box values are written to and read from XML as one element per
 * value, with the truncation's own XML nested inside. On load the box reattaches to the
 * PrimeContainer in the supplied list whose ID matches the saved BoxID. BoxTruncation splits and
 * groups the outline's pieces by the window shape of the owning box's SG, so its Parent and that
 * SG must be set before ModifyPieces or PiecesGrouping run. Its SetTruncationInfo intersects the
 * two pair primes of one piece with those of a neighbour and records where each should be cut.
 */
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using System.Text;
using System.Windows;
using System.Xml;
using static ZALDETIA.CommonLibrary.XmlSettingHelper;
using Pen = System.Drawing.Pen;

namespace WeltaRia
{
	/// <summary>
	/// the Box class.
	/// </summary>
	public class Box : ABox
	{
		/// <summary>
		/// Written as the Version attribute of the Box element; LoadSerialization does not read it
		/// back.
		/// </summary>
		private const int SerializationVersion = 0;
		/// <summary>
		/// Holds the PrimeContainer's ID; LoadSerialization uses it to find the matching container
		/// again.
		/// </summary>
		private System.Guid m_oBoxID;
		private int m_iFriendlyID;

		private string m_sName;
		private string m_sPartName; 
		private string m_sPartNumber;
		private string m_sBoxType;
		private string m_sDescription;

		/// <summary>
		/// Text kept for the WidthInch property and element, separate from the numeric m_fWidth.
		/// </summary>
		private string m_sWidth;
		private string m_sMaterial;
		private string m_sHeartline;

		/// <summary>
		/// Width and height of the rectangle that bounds the line and arc primes, as returned by
		/// PrimeHelper.GetLimitsLineArc.
		/// </summary>
		private float m_fBoxWidth;
		private float m_fBoxHeight;

		/// <summary>
		/// Numeric width, forwarded to the truncation by the Width setter and by SetWidth.
		/// </summary>
		private float m_fWidth;
		private string m_sLimitationType;
		private string m_sLimitationWidth;

		/// <summary>
		/// Holds the same ArrayList object as the layer's oPrimes, so changes made through either
		/// reference are seen by both.
		/// </summary>
		private ArrayList m_alPrimes;
		private System.Drawing.Color m_oLineColor;
		/// <summary>
		/// Area is the area of the layer's Limits rectangle and Perimeter comes from
		/// SGFunctions.CalcPerimeter over the primes; BoxArea and BoxPerimeter come from the
		/// line/arc bounding rectangle. For a 10 by 4 rectangle, BoxArea is 40 and BoxPerimeter is
		/// 2*(10+4) = 28.
		/// </summary>
		private float m_fArea;
		private float m_fPerimeter;
		private float m_fBoxArea;
		private float m_fBoxPerimeter;

		private DorroTo.RenderControl.Primes.PrimeContainer m_oPC;
		private DorroTo.RenderControl.RenderControl m_oRD;

		/// <summary>
		/// Created by the PrimeContainer constructor or by LoadSerialization; the LayerContainer
		/// and default constructors leave it null.
		/// </summary>
		private Truncation m_oT;

		private AStainedGlass m_oSG;

		/// <summary>
		/// the constructor to load PrimeContainer.
		/// </summary>
		/// <param name="oPC"></param>
		public Box(DorroTo.RenderControl.Primes.PrimeContainer oPC, DorroTo.RenderControl.RenderControl oRD)
		{
			// With a null container every field stays at its default and no truncation is made.
			if(oPC == null)
				return;

			m_oRD = oRD;
			m_oPC = oPC;

			// Only the first layer is used, so the container must have at least one layer and that
			// layer must be a LayerContainer.
			DorroTo.RenderControl.Primes.LayerContainer LC = (DorroTo.RenderControl.Primes.LayerContainer)oPC.oLayers[0];
			m_alPrimes = LC.oPrimes;
			m_sName = LC.sLayerName;
			m_oLineColor = LC.color;

			m_oBoxID = oPC.ID;
			m_sBoxType = "";
			m_sMaterial = "";
			// An unnamed container takes the layer's name, so both names agree from the start.
			if(oPC.sName.Length<=0)
				oPC.sName = LC.sLayerName;

			// Limitation type and width come from the layer through SGFunctions; LoadSerialization
			// later overwrites them.
			SGFunctions.GetTypeWidthLimitation(LC, out m_sLimitationType, out m_sLimitationWidth);

			//"Box Width", "Box Height"
			RectangleF rfLimit = DorroTo.RenderControl.Primes.PrimeHelper.GetLimitsLineArc(LC.oPrimes);
			m_fBoxWidth = rfLimit.Width;
			m_fBoxHeight = rfLimit.Height;

			// Area comes from the layer Limits and BoxArea from rfLimit, so the two values are
			// measured over different rectangles.
			m_fArea = LC.Limits.Width*LC.Limits.Height;
			m_fBoxArea = rfLimit.Width*rfLimit.Height;

			SGFunctions.CalcPerimeter(ref m_fPerimeter, m_alPrimes);
			m_fBoxPerimeter = 2*(rfLimit.Width + rfLimit.Height);

			// The truncation extends from both ends and marks its pieces with the LayerContainer
			// parent type, which SetTruncationInfo handles specially.
			m_oT = new BoxTruncation(oPC, oRD, ExtendFrom.Both, true, TruncationPiece.ParentTypes.LayerContainer);
			// Parent must be set because BoxTruncation reads the owning box's SG window shape when
			// it modifies and groups pieces.
			m_oT.Parent = this; 

			m_sWidth = "";

			m_sHeartline = "";
		}
		/// <summary>
		/// load from LayerContainer.
		/// </summary>
		/// <param name="oLC"></param>
		public Box(DorroTo.RenderControl.Primes.LayerContainer oLC)
		{
			if(oLC == null)
				return;

			// Only primes, name, colour, area and perimeter are filled; ID, PrimeContainer, box
			// size and truncation stay at their defaults.
			m_alPrimes = oLC.oPrimes;
			m_sName = oLC.sLayerName;
			m_oLineColor = oLC.color;

			m_fArea = oLC.Limits.Width*oLC.Limits.Height;

			SGFunctions.CalcPerimeter(ref m_fPerimeter, m_alPrimes);
		}
		/// <summary>
		/// Chains to the LayerContainer overload with null, which returns at once and leaves every
		/// field for LoadSerialization to fill.
		/// </summary>
		public Box():this((DorroTo.RenderControl.Primes.LayerContainer)null)
		{
		}
		public override AStainedGlass SG
		{
			set { m_oSG=value; }
			get { return m_oSG; }
		}
		/// <summary>
		/// return an identical Box.
		/// </summary>
		/// <returns></returns>
		public override object GetClone()
		{
			// The clone takes a fresh Box built from a cloned PrimeContainer, so size, area,
			// perimeter, limitation and truncation are recomputed from geometry; friendly ID, part
			// name, number, description, width, heartline, material and SG are copied across.
			return new Box(m_oPC.GetClone(), m_oRD) { SG = this.SG, FriendlyID = this.FriendlyID, PartName = this.PartName, PartNumber = this.PartNumber, Description = this.Description, Material = this.Material, WidthInch = this.WidthInch, HeartlineInch = this.HeartlineInch, Width = this.Width };
		}
		/// <summary>
		/// get XML
		/// GetPieceSerialization as other classes.
		/// </summary>
		/// <returns></returns>
		public override string GetSerialization()
		{
			StringBuilder XML = new StringBuilder();
			// The writer appends into the StringBuilder, whose text becomes the return value after
			// Flush and Close.
			XmlWriter writer = XmlWriter.Create(XML, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());
			writer.WriteStartElement("Box");
			writer.WriteAttributeString("Version", SerializationVersion.ToString());
			// Numbers are written with the invariant culture, which matches LoadSerialization's
			// default when no CultureInfo attribute is present; no such attribute is written here.
			IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

			// Each value becomes its own element with a single Value attribute, the form
			// LoadSerialization reads back through GetAttrValue(node, 0).
			writer.WriteStartElement("BoxID"); 
			writer.WriteAttributeString("Value", m_oBoxID.ToString());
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

			writer.WriteStartElement("BoxType"); 
			writer.WriteAttributeString("Value", m_sBoxType);
			writer.WriteEndElement();
			writer.WriteStartElement("Material"); 
			writer.WriteAttributeString("Value", m_sMaterial);
			writer.WriteEndElement();
			writer.WriteStartElement("LimitationType"); 
			writer.WriteAttributeString("Value", m_sLimitationType);
			writer.WriteEndElement();
			writer.WriteStartElement("Description"); 
			writer.WriteAttributeString("Value", m_sDescription);
			writer.WriteEndElement();

			writer.WriteStartElement("Width"); 
			writer.WriteAttributeString("Value", m_fWidth.ToString(provider));
			writer.WriteEndElement();
			writer.WriteStartElement("LimitationWidth"); 
			writer.WriteAttributeString("Value", m_sLimitationWidth);
			writer.WriteEndElement();

			writer.WriteStartElement("WidthInch"); 
			writer.WriteAttributeString("Value", m_sWidth);
			writer.WriteEndElement();
			writer.WriteStartElement("HeartlineInch"); 
			writer.WriteAttributeString("Value", m_sHeartline);
			writer.WriteEndElement();

			writer.WriteStartElement("BoxWidth"); 
			writer.WriteAttributeString("Value", m_fBoxWidth.ToString(provider));
			writer.WriteEndElement();
			writer.WriteStartElement("BoxHeight"); 
			writer.WriteAttributeString("Value", m_fBoxHeight.ToString(provider));
			writer.WriteEndElement();
			writer.WriteStartElement("Area");
			writer.WriteAttributeString("Value", m_fArea.ToString(provider));
			writer.WriteEndElement();
			writer.WriteStartElement("Perimeter");
			writer.WriteAttributeString("Value", m_fPerimeter.ToString(provider));
			writer.WriteEndElement();
			writer.WriteStartElement("BoxArea");
			writer.WriteAttributeString("Value", m_fBoxArea.ToString(provider));
			writer.WriteEndElement();
			writer.WriteStartElement("BoxPerimeter");
			writer.WriteAttributeString("Value", m_fBoxPerimeter.ToString(provider));
			writer.WriteEndElement();

			// The truncation's XML is inserted unescaped between the size values and LineColor; on
			// load the Truncation child node is handed to a new BoxTruncation.
			writer.WriteRaw(m_oT.GetSerialization());

			//2022.06.30
			writer.WriteStartElement("LineColor"); 
			// The colour is stored as an ACI value through MyUtility and converted back with
			// ACI2Color on load.
			writer.WriteAttributeString("Value", MyUtility.Color2ACI(m_oLineColor));
			writer.WriteEndElement();

			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return XML.ToString();
		}
		/// <summary>
		/// Loads XML. 
		/// </summary>
		/// <param name="boxnode"></param>
		/// <returns></returns>
		public sealed override string LoadSerialization(XmlNode boxnode, ArrayList alPrimeContainers)
		{
			// Any exception is logged and its text is returned, and values read before the failure
			// stay set; an empty string means success.
			try
			{
				IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
				// A CultureInfo attribute on the Box element, when present, selects the culture
				// used to parse numbers; otherwise the invariant culture is used.
				if (boxnode.Attributes != null)
				{
					XmlNode xn = boxnode.Attributes.GetNamedItem("CultureInfo");
					if (xn != null)
						provider = new CultureInfo(xn.Value, true);
				}

				XmlNode xml;

				xml = boxnode.SelectSingleNode("BoxID");
				// BoxID must parse as a Guid; a bad value throws and ends the load through the
				// catch.
				m_oBoxID = new System.Guid(MyUtility.GetAttrValue(xml, 0));
				xml = boxnode.SelectSingleNode("FriendlyID");
				m_iFriendlyID = Convert.ToInt32(MyUtility.GetAttrValue(xml, 0));

				xml = boxnode.SelectSingleNode("Name");
				m_sName = MyUtility.GetAttrValue(xml, 0);
				xml = boxnode.SelectSingleNode("PartName");
				m_sPartName = MyUtility.GetAttrValue(xml, 0);
				xml = boxnode.SelectSingleNode("PartNumber");
				m_sPartNumber = MyUtility.GetAttrValue(xml, 0);
				xml = boxnode.SelectSingleNode("BoxType");
				m_sBoxType = MyUtility.GetAttrValue(xml, 0);
				// Material keeps its previous value when the element is missing, whereas
				// LimitationType and LimitationWidth fall back to an empty string.
				xml = boxnode.SelectSingleNode("Material");
				if(xml!=null)
					m_sMaterial = MyUtility.GetAttrValue(xml, 0);
				xml = boxnode.SelectSingleNode("LimitationType");
				if(xml!=null)
					m_sLimitationType = MyUtility.GetAttrValue(xml, 0);
				else
					m_sLimitationType = "";
				xml = boxnode.SelectSingleNode("Description");
				m_sDescription = MyUtility.GetAttrValue(xml, 0);

				// Width is read after Thickness, so Width wins when both elements exist; with
				// neither, m_fWidth keeps its prior value.
				xml = boxnode.SelectSingleNode("Thickness");
				if (xml != null)
					m_fWidth = Convert.ToSingle(MyUtility.GetAttrValue(xml, 0), provider);
				xml = boxnode.SelectSingleNode("Width");
				if (xml != null)
					m_fWidth = Convert.ToSingle(MyUtility.GetAttrValue(xml, 0), provider);
				xml = boxnode.SelectSingleNode("LimitationWidth");
				if(xml!=null)
					m_sLimitationWidth = MyUtility.GetAttrValue(xml, 0);
				else
					m_sLimitationWidth = "";
				// WidthInch is read after ThicknessInch and overrides it when both exist.
				xml = boxnode.SelectSingleNode("ThicknessInch");
				if (xml != null)
					m_sWidth = MyUtility.GetAttrValue(xml, 0);
				xml = boxnode.SelectSingleNode("WidthInch");
				if (xml != null)
					m_sWidth = MyUtility.GetAttrValue(xml, 0);
				xml = boxnode.SelectSingleNode("HeartlineInch");
				m_sHeartline = MyUtility.GetAttrValue(xml, 0);

				// Size, area and perimeter values are replaced only when their elements exist.
				xml = boxnode.SelectSingleNode("BoxWidth");
				if(xml!=null)
					m_fBoxWidth = Convert.ToSingle(MyUtility.GetAttrValue(xml, 0), provider);
				xml = boxnode.SelectSingleNode("BoxHeight");
				if(xml!=null)
					m_fBoxHeight = Convert.ToSingle(MyUtility.GetAttrValue(xml, 0), provider);
				xml = boxnode.SelectSingleNode("Area");
				if(xml!=null)
					m_fArea = Convert.ToSingle(MyUtility.GetAttrValue(xml, 0), provider);
				xml = boxnode.SelectSingleNode("Perimeter");
				if(xml!=null)
					m_fPerimeter = Convert.ToSingle(MyUtility.GetAttrValue(xml, 0), provider);
				xml = boxnode.SelectSingleNode("BoxArea");
				if(xml!=null)
					m_fBoxArea = Convert.ToSingle(MyUtility.GetAttrValue(xml, 0), provider);
				xml = boxnode.SelectSingleNode("BoxPerimeter");
				if(xml!=null)
					m_fBoxPerimeter = Convert.ToSingle(MyUtility.GetAttrValue(xml, 0), provider);

				xml = boxnode.SelectSingleNode("Truncation");
				// A fresh BoxTruncation is made without geometry, and its Parent is set before it
				// loads so that it can reach this box.
				m_oT = new BoxTruncation();
				m_oT.Parent = this;

				// Reattaches to the first container whose ID equals the saved BoxID and takes the
				// primes from its first layer; with no match, m_oPC and m_alPrimes keep their
				// previous values.
				foreach (DorroTo.RenderControl.Primes.PrimeContainer PC in alPrimeContainers)
				{
					if (PC.ID.Equals(m_oBoxID))
					{
						m_oPC = PC;

						DorroTo.RenderControl.Primes.LayerContainer LC = (DorroTo.RenderControl.Primes.LayerContainer)PC.oLayers[0];
						m_alPrimes = LC.oPrimes;
						break;
					}
				}

				// Must follow the container search, because the truncation loads against m_oPC.
				m_oT.LoadSerialization(xml, m_oPC);

				//2022.06.30
				xml = boxnode.SelectSingleNode("LineColor");
				this.LineColor = MyUtility.ACI2Color(MyUtility.GetAttrValue(xml, 0));

			}
			catch (Exception exxx)
			{
				SGFunctions.Log(exxx.ToString());
				return exxx.ToString();
			}
			return "";
		}
		/// <summary>
		/// Set width of Box 
		/// </summary>
		/// <param name="Width"></param>
		/// <returns></returns>
		public override DorroTo.RenderControl.Primes.LayerContainer SetWidth(float Width)
		{
			// Stores the width, lets the truncation apply it, and returns the LayerContainer that
			// the truncation's SetWidth gives back.
			m_fWidth = Width;
			return m_oT.SetWidth(Width);
		}
		public override int CountCornerKeys()
		{
			// Fixed at four, whatever the shape of the outline.
			return 4;
		}
		public override System.Guid ID
		{
			set{m_oBoxID=value;}
			get{return m_oBoxID;}
		}
		public override int FriendlyID
		{
			set{m_iFriendlyID=value;}
			get{return m_iFriendlyID;}
		}

		public override string Name	
		{
			// Keeps the PrimeContainer's name in step with the box name, so PC must already be
			// set; the LayerContainer and default constructors leave it unset until
			// LoadSerialization finds a container.
			set
			{
				m_sName = value;
				PC.sName = value;
			}
			get{return m_sName;}
		}
		public override string PartName
		{
			set{m_sPartName=value;}
			get{return m_sPartName;}
		}
		public override string PartNumber
		{
			set{m_sPartNumber=value;}
			get{return m_sPartNumber;}
		}
		public override string Material
		{
			set{m_sMaterial=value;}
			get{return m_sMaterial;}
		}
		public override string Description
		{
			set{m_sDescription=value;}
			get{return m_sDescription;}
		}

		public override string WidthInch
		{
			set{m_sWidth=value;}
			get{return m_sWidth;}
		}
		public override string HeartlineInch
		{
			set{m_sHeartline=value;}
			get{return m_sHeartline;}
		}

		public override string LimitationType
		{
			set{m_sLimitationType=value;}
			get{return m_sLimitationType;}
		}
		public override string LimitationWidth
		{
			set{m_sLimitationWidth=value;}
			get{return m_sLimitationWidth;}
		}
		public override string Type
		{
			set{m_sBoxType=value;}
			get{return m_sBoxType;}
		}
		public override float BoxWidth
		{
			set{m_fBoxWidth=value;}
			get{return m_fBoxWidth;}
		}
		public override float BoxHeight
		{
			set{m_fBoxHeight=value;}
			get{return m_fBoxHeight;}
		}

		public override float Area
		{
			set{m_fArea=value;}
			get{return m_fArea;}
		}
		public override float Perimeter
		{
			set{m_fPerimeter=value;}
			get{return m_fPerimeter;}
		}

		public override float BoxArea
		{
			set{m_fBoxArea=value;}
			get{return m_fBoxArea;}
		}
		public override float BoxPerimeter
		{
			set{m_fBoxPerimeter=value;}
			get{return m_fBoxPerimeter;}
		}

		public override float Width
		{
			// Also passes the value to the truncation, so m_oT must exist.
			set
			{
				m_fWidth=value;
				m_oT.Width = m_fWidth;
			}
			get{return m_fWidth;}
		}

		/// <summary>
		/// The setter replaces only this box's reference; the layer's oPrimes and the truncation's
		/// list are not changed.
		/// </summary>
		public override ArrayList Primes 
		{
			set{m_alPrimes=value;}
			get{return m_alPrimes;}
		}

		public override System.Drawing.Color LineColor
		{
			get { return m_oLineColor; }
			set { m_oLineColor = value;	}
		}
		public override Truncation Truncation 
		{
			set{m_oT=value;}
			get{return m_oT;}
		}
		/// <summary>
		/// PrimeContainer
		/// </summary>
		public override DorroTo.RenderControl.Primes.PrimeContainer PC
		{
			get { return m_oPC; }
		}
		public override DorroTo.RenderControl.RenderControl RD
		{
			// Write-only; the render control is also passed on to the truncation.
			set 
			{
				m_oRD = value; 
				m_oT.RD = m_oRD;
			}
		}
	}
	/// <summary>
	/// Truncation of a Box.
	/// </summary>
	public class BoxTruncation : Truncation
	{
		/// <summary>
		/// Owning box, set through Parent; ModifyPieces and PiecesGrouping read its SG window
		/// shape.
		/// </summary>
		private ABox oBox;
		/// <summary>
		/// Leaves every field at its default; Box.LoadSerialization creates it this way and then
		/// calls LoadSerialization on it.
		/// </summary>
		public BoxTruncation()
		{
		}
		public BoxTruncation(DorroTo.RenderControl.Primes.PrimeContainer oPC, DorroTo.RenderControl.RenderControl oRD, ExtendFrom Direction, bool ForceCloseBothEnds, TruncationPiece.ParentTypes ParentType)
		{
			// Defaults are set first, so a null container still yields a truncation with empty
			// lists and a new ID.
			SerializationVersion = 0;
			this.m_oID = Guid.NewGuid();
			this.m_oRD = oRD;
			this.m_oPC = null;
			this.m_alPrimes = new ArrayList();
			this.m_alPieceList = new ArrayList();
			this.m_alGroupList = new ArrayList();
			this.m_fWidth = 0;
			this.m_dGap = 0;
			this.m_oReferencePoint = new System.Drawing.PointF(0, 0);
			this.m_sTag = "";
			// Tolerance passed to PrimeHelper.DoTheyIntersect in SetTruncationInfo.
			this.m_fTolerance = 0.004f;

			if (oPC == null)
				return;
			// With a container present, the new ID is replaced by the container's ID.
			m_oID = oPC.ID;
			m_oPC = oPC;
			m_oRD = oRD;
			DorroTo.RenderControl.Primes.LayerContainer LC = (DorroTo.RenderControl.Primes.LayerContainer)oPC.oLayers[0];
			m_alPrimes = LC.oPrimes;

			m_eRemovePair = RemovePair.None;
			m_eExtendFrom = Direction;
			// The reference point is the centre of the layer Limits and is given to each piece;
			// for Limits at (0,0) sized 20 by 10 it is (10,5).
			m_oReferencePoint = new PointF(LC.Limits.X+LC.Limits.Width/2, LC.Limits.Y+LC.Limits.Height/2);

			// Only DrawLine and DrawArc primes become pieces, in layer order; other primes are
			// skipped.
			foreach(Object obj in m_alPrimes)
			{
				if(obj is DorroTo.RenderControl.Primes.DrawLine || obj is DorroTo.RenderControl.Primes.DrawArc)
				{
					m_alPieceList.Add(new TruncationPiece(m_oID, ParentType, obj, m_oReferencePoint, Direction));
				}
			}
		}
		/// <summary>
		/// clone self.
		/// </summary>
		/// <returns></returns>
		public override object GetClone()
		{
			// Rebuilds from a cloned container with the same extend direction and the Butt parent
			// type, then copies the remaining state with CopyStateToClone.
			BoxTruncation bt = new BoxTruncation(m_oPC.GetClone(), m_oRD, m_eExtendFrom, false, TruncationPiece.ParentTypes.Butt);

			CopyStateToClone(bt);

			return bt;
		}
		public override object Parent
		{
			set
			{
				// A value that is not an ABox is ignored, and the previous owner is kept.
				if(value is ABox)
					oBox = (ABox)value;
			}
			get { return oBox; }
		}
		protected override void ModifyPieces()
		{
			// Each shape adds a splitting line only while the piece count is below its threshold:
			// 3 for Saddle, 6 for Transom and 2 for FullCircle.
			switch (oBox.SG.WindowShape)
			{
				case WindowTypes.Saddle://2021.10.13
					{
						if (m_alPieceList.Count < 3)
						{
							// The splitting line is vertical at the horizontal centre of the
							// limits and runs from the vertical centre to Height + 10; with Limits
							// X=0, Width=20, Y=0 and Height=10, it goes from (10,5) to (10,20).
							float fVertical = PC.Limits.X + PC.Limits.Width / 2;
							float fHorizital = PC.Limits.Y + PC.Limits.Height / 2;//2021.11.25

							//2022.02.18
							//2024.12.19 FOTD-6388
							DrawLine dlVertical = new DrawLine(fVertical, fHorizital, fVertical, PC.Limits.Height + 10, 0, Color.White, 0);
							m_alPieceList.Add(new TruncationPiece(Guid.NewGuid(), TruncationPiece.ParentTypes.Casing, dlVertical, m_oReferencePoint, this.m_eExtendFrom));

							// The outline is divided with the new piece in the list, and then
							// vertical line pieces lying exactly on fVertical are removed; i--
							// keeps the index on the element that slid into the removed slot.
							DivideOriginToSegments(0.5);

							//2022.02.18 remove upper line
							for (int i = 0; i < m_alPieceList.Count; i++)
							{
								TruncationPiece cp = (TruncationPiece)m_alPieceList[i];
								if (cp.GetPieceTypeS().EndsWith("Line") && cp.X1 == cp.X2 && cp.X1 == fVertical)
								{
									this.m_alPieceList.RemoveAt(i--);
								}
							}
						}
					}
					break;
				case WindowTypes.Transom:
					{
						if (m_alPieceList.Count < 6)
						{
							// fY holds the horizontal centre, so this line is vertical and spans y
							// from -10 to Height + 10; after dividing, every piece whose type ends
							// in Line is removed.
							float fY = PC.Limits.X + PC.Limits.Width / 2;
							DrawLine dlHorizital = new DrawLine(fY, -10, fY, PC.Limits.Height + 10, 0, Color.White, 0);
							m_alPieceList.Add(new TruncationPiece(Guid.NewGuid(), TruncationPiece.ParentTypes.Casing, dlHorizital, m_oReferencePoint, this.m_eExtendFrom));
							DivideOriginToSegments(0.5);

							for (int i = 0; i < m_alPieceList.Count; i++)
							{
								TruncationPiece cp = (TruncationPiece)m_alPieceList[i];
								if (cp.GetPieceTypeS().EndsWith("Line"))
									this.m_alPieceList.RemoveAt(i--);
							}
						}
					}
					break;
				case WindowTypes.FullCircle:
					{
						if (m_alPieceList.Count < 2)
						{
							// A horizontal line through the vertical centre, spanning x from -10
							// to Width + 10; line pieces are removed after dividing, as for
							// Transom.
							float fY = PC.Limits.Y + PC.Limits.Height / 2;
							DrawLine dlVertical = new DrawLine(-10, fY, PC.Limits.Width + 10, fY, 0, Color.White, 0);
							m_alPieceList.Add(new TruncationPiece(Guid.NewGuid(), TruncationPiece.ParentTypes.Casing, dlVertical, m_oReferencePoint, this.m_eExtendFrom));
							DivideOriginToSegments(0.5);

							for (int i = 0; i < m_alPieceList.Count; i++)
							{
								TruncationPiece cp = (TruncationPiece)m_alPieceList[i];
								if (cp.GetPieceTypeS().EndsWith("Line"))
									this.m_alPieceList.RemoveAt(i--);
							}
						}
					}
					break;
				case WindowTypes.NotSet:
				case WindowTypes.Rectangle:
				case WindowTypes.Other:
				default:
					break;
			}
			return;
		}

		/// <summary>
		/// Groups the pieces. 
		/// </summary>
		protected override void PiecesGrouping()
		{
			// The first pass numbers pieces 1, 2, 3 in order. The second pass gives each straight
			// piece a shared group starting at 100, which moves to the next number after each
			// non-straight piece. For Straight, Straight, Arc, Straight the groups become 100,
			// 100, 3, 101.
			int number = 1;
			foreach (TruncationPiece cp in m_alPieceList)
				cp.Group = number++;

			int iCaseGroup = 100;
			foreach (TruncationPiece cp in m_alPieceList)
			{
				if (cp.GetPieceType().Equals(TruncationPiece.Type.Straight))
					cp.Group = iCaseGroup;
				else
					iCaseGroup++;
			}

			base.GroupPieces();

			// With more than two groups, when both the first and last groups begin with a straight
			// piece, the first group takes the last group's number, so the straight runs at the
			// outline's start and end share a number.
			if (m_alGroupList.Count > 2)
			{
				TruncationGroup tgStart = (TruncationGroup)m_alGroupList[0];
				TruncationGroup tgEnd = (TruncationGroup)m_alGroupList[m_alGroupList.Count - 1];

				if (((TruncationPiece)tgStart.Pieces[0]).GetPieceType().Equals(TruncationPiece.Type.Straight))
				{
					if (((TruncationPiece)tgEnd.Pieces[0]).GetPieceType().Equals(TruncationPiece.Type.Straight))
					{
						tgStart.Number = tgEnd.Number;
					}
				}
			}

			// The window shape then overrides the grouping: Transom splits pieces into left and
			// right halves and FullCircle into two single-piece groups, and GroupPieces runs again
			// to apply the change.
			WindowTypes eSGType = 0;
			eSGType = oBox.SG.WindowShape;
			switch (eSGType)
			{
				case WindowTypes.Transom:
					{
						// A piece goes to group 2 when both ends of its arc lie right of the
						// centre minus 0.5, and to group 1 otherwise; with Limits X=0 and
						// Width=20, fX is 9.5, so an arc from x=12 to 18 is group 2. The cast to
						// DrawArc relies on ModifyPieces having removed the line pieces.
						float fX = m_oPC.Limits.X + m_oPC.Limits.Width / 2 - 0.5f;
						foreach (TruncationPiece cp in m_alPieceList)
						{
							cp.Group = 1;
							object obj;
							cp.GetOrigin(out obj);
							if (((DrawArc)obj).X1 > fX && ((DrawArc)obj).X2 > fX)
								cp.Group = 2;
						}
					}
					break;
				case WindowTypes.FullCircle:
					{
						// Applies only when exactly two pieces exist; otherwise the earlier
						// grouping stands.
						if (m_alPieceList.Count == 2)
						{
							((TruncationPiece)m_alPieceList[0]).Group = 1;
							((TruncationPiece)m_alPieceList[1]).Group = 2;
						}
					}
					break;
				default:
					break;

			}
			base.GroupPieces();
		}
		/// <summary>
		/// Some virtual DrawLine that make line intersect each other.
		/// </summary>
		/// <param name="cpSelf"></param>
		/// <param name="cpFriend"></param>
		/// <returns></returns>
		protected override object SetTruncationInfo(TruncationPiece cpSelf, TruncationPiece cpFriend, double distance, ref ArrayList curPrimes2, bool IgnoreIfIntersectBoth, bool TruncateClosestPoint)
		{
			//Check if intersect both
			if (cpSelf.Pair.Count <= 0 || cpFriend.Pair.Count <= 0)
				return null;
			// Every path returns null, and the results are written into the two pieces.
			// ipSelf[i,j], pfPoint[i,j] and fAngle[i,j] describe where self Pair[i] meets friend
			// Pair[j]; pfPoint keeps two candidate points, and the IntersectPoint value selects
			// which one is used. Pair[1] is read as well, so each Pair must hold two primes.
			IntersectPoint[,] ipSelf = new IntersectPoint[2,2];
			PointF[,,] pfPoint = new PointF[2,2,2];
			float[,] fAngle = new float[2,2];			
			bool[] bDirection = new bool[2];
			for(int wi=0; wi<2; wi++)
			{
				object obj = cpSelf.Pair[wi];
				
				ipSelf[wi, 0] = PrimeHelper.DoTheyIntersect(obj, cpFriend.Pair[0], out pfPoint[wi, 0,0], out pfPoint[wi, 0,1], out fAngle[wi, 0], m_fTolerance);
				ipSelf[wi, 1] = PrimeHelper.DoTheyIntersect(obj, cpFriend.Pair[1], out pfPoint[wi, 1,0], out pfPoint[wi, 1,1], out fAngle[wi, 1], m_fTolerance);

				bDirection[wi] = ipSelf[wi,0]<=IntersectPoint.OnTwo && ipSelf[wi,1]<=IntersectPoint.OnTwo;
			}

			// Values up to OnTwo count as a hit; this branch needs all four pair combinations to
			// hit and both pieces to have the LayerContainer parent type.
			if(ipSelf[0,0]<=IntersectPoint.OnTwo && ipSelf[0,1]<=IntersectPoint.OnTwo && ipSelf[1,0]<=IntersectPoint.OnTwo && ipSelf[1,1]<=IntersectPoint.OnTwo)
			{
				if(cpSelf.ParentType.Equals(TruncationPiece.ParentTypes.LayerContainer))
				{//2021.12.09
					if(cpFriend.ParentType.Equals(TruncationPiece.ParentTypes.LayerContainer))
					{
						//Solved a problem that when moving a truncation piece, it would jump to the box and can't be placed.
						PointF p = (pfPoint[0,0,(int)ipSelf[0,0]].X<pfPoint[0,0,(int)ipSelf[0,1]].X?pfPoint[0,0,(int)ipSelf[0,0]]:pfPoint[0,0,(int)ipSelf[0,1]]);

						int n = 0;
						PointF pf = new PointF(0,0);
						PrimeHelper.FindClosestEnd(cpSelf.Pair[0], p, out pf, out n);

						if(Math.Sqrt(Math.Pow(p.X-pf.X, 2)+ Math.Pow(p.Y-pf.Y, 2))<cpSelf.Width*2)
						{
							for(int wi=0; wi<2; wi++)
							{
								// Matching pairs are used, Pair[0] with Pair[0] and Pair[1] with
								// Pair[1]; for lines the end nearest the point is found, and then
								// both pieces are truncated and the method returns.
								PointF pfDirection = pfPoint[wi,wi,(int)ipSelf[wi,wi]];

								if(cpFriend.Pair[wi] is DrawLine)
									PrimeHelper.FindClosestEnd(cpFriend.Pair[wi], pfDirection, out pf, out n);
								cpFriend.SetTruncationInfo(wi, n, pfDirection, fAngle[wi,wi], distance);

								if(cpSelf.Pair[wi] is DrawLine)
									PrimeHelper.FindClosestEnd(cpSelf.Pair[wi], pfDirection, out pf, out n);
								cpSelf.SetTruncationInfo(wi, n, pfDirection, fAngle[wi,wi], distance);
							}

							cpSelf.Truncate();
							cpFriend.Truncate();
							return null;
						}
					}
				}
			}

			// For each self prime, list records the last friend prime it hits and whether OnOne
			// (0) or OnTwo (1) gave the point; with no hit at all the method stops here.
			int[,] list = new Int32[2,4];
			bool intersected = false;
			for(int wi=0; wi<2; wi++)
			{
				for(int wj=0; wj<2; wj++)
				{
					//Which is closer
					int iMaxPoint = 0;
					bool bFound = false;
					if(ipSelf[wi,wj].Equals(IntersectPoint.OnOne))
					{
						iMaxPoint = 0;
						bFound = true;
					}
					if(ipSelf[wi,wj].Equals(IntersectPoint.OnTwo))
					{
						iMaxPoint = 1;
						bFound = true;
					}
					if(bFound)
					{
						list[wi, 0] = 1;
						list[wi, 1] = wi;
						list[wi, 2] = wj;
						list[wi, 3] = iMaxPoint;
						intersected = true;
					}
				}
			}

            if (!intersected)
                return null;

            object obj2;
            cpFriend.GetOrigin(out obj2);

            PointF pf2 = new System.Drawing.PointF(0,0);//The closest point 
            PointF pfClosest = new System.Drawing.PointF(0,0);
            int iClosest = 0;
            PointF pfOther = new System.Drawing.PointF(0,0);

            bool[] wj2 = new bool[2];
            // Each hit sets truncation info on self only. A line is cut at the end nearest the
            // intersection point. An arc uses the overload whose two leading flags are false and
            // true, after GetPointOnPiece has set iClosest.
            for (int wi= 0; wi<2; wi++)
            {
                for(int wj=0; wj<2; wj++)
                {
                    if (ipSelf[wi,wj]<=IntersectPoint.OnTwo)
                    {
                        if(cpSelf.Pair[wi] is DrawLine)
                        {
                            PrimeHelper.FindClosestEnd(cpSelf.Pair[wi], pfPoint[wi, wj,(int)ipSelf[wi,wj]], out pfOther, out iClosest);
                            cpSelf.SetTruncationInfo(wi, iClosest, pfPoint[wi,wj,(int)ipSelf[wi,wj]], fAngle[wi, wj], distance);
                        }
                        else if(cpSelf.Pair[wi] is DrawArc)
                        {
                            if (GetPointOnPiece(cpSelf.Pair[wi], cpFriend, out iClosest, out pf2))
                                cpSelf.SetTruncationInfo(false, true, wi, iClosest, pfPoint[wi, wj, (int)ipSelf[wi, wj]], fAngle[wi, wj], distance);
                            else
                                cpSelf.SetTruncationInfo(false, true, wi, iClosest, pfPoint[wi, wj, (int)ipSelf[wi, wj]], fAngle[wi, wj], distance);
                        }

                        list[wi, 0] = 2;
                        list[wi, 1] = wi;
                        list[wi, 2] = wj;
                        list[wi, 3] = (int)ipSelf[wi,wj];
                        wj2[wi] = true;
                    }
                }
            }

			if(wj2[0] || wj2[1])
			{
				return null;
			}
			return null;
		}
	}
}
