/*
 * Defines a dimension annotation between two points: a label, font settings and optional hash
 * marks and extension segments. It draws this annotation with GDI+ and also exports it as DXF
 * group-code text. That text is a BLOCK_RECORD entry, a BLOCK of lines and points, and a DIMENSION
 * entity, all tied together by the block handle string. All state lives in the protected fields,
 * which are kept in step across three persistence routes (the custom binary writer/reader, .NET
 * ISerializable, and XML) and Clone. In the binary route, LoadBinarySerialization must read the
 * fields in exactly the order GetBinarySerialization writes them.
 */
using System;
using System.Data;
using System.Runtime.Serialization;
using System.Drawing;
using System.Xml;


namespace DorroTo.RenderControl.Primes
{
	/// <summary>
	/// Dimension prime holding two endpoints in model units, the label text and font settings; any
	/// new field has to be added to the binary pair, the ISerializable pair, the XML pair and Clone
	/// together.
	/// </summary>
	[Serializable()]
    public class DrawDimensionLine : ADrawItems, ISerializable, IComparable
	{
		/// <summary>
		/// Written first in the binary stream; the loader accepts versions 1 and 2, reads the same
		/// field sequence for both, and only passes the version on to the color loader.
		/// </summary>
		protected const short m_iBinarySerializeVersion = 2;
		/// <summary>
		/// First endpoint in model units; drawing multiplies it by PixelsPerUnitOfMeasurment to get
		/// pixels.
		/// </summary>
		protected float m_x1, m_y1; 
		protected float m_x2, m_y2; 
		/// <summary>
		/// Line width in model units; a value of 0 makes DrawThisPrimeGraphics use a 1 pixel pen
		/// instead of scaling.
		/// </summary>
		protected float m_fLineWidth;
		/// <summary>
		/// Upper bound for the zoom-scaled font size computed when drawing.
		/// </summary>
		protected float m_fSize;
		/// <summary>
		/// Lower bound for the scaled font size; it defaults to 6 in constructors and loaders, and
		/// only the SizeMin setter clamps it to at least 1.
		/// </summary>
		protected float m_fSizeMin;
		/// <summary>
		/// Label text; DrawThisPrimeDXF writes it under group code 42 when it parses as a float and
		/// under code 1 otherwise.
		/// </summary>
		protected string m_sDimensionText;
		protected string m_sFace;
		/// <summary>
		/// Name written into the DXF block record, the block and the dimension's code 2, which is
		/// what links the three DXF pieces; empty unless set.
		/// </summary>
		protected string m_sBlockHandle;
		/// <summary>
		/// Controls only the hash marks and line segments in GDI drawing; the label is drawn either
		/// way.
		/// </summary>
		protected bool m_bShowLines;

		/// <summary>
		/// Half length of each hash mark in model units; at 10 pixels per unit each mark spans 5 px
		/// either side, 10 px in total.
		/// </summary>
		protected const float HASH_WIDTH = 0.5f;
		/// <summary>
		/// Gap in pixels, not scaled by zoom, between each side of the label and the start of the
		/// line segments.
		/// </summary>
		protected const float DIMENSION_LINE_TEXT_TO_LINE_SPACING=8.0f;

		protected Color m_cFontColor;
		protected FontStyle m_eStyle;
		protected DimensionOrientation m_eOrientation;

		/// <summary>
		/// Model-unit shift applied to the label only when the span is narrower than the text;
		/// GetThisPrimeRect also widens the bounds by it.
		/// </summary>
		protected float m_fTextOffset = 0f;
		/// <summary>
		/// Replaces the hash half length on one side of the first end mark; the sign picks the side
		/// and 0 keeps the symmetric mark. m_g2 does the same for the second end.
		/// </summary>
		protected float m_g1 = 0f;
		protected float m_g2 = 0f;

		#region Constructor


		/// <summary>
		/// Default instance: zero geometry and font size, empty text, black, Horizontal, and lines
		/// hidden.
		/// </summary>
		public DrawDimensionLine():this(0,0, 0,0, 0, "", 0, Color.Black,	"", 0, DimensionOrientation.Horizontal, false){}

					
		/// <summary>
		/// Same as the full constructor with ShowLines forced to true.
		/// </summary>
		public DrawDimensionLine(float X1, float Y1, 
			float X2, float Y2, 
			float LineWidth,
			string DimensionText, float FontSize, Color PrimeColor,
			string FontFace, int FontStyle, DimensionOrientation Orientation):this(X1, Y1, X2, Y2, LineWidth, DimensionText, FontSize, PrimeColor, FontFace, FontStyle, Orientation, true){}


		/// <summary>
		/// FontStyle arrives as an int and is cast to the enum; SizeMin is set to 6 and the block
		/// handle to empty, while TextOffset, G1 and G2 stay 0 from their initializers.
		/// </summary>
		public DrawDimensionLine(float X1, float Y1, 
			float X2, float Y2, 
			float LineWidth,
			string DimensionText, float FontSize, Color PrimeColor,
			string FontFace, int FontStyle, DimensionOrientation Orientation, bool ShowLines)
		{
			m_x1 = X1; 
			m_y1 = Y1; 
			m_x2 = X2; 
			m_y2 = Y2; 
			this.m_fLineWidth = LineWidth;
			this.m_sDimensionText = DimensionText;
			this.m_fSize = FontSize;
			m_fSizeMin = 6;
			this.m_cFontColor = PrimeColor;
			this.m_sFace = FontFace;
			this.m_sBlockHandle = "";
			this.m_eStyle = (FontStyle) FontStyle;
			this.m_eOrientation = Orientation;
			this.m_bShowLines = ShowLines;
		}

		/// <summary>
		/// Assigns SizeMin directly after chaining, so values below 1 are kept here, unlike through
		/// the SizeMin setter.
		/// </summary>
		public DrawDimensionLine(float X1, float Y1, 
			float X2, float Y2, 
			float LineWidth,
			string DimensionText, float FontSize,  
			float SizeMin,
			Color PrimeColor,
			string FontFace, int FontStyle, DimensionOrientation Orientation, bool ShowLines):this(X1, Y1, X2, Y2, LineWidth, DimensionText, FontSize, PrimeColor, FontFace, FontStyle, Orientation, ShowLines)
		{
			m_fSizeMin = SizeMin;
		}

		#endregion

		#region Prime Inherited Methods

		/// <summary>
		/// Returns the PrimeType of this object.
		/// </summary>
		public override PrimeTypes PrimeType
		{
			get
			{
				return PrimeTypes.DrawDimensionLine;
			}
		}

	    /// <summary>
	    /// Writes the version, then the base state, then the fields; the color goes as a string and
	    /// the enums as Int32 values.
	    /// </summary>
	    protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			GetBaseSerialization(writer);

			writer.Write(m_x1);
			writer.Write(m_y1);
			writer.Write(m_x2);
			writer.Write(m_y2);
			writer.Write(this.m_fLineWidth);
			writer.Write(this.m_fSize);
			writer.Write(this.m_fSizeMin);
			writer.Write(this.m_bShowLines);
			writer.Write(this.m_sDimensionText);
			writer.Write(this.m_sFace);
			writer.Write(this.m_sBlockHandle);
			writer.Write(MyUtility.ConvertColorToString(this.m_cFontColor));
			writer.Write(Convert.ToInt32(this.m_eStyle));
			writer.Write(Convert.ToInt32(this.m_eOrientation));
			writer.Write(m_fTextOffset);
			writer.Write(m_g1);
			writer.Write(m_g2);

			return SerializationWriter.ReturnData(writer, CalledFromParent);

		}

	    /// <summary>
	    /// Reads back in the exact order GetBinarySerialization writes; any reordering on one side
	    /// shifts every later value.
	    /// </summary>
	    protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short iVersion = reader.ReadOptimizedInt16();

			// Versions 1 and 2 pass; 0, negatives and anything above 2 throw a version-mismatch
			// exception before any field is read.
			if (iVersion != 2)
			{
				if (iVersion > 2 || iVersion <= 0)
				{
					throw new Exception(SerializationReader.GetVersionMismatchMessage());
				}

			}

			//read the base serialization
			ReadBaseSerialization(reader);

			// The base state is read first to match the writer, which emits it before the
			// coordinates.
			m_x1 = reader.ReadSingle();
			m_y1 = reader.ReadSingle();
			m_x2 = reader.ReadSingle();
			m_y2 = reader.ReadSingle();
			this.m_fLineWidth = reader.ReadSingle();
			this.m_fSize = reader.ReadSingle();
			this.m_fSizeMin = reader.ReadSingle();
			this.m_bShowLines = reader.ReadBoolean();
			this.m_sDimensionText = reader.ReadString();
			this.m_sFace = reader.ReadString();
			this.m_sBlockHandle = reader.ReadString();
			// The color loader receives the stream version so it can handle how that version
			// stored colors.
			this.m_cFontColor = MyUtility.LoadColorSerialization(reader, iVersion, m_cFontColor);
			this.m_eStyle = (FontStyle) reader.ReadInt32();
			this.m_eOrientation = (DimensionOrientation) reader.ReadInt32();
			m_fTextOffset = reader.ReadSingle();
			m_g1 = reader.ReadSingle();
			m_g2 = reader.ReadSingle();

			// Only a top-level load closes the reader; when a parent drives the read it continues
			// reading from the same stream afterwards.
			if (!CalledFromParent) {reader.Close();}
		}

        /// <summary>
        /// Goes through the SizeMin-taking constructor so SizeMin is copied without the setter's
        /// clamp; TextOffset, G1 and G2 have no constructor parameter and are copied afterwards,
        /// and FillClone adds the base state.
        /// </summary>
        public override object Clone()
		{
			DrawDimensionLine item = new DrawDimensionLine(this.X1, this.Y1, 
				this.X2, this.Y2,
				LineWidth,
				DimensionText, Size, SizeMin, FontColor,
				Face, (int)Style, Orientation, ShowLines);

			item.TextOffset = TextOffset;
			item.G1 = G1;
			item.G2 = G2;
			FillClone(item);
			return item;
		}

		/// <summary>
		/// Imposes no ordering: every DrawDimensionLine compares equal (0), and anything else,
		/// including null, gives -1.
		/// </summary>
		public int CompareTo(object obj)
		{
			int nRet = 0;
			if (!(obj is DrawDimensionLine)) nRet = -1;
			return nRet;
		}

		#endregion

		#region ISerializable members

		/// <summary>
		/// Required keys are read directly and throw if absent. m_sBlockHandle and m_fSizeMin fall
		/// back to "" and 6 when missing.
		/// </summary>
		DrawDimensionLine(SerializationInfo info, StreamingContext c):base(info, c)
		{
			object readObj;
			readObj = info.GetValue("m_x1", typeof(float));
			m_x1 = (float) readObj;
			readObj = info.GetValue("m_y1", typeof(float));
			m_y1 = (float) readObj;
			readObj = info.GetValue("m_x2", typeof(float));
			m_x2 = (float) readObj;
			readObj = info.GetValue("m_y2", typeof(float));
			m_y2 = (float) readObj;
			readObj = info.GetValue("m_fLineWidth", typeof(float));
			this.m_fLineWidth = (float) readObj;
			readObj = info.GetValue("m_fSize", typeof(float));
			this.m_fSize = (float) readObj;
			// Each optional key has its own try so a missing block handle does not prevent reading
			// SizeMin.
			try
			{
			readObj = info.GetValue("m_sBlockHandle", typeof(string));
			this.m_sBlockHandle = (string) readObj;
			}
			catch
			{
				m_sBlockHandle = "";
			}
			try
			{
			readObj = info.GetValue("m_fSizeMin", typeof(float));
			this.m_fSizeMin = (float) readObj;
			}
			catch
			{
				m_fSizeMin = 6;
			}
			readObj = info.GetValue("m_sDimensionText", typeof(string));
			this.m_sDimensionText = (string) readObj;
			readObj = info.GetValue("m_sFace", typeof(string));
			this.m_sFace = (string) readObj;
			readObj = info.GetValue("m_bShowLines", typeof(bool));
			this.m_bShowLines = (bool) readObj;
			readObj = info.GetValue("m_cFontColor", typeof(Color));
			this.m_cFontColor = (Color) readObj;
			readObj = info.GetValue("m_eStyle", typeof(FontStyle));
			this.m_eStyle = (FontStyle) readObj;
			readObj = info.GetValue("m_eOrientation", typeof(DimensionOrientation));
			this.m_eOrientation = (DimensionOrientation) readObj;
			// The three offsets share one try: the first missing key stops the rest, which keep
			// their initializer value of 0.
			try
			{
				m_fTextOffset = (float) info.GetValue("m_fTextOffset", typeof(float));
				m_g1 = (float) info.GetValue("m_g1", typeof(float));
				m_g2 = (float) info.GetValue("m_g2", typeof(float));
			}
			catch
			{
			}

		}

        /// <summary>
        /// Key names here must match the strings read by the serialization constructor above.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("m_x1", m_x1);
			info.AddValue("m_y1", m_y1);
			info.AddValue("m_x2", m_x2);
			info.AddValue("m_y2", m_y2); 
			info.AddValue("m_fLineWidth", m_fLineWidth); 
			info.AddValue("m_fSize", m_fSize); 
			info.AddValue("m_fSizeMin", m_fSizeMin); 
			info.AddValue("m_sDimensionText", m_sDimensionText); 
			info.AddValue("m_sBlockHandle", m_sBlockHandle); 
			info.AddValue("m_sFace", m_sFace);
			info.AddValue("m_bShowLines", m_bShowLines); 
			info.AddValue("m_cFontColor", m_cFontColor);
			info.AddValue("m_eStyle", m_eStyle);
			info.AddValue("m_eOrientation", m_eOrientation);
			info.AddValue("m_fTextOffset", m_fTextOffset);
			info.AddValue("m_g1", m_g1);
			info.AddValue("m_g2", m_g2);
		}

		#endregion

		#region Accessors

		public override float X1
		{
			set{m_x1 = value;}
			get{return m_x1;}
		}


		public override float Y1
		{
			set{m_y1 = value;}
			get{return m_y1;}
		}


		public override float X2
		{
			set{m_x2 = value;}
			get{return m_x2;}
		}


		public override float Y2
		{
			set{m_y2 = value;}
			get{return m_y2;}
		}


		public float LineWidth
		{
			set{m_fLineWidth = value;}
			get{return m_fLineWidth;}
		}


		public float Size
		{
			set{m_fSize = value;}
			get{return m_fSize;}
		}


		/// <summary>
		/// Values below 1 are stored as 1, so 0.5 becomes 1; the constructors and loaders bypass
		/// this check.
		/// </summary>
		public float SizeMin
		{
			set{if (value >= 1f) m_fSizeMin = value; else m_fSizeMin = 1f;}
			get{return m_fSizeMin;}
		}


		public string DimensionText
		{
			set{m_sDimensionText = value;}
			get{return m_sDimensionText;}
		}


		public string Face
		{
			set{m_sFace = value;}
			get{return m_sFace;}
		}

		public string BlockHandle
		{
			set{m_sBlockHandle= value;}
			get{return m_sBlockHandle;}
		}


		public Color FontColor
		{
			set{m_cFontColor = value;}
			get{return m_cFontColor;}
		}


		public FontStyle Style
		{
			set{m_eStyle = value;}
			get{return m_eStyle;}
		}


		public DimensionOrientation Orientation
		{
			set{m_eOrientation = value;}
			get{return m_eOrientation;}
		}

		public float TextOffset
		{
			set {m_fTextOffset = value;}
			get {return m_fTextOffset;}
		}
		

		public float G1
		{
			set {m_g1 = value;}
			get {return m_g1;}
		}

		public float G2
		{
			set {m_g2 = value;}
			get {return m_g2;}
		}

		public bool ShowLines
		{
			set{m_bShowLines = value;}
			get{return m_bShowLines;}
		}


		#endregion

		#region Draw Methods
		
		/// <summary>
		/// Builds a DXF BLOCK_RECORD as alternating group-code and value lines, named by the block
		/// handle so the DIMENSION entity's code 2 can reference it.
		/// </summary>
		public string DrawThisPrimeDXFBlockRecord()
		{
			string strDXF = "";
			strDXF = strDXF + "  0" + "\n";
			strDXF = strDXF + "BLOCK_RECORD" + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbSymbolTableRecord" + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbBlockTableRecord" + "\n";
			strDXF = strDXF + "  2" + "\n";
			strDXF = strDXF + m_sBlockHandle + "\n";
			strDXF = strDXF + "340" + "\n";
			strDXF = strDXF + "0" + "\n";

			return strDXF;
		}

		/// <summary>
		/// Builds the DXF BLOCK for the dimension: two LINE entities meeting at the midpoint, POINT
		/// entities on the Defpoints layer, and ENDBLK. Numbers are appended with default string
		/// conversion, so they follow the current culture.
		/// </summary>
		public string DrawThisPrimeDXFBlock(string LayerName)
		{
			string strDXF = "";

			strDXF = strDXF + "  0" + "\n";
			strDXF = strDXF + "BLOCK" + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbEntity" + "\n";
			strDXF = strDXF + "  8" + "\n";
			strDXF = strDXF + LayerName + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbBlockBegin" + "\n";
			strDXF = strDXF + "  2" + "\n";
			strDXF = strDXF + m_sBlockHandle + "\n";
			strDXF = strDXF + " 70" + "\n";
			strDXF = strDXF + "1" + "\n";
			strDXF = strDXF + " 10" + "\n";
			strDXF = strDXF + "0.0" + "\n";
			strDXF = strDXF + " 20" + "\n";
			strDXF = strDXF + "0.0" + "\n";
			strDXF = strDXF + " 30" + "\n";
			strDXF = strDXF + "0.0" + "\n";
			strDXF = strDXF + "  3" + "\n";
			strDXF = strDXF + m_sBlockHandle + "\n";
			strDXF = strDXF + "  1" + "\n";
			strDXF = strDXF + "\n";
			// Midpoint where the two LINE entities meet; for (0,0)-(10,4) it is (5,2).
			float midPointX = (m_x1 + m_x2)/(float)2;
			float midPointY = (m_y1 + m_y2)/(float)2;
			strDXF = strDXF + "  0" + "\n";
			strDXF = strDXF + "LINE" + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbEntity" + "\n";
			strDXF = strDXF + "  8" + "\n";
			strDXF = strDXF + LayerName + "\n";
			strDXF = strDXF + " 62" + "\n"; 
			// Group 62 carries the color index obtained from the font color; the same value is
			// used for every entity in the block.
			strDXF = strDXF +  MyUtility.Color2ACI(this.FontColor) + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbLine" + "\n";
			strDXF = strDXF + " 10" + "\n";
			strDXF = strDXF + m_x1 + "\n";
			strDXF = strDXF + " 20" + "\n";
			strDXF = strDXF + m_y1 + "\n";
			strDXF = strDXF + " 11" + "\n";
			strDXF = strDXF + midPointX + "\n";
			strDXF = strDXF + " 21" + "\n";
			strDXF = strDXF + midPointY + "\n";
			strDXF = strDXF + "  0" + "\n";
			strDXF = strDXF + "LINE" + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbEntity" + "\n";
			strDXF = strDXF + "  8" + "\n";
			strDXF = strDXF + LayerName + "\n";
			strDXF = strDXF + " 62" + "\n"; 
			strDXF = strDXF +  MyUtility.Color2ACI(this.FontColor) + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbLine" + "\n";
			strDXF = strDXF + " 10" + "\n";
			strDXF = strDXF + midPointX + "\n";
			strDXF = strDXF + " 20" + "\n";
			strDXF = strDXF + midPointY + "\n";
			strDXF = strDXF + " 11" + "\n";
			strDXF = strDXF + m_x2 + "\n";
			strDXF = strDXF + " 21" + "\n";
			strDXF = strDXF + m_y2 + "\n";
			strDXF = strDXF + "  0" + "\n";
			// Reference points go on the Defpoints layer rather than LayerName, at the first and
			// second endpoints.
			strDXF = strDXF + "POINT" + "\n";
			strDXF = strDXF + "100" + "\n"; 
			strDXF = strDXF + "AcDbEntity" + "\n";
			strDXF = strDXF + "  8" + "\n";
			strDXF = strDXF + "Defpoints" + "\n";
			strDXF = strDXF + " 62" + "\n"; 
			strDXF = strDXF +  MyUtility.Color2ACI(this.FontColor) + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbPoint" + "\n";
			strDXF = strDXF + " 10" + "\n";
			strDXF = strDXF + m_x1 + "\n";
			strDXF = strDXF + " 20" + "\n";
			strDXF = strDXF + m_y1 + "\n";
			strDXF = strDXF + " 30" + "\n";
			strDXF = strDXF + "0.0" + "\n";
			strDXF = strDXF + "  0" + "\n";
			strDXF = strDXF + "POINT" + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbEntity" + "\n";
			strDXF = strDXF + "  8" + "\n";
			strDXF = strDXF + "Defpoints" + "\n";
			strDXF = strDXF + " 62" + "\n";
			strDXF = strDXF +  MyUtility.Color2ACI(this.FontColor) + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbPoint" + "\n";
			strDXF = strDXF + " 10" + "\n";
			strDXF = strDXF + m_x2 + "\n";
			strDXF = strDXF + " 20" + "\n";
			strDXF = strDXF + m_y2 + "\n";
			strDXF = strDXF + " 30" + "\n";
			strDXF = strDXF + "0.0" + "\n";

			strDXF = strDXF + "  0" + "\n";
			strDXF = strDXF + "POINT" + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbEntity" + "\n";
			strDXF = strDXF + "  8" + "\n";
			strDXF = strDXF + "Defpoints" + "\n";
			strDXF = strDXF + " 62" + "\n"; 
			strDXF = strDXF +  MyUtility.Color2ACI(this.FontColor) + "\n";
			strDXF = strDXF + "100" + "\n";
			strDXF = strDXF + "AcDbPoint" + "\n";
			strDXF = strDXF + " 10" + "\n";
			strDXF = strDXF + m_x2 + "\n";
			strDXF = strDXF + " 20" + "\n";
			strDXF = strDXF + m_y2 + "\n";
			strDXF = strDXF + " 30" + "\n";
			strDXF = strDXF + "0.0" + "\n";

			// Closes the block opened at the top of this method.
			strDXF = strDXF + "  0"+ "\n";
			strDXF = strDXF + "ENDBLK"+ "\n";
			strDXF = strDXF + "100"+ "\n";
			strDXF = strDXF + "AcDbBlockEnd"+ "\n"; 

			return strDXF;
		}

		/// <summary>
		/// Appends a DIMENSION entity that names the block via m_sBlockHandle, with numbers
		/// formatted in the invariant culture. It writes the dimension-line point (10/20) at the
		/// second endpoint, the text point (11/21) at the midpoint, type 0, text, angle, and the
		/// two definition points (13/23, 14/24).
		/// </summary>
		public override void DrawThisPrimeDXF(ref System.Text.StringBuilder sb, string LayerName)
		{
			sb.Append("  0" + "\n" + DrawDXF.Autocad.EEntityTypes.Dimension.ToString().ToUpper() + "\n");
			sb.Append("100" + "\n" + "AcDbEntity" + "\n");
			sb.Append("  8" + "\n" + LayerName + "\n");
			sb.Append("100" + "\n" + "AcDbDimension" + "\n");
			sb.Append("  2" + "\n" + m_sBlockHandle + "\n");

			float xOffset,yOffset;
			System.IFormatProvider fmtProv = System.Globalization.CultureInfo.InvariantCulture;
			// Equals the midpoint; with x1=2 and x2=10 it gives 10-4=6.
			xOffset = m_x2-(m_x2-m_x1)/(float)2;
			yOffset = m_y2-(m_y2-m_y1)/(float)2;

			sb.Append(" " + 10.ToString() + "\n" + m_x2.ToString(fmtProv) + "\n"); 
			sb.Append(" " + 20.ToString() + "\n" + m_y2.ToString(fmtProv) + "\n");
			sb.Append(" " + 30.ToString() + "\n" + "0.0" + "\n");
			sb.Append(" " + 11.ToString() + "\n" + xOffset.ToString(fmtProv) + "\n"); 
			sb.Append(" " + 21.ToString() + "\n" + yOffset.ToString(fmtProv) + "\n");
			sb.Append(" " + 31.ToString() + "\n" + "0.0" + "\n");
			sb.Append(" " + 70.ToString() + "\n" + 0.ToString() + "\n");

			float test;
			// TryParse uses the current culture, so whether a label counts as numeric can depend
			// on the machine's settings.
			if (float.TryParse(m_sDimensionText, out test))
			{
				sb.Append(42.ToString() + "\n" + m_sDimensionText + "\n");
			}
			else
			{
				sb.Append(1.ToString() + "\n" + m_sDimensionText + "\n");
			}

			double angle;
			// Atan2 yields -180..180 degrees; for (0,0)-(0,5) this is 90, for (0,0)-(-5,0) it is
			// 180.
			angle = PrimeHelper.ConvertRadiansToDegrees(Math.Atan2(m_y2 - m_y1, m_x2 - m_x1));

			sb.Append(50.ToString() + "\n" + angle.ToString(fmtProv) + "\n");

			sb.Append("100" + "\n" + "AcDbAlignedDimension" + "\n");
			sb.Append(13.ToString() + "\n" + m_x1.ToString(fmtProv) + "\n"); 
			sb.Append(23.ToString() + "\n" + m_y1.ToString(fmtProv) + "\n");
			sb.Append(33.ToString() + "\n" + "0.0" + "\n");
			sb.Append(14.ToString() + "\n" + m_x2.ToString(fmtProv) + "\n"); 
			sb.Append(24.ToString() + "\n" + m_y2.ToString(fmtProv) + "\n");
			sb.Append(34.ToString() + "\n" + "0.0" + "\n");		}


		/// <summary>
		/// Converts the model geometry to pixels, picks a zoom-scaled font, then places and draws
		/// the label and, if ShowLines is set, the hash marks and segments for the chosen
		/// orientation. It always returns true, throws NotImplementedException for an unknown
		/// orientation, and resets the transform of the Graphics it was given.
		/// </summary>
		public override bool DrawThisPrimeGraphics(System.Drawing.Graphics graph, RenderParams oRP, bool fHot)
		{
			if (oRP.UseSmoothing) graph.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality; 

			System.Drawing.Pen pen;
			float x1, y1, x2, y2, charHeight, sideWidth, hashWidth;
			float textOffset, g1, g2, fOriginX, fOriginY;

			RectangleF bounds = new RectangleF();
			Font textFont;

			// X is scaled and shifted by the side margin; Y goes through the helper with the total
			// canvas height and then has the top margin subtracted.
			x1 = (m_x1) * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
			y1 = new PrimeHelper().ReturnCorrectYPos((m_y1) * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight)- oRP.MarginPixelsTop;
			x2 = (m_x2) * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
			y2 = new PrimeHelper().ReturnCorrectYPos((m_y2) * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight)- oRP.MarginPixelsTop;
			// A zero width gives a 1 px pen; otherwise it scales, so 0.1 units at 20 pixels per
			// unit is a 2 px pen.
			sideWidth = (m_fLineWidth == 0f) ? 1f : m_fLineWidth * oRP.PixelsPerUnitOfMeasurment;
			hashWidth = HASH_WIDTH * oRP.PixelsPerUnitOfMeasurment;

			textOffset = m_fTextOffset * oRP.PixelsPerUnitOfMeasurment;
			g1 = m_g1 * oRP.PixelsPerUnitOfMeasurment;
			g2 = m_g2 * oRP.PixelsPerUnitOfMeasurment;

			// Origin in pixels; below it is subtracted from every X and added to every Y.
			fOriginX = oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment;
			fOriginY = oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment;


			// Scale font size in the same way that shapes are scaled.
			float fSize = oRP.PixelsPerUnitOfMeasurment;
			// Clamping to 1 keeps the logarithm from going negative for zoom levels under one
			// pixel per unit.
			if (fSize < 1.0f) fSize = 1.0f;
			// Example with m_fSize 12 and SizeMin 6: at 10 px/unit 1*12+2=14 is capped to 12; at
			// 1.5 px/unit 0.176*12+2≈4.1 is raised to 6. The minimum is applied last, so SizeMin
			// wins if it exceeds m_fSize.
			fSize = Convert.ToSingle(Math.Abs(Math.Log10(fSize))) * m_fSize + 2;
			if (fSize > m_fSize) fSize = m_fSize;
			if (fSize < m_fSizeMin) fSize = m_fSizeMin;

			textFont = new PrimeHelper().GetFont(m_sFace, fSize, m_eStyle);

			double dRadians;
			dRadians = Math.Atan2(m_y2 - m_y1, m_x2 - m_x1);
			// Normalizes to 0..360, so -90 becomes 270; only the Angle case uses it.
			float fDegrees = (360f + Convert.ToSingle(PrimeHelper.ConvertRadiansToDegrees(dRadians))) % 360f;


			// Measured in pixels with the scaled font; the width sets both the narrow-span test
			// and the gap left in the lines.
			SizeF textSize = graph.MeasureString(m_sDimensionText, textFont);
			bounds.Height = textSize.Height;
			bounds.Width = textSize.Width;

			float addedOffset = 0f;

			Color drawingColor;

			// This switch only positions the label rectangle; the second switch below does the
			// drawing.
			switch (m_eOrientation)
			{
				case DimensionOrientation.Vertical:
					// The text is rotated here, so its width is compared with the pixel span y1 -
					// y2 and its height centres it across the line.
					if ((y1 - y2) < bounds.Width)
					{
						addedOffset = textOffset;
					}

					bounds.X = x1 - fOriginX - textSize.Height / 2 + addedOffset;
					bounds.Y = (y1 + y2) / 2 + fOriginY + textSize.Width / 2;
					break;

				case DimensionOrientation.Horizontal:
					// Example: x1=100, x2=140 and text width 60 give 40 < 60, so the label moves
					// up by the scaled TextOffset.
					if ((x2 - x1) < bounds.Width)
					{
						addedOffset = textOffset;
					}

					bounds.X = (x1 + x2) / 2 - fOriginX - textSize.Width / 2;
					bounds.Y = y1 + fOriginY - textSize.Height / 2 - addedOffset;
					break;

				case DimensionOrientation.Angle:
					// Only the midpoint is stored; the drawing code centres the rectangle on it
					// after rotating.
					bounds.X = (x1 + x2) / 2 - fOriginX;
					bounds.Y = (y1 + y2) / 2 + fOriginY;
					break;

				default:
					// Unknown orientations stop here, before any drawing or transform is applied.
					throw new NotImplementedException("DimensionText primes must be specified as either horizontal or vertical.");
			}
			// Get our color.  We take the pen color from the line and 
			// apply it to the text.
			drawingColor = GetDrawingColor(HotOption.SelectedButDisplaysAsUnselected, this.m_cFontColor, oRP);


			// The pen is disposed when the block ends; all hash marks and segments share its color
			// and width.
			using (pen = new System.Drawing.Pen(drawingColor, sideWidth))
			{
				// Make sure we are doing solid lines.
				pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid;

				switch (m_eOrientation)
				{
					case DimensionOrientation.Angle:
						// Rotates about the midpoint by the negated line angle; adding 180 when x1
						// > x2 keeps the label from rendering upside down for leftward lines.
						PointF newDimensionLineTextOrigin = new PointF(bounds.X, bounds.Y);

						graph.TranslateTransform(newDimensionLineTextOrigin.X, newDimensionLineTextOrigin.Y);

						float xMirror = -fDegrees;

						if (m_x1>m_x2)
						{
							xMirror = xMirror+(float)180;
						}
						graph.RotateTransform(xMirror);
						// Shifts the rectangle into the rotated local frame so it is centred on
						// the midpoint.
						bounds.Offset(-newDimensionLineTextOrigin.X - bounds.Width / 2, 
							-newDimensionLineTextOrigin.Y - bounds.Height / 2);

						graph.DrawString(m_sDimensionText, textFont, new SolidBrush(drawingColor), bounds);	
						// ResetTransform clears every transform on graph, including any the caller
						// had set.
						graph.ResetTransform();
						if (m_bShowLines)
						{
							switch (m_eOrientation)
							{
								case DimensionOrientation.Angle:
									graph.TranslateTransform(x1-fOriginX, y1+fOriginY);
									// Hash marks are turned 90° from the text direction and span
									// 2*hashWidth centred on each endpoint.
									graph.RotateTransform((xMirror+90)%360);
									graph.DrawLine(pen, -hashWidth, 0, hashWidth, 0);
									graph.ResetTransform();
									graph.TranslateTransform(x2-fOriginX, y2+fOriginY);
									graph.RotateTransform((xMirror+90)%360);
									graph.DrawLine(pen, -hashWidth, 0, hashWidth, 0);
									graph.ResetTransform();
									
									float sx1,sx2,sx3,sx4;
									float sy1,sy2,sy3,sy4;
									// Distance from the midpoint to each end of the gap, along the
									// line; with angle 0 and text width 40 it is 28 px in X and 0
									// in Y.
									float boundsOffestX = ((float) Math.Cos(dRadians) * (textSize.Width/2 + DIMENSION_LINE_TEXT_TO_LINE_SPACING));
									float boundsOffestY = ((float) Math.Sin(dRadians) * (textSize.Width/2 + DIMENSION_LINE_TEXT_TO_LINE_SPACING));
									
									sx1 = x1-fOriginX;
									sx2 = (x1+x2)/2 - boundsOffestX -fOriginX;
									sx3 = (x1+x2)/2 +boundsOffestX-fOriginX; 
									sx4 = x2-fOriginX;
									sy1 = y1+fOriginY;
									// The Y component is added for sy2 and subtracted for sy3, the
									// reverse of the X component, so the two gap ends mirror the X
									// handling.
									sy2 = (y1+y2)/2 +boundsOffestY+fOriginY;
									sy3 = (y1+y2)/2 -boundsOffestY+fOriginY;
									sy4 = y2+fOriginY;
									graph.DrawLine(pen, sx1, sy1, sx2, sy2);
									graph.DrawLine(pen, sx3, sy3, sx4, sy4);
									break;
							}
						}
						break;


					case DimensionOrientation.Vertical:

						// The origin is truncated to integers before translating, so only the
						// fractional part of bounds remains after the offset below.
						Point newDimensionLineTextorigin = new Point((int)bounds.X, (int)bounds.Y);

						graph.TranslateTransform((float)newDimensionLineTextorigin.X, (float)newDimensionLineTextorigin.Y);
						// A -90° turn makes the label read bottom to top along the vertical line.
						graph.RotateTransform(-90);
						bounds.Offset(-newDimensionLineTextorigin.X, -newDimensionLineTextorigin.Y);
						graph.DrawString(m_sDimensionText, textFont, new SolidBrush(drawingColor), bounds);	
						graph.ResetTransform();
						switch (m_eOrientation)
						{  
							case DimensionOrientation.Vertical:
						
								if (m_bShowLines)
								{
									float sx1,sx2,sy1,sy2,sy3,sy4;
									sx1 = x1-fOriginX;
									sx2 = x2-fOriginX;
									sy1 = y1+fOriginY;
									// Gap ends sit half the text width plus the fixed spacing
									// either side of the midpoint, measured in screen Y.
									sy2 = (y1+y2+textSize.Width)/2 + DIMENSION_LINE_TEXT_TO_LINE_SPACING + fOriginY;
									sy3 = (y1+y2-textSize.Width)/2 - DIMENSION_LINE_TEXT_TO_LINE_SPACING + fOriginY;
									sy4 = y2+fOriginY;
									// A positive g1 extends the mark right by g1 instead of
									// hashWidth, a negative one extends it left; e.g. sx1=100,
									// hashWidth 5, g1 20 draws 95 to 120.
									if (g1 == 0)
									{
										graph.DrawLine(pen, sx1 - hashWidth, sy1, sx1 + hashWidth, sy1);
									}
									else if (g1 > 0)
									{
										graph.DrawLine(pen, sx1 - hashWidth, sy1, sx1 + g1, sy1);
									}
									else
									{
										graph.DrawLine(pen, sx1 + g1, sy1, sx1 + hashWidth, sy1);
									}
									if (g2 == 0)
									{
										graph.DrawLine(pen, sx2 - hashWidth, sy4, sx2 + hashWidth, sy4);
									}
									else if (g2 > 0)
									{
										graph.DrawLine(pen, sx2 - hashWidth, sy4, sx2 + g2, sy4);
									}
									else
									{
										graph.DrawLine(pen, sx2 + g2, sy4, sx2 + hashWidth, sy4);
									}
									// A segment is drawn only when the endpoint lies beyond its
									// gap end, so text longer than the span leaves no segment on
									// that side.
									if (sy1 > sy2)
									{
										graph.DrawLine(pen, sx1, sy1, sx1, sy2);
									}
									if (sy3 > sy4)
									{
										graph.DrawLine(pen, sx2, sy3, sx2, sy4);
									}
								}
								break;
						}
						break;

					case DimensionOrientation.Horizontal:

						// Horizontal labels are drawn unrotated directly into the rectangle
						// computed above.
						graph.DrawString(m_sDimensionText, textFont, new SolidBrush(drawingColor), bounds);	

						switch (m_eOrientation)
						{
							case DimensionOrientation.Horizontal:
								if (m_bShowLines)
								{
									float sx1,sx2,sx3,sx4,sy1,sy2,sy3;
									sx1 = x1-fOriginX;
									// Example with x1=0, x2=200 and text width 40, ignoring
									// origin: the gap runs from sx2=72 to sx3=128.
									sx2 = (x1+x2-textSize.Width)/2 - DIMENSION_LINE_TEXT_TO_LINE_SPACING - fOriginX;
									sx3 = (x1+x2+textSize.Width)/2 + DIMENSION_LINE_TEXT_TO_LINE_SPACING - fOriginX;
									sx4 = x2-fOriginX;
									sy1 = y1+fOriginY; 
									sy2 = y2+fOriginY;
									sy3 = y2+fOriginY;
									// Marks are vertical; a positive g1 lengthens the upper part
									// to g1 and a negative one lengthens the lower part to -g1.
									// With hashWidth 5 and g1 15 the mark runs from sy1-15 to
									// sy1+5.
									if (g1 == 0)
									{
										graph.DrawLine(pen, sx1, sy1 - hashWidth, sx1, sy1 + hashWidth);
									}
									else if (g1 > 0)
									{
										graph.DrawLine(pen, sx1, sy1 - g1, sx1, sy1 + hashWidth);
									}
									else
									{
										graph.DrawLine(pen, sx1, sy1 - hashWidth, sx1, sy1 - g1);
									}
									if (g2 == 0)
									{
										graph.DrawLine(pen, sx4, sy2 - hashWidth, sx4, sy2 + hashWidth);
									}
									else if (g2 > 0)
									{
										graph.DrawLine(pen, sx4, sy3 - g2, sx4, sy2 + hashWidth);
									}
									else
									{
										graph.DrawLine(pen, sx4, sy2 - hashWidth, sx4, sy2 - g2);
									}
									// With x1=0, x2=50 and text width 40, sx2 is -3, so no left
									// segment is drawn.
									if (sx1 < sx2)
									{
										graph.DrawLine(pen, sx1, sy1, sx2, sy1);
									}
									if (sx3 < sx4)
									{
										graph.DrawLine(pen, sx3, sy3, sx4, sy3);
									}
								}
								break; 
						}
						break;
					default:
						// Any other orientation has already thrown in the placement switch above.
						throw new NotImplementedException("DrawDimensionLine primes must be specified as either horizontal or vertical.");
				}
			}
			return true;
		}


		/// <summary>
		/// Gets a rectangle that bounds this prime.
		/// </summary>
		/// <returns>A rectangle that fully includes this object.</returns>
		public override System.Drawing.RectangleF GetThisPrimeRect()
		{
			// Works in model units and covers only the endpoints, padding and offsets, not the
			// measured text size.
			float maxX = (m_x1 > m_x2) ? m_x1 : m_x2; 
			float minX = (m_x1 < m_x2) ? m_x1 : m_x2; 
			float maxY = (m_y1 > m_y2) ? m_y1 : m_y2; 
			float minY = (m_y1 < m_y2) ? m_y1 : m_y2; 

			// Pads 0.5 units, the hash half length, across the line: non-horizontal pads X and
			// non-vertical pads Y, so Angle pads both.
			if (Orientation != DimensionOrientation.Horizontal)
			{
				minX = minX - 0.5f;
				maxX = maxX + 0.5f;
			}

			if (Orientation != DimensionOrientation.Vertical)
			{
				minY = minY - 0.5f;
				maxY = maxY + 0.5f;
			}

			// G1 widens along the hash-mark axis, X for Vertical and Y for Horizontal; Angle
			// ignores it.
			if (m_g1 != 0)
			{
				switch (Orientation)
				{
					case DimensionOrientation.Vertical:
						maxX = Math.Max(maxX, m_x1 + m_g1);
						minX = Math.Min(minX, m_x1 + m_g1);
						break;

					case DimensionOrientation.Horizontal:
						maxY = Math.Max(maxY, m_y1 + m_g1);
						minY = Math.Min(minY, m_y1 + m_g1);
						break;
				}
			}
			// G2 is measured from the first endpoint's coordinate, the same as G1.
			if (m_g2 != 0)
			{
				switch (Orientation)
				{
					case DimensionOrientation.Vertical:
						maxX = Math.Max(maxX, m_x1 + m_g2);
						minX = Math.Min(minX, m_x1 + m_g2);
						break;

					case DimensionOrientation.Horizontal:
						maxY = Math.Max(maxY, m_y1 + m_g2);
						minY = Math.Min(minY, m_y1 + m_g2);
						break;
				}
			}
			// The text offset is applied along the same axis the drawing code shifts the label on.
			if (m_fTextOffset != 0)
			{
				float testpoint;

				switch (Orientation)
				{
					case DimensionOrientation.Vertical:
						testpoint = m_x1 + m_fTextOffset;
						maxX = Math.Max(maxX, testpoint);
						minX = Math.Min(minX, testpoint);
						break;

					case DimensionOrientation.Horizontal:
						testpoint = m_y1 + m_fTextOffset;
						maxY = Math.Max(maxY, testpoint);
						minY = Math.Min(minY, testpoint);
						break;
				}
			}
			// Example: Horizontal (0,0)-(10,0) with no offsets gives a rectangle at (0,-0.5) sized
			// 10 by 1.
			return new RectangleF(minX, minY ,maxX - minX, maxY - minY);
		}

		#endregion

		#region Save Methods

		/// <summary>
		/// Writes a DrawDimensionLine element (version 1), the base state, and one child per field
		/// with a value attribute. Floats use G9 and the invariant culture; TextOffset, G1 and G2
		/// are written only when non-zero.
		/// </summary>
		public override void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
		{
			System.IFormatProvider fmtProv = System.Globalization.CultureInfo.InvariantCulture;

			myXmlTextWriter.WriteStartElement("DrawDimensionLine");
			myXmlTextWriter.WriteAttributeString("version","1");

			base.GetSerialization(myXmlTextWriter);

			myXmlTextWriter.WriteStartElement("x1", null);
			// G9 gives enough significant digits for a float to parse back to the same value.
			myXmlTextWriter.WriteAttributeString("value",m_x1.ToString("G9", fmtProv));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("y1", null);
			myXmlTextWriter.WriteAttributeString("value",m_y1.ToString("G9", fmtProv));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("x2", null);
			myXmlTextWriter.WriteAttributeString("value",m_x2.ToString("G9", fmtProv));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("y2", null);
			myXmlTextWriter.WriteAttributeString("value",m_y2.ToString("G9", fmtProv));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("linewidth", null);
			myXmlTextWriter.WriteAttributeString("value",this.m_fLineWidth.ToString("G9", fmtProv));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("size", null);
			myXmlTextWriter.WriteAttributeString("value",this.m_fSize.ToString("G9", fmtProv));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("sizemin", null);
			myXmlTextWriter.WriteAttributeString("value",this.m_fSizeMin.ToString("G9", fmtProv));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("showlines", null);
			// Written as "True"/"False", the form bool.Parse accepts on load.
			myXmlTextWriter.WriteAttributeString("value",this.m_bShowLines.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("dimensiontext", null);
			myXmlTextWriter.WriteAttributeString("value",this.m_sDimensionText);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("face", null);
			myXmlTextWriter.WriteAttributeString("value",this.m_sFace);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("blockhandle", null);
			myXmlTextWriter.WriteAttributeString("value",this.m_sBlockHandle);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("fontcolor", null);
			myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(this.m_cFontColor));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("style", null);
			myXmlTextWriter.WriteAttributeString("value",((int)this.m_eStyle).ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("orientation", null);
			myXmlTextWriter.WriteAttributeString("value",((int)this.m_eOrientation).ToString());
			myXmlTextWriter.WriteEndElement();

			// Omitted when zero; the loader then leaves the field at its current value.
			if (m_fTextOffset != 0)
			{
				myXmlTextWriter.WriteStartElement("textoffset", null);
				myXmlTextWriter.WriteAttributeString("value", m_fTextOffset.ToString("G9", fmtProv));
				myXmlTextWriter.WriteEndElement();
			}

			if (m_g1 != 0)
			{
				myXmlTextWriter.WriteStartElement("g1", null);
				myXmlTextWriter.WriteAttributeString("value", m_g1.ToString("G9", fmtProv));
				myXmlTextWriter.WriteEndElement();
			}

			if (m_g2 != 0)
			{
				myXmlTextWriter.WriteStartElement("g2", null);
				myXmlTextWriter.WriteAttributeString("value", m_g2.ToString("G9", fmtProv));
				myXmlTextWriter.WriteEndElement();
			}

			// Closes the DrawDimensionLine element opened at the top.
			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Loads the base state first, then the fields by element name, in any order. Required
		/// elements (coordinates, sizes, showlines, face, text, style, orientation) throw if
		/// missing or malformed; sizemin and blockhandle fall back to 6 and "".
		/// </summary>
		public override void LoadSerialization(System.Xml.XmlNode node)
		{
			base.LoadSerialization(node);

			System.Xml.XmlNode xnode;
			System.IFormatProvider fmtProv = System.Globalization.CultureInfo.InvariantCulture;

			if(node.Attributes!=null)
			{
				// An optional CultureInfo attribute on the node replaces the invariant culture for
				// every float parsed below.
				xnode = node.Attributes.GetNamedItem("CultureInfo");
				if(xnode!=null)
                    fmtProv = new System.Globalization.CultureInfo(xnode.Value);
			}

			xnode=node.SelectSingleNode("x1");
			m_x1 = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			xnode = node.SelectSingleNode("y1");
			m_y1 = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			xnode=node.SelectSingleNode("x2");
			m_x2 = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			xnode = node.SelectSingleNode("y2");
			m_y2 = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			xnode = node.SelectSingleNode("linewidth");
			m_fLineWidth = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			xnode = node.SelectSingleNode("size");
			m_fSize = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			xnode = node.SelectSingleNode("sizemin");
			if (xnode != null)
			{
				m_fSizeMin = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			}
			else
			{
				m_fSizeMin = 6;
			}
			xnode = node.SelectSingleNode("showlines");
			// Parsed without a format provider; only the literal true/false forms are accepted.
			m_bShowLines = bool.Parse(MyUtility.GetAttrValue(xnode, 0));
			xnode = node.SelectSingleNode("face");
			m_sFace = MyUtility.GetAttrValue(xnode, 0);
			xnode = node.SelectSingleNode("blockhandle");
			if (xnode != null)
			{
				m_sBlockHandle = MyUtility.GetAttrValue(xnode, 0);
			}else
			{
				m_sBlockHandle = "";
			}
			xnode = node.SelectSingleNode("dimensiontext");
			m_sDimensionText = MyUtility.GetAttrValue(xnode, 0);
			// The color can come from either the fontcolorname or the fontcolor element, starting
			// from the current color.
			m_cFontColor = MyUtility.LoadColorSerialization(node, m_cFontColor, "fontcolorname", "fontcolor");
			xnode = node.SelectSingleNode("style");
			// Style and orientation are stored as integers and cast straight back to their enums,
			// with no range check.
			m_eStyle = (FontStyle) Int32.Parse(MyUtility.GetAttrValue(xnode, 0));
			xnode = node.SelectSingleNode("orientation");
			m_eOrientation = (DimensionOrientation) Int32.Parse(MyUtility.GetAttrValue(xnode, 0));

			// When absent, the field is not reset, so loading into an existing object keeps its
			// previous offset; a fresh object keeps 0.
			xnode = node.SelectSingleNode("textoffset");
			if (xnode != null)
			{
				m_fTextOffset = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			}
			
			xnode = node.SelectSingleNode("g1");
			if (xnode != null)
			{
				m_g1 = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			}
			
			xnode = node.SelectSingleNode("g2");
			if (xnode != null)
			{
				m_g2 = float.Parse(MyUtility.GetAttrValue(xnode, 0), fmtProv);
			}

		}

		#endregion
	}
}
