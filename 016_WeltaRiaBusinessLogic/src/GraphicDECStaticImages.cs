/*
 * Builds a Windows Forms ImageList from one of two embedded resource streams, chosen by the
 * constructor flag, then names each image position so callers can fetch images by key.
 */
using WeltaRia.BusinessLogic.Resources;
#region Usings

using System.Drawing;
using System.Windows.Forms;

#endregion

namespace WeltaRia.BusinessLogic
{
   public class GraphicDECStaticImages
   {
      public GraphicDECStaticImages(bool IsLimitationImages)
      {

         Images = new ImageList();
         // The resource is cast, so it must be an ImageListStreamer; true selects the limitations
         // stream.
         Images.ImageStream = (ImageListStreamer)WeltaRia.BusinessLogic.Resources.Resources.ResourceManager.GetObject(IsLimitationImages ? "imageListStaticLimitations.ImageStream" : "imageListStatic.ImageStream");
         Images.TransparentColor = Color.Transparent;

         if (IsLimitationImages)
         {
            // Keys are assigned by position, so these indexes must match the image order in the
            // limitations stream.
            Images.Images.SetKeyName(0, "Empty.JPG");
            Images.Images.SetKeyName(1, "XPLimitationIcon1.png");
            Images.Images.SetKeyName(2, "XPLimitationIcon2.png");
         }
         else
         {
            // The same positional rule applies here: nine keys, indexes 0 through 8.
            Images.Images.SetKeyName(0, "Empty.JPG");
            Images.Images.SetKeyName(1, "XPTrue.jpg");
            Images.Images.SetKeyName(2, "XPFalse.jpg");
            Images.Images.SetKeyName(3, "XPGrowAsNeeded.jpg");
            Images.Images.SetKeyName(4, "XPKeepSize.jpg");
            Images.Images.SetKeyName(5, "XPLeftFacing.jpg");
            Images.Images.SetKeyName(6, "XPMissingImage.jpg");
            Images.Images.SetKeyName(7, "XPRightFacing.jpg");
            Images.Images.SetKeyName(8, "ComingSoon.jpg");

         }

      }

      public ImageList Images { get; set; }
   }

}
