/*
 * Draws the given prime containers with RenderDrawing onto a new bitmap of the requested size and
 * returns that bitmap as a Base64-encoded PNG string.
 */
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using DorroTo.RenderControl;

namespace ZALDETIA.IInvoiceCreator
{
    public class QPIHelper
    {
        public static string PrimesToBase64(ArrayList oPCS, int ResolutionWidth, int ResolutionHeight)
        {
            //create Drawing class
            RenderDrawing oDwg = new RenderDrawing();
            oDwg.PrimeContainers = oPCS;

            Bitmap newImg = new Bitmap(ResolutionWidth, ResolutionHeight);
            Graphics g = Graphics.FromImage(newImg);

            // Passing the bitmap's own size makes the drawing cover the whole image.
            oDwg.DrawOnMe(g, newImg.Width, newImg.Height, true, true);

            Image img = newImg;
            MemoryStream AlgImageMemStream = new MemoryStream();
            img.Save(AlgImageMemStream, System.Drawing.Imaging.ImageFormat.Png);
            // ToArray copies the entire stream regardless of position, so no rewind is needed
            // after Save.
            string base64RepresentationOfAlgebrimage = Convert.ToBase64String(AlgImageMemStream.ToArray());

            return base64RepresentationOfAlgebrimage;

        }
    }
}
