// WatermarkImage, used by the project, quote and grid views and their XAML: the background watermark of a TouchQuote
// view. It shows the branded watermark when one is given.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace WeltaRia.TouchQuote
{
    internal class WatermarkImage : Image
    {
        public static DependencyProperty BrandedSourceProperty = DependencyProperty.Register("BrandedSource", typeof(ImageSource), typeof(WatermarkImage),
            new PropertyMetadata(null, (d, e) => { if (e.NewValue != null) ((WatermarkImage)d).Source = (ImageSource)e.NewValue; }));

        public ImageSource BrandedSource
        {
            get { return (ImageSource)GetValue(BrandedSourceProperty); }
            set { SetValue(BrandedSourceProperty, value); }
        }
    }
}
