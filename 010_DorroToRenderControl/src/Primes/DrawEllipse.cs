/*
 * Holds an axis-aligned ellipse, given by the top-left corner, width and height of its bounding
 * box plus outline width, color, style and fill. It renders in three ways: onto a GDI+ Graphics
 * surface, as a DXF ELLIPSE entity appended to a StringBuilder, and as its bounding rectangle. It
 * is persisted through three separate paths that each list the same eight values: a versioned
 * binary stream, .NET ISerializable, and XML elements. In the binary and XML paths the base
 * class's data comes before the ellipse's own, so each load must mirror its save order.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.Serialization;
using System.Xml;
using System.Text;

namespace DorroTo.RenderControl.Primes
{
	/// <summary>
	/// An ellipse primitive whose X2 and Y2 have no meaning and whose CompareTo only tests for
	/// equality.
	/// </summary>
	[Serializable()]
	public class DrawEllipse:ADrawItems,ISerializable,IComparable
	{
		/// <summary>
		/// Written first in the binary stream; the loader accepts any version from 1 up to 2 and
		/// throws on anything else.
		/// </summary>
		private const Int16 m_iBinarySerializeVersion=2;

		#region Fields
		/// <summary>
		/// Top-left corner of the bounding box, in drawing units; the renderer scales it by
		/// PixelsPerUnitOfMeasurment.
		/// </summary>
		private float p1x;
		private float p1y;
		private float width;
		private float height;
		/// <summary>
		/// Zero means a one-pixel outline when drawn, rather than a scaled width.
		/// </summary>
		private float linewidth;
		private Color linecolor;
		/// <summary>
		/// Color.Empty means no fill is painted.
		/// </summary>
		private Color fill;
		/// <summary>
		/// Passed to PrimeHelper.ReturnDashStyle to pick the pen's dash style.
		/// </summary>
		private Int16 linestyle;
		#endregion

		#region Constructors

		public DrawEllipse():this(0f,0f,0f,0f,0f,Color.Black,0,Color.Black)
		{
		}

		public DrawEllipse(float x,float y,float w,float h,float lw,Color c,Int16 ls,Color cFill)
		{
			this.p1x=x;this.p1y=y;
			width=w;height=h;
			linewidth=lw;
			this.linecolor=c;
			// A line style of 0 is replaced by 5, so an instance built through this constructor
			// never holds 0; the LineStyle setter and the loaders can still store 0.
			this.linestyle=ls==0?(short)5:ls;
			this.fill=cFill;
		}
		#endregion
		#region Public Properties
		public override PrimeTypes PrimeType
		{
			get
			{
				return PrimeTypes.DrawEllipse;
			}
		}
		#endregion
		#region BinarySerialization
		protected override byte[] GetBinarySerialization(SerializationWriter writer
			,bool CalledFromParent)
		{
			// The field order below must match LoadBinarySerialization exactly, since the stream
			// carries no field names.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			this.GetBaseSerialization(writer);
			writer.Write(this.p1x);
			writer.Write(this.p1y);
			writer.Write(this.width);
			writer.Write(this.height);
			writer.Write(this.linewidth);
			writer.Write(MyUtility.ConvertColorToString(this.linecolor));
			writer.Write(MyUtility.ConvertColorToString(this.fill));
			writer.Write(this.linestyle);

			return SerializationWriter.ReturnData(writer,CalledFromParent);
		}
		protected override void LoadBinarySerialization(SerializationReader reader
			,bool CalledFromParent)
		{
			// Versions 1 and 2 are both accepted, and the version read is also handed to the color
			// loader for both colors.
			Int16 iVersionToRead=reader.ReadOptimizedInt16();

			switch(iVersionToRead)
			{
				case 2:
					break;
				default:
					if(iVersionToRead<=2 && iVersionToRead >0)
						break;
					else
						throw new Exception(SerializationReader.GetVersionMismatchMessage());
			}

			this.ReadBaseSerialization(reader);
			this.p1x=reader.ReadSingle();
			this.p1y=reader.ReadSingle();
			this.width=reader.ReadSingle();
			this.height=reader.ReadSingle();
			this.linewidth=reader.ReadSingle();

			this.linecolor=MyUtility.LoadColorSerialization(reader,iVersionToRead,
				this.linecolor);
			this.fill=MyUtility.LoadColorSerialization(reader,iVersionToRead,
				this.fill);

			this.linestyle=reader.ReadInt16();
			// The reader is left open when CalledFromParent is true; only a standalone load closes
			// it here.
			if(!CalledFromParent)
				reader.Close();
		}
		#endregion
		#region Cloning
		public override object Clone()
		{
			// Goes through the full constructor, so a LineStyle of 0 comes out as 5 in the copy;
			// FillClone then copies the base-class state.
			DrawEllipse o=new DrawEllipse(this.X1,this.Y1
				,this.Width,this.Height,this.LineWidth,
				this.LineColor,this.LineStyle,this.Fill);
			this.FillClone(o);
			return o;
		}
		#endregion
		#region CompareTo
		/// <summary>
		/// Returns 0 only when all eight values match and -1 otherwise, never 1, so it acts as an
		/// equality test rather than an ordering. Colors are compared by ARGB, so a named and an
		/// unnamed color with the same ARGB value count as equal. A NaN in any float field gives
		/// -1, even when compared with itself.
		/// </summary>
		public int CompareTo(object obj)
		{
			int iReturnVal=0;
			if(obj is DrawEllipse)
			{
				DrawEllipse o=(DrawEllipse)obj;
				if(o.Fill.ToArgb()!=this.Fill.ToArgb())
					iReturnVal=-1;
				else if(o.Height!=this.Height)
					iReturnVal=-1;
				else if(o.LineColor.ToArgb()!=this.LineColor.ToArgb())
					iReturnVal=-1;
				else if(o.LineStyle!=this.LineStyle)
					iReturnVal=-1;
				else if(o.LineWidth!=this.LineWidth)
					iReturnVal=-1;
				else if(o.Width!=this.Width)
					iReturnVal=-1;
				else if(o.X1!=this.X1)
					iReturnVal=-1;
				else if(o.Y1!=this.Y1)
					iReturnVal=-1;
			}
			else
				iReturnVal=-1;
			return iReturnVal;
		}
		#endregion
		#region Serialization and Deserialization Constructors
		/// <summary>
		/// Keys must match those written in GetObjectData; a missing key makes GetValue throw a
		/// SerializationException.
		/// </summary>
		DrawEllipse(SerializationInfo info,StreamingContext c):base(info,c)
		{
			object value;
			value=info.GetValue("p1x",typeof(float));
			this.p1x=(float)value;
			value=info.GetValue("p1y",typeof(float));
			this.p1y=(float)value;
			value=info.GetValue("width",typeof(float));
			this.width=(float)value;
			value=info.GetValue("height",typeof(float));
			this.height=(float)value;
			value=info.GetValue("linewidth",typeof(float));
			this.linewidth=(float)value;

			value=info.GetValue("linecolor",typeof(Color));
			this.linecolor=(Color)value;

			value=info.GetValue("fill",typeof(Color));
			this.fill=(Color)value;

			value=info.GetValue("linestyle",typeof(Int16));
			this.linestyle=(Int16)value;
		}//end ctor
		/// <summary>
		/// The key names here are the ones the deserialization constructor reads back, so a rename
		/// must be made in both places.
		/// </summary>
		public void GetObjectData(SerializationInfo info,StreamingContext context)
		{
			info.AddValue("p1x",this.p1x);
			info.AddValue("p1y",this.p1y);
			info.AddValue("width",this.width);
			info.AddValue("height",this.height);
			info.AddValue("linewidth",this.linewidth);
			info.AddValue("linecolor",this.linecolor);
			info.AddValue("fill",this.fill);
			info.AddValue("linestyle",(Int16)this.linestyle);
		}
		#endregion
		#region Inheritted Methods
		public override float X1
		{
			get{return this.p1x;}
			set{this.p1x=value;}
		}
		public override float Y1
		{
			get{return this.p1y;}
			set{this.p1y=value;}
		}
		public override float X2
		{
			// X2 and Y2 read as NaN, and setting either throws.
			get{return (float)Double.NaN;}
			set
			{ 
				throw new System.NotSupportedException
					("DrawEllipse does not support setting X2");
			}
		}
		public override float Y2
		{
			get{return (float)Double.NaN;}
			set
			{ 
				throw new System.NotSupportedException
					("DrawEllipse does not support setting Y2");
			}
		}
		#endregion
		#region Properties
		public float Width
		{
			get{return this.width;}
			set{width=value;}
		}
		public float Height
		{
			get{return this.height;}
			set{this.height=value;}
		}
		public float LineWidth
		{
			get{return this.linewidth;}
			set
			{
				this.linewidth=value;
			}
		}
		public Color LineColor
		{
			get{return this.linecolor;}
			set
			{
				this.linecolor=value;
			}
		}
		public Color Fill
		{
			get{return this.fill;}
			set{this.fill=value;}
		}
		public Int16 LineStyle
		{
			get{return this.linestyle;}
			set{this.linestyle=value;}
		}

		#endregion
		#region Public Overloads
		public DrawEllipse(float x,float y,float w,float h,float lw,Color c,Int16 ls):this(x,y,w,h,lw,c,ls,Color.Empty)
		{
		}
		/// <summary>
		/// Draws a circle at this point, overloaded version which does not take width only radius
		/// </summary>
		/// <param name="x">top left of circle bounding box</param>
		/// <param name="y">top left of circle bounding box</param>
		/// <param name="radius">the radius of the circl, width=raidus*2,height=raidus*2</param>
		/// <param name="lw">Line Width</param>
		/// <param name="c">Line Color</param>
		/// <param name="ls">Line Style</param>
		public DrawEllipse(float x,float y,float radius,float lw,Color c,Int16 ls):this(x,y,radius*2,radius*2,lw,c,ls,Color.Empty)
		{
		}
		#endregion
		#region Public Base Class Method Overloads
		/// <summary>
		/// Bounding rectangle in drawing units, unscaled and without margins.
		/// </summary>
		public override RectangleF GetThisPrimeRect()
		{
			return(new RectangleF(this.p1x,this.p1y,this.width,this.height));
		}
		public override void DrawThisPrimeDXF(ref StringBuilder sb,string LayerName)
		{
			// The DXF entity is placed by its center, so half of each side is added to the
			// top-left corner.
			float xLoc=this.p1x+(this.width/2);
			float yLoc=this.p1y+(this.height/2);

			float M,N,R;
			// Example: width 10 and height 4 at (0,0) give center (5,2), M=5, N=0 and R=0.4, which
			// is a major axis along X with half-length 5. Equal sides take the else branch, so a
			// circle of width 6 gives M=0, N=3 and R=1. If both sides are 0, R is 0/0, which is
			// NaN.
			if(this.width > this.height)
			{
				// Only one of M or N holds a half-axis length here; the other is zero.
				M=this.width/2;	
				N=0;			
				R=height/width;
			}
			else
			{
				M=0;
				N=this.height/2;
				R=width/height;
			}
	
			// Layer names containing "Glass" get color 1 under group code 62, and exactly
			// "Internal Grille" gets color 2; other layers carry no color code. LayerName must not
			// be null, because IndexOf is called on it.
			string sTemp="0\nELLIPSE\n8\n" + LayerName + "\n";//Must end in LF
			if(LayerName.IndexOf("Glass")>-1)
				sTemp+="62\n" + 1.ToString() + "\n";//Must end in LF
			else if(LayerName=="Internal Grille")
				sTemp+="62\n" + 2.ToString() + "\n";//Must end in LF

			sb.Append(sTemp);

			// Numbers are written with the invariant culture, so the DXF text always uses a
			// period as its decimal separator.
			System.IFormatProvider dxfFormat=System.Globalization.CultureInfo.InvariantCulture;
			// Group codes 10/20 give the center, 11/21 the major-axis endpoint relative to the
			// center, and 40 the ratio of minor to major axis.
			sb.Append("10" + "\n" + xLoc.ToString(dxfFormat) + "\n20\n" + yLoc.ToString(dxfFormat) + "\n11\n" + M.ToString(dxfFormat) + "\n21\n" + N.ToString(dxfFormat) + "\n40\n" + R.ToString(dxfFormat) + "\n");
		}
		public override bool DrawThisPrimeGraphics(Graphics graph,RenderParams oRP, bool fHot)
		{
			// Smoothing is set on the caller's Graphics and is not restored afterwards.
			if(oRP.UseSmoothing)
				graph.SmoothingMode=SmoothingMode.HighQuality;

			float x,y,w,h,lw;

			w=this.width * oRP.PixelsPerUnitOfMeasurment;
			h=this.height * oRP.PixelsPerUnitOfMeasurment;
			// A zero line width gives a one-pixel pen whatever the scale; any other width is
			// scaled like the geometry.
			lw=this.linewidth==0?1:this.linewidth * oRP.PixelsPerUnitOfMeasurment;

			x=this.p1x * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
			y=this.p1y * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsTop;

			// The vertical position comes from PrimeHelper.ReturnCorrectYPos, given the scaled p1y
			// and the canvas height, minus the ellipse's pixel height and the top margin. The x
			// position only adds the side margin.
			y=new PrimeHelper().ReturnCorrectYPos
				(this.p1y * oRP.PixelsPerUnitOfMeasurment,oRP.TotalCanvasHeight) - h - oRP.MarginPixelsTop;

						
			// The fill is painted before the outline so the outline stays on top; only Color.Empty
			// skips it, so a transparent color that is not Empty still goes through FillEllipse.
			if(fill!=Color.Empty)
				graph.FillEllipse(new SolidBrush(fill),x,y,w,h);

			// The outline color depends on fHot, which maps to the selected or not-selected option
			// that GetDrawingColor resolves with the render params.
			Pen p=new Pen(GetDrawingColor((fHot ? HotOption.IsSelected : HotOption.IsNotSelected ),this.linecolor,oRP),lw);
			p.DashStyle=new PrimeHelper().ReturnDashStyle(this.linestyle);
			graph.DrawEllipse(p,x,y,w,h);

			return true;
		}
		#endregion
		#region XML Serialization
		public override void GetSerialization(XmlWriter myXmlTextWriter)
		{
			System.IFormatProvider iFormatProvider=
				System.Globalization.CultureInfo.InvariantCulture;

			myXmlTextWriter.WriteStartElement("DrawEllipse");
			// The XML version is written as "1", independent of the binary version constant.
			myXmlTextWriter.WriteAttributeString("version","1");
			base.GetSerialization(myXmlTextWriter);
			myXmlTextWriter.WriteStartElement("p1x",null);
			// G9 with the invariant culture writes enough digits for a float to parse back to the
			// same value.
			myXmlTextWriter.WriteAttributeString("value",this.p1x.ToString("G9",iFormatProvider));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("p1y",null);
			myXmlTextWriter.WriteAttributeString("value",this.p1y.ToString("G9",iFormatProvider));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("width",null);
			myXmlTextWriter.WriteAttributeString("value",this.width.ToString("G9",iFormatProvider));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("height",null);
			myXmlTextWriter.WriteAttributeString("value",this.height.ToString("G9",iFormatProvider));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("linewidth",null);
			myXmlTextWriter.WriteAttributeString("value",this.linewidth.ToString("G9",iFormatProvider));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("linecolor",null);
			myXmlTextWriter.WriteAttributeString("value",MyUtility.ConvertColorToString(this.linecolor));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("fill",null);
			myXmlTextWriter.WriteAttributeString("value",MyUtility.ConvertColorToString(this.fill));
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("linestyle",null);
			myXmlTextWriter.WriteAttributeString("value",this.linestyle.ToString());
			myXmlTextWriter.WriteEndElement();
			
			myXmlTextWriter.WriteEndElement();//end of DrawEllipse
		}
		public override void LoadSerialization(XmlNode node)
		{
			base.LoadSerialization(node);
			XmlNode lNode;
			System.IFormatProvider iFormatProvider=
				System.Globalization.CultureInfo.InvariantCulture;

			// A CultureInfo attribute on the node, if present, replaces the invariant culture for
			// parsing the five float values.
			if(node.Attributes!=null)
			{
				lNode=node.Attributes.GetNamedItem("CultureInfo");
				if(lNode!=null)
				{
					iFormatProvider=new System.Globalization.CultureInfo(lNode.Value,true);
				}
			}
			
			lNode=node.SelectSingleNode("p1x");
			this.p1x=float.Parse(	MyUtility.GetAttrValue(lNode,0)
											,iFormatProvider);
			lNode=node.SelectSingleNode("p1y");
			this.p1y=float.Parse(	MyUtility.GetAttrValue(lNode,0)
											,iFormatProvider);
			lNode=node.SelectSingleNode("width");
			this.width=float.Parse(	MyUtility.GetAttrValue(lNode,0)
											,iFormatProvider);
			lNode=node.SelectSingleNode("height");
			this.height=float.Parse(	MyUtility.GetAttrValue(lNode,0)
												,iFormatProvider);
			lNode=node.SelectSingleNode("linewidth");
			this.linewidth=float.Parse(	MyUtility.GetAttrValue(lNode,0)
												,iFormatProvider);
			// The line color loader is given two names, "linecolorname" and "linecolor", while the
			// fill is read by the single name "fill".
			this.linecolor=MyUtility.LoadColorSerialization(node,this.linecolor,"linecolorname","linecolor");
			this.fill=MyUtility.LoadColorSerialization(node,this.fill,"fill", null);

			lNode=node.SelectSingleNode("linestyle");
			// The line style is parsed with the current culture, not iFormatProvider.
			this.linestyle=Int16.Parse(MyUtility.GetAttrValue(lNode,0));
		}
		#endregion
	}//end class DrawEllipse
}
