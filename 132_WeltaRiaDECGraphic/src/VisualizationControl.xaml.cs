using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using ZALDETIA.CommonLibrary;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.UI;
using Color = System.Windows.Media.Color;
using Image = System.Windows.Controls.Image;
using Point = System.Windows.Point;
using Size = System.Windows.Size;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Visualization control.
    /// </summary>
	public partial class VisualizationControl : UserControl
	{
        /// <summary>
        /// Initializes a new instance of the <see cref="VisualizationControl"/> class.
        /// </summary>		
		public VisualizationControl()
		{
			// Loads the XAML parts, so every named element exists before either overloaded
			// constructor chains here and touches them.
			this.InitializeComponent();
		}

        /// <summary>
        /// Initializes a new instance of the <see cref="VisualizationControl"/> class.
        /// </summary>		
        /// <param name="availableDrawings">The available drawings.</param>
        /// <param name="disclaimerText">The disclaimer text.</param>
        /// <param name="resourceDictionary">The WPF styles dictionary.</param>
        /// <param name="configuratorImagesPath">The configurator images folder.</param>
        public VisualizationControl(DrawingSectionList availableDrawings, string disclaimerText, ResourceDictionary resourceDictionary, string configuratorImagesPath)
            : this()
        {
            // Checks run before any UI work, so a null drawing list or an empty disclaimer or
            // image folder fails here rather than partway through setup.
            PreConditionHelper.ArgumentIsNull(availableDrawings, "availableDrawings");
            PreConditionHelper.ArgumentIfNullOrEmpty(disclaimerText, "disclaimerText");
            PreConditionHelper.ArgumentIsNull(resourceDictionary, "resourceDictionary");
            PreConditionHelper.ArgumentIfNullOrEmpty(configuratorImagesPath, "configuratorImagesPath");
            SetUpUI(availableDrawings, disclaimerText, resourceDictionary, configuratorImagesPath);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="VisualizationControl"/> class.
        /// </summary>		
        /// <param name="availableDrawings">The available drawings.</param>
        /// <param name="disclaimerText">The disclaimer text.</param>
        /// <param name="mergedDictionary">The merged dictionary.</param>
        /// <param name="configuratorImagesPath">The configurator images path.</param>
        public VisualizationControl(DrawingSectionList availableDrawings, string disclaimerText, Collection<ResourceDictionary> mergedDictionary, string configuratorImagesPath)
            : this()
		{
		    PreConditionHelper.ArgumentIsNull(availableDrawings, "availableDrawings");
            PreConditionHelper.ArgumentIfNullOrEmpty(disclaimerText, "disclaimerText");
            PreConditionHelper.ArgumentIsNull(mergedDictionary, "mergedDictionary");
            PreConditionHelper.ArgumentIfNullOrEmpty(configuratorImagesPath, "configuratorImagesPath");

		    // The dictionaries are merged before SetUpUI runs, so the thumbnails can see that
		    // merged dictionaries exist and take the style by resource reference.
		    foreach (var dictionary in mergedDictionary)
		    {
		        Resources.MergedDictionaries.Add(dictionary);
		    }
            // Passing null skips SetStyles; styling then comes only from the merged dictionaries
            // in Resources.
            SetUpUI(availableDrawings, disclaimerText, null, configuratorImagesPath);
		}

        /// <summary>
        /// The steps run in order. Thumbnails must exist before the first path is read, and that
        /// path drives both the primary image and its tooltip.
        /// </summary>
        private void SetUpUI(DrawingSectionList availableDrawings, string disclaimerText, ResourceDictionary resourceDictionary, string configuratorImagesPath)
        {
            if (resourceDictionary != null)
            {
                SetStyles(resourceDictionary);
            }
            var numberOfThumbnails = SetUpThumbnails(availableDrawings, configuratorImagesPath, resourceDictionary);
            string primaryImagePath = GetPathOfFirstImageFromThumbnails();
            SetUpPrimaryImage(primaryImagePath);
            SetUpTooltip(primaryImagePath);
            SetUpDisclaimerText(disclaimerText);
            SelectFirstThumbnail();
            AdjustDisplayBasedOnNumberOfThumbnails(numberOfThumbnails);
        }

        private void SelectFirstThumbnail()
        {
            // Selection only happens with two or more thumbnails; a single thumbnail is collapsed
            // anyway, so there is nothing to select.
            if (lvVisualizationThumbnails.Items.Count > 1)
            {
                lvVisualizationThumbnails.SelectedIndex = 0;
            }
        }

        private void SetStyles(ResourceDictionary styles)
        {
            this.tbVisualizationText.Style = UIHelper.GetStyle(StyleTarget.TextBlock, "Visualization", styles);
            this.imgVisualization.Style = UIHelper.GetStyle(StyleTarget.Image, "Visualization", styles);
            this.grdVisualizationImage.Style = UIHelper.GetStyle(StyleTarget.Grid, "VisualizationImage", styles);
            this.brdVisualizationMask.Style = UIHelper.GetStyle(StyleTarget.Border, "VisualizationMask", styles);
            this.lvVisualizationThumbnails.Style = UIHelper.GetStyle(StyleTarget.ListView, "VisualizationThumbnails", styles);
            // The container style uses the ListView style target but a separate key, so the items
            // and the list can be styled apart.
            this.lvVisualizationThumbnails.ItemContainerStyle = UIHelper.GetStyle(StyleTarget.ListView, "VisualizationThumbnailsItemContainer", styles);
        }

        private void SetUpDisclaimerText(string text)
        {
            this.tbVisualizationText.Text = text;
        }

        /// <summary>
        /// Returns an empty string when there are no thumbnails, which gives a null primary image
        /// and the missing-file tooltip.
        /// </summary>
        private string GetPathOfFirstImageFromThumbnails()
        {
            if (this.lvVisualizationThumbnails.Items.Count == 0)
            {
                return string.Empty;
            }
            var image = this.lvVisualizationThumbnails.Items[0] as Image;
            if (image == null)
            {
                return string.Empty;
            }
            // Tag always holds the combined path string set in SetUpThumbnails.
            return (string)image.Tag;
        }

        private void SetUpPrimaryImage(string primaryImagePath)
        {
            BitmapSource primaryImageSource = GetPrimaryImage(primaryImagePath);
            this.imgVisualization.Source = primaryImageSource;
        }

        private void AdjustDisplayBasedOnNumberOfThumbnails(int numberOfThumbnails)
        {
            // With exactly one drawing the thumbnail bar is hidden and the large image fills the
            // space. With zero or several drawings it stays visible.
            if (numberOfThumbnails == 1)
            {
                this.grdVisualization.DataContext = null;
                this.lvVisualizationThumbnails.Visibility = Visibility.Collapsed;
                return;
            }
            this.lvVisualizationThumbnails.Visibility = Visibility.Visible;
        }

        private void SetUpTooltip(string imagePath)
        {
            // Shows the tooltip for an empty path as well as a missing file. The image is null in
            // the first case and the X placeholder in the second.
            if (string.IsNullOrEmpty(imagePath) || !File.Exists(imagePath))
            {
                this.imgVisualization.ToolTip = GetToolTipForMissingImage(imagePath);
            }
            else
            {
                this.imgVisualization.ToolTip = null;
            }
        }

        /// <summary>
        /// Gets the tool tip for the missing image.
        /// </summary>
        /// <param name="imageFilePath">The image file path.</param>
        /// <returns>The full text for the tool tip.</returns>
        public static string GetToolTipForMissingImage(string imageFilePath)
        {
            // The tooltip shows the path as given and, when it differs, the resolved absolute path
            // too. For example, "img/a.png" gives "img\a.png" plus the full path under the current
            // directory.
            string toolTip;

            // Normalize the image file path so that the backslashes are used rather than slashes
            string shortPath = imageFilePath.Replace('/', '\\');

            // Get the full path to the file
            string longPath = shortPath;
            // FileInfo throws on malformed or too-long paths. The empty catch keeps the short path
            // so the tooltip still builds.
            try
            {
                longPath = new FileInfo(longPath).FullName;
            }
            catch
            {
            }

            // Comparing without case avoids listing the same path twice when only the letter case
            // differs.
            if (string.Equals(shortPath, longPath, StringComparison.OrdinalIgnoreCase))
            {
                toolTip = string.Format(Strings.FailedToFindFile, shortPath);
            }
            else
            {
                toolTip = string.Format(Strings.FailedToFindFileTwoPaths, shortPath, longPath);
            }

            return toolTip;
        }
        /// <summary>
        /// Sets up the thumbnails in the thumbnails bar.
        /// </summary>
		private int SetUpThumbnails(DrawingSectionList availableDrawings, string configuratorImagePath, ResourceDictionary styles)
		{
			// One Image is created per drawing, in list order. Its Tag keeps the path so a later
			// selection can reload it at full size.
			foreach (string imagePath in GetThumbnailsImagePath(availableDrawings, configuratorImagePath))
			{
				var image = new Image();
				image.Tag = imagePath;
                // An explicit dictionary wins. Otherwise a dynamic resource reference is used, so
                // the style resolves from the merged dictionaries even if it loads later.
                if (styles != null)
                {
                    image.Style = UIHelper.GetStyle(StyleTarget.Image, "VisualizationThumbnails", styles);
                }
                else if (this.Resources.MergedDictionaries != null && this.Resources.MergedDictionaries.Count > 0)
                {
                    image.SetResourceReference(FrameworkElement.StyleProperty, "BaseImageVisualizationThumbnails");
                }
				image.Source = GetThumbnail(imagePath);
				this.lvVisualizationThumbnails.Items.Add(image);
			}
            // Counts the items in the ListView, including any added before this call.
            return this.lvVisualizationThumbnails.Items.Count;
		}
        
        /// <summary>
        /// Sets the primary image from selected thumbnail.
        /// </summary>
        /// <param name="sender">The sender which represents a thumbnail image.</param>
		private void SetPrimaryImageFromSelectedThumbnail(object sender)
		{
			// SelectedItem is null when nothing is selected, so the cast and the early return
			// ignore clicks or keys with no selection.
			var image = sender as Image;
			if (image == null)
			{
				return;
			}
			string imagePath = (string)image.Tag;
			SetUpPrimaryImage(imagePath);
            SetUpTooltip(imagePath);
		}
        
        /// <summary>
        /// Gets the thumbnails image path.
        /// </summary>
        /// <param name="availableDrawings">The available drawings.</param>
        /// <param name="configuratorImagePath">The configurator image folder.</param>
        /// <returns>The images path.</returns>
		private static IEnumerable<string> GetThumbnailsImagePath(DrawingSectionList availableDrawings, string configuratorImagePath)
		{
			// Leading slashes are trimmed because Path.Combine discards the folder when the second
			// part is rooted. For example, "C:\imgs" with "\a.png" would otherwise give "\a.png".
			return availableDrawings.Select(drawing => Path.Combine(configuratorImagePath, drawing.ImageName.TrimStart("\\/".ToCharArray())));
		}
        
        /// <summary>
        /// Gets the thumbnail.
        /// </summary>
        /// <param name="imageFilePath">The image file path.</param>
        /// <returns>The thumbnail bitmap source.</returns>
		private static BitmapSource GetThumbnail(string imageFilePath)
		{
		    return GetBitmap(imageFilePath, true);
		}

        /// <summary>
        /// Gets the primary image.
        /// </summary>
        /// <param name="imageFilePath">The image file path.</param>
        /// <returns>The primary image bitmap source.</returns>
        private static BitmapSource GetPrimaryImage(string imageFilePath)
        {
            return GetBitmap(imageFilePath, false);
        }

        /// <summary>
        /// Gets the bitmap.
        /// </summary>
        /// <param name="imageFilePath">The image file path.</param>
        /// <param name="forThumbnail">if set to <c>true</c> the resulted image is for thumbnail.</param>
        /// <returns>The bitmap source for a specific image.</returns>
        private static BitmapSource GetBitmap(string imageFilePath, bool forThumbnail)
        {
            // Null or empty means there is nothing to draw, so the Image shows no source.
            if (string.IsNullOrEmpty(imageFilePath))
            {
                return null;
            }

            BitmapImage image = new BitmapImage();
            if (File.Exists(imageFilePath))
            {
                image.BeginInit();
                // The decode size limits the memory used by each thumbnail. The large image
                // decodes at its full size.
                if (forThumbnail)
                {
                    image.DecodePixelWidth = 40;
                    image.DecodePixelHeight = 40;
                }
                image.UriSource = new Uri(imageFilePath);
                image.EndInit();
                // Freezing makes the bitmap read-only and usable across threads. It also lets the
                // same setup repeat safely on every selection.
                image.Freeze();
            }
            else
            {
                // Create an image with an X to let user know that the image file was not found.
                Bitmap bitmap = Properties.Resources.XPMissingImage;
                // The System.Drawing bitmap is encoded to PNG in memory, because a WPF BitmapImage
                // cannot take a GDI Bitmap directly.
                MemoryStream memoryStream = new MemoryStream();
                bitmap.Save(memoryStream, System.Drawing.Imaging.ImageFormat.Png);
                // The stream is rewound so the decoder reads from the start.
                memoryStream.Position = 0;

                image = new BitmapImage();
                image.BeginInit();
                image.StreamSource = memoryStream;
                if (forThumbnail)
                {
                    image.DecodePixelWidth = 40;
                    image.DecodePixelHeight = 40;
                }
                image.EndInit();
                image.Freeze();
            }
            return image;
        }

        private void lvVisualizationThumbnails_PreviewKeyUp(object sender, KeyEventArgs e)
        {
            // Key up runs after the selection has moved, so arrow keys already show the new image
            // here.
            SetPrimaryImageFromSelectedThumbnail(this.lvVisualizationThumbnails.SelectedItem);
        }

        private void lvVisualizationThumbnails_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            SetPrimaryImageFromSelectedThumbnail(this.lvVisualizationThumbnails.SelectedItem);
        }

        private void lvVisualizationThumbnails_PreviewMouseRightButtonUpOrDown(object sender, MouseButtonEventArgs e)
        {
            // Both right-button events are swallowed, so a right click never changes the thumbnail
            // selection.
            e.Handled = true;
        }
    }
}
