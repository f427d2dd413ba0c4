using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Shapes;

using System.Drawing;
using System.Media;
using System.Resources;
using System.IO;
using System.Drawing.Imaging;
using System.Windows.Interop;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for comparisonDisplay.xaml
    /// </summary>
    public partial class ComparisonDisplay : System.Windows.Window
    {
        /// <summary>
        /// A comparison image is loaded only when a directory is given. If the fixed file is
        /// missing or unreadable, the image stays empty.
        /// </summary>
        public ComparisonDisplay(ImageSource icon, string sourceFilePath)
        {
            InitializeComponent();

            if (icon != null)
            {
                Icon = icon;
            }
            if (!string.IsNullOrEmpty(sourceFilePath))
            {
                ImageSource img = GetBitmapImage("Compare Screen Blinds.jpg", sourceFilePath, null);
                if (img != null)
                {
                    imgCompare.Source = img;
                }
            }
        }

        /// <summary>
        /// Gets an image from the given image path and image name.
        /// </summary>
        /// <param name="imageName">Name and extension of the image</param>
        /// <param name="imagePath">Path to the directory containing the image</param>
        /// <param name="defaultImage">If no image name is given, use this image instead</param>
        /// <returns>BitmapImage of the image if found; Otherwise, returns the default image</returns>
        private BitmapImage GetBitmapImage(string imageName, string imagePath, System.Drawing.Bitmap defaultImage)
        {
            // The result is null when imageName is empty and defaultImage is null, or when the
            // named file is missing or fails to load.
            BitmapImage oBitmapImage = null;

            if (!String.IsNullOrEmpty(imageName))
            {
                Uri oURI;
                string sCombinedPath;

                // Create a uri to the image file.
                if (!String.IsNullOrEmpty(imagePath))
                {
                    // A backslash is added so that directory and name join even without a trailing
                    // separator.
                    if (!imagePath.EndsWith("\\"))
                    {
                        imagePath += "\\";
                    }
                    sCombinedPath = imagePath + imageName;
                }
                else
                {
                    sCombinedPath = imageName;
                }

                // A relative path makes the Uri constructor throw. That error, and any decode
                // failure, is caught below and gives null.
                if (File.Exists(sCombinedPath))
                {
                    try
                    {
                        oURI = new Uri(sCombinedPath);

                        // Create an image and assign the source it to the uri.
                        oBitmapImage = new BitmapImage();
                        oBitmapImage.BeginInit();
                        oBitmapImage.UriSource = oURI;
                        oBitmapImage.EndInit();
                        // Freezing makes the image read-only and usable from any thread.
                        oBitmapImage.Freeze();
                    }
                    catch
                    {
                        oBitmapImage = null;
                    }
                }
            }
            else if (defaultImage != null)
            {
                // Create an image and assign the source to the default image.
                MemoryStream oMemoryStream = new MemoryStream();
                defaultImage.Save(oMemoryStream, ImageFormat.Png);
                // The stream is rewound after Save so that the image decodes from the start.
                oMemoryStream.Position = 0;

                oBitmapImage = new BitmapImage();
                oBitmapImage.BeginInit();
                oBitmapImage.StreamSource = oMemoryStream;
                oBitmapImage.EndInit();
                oBitmapImage.Freeze();
            }

            return oBitmapImage;
        }
    }
}
