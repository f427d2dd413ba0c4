#region Using Directives

using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Xml;
using System.Text;

using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

#endregion

namespace WeltaRia
{
	/// <summary>
	/// An object of the Spacer class contains information for a spacer.
	/// The Spacer object holds a reference to the container of primes.  All spacer
	/// objects reference this container and for each spacer object the information
	/// about the spacer located in the top layer is copied to data members of the spacer.
	/// </summary>
	public class Spacer : ASpacer
	{
		/// <summary>
		/// The serialization version number
		/// </summary>
		private const int SerializationVersion = 0;

		/// <summary>
		/// The unique identifier for the spacer
		/// </summary>
		private Guid m_oSpacerID;

		/// <summary>
		/// The friendly identifier for the spacer
		/// This identifier is used for display purposes only
		/// </summary>
		private Int32 m_iFriendlyID;

		/// <summary>
		/// The name of the spacer
		/// </summary>
		private String m_sName;

		/// <summary>
		/// The part name of the spacer
		/// </summary>
		private String m_sPartName;

		/// <summary>
		/// The part number of the spacer
		/// </summary>
		private String m_sPartNumber;

		/// <summary>
		/// The description of the spacer
		/// </summary>
		private String m_sDescription;

		/// <summary>
		/// The spacer type
		/// </summary>
		private String m_sSpacerType;

		/// <summary>
		/// The channel type
		/// </summary>
		private String m_sChannelType;

		/// <summary>
		/// The spacer thickness
		/// </summary>
		private String m_sThickness;

		/// <summary>
		/// The spacer width
		/// </summary>
		private String m_sWidth;

		/// <summary>
		/// The spacer heartline
		/// </summary>
		private String m_sHeartline;

		/// <summary>
		/// The part limitation type
		/// </summary>
		private String m_sLimitationType;

		/// <summary>
		/// The part limitation width
		/// </summary>
		private String m_sLimitationWidth;


		/// <summary>
		/// The prime array list
		/// </summary>
		private ArrayList m_alPrimes;

		/// <summary>
		/// The spacer line color
		/// </summary>
		private Color m_oLineColor;

		/// <summary>
		/// The spacer bounding box width
		/// </summary>
		private Single m_fBoxWidth;

		/// <summary>
		/// The spacer bounding box height
		/// </summary>
		private Single m_fBoxHeight;

		/// <summary>
		/// The spacer area
		/// </summary>
		private Single m_fArea;

		/// <summary>
		/// The spacer perimeter
		/// </summary>
		private Single m_fPerimeter;

		/// <summary>
		/// The spacer bounding box area
		/// </summary>
		private Single m_fBoxArea;

		/// <summary>
		/// The spacer bounding box perimeter
		/// </summary>
		private Single m_fBoxPerimeter;

		/// <summary>
		/// The spacer width
		/// </summary>
		private Single m_fWidth;

		/// <summary>
		/// The PrimeContainer associated with the spacer
		/// The spacer references data in this container
		/// </summary>
		private PrimeContainer m_oPC;
		private RenderControl m_oRD;

		//
		// Truncation
		//
		private Truncation m_oT;
		/// <summary>
		/// The stained glass object
		/// </summary>
		private AStainedGlass m_oSG;

		#region Constructors

		public Spacer() : this(null, null)
		{
		}

		/// <summary>
		/// Constructor for the spacer class 
		/// </summary>
		/// <param name="oPC">A reference to the primecontainer</param>
		/// <param name="oRD">A reference to the renderdevice</param>
		public Spacer(PrimeContainer oPC, RenderControl oRD) 
		{
			// With no prime container the spacer is left empty: every field keeps its default and
			// the truncation stays null. LoadSerialization is expected to fill it in. Until then,
			// the Width and RD setters, SetWidth and GetSerialization all reach the null
			// truncation.
			if (oPC == null) 
			{
				return;
			}

			m_oRD = oRD;
			m_oPC = oPC;

			// Only the first layer of the container is read. It is treated as the top layer that
			// the spacer mirrors.
			LayerContainer oLC = (LayerContainer)oPC.oLayers[0];
			
			// Start populating spacer members from top layer in oPC.

			// Reference the prime array list.  This is a reference
			// and any changes to the spacer primes results in changes to the 
			// primes of the spacer.
			m_alPrimes = oLC.oPrimes;

			m_sName = oLC.sLayerName;
			// The container takes the layer name too, so the container and the spacer start with
			// the same name.
			oPC.sName = oLC.sLayerName;

			m_oLineColor = oLC.color;

			// assign the spacer ID to match the prime container ID.
			// this is because the prime container is part of the shared memory
			// associated with a stock unit.  The prime container ID and the spacer
			// ID share this same unique identifier.

			// The spacer object holds a reference to the prime container to access
			// data that is common (shared) with the truncation spacer or the stained glass
			// unit.
			m_oSpacerID = oPC.ID;

			// assign some defaults so that members are initialized (in case the user does
			// not complete all the fields in the Spacer Properties Dialog)
			m_sSpacerType = "";
			m_sChannelType = "";
			m_sPartName = "";
			m_sDescription = "";
			m_sHeartline = "";
			m_sWidth = "";
			m_sThickness = "";
			// Limitation type and width come from the layer. They are filled by reference rather
			// than defaulted to empty like the other text fields.
			SGFunctions.GetTypeWidthLimitation(oLC, out m_sLimitationType, out m_sLimitationWidth);

			//
			// Get the bounding box for the spacer
			//
			RectangleF oBounds = PrimeHelper.GetLimitsLineArc(oLC.oPrimes);
			// The box figures come from the extent of the line and arc primes, not from the true
			// outline.
			m_fBoxWidth = oBounds.Width;
			m_fBoxHeight = oBounds.Height;
			// Example: bounds 30 wide and 20 high give a box area of 600 and a box perimeter of 2
			// * (30 + 20) = 100.
			m_fBoxArea = oBounds.Width * oBounds.Height;
			m_fBoxPerimeter = 2 * (oBounds.Width + oBounds.Height);
			
			//
			// Calculate the actual perimeter and area for the spacer
			//
			SGFunctions.CalcPerimeter(ref m_fPerimeter, m_alPrimes);
			// Area and perimeter are computed from the shared prime list, so they reflect the
			// outline as it was at construction. They are not recalculated when the primes change
			// later.
			SGFunctions.CalcArea(ref m_fArea, m_alPrimes);


			//
			// Copy the truncation information to the spacer object
			// The spacer is the owner of the truncation.
			//
			m_oT = new SpacerTruncation(oPC, oRD, ExtendFrom.Center, true, TruncationPiece.ParentTypes.Spacer);
			// The parent link is set after construction so the truncation can reach back to this
			// spacer.
			m_oT.Parent = this;			
		}

		#endregion
		#region ISerialization Members

		/// <summary>
		/// Create the string serialization of the Spacer object.
		/// </summary>
		/// <returns>String representation of the Spacer object</returns>
		public override String GetSerialization()
		{
            StringBuilder sb = new StringBuilder();
            // The writer fills the StringBuilder. Its settings come from the shared helper, so
            // declaration and indentation behaviour are decided there.
            XmlWriter xw = XmlWriter.Create(sb, CommonLibrary.XmlSettingHelper.GetSettings());
           
			xw.WriteStartElement("Spacer");
			xw.WriteAttributeString("Version", SerializationVersion.ToString());

			// Use Invariant format because we know we are reading the serialization right 
			// after writing it in this function - no need to rely on culture info 
			// of the machine that created the serialized string.

			IFormatProvider oInvariant = System.Globalization.CultureInfo.InvariantCulture;

			xw.WriteStartElement("SpacerID");
			xw.WriteAttributeString("Value", m_oSpacerID.ToString());
			xw.WriteEndElement();

			xw.WriteStartElement("FriendlyID");
			xw.WriteAttributeString("Value", m_iFriendlyID.ToString());
			xw.WriteEndElement();

			xw.WriteStartElement("Name");
			xw.WriteAttributeString("Value", m_sName);
			xw.WriteEndElement();

			xw.WriteStartElement("PartName");
			xw.WriteAttributeString("Value", m_sPartName);
			xw.WriteEndElement();

			xw.WriteStartElement("LimitationType");
			xw.WriteAttributeString("Value", m_sLimitationType);
			xw.WriteEndElement();

			xw.WriteStartElement("PartNumber");
			xw.WriteAttributeString("Value", m_sPartNumber);
			xw.WriteEndElement();

			xw.WriteStartElement("Description");
			xw.WriteAttributeString("Value", m_sDescription);
			xw.WriteEndElement();

			xw.WriteStartElement("Thickness");
			xw.WriteAttributeString("Value", m_sThickness);
			xw.WriteEndElement();

			xw.WriteStartElement("LimitationWidth");
			xw.WriteAttributeString("Value", m_sLimitationWidth);
			xw.WriteEndElement();

			xw.WriteStartElement("Width");
			// Width is the numeric width, written with the invariant culture. WidthInch below is
			// the separate free-text width held in m_sWidth.
			xw.WriteAttributeString("Value", m_fWidth.ToString(oInvariant));
			xw.WriteEndElement();

			xw.WriteStartElement("WidthInch");
			xw.WriteAttributeString("Value", m_sWidth);
			xw.WriteEndElement();

			xw.WriteStartElement("Heartline");
			xw.WriteAttributeString("Value", m_sHeartline);
			xw.WriteEndElement();

			xw.WriteStartElement("SpacerType");
			xw.WriteAttributeString("Value", m_sSpacerType);
			xw.WriteEndElement();

			xw.WriteStartElement("ChannelType");
			xw.WriteAttributeString("Value", m_sChannelType);
			xw.WriteEndElement();

			xw.WriteStartElement("BoxWidth");
			xw.WriteAttributeString("Value", m_fBoxWidth.ToString(oInvariant));
			xw.WriteEndElement();

			xw.WriteStartElement("BoxHeight");
			xw.WriteAttributeString("Value", m_fBoxHeight.ToString(oInvariant));
			xw.WriteEndElement();

			xw.WriteStartElement("Area");
			xw.WriteAttributeString("Value", m_fArea.ToString(oInvariant));
			xw.WriteEndElement();

			xw.WriteStartElement("Perimeter");
			xw.WriteAttributeString("Value", m_fPerimeter.ToString(oInvariant));
			xw.WriteEndElement();

			xw.WriteStartElement("BoxArea");
			xw.WriteAttributeString("Value", m_fBoxArea.ToString(oInvariant));
			xw.WriteEndElement();

			xw.WriteStartElement("BoxPerimeter");
			xw.WriteAttributeString("Value", m_fBoxPerimeter.ToString(oInvariant));
			xw.WriteEndElement();

			xw.WriteStartElement("LineColor");
			// The colour is stored as an ACI value, not as RGB. LoadSerialization converts it back
			// with ACI2Color.
			xw.WriteAttributeString("Value", MyUtility.Color2ACI(m_oLineColor));
			xw.WriteEndElement();

			//
			// Write the truncation information
			//
			xw.WriteRaw(m_oT.GetSerialization());
			
			// Closes the root Spacer element.
			xw.WriteEndElement(); //</Spacer>
			xw.Flush();
			// Closing the writer pushes all buffered output into the StringBuilder. Reading sb
			// before this point could give incomplete XML.
			xw.Close();

			return sb.ToString();
		}

		/// <summary>
		/// Load a serialized string and reconstitute the Spacer object
		/// </summary>
		/// <param name="spacernode">A xml node read from the spacer file</param>
		/// <param name="alPrimeContainers">The prime containers to link the spacer to</param>
		/// <returns>Blank string if okay, otherwise, an error string</returns>
		public sealed override String LoadSerialization(XmlNode spacernode, ArrayList alPrimeContainers)
		{
			try
			{
				XmlNode oNode;
				
				// Pick up the culture to use in the serialization.
				IFormatProvider oFormatter = System.Globalization.CultureInfo.InvariantCulture;
				// A CultureInfo attribute on the spacer node overrides the invariant culture for
				// number parsing. GetSerialization never writes that attribute, so its own output
				// is always read as invariant.
				if(spacernode.Attributes!=null) 
					{
						oNode = spacernode.Attributes.GetNamedItem("CultureInfo");
						if(oNode!=null) oFormatter = new CultureInfo(oNode.Value, true);
					}
				//
				// Deserialization part.
				// Loads serialization information saved from a previous save operation
				//	
				oNode = spacernode.SelectSingleNode("SpacerID");
				// A malformed identifier makes the Guid constructor throw. The catch below then
				// turns that into the returned error text.
				m_oSpacerID = new Guid(MyUtility.GetAttrValue(oNode, 0));
				oNode = spacernode.SelectSingleNode("FriendlyID");
				// FriendlyID is parsed with the current culture, not with oFormatter.
				m_iFriendlyID = Convert.ToInt32(MyUtility.GetAttrValue(oNode, 0));
				oNode = spacernode.SelectSingleNode("Name");
				m_sName = MyUtility.GetAttrValue(oNode, 0);
				oNode = spacernode.SelectSingleNode("PartName");
				m_sPartName = MyUtility.GetAttrValue(oNode, 0);
				oNode = spacernode.SelectSingleNode("PartNumber");
				m_sPartNumber = MyUtility.GetAttrValue(oNode, 0);

				oNode = spacernode.SelectSingleNode("LimitationType");
				// Optional elements fall back to an empty string so that files without them still
				// load.
				if (oNode != null)
					m_sLimitationType = MyUtility.GetAttrValue(oNode, 0);
				else
					m_sLimitationType = "";
				
				oNode = spacernode.SelectSingleNode("Description");
				m_sDescription = MyUtility.GetAttrValue(oNode, 0);
				
				oNode = spacernode.SelectSingleNode("Thickness");
				if (oNode != null)
					m_sThickness = MyUtility.GetAttrValue(oNode, 0);
				else
					m_sThickness = "";
				
				// ThicknessInch is read into the same text width as WidthInch. WidthInch is read
				// afterwards, so it wins when both are present.
				oNode = spacernode.SelectSingleNode("ThicknessInch");
				if (oNode != null)
					m_sWidth = MyUtility.GetAttrValue(oNode, 0);			
				
				oNode = spacernode.SelectSingleNode("WidthInch");
				if (oNode != null)
					m_sWidth = MyUtility.GetAttrValue(oNode, 0);									
				
				// When Width is absent, m_fWidth keeps whatever value it had before the load.
				oNode = spacernode.SelectSingleNode("Width");
				if (oNode != null)
					m_fWidth = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFormatter);				
				if (oNode != null)
					m_fWidth = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFormatter);

				oNode = spacernode.SelectSingleNode("Heartline");
				if (oNode != null)
					m_sHeartline = MyUtility.GetAttrValue(oNode, 0);
				
				oNode = spacernode.SelectSingleNode("LimitationWidth");
				if (oNode != null)
					m_sLimitationWidth = MyUtility.GetAttrValue(oNode, 0);
				else
					m_sLimitationWidth = "";

				oNode = spacernode.SelectSingleNode("SpacerType");
				m_sSpacerType = MyUtility.GetAttrValue(oNode, 0);

				oNode = spacernode.SelectSingleNode("ChannelType");
				if (oNode != null)
					m_sChannelType = MyUtility.GetAttrValue(oNode, 0);
				else
					m_sChannelType = "";

				// Missing box and area elements leave the earlier values in place. They are not
				// recomputed from the primes here.
				oNode = spacernode.SelectSingleNode("BoxWidth");
				if (oNode != null)
					m_fBoxWidth = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFormatter);

				oNode = spacernode.SelectSingleNode("BoxHeight");
				if (oNode != null)
					m_fBoxHeight = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFormatter);

				oNode = spacernode.SelectSingleNode("Area");
				if (oNode != null)
					m_fArea = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFormatter);

				oNode = spacernode.SelectSingleNode("Perimeter");
				if (oNode != null)
					m_fPerimeter = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFormatter);

				oNode = spacernode.SelectSingleNode("BoxArea");
				if (oNode != null)
					m_fBoxArea = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFormatter);

				oNode = spacernode.SelectSingleNode("BoxPerimeter");
				if (oNode != null)
					m_fBoxPerimeter = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFormatter);

				oNode = spacernode.SelectSingleNode("LineColor");
				// The colour goes through the LineColor property rather than the field directly.
				this.LineColor = MyUtility.ACI2Color(MyUtility.GetAttrValue(oNode, 0));
				
				oNode = spacernode.SelectSingleNode("Truncation");
				// The m_oT object is a new object and needs to be pointed to the parent object.
				// The parent reference should not be in the serialization.
                m_oT = new SpacerTruncation();
				// The parent link is restored here because it is not part of the serialized data.
				m_oT.Parent = this;

				//
				// The truncation will load the serialization for the truncation's master spacer object
				// into it's prime container.  We need to copy that prime container back into the
				// the spacer objects prime container.
				//
				foreach (PrimeContainer oTrunc in alPrimeContainers)
				{
					// The spacer is relinked to the prime container that shares its identifier. If
					// none matches, m_oPC and m_alPrimes keep their previous values, which are
					// null after the parameterless constructor.
					if (oTrunc.ID.Equals(m_oSpacerID))
					{
						m_oPC = oTrunc;
						LayerContainer oLC = (LayerContainer)oTrunc.oLayers[0];
						// As in the constructor, the spacer's primes are the same list object as
						// the first layer of the matched container.
						m_alPrimes = oLC.oPrimes;
						break;
					}
				}
				
				// The truncation is loaded only after relinking, so it receives the matched
				// container.
				m_oT.LoadSerialization(oNode, m_oPC);

				// Everything went well if we get to this point.
				return "";

			}
			catch (Exception e2)
			{
				// Any failure is returned as text instead of being thrown. An empty string means
				// success. Fields assigned before the failure keep their new values.
				return e2.ToString();
			}
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Used for spacer truncations only.
		/// Set the width of the spacer truncation
		/// </summary>
		public override LayerContainer SetWidth(float Width)
		{
			LayerContainer oLC;
			
			// All width changes go through the truncation, which returns the resulting layer.
			oLC = m_oT.SetWidth(Width);
		
			return oLC;

		}

		#endregion

		#region Properties

		/// <summary>
		/// Get or Set the stained glass object of the spacer
		/// </summary>
		public override AStainedGlass SG
		{
			get { return m_oSG; }
			set { m_oSG = value; }
		}
		
		/// <summary>
		/// Get or Set the unique identifier of the Spacer
		/// </summary>
		public override Guid ID
		{
			// Changing the identifier does not change the prime container's ID. After that,
			// LoadSerialization can only relink to a container with the new ID.
			get { return m_oSpacerID; }
			set { m_oSpacerID = value; }
		}

		/// <summary>
		/// Get or Set the friendly id of the Spacer
		/// </summary>
		public override Int32 FriendlyID
		{
			get { return m_iFriendlyID; }
			set { m_iFriendlyID = value; }
		}

		/// <summary>
		/// Get or Set the name of the Spacer
		/// </summary>
		public override String Name
		{
			get { return m_sName;}
			set { m_sName = value;}
		}

		/// <summary>
		/// Get or Set the part name of the Spacer
		/// </summary>
		public override String PartName
		{
			get { return m_sPartName; }
			set { m_sPartName = value; }
		}

		/// <summary>
		/// Get or Set the part number of the Spacer
		/// </summary>
		public override String PartNumber
		{
			get { return m_sPartNumber;}
			set { m_sPartNumber = value;}
		}

		/// <summary>
		/// Get or Set the description of the Spacer
		/// </summary>
		public override String Description
		{
			get { return m_sDescription; }
			set { m_sDescription = value; }
		}

		/// <summary>
		/// Get or Set the width of the Spacer
		/// </summary>
		public override String WidthInch
		{
			get { return m_sWidth; }
			set { m_sWidth = value; }
		}

		/// <summary>
		/// Get or Set the spacer type of the Spacer
		/// </summary>
		public override String Type
		{
			get { return m_sSpacerType; }
			set { m_sSpacerType = value;}
		}

		/// <summary>
		/// Get or Set the channel type of the Spacer
		/// </summary>
		public override String ChannelType
		{
			get { return m_sChannelType; }
			set { m_sChannelType = value;}
		}

		/// <summary>
		/// Get or Set the limitation type of the Spacer
		/// </summary>
		public override String LimitationType
		{
			get { return m_sLimitationType; }
			set { m_sLimitationType = value;}
		}

		/// <summary>
		/// Get or Set the limitation width of the Spacer
		/// </summary>
		public override String LimitationWidth
		{
			get { return m_sLimitationWidth; }
			set { m_sLimitationWidth = value;}
		}

		/// <summary>
		/// Get or Set the thickness of the Spacer
		/// </summary>
		public override String Thickness
		{
			get { return m_sThickness; }
			set { m_sThickness = value; }
		}

		/// <summary>
		/// Get or Set the width of the Spacer
		/// </summary>
		public override Single Width
		{
			get { return m_fWidth; }
			// The truncation width is kept equal to the spacer width. Setting the field alone
			// would let the two drift apart.
			set { m_fWidth = value; m_oT.Width = m_fWidth;}
		}

		/// <summary>
		/// Get or Set the heartline of the Spacer
		/// </summary>
		public override String Heartline
		{
			get { return m_sHeartline; }
			set { m_sHeartline = value; }
		}

		/// <summary>
		/// Get or Set the bounding box width of the Spacer
		/// </summary>
		public override Single BoxWidth
		{
			get {return m_fBoxWidth;}
			set {m_fBoxWidth = value;}
		}

		/// <summary>
		/// Get or Set the bounding box height of the Spacer
		/// </summary>
		public override Single BoxHeight
		{
			get {return m_fBoxHeight;}
			set {m_fBoxHeight = value;}
		}

		/// <summary>
		/// Get or Set the area of the Spacer
		/// </summary>
		public override Single Area
		{
			get {return m_fArea;}
			set {m_fArea = value;}
		}

		/// <summary>
		/// Get or Set the perimeter of the Spacer
		/// </summary>
		public override Single Perimeter
		{
			get {return m_fPerimeter;}
			set {m_fPerimeter = value;}
		}

		/// <summary>
		/// Get or Set the bounding box area of the Spacer
		/// </summary>
		public override Single BoxArea
		{
			get {return m_fBoxArea;}
			set {m_fBoxArea = value;}
		}

		/// <summary>
		/// Get or Set the bounding box perimeter of the Spacer
		/// </summary>
		public override Single BoxPerimeter
		{
			get {return m_fBoxPerimeter;}
			set {m_fBoxPerimeter = value;}
		}

		/// <summary>
		/// Get the prime container
		/// </summary>
		public override PrimeContainer PC
		{
			// This is the shared container, not a copy. The truncation and any stained glass unit
			// use the same data.
			get {return m_oPC;}
		}

		/// <summary>
		/// Get or Set the prime array list
		/// </summary>
		public override ArrayList Primes 
		{
			// The list is shared with the container's first layer, so edits through it change the
			// shape.
			get {return m_alPrimes;}
			// Assigning a new list breaks the link with the container's layer.
			set {m_alPrimes = value;}
		}

		/// <summary>
		/// Get or Set spacer line color
		/// </summary>
		public override Color LineColor
		{
			get { return m_oLineColor; }
			set { m_oLineColor = value;}
		}

		/// <summary>
		/// Get or Set the truncation object
		/// </summary>
		public override Truncation Truncation 
		{
			get { return m_oT; }
			// The parent of a truncation assigned here is not updated to point at this spacer.
			set { m_oT = value; }
		}

		/// <summary>
		/// Set the rendering device
		/// </summary>
		public override RenderControl RD
		{
			// The render control is passed on to the truncation so that both draw on the same
			// device.
			set { m_oRD = value; m_oT.RD = value;}
		}
		#endregion
	}
}
