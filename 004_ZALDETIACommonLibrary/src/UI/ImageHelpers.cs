/*
 * Produces bitmaps for line items, favorites and files. CreateImage returns a frozen WPF
 * BitmapImage. It uses a line item's stored picture when one exists, and otherwise renders the
 * special-order or standard serialized drawing primes through RenderDrawing. While rendering, it
 * swaps the static RegionImage.ImageOverRidePath and restores it in a finally block. DrawImage
 * converts a prime stream, optionally sizes the output through ScaleImage, and renders it to a
 * GDI+ Bitmap. GetImage and LoadImage round-trip images through byte arrays. GetImageForFile asks
 * the Windows shell for a thumbnail using FileSystemHelper's COM declarations.
 */
using System;
using System.IO;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Imaging;

namespace ZALDETIA.CommonLibrary.UI
{
    public static class ImageHelpers
    {
        /// <summary>
        /// hasBlankImage is true only when no source exists, in which case null is returned, or
        /// when the drawing converted to no containers. A stored image never sets it.
        /// </summary>
        public static BitmapImage CreateImage(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster, int imageSize, bool hideDimensions, bool hideText, int margin, System.Drawing.Color backColor, bool allowLIMDrawingImportForSpecialOrder, string vendorImageOverridePath, bool useWireFrameForImage, out bool hasBlankImage, bool resizeImage)
        {
            BitmapImage result = new BitmapImage();
            result.BeginInit();
            MemoryStream stream = new MemoryStream();
            Bitmap image = null;
            // The override path is static and shared by every render, so its value is saved here
            // and put back in finally, even on the early null return.
            string previousImageOverRidePath = DorroTo.RenderControl.Primes.DrawRegion.RegionImage.ImageOverRidePath;
            hasBlankImage = false;
            try
            {
                if (lineItemMaster.Image != null)
                {
                    // Calls the namespace-level ImageHelpers, not this class, to place the stored
                    // picture in an imageSize by imageSize square on backColor.
                    image = ZALDETIA.CommonLibrary.ImageHelpers.CreateFixedSizeImage(lineItemMaster.GetImage(), imageSize, imageSize, backColor);
                }
                else
                {
                    Stream serializedDrawingPrimes = null;
                    // The special-order drawing wins when the line item reports one, or when
                    // import is allowed and the native special-unit data is non-empty.
                    if (lineItemMaster.HasSpecialOrderDrawing() || (allowLIMDrawingImportForSpecialOrder && lineItemMaster.SpecialUnitDrawingNative != null && lineItemMaster.SpecialUnitDrawingNative.Length > 0))
                    {
                        serializedDrawingPrimes = lineItemMaster.SpecialUnitDrawing;
                    }
                    else if (lineItemMaster.SerializedDrawingPrimesNative != null && lineItemMaster.SerializedDrawingPrimesNative.Length > 0)
                    {
                        serializedDrawingPrimes = lineItemMaster.SerializedDrawingPrimes;
                    }
                    else
                    {               
                            hasBlankImage = true;
                            return null;
                    }

                    // Only a non-null path replaces the override for this render.
                    if (vendorImageOverridePath != null)
                    {
                        DorroTo.RenderControl.Primes.DrawRegion.RegionImage.ImageOverRidePath = vendorImageOverridePath;
                    }

                    RenderDrawing oRC = new RenderDrawing();
                    oRC.RemoveLeadingSpace = true;
                    oRC.HideDimensions = hideDimensions;
                    oRC.Margin = margin;
                    oRC.HideTextPrimes = hideText;
                    oRC.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(serializedDrawingPrimes);

                    int newHeight = imageSize, newWidth = imageSize;

                    // Any non-empty size from CalculateCanvasSize replaces both dimensions. An
                    // empty Size keeps the square imageSize by imageSize.
                    if (resizeImage)
                    {
                        System.Drawing.Size imageSizeTemp = oRC.CalculateCanvasSize(imageSize, imageSize);
                        if (!imageSizeTemp.IsEmpty)
                        {
                            newHeight = imageSizeTemp.Height;
                            newWidth = imageSizeTemp.Width;
                        }
                    }

                    image = new Bitmap(newWidth, newHeight);
                    try
                    {
                        // Rendering errors are swallowed, leaving the new bitmap as created. The
                        // blank flag below depends only on whether conversion produced containers.
                        oRC.DrawOnMe(Graphics.FromImage(image), newWidth, newHeight, true, useWireFrameForImage);
                    }
                    catch { }

                    hasBlankImage = oRC.PrimeContainers == null || oRC.PrimeContainers.Count == 0;
                }

            }
            finally
            {
                DorroTo.RenderControl.Primes.DrawRegion.RegionImage.ImageOverRidePath = previousImageOverRidePath;
            }

            image.Save(stream, ImageFormat.Png);
            // Rewound so BitmapImage decodes from the start. Freeze then makes the result
            // read-only and usable from other threads.
            stream.Position = 0;

            result.StreamSource = stream;
            result.EndInit();
            result.Freeze();

            return result;
        }

        /// <summary>
        /// Gets a serialized blob of bytes that represent the thumb nail
        /// </summary>
        public static bool GetImage(System.Drawing.Image SourceImage, out byte[] SerializedData)
        {
            using (MemoryStream ms = new MemoryStream())
            {
                SerializedData = null;
                try
                {
                    // The image is encoded as PNG when ImageSerializationHelpers reports its flags
                    // require it, otherwise as JPEG. Any failure, including a null SourceImage,
                    // returns false with SerializedData null.
                    if (ImageSerializationHelpers.ImageRequiresPNG(SourceImage.Flags))
                    {
                        SourceImage.Save(ms, ImageFormat.Png);
                    }
                    else
                    {
                        SourceImage.Save(ms, ImageFormat.Jpeg);
                    }
                    SerializedData = ms.ToArray();
                    return true;
                }
                catch
                {
                }
            }
            return false;
        }
        /// <summary>
        /// Gets an Image object given a byte[] of serializaed image data
        /// </summary>
        public static bool LoadImage(byte[] RawData, out System.Drawing.Image SourceImage)
        {
            SourceImage = null;
            try
            {
                MemoryStream ms = new MemoryStream(RawData, 0, RawData.Length);
                ms.Write(RawData, 0, RawData.Length);
                // Image.FromStream needs its stream open for the image's lifetime, so ms is not
                // disposed. Null or undecodable RawData is caught and returns false with
                // SourceImage null.
                SourceImage = System.Drawing.Image.FromStream(ms, true);
                return true;
            }
            catch { }
            return false;
        }

        public static BitmapSource GetImageForFile(string AbsolutePath, System.Drawing.Size Size, bool ResizeToFit)
        {
            BitmapSource ret = null;
            FileSystemHelper.IShellItem2 shellItemImage;
            Guid guid = FileSystemHelper.IID_IShellItem2;
            int hr = FileSystemHelper.SHCreateItemFromParsingName(AbsolutePath, IntPtr.Zero, ref guid, out shellItemImage);
            // A non-negative HRESULT counts as success for creating the shell item. Any failure
            // leaves ret null.
            if (shellItemImage != null && hr >= 0)
            {
                IntPtr hbitmap;
                // ResizeToFit asks the shell to shrink the image to Size. Otherwise BiggerSizeOk
                // lets it return a larger image.
                FileSystemHelper.SIIGBF flags = ResizeToFit ? FileSystemHelper.SIIGBF.ResizeToFit : FileSystemHelper.SIIGBF.BiggerSizeOk;
                // The cast performs a COM QueryInterface for the image factory on the same shell
                // item.
                hr = ((FileSystemHelper.IShellItemImageFactory)shellItemImage).GetImage(Size, flags, out hbitmap);
                // Only S_OK is accepted, so other success codes produce no bitmap.
                if (hr == 0)
                {
                    try
                    {
                        ret = Imaging.CreateBitmapSourceFromHBitmap(hbitmap, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions());
                    }
                    finally
                    {
                        // CreateBitmapSourceFromHBitmap copies the pixels without taking
                        // ownership, so the HBITMAP is deleted here even if the copy throws.
                        UIHelper.DeleteObject(hbitmap);
                    }

                }
            }
            return ret;
        }

        /// <summary>
        /// This wrapper and the next forward to ImageSerializationHelpers unchanged.
        /// </summary>
        public static bool GetImageSerialization(System.Drawing.Image SourceImage, ref string SerializedData)
        {
            return ImageSerializationHelpers.GetImageSerialization(SourceImage, ref SerializedData);
        }

        public static bool LoadImageSerialization(string RawData, ref System.Drawing.Image SourceImage)
        {
            return ImageSerializationHelpers.LoadImageSerialization(RawData, ref SourceImage);
        }

        /// <summary>
        /// Computes the output pixel size for a drawing. With bNoScale and positive picture
        /// dimensions, it fits the drawing to the picture and writes the chosen scale back. Without
        /// bNoScale, it applies the caller's scaling factors.
        /// </summary>
        public static void ScaleImage(DorroTo.RenderControl.RenderDrawing oRC, bool bNoScale, float fPictureHeight, float fPictureWidth, Int32 iImagePPI, int iResolutionHeight, int iResolutionWidth, ref float fImageScalingHeight, ref float fImageScalingWidth, ref int iNewHeight, ref int iNewWidth)
        {
            float iDrawingWidth = 0, iDrawingHeight = 0;

            // Bounds start at zero, so the origin is always inside them. For example, container
            // limits spanning X 2 to 10 give minX 0, maxX 10 and a width of 10.
            float minX = 0;
            float maxX = 0;
            float minY = 0;
            float maxY = 0;

            foreach (DorroTo.RenderControl.Primes.PrimeContainer oPC in oRC.PrimeContainers)
            {
                if (oPC.Limits.X < minX)
                {
                    minX = oPC.Limits.X;
                }

                if (oPC.Limits.X + oPC.Limits.Width > maxX)
                {
                    maxX = oPC.Limits.X + oPC.Limits.Width;
                }

                if (oPC.Limits.Y < minY)
                {
                    minY = oPC.Limits.Y;
                }

                if (oPC.Limits.Y + oPC.Limits.Height > maxY)
                {
                    maxY = oPC.Limits.Y + oPC.Limits.Height;
                }
            }

            iDrawingWidth = System.Math.Abs(maxX - minX);
            iDrawingHeight = System.Math.Abs(maxY - minY);

            try
            {
                if (bNoScale)
                {
                    // With non-positive picture dimensions nothing is assigned, and the ref
                    // outputs keep the caller's values.
                    if (fPictureWidth > 0 && fPictureHeight > 0)
                    {
                        // fit image on picture box
                        float iPictureHeight = ((PrimeContainer)oRC.PrimeContainers[0]).Limits.Height;
                        float iPictureWidth = ((PrimeContainer)oRC.PrimeContainers[0]).Limits.Width;

                        // The first container's limits are used for an axis only when the overall
                        // bounds on that axis come out as zero.
                        if (iDrawingWidth > 0)
                        {
                            iPictureWidth = iDrawingWidth;
                        }
                        if (iDrawingHeight > 0)
                        {
                            iPictureHeight = iDrawingHeight;
                        }

                        // Height sets the scale unless the drawing is wider than tall. Example:
                        // picture 4 by 3, drawing 8 by 2, PPI 96, margin 5. The drawing is wider,
                        // so the scale is 4/8 = 0.5, giving height 0.5·2·96+10 = 106 and width
                        // 0.5·8·96+10 = 394.
                        float fScale = fPictureHeight / iPictureHeight;

                        if (iPictureWidth > iPictureHeight)
                        {
                            fScale = fPictureWidth / iPictureWidth;  // only scale image to the width of picturebox
                        }

                        fImageScalingHeight = fScale;
                        fImageScalingWidth = fScale;

                        iNewHeight = Convert.ToInt32((fScale * iPictureHeight * iImagePPI) + (oRC.Margin * 2));

                        iNewWidth = Convert.ToInt32((fScale * iPictureWidth * iImagePPI) + (oRC.Margin * 2));
                    }
                }
                else
                {
                    float iPictureHeight = ((PrimeContainer)oRC.PrimeContainers[0]).Limits.Height;
                    float iPictureWidth = ((PrimeContainer)oRC.PrimeContainers[0]).Limits.Width;

                    if (iDrawingWidth > 0)
                    {
                        iPictureWidth = iDrawingWidth;
                    }
                    if (iDrawingHeight > 0)
                    {
                        iPictureHeight = iDrawingHeight;
                    }


                    // The margin is added for both sides of each axis after scaling.
                    iNewHeight = System.Convert.ToInt32(iPictureHeight * fImageScalingHeight * iImagePPI) + (oRC.Margin * 2);

                    iNewWidth = System.Convert.ToInt32(iPictureWidth * fImageScalingWidth * iImagePPI) + (oRC.Margin * 2);
                }
            }
            catch
            {
            }


            // Exceptions above, such as indexing an empty container list, are swallowed. Sizes of
            // 20 pixels or less are then rebuilt from the union of every prime rectangle in the
            // containers and their layers. The union starts from an empty rectangle at the origin.
            if (iNewHeight <= 20 || iNewWidth <= 20)
            {

                System.Drawing.RectangleF refUnionRect;
                refUnionRect = new System.Drawing.RectangleF();

                foreach (PrimeContainer oPC in oRC.PrimeContainers)
                {
                    foreach (IDrawItems oDrawItem in oPC.oPrimes)
                    {

                        refUnionRect = System.Drawing.RectangleF.Union(refUnionRect, oDrawItem.GetThisPrimeRect());
                    }

                    foreach (LayerContainer oLC in oPC.oLayers)
                    {
                        foreach (IDrawItems oDrawItem in oLC.oPrimes)
                        {
                            refUnionRect = System.Drawing.RectangleF.Union(refUnionRect, oDrawItem.GetThisPrimeRect());
                        }
                    }
                }

                if (iNewHeight <= 20)
                {
                    // When the union at PPI exceeds 20 pixels, the size is recomputed with the
                    // current scale plus margins. Otherwise a size below 20 falls back to 100, or
                    // to the resolution if that is larger, and exactly 20 stays. Example: height
                    // 12 with union height 0.1 at 96 PPI gives 9.6, so the height becomes 100, or
                    // 300 if iResolutionHeight is 300.
                    if (refUnionRect.Height * iImagePPI > 20)
                    {
                        iNewHeight = oRC.Margin * 2 + System.Convert.ToInt32(refUnionRect.Height * fImageScalingHeight * iImagePPI);
                    }
                    else if (iNewHeight < 20)
                    {
                        iNewHeight = 100;
                        if (iResolutionHeight > iNewHeight)
                        {
                            iNewHeight = iResolutionHeight;
                        }
                    }
                }

                if (iNewWidth <= 20)
                {
                    // The width follows the same rules as the height.
                    if (refUnionRect.Width * iImagePPI > 20)
                    {
                        iNewWidth = oRC.Margin * 2 + System.Convert.ToInt32(refUnionRect.Width * fImageScalingWidth * iImagePPI);
                    }
                    else if (iNewWidth < 20)
                    {
                        iNewWidth = 100;
                        if (iResolutionWidth > iNewWidth)
                        {
                            iNewWidth = iResolutionWidth;
                        }
                    }
                }
            }
        }

        public static void ScaleImage(DorroTo.RenderControl.RenderDrawing oRC, float fScalingFactor, Int32 iImagePPI, int iResolutionHeight, int iResolutionWidth, ref int iNewHeight, ref int iNewWidth)
        {

            // Takes the non-fitting path with one factor for both axes. The picture dimensions are
            // passed as zero because that branch ignores them.
            ScaleImage(oRC, false, 0, 0, iImagePPI, iResolutionHeight, iResolutionWidth, ref fScalingFactor, ref fScalingFactor, ref iNewHeight, ref iNewWidth);
        }

        /// <summary>
        /// Returns null when conversion yields no containers. Otherwise it returns a bitmap at the
        /// given size, or at ScaleImage's size when bNeedScale is set.
        /// </summary>
        public static System.Drawing.Bitmap DrawImage(System.IO.Stream oSerializedDrawingPrimes, Int32 iImagePPI, int iImageHeight, int iImageWidth, bool bNeedScale, float fScalingFactor, int iResolutionHeight, int iResolutionWidth, bool UseWireFrame, bool hideDimensions)
            {
                DorroTo.RenderControl.RenderDrawing oRC = new DorroTo.RenderControl.RenderDrawing();
            oRC.HideDimensions = hideDimensions;
            oRC.HideTextPrimes = false;
            oRC.WireOnly = UseWireFrame;
            oRC.BlackOnWhite = true;
            oRC.ImagePPI = iImagePPI;

            try
            {
                // Conversion errors are written to error.log in the current directory, replacing
                // its contents.
                oRC.PrimeContainers = new DorroTo.RenderControl.Primes.PrimeConverter().ConvertStreamToPrimes(oSerializedDrawingPrimes);
            }
            catch (Exception ex)
            {
                System.IO.StreamWriter sw = new System.IO.StreamWriter("error.log");
                sw.WriteLine(ex.Message + ex.StackTrace);
                sw.Close();
            }

            if (oRC.PrimeContainers == null || oRC.PrimeContainers.Count == 0)
            {
                return null;
            }

            if (bNeedScale && oRC.PrimeContainers != null && oRC.PrimeContainers.Count > 0)
            {
                ScaleImage(oRC, fScalingFactor, iImagePPI, iResolutionHeight, iResolutionWidth, ref iImageHeight, ref iImageWidth);
            }


            Bitmap image = new Bitmap(iImageWidth, iImageHeight);

            try
            {
                // A failed render is logged the same way, and the bitmap is still returned.
                oRC.DrawOnMe(Graphics.FromImage(image), image.Width, image.Height, true, oRC.WireOnly);

                System.IO.MemoryStream sw = new System.IO.MemoryStream();
                image.Save(sw, ImageFormat.Png);
                sw.Close();
                sw = null;
            }
            catch (Exception ex)
            {
                System.IO.StreamWriter sw = new System.IO.StreamWriter("error.log");
                sw.WriteLine(ex.Message + ex.StackTrace);
                sw.Close();
            }

            return image;
        }

        public static Stream CreateImage(Favorite favorite)
        {
            // Casts the line item's serialized drawing to MemoryStream and renders it as BMP at
            // the favorite's stored width and height.
            return CreateImage((MemoryStream)favorite.LineItemMaster.SerializedDrawingPrimes, ImageFormat.Bmp, favorite.ImageWidth, favorite.ImageHeight);
        }

        private static Stream CreateImage(MemoryStream draw, ImageFormat format, Int32 imageWidth, int imageHeight)
        {
            MemoryStream stream = new MemoryStream();
            RenderDrawing renderDrawing = new RenderDrawing();
            renderDrawing.PrimeContainers = new PrimeConverter().ConvertStreamToPrimes(draw);
            Bitmap image = new Bitmap(imageWidth, imageHeight);
            renderDrawing.DrawOnMe(Graphics.FromImage(image), imageWidth, imageHeight, true, renderDrawing.WireOnly);
            Bitmap newBitmap = new Bitmap(image);
            // The render is copied into a new Bitmap before saving. The returned stream is left
            // positioned after the written data, so a reader must seek to 0 first.
            newBitmap.Save(stream, format);

            return stream;
        }
    }
}
