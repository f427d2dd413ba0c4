/*
 * Pairs a styled image with a text label; the image is exposed for reading, and the label text can
 * only be written.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for LegendImage.xaml
    /// </summary>
    public partial class LegendImage : UserControl, IComponentConnector
    {
        public LegendImage(Style LegendImageStyle)
        {
            InitializeComponent();

            // This must follow InitializeComponent, because imgLegendImage exists only after the
            // XAML loads.
            imgLegendImage.Style = LegendImageStyle;
        }

        public QuestionImage ContainedImage
        {
            get { return imgLegendImage; }
        }
        
        public string LegendText
        {
            set { this.lblLegendText.Content = value;}
        }
        
    }
}
