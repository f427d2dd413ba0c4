/*
 * Turns an image name coming through a binding into a vector image resource from the assigned
 * dictionary, falling back to the "Rectangle" entry when the name is empty or not found. The first
 * time each name passes through, it also records the canvas size of the returned Viewbox in the
 * shared VectorImageCanvasSizeList, so sizes can be looked up there by name.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace WeltaRia.DECGraphic
{
    public class ImageNameConverter : IValueConverter
    {
        /// <summary>
        /// Must be assigned before Convert runs; GridAnswerControlWPF sets it to its first merged
        /// dictionary.
        /// </summary>
        public ResourceDictionary ResourceDictionary { get; set; }

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            string vectorImageName = (string)value;
            if (String.IsNullOrEmpty(vectorImageName))
            {
                vectorImageName = "Rectangle";
            }
            object vectorImageData = this.ResourceDictionary[vectorImageName];
            if (vectorImageData == null)
            {
                vectorImageData = this.ResourceDictionary["Rectangle"];
            }

            // The requested name is recorded even when fallback data is returned, so an unknown
            // name such as "Arch" is stored with the Rectangle canvas size. With no data at all,
            // the entry keeps zero width and height.
            if (!WeltaRia.DECGraphic.VectorImageCanvasSizeList.ContainsVectorImageName(vectorImageName))
            {
                WeltaRia.DECGraphic.VectorImageCanvasSize vectorImage = new VectorImageCanvasSize();
                vectorImage.Init();
                vectorImage.Name = vectorImageName;
                if (vectorImageData != null)
                {
                    Viewbox viewBox = (Viewbox)vectorImageData;
                    if (viewBox.Child != null)
                    {
                        Canvas canvas = (Canvas)viewBox.Child;
                        vectorImage.Width = canvas.Width;
                        vectorImage.Height = canvas.Height;
                    }
                }
                VectorImageCanvasSizeList.VectorImages.Add(vectorImage);
            }
            return vectorImageData;
        }

        /// <summary>
        /// Conversion is one-way, and binding back throws.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

}
