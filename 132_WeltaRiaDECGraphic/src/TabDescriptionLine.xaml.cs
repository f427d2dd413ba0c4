/*
 * Shows one block of description text, set once from the constructor argument; TabDescription uses
 * one per line item and one for errors.
 */
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for TabDescriptionLine.xaml
    /// </summary>
    public partial class TabDescriptionLine : UserControl
    {
        public TabDescriptionLine(string Text)
        {
            InitializeComponent();
            txtDescription.Text = Text;
        }
    }
}
