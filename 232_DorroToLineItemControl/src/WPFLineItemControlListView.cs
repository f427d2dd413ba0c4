namespace DorroTo.LineItemControl
{
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using System.Windows.Media;

    /// <summary>
    /// A class representing the listview containing all of the line item rows
    /// </summary>
    public class WPFLineItemControlListView : ListView
    {
        /// <summary>
        /// This is property stores the guid of the first line item a user clicks on before double clicking to open a pk form, this is only required due to the ordering in which pk forms are handled in OpenPKLineItemForm
        /// </summary>
        public Guid FirstClickedLineItemGuid
        {
            // Written by OnPreviewMouseDown. It holds the LineItemID for a line item row, the
            // LineItemMasterID for a master row, and Guid.Empty when the press is outside any row
            // or the row is neither. When the row's DataContext is not LineItemDisplayData, the
            // previous value is kept.
            get;
            set;
        }

        /// <summary>
        /// This indicates the time of the last mouse down event
        /// </summary>
        private int m_lastMouseDownTime;

        /// <summary>
        /// This indicates if the last mouse down was a double click
        /// </summary>
        private bool m_lastMouseDownWasDoubleClick;

        /// <summary>
        /// A method that that prepares the item for rendering
        /// </summary>
        /// <param name="element">Dependency object that represents each of the rows</param>
        /// <param name="item">The line item object that binds to the dependency object</param>
        protected override void PrepareContainerForItemOverride(DependencyObject element, object item)
        {
            // The base setup runs first, then the line item's dependency properties are applied to
            // the row. Every item must be LineItemDisplayData, or the cast throws.
            base.PrepareContainerForItemOverride(element, item);

            if (item != null && element != null)
            {
                ((LineItemDisplayData)item).SetupDependencyProperties((WPFLineItemControlListViewItem)element);
            }
        }

        /// <summary>
        /// A method that returns the custom line item control
        /// </summary>
        /// <returns>Object of type WPFLineItemControlListviewItem</returns>
        protected override DependencyObject GetContainerForItemOverride()
        {
            // Every generated container is the custom row type, which the cast in
            // PrepareContainerForItemOverride relies on.
            return new WPFLineItemControlListViewItem();
        }

        /// <summary>
        /// A method that checks to see if the element is of type WPFLineItemControlListViewItem
        /// </summary>
        /// <param name="item">Object to check</param>
        /// <returns>Boolean value indicating the item is of type WPFLineItemControlListViewItem</returns>
        protected override bool IsItemItsOwnContainerOverride(object item)
        {
            return item is WPFLineItemControlListViewItem;
        }

        /// <summary>
        /// A method that is called shortly before the user initiates a mouse down event
        /// </summary>
        /// <param name="e">Mouse Click Event Info</param>
        protected override void OnPreviewMouseDown(MouseButtonEventArgs e)
        {
            //check if the mouse button is down within the time that indicates a double click, ie if this event is marked as a double click
            if (e.Timestamp - m_lastMouseDownTime <= System.Windows.Forms.SystemInformation.DoubleClickTime && m_lastMouseDownWasDoubleClick)
            {
                m_lastMouseDownWasDoubleClick = true;
            }
            else
            {
                m_lastMouseDownWasDoubleClick = false;
                // Preview events reach the list before the row handles the press, so the clicked
                // row is found by walking up from the element actually hit. e.OriginalSource must
                // be a DependencyObject for this cast.
                DependencyObject originaldependencyObject = (DependencyObject)e.OriginalSource;
                DependencyObject sourceobject;

                //iterate over the visual tree of the object clicked upon until we find the containing ListViewItem
                for (sourceobject = originaldependencyObject; sourceobject != null && !(sourceobject is ListViewItem); sourceobject = VisualTreeHelper.GetParent(sourceobject))
                {

                }

                //if we did not find one we set to empty guid
                if (sourceobject == null)
                {
                    FirstClickedLineItemGuid = Guid.Empty;
                }
                else
                {
                    //else we have found one, check if it has LineItemDisplayData in its dataContext, and is a line item, if so then set to guid, if is a master, set to guid, else emptyguid
                    if (((ListViewItem)sourceobject).DataContext is LineItemDisplayData)
                    {
                        LineItemDisplayData liData = (LineItemDisplayData)((ListViewItem)sourceobject).DataContext;
                        if (liData != null && liData.IsLineItem && liData.LineItem != null)
                        {
                            FirstClickedLineItemGuid = liData.LineItem.LineItemID;
                        }
                        else if (liData != null && liData.IsLineItemMaster && liData.LineItemMaster != null)
                        {
                            FirstClickedLineItemGuid = liData.LineItemMaster.LineItemMasterID;
                        }
                        else
                        {
                            FirstClickedLineItemGuid = Guid.Empty;
                        }
                    }
                }
            }

            // The time of each press is stored before the base handler runs. Timestamp is an int
            // of milliseconds; the subtraction above wraps in the default unchecked context, so
            // the difference stays right when the counter wraps.
            m_lastMouseDownTime = e.Timestamp;
            base.OnPreviewMouseDown(e);
        }

    }
}
