/*
 * Represents a float point with an optional description, orders points by X and then by Y, and
 * converts a point to and from a small XML document. Writing always uses the invariant culture.
 * Reading also accepts a CultureInfo attribute on the root's first child. PointMaker bundles a
 * point with a Mull and a split flag, and these are fixed after construction.
 */
using System;
using System.Collections;
using System.Xml;
using System.Globalization;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	public class PointComparer: System.Collections.IComparer
	{
		/// <summary>
		/// Both arguments must be Points, or the casts throw InvalidCastException. Y is consulted
		/// only when X compares equal, so (1,5) sorts before (2,0).
		/// </summary>
		public int Compare(Object obj1, System.Object obj2)
		{
			Point pt1 = (Point) obj1;
			Point pt2 = (Point) obj2;
            int iXComparisonResult = Geometry.CompareFloat(pt1.X,pt2.X);
            if (iXComparisonResult == 0)
            {
                return Geometry.CompareFloat(pt1.Y,pt2.Y);
            }
            else
            {
                return Geometry.CompareFloat(pt1.X,pt2.X);
            }
		}
	}

	/// <summary>
	/// Summary description for Point.
	/// </summary>
	public class Point: System.MarshalByRefObject
	{
		private const int SerializationVersion = 1;
		private float x;
		private float y;

		public Point()
		{
		}
		public Point(float X, float Y):this(X,Y,string.Empty)
		{
		}
		public Point(float X, float Y, string description)
		{
			x = X;
			y = Y;
            this.Description = description;
		}
		public override object InitializeLifetimeService()
		{
			return null;
		}
		public float X
		{
			get{return x;}
			set{x = value;}
		}
		public float Y
		{
			get{return y;}
			set{y = value;}
		}
        public string Description { get; set; }
        public Point CloneMe()
        {
            return new Point(x,y,Description);
        }

		public string GetSerialization()
		{
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            System.Xml.XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            System.Xml.XmlWriter writer = XmlWriter.Create(sb, settings);
            
            // The invariant culture keeps the decimal separator fixed, so 1.5 is written as "1.5"
            // even where the current culture uses a comma.
            IFormatProvider oCulture = CultureInfo.InvariantCulture;
			writer.WriteStartElement("Point");
            writer.WriteAttributeString("Version", 1.ToString());


			writer.WriteStartElement("X");
			// WriteRaw emits the number text unescaped. Description goes through WriteString
			// instead, which escapes it.
			writer.WriteRaw(x.ToString(oCulture));
			writer.WriteEndElement();
			
			writer.WriteStartElement("Y");
            writer.WriteRaw(y.ToString(oCulture));
			writer.WriteEndElement();
            
            writer.WriteStartElement("Description");
            writer.WriteString(this.Description);
            writer.WriteEndElement();

			writer.WriteEndElement(); //end Point
            // Flushing and closing before reading the StringBuilder makes sure all buffered
            // output, including end tags, has reached it.
            writer.Flush();
            writer.Close();
            
            string retVal = sb.ToString();
            return retVal;
		}
		public void LoadSerialization(string sXML)
		{
		
			XmlDocument xmldoc = new XmlDocument();
			xmldoc.LoadXml(sXML);
			XmlNode n = xmldoc.DocumentElement;

            IFormatProvider oCulture = CultureInfo.InvariantCulture;
            // For XML written by GetSerialization, the first child is the X element, which has no
            // CultureInfo attribute, so the invariant culture stays in effect.
            XmlNode att = n.FirstChild;
            //evolution 13242
            try
            {
                // If the first child is missing or the culture name is unknown, the exception is
                // swallowed and the invariant culture is kept.
                for (int i = 0; i < att.Attributes.Count; i++)
                {
                    if (att.Attributes[i].Name == "CultureInfo")
                    {
                        oCulture = new CultureInfo(att.Attributes[i].Value, true);
                    }                
                }
            }
            catch
            { 
              // Ignore issues here - probably do not have a Culture specified 
            }
            // A missing X or Y element throws NullReferenceException, and unparsable text throws
            // FormatException. Neither is caught here.
            x = float.Parse(n.SelectSingleNode("X").InnerText,oCulture);
            y = float.Parse(n.SelectSingleNode("Y").InnerText,oCulture);
            // A missing Description element leaves the current description unchanged.
            XmlNode node = n.SelectSingleNode("Description");
            if (node != null)
            {
                this.Description = node.InnerText;                
            }
		}
	}

    public class PointMaker
    {
        Point m_oP;
        Mull m_oM;
        bool m_SplitMull;
        public PointMaker(Point Pt)
        {
            m_oP = Pt;
            m_oM = null;
            m_SplitMull = false;
        }
        public PointMaker(Point Pt, Mull M, bool SplitMull)
        {
            m_oP = Pt;
            m_oM = M;
            m_SplitMull = SplitMull;
        }
        public Point Point { get { return this.m_oP; } }
        public Mull Mull { get { return this.m_oM; } }
        public bool SplitMull { get { return this.m_SplitMull; } }
    }
}
