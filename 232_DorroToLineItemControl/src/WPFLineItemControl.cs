/*
 * Wraps a WPF line-item container in a Windows Forms user control through an ElementHost, exposing
 * the container and letting disposal clear it.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace DorroTo.LineItemControl
{
    public partial class WPFLineItemControl: UserControl
    {
        #region cCtor

        public WPFLineItemControl()
        {
            this.InitializeComponent();
            // Removing these mappings keeps the host from pushing the Forms background settings
            // onto the WPF child.
            this.elementHost1.PropertyMap.Remove("Background");
            this.elementHost1.PropertyMap.Remove("BackColor");
            this.elementHost1.PropertyMap.Remove("BackgroundImage");
            this.elementHost1.PropertyMap.Remove("BackgroundImageLayout");
        }
        #endregion

        #region Properties
        
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public WPFLineItemContainer LineItemContainer
        {
            get { return wpfLineItemContainer1; }
        }

        public void SetContainerNull()
        {
            // Dispose calls this after disposing the container, so LineItemContainer then returns
            // null.
            wpfLineItemContainer1 = null;
        }

        #endregion Properties
    }
}
