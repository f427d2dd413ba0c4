namespace DorroTo.LineItemControl
{
    using System.Windows;
    using System.Windows.Controls;

    /// <summary>
    /// This class is used for exposing max length properties and setters
    /// </summary>
    public class WPFTextBox : TextBox
    {
        /// <summary>
        /// Defines max height of one line
        /// </summary>
        public static DependencyProperty OneRowHeightProperty =
              DependencyProperty.Register("OneRowHeight", typeof(double), typeof(WPFTextBox));

        /// <summary>
        /// Gets or sets max height of one line
        /// </summary>
        public double OneRowHeight
        {
            get
            {
                // With no metadata the heights start at 0.0 until a style or binding sets them.
                // Nothing in this class reads them to limit the box's size.
                return (double)this.GetValue(OneRowHeightProperty);
            }
            set
            {
                this.SetValue(OneRowHeightProperty, value);
            }
        }

        /// <summary>
        /// Defines max height of two line
        /// </summary>
        public static DependencyProperty TwoRowHeightProperty =
             DependencyProperty.Register("TwoRowHeight", typeof(double), typeof(WPFTextBox));

        /// <summary>
        /// Gets or sets max height of two lines
        /// </summary>
        public double TwoRowHeight
        {
            get
            {
                return (double)this.GetValue(TwoRowHeightProperty);
            }
            set
            {
                this.SetValue(TwoRowHeightProperty, value);
            }
        }

        /// <summary>
        /// Defines max height of three line
        /// </summary>
        public static DependencyProperty ThreeRowHeightProperty =
             DependencyProperty.Register("ThreeRowHeight", typeof(double), typeof(WPFTextBox));

        /// <summary>
        /// Gets or sets max height of three lines
        /// </summary>
        public double ThreeRowHeight
        {
            get
            {
                return (double)this.GetValue(ThreeRowHeightProperty);
            }
            set
            {
                this.SetValue(ThreeRowHeightProperty, value);
            }
        }

        /// <summary>
        /// Defines max height of four line
        /// </summary>
        public static DependencyProperty FourRowHeightProperty =
               DependencyProperty.Register("FourRowHeight", typeof(double), typeof(WPFTextBox));

        /// <summary>
        /// Gets or sets max height of four lines
        /// </summary>
        public double FourRowHeight
        {
            get
            {
                return (double)this.GetValue(FourRowHeightProperty);
            }
            set
            {
                this.SetValue(FourRowHeightProperty, value);
            }
        }

        /// <summary>
        /// Identifies the BindMaxHeightToImageHeight dependency property
        /// </summary>
        public static DependencyProperty BindMaxHeightToImageHeightProperty =
                DependencyProperty.Register("BindMaxHeightToImageHeight", typeof(bool), typeof(WPFTextBox));

        /// <summary>
        /// Gets or sets a value indicating whether to bind max height to image height.
        /// </summary>
        public bool BindMaxHeightToImageHeight
        {
            get
            {
                // False unless set. The property only carries the flag for styles and bindings;
                // this class does not act on it.
                return (bool)this.GetValue(BindMaxHeightToImageHeightProperty);
            }
            set
            {
                this.SetValue(BindMaxHeightToImageHeightProperty, value);
            }
        }
    }
}
