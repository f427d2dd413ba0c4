/*
 * Windows Forms user control that shows a description, supplied through Initialize, in a read-only
 * text box.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace WeltaRia.DECGraphic
{
    public partial class ViewDescriptionControl : UserControl
    {
        public ViewDescriptionControl()
        {
            InitializeComponent();
        }

        public void Initialize(string Description)
        {
            textBoxDescription.Text = Description;
        }
    }
}
