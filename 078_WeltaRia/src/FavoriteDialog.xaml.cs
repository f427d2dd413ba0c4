/*
 * Shows one favorite in a user control: Initialize stores it, fills the description text and group
 * box headers, and loads its preview image.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;
using ZALDETIA.CommonLibrary.UI;

namespace WeltaRia
{
    /// <summary>
    /// Interaction logic for FavoriteDisplayControl.xaml
    /// </summary>
    public partial class FavoriteDisplayControl : UserControl
    {
        CommonLibrary.Favorite m_oFavoriteProduct;

        public FavoriteDisplayControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Must be called before the control is shown, since DisplayImage reads the stored
        /// favorite.
        /// </summary>
        public void Initialize(CommonLibrary.Favorite oFavoriteProduct)
        {
            m_oFavoriteProduct = oFavoriteProduct;
            txtDescription.Text = oFavoriteProduct.Description;
            gbxDescription.Header = CenterpointQuoteControlsResources.Strings.Description;
            gbxPreview.Header = CenterpointQuoteControlsResources.Strings.Preview;
            DisplayImage();
        }
        /// <summary>
        /// Decodes the stream from ImageHelpers.CreateImage into the preview; without a
        /// LineItemMaster the image is left as it was.
        /// </summary>
        private void DisplayImage()
        {
            if (m_oFavoriteProduct.LineItemMaster != null)
            {
                var oBitmapImage = new BitmapImage();
                oBitmapImage.BeginInit();
                oBitmapImage.StreamSource = ImageHelpers.CreateImage(m_oFavoriteProduct);
                oBitmapImage.EndInit();
                imgPreviewImage.Source = oBitmapImage;
            }
        }
    }
}
