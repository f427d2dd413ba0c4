/*
 * Parts grid control that sets its column headers from Strings when constructed and applies
 * optional header styles once loaded. It registers two bubbling routed events, which it raises
 * when Enter is released in the quantity or cut-length text boxes so that an ancestor can move
 * focus. The grid's key handlers suppress Enter outside those two columns. On key-up in those
 * other columns, they add the current part through the PartSelectorMainContext DataContext and
 * raise the quantity event. A Tab key-up in the cut-length column pushes focus on from the cell.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;

namespace PartSelectorUI
{
    /// <summary>
    /// Interaction logic for PartList.xaml
    /// </summary>
    public partial class PartList : UserControl
    {
        #region Custom UserControl events

        #region Event TextBoxQuantityKeyUp

        /// <summary>
        /// Bubble routing lets any ancestor subscribe through the TextBoxQuantityKeyUp wrapper or
        /// through AddHandler on this field.
        /// </summary>
        public static readonly RoutedEvent TextBoxQuantityKeyUpEvent =
            EventManager.RegisterRoutedEvent("TextBoxQuantityKeyUpEvent", RoutingStrategy.Bubble,
            typeof(System.Windows.RoutedPropertyChangedEventArgs<Object>), typeof(PartList));

        public event RoutedEventHandler TextBoxQuantityKeyUp
        {
            add { AddHandler(TextBoxQuantityKeyUpEvent, value); }
            remove { RemoveHandler(TextBoxQuantityKeyUpEvent, value); }
        }

        /// <summary>
        /// Only Enter or Return raises the event, with this control as its source; all other keys
        /// are ignored.
        /// </summary>
        private void textBoxQuantity_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Enter || e.Key == Key.Return)
            {
                // Signal to the MainWindow that the enter key has been pressed
                RoutedEventArgs args = new RoutedEventArgs(TextBoxQuantityKeyUpEvent, this);
                RaiseEvent(args);
            }
        }

        #endregion

        #region Event TextBoxCutLengthKeyUp

        /// <summary>
        /// Same pattern as the quantity event, but for the cut-length text box, so listeners can
        /// apply different checks for each field.
        /// </summary>
        public static readonly RoutedEvent TextBoxCutLengthKeyUpEvent =
            EventManager.RegisterRoutedEvent("TextBoxCutLengthKeyUpEvent", RoutingStrategy.Bubble,
            typeof(System.Windows.RoutedPropertyChangedEventArgs<Object>), typeof(PartList));

        public event RoutedEventHandler TextBoxCutLengthKeyUp
        {
            add { AddHandler(TextBoxCutLengthKeyUpEvent, value); }
            remove { RemoveHandler(TextBoxCutLengthKeyUpEvent, value); }
        }

        /// <summary>
        /// Raises TextBoxCutLengthKeyUpEvent on Enter or Return and ignores every other key.
        /// </summary>
        private void TextBoxCutLength_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Enter || e.Key == Key.Return)
            {
                // Signal to the MainWindow that the enter key has been pressed
                RoutedEventArgs args = new RoutedEventArgs(TextBoxCutLengthKeyUpEvent, this);
                RaiseEvent(args);
            }
        }
        #endregion

        #endregion

        /// <summary>
        /// Header text is plain resource strings and can be set now; header styles depend on
        /// resources from the hosting tree and are applied in UserControl_Loaded.
        /// </summary>
        public PartList()
        {
            InitializeComponent();
            columnCutLength.Header = PartSelectorUI.resources.Strings.CutLength;
            columnPartNumber.Header = PartSelectorUI.resources.Strings.PartNumberAbbr;
            columnDescription.Header = PartSelectorUI.resources.Strings.Description;
            columnPrice.Header = PartSelectorUI.resources.Strings.Price;
            columnQuantity.Header = PartSelectorUI.resources.Strings.QuantityAbbr;
        }

        // This is done in the Loaded event because the header datatemplates are defined in the main
        // assembly control and are not available in constructor of this class.
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // TryFindResource returns null for a missing key, so each absent style leaves that
            // column's default header; a key bound to something other than a Style throws on the
            // cast.
            object resource = TryFindResource("PartsPartListImageHeader");
            if (resource != null)
            {
                columnImage.HeaderStyle = (Style)resource;
            }
            resource = TryFindResource("PartsPartListPartNumberHeader");
            if (resource != null)
            {
                columnPartNumber.HeaderStyle = (Style)resource;
            }
            resource = TryFindResource("PartsPartListDescriptionHeader");
            if (resource != null)
            {
                columnDescription.HeaderStyle = (Style)resource;
            }
            resource = TryFindResource("PartsPartListPriceHeader");
            if (resource != null)
            {
                columnPrice.HeaderStyle = (Style)resource;
            }
            resource = TryFindResource("PartsPartListCutLengthHeader");
            if (resource != null)
            {
                columnCutLength.HeaderStyle = (Style)resource;
            }
            resource = TryFindResource("PartsPartListQuantityHeader");
            if (resource != null)
            {
                columnQuantity.HeaderStyle = (Style)resource;
            }
            resource = TryFindResource("PartsPartListAddHeader");
            if (resource != null)
            {
                columnAdd.HeaderStyle = (Style)resource;
            }
        }

        /// <summary>
        /// PreviewKeyDown tunnels before the grid's own KeyDown. Marking Enter handled here stops
        /// the grid's default Enter behaviour and keeps the key from bubbling, except in the
        /// quantity and cut-length columns, where the editing text boxes need it.
        /// </summary>
        private void dataGridPartsList_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Enter || e.Key == Key.Return)
            {
                DataGrid dataGrid = (DataGrid)e.Source;
                if (dataGrid == null || (dataGrid.CurrentColumn != columnQuantity &&
                    dataGrid.CurrentColumn != columnCutLength))
                {
                    // Stop the the enter key from bubbling up to the MainWindow
                    e.Handled = true;
                }
            }
        }

        /// <summary>
        /// Works together with the preview handler: Enter is acted on here only outside the
        /// quantity and cut-length columns, and only when a row is current.
        /// </summary>
        private void dataGridPartsList_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Enter || e.Key == Key.Return)
            {
                DataGrid dataGrid = (DataGrid)e.Source;
                if ((dataGrid == null || (dataGrid.CurrentColumn != columnQuantity &&
                    dataGrid.CurrentColumn != columnCutLength)) && dataGrid.CurrentItem != null)
                {
                    // Assumes the grid rows are PartViewModel objects and the DataContext is a
                    // PartSelectorMainContext; any other type throws InvalidCastException.
                    PartViewModel partVM = (PartViewModel)dataGrid.CurrentItem;
                    PartSelectorMainContext context = (PartSelectorMainContext)this.DataContext;

                    // Add the part in the event that the focus is on the Add button
                    context.AddPart(partVM);

                    // Stop the enter key from bubbling to the MainWindow
                    e.Handled = true;

                    // Signal to the MainWindow that the enter key has been pressed
                    RoutedEventArgs args = new RoutedEventArgs(TextBoxQuantityKeyUpEvent, this);
                    // Raises the quantity event rather than a separate one, so listeners handle an
                    // Enter on the row the same way as an Enter in the quantity box.
                    RaiseEvent(args);
                }
            }
            else if (e.Key == Key.Tab)
            {
                DataGrid dataGrid = (DataGrid)e.Source;
                if (dataGrid != null && dataGrid.CurrentItem != null && 
                    dataGrid.CurrentColumn == columnCutLength)
                {
                    // Workaround for the tab key not moving to the next element.
                    // This confirms the edit and causes the Add button to get the focus.
                    PartViewModel partVM = (PartViewModel)dataGrid.CurrentItem;
                    PartSelectorMainContext context = (PartSelectorMainContext)this.DataContext;

                    // Next follows tab order, so focus moves to whatever element comes after the
                    // current cell.
                    TraversalRequest tRequest = new TraversalRequest(FocusNavigationDirection.Next);

                    UIElement keyboardFocus = Keyboard.FocusedElement as UIElement;
                    // The test compares the runtime type's name, so focus is moved only when the
                    // cell itself has focus, not a text box inside it, and a subclass with another
                    // name does not match.
                    if (keyboardFocus != null && keyboardFocus.GetType().Name == "DataGridCell")
                    {
                        keyboardFocus.MoveFocus(tRequest);
                    }
                }
            }
        }
    }
}
