using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace PartSelectorUI
{
    /// <summary>
    /// Interaction logic for PartsMainControl.xaml
    /// </summary>
    public partial class PartsMainControl : UserControl
    {
        /// <summary>
        /// The parent window of this control
        /// </summary>
        private MainWindow _parentWindow;

        /// <summary>
        /// Constructor
        /// </summary>
        public PartsMainControl()
        {
            // The handlers are subscribed after InitializeComponent, because partListControl only
            // exists once the XAML has loaded.
            InitializeComponent();

            this.buttonAccept.Content = PartSelectorUI.resources.Strings.Accept;
            this.buttonCancel.Content = PartSelectorUI.resources.Strings.Cancel;
            this.textBlockPartNumberFilterWatermark.Text = PartSelectorUI.resources.Strings.PartNumber;
            this.textBlockPartDescriptionFilterWatermark.Text = PartSelectorUI.resources.Strings.Description;
            this.buttonFilter.Content = PartSelectorUI.resources.Strings.Search;

            // These two subscriptions are how Enter in the grid's quantity and cut length editors
            // sends focus back to the filter box.
            partListControl.TextBoxQuantityKeyUp += PartListControl_TextBoxQuantityKeyUp;
            partListControl.TextBoxCutLengthKeyUp += PartListControl_TextBoxCutLengthKeyUp;
        }

        /// <summary>
        /// Handle the keyup for the description textbox. Force the selection of the first
        /// matching row on pressing enter.
        /// </summary>
        private void textBoxPartDescriptionFilter_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Enter)
            {
                // The focus steps below need at least one row. The first row is selected
                // afterwards whether or not a cell was found.
                if (this.partListControl.dataGridPartsList.HasItems)
                {
                    // Focus on the quantity textbox on index 5 for the first part in the part list data grid.
                    DataGridCell cell = DataGridPlus.GetCell(this.partListControl.dataGridPartsList, 0, 5);
                    // Column index 5 is the quantity column, counted from columnImage in
                    // PartList.xaml. Reordering those columns breaks this index.
                    if (cell != null)
                    {
                        // Had to flip these values in order fo the setter to always process. In .Net 3.5 SP1 there is
                        // an issue where the binding does not process the value change, because the value of the control
                        // does not change. In this case the first dummy control does not see the focusable property change
                        // on the actual control.
                        cell.Focusable = false;
                        // Order matters here. The cell must be focused before BeginEdit, and the
                        // editor must exist before MoveFocus can land inside its TextBox.
                        cell.Focusable = true;
                        // Move focus to the cell, which will activate it
                        cell.Focus();
                        // Start the edit of the quantity
                        this.partListControl.dataGridPartsList.BeginEdit();
                        // Transition focus to the next control, which is the actual control for the quantity
                        // this will position the cursor in the textbox
                        UIElement keyboardFocus = Keyboard.FocusedElement as UIElement;
                        // Keyboard.FocusedElement is used without a null check, so this relies on
                        // the cell having taken focus above.
                        keyboardFocus.MoveFocus(new TraversalRequest(FocusNavigationDirection.Next));
                    }
                }
                // Select the first item
                this.partListControl.dataGridPartsList.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Called to signal the MainWindow that the enter key has been pressed.
        /// </summary>
        private void PartListControl_TextBoxQuantityKeyUp(Object sender, RoutedEventArgs e)
        {
            // Focus returns to the part-number filter only when the selected part needs no cut
            // length, or already has one entered. Otherwise the user stays on the row to fill it
            // in.
            PartSelectorMainContext context = (PartSelectorMainContext)((PartList)sender).DataContext;
            // For single Add mode, the quantity and cut length will already be verified as they should be
            // in the valid range
            if (!context.SelectedPart.AllowsCutLength || (context.SelectedPart.AllowsCutLength &&
                context.SelectedPart.CutLength.Length != 0))
            {
                this.textBoxPartNumberFilter.Focus();
            }            
        }

        /// <summary>
        /// Called to signal the MainWindow that the enter key has been pressed.
        /// </summary>
        private void PartListControl_TextBoxCutLengthKeyUp(Object sender, RoutedEventArgs e)
        {
            // Returning to the filter needs three things: a non-empty cut length, no validation
            // errors, and IsValid. Any failure keeps focus in the grid.
            PartSelectorMainContext context = (PartSelectorMainContext)((PartList)sender).DataContext;
            // For single Add mode, the quantity and cut length will already be verified as they should be
            // in the valid range
            if (context.SelectedPart.CutLength.Length != 0 &&
                !context.SelectedPart.HasErrors && context.SelectedPart.IsValid)
            {
                this.textBoxPartNumberFilter.Focus();
            }
        }

        /// <summary>
        /// Handle the keyup for the part number textbox. Force the selection of the first matching
        /// row on pressing enter.
        /// </summary>
        private void textBoxPartNumberFilter_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Enter)
            {
                // Identical to the description filter handler. Keep both in step if the column
                // index or the focus sequence changes.
                if (this.partListControl.dataGridPartsList.HasItems)
                {
                    // Focus is on the quantity textbox on index 5 for the first part in the part list data grid.
                    DataGridCell cell = DataGridPlus.GetCell(this.partListControl.dataGridPartsList, 0, 5);
                    if (cell != null)
                    {
                        // Had to flip these values in order fo the setter to always process. In .Net 3.5 SP1 there is
                        // an issue where the binding does not process the value change, because the value of the control
                        // does not change. In this case the first dummy control does not see the focusable property change
                        // on the actual control.
                        cell.Focusable = false;
                        cell.Focusable = true;
                        // Move focus to the cell, which will activate it
                        cell.Focus();
                        // Start the edit of the quantity
                        this.partListControl.dataGridPartsList.BeginEdit();
                        // Transition focus to the next control, which is the actual control for the quantity
                        // this will position the cursor in the textbox
                        UIElement keyboardFocus = Keyboard.FocusedElement as UIElement;
                        keyboardFocus.MoveFocus(new TraversalRequest(FocusNavigationDirection.Next));

                    }
                }
                // Select the first item
                this.partListControl.dataGridPartsList.SelectedIndex = 0;
            }
        }

        /// <summary>
        /// Initialize the control
        /// </summary>
        public void Initialize(MainWindow parentWindow)
        {
            // Until this is called, Accept and Cancel do nothing, because CloseMainWindow skips a
            // null parent.
            this._parentWindow = parentWindow;
        }

        /// <summary>
        /// Close the main window
        /// </summary>
        private void CloseMainWindow(bool dialogResult)
        {
            if (this._parentWindow != null)
            {
                // WPF allows DialogResult to be set only on a window opened with ShowDialog;
                // otherwise it throws InvalidOperationException. Setting it before Close passes
                // the result back to the caller.
                this._parentWindow.DialogResult = dialogResult;
                this._parentWindow.Close();
            }
        }

        #region Button Event Handlers

        /// <summary>
        /// Accept the selection of parts and close the window
        /// </summary>
        private void buttonAccept_Click(object sender, RoutedEventArgs e)
        {
            CloseMainWindow(true);
        }

        /// <summary>
        /// Close the window without saving changes
        /// </summary>
        private void buttonCancel_Click(object sender, RoutedEventArgs e)
        {
            CloseMainWindow(false);
        }
        #endregion
    }
}
