// Stand-in for WPF's PresentationCore (a renderer, not had under Mono): the image classes that the application object's
// line item image cache (005 LineItemAndLineItemMasterImagesList) holds, so the quote control and the main window that
// create it load. An image keeps its source; nothing is decoded, frozen or drawn.
using System;

namespace System.Windows.Media
{
    public abstract class ImageSource
    {
        public void Freeze()
        {
        }
    }
}

namespace System.Windows.Media.Imaging
{
    public abstract class BitmapSource : ImageSource
    {
    }

    public class BitmapImage : BitmapSource
    {
        public Uri UriSource { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}
