/*
 * Places a raster image file in the drawing as a rectangle whose corner is X1,Y1 and whose Width
 * and Height are in drawing units. The file-name constructor opens the file from the shared root
 * directory and uses its pixel counts as the size. The other constructor takes the size as given.
 * When drawn, the world rectangle is mapped to canvas pixels with Y flipped. The bitmap comes from
 * a pre-rendered cache keyed by GetHashString, or on a miss is loaded from disk and then cached.
 * File name, position and size go out and come back through three matched paths: ISerializable,
 * XML and a versioned binary format.
 */
using System;
using System.IO;
using System.Text;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.Serialization;
using System.Windows.Media.Imaging;
using System.Xml;
using System.Drawing.Drawing2D;

namespace DorroTo.RenderControl.Primes
{
    /// <summary>
    /// A DrawImage is a ADrawItem that allows one to display an image 
    /// (.bmp,.jpg,.gif, and .png) into the frame.
    /// </summary>
    [Serializable()]
    public class DrawImage : ADrawItems, ISerializable, IComparable
    {
        // ===========================================================================
        #region  Member variables
        // ===========================================================================
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Lower-left corner in drawing units. The drawing code places the image's top edge at Y1
        /// plus Height and flips Y onto the canvas.
        /// </summary>
        private float fP1x;
        private float fP1y;
        /// <summary>
        /// Size in drawing units. The file-name constructor fills it from pixel counts, so a 100 by
        /// 50 pixel image is 100 by 50 units until it is changed.
        /// </summary>
        private float fWidth;
        private float fHeight;
        /// <summary>
        /// Combined with m_sRootDir by ImagePrimeHelper.CombineImagePath each time the file is
        /// opened. It is also the first part of the cache key.
        /// </summary>
        private string m_sFilename;

        /// <summary>
        /// Static, so every DrawImage shares one root directory. Each public constructor passes the
        /// current value and ImageOverRidePath to GetRootDir. The serialization constructor leaves
        /// it untouched.
        /// </summary>
        private static string m_sRootDir;
        // ===========================================================================
        #endregion  Member variables

        // ===========================================================================
        #region Constructors/Destructor
        // ===========================================================================
        // --------------------------------------------------------------
        /// <summary>
        /// Default constructor.  Blank filename.
        /// </summary>
        // --------------------------------------------------------------

        public DrawImage() : this(string.Empty) { }


        // --------------------------------------------------------------
        /// <summary>
        /// Create a DrawImage item for the given file
        /// </summary>
        /// <param name="filename">Image filename</param>
        // --------------------------------------------------------------
        public DrawImage(string filename)
        {
            m_sRootDir = ImagePrimeHelper.GetRootDir(ImageOverRidePath, m_sRootDir);

            m_sFilename = filename;

            // Width and Height stay 0 when the combined path is empty, when the file does not
            // exist, or when ConvertToImage fails to decode it.
            String sFilePath = ImagePrimeHelper.CombineImagePath(m_sRootDir, null, m_sFilename);
            if (!String.IsNullOrEmpty(sFilePath))
            {
                if (System.IO.File.Exists(sFilePath) == true)
                {
                    BitmapImage bi3 = null;
                    if (ConvertToImage(sFilePath, out bi3))
                    {
                        // Pixel counts are taken as drawing units here, with no scaling.
                        fWidth = bi3.PixelWidth;
                        fHeight = bi3.PixelHeight;
                    }
                }
            }
        }



        // --------------------------------------------------------------
        /// <summary>
        /// Create a DrawImage item for the given file, providing a certain pixel height/width
        /// </summary>
        /// <param name="filename">Image filename</param>
        // --------------------------------------------------------------
        public DrawImage(string filename, float pixelHeight, float pixelWidth)
        {
            // Sets the same shared root directory, but the file is not opened. The sizes are used
            // exactly as given.
            m_sRootDir = ImagePrimeHelper.GetRootDir(ImageOverRidePath, m_sRootDir);

            m_sFilename = filename;
            // Note the argument order: height comes before width.
            fHeight = pixelHeight;
            fWidth = pixelWidth;
        }
        // ===========================================================================
        /// <summary>
        /// The serialization constructor.  
        /// This starts with the version of the base class then followed by information required by this class.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="c"></param>
        // ===========================================================================
        private DrawImage(SerializationInfo info, StreamingContext c)
            : base(info, c)
        {
            // The file name, position and size are restored here; data written without the
            // position and size leaves them at 0.
            m_sFilename = (string)info.GetValue("FileName", typeof(string));
            // GetSingle throws when a key is absent. The catch then ends all remaining reads, so
            // every field after the first missing key keeps 0.
            try
            {
                fP1x = info.GetSingle("X1");
                fP1y = info.GetSingle("Y1");
                fWidth = info.GetSingle("Width");
                fHeight = info.GetSingle("Height");
            }
            catch
            {
                // do nothing
            }
        }
        // ===========================================================================
        #endregion Constructors/Destructor


        // ===========================================================================
        #region Member Functions
        // ===========================================================================
        private bool ConvertToImage(string filePath, out BitmapImage ReturnImage)
        {
            // Decodes the file through a read-only FileStream into a WPF BitmapImage. Any
            // exception, such as an unreadable or non-image file, gives false and a null image.
            ReturnImage = null;
            bool fRtn = true;

            try
            {
                ReturnImage = new BitmapImage();
                using (Stream fs = new FileStream(filePath, FileMode.Open, FileAccess.Read))
                {
                    ReturnImage.BeginInit();
                    ReturnImage.StreamSource = fs;
                    ReturnImage.EndInit();
                }
                // Freeze makes the finished bitmap read-only.
                ReturnImage.Freeze();
            }
            catch (System.Exception)
            {
                fRtn = false;
                ReturnImage = null;
            }

            return fRtn;
        }

        // ===========================================================================
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // FileName, X1, Y1, Width and Height use the key names the serialization constructor
            // reads back.
            info.AddValue("DrawOrder", this.DrawOrder);
            info.AddValue("FileName", this.m_sFilename);
            info.AddValue("X1", fP1x);
            info.AddValue("Y1", fP1y);
            info.AddValue("Width", fWidth);
            info.AddValue("Height", fHeight);
        }

        public override RectangleF GetThisPrimeRect()
        {
            // The bounds start at fP1x and fP1y, so the drawn image uses the stored position.
            return new RectangleF(fP1x, fP1y, fWidth, fHeight);
        }

        /// <summary>
        /// Writes nothing, so images do not appear in DXF output.
        /// </summary>
        public override void DrawThisPrimeDXF(ref StringBuilder sb, string LayerName)
        {
        }

        public override bool DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, bool fHot)
        {
            // Always returns true, even when no bitmap could be found or loaded. The first block
            // builds pathSharp from a pixel rectangle; the second computes rectRenderImage, where
            // the bitmap is placed.
            if (oRP.UseSmoothing == true)
                graph.SmoothingMode = SmoothingMode.HighQuality;

            float fPixelWidth = Width * oRP.PixelsPerUnitOfMeasurment;
            float fPixelHeight = Height * oRP.PixelsPerUnitOfMeasurment;
            float fOriginXPixel = (oRP.Origin.X) * oRP.PixelsPerUnitOfMeasurment;
            float fOriginYPixel = (oRP.Origin.Y) * oRP.PixelsPerUnitOfMeasurment;
            float x, y;

            x = fP1x * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
            y = new PrimeHelper().ReturnCorrectYPos((fP1y * oRP.PixelsPerUnitOfMeasurment), oRP.TotalCanvasHeight) - fPixelHeight - oRP.MarginPixelsTop;

            // Pixel rectangle shifted by the origin. It becomes pathSharp, which is handed to
            // DoDrawImage together with the image.
            Rectangle rctRendering = new Rectangle( (int)(x - fOriginXPixel), (int) (y + fOriginYPixel), (int) fPixelWidth, (int) fPixelHeight);

            System.Drawing.Drawing2D.GraphicsPath pathSharp = new System.Drawing.Drawing2D.GraphicsPath();
            pathSharp.AddRectangle(rctRendering);
            // Stroking with a transparent pen leaves no visible outline.
            System.Drawing.Pen penTransparent = new Pen(Color.Transparent);
            graph.DrawPath(penTransparent, pathSharp);
            
            // Actual Rendering
            RectangleF rectWorldUnits = this.GetThisPrimeRect();
            // Example: margin 10, X 5, origin 0, 4 pixels per unit gives x1 30. With canvas height
            // 400, top margin 10, Y 5 and Height 20, y1 is 400 − 10 − 20 − 80 = 290, the top pixel
            // row.
            float x1 = oRP.MarginPixelsSide + ((rectWorldUnits.X - oRP.Origin.X) * oRP.PixelsPerUnitOfMeasurment);
            float y1 = oRP.TotalCanvasHeight - oRP.MarginPixelsTop - ((rectWorldUnits.Y - oRP.Origin.Y) * oRP.PixelsPerUnitOfMeasurment);
            y1 = y1 - (rectWorldUnits.Height * oRP.PixelsPerUnitOfMeasurment);

            RectangleF rectRenderImage = new RectangleF(x1, y1, rectWorldUnits.Width * oRP.PixelsPerUnitOfMeasurment, rectWorldUnits.Height * oRP.PixelsPerUnitOfMeasurment);

            // The key holds file name and size, so images with the same file and size share one
            // cached bitmap for these render parameters.
            var PreRenderedImage = ImageCacheHelper.GetPrerenderedImage(oRP, this.GetHashString());
            if (PreRenderedImage != null)
            {
                // The cached bitmap is disposed once it has been drawn.
                using (PreRenderedImage)
                {
                    PrimeHelper.DoDrawImage(PreRenderedImage, graph, rectRenderImage, pathSharp);
                }
            }
            else
            // Prerendered image not found.
            {
                String sFilePath = ImagePrimeHelper.CombineImagePath(m_sRootDir, null, m_sFilename);
                // A null result from GetImage draws nothing and caches nothing.
                using (Bitmap bmpRendered = ImageCacheHelper.GetImage(oRP, sFilePath))
                {
                    if (bmpRendered != null)
                    {
                        // The image is drawn first and then saved under the same key, so the next
                        // draw takes the cached branch. bmpRendered is disposed when the using
                        // block ends.
                        PrimeHelper.DoDrawImage(bmpRendered, graph, rectRenderImage, pathSharp);

                        // Go Cache pre-rendered image.
                        ImageCacheHelper.SavePrerenderedImage(oRP, this.GetHashString(), bmpRendered);
                    }
                }
            }

            return true;
        } // DrawThisPrimeGraphics

        #region Overriden Functions
        public override PrimeTypes PrimeType
        {
            get { return PrimeTypes.DrawImage; }
        }

        // ===========================================================================
        /// <summary>
        /// Implement CompareTo to determine equality
        /// </summary>
        /// <param name="obj">Object being tested</param>
        /// <returns>0 if the two objects are equal. -1 if they are not</returns>
        // ===========================================================================
        public int CompareTo(Object obj)
        {
            // Tests equality only. Any DrawImage with the same file name gives 0, whatever its
            // position or size. Everything else gives −1, so no ordering is defined.
            int iRtn = 0;
            if (obj is DrawImage)
            {
                if (((DrawImage)obj).m_sFilename != m_sFilename)
                {
                    iRtn = -1;
                }
            }
            else
                iRtn = -1;

            return iRtn;
        }
        //---------------------------------------------------------------
        /// <summary>
        /// CLONE:  Create a new DrawImage from an existing one
        /// </summary>
        /// <returns>New Prime (DrawImage)</returns>
        //---------------------------------------------------------------
        public override object Clone()
        {

            // The default constructor goes through the file-name constructor with an empty name,
            // so no file is opened. File name, position and size are then copied, and the copy is
            // passed to FillClone.
            DrawImage newDrawImage = new DrawImage();
            newDrawImage.m_sFilename = this.m_sFilename;
            newDrawImage.X1 = this.X1;
            newDrawImage.Y1 = this.Y1;
            newDrawImage.Height = this.Height;
            newDrawImage.Width = this.Width;

            FillClone(newDrawImage);

            return newDrawImage;
        }
        #endregion

        #region Render Helpers
        public static string ImageOverRidePath
        {
            get
            {
                // Read from DrawRegion.RegionImage so that both use one override path. GetRootDir
                // receives it on every public construction.
                return DrawRegion.RegionImage.ImageOverRidePath;
            }
        }
        #endregion Render Helpers

        #region Properties
        public override float X1
        {
            get
            {
                return fP1x; 
            }
            set
            {
                fP1x = value; 
            }
        }

        public override float Y1
        {
            get
            {
                return fP1y; 
            }
            set
            {
                fP1y = value; 
            }
        }

        public override float X2
        {
            get
            {
                // Derived from the corner and size; for example, X1 2 and Width 3 give 5. The
                // setter throws, so change the size through Width.
                return fP1x + fWidth;
            }
            set
            {
                throw new NotSupportedException("DrawImage does not support setting X2"); 
            }
        }

        public override float Y2
        {
            get
            {
                // Derived in the same way from Y1 plus Height. The setter throws, so change the
                // size through Height.
                return fP1y + fHeight;
            }
            set
            {
                throw new NotSupportedException("DrawImage does not support setting Y2"); 
            }
        }

        public float Width
        {
            get
            {
                return fWidth;
            }
            set
            {
                fWidth = value;
            }
        }

        public float Height
        {
            get
            {
                return fHeight;
            }
            set
            {
                fHeight = value;
            }
        }
        #endregion Properties

        public string GetHashString()
        {
            // Cache key for the pre-rendered image, for example "a.png;100;50". A new size
            // produces a new key, so a resized image is rendered again rather than taken from the
            // old entry.
            return this.m_sFilename + ";" + this.Width + ";" + this.Height;
        }

        public override void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // G9 keeps enough digits for a float to round-trip, and the invariant culture fixes
            // the decimal mark as a period.
            string sFormat = "G9";
            System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("DrawImage");
            myXmlTextWriter.WriteAttributeString("version", "1");

            // The base data is written inside the DrawImage element, before this class's child
            // elements.
            base.GetSerialization(myXmlTextWriter);

            myXmlTextWriter.WriteStartElement("filename");
            myXmlTextWriter.WriteAttributeString("value", m_sFilename);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("x1");
            myXmlTextWriter.WriteAttributeString("value", fP1x.ToString(sFormat, provider));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("y1");
            myXmlTextWriter.WriteAttributeString("value", fP1y.ToString(sFormat, provider));
            myXmlTextWriter.WriteEndElement();

            /* float */
            myXmlTextWriter.WriteStartElement("width");
            myXmlTextWriter.WriteAttributeString("value", fWidth.ToString(sFormat, provider));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("height");
            myXmlTextWriter.WriteAttributeString("value", fHeight.ToString(sFormat, provider));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        public override void LoadSerialization(XmlNode node)
        {
            base.LoadSerialization(node);

            System.Xml.XmlNode nd;
            string sTemp;
            System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;

            nd = node.SelectSingleNode("filename");
            this.m_sFilename = MyUtility.GetAttrValue(nd, 0);

            // Each number is tried first in the invariant culture, as GetSerialization writes it,
            // and then in the current culture. If both attempts fail, TryParse leaves the field at
            // 0.
            sTemp = MyUtility.GetAttrValue(node.SelectSingleNode("x1"), 0);
            if (float.TryParse(sTemp, System.Globalization.NumberStyles.Any, provider, out fP1x) == false)
                float.TryParse(sTemp, out fP1x);

            sTemp = MyUtility.GetAttrValue(node.SelectSingleNode("y1"), 0);
            if (float.TryParse(sTemp, System.Globalization.NumberStyles.Any, provider, out fP1y) == false)
                float.TryParse(sTemp, out fP1y);
            
            sTemp = MyUtility.GetAttrValue(node.SelectSingleNode("width"), 0);
            if (float.TryParse(sTemp, System.Globalization.NumberStyles.Any, provider, out fWidth) == false)
                float.TryParse(sTemp, out fWidth);

            sTemp = MyUtility.GetAttrValue(node.SelectSingleNode("height"), 0);
            if (float.TryParse(sTemp, System.Globalization.NumberStyles.Any, provider, out fHeight) == false)
                float.TryParse(sTemp, out fHeight);
        }


        /// <summary>
        /// Layout is version, file name, X1, Y1, Width, Height. LoadBinarySerialization reads them
        /// back in the same order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.m_sFilename);
            
            writer.Write(fP1x);
            writer.Write(fP1y);
            writer.Write(fWidth);
            writer.Write(fHeight);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Only the exact version 1 is accepted. Any other value throws before a field is read.
            short iBVer = reader.ReadOptimizedInt16();

            if (iBVer != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.m_sFilename = reader.ReadString();
            fP1x = reader.ReadSingle();
            fP1y = reader.ReadSingle();
            fWidth = reader.ReadSingle();
            fHeight = reader.ReadSingle();

            // A nested call leaves the reader open for the caller that owns it.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
        // ===========================================================================
        #endregion Member Functions

    }
}
