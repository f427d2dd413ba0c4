/*
 * Code-behind for a WPF user control whose constructor only loads the content defined in its XAML.
 */
using System.Windows.Controls;

namespace PartSelectorUI
{
    public partial class FilterPartsTree : UserControl
    {
        public FilterPartsTree()
        {
            InitializeComponent();
        }
    }
}
