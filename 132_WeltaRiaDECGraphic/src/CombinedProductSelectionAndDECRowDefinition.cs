using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// This a wrapper class aggregate a row definition for combination of the product selection and DEC.
    /// </summary>
    public class CombinedProductSelectionAndDECRowDefinition : RowDefinition
    {
        /// <summary>
        /// Dependency property, indicate whether this product is a subconfigurator
        /// </summary>
        public static readonly DependencyProperty IsSubconfiguratorProperty =
            DependencyProperty.Register("IsSubconfigurator", typeof(bool), typeof(CombinedProductSelectionAndDECRowDefinition));
        
        /// <summary>
        /// Gets or sets a value indicating whether this product is a subconfigurator.
        /// </summary>
        public bool IsSubconfigurator
        {
            get { return (bool)GetValue(IsSubconfiguratorProperty); }
            set { SetValue(IsSubconfiguratorProperty, value); }
        }
    }
}
