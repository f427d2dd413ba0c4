using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using WeltaRia.UI;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// An extension class for image controls. It creates a mapping for window answer images
    /// </summary>
    public class WindowAnswerImage : Image
    {
        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty ProductTypeProperty =
            DependencyProperty.Register("ProductType", typeof(int), typeof(WindowAnswerImage));

        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty BaseProductTypeProperty =
            DependencyProperty.Register("BaseProductType", typeof(int), typeof(WindowAnswerImage));

        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty ShapeProperty =
            DependencyProperty.Register("Shape", typeof(int), typeof(WindowAnswerImage));

        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty ProductConfigurationProperty =
            DependencyProperty.Register("ProductConfiguration", typeof(int), typeof(WindowAnswerImage));

        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty SeriesNameProperty =
            DependencyProperty.Register("SeriesName", typeof(string), typeof(WindowAnswerImage));

        public WindowAnswerImage()
        {
            // Fill stretches the image to the element's bounds without keeping the aspect ratio.
            this.Stretch = Stretch.Fill;
        }

        /// <summary>
        /// Gets or sets the type of the product.
        /// </summary>
        public ProductTypes ProductType
        {
            // The stored int is cast back to the enum. Values with no matching member pass through
            // unchanged.
            get { return (ProductTypes)GetValue(ProductTypeProperty); }
            set { SetValue(ProductTypeProperty, (int)value); }
        }

        /// <summary>
        /// Gets or sets the type of the base product.
        /// </summary>
        public ProductTypes BaseProductType
        {
            get { return (ProductTypes)GetValue(BaseProductTypeProperty); }
            set { SetValue(BaseProductTypeProperty, (int)value); }
        }        

        /// <summary>
        /// Gets or sets the shape of the window.
        /// </summary>
        public WindowTypes Shape
        {
            get { return (WindowTypes)GetValue(ShapeProperty); }
            set { SetValue(ShapeProperty, (int)value); }
        }        

        /// <summary>
        /// Gets or sets the type of the product configuration.
        /// </summary>
        public ProductConfigurations ProductConfiguration
        {
            get { return (ProductConfigurations)GetValue(ProductConfigurationProperty); }
            set { SetValue(ProductConfigurationProperty, (int)value); }
        }

        /// <summary>
        /// Gets or sets the name of the series.
        /// </summary>
        public string SeriesName
        {
            // Convert.ToString returns an empty string instead of throwing when the value is
            // unset.
            get { return Convert.ToString(GetValue(SeriesNameProperty)); }
            set { SetValue(SeriesNameProperty, value); }
        }         
    }
}
