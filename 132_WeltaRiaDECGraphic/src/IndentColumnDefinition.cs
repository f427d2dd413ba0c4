using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// A wrapper class for aggregating <see cref="ColumnDefinition"/> used for indentation.
    /// </summary>
    public class IndentColumnDefinition : ColumnDefinition
    {
        /// <summary>
        /// Dependency property, identified by "IndentationLevel"
        /// </summary>
        public static readonly DependencyProperty IndentationLevelProperty =
            DependencyProperty.Register("IndentationLevel", typeof(int), typeof(IndentColumnDefinition));

        /// <summary>
        /// Gets or sets the indentation level.
        /// </summary>
        public int IndentationLevel
        {
            get { return (int)GetValue(IndentationLevelProperty); }
            set { SetValue(IndentationLevelProperty, value); }
        }
    }
}
