/*
 * Exposes the panel's protected BringIndexIntoView, so outside code can scroll a virtualized item
 * into view by its index.
 */
using System.Windows.Controls;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public class MyVirtualizingStackPanel : VirtualizingStackPanel
    {
        #region Public Methods and Operators

        public void BringIntoView(int index)
        {
            this.BringIndexIntoView(index);
        }

        #endregion
    }
}
