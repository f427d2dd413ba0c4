using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Client code should pass an image read from the local or 
    /// web drawings directory to the image property of the current
    /// Zoomable image, using this method.  The Web or Local directory
    /// check should be made in the client code.
    /// </summary>
    internal delegate void SetCombinedConfiguratorAnswerImageDelegate(
        BitmapImage Image, bool ForInfoLinkImage);
}
