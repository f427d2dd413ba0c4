/*
 * Models a connection-point marker centred at (p1x, p1y) and stores it in three forms: a versioned
 * binary stream, .NET ISerializable data and XML elements. The constructors derive the bounding
 * square's corner (p2x, p2y) and its width and height from the centre and radius. After
 * construction these fields are independent, and no setter recomputes the others. Drawing scales
 * the stored values to pixels, converts Y through PrimeHelper and shifts by margins and origin. An
 * end point is drawn as a half-width filled rectangle; any other point is drawn as a filled circle
 * with its text written on it. The binary writer and reader must list the fields in the same
 * order.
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
	/// Summary description for DrawConnectionPoint.
	/// </summary>
	[Serializable()]
	public class DrawConnectionPoint : ADrawItems, ISerializable, IComparable
	{
		/// <summary>
		/// Written first in the binary stream; the reader accepts any version from 1 up to this
		/// value and throws for anything else.
		/// </summary>
		private const	short			m_iBinarySerializeVersion = 2;

		#region Protected members

		/// <summary>
		/// Centre of the point; X1 and Y1 expose it.
		/// </summary>
		private float			p1x;
		private float			p1y;
		private float			radius;
		/// <summary>
		/// Corner of the bounding square, set by the constructors to the centre minus the radius;
		/// X2 and Y2 expose it, and drawing and GetThisPrimeRect start from it rather than from the
		/// centre.
		/// </summary>
		private float			p2x;
		private float			p2y;
		/// <summary>
		/// Both set to twice the radius by the constructors, so the square is 2r on each side.
		/// </summary>
		private float			width;
		private float			height;
		private float			linewidth;

		/// <summary>
		/// True selects the half-filled rectangle when drawing; false selects the filled circle
		/// with the text from s.
		/// </summary>
		private bool			fEndPoint;

		/// <summary>
		/// Text drawn centred on the circle when fEndPoint is false.
		/// </summary>
		private string			s;

		private Color			linecolor;
		/// <summary>
		/// Handed to GetDrawingBrush when drawing; of the three stored forms, only GetObjectData
		/// and the ISerializable constructor store it.
		/// </summary>
		private Brush			brushcolor;
		#endregion

		#region Constructor

		/// <summary>
		/// Chains to the four-argument constructor, so a default instance is a zero-size point at
		/// the origin with fEndPoint false.
		/// </summary>
		public DrawConnectionPoint() : this(0, 0, 0, "")
		{;}
		/// <summary>
		/// the constructor for a standard connection point
		/// </summary>
		/// <param name="p1x"></param>
		/// <param name="p1y"></param>
		/// <param name="radius"></param>
		public DrawConnectionPoint(float p1x, float p1y, float radius)
		{
			// Example: centre (10, 5) with radius 2 gives corner (8, 3) and width and height 4.
			// This overload sets fEndPoint to true, while linewidth and linecolor keep their
			// default values.
			this.p1x = p1x;
			this.p1y = p1y;
			this.radius = radius;
			this.p2x = p1x - radius;
			this.p2y = p1y - radius;
			this.width = radius*2;
			this.height = radius*2;
			this.brushcolor = Brushes.Blue;
			this.s = "";
			this.fEndPoint = true;
		}
		/// <summary>
		/// the constructor for a standard connection point
		/// </summary>
		/// <param name="p1x"></param>
		/// <param name="p1y"></param>
		/// <param name="radius"></param>
		/// <param name="s"></param>
		public DrawConnectionPoint(float p1x, float p1y, float radius, string s)
		{
			// Same geometry as the three-argument constructor, but it stores the text and sets
			// fEndPoint to false.
			this.p1x = p1x;
			this.p1y = p1y;
			this.radius = radius;
			this.p2x = p1x - radius;
			this.p2y = p1y - radius;
			this.width = radius*2;
			this.height = radius*2;
			this.brushcolor = Brushes.Blue;
			this.s = s;
			this.fEndPoint = false;
		}
		#endregion

		#region Properties Overridden

		public override PrimeTypes PrimeType { get { return PrimeTypes.DrawConnectionPoint; } }

		#region Serialization support
		/// <summary>
		/// binary serialization
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="CalledFromParent"></param>
		/// <returns></returns>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The order is version, base-class data, then the fields; LoadBinarySerialization
			// reads in exactly this order, so both methods must change together.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			GetBaseSerialization(writer);
			writer.Write(p1x);
			writer.Write(p1y);
			writer.Write(p2x);
			writer.Write(p2y);
			writer.Write(radius);
			writer.Write(width);
			writer.Write(height);
			writer.Write(linewidth);
			writer.Write(fEndPoint);
			writer.Write(MyUtility.ConvertColorToString(linecolor));
			writer.Write(s);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}
		/// <summary>
		/// Binary serialization Load
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="CalledFromParent"></param>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// The empty statement accepts versions 1 up to the current one; zero, negative or
			// newer versions throw.
			short iVersion	= reader.ReadOptimizedInt16();
			if (iVersion < m_iBinarySerializeVersion && iVersion > 0)
				;
			else if (iVersion != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage()); 
			
			this.ReadBaseSerialization(reader);
			this.p1x		= reader.ReadSingle();
			this.p1y		= reader.ReadSingle();
			this.p2x		= reader.ReadSingle();
			this.p2y		= reader.ReadSingle();
			this.radius		= reader.ReadSingle(); 
			this.width		= reader.ReadSingle();
			this.height		= reader.ReadSingle();
			this.linewidth	= reader.ReadSingle();
			this.fEndPoint	= reader.ReadBoolean();
			// iVersion is passed on here, and the current color is also passed in.
			this.linecolor	= MyUtility.LoadColorSerialization(reader, iVersion, this.linecolor);
			this.s			= reader.ReadString();

			// Only a top-level call closes the reader; a nested call leaves it open so the parent
			// can keep reading after this object.
			if (!CalledFromParent)
				reader.Close();
		}
		public override object Clone()
		{
			// The four-argument constructor recomputes the corner and size from the centre and
			// radius instead of copying them, and it sets EndPoint to false, which the next lines
			// overwrite. The brush reference is shared with the original.
			DrawConnectionPoint dEntity = new DrawConnectionPoint(X1, Y1, Radius, Description);
			dEntity.BrushColor = BrushColor;
			dEntity.EndPoint = EndPoint;
			dEntity.linecolor = linecolor;

			FillClone(dEntity);
			return dEntity;
		}

		/// <summary>
		/// compare two graphic objects for equality
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public int CompareTo(object obj)
		{
			// Returns only 0 or -1, never a positive value, so this tests equality rather than
			// defining an order. It compares colors by ARGB value and floats exactly; the text and
			// the brush take no part.
			int iResult = 0;
			if (obj is DrawConnectionPoint)
			{
				DrawConnectionPoint lhs		= (DrawConnectionPoint)obj;
				if (lhs.EndPoint != this.EndPoint)
					iResult = -1;
				else if (lhs.Height != this.Height)
					iResult = -1;
				else if (lhs.LineColor.ToArgb() != this.LineColor.ToArgb())
					iResult = -1;
				else if (lhs.LineWidth != this.LineWidth)
					iResult = -1;
				else if (lhs.Radius != this.Radius)
					iResult = -1;
				else if (lhs.Width != this.Width)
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
		
		#region ISerialize, ICompare override
		/// <summary>
		/// Reads the names written by GetObjectData. The brush is rebuilt as a new SolidBrush from
		/// the stored color.
		/// </summary>
		private DrawConnectionPoint( SerializationInfo info, StreamingContext c) : base(info, c) 
		{
			object o = info.GetValue("p1x", typeof(float));
			p1x = (float)o;
			o = info.GetValue("p1y", typeof(float));
			p1y = (float)o;
			o = info.GetValue("radius", typeof(float));
			radius = (float)o;
			o = info.GetValue("p2x", typeof(float));
			p2x = (float)o;
			o = info.GetValue("p2y", typeof(float));
			p2y = (float)o;
			o = info.GetValue("width", typeof(float));
			width = (float)o;
			o = info.GetValue("height", typeof(float));
			height = (float)o;
			o = info.GetValue("linewidth", typeof(float));
			linewidth = (float)o;
			o = info.GetValue("fEndPoint", typeof(bool));
			fEndPoint = (bool)o;
			o = info.GetValue("s", typeof(string));
			s = (string)o;
			o = info.GetValue("linecolor", typeof(Color));
			linecolor = (Color)o;
			o = info.GetValue("brushcolor", typeof(Color));
			brushcolor = new SolidBrush((Color)o);
		}

		public void GetObjectData( SerializationInfo info, StreamingContext context )
		{
			info.AddValue("p1x", p1x);
			info.AddValue("p1y", p1y);
			info.AddValue("radius", radius);
			info.AddValue("p2x", p2x);
			info.AddValue("p2y", p2y);
			info.AddValue("width", width);
			info.AddValue("height", height);
			info.AddValue("linewidth", linewidth);
			info.AddValue("fEndPoint", fEndPoint);
			info.AddValue("s", s);
			info.AddValue("linecolor", linecolor);
			// The brush is stored as its color; a brush that is not a solid brush is stored as the
			// default blue.
			SolidBrush solid = brushcolor as SolidBrush;
			info.AddValue("brushcolor", solid != null ? solid.Color : Color.Blue);
		}

		#endregion

		#endregion
		#endregion

		#region Property access
		/// <summary>
		/// None of the position or size setters update the related fields; moving X1 leaves X2 and
		/// the drawn square where they were.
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

		/// <summary>
		/// Changing the radius leaves width, height and the corner unchanged, and those are what
		/// drawing and GetThisPrimeRect use.
		/// </summary>
		public float Radius
		{
			get {return this.radius;}
			set {this.radius=value;}
		}

		public float Width
		{
			get {return this.width;}
			set {this.width=value;}
		}

		public float Height
		{
			get {return this.height;}
			set {this.height=value;}
		}

		public float LineWidth
		{
			get {return this.linewidth;}
			set {this.linewidth=value;}
		}

		public bool EndPoint
		{
			get {return this.fEndPoint;}
			set {this.fEndPoint=value;}
		}
		
		public string Description
		{
			get {return this.s;}
			set {this.s=value;}
		}

		public Color LineColor
		{
			get {return this.linecolor;}
			set {this.linecolor=value;}
		}

		public Brush BrushColor
		{
			get {return this.brushcolor;}
			set {this.brushcolor=value;}
		}
		#endregion

		#region Methods
		/// <summary>
		/// The rectangle is in stored units and starts at the corner, not at the centre.
		/// </summary>
		public override RectangleF GetThisPrimeRect()
		{
			return new RectangleF(this.p2x, this.p2y, this.width, this.height);
		}
		/// <summary>
		/// Connection points add nothing to DXF output.
		/// </summary>
		public override void DrawThisPrimeDXF(ref StringBuilder sb, string LayerName)
		{
		}
		/// <summary>
		/// for rendering the connection points
		/// </summary>
		/// <param name="graph"></param>
		/// <param name="oRP"></param>
		/// <param name="fHot"></param>
		public override bool DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, bool fHot)
		{
			// The smoothing mode stays set on the Graphics after the call; the circle branch sets
			// it regardless of this flag.
			if (oRP.UseSmoothing)
				graph.SmoothingMode = SmoothingMode.HighQuality;
			float _p1x;
			float _p1y;
			float _width	= this.width * oRP.PixelsPerUnitOfMeasurment;
			float _height	= this.height * oRP.PixelsPerUnitOfMeasurment;

			// The origin is scaled to pixels, then subtracted from X and added to Y when the
			// rectangle is built.
			float oX		= oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment;
			float oY		= oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment;

			_p1x			= this.p2x * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
			// The scaled corner Y is converted using the canvas height, then the pixel height and
			// the top margin are subtracted, so the rectangle extends a full height above the
			// converted point.
			_p1y			= new PrimeHelper().ReturnCorrectYPos(this.p2y * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - _height - oRP.MarginPixelsTop;
			Brush drawBrush	= GetDrawingBrush(fHot, this.brushcolor, oRP);
			// The casts truncate each pixel value toward zero.
			Rectangle r		= new Rectangle((int)(_p1x - oX), (int)(_p1y + oY), (int)_width, (int)_height);
			if (fEndPoint)
			{
				// Fill on 1/2 of the area
				int leftover	= r.Width - r.Width / 2;
				// This approx centers the half fill.
				leftover		= leftover / 2;
				// Example: a width of 7 gives 7/2 = 3 and a leftover of 4, halved to 2, so the
				// 3-pixel fill starts 2 pixels in and leaves 2 on each side.
				r.X				= r.X + leftover;
				r.Width			= r.Width / 2;
				graph.FillRectangle(drawBrush, r);
			}
			else
			{
				// The circle fills the whole square.
				graph.SmoothingMode = SmoothingMode.HighQuality;
				graph.FillEllipse(drawBrush, r);

				// write the string on the point
				float FontSize = _height/4.0f*3.0f*72.0f/graph.DpiY;

				// GDI+ throws an exception if the font size is below one
				if (FontSize > 1.0f)
				{
					// The size is truncated to whole points. Example: a 40-pixel circle at 96 DPI
					// gives 40/4*3*72/96 = 22.5, so a 22-point font.
					Font font		= new Font("Arial", (float)(Int32)(FontSize));
					SizeF sz		= graph.MeasureString(this.s, font);
					// The measured string size centres the white text on the square.
					graph.DrawString(s, font, new SolidBrush(Color.White), r.X + r.Width/2 - sz.Width/2, r.Y + r.Height/2 - sz.Height/2);
				}
			}
			// Every path returns true.
			return true;
		}
		#region Serialization
		/// <summary>
		/// Provide for a serialization
		/// </summary>
		/// <param name="myXmlTextWriter"></param>
		public override void GetSerialization(XmlWriter myXmlTextWriter)
		{
			// G9 with the invariant culture writes enough digits to read a float back unchanged.
			IFormatProvider iFormat		= CultureInfo.InvariantCulture;
			myXmlTextWriter.WriteStartElement("DrawConnectionPoint");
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
			myXmlTextWriter.WriteStartElement("radius", null);
			myXmlTextWriter.WriteAttributeString("value", this.radius.ToString("G9", iFormat));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("width", null);
			myXmlTextWriter.WriteAttributeString("value", this.width.ToString("G9", iFormat));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("height", null);
			myXmlTextWriter.WriteAttributeString("value", this.height.ToString("G9", iFormat));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("linewidth", null);
			myXmlTextWriter.WriteAttributeString("value", this.linewidth.ToString("G9", iFormat));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("endpoint", null);
			// Boolean ToString writes True or False, which Boolean.Parse in LoadSerialization
			// accepts.
			myXmlTextWriter.WriteAttributeString("value", this.fEndPoint.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("linecolor", null);
			myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(this.linecolor));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("s", null);
			myXmlTextWriter.WriteAttributeString("value", this.s.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteEndElement();
		}
			
		/// <summary>
		/// Provide for deserialization
		/// </summary>
		/// <param name="node"></param>
		public override void LoadSerialization(XmlNode node)
		{
			// Base data is loaded first. A CultureInfo attribute on the node replaces the
			// invariant culture for number parsing, so files written with another culture's
			// separators can be read.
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
			oNode						= node.SelectSingleNode("radius");
			this.radius					= Single.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			oNode						= node.SelectSingleNode("width");
			this.width					= Single.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			oNode						= node.SelectSingleNode("height");
			this.height					= Single.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			oNode						= node.SelectSingleNode("linewidth");
			this.linewidth				= Single.Parse(MyUtility.GetAttrValue(oNode, 0), iFormat);
			oNode						= node.SelectSingleNode("endpoint");
			// Parsed without a culture, unlike the float fields.
			this.fEndPoint				= Boolean.Parse(MyUtility.GetAttrValue(oNode, 0));
			// The color is looked up under both the linecolorname and linecolor names, with the
			// current color passed in.
			this.linecolor = MyUtility.LoadColorSerialization(node, this.linecolor, "linecolorname", "linecolor");
			oNode						= node.SelectSingleNode("s");
			this.s						= MyUtility.GetAttrValue(oNode, 0);
		}
		#endregion
		#endregion
	}
}
