/*
 * Wraps a prime container as a window backer. The constructor takes the container's first layer
 * for its primes, name and line colour, and computes the bounding-box size, area and perimeter. It
 * also builds a BackerTruncation from the same container, whose Parent points back to the backer.
 * GetSerialization writes every field as an element with a Value attribute and appends the
 * truncation's own XML. LoadSerialization reads those elements back, finds the backer's container
 * by ID in a supplied list, and then loads the truncation against it. BackerTruncation turns the
 * container's lines and arcs into truncation pieces and records where paired primes intersect.
 */
using System;
using System.Globalization;
using System.Xml;
using System.Text;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.IO;

using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
namespace WeltaRia
{
	/// <summary>
	/// A window backer built from the primes of a prime container.
	/// </summary>
	public class Backer : ABacker
	{
		/// <summary>
		/// Written as the Version attribute of the Backer element.
		/// </summary>
		private const int SerializationVersion = 0;
        /// <summary>
        /// Taken from the container's ID at construction; LoadSerialization uses it to pick the
        /// matching container, so it is what links the backer to its geometry.
        /// </summary>
        private Guid m_oBackerID;
		private int m_iFriendlyID;
		private string m_sName;
		private string m_sPartName;
		private string m_sPartNumber;
		private string m_sDescription;
		private string m_sType;
		private string m_sThickness;
		
		/// <summary>
		/// Holds the same ArrayList object as the first layer's oPrimes, so changes made through
		/// either are seen by both.
		/// </summary>
		private ArrayList m_alPrimes;

        private System.Drawing.Color m_oLineColor;
		private float m_fBoxWidth;
		private float m_fBoxHeight;

		private float m_fArea;
		private float m_fPerimeter;
		
		/// <summary>
		/// Derived from the bounding rectangle. For a 4 by 2 rectangle the box area is 8 and the
		/// box perimeter is 2 * (4 + 2) = 12.
		/// </summary>
		private float m_fBoxArea;
		private float m_fBoxPerimeter;

		private WindowTypes m_eWindowShape;
		private PrimeContainer m_oPC;
		private RenderControl m_oRD;
		private Truncation m_oT;

		/// <summary>
		/// A null container returns at once, leaving every field at its default: null strings,
		/// primes and truncation. The parameterless constructor relies on this before
		/// LoadSerialization fills the fields in.
		/// </summary>
		public Backer(PrimeContainer oPC, DorroTo.RenderControl.RenderControl oRD)
		{
			if(null==oPC)
				return;
			m_oRD = oRD;
			m_oPC = oPC;
			// Only layer 0 is read, so the container must have at least one layer and it must be a
			// LayerContainer.
			LayerContainer oLayer = (LayerContainer) oPC.oLayers[0];

			m_alPrimes = oLayer.oPrimes;
            m_sName = oLayer.sLayerName;
            // Also renames the container itself to the layer's name.
            m_oPC.sName = oLayer.sLayerName;
			m_oLineColor = oLayer.color;

            m_oBackerID = oPC.ID;
			m_sPartName = "";
			m_sPartNumber = "";
			m_sDescription = "";
			m_sType = "";
			m_sThickness = "";

			RectangleF oRect = PrimeHelper.GetLimitsLineArc(oLayer.oPrimes);
			m_fBoxWidth = oRect.Width;
			m_fBoxHeight = oRect.Height;
			m_fBoxArea = oRect.Width * oRect.Height;
			m_fBoxPerimeter = 2 * (oRect.Width + oRect.Height);


			m_eWindowShape = WindowTypes.NotSet;

			// Area and perimeter are computed from the primes and returned through the ref
			// arguments.
			SGFunctions.CalcPerimeter(ref m_fPerimeter, m_alPrimes);
			SGFunctions.CalcArea(ref m_fArea, m_alPrimes);	
			// The truncation is built on the same container. Passing false for forced closed ends
			// lets the application configuration decide.
			m_oT = new BackerTruncation(oPC, oRD, ExtendFrom.XyPoint, false, TruncationPiece.ParentTypes.Default);
			// BackerTruncation's Parent setter keeps the value only when it is an ABacker.
			m_oT.Parent = this;
		}

		public Backer():this(null, null)
		{
		}

		public override object GetClone()
		{

			// The clone gets a cloned container, so its box values, area and perimeter are
			// recomputed from the copied primes rather than copied; the name, part fields, friendly
			// ID and window shape are carried over.
			Backer oBacker = new Backer((PrimeContainer) m_oPC.GetClone(), m_oRD) { Name = m_sName, FriendlyID = m_iFriendlyID, PartName = m_sPartName, PartNumber = m_sPartNumber, Description = m_sDescription, Type = m_sType, Thickness = m_sThickness, WindowShape = m_eWindowShape };
			// Replaces the truncation that the clone's constructor built with a clone of this
			// backer's truncation.
			oBacker.Truncation = (Truncation) ((BackerTruncation) m_oT.GetClone());


			return oBacker;
		}
		public override string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
		

			writer.WriteStartElement("Backer");
			writer.WriteAttributeString("Version", SerializationVersion.ToString());

			// Floats are always written with the invariant culture, so they can be parsed back
			// with InvariantCulture unless a CultureInfo attribute says otherwise.
			IFormatProvider ifoo = CultureInfo.InvariantCulture;

			writer.WriteStartElement("BackerID");
            writer.WriteAttributeString("Value", m_oBackerID.ToString());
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

            writer.WriteStartElement("Shape");
            // The shape is stored as its integer enum value, and LoadSerialization casts it back.
            writer.WriteAttributeString("Value", ((int)m_eWindowShape).ToString());
            writer.WriteEndElement();

	
			writer.WriteStartElement("Type");
			writer.WriteAttributeString("Value", m_sType);
			writer.WriteEndElement();

			writer.WriteStartElement("Thickness");
			writer.WriteAttributeString("Value", m_sThickness);
			writer.WriteEndElement();

			writer.WriteStartElement("BoxWidth");
			writer.WriteAttributeString("Value", m_fBoxWidth.ToString(ifoo));
			writer.WriteEndElement();

			writer.WriteStartElement("BoxHeight");
			writer.WriteAttributeString("Value", m_fBoxHeight.ToString(ifoo));
			writer.WriteEndElement();

			writer.WriteStartElement("Area");
			writer.WriteAttributeString("Value", m_fArea.ToString(ifoo));
			writer.WriteEndElement();

			writer.WriteStartElement("Perimeter");
			writer.WriteAttributeString("Value", m_fPerimeter.ToString(ifoo));
			writer.WriteEndElement();

			writer.WriteStartElement("BoxArea");
			writer.WriteAttributeString("Value", m_fBoxArea.ToString(ifoo));
			writer.WriteEndElement();

			writer.WriteStartElement("BoxPerimeter");
			writer.WriteAttributeString("Value", m_fBoxPerimeter.ToString(ifoo));
			writer.WriteEndElement();

			writer.WriteStartElement("LineColor");
			// The colour is stored in the form produced by MyUtility.Color2ACI and read back with
			// ACI2Color.
			writer.WriteAttributeString("Value", MyUtility.Color2ACI(m_oLineColor));
			writer.WriteEndElement();

			// The truncation XML is inserted unescaped inside the still-open Backer element. No
			// end tag is written for Backer, so it is completed when the writer is closed.
			writer.WriteRaw(m_oT.GetSerialization());
			
			writer.Flush();
			writer.Close();

			return sb.ToString();
		}

	
		/// <summary>
		/// Returns an empty string on success. On any exception it logs the text and returns it,
		/// and fields assigned before the failure keep their new values.
		/// </summary>
		public sealed override string LoadSerialization(XmlNode backernode, ArrayList alPrimeContainers)
		{
			try
			{
				XmlNode tempNode; 
				IFormatProvider iThis = CultureInfo.InvariantCulture;
				// An optional CultureInfo attribute on the node overrides the invariant culture.
				// It affects only the float elements parsed below.
				if(null!=backernode.Attributes)
				{
					tempNode = backernode.Attributes.GetNamedItem("CultureInfo");
                    if (null != tempNode)
                    {
                        iThis = new CultureInfo(tempNode.Value, true);
                    }
				}
				// An absent or malformed BackerID makes the Guid constructor throw, which ends
				// loading through the catch block.
				tempNode = backernode.SelectSingleNode("BackerID"); m_oBackerID = new Guid(MyUtility.GetAttrValue(tempNode));
				tempNode = backernode.SelectSingleNode("FriendlyID"); m_iFriendlyID = Convert.ToInt32(MyUtility.GetAttrValue(tempNode));
				
				tempNode = backernode.SelectSingleNode("Name"); m_sName = MyUtility.GetAttrValue(tempNode);
				tempNode = backernode.SelectSingleNode("PartName"); m_sPartName = MyUtility.GetAttrValue(tempNode);
				tempNode = backernode.SelectSingleNode("PartNumber"); m_sPartNumber = MyUtility.GetAttrValue(tempNode);
				tempNode = backernode.SelectSingleNode("Description"); m_sDescription = MyUtility.GetAttrValue(tempNode);

				tempNode = backernode.SelectSingleNode("Shape"); 
				// A missing Shape element gives NotSet rather than keeping the previous value.
				if(null!=tempNode)
				{
					m_eWindowShape = (WindowTypes) int.Parse(MyUtility.GetAttrValue(tempNode));
				}
				else
				{
					m_eWindowShape = WindowTypes.NotSet;
				}
                tempNode = backernode.SelectSingleNode("Type"); 
                // When there is no Type element, Type takes the Description element's value.
                if (null == tempNode)
                    tempNode = backernode.SelectSingleNode("Description");
                m_sType = MyUtility.GetAttrValue(tempNode);

				tempNode = backernode.SelectSingleNode("Thickness"); m_sThickness = MyUtility.GetAttrValue(tempNode);

				tempNode = backernode.SelectSingleNode("BoxWidth");
				// Each float is assigned only when its element exists. Otherwise it keeps its
				// current value, which is zero after the parameterless constructor.
				if(null != tempNode)
					m_fBoxWidth = Convert.ToSingle(MyUtility.GetAttrValue(tempNode), iThis);
				tempNode = backernode.SelectSingleNode("BoxHeight");
				if(null != tempNode)
					m_fBoxHeight = Convert.ToSingle(MyUtility.GetAttrValue(tempNode), iThis);

				tempNode = backernode.SelectSingleNode("Area");
				if(null != tempNode)
					m_fArea = Convert.ToSingle(MyUtility.GetAttrValue(tempNode), iThis);
				tempNode = backernode.SelectSingleNode("Perimeter");
				if(null != tempNode)
					m_fPerimeter = Convert.ToSingle(MyUtility.GetAttrValue(tempNode), iThis);
				
				tempNode = backernode.SelectSingleNode("BoxArea");
				if(null != tempNode)
					m_fBoxArea = Convert.ToSingle(MyUtility.GetAttrValue(tempNode), iThis);
				tempNode = backernode.SelectSingleNode("BoxPerimeter");
				if(null != tempNode)
					m_fBoxPerimeter = Convert.ToSingle(MyUtility.GetAttrValue(tempNode), iThis);

				tempNode = backernode.SelectSingleNode("LineColor"); LineColor = MyUtility.ACI2Color(MyUtility.GetAttrValue(tempNode));
				
				tempNode = backernode.SelectSingleNode("Truncation");
				// A new empty truncation replaces any existing one before it is loaded.
				m_oT = new BackerTruncation();
				m_oT.Parent = this;
				// The container whose ID equals the BackerID is chosen, and its first layer
				// supplies the primes. If none matches, m_oPC and m_alPrimes keep their previous
				// values.
				foreach(PrimeContainer oPCTest in alPrimeContainers)
				{
					if(oPCTest.ID.Equals(m_oBackerID))
					{
						m_oPC = oPCTest;
						LayerContainer thisCon = (LayerContainer) oPCTest.oLayers[0];
						m_alPrimes = thisCon.oPrimes;
						break;
					}
				}
				// The truncation is loaded against whatever container was found, so the search
				// must come first.
				m_oT.LoadSerialization(tempNode, m_oPC);
				
			}
			catch(Exception e)
			{
				SGFunctions.Log(e.ToString());
				return e.ToString();
			}
			return "";
		}

		public override Guid ID
		{
			get{return m_oBackerID;}
			set{m_oBackerID = value;}
		}

		public override int FriendlyID
		{
			get{return m_iFriendlyID;}
			set{m_iFriendlyID = value;}
		}

		public override string Name
		{
			get{return m_sName;}
			set{m_sName = value;}
		}

		public override string PartName
		{
			get{return m_sPartName;}
			set{m_sPartName = value;}
		}

		public override string PartNumber
		{
			get{return m_sPartNumber;}
			set{m_sPartNumber = value;}
		}
		
		public override string Description
		{
			get{return m_sDescription;}
			set{m_sDescription = value;}
		}

		public override string Type
		{
			get{return m_sType;}
			set{m_sType = value;}
		}

		/// <summary>
		/// Setting the primes does not recompute the box values, area or perimeter.
		/// </summary>
		public override ArrayList Primes
		{
			get{return m_alPrimes;}
			set{m_alPrimes = value;}
		}

		public override System.Drawing.Color LineColor
		{
			get{return m_oLineColor;}
			set{m_oLineColor = value;}
		}

		public override float BoxWidth
		{
			get{return m_fBoxWidth;}
			set{m_fBoxWidth = value;}
		}
		
		public override float BoxHeight
		{
			get{return m_fBoxHeight;}
			set{m_fBoxHeight = value;}
		}

		public override float Area
		{
			get{return m_fArea;}
			set{m_fArea = value;}
		}

		public override float Perimeter
		{
			get{return m_fPerimeter;}
			set{m_fPerimeter = value;}
		}

		public override float BoxArea
		{
			get{return m_fBoxArea;}
			set{m_fBoxArea = value;}
		}

		public override float BoxPerimeter
		{
			get{return m_fBoxPerimeter;}
			set{m_fBoxPerimeter = value;}
		}

		public override string Thickness
		{
			get{return m_sThickness;}
			set{m_sThickness = value;}
		}

		public override Truncation Truncation
		{
			get{return m_oT;}
			set{m_oT = value;}
		}

		/// <summary>
		/// Read-only; the container is set only by the constructor or LoadSerialization.
		/// </summary>
		public override PrimeContainer PC
		{
			get{return m_oPC;}
		}
		public override WindowTypes WindowShape
		{
			get{return m_eWindowShape;}
			set{m_eWindowShape = value;}
		}

		/// <summary>
		/// Write-only. The render control is passed on to the truncation, so m_oT must already
		/// exist.
		/// </summary>
		public override DorroTo.RenderControl.RenderControl RD
		{
			set
			{
				m_oRD = value;
				m_oT.RD = value;
			}
		}
	}



	public class BackerTruncation : Truncation
	{
		/// <summary>
		/// The backer that owns this truncation, set through Parent.
		/// </summary>
		ABacker oBacker;

		/// <summary>
		/// Leaves every field unset, to be filled by LoadSerialization.
		/// </summary>
		public BackerTruncation()
		{

		}
		public BackerTruncation(PrimeContainer oPC, RenderControl oRD, ExtendFrom Direction, bool ForceCloseBothEnds, TruncationPiece.ParentTypes ParentType)
		{
			SerializationVersion = 0;
			// A fresh ID is used only without a container; otherwise the container's ID replaces
			// it below.
			m_oID = Guid.NewGuid();
			m_oRD = oRD;
			m_oPC = null;
			m_alPrimes = new ArrayList();
			m_alPieceList = new ArrayList();
			m_alGroupList = new ArrayList();
			m_fWidth = 0;

			m_dGap = 0.0;
			m_oReferencePoint = new PointF(0,0);
			m_sTag = "";
            // Default tolerance for this truncation.
            m_fTolerance = 0.004f;

			if(null!= oPC)
			{
				m_oID = oPC.ID;
				m_oPC = oPC;
				m_oRD = oRD;
				LayerContainer oLayer = (LayerContainer) oPC.oLayers[0];
				m_alPrimes = oLayer.oPrimes;
				m_eRemovePair = RemovePair.None;
				m_eExtendFrom = Direction;
				// The reference point is the centre of the layer limits. For X=0, Y=0, width 10
				// and height 4 it is (5, 2).
				m_oReferencePoint = new PointF(oLayer.Limits.X + oLayer.Limits.Width / 2, oLayer.Limits.Y + oLayer.Limits.Height / 2);

				for(int i=0;i< m_alPrimes.Count; i++)
				{
					// Only lines and arcs become truncation pieces; other prime types are skipped.
					if(m_alPrimes[i] is DrawLine || m_alPrimes[i] is DrawArc)
					{
						m_alPieceList.Add(new TruncationPiece(m_oID, ParentType, m_alPrimes[i], m_oReferencePoint, Direction));
					}
				}
				// Grouping runs only after every piece has been added.
				base.GroupPieces();
			}
			if(ForceCloseBothEnds)
			{
				m_bClosedEnds = true;
			}
			else
			{
                // Unless closed ends are forced, the setting is read from a new application config
                // object on each construction.
                ParadigmPlusAppConfig appConfig = new ParadigmPlusAppConfig(string.Empty);
				m_bClosedEnds = appConfig.CloseEnds;
			}
			
		}
	

		public override object GetClone()
		{
			// Builds a fresh truncation on a clone of the container, then CopyStateToClone carries
			// this instance's state over to it.
			BackerTruncation oClone = new BackerTruncation((PrimeContainer) m_oPC.GetClone(), this.m_oRD, this.m_eExtendFrom, false, TruncationPiece.ParentTypes.Default);
			CopyStateToClone(oClone);
			return oClone;
		}

		public override System.Object Parent
		{
			set
			{
				// Any value that is not an ABacker is ignored, and the previous parent is kept.
				if(value is ABacker)
				{
					oBacker = (ABacker) value;
				}
			}
			get
			{
				return (object) oBacker;
			}
		}

		/// <summary>
		/// Always returns null. Its work is done through cpSelf.SetTruncationInfo, which records
		/// each intersection with the nearest end of the self prime.
		/// </summary>
		protected override Object SetTruncationInfo(TruncationPiece cpSelf, TruncationPiece cpFriend, double distance, ref ArrayList curPrimes2, bool IgnoreIfIntersectBoth, bool TruncateClosestPoint)
		{
			float fBulgeTest = 0;
			// If either piece has an empty pair, nothing is recorded.
			if(cpSelf.Pair.Count <= 0 || cpFriend.Pair.Count <= 0)
			{
				return null;
			}
			// Get the intersection info between the clicked primes and the other primes in the pair
			PointF pt1 = new PointF(0,0);
			PointF pt2 = new PointF(0,0);
			PointF testPT = new PointF(0,0);
			PointF ptEnd = new PointF(0,0);
			PointF ptStart = new PointF(0,0);
			float berlgeSelf = 0;
            IntersectPoint iIntersect = IntersectPoint.None;
			int i_Start_or_End_of_Pair = 0;
			ArrayList tempIndexes = new ArrayList();
			// Entries 0 and 1 of the self pair are tested against entries 0 and 1 of the friend
			// pair, giving four intersection tests.
			for(int sInd =0;sInd < 2; sInd++)
			{
				object oFriendPrime;
				cpFriend.GetOrigin(out oFriendPrime);
				string sSelfPrimeType = cpSelf.Pair[sInd].GetType().ToString();
				object oSelfPrime = cpSelf.Pair[sInd];
				for(int fInd = 0; fInd < 2; fInd++)
				{
					// Intersection uses a tolerance of .008, and the bulge found for the self
					// prime is returned in berlgeSelf.
					iIntersect = PrimeHelper.DoTheyIntersect(oSelfPrime, cpFriend.Pair[fInd], out pt1, out pt2, out berlgeSelf, .008f);
                    PointF foo = PointF.Empty;
                    PointF bar = PointF.Empty;
					// The match is on the exact full type name, so a subclass of DrawLine or
					// DrawArc matches neither case and is skipped.
					switch(sSelfPrimeType)
					{
						case "DorroTo.RenderControl.Primes.DrawLine":
						{
                            // OnBoth yields two points, OnOne and OnTwo each yield one, and
                            // anything else skips to the next friend prime.
                            if (iIntersect == IntersectPoint.OnBoth)
                            {
                                foo = pt1;
                                bar = pt2;
                            }
                            else if (iIntersect == IntersectPoint.OnOne)
                            {
                                foo = pt1;
                            }
                            else if (iIntersect == IntersectPoint.OnTwo)
                            {
                                foo = pt2;
                            }
                            else
                            {
								// Inside the switch, continue moves on to the next friend prime in
								// the inner loop.
								continue;	
                            }
							// Finds which end of the self prime lies closest to the intersection
							// and records the point against that end.
							PrimeHelper.FindClosestEnd(oSelfPrime, foo, out testPT, out i_Start_or_End_of_Pair);
							cpSelf.SetTruncationInfo(sInd,  i_Start_or_End_of_Pair, foo, berlgeSelf, distance);
                            // bar is left empty unless two intersection points were found.
                            if (!bar.IsEmpty)
                            {
                                PrimeHelper.FindClosestEnd(oSelfPrime, bar, out testPT, out i_Start_or_End_of_Pair);
                                cpSelf.SetTruncationInfo(sInd, i_Start_or_End_of_Pair, bar, berlgeSelf, distance);
                            }
							break;
						}
						case "DorroTo.RenderControl.Primes.DrawArc":
						{
                            if (iIntersect == IntersectPoint.OnBoth)
                            {
                                foo = pt1;
                                bar = pt2;
                            }
                            else if (iIntersect == IntersectPoint.OnOne)
                            {
                                foo = pt1;
                            }
                            else if (iIntersect == IntersectPoint.OnTwo)
                            {
                                foo = pt2;
                            }
                            else
                            {
								continue;	
                            }
							
							PrimeHelper.FindClosestEnd(oSelfPrime, foo, out testPT, out i_Start_or_End_of_Pair);
							// For arcs the recorded bulge comes from IsPointOnArc, with a .004
							// tolerance, rather than from the intersection call's berlgeSelf.
							PrimeHelper.IsPointOnArc((DrawArc) oSelfPrime, foo, ref fBulgeTest, .004f);
							cpSelf.SetTruncationInfo(sInd,  i_Start_or_End_of_Pair, foo, fBulgeTest, distance);
                            if (!bar.IsEmpty)
                            {
                                // The second intersection point is handled in the same way, with
                                // its own end and bulge.
                                PrimeHelper.FindClosestEnd(oSelfPrime, bar, out testPT, out i_Start_or_End_of_Pair);
                                PrimeHelper.IsPointOnArc((DrawArc) oSelfPrime, bar, ref fBulgeTest, .004f);
                                cpSelf.SetTruncationInfo(sInd, i_Start_or_End_of_Pair, bar, fBulgeTest, distance);
                            }
							break;	
						}
					}
				}
			}
			return null;
		}

		
	}

}
