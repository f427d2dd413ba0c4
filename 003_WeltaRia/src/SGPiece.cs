/*
 * Models one glass piece built from a layer container's drawing primitives, together with its
 * part, bevel, grain and size data. The constructor takes the container's name, colour, ID, bounds
 * and primitive list. It derives the bounding-box figures, the area and perimeter (through
 * SGFunctions), the radius flag, and the part number read out of the primitives. Bevel primitives
 * are appended with UpdateBevelPrimes, and their IDs are remembered so ClearBevelPrimes can remove
 * them again. GetSerialization writes the scalar fields to XML, and LoadSerialization reads them
 * back, relinking to the container whose ID matches the stored GlassID.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Collections;
using DorroTo.RenderControl.Primes;
using System.Text;
using System.Globalization;
using System.Xml;
using System.IO;
using ZALDETIA.CommonLibrary;
namespace WeltaRia
{
	public class SGPiece : ASGPiece
	{
		/// <summary>
		/// Written as the Version attribute of the root element; LoadSerialization does not read it
		/// back.
		/// </summary>
		private const int SerializationVersion = 0;

		private System.Guid m_oGlassID;
		private int m_iFriendlyID;
		private string m_sName;
		private string m_sPartName;
		private string m_sPartNumber;
		private string m_sGlassType;
		private string m_sDescription;
		private string m_sThickness;
		private string m_sBevelWidth;
		private bool m_bCanBevel;
		private bool m_bIsBeveled;
		private bool m_bHasGrain;
		private float m_fGrainDirection;
		private float m_fBoxWidth;
		private float m_fBoxHeight;
		private float m_fArea;
		private float m_fPerimeter;
		private float m_fBoxArea;
		private float m_fBoxPerimeter;
		private System.Drawing.Bitmap m_oBitmap;
		/// <summary>
		/// Filled by SGFunctions.ReadPartNumber and updated by SetPartNumber through ref; it is
		/// also round-tripped through the PartNumberIndex element.
		/// </summary>
		private int m_iPartNumberIndex;

		private ArrayList m_alPrimes;
		private Color m_oLineColor;
		private RectangleF m_oLimits;
		private LayerContainer m_oLC;

		private bool m_bHasRadius;
		/// <summary>
		/// Created only by the container constructor or by LoadSerialization, so one of those must
		/// run before UpdateBevelPrimes or ClearBevelPrimes is called.
		/// </summary>
		private ArrayList m_alBevelPrimeIDs;
		private float m_fDifficulty;
		private string m_sColor;
		private string m_sTexture;

		#region public accessors
		public override System.Guid ID
		{
			get{ return m_oGlassID;}
			set{ m_oGlassID = value;}
		}
		public override int FriendlyID
		{
			get{return m_iFriendlyID;}
			set{m_iFriendlyID = value;}
		}
		public override string Name
		{
			get{return m_sName;}
			set{ m_sName = value;}
		}
		public override string PartName
		{
			get{ return m_sPartName;}
			set{m_sPartName = value;}
		}
		public override string PartNumber
		{
			get{return m_sPartNumber;}
			set
			{ 
				// The prime update runs only once a container and a primitive list exist; on an
				// object made with the parameterless constructor, only the string is stored.
				m_sPartNumber = value;
				if (m_oLC != null && m_alPrimes != null)
				{
					// Limits are recalculated from the container before SetPartNumber, so the part
					// number is placed against the current bounds rather than the bounds captured
					// at construction.
					PrimeHelper.RecalculateLimits(m_oLC);
					m_oLimits = m_oLC.Limits;
					SGFunctions.SetPartNumber(m_oLimits, m_oLineColor, ref m_alPrimes, m_sPartNumber, ref m_iPartNumberIndex);
				}
			}
		}
		public override string GlassType
		{
			get{ return m_sGlassType;}
			set{m_sGlassType = value;}

		}
		public override string Description
		{
			get{ return m_sDescription;}
			set{m_sDescription = value;}
		}

		public override string Thickness
		{
			get{ return m_sThickness;}
			set{ m_sThickness = value;}
		}

		public override string BevelWidth
		{ 
			get{ return m_sBevelWidth;}
			set
			{
				// IsBeveled is derived here: any width that SGFunctions.GetDecimal reads as zero
				// or less clears it. LoadSerialization assigns the field directly and takes
				// IsBeveled from its own element instead.
				m_sBevelWidth = value;
				// Convert for fractions.
				if(SGFunctions.GetDecimal(m_sBevelWidth) > 0)
                {
					IsBeveled = true;
				}
                else
                {
					IsBeveled = false;
                }
            }
		}
		public override bool CanBevel
		{ 
			get{ return m_bCanBevel;}
			set{m_bCanBevel = value;}
		}
		public override bool IsBeveled
		{
			get{return m_bIsBeveled;}
			set{m_bIsBeveled = value;}
		}

		public override bool HasGrain
		{
			get{return m_bHasGrain;}
			set{ m_bHasGrain = value;}
		}
		public override float GrainDirection
		{
			get{ return m_fGrainDirection;}
			set{ m_fGrainDirection = value;}
		}
		public override float BoxWidth
		{
			get{ return m_fBoxWidth;}
			set{m_fBoxWidth = value;}
		}
		public override float BoxHeight
		{
			get{ return m_fBoxHeight;}
			set{ m_fBoxHeight = value;}
		}
		public override float Area
		{
			get{ return m_fArea;}
			set{m_fArea = value;}
		}
		public override float Perimeter
		{
			get{ return m_fPerimeter;}
			set{ m_fPerimeter = value;}
		}
		public override float BoxArea
		{
			get{ return m_fBoxArea;}
			set{m_fBoxArea = value;}
		}
		public override float BoxPerimeter
		{ 
			get{ return m_fBoxPerimeter;}
			set{ m_fBoxPerimeter = value;}
		}

		public override System.Collections.ArrayList Primes
		{
			get{ return m_alPrimes;}
			set{ m_alPrimes = value;}
		}
		
		public override LayerContainer LC
		{
			get{ return m_oLC;}
			set{ m_oLC = value;}
				
			}

		public override Color LineColor
		{
			get{ return m_oLineColor;}
			set{ m_oLineColor = value;}
		}

		public override Bitmap Image
		{
			get{ return m_oBitmap;}
			set{m_oBitmap = value;}
		}

		/// <summary>
		/// Read-only; it is set only by HasArc, in the constructor and when LoadSerialization finds
		/// a matching container.
		/// </summary>
		public override bool HasRadius
		{
			get{return m_bHasRadius;}
		}
		public override float Difficulty
		{
			get { return m_fDifficulty; }
			set { m_fDifficulty = value; }
		}
		public override string Color
		{
			get { return m_sColor; }
			set { m_sColor = value; }
		}
		public override string Texture
		{
			get { return m_sTexture; }
			set { m_sTexture = value; }
		}
		#endregion public accessors
		public SGPiece(LayerContainer layerContainer)
		{
			// A null container returns at once and leaves every field at its default, so strings,
			// the primitive list and the bevel ID list stay null.
			if(layerContainer == null)
                return;
				
			m_oLC = layerContainer; 
			
			// Set class data from layer container
			m_sName = layerContainer.sLayerName;
			m_oLineColor = layerContainer.color;
			m_alPrimes = layerContainer.oPrimes;
			m_oGlassID = layerContainer.oLayerID;
			m_oLimits = layerContainer.Limits;
			// The box figures come from the container limits; for example, a 10 by 4 box gives
			// BoxArea 40 and BoxPerimeter 2*(10+4) = 28.
			m_fBoxWidth = layerContainer.Limits.Width;
			m_fBoxHeight = layerContainer.Limits.Height;
			m_fBoxArea = layerContainer.Limits.Width * layerContainer.Limits.Height;
			m_fBoxPerimeter = 2*(layerContainer.Limits.Width + layerContainer.Limits.Height);
			m_alBevelPrimeIDs = new ArrayList();
			// Unlike the box figures, the true perimeter and area are computed from the primitives
			// themselves.
			SGFunctions.CalcPerimeter(ref m_fPerimeter, m_alPrimes);
			SGFunctions.CalcArea(ref m_fArea, m_alPrimes);
			// Set class data to initial values
			m_sPartName ="";
			// This empty value only holds until ReadPartNumber, the last step of the constructor,
			// writes the part number found in the primitives.
			m_sPartNumber="";
			m_sDescription="";
			m_sGlassType="";
			m_sThickness="";
			m_sBevelWidth = "No Bevel";
			m_fDifficulty = 0;
			m_sColor = string.Empty;
			m_sTexture = string.Empty;

			//#81 the glasses that have at least one arc prime is marked as has radius
			m_bHasRadius = HasArc(m_alPrimes);

			//Read the Part Number and set the index of the Part number.
			SGFunctions.ReadPartNumber(ref m_alPrimes, out m_sPartNumber, out m_iPartNumberIndex);
		}
		
		/// <summary>
		/// Matches on the end of the full type name, so any type whose name ends in DrawArc counts.
		/// Returns false for an empty list.
		/// </summary>
		private static bool HasArc(ArrayList alPrimes)
		{
			for (int i = 0; i < alPrimes.Count; i++)
				if (alPrimes[i].GetType().ToString().EndsWith("DrawArc"))
					return true;
			return false;
		}

		public SGPiece() : this(null) {}

		/// <summary>
		/// For each stored ID, scans the primitive list and removes every DrawLine or DrawArc with
		/// that ID. The cost grows with IDs times primitives.
		/// </summary>
		public void ClearBevelPrimes()
		{
			foreach (System.Guid oBevelPrimeID in m_alBevelPrimeIDs)
			{
				for (int i = 0; i < m_alPrimes.Count; i++)
				{	
					string s = m_alPrimes[i].GetType().ToString();
					if (s.EndsWith("DrawLine"))
					{
						// Decrementing i after RemoveAt makes the loop re-examine the element that
						// shifted into the freed slot, so adjacent matches are not skipped.
						if (oBevelPrimeID.Equals(((DrawLine)m_alPrimes[i]).ID))
							m_alPrimes.RemoveAt(i--);
					}
					else if (s.EndsWith("DrawArc"))
					{
						if (oBevelPrimeID.Equals(((DrawArc)m_alPrimes[i]).ID))
							m_alPrimes.RemoveAt(i--);
					}
				}
			}
			// The IDs are forgotten even if some had no matching primitive left in the list.
			m_alBevelPrimeIDs.Clear();
		}

		/// <summary>
		/// Appends the given primitives to the piece and records the IDs of its lines and arcs. A
		/// null list does nothing.
		/// </summary>
		public void UpdateBevelPrimes(ArrayList alBevelPrimes)
		{
			if(alBevelPrimes == null)
			    return;
			
			for (int i = 0; i < alBevelPrimes.Count; i++)
			{
				string s = alBevelPrimes[i].GetType().ToString();
				// Items that are neither lines nor arcs are still appended below, but their IDs
				// are not recorded, so ClearBevelPrimes leaves them in place.
				if (s.EndsWith("DrawLine"))
				{
					m_alBevelPrimeIDs.Add(((DrawLine)alBevelPrimes[i]).ID);
				}
				else if (s.EndsWith("DrawArc"))
				{
					m_alBevelPrimeIDs.Add(((DrawArc)alBevelPrimes[i]).ID);
				}
			}
			// IDs accumulate across calls, so two calls without ClearBevelPrimes in between are
			// both undone by a single clear.
			m_alPrimes.AddRange(alBevelPrimes.ToArray());
		}

		/// <summary>
		/// Each field becomes its own element carrying a Value attribute. The primitives and the
		/// bitmap are not written; on load, the geometry comes from the matching layer container.
		/// </summary>
		public override string GetSerialization()
		{
			StringBuilder oSB = new StringBuilder();
			XmlWriter oXw = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
		
			oXw.WriteStartElement("SGPiece");
			oXw.WriteAttributeString("Version", SerializationVersion.ToString());

			// Floats are written with the invariant culture, matching LoadSerialization's default
			// parsing culture.
			IFormatProvider oFP = CultureInfo.InvariantCulture;
			
			oXw.WriteStartElement("GlassID");
			oXw.WriteAttributeString("Value", m_oGlassID.ToString());
			oXw.WriteEndElement();

			oXw.WriteStartElement("FriendlyID");
			oXw.WriteAttributeString("Value", m_iFriendlyID.ToString());
			oXw.WriteEndElement();

			oXw.WriteStartElement("Name");
			oXw.WriteAttributeString("Value", m_sName);
			oXw.WriteEndElement();

			oXw.WriteStartElement("PartName");
			oXw.WriteAttributeString("Value", m_sPartName);
			oXw.WriteEndElement();

			oXw.WriteStartElement("PartNumber");
			oXw.WriteAttributeString("Value", m_sPartNumber);
			oXw.WriteEndElement();

			oXw.WriteStartElement("PartNumberIndex");
			oXw.WriteAttributeString("Value", m_iPartNumberIndex.ToString());
			oXw.WriteEndElement();

			oXw.WriteStartElement("GlassType");
			oXw.WriteAttributeString("Value", m_sGlassType);
			oXw.WriteEndElement();

			oXw.WriteStartElement("Description");
			oXw.WriteAttributeString("Value", m_sDescription);
			oXw.WriteEndElement();

			oXw.WriteStartElement("CanBevel");
			// Booleans are written through bool.ToString, giving True or False, which
			// Convert.ToBoolean accepts on load.
			oXw.WriteAttributeString("Value", m_bCanBevel.ToString());
			oXw.WriteEndElement();

			oXw.WriteStartElement("IsBeveled");
			oXw.WriteAttributeString("Value", m_bIsBeveled.ToString());
			oXw.WriteEndElement();

			oXw.WriteStartElement("Thickness");
			oXw.WriteAttributeString("Value", m_sThickness);
			oXw.WriteEndElement();

			oXw.WriteStartElement("BevelWidth");
			oXw.WriteAttributeString("Value", m_sBevelWidth);
			oXw.WriteEndElement();

			oXw.WriteStartElement("HasGrain");
			oXw.WriteAttributeString("Value", m_bHasGrain.ToString());
			oXw.WriteEndElement();
			
			oXw.WriteStartElement("GrainDirection");
			oXw.WriteAttributeString("Value", m_fGrainDirection.ToString(oFP));
			oXw.WriteEndElement();

			oXw.WriteStartElement("BoxWidth");
			oXw.WriteAttributeString("Value", m_fBoxWidth.ToString(oFP));
			oXw.WriteEndElement();
			
			oXw.WriteStartElement("BoxHeight");
			oXw.WriteAttributeString("Value", m_fBoxHeight.ToString(oFP));
			oXw.WriteEndElement();
			
			oXw.WriteStartElement("Area");
			oXw.WriteAttributeString("Value", m_fArea.ToString(oFP));
			oXw.WriteEndElement();

			oXw.WriteStartElement("Perimeter");
			oXw.WriteAttributeString("Value", m_fPerimeter.ToString(oFP));
			oXw.WriteEndElement();

			oXw.WriteStartElement("BoxArea");
			oXw.WriteAttributeString("Value", m_fBoxArea.ToString(oFP));
			oXw.WriteEndElement();
			
			oXw.WriteStartElement("BoxPerimeter");
			oXw.WriteAttributeString("Value", m_fBoxPerimeter.ToString(oFP));
			oXw.WriteEndElement();
			
			oXw.WriteStartElement("LineColor");
			// The colour is stored through MyUtility.Color2ACI and turned back with ACI2Color on
			// load.
			oXw.WriteAttributeString("Value", MyUtility.Color2ACI(m_oLineColor));
			oXw.WriteEndElement();

			oXw.WriteStartElement("Difficulty");
			oXw.WriteAttributeString("Value", m_fDifficulty.ToString(oFP));
			oXw.WriteEndElement();

			// Color and Texture are omitted when null or empty; on load, a missing element leaves
			// the field as it was.
			if (m_sColor != null && m_sColor != string.Empty)
			{
				oXw.WriteStartElement("Color");
				oXw.WriteAttributeString("Value", m_sColor);
				oXw.WriteEndElement();
			}
			if (m_sTexture != null && m_sTexture != string.Empty)
			{
				oXw.WriteStartElement("Texture");
				oXw.WriteAttributeString("Value", m_sTexture);
				oXw.WriteEndElement();
			}

			oXw.WriteEndElement();
			oXw.Flush();
			oXw.Close();

			return oSB.ToString();
		}

		/// <summary>
		/// Returns an empty string on success. On any exception it returns the exception text
		/// instead of throwing, and fields assigned before the failure keep their new values.
		/// </summary>
		public sealed override string	LoadSerialization(XmlNode sgpiecenode, ArrayList alLayerContainers)
		{
			try
			{
				XmlNode node;
				IFormatProvider oFP = CultureInfo.InvariantCulture;
				if (sgpiecenode.Attributes != null)
				{
					// An optional CultureInfo attribute on the root replaces the invariant culture
					// used for every float read below.
					node = sgpiecenode.Attributes.GetNamedItem("CultureInfo");
					if(node != null)
						oFP = new CultureInfo(node.Value, true);
				}		
	
				node = sgpiecenode.SelectSingleNode("GlassID");
				// GlassID is read first because the container search that follows matches on it.
				m_oGlassID = new System.Guid(MyUtility.GetAttrValue(node, 0));
				
				// If no container has this ID, the link, limits, primitives and radius flag keep
				// their previous values, which are null or false on a fresh object.
				foreach (LayerContainer oCont in alLayerContainers)
				{
					if (oCont.oLayerID.Equals(ID))
					{
						m_oLC = oCont;
						m_oLimits = oCont.Limits;
						m_alPrimes = oCont.oPrimes;
						m_bHasRadius = HasArc(m_alPrimes);
						break;
					}
				}

				// FriendlyID, PartNumberIndex, HasGrain, GrainDirection and LineColor are read
				// without a null check, unlike the optional elements further down.
				node = sgpiecenode.SelectSingleNode("FriendlyID");
				m_iFriendlyID = Convert.ToInt32(MyUtility.GetAttrValue(node, 0));

				node = sgpiecenode.SelectSingleNode("Name");
				m_sName = MyUtility.GetAttrValue(node,0);
		
				node = sgpiecenode.SelectSingleNode("PartName");
				m_sPartName = MyUtility.GetAttrValue(node, 0);

				node = sgpiecenode.SelectSingleNode("PartNumber");
				m_sPartNumber = MyUtility.GetAttrValue(node,0);

				node = sgpiecenode.SelectSingleNode("PartNumberIndex");
				m_iPartNumberIndex = int.Parse(MyUtility.GetAttrValue(node, 0));

				node = sgpiecenode.SelectSingleNode("GlassType");
				m_sGlassType = MyUtility.GetAttrValue(node,0);

				node = sgpiecenode.SelectSingleNode("Description");
				m_sDescription = MyUtility.GetAttrValue(node, 0);

				node = sgpiecenode.SelectSingleNode("CanBevel");
				// Optional flags, thickness and bevel width fall back to fixed defaults when their
				// element is absent, so they do not keep earlier values.
				if(node != null)
					m_bCanBevel = System.Convert.ToBoolean(MyUtility.GetAttrValue(node, 0));
				else
					m_bCanBevel = false;

				node = sgpiecenode.SelectSingleNode("IsBeveled");
				if(node != null)
					m_bIsBeveled = System.Convert.ToBoolean(MyUtility.GetAttrValue(node, 0));
				else
					m_bIsBeveled = false;

				node = sgpiecenode.SelectSingleNode("Thickness");
				if(node != null)
					m_sThickness = MyUtility.GetAttrValue(node, 0);
				else
					m_sThickness = "";
				
				node = sgpiecenode.SelectSingleNode("BevelWidth");
				if(node != null)
					m_sBevelWidth = MyUtility.GetAttrValue(node, 0);
				else
					m_sBevelWidth = "No Bevel";

				node = sgpiecenode.SelectSingleNode("HasGrain");
				m_bHasGrain = System.Convert.ToBoolean(MyUtility.GetAttrValue(node, 0));

				node = sgpiecenode.SelectSingleNode("GrainDirection");
				m_fGrainDirection = System.Convert.ToSingle(MyUtility.GetAttrValue(node, 0), oFP);

				node = sgpiecenode.SelectSingleNode("BoxWidth");
				// The size figures are not recomputed from the container here; when an element is
				// absent, the field keeps its current value.
				if (node != null)
					m_fBoxWidth = System.Convert.ToSingle(MyUtility.GetAttrValue(node, 0), oFP);

				node = sgpiecenode.SelectSingleNode("BoxHeight");
				if(node != null)
					m_fBoxHeight = System.Convert.ToSingle(MyUtility.GetAttrValue(node, 0), oFP);

				node = sgpiecenode.SelectSingleNode("Area");
				if(node != null)
					m_fArea = System.Convert.ToSingle(MyUtility.GetAttrValue(node, 0), oFP);
				
				node = sgpiecenode.SelectSingleNode("Perimeter");
				if(node != null)
					m_fPerimeter = System.Convert.ToSingle(MyUtility.GetAttrValue(node, 0), oFP);

				node = sgpiecenode.SelectSingleNode("BoxArea");
				if(node != null)
					m_fBoxArea = System.Convert.ToSingle(MyUtility.GetAttrValue(node, 0), oFP);

				node = sgpiecenode.SelectSingleNode("BoxPerimeter");
				if(node != null)
					m_fBoxPerimeter = System.Convert.ToSingle(MyUtility.GetAttrValue(node, 0), oFP);

				node = sgpiecenode.SelectSingleNode("LineColor");
				LineColor = MyUtility.ACI2Color(MyUtility.GetAttrValue(node, 0));

				node = sgpiecenode.SelectSingleNode("Difficulty");
				if(node != null)
					m_fDifficulty = System.Convert.ToSingle(MyUtility.GetAttrValue(node, 0), oFP);

				node = sgpiecenode.SelectSingleNode("Color");
				if (node != null)
					m_sColor = MyUtility.GetAttrValue(node, 0);

				node = sgpiecenode.SelectSingleNode("Texture");
				if (node != null)
					m_sTexture = MyUtility.GetAttrValue(node, 0);

				node = sgpiecenode.SelectSingleNode("Image");
				if(node != null)
				{	
					string sVal = MyUtility.GetAttrValue(node, 0);
					// A present but empty Image value leaves the existing bitmap untouched; only a
					// missing element sets it to null.
					if(sVal.Length > 0)
					{
						// The value is Base64 text decoded into bytes, and the bitmap is then
						// built from a stream over those bytes.
						MemoryStream oMS = new MemoryStream(System.Convert.FromBase64String(sVal));
						m_oBitmap = Bitmap.FromStream(oMS) as Bitmap;
					}
				}
				else
					m_oBitmap = null;

				// A fresh list means primitives loaded with the container are never treated as
				// bevel primitives by ClearBevelPrimes.
				m_alBevelPrimeIDs = new ArrayList();
			}
			catch(Exception e)
			{
				return e.ToString();
			}
			return "";
		}
	}
}
