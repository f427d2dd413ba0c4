/*
 * Shows an attachment image at full size in a dialog. The constructor unzips the attachment's
 * stored bytes, decodes them through a memory stream into a frozen bitmap, sizes the image control
 * to the bitmap, and styles the close button from the given resource dictionary. The close button
 * ends the dialog with a true result.
 */
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.DECGraphic {
    /// <summary>
    /// Interaction logic for DisplayAttachmentImageLarge.xaml
    /// </summary>
    public partial class DisplayAttachmentImageLarge : System.Windows.Window {
        public DisplayAttachmentImageLarge(QuoteAttachmentBase Attachment, ResourceDictionary Styles) {

            InitializeComponent();

            byte[] imageArray = Zip.UnZipDataByte(Attachment.AttachmentData);

            BitmapImage bitmapImageObject = new BitmapImage();
            bitmapImageObject.BeginInit();
            MemoryStream imageStream = new MemoryStream();
            imageStream.Write(imageArray, 0, imageArray.Length);
            // Writing leaves the stream positioned at its end, so it is rewound here; otherwise
            // the decoder would start reading past the image data.
            imageStream.Position = 0;
            bitmapImageObject.StreamSource = imageStream;
            bitmapImageObject.EndInit();
            bitmapImageObject.Freeze();

            img.Source = bitmapImageObject;
            img.Height = bitmapImageObject.Height;
            img.Width = bitmapImageObject.Width;

            btnClose.Style = UIHelper.GetStyle(StyleTarget.Control, "XClose", Styles);
        }

        private void btnClose_Click(object sender, RoutedEventArgs e) {
            DialogResult = true;
            Close();
        }
    }
}
