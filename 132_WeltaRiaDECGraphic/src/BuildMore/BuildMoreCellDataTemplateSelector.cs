/*
 * Chooses the WPF DataTemplate for each grid item by reading a BuildMoreCell's flags and display
 * type and looking up a keyed template in the container's resources.
 */
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic.BuildMore
{
    public class BuildMoreCellDataTemplateSelector : DataTemplateSelector
    {
        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            FrameworkElement element = container as FrameworkElement;
            // Items that are not cells, or a container that is not a FrameworkElement, get null,
            // leaving WPF's default template choice.
            if (element != null && item != null && item is BuildMoreCell)
            {
                BuildMoreCell cell = item as BuildMoreCell;

                // The duplicate flag is tested before the header flag, so the duplicate column's
                // header gets its own template rather than the plain header template.
                if (cell.IsDuplicateRowButton)
                {
                    if (cell.IsHeaderCell)
                    {
                        return element.FindResource("dataTemplateDuplicateTextBlockHeader") as DataTemplate;
                    }
                    else
                    {
                        return element.FindResource("dataTemplateDuplicateRowButton") as DataTemplate;
                    }
                }
                else if (cell.IsHeaderCell)
                {
                    return element.FindResource("dataTemplateTextBlockHeader") as DataTemplate;
                }
                else if (cell.DisplayType == BuildMoreQuestionDisplayType.Qty || cell.DisplayType == BuildMoreQuestionDisplayType.QtyOptions || cell.DisplayType == BuildMoreQuestionDisplayType.QtyText || cell.DisplayType == BuildMoreQuestionDisplayType.Text)
                {
                    return element.FindResource("dataTemplateTextBoxCell") as DataTemplate;
                }
                else if (cell.DisplayType == BuildMoreQuestionDisplayType.Comment)
                {
                    return element.FindResource("dataTemplateCommentCell") as DataTemplate;
                }
                else //fall through, just display as a textblock
                {
                    // Any other type, DropDown included, is shown as read-only text.
                    return element.FindResource("dataTemplateTextBlockCell") as DataTemplate;
                }
            }

            return null;
        }
    }
}
