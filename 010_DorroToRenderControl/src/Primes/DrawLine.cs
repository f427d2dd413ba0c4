/*
 * Models a straight segment from (p1x, p1y) to (p2x, p2y) with width, color, dash-style code, a
 * cached length, group numbers and a Guid. It stores these in versioned binary, ISerializable and
 * XML forms, draws them with GDI+ and writes them as a DXF LINE entity. The length is computed at
 * construction and whenever older data lacks it; the endpoint setters never update it.
 * ComparePointsTo matches endpoints within a tolerance and ignores direction, while CompareTo
 * requires exact equality of most fields. Clones and any data without an ID get a new Guid.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Xml;
using System.Text;
using System.Globalization;

namespace DorroTo.RenderControl.Primes
{
	/// <summary>
	/// Summary description for DrawLine.
	/// </summary>
	[Serializable()]
	public class DrawLine : ADrawItems, ISerializable, IComparable
	{
		#region Members
		/// <summary>
		/// Version 1 binary data ends after linestyle; version 2 adds length, group, polyGroup, the
		/// Guid and the selection-color flag.
		/// </summary>
		private const short m_iBinarySerializeVersion = 2;
		#region First cut representation
		private float			p1x;
		private float			p1y;
		private float			p2x;
		private float			p2y;
		private float			linewidth;
		/// <summary>
		/// Cached Euclidean length; only the constructor and loading of older data refresh it.
		/// </summary>
		private double			length;
		private Color			linecolor;
		/// <summary>
		/// Numeric code that PrimeHelper.ReturnDashStyle turns into a DashStyle.
		/// </summary>
		private short			linestyle;
		private int				group;
		/// <summary>
		/// A new Guid is created per construction and per clone, and CompareTo ignores it.
		/// </summary>
		private Guid			id;
		private int				polyGroup;
        /// <summary>
        /// When the line is drawn hot, true selects HotOption.SelectedButDisplaysAsUnselected
        /// instead of IsSelected.
        /// </summary>
        public bool KeepColorWhenSelected { get; set; } = false;
		#endregion
		#endregion

		#region Constructor
		/// <summary>
		/// Chains down to a zero-length black line at the origin, with style 0 replaced by 5.
		/// </summary>
		public DrawLine() : this(0.0f, 0.0f, 0.0f, 0.0f, 0.0f, Color.Black, 0)
		{;}
		public DrawLine(float x, float y, float x2, float y2) : this(x, y, x2, y2, 0.0f, Color.Black, 0)
		{;}
		public DrawLine(float x, float y, float x2, float y2, float lw, Color c, short ls = 0)
		{
			this.p1x = x;
			this.p1y = y;
			this.p2x = x2;
			this.p2y = y2;
			// The length has to be computed after the four points are assigned because it reads
			// them.
			this.length = this.CalculateLength();
			this.linewidth = lw;
			this.linecolor = c;
			// Prevent a style that cannot be seen and edited if recreated.
			this.linestyle = ls == 0 ? (short)5 : ls;
			this.group = 0;
			this.id = Guid.NewGuid();
			this.polyGroup = 0;
		}
		#endregion

		#region Properties overide
		public override PrimeTypes PrimeType { get { return PrimeTypes.DrawLine; } }
		#endregion

		#region Overridden
		/// <summary>
		/// override from base class to handle binary serialization. calling class must instance
		/// the SerializationWriter
		/// </summary>
		/// <param name="writer">writer object to write the data out</param>
		/// <param name="CalledFromParent"> if false the data is return and not processed. If this is
		/// false the GetBaseSerialization is not invoked</param>
		/// <returns></returns>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// Same layout rule as in the reader: version, base data, then fields in a fixed order.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			GetBaseSerialization(writer);
			writer.Write(p1x);
			writer.Write(p1y);
			writer.Write(p2x);
			writer.Write(p2y);
			writer.Write(linewidth);
			writer.Write(MyUtility.ConvertColorToString(linecolor));
			writer.Write(linestyle);
			writer.Write(length);							// as of version 2 
			writer.Write(group);							// as of version 2 
			writer.Write(polyGroup);						// as of version 2 
			// While GeneratingHashCode is set the Guid is left out, so two lines that differ only
			// in ID give the same data.
			if (!GeneratingHashCode)						//  Hash code data
				writer.Write(id);							// as of version 2 
			writer.Write(KeepColorWhenSelected);			// as of version 2 
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
	
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// Versions 1 and 2 share the reads up to linestyle; the fields after it are read only
			// for version 2 data.
			short iVersion	= reader.ReadOptimizedInt16();

			// The empty statement accepts versions 1 up to the current one; zero, negative or
			// newer versions throw.
			if (iVersion < m_iBinarySerializeVersion && iVersion > 0)
				;
			else if (iVersion != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage()); 
			
			this.ReadBaseSerialization(reader);

			this.p1x		= reader.ReadSingle();
			this.p1y		= reader.ReadSingle();
			this.p2x		= reader.ReadSingle();
			this.p2y		= reader.ReadSingle();
			this.linewidth	= reader.ReadSingle();
			this.linecolor	= MyUtility.LoadColorSerialization(reader, iVersion, this.linecolor);
			this.linestyle	= reader.ReadInt16();
			if (iVersion >= 2)
			{
				this.length		= reader.ReadDouble();
				this.group		= reader.ReadInt32();
				this.polyGroup	= reader.ReadInt32();
				this.id			= reader.ReadGuid();
				this.KeepColorWhenSelected = reader.ReadBoolean();
			}
			else
				this.length		= this.CalculateLength();
			// A nested call leaves the reader open for its parent.
			if (!CalledFromParent)
				reader.Close();
		}
		/// <summary>
		/// Returns an exact copy of this object.
		/// </summary>
		/// <returns></returns>
		public override object Clone()
		{
			// The private copy constructor copies every field, including the cached length, but
			// gives the copy its own Guid.
			return new DrawLine(this);
		}
		/// <summary>
		/// Constructor to handle the clone
		/// </summary>
		/// <param name="orig"></param>
		private DrawLine(DrawLine orig) : base()
		{
			// Fields are copied directly, so a stale cached length stays stale in the copy.
			this.group = orig.group;
			this.id = Guid.NewGuid();
			this.KeepColorWhenSelected = orig.KeepColorWhenSelected;
			this.length = orig.length;
			this.linecolor = orig.linecolor;
			this.linestyle = orig.linestyle;
			this.linewidth = orig.linewidth;
			this.p1x = orig.p1x;
			this.p1y = orig.p1y;
			this.p2x = orig.p2x;
			this.p2y = orig.p2y;
			this.polyGroup = orig.polyGroup;
			// FillClone is called on the original with the new object.
			orig.FillClone(this);
		}
		/// <summary>
		/// return a match based on the end points only. does not check for color or property match.
		/// I know I can pass the closest match, but I want an exact match when comparing endpoints. Therefore I am returning
		/// an int instead of a double. 
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public int ComparePointsTo(object obj)
		{
			// Anything that is not a DrawLine gives -1; otherwise the fixed tolerance of 0.004 is
			// used.
			DrawLine rhs	= obj as DrawLine;
			if (rhs == null)
				return -1;

			return ComparePointsTo(rhs, 0.004f);
		}
		/// <summary>
		/// Returns 0 when each end of input lies within tolerance, strictly and on both axes, of
		/// either end of this line; otherwise it returns -1. Example: this (0,0)-(10,0) and input
		/// (10,0.003)-(0,0) give 0, because direction is ignored. Both ends of input may match the
		/// same end of this line, so a zero-length input at (0,0) also gives 0. A null input gives
		/// -1.
		/// </summary>
		public int ComparePointsTo(DrawLine input, float tolerance)
		{
			int iReturn = -1;
			if (input != null)
			{
				bool p1IsSame = false;
				//Check for Exact match on pt1, we don't care about line direction
				if ((Math.Abs(input.X1 - this.X1) < tolerance
					&& Math.Abs(input.Y1 - this.Y1) < tolerance) 
					||
					(Math.Abs(input.X1 - this.X2) < tolerance
					&& Math.Abs(input.Y1 - this.Y2) < tolerance))
					p1IsSame = true;

				bool p2Isame = false;
				if ((Math.Abs(input.X2 - this.X1) < tolerance
					&& Math.Abs(input.Y2 - this.Y1) < tolerance) 
					||
					(Math.Abs(input.X2 - this.X2) < tolerance
					&& Math.Abs(input.Y2 - this.Y2) < tolerance))
					p2Isame = true;

				if (p1IsSame && p2Isame)
					iReturn = 0;
			}
			return iReturn;
		}
		/// <summary>
		/// Returns only 0 or -1 and stops at the first difference. Floats and the cached length are
		/// compared exactly, colors by ARGB; the ID and KeepColorWhenSelected take no part.
		/// </summary>
		public int CompareTo(object obj)
		{
			int iResult = 0;
			if (obj is DrawLine)
			{
				DrawLine lhs		= (DrawLine)obj;
				if (lhs.Group != this.Group)
					iResult = -1;
				else if (lhs.PolyGroup != this.PolyGroup)
					iResult = -1;
				else if (lhs.Length != this.Length)
					iResult = -1;
				else if (lhs.LineColor.ToArgb() != this.LineColor.ToArgb())
					iResult = -1;
				else if (lhs.LineStyle != this.LineStyle)
					iResult = -1;
				else if (lhs.LineWidth != this.LineWidth)
					iResult = -1;
				else if (lhs.X1 != this.X1)
					iResult = -1;
				else if (lhs.X2 != this.X2)
					iResult = -1;
				else if (lhs.Y1 != this.Y1)
					iResult = -1;
				else if (lhs.Y2 != this.Y2)
					iResult = -1;
			}
			else
				iResult = -1;
			return iResult;
		}
		#region ISerialize IComparable overrides
		/// <summary>
		/// The first seven values must be present. Each later value sits in its own try so that
		/// older data falls back: the length is recomputed from the points already read, the groups
		/// become 0, and a new Guid is made. KeepColorWhenSelected is not stored in this form and
		/// keeps its initial false.
		/// </summary>
		private DrawLine( SerializationInfo info, StreamingContext c) : base(info, c) 
		{
			object o = info.GetValue("p1x", typeof(float));
			p1x = (float)o;
			o = info.GetValue("p1y", typeof(float));
			p1y = (float)o;
			o = info.GetValue("p2x", typeof(float));
			p2x = (float)o;
			o = info.GetValue("p2y", typeof(float));
			p2y = (float)o;
			o = info.GetValue("linewidth", typeof(float));
			linewidth = (float)o;
			o = info.GetValue("linecolor", typeof(Color));
			linecolor = (Color)o;
			o = info.GetValue("linestyle", typeof(short));
			linestyle = (short)o;
			#region New attributes
			try
			{
				o = info.GetValue("length", typeof(double));
				this.length = (double)o;
			}
			catch
			{
				this.length = this.CalculateLength();
			}
			try
			{
				o = info.GetValue("group", typeof(int));
				this.group = (int)o;
			}
			catch
			{
				this.group = 0;
			}
			try
			{
				o = info.GetValue("polyGroup", typeof(int));
				this.polyGroup = (int)o;
			}
			catch
			{
				this.polyGroup = 0;
			}
			try
			{
				o = info.GetValue("ID", typeof(string));
				this.id = new Guid((string)o);
			}
			catch
			{
				this.id = Guid.NewGuid();
			}
			#endregion
		}

		/// <summary>
		/// The ID is written as a string and parsed back with new Guid(string) in the constructor
		/// above.
		/// </summary>
		public void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			info.AddValue("p1x", p1x);
			info.AddValue("p1y", p1y);
			info.AddValue("p2x", p2x);
			info.AddValue("p2y", p2y);
			// New
			info.AddValue("length", length);
			// end New
			info.AddValue("linewidth", linewidth);
			info.AddValue("linecolor", linecolor);
			info.AddValue("linestyle", linestyle);
			// New
			info.AddValue("group", group);
			info.AddValue("polyGroup", polyGroup);
			info.AddValue("ID", id.ToString());
		}
		#endregion
		#endregion

		#region Property access
		public Guid ID
		{
			get { return id;}
			set { id = value;}
		}
		public int Group
		{
			get { return group;}
			set { group = value;}
		}
		public int PolyGroup
		{
			get { return polyGroup;}
			set { polyGroup = value;}
		}
		public double Length
		{
			get { return length;}
			set { length = value;}
		}
		/// <summary>
		/// Does not store the result in length. Example: (0,0) to (3,4) gives sqrt(9 + 16) = 5.
		/// </summary>
		public double CalculateLength()
		{
			return Math.Sqrt(Math.Pow((double)(p2x - p1x), 2.0) + Math.Pow((double)(p2y - p1y), 2.0)); 
		}
		/// <summary>
		/// The endpoint setters leave the cached length unchanged.
		/// </summary>
		public override float X1
		{
			get {return this.p1x;}
			set {this.p1x=value;}
		}

		public override float Y1
		{
			get {return this.p1y;}
			set {this.p1y=value;}
		}

		public override float X2
		{
			get {return this.p2x;}
			set {this.p2x=value;}
		}

		public override float Y2
		{
			get {return this.p2y;}
			set {this.p2y=value;}
		}

		public float LineWidth
		{
			get {return this.linewidth;}
			set {this.linewidth=value;}
		}

		public short LineStyle
		{
			get {return this.linestyle;}
			set {this.linestyle=value;}
		}
		
		public Color LineColor
		{
			get {return this.linecolor;}
			set {this.linecolor=value;}
		}
		#endregion

		#region Methods
		/// <summary>
		/// Only a line whose width and height are both zero is replaced by the empty rectangle at
		/// the origin; a purely horizontal or vertical line keeps its position with one zero side.
		/// </summary>
		public RectangleF GetThisPrimeBounds()
		{
			RectangleF rtBounds = GetThisPrimeRect();
			// Make sure width and height are not zero for adding to Container.
			if (rtBounds.Width == 0 && rtBounds.Height == 0)
				rtBounds = new RectangleF(0, 0, 0, 0);
			return rtBounds;
		}
		/// <summary>
		/// use the convex hall. This is how I want to determine if there was a hit on a prime.
		/// </summary>
		/// <returns></returns>
		public override RectangleF GetThisPrimeRect()
		{
			// Larger Y is treated as top, so the rectangle's Y is the smaller Y. Example:
			// (5,1)-(2,4) gives (2, 1, 3, 3).
			float right = (p1x > p2x ? p1x : p2x);
			float left	= (p1x < p2x ? p1x : p2x);
			float top	= (p1y > p2y ? p1y : p2y);
			float bottom= (p1y < p2y ? p1y : p2y);
			return new RectangleF(left, bottom, right-left, top-bottom);
		}
		/// <summary>
		/// Writes DXF group codes: 0 entity type, 100 subclass markers, 8 layer, 62 color number,
		/// 10/20 start point and 11/21 end point.
		/// </summary>
		public override void DrawThisPrimeDXF(ref StringBuilder sb, string LayerName)
		{
			string s = "  0\nLINE\n100\nAcDbEntity\n  8\n" + LayerName + "\n";
			// The Glass test runs first, so any layer name containing Glass gets color 1 even if
			// it also names the grille; only the exact name Internal Grille gets 2, and every
			// other layer converts the line color with Color2ACI.
			if (LayerName.IndexOf("Glass") > -1)
			{
				s = s + " 62\n" + 1.ToString() + "\n";
			}
			else if (LayerName == "Internal Grille")
			{
				s = s + " 62\n" + 2.ToString() + "\n";
			}
			else
			{
				s = s + " 62\n" + MyUtility.Color2ACI(this.linecolor).ToString() + "\n";
			}
			s += "100\nAcDbLine\n";
			sb.Append(s);
			// Coordinates use the invariant culture, like the XML output.
			sb.Append(" 10\n" + this.p1x.ToString(CultureInfo.InvariantCulture) + 
				"\n 20\n" + this.p1y.ToString(CultureInfo.InvariantCulture) + 
				"\n 11\n" + this.p2x.ToString(CultureInfo.InvariantCulture) +
				"\n 21\n" + this.p2y.ToString(CultureInfo.InvariantCulture) + "\n");
		}
		public override bool DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, bool fHot)
		{
			if (oRP.UseSmoothing)
				graph.SmoothingMode = SmoothingMode.HighQuality;
			PrimeHelper oPrimeHelper = new PrimeHelper();	// need to compute the YPos
			float _p1x = this.p1x * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
			// Each Y is scaled, converted with the canvas height and then moved up by the top
			// margin; X is scaled and shifted right by the side margin.
			float _p1y = oPrimeHelper.ReturnCorrectYPos(this.p1y * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - oRP.MarginPixelsTop;
			float _p2x = this.p2x * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
			float _p2y = oPrimeHelper.ReturnCorrectYPos(this.p2y * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - oRP.MarginPixelsTop;
			// Line width must be at least 1 or it is not visible at all
			float widMultipler = linewidth == 0.0f ? 1.0f : linewidth * oRP.PixelsPerUnitOfMeasurment;
			// Need to bring origin in since we aren't done until after this prime is drawn in this case using offset by
			// oRP.Origin.
			float oX = oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment;
			float oY = oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment;
			// When hot, KeepColorWhenSelected picks HotOption.SelectedButDisplaysAsUnselected instead of IsSelected; when not
			// hot, IsNotSelected is used.
			Pen pen	= new Pen(GetDrawingColor(fHot ? this.KeepColorWhenSelected ? ADrawItems.HotOption.SelectedButDisplaysAsUnselected : ADrawItems.HotOption.IsSelected : ADrawItems.HotOption.IsNotSelected, this.linecolor , oRP), widMultipler);
			// Pen width: linewidth 0.5 at 20 pixels per unit gives 10 pixels, while linewidth 0
			// gives 1 pixel at any scale. The dash pattern comes from the stored style code.
			pen.DashStyle = oPrimeHelper.ReturnDashStyle(this.linestyle);
			// Sometimes _p1x and _p2x are huge and cause GDI+ to throw an exception. We can ignore the draw.
			try
			{
				// The origin offset is subtracted from X and added to Y, matching the
				// connection-point drawing.
				graph.DrawLine( pen, _p1x - oX, _p1y + oY, _p2x - oX, _p2y + oY);
			}
			catch
			{ }
			// Returns true even when the draw call threw.
			return true;
		}

		#region Serialization
		/// <summary>
		/// Provide for a serialization
		/// </summary>
		/// <param name="myXmlTextWriter"></param>
		public override void GetSerialization(XmlWriter myXmlTextWriter)
		{
			// Float fields use G9 and the length uses G17, all in the invariant culture, so the
			// values read back exactly.
			IFormatProvider iFormat		= CultureInfo.InvariantCulture;
			myXmlTextWriter.WriteStartElement("DrawLine");
			myXmlTextWriter.WriteAttributeString("version", "1");
			base.GetSerialization(myXmlTextWriter);
			myXmlTextWriter.WriteStartElement("p1x", null);
			myXmlTextWriter.WriteAttributeString("value", this.p1x.ToString("G9", iFormat));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("p1y", null);
			myXmlTextWriter.WriteAttributeString("value", this.p1y.ToString("G9", iFormat));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("p2x", null);
			myXmlTextWriter.WriteAttributeString("value", this.p2x.ToString("G9", iFormat));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("p2y", null);
			myXmlTextWriter.WriteAttributeString("value", this.p2y.ToString("G9", iFormat));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("linewidth", null);
			myXmlTextWriter.WriteAttributeString("value", this.linewidth.ToString("G9", iFormat));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("linecolor", null);
			myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(this.linecolor));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("linestyle", null);
			myXmlTextWriter.WriteAttributeString("value", this.linestyle.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("length", null);
			myXmlTextWriter.WriteAttributeString("value", length.ToString("G17", iFormat));	// G17 = highest precision
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("group", null);
			myXmlTextWriter.WriteAttributeString("value", group.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("polyGroup", null);
			myXmlTextWriter.WriteAttributeString("value", polyGroup.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("ID", null);
			myXmlTextWriter.WriteAttributeString("value", id.ToString());
			myXmlTextWriter.WriteEndElement();

			// The element is written only when the flag is true; the loader treats a missing
			// element as false, so both cases survive a round trip.
			if (KeepColorWhenSelected)
			{
				myXmlTextWriter.WriteStartElement("KeepColorWhenSelected", null);
				myXmlTextWriter.WriteAttributeString("value", KeepColorWhenSelected.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();
		}
			
		/// <summary>
		/// Provide for deserialization
		/// </summary>
		/// <param name="node"></param>
		public override void LoadSerialization(XmlNode node)
		{
			// Base data first, then an optional CultureInfo attribute for number parsing. The
			// fields through linestyle are read unconditionally, and the later ones fall back to
			// the same defaults as the ISerializable constructor.
			base.LoadSerialization(node);
			XmlNode oNode;

			IFormatProvider iFormat		= CultureInfo.InvariantCulture;
			if (node.Attributes != null)
			{
				XmlNode culture			= node.Attributes.GetNamedItem("CultureInfo");
				if (culture != null)
				{
					iFormat				= new CultureInfo(culture.Value, true);
				}
			}

			oNode						= node.SelectSingleNode("p1x");
			this.p1x					= Single.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			oNode						= node.SelectSingleNode("p1y");
			this.p1y					= Single.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			oNode						= node.SelectSingleNode("p2x");
			this.p2x					= Single.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			oNode						= node.SelectSingleNode("p2y");
			this.p2y					= Single.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			oNode						= node.SelectSingleNode("linewidth");
			this.linewidth				= Single.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			this.linecolor = MyUtility.LoadColorSerialization(node, this.linecolor, "linecolorname", "linecolor");
			oNode						= node.SelectSingleNode("linestyle");
			// The stored style is taken as is; the constructor's replacement of 0 by 5 does not
			// apply here.
			this.linestyle				= Int16.Parse(MyUtility.GetAttrValue(oNode, 0));

			#region New attributes
			oNode						= node.SelectSingleNode("length");
			if (oNode != null)
			{
				this.length				= Double.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			}
			else
			{
				// Same formula as CalculateLength, applied to the points just parsed.
				this.length				= Math.Sqrt(Math.Pow((double)(p2x - p1x), 2.0) + Math.Pow((double)(p2y - p1y), 2.0)); 
			}

			oNode						= node.SelectSingleNode("group");
			if (oNode != null)
			{
				this.group				= Int32.Parse(MyUtility.GetAttrValue(oNode, 0));
			}
			else
			{
				this.group				= 0;
			}

			oNode						= node.SelectSingleNode("polyGroup");
			if (oNode != null)
			{
				this.polyGroup			= Int32.Parse(MyUtility.GetAttrValue(oNode, 0));
			}
			else
			{
				this.polyGroup			= 0;
			}

			oNode						= node.SelectSingleNode("ID");
			if (oNode != null)
			{
				// Parses the Guid text written by GetSerialization.
				this.id					= new Guid(MyUtility.GetAttrValue(oNode, 0));
			}
			else
			{
				this.id					= Guid.NewGuid();
			}
			#endregion

			oNode						= node.SelectSingleNode("KeepColorWhenSelected");
			if (oNode != null)
				KeepColorWhenSelected	= bool.Parse(MyUtility.GetAttrValue(oNode, 0));
			else
				KeepColorWhenSelected	= false;
		}
		#endregion
		#endregion
	}
}
