/*
 * Drives a quick-code picker made of a QuickCodeComboBox, a select button and an optional
 * QuickCodePreview. The constructor fills the drop-down, or in brand-filter mode disables it until
 * LoadQuickCodes is called with a brand, and wires the handlers that UnwireEvents later removes.
 * Typing, key-up and selection changes feed RecomputeQuickCodeFiltering, which narrows the list to
 * codes starting with the typed prefix, while focus, highlight and drop-down events refresh the
 * preview. Enter or the button resolves the current code through GetSelectedQuickCode and raises
 * QuickCodeSelected.
 */
using System;
using System.Windows.Controls;
using System.Windows.Input;

using WeltaRia.Data;
using WeltaRia.BusinessLogic;

namespace WeltaRia.UI
{
    public class QuickCodeUILogic
    {
        private MultiBrandDataAccess DataAccessDictionary { get; set; }
        private ParadigmPlusAppConfig AppConfig { get; set; }
        private System.Windows.UIElement ContainerControl { get; set; }
        private QuickCodeComboBox QuickCodeDropDown;
        private System.Windows.Controls.Button SelectQuickCodeButton;
        /// <summary>
        /// May start null; DoUpdateQuickCodePreviewDisplay then creates it on demand.
        /// </summary>
        private QuickCodePreview QuickCodePreviewControl;
        public delegate void OnQuickCodePreviewLoaded(QuickCodePreview QuickCodePreviewControl);
        /// <summary>
        /// Raised when the preview is created or when the drop-down opens with a measured width, so
        /// the host can place the preview; without a subscriber the drop-down width is not updated.
        /// </summary>
        public event OnQuickCodePreviewLoaded QuickCodePreviewControlLoaded;
        public delegate void OnQuickCodeSelected(QuickCode QuickCode);
        /// <summary>
        /// Raised only when Enter or the select button resolves a code.
        /// </summary>
        public event OnQuickCodeSelected QuickCodeSelected;

        /// <summary>
        /// Focus flags for the drop-down and the button, passed to the preview so it knows which
        /// control is active.
        /// </summary>
        private bool m_bQuickCodeDropDownActive = false;
        private bool m_bQuickCodeSelectActive = false;
        private bool HasQuickCodes { get; set; }
        /// <summary>
        /// Set while Items.Filter is replaced, so a selection change caused by re-filtering does
        /// not run RecomputeQuickCodeFiltering again.
        /// </summary>
        private bool m_bApplyingFilter = false;
        /// <summary>
        /// Last applied prefix; an unchanged prefix skips re-filtering.
        /// </summary>
        private string m_sCurrentQuickCodeFilter = string.Empty;

        public QuickCodeUILogic(Label QuickCodeLabel, QuickCodeComboBox QuickCodeDropDown, Button SelectQuickCodeButton,
                                QuickCodePreview QuickCodePreviewControl, MultiBrandDataAccess DataAccessDictionary, 
                                ParadigmPlusAppConfig AppConfig, System.Windows.UIElement ContainerControl,
                                QuickCodeList Codeslist, out bool HasQuickCodes)
        {
            this.QuickCodeDropDown = QuickCodeDropDown;
            this.SelectQuickCodeButton = SelectQuickCodeButton;
            this.QuickCodePreviewControl = QuickCodePreviewControl;
            this.DataAccessDictionary = DataAccessDictionary;
            this.AppConfig = AppConfig;
            this.ContainerControl = ContainerControl;
            // In brand-filter mode the list depends on a brand chosen later, so the controls are
            // disabled with a prompt naming the brand question, and HasQuickCodes is set true so
            // they stay visible until LoadQuickCodes fills them.
            if (AppConfig.EachBrandUsesSeparateNodeInProductTree && AppConfig.FilterQuickCodesByBrand)
            {
                //QuickCodeItem Code is showed as disabled when filtering by brand and each brand using separate node.
                string questionName = AppConfig.ProductSelectionBrandQuestionName;
                if (string.IsNullOrEmpty(questionName))
                {
                    questionName = WeltaRia.BusinessLogic.Resources.Strings.ProductSelectionBrandQuestionName;
                }
                QuickCodeDropDown.Text = WeltaRia.UI.Strings.QuickCodeSelectMessage + questionName;
                QuickCodeDropDown.IsEnabled = false;
                SelectQuickCodeButton.IsEnabled = false;
                this.HasQuickCodes = true;
            }
            else
            {
                // A null list means nothing was preloaded, so all quick codes are fetched and
                // sorted; a supplied list keeps its own order.
                if (Codeslist == null)
                {
                    Codeslist = AddFormBusinessLogic.GetQuickCodes(this.DataAccessDictionary);
                    Codeslist.Sort(new QuickCodeComparer());
                }

                //Clear data first
                QuickCodeDropDown.RemoveComboBoxItemValuesChangedHandlers();
                QuickCodeDropDown.Items.Clear();

                // Only visible codes become items; each keeps its QuickCode in Tag and shows Code,
                // which filtering and GetSelectedQuickCode rely on.
                foreach (QuickCode item in Codeslist)
                {
                    if (item.Visible)
                    {
                        ComboBoxItem NewItem = new ComboBoxItem();
                        NewItem.Tag = item;
                        NewItem.Content = item.Code;
                        QuickCodeDropDown.AddComboBoxItem(NewItem);
                    }
                }
                this.HasQuickCodes = QuickCodeDropDown.Items.Count > 0;
            }

            // The out parameter shadows the property, so this copies the property out; the check
            // below reads the same value through the parameter.
            HasQuickCodes = this.HasQuickCodes;

            // Each subscription here is mirrored in UnwireEvents; a new handler needs its removal
            // there too.
            QuickCodeDropDown.GotFocus += new System.Windows.RoutedEventHandler(cboQuickCode_GotFocus);
            QuickCodeDropDown.LostFocus += new System.Windows.RoutedEventHandler(cboQuickCode_LostFocus);
            QuickCodeDropDown.KeyUp += new KeyEventHandler(cboQuickCode_KeyUp);
            QuickCodeDropDown.BeforePreviewKeyDown += new KeyEventHandler(cboQuickCode_BeforePreviewKeyDown);
            QuickCodeDropDown.TextInput += new TextCompositionEventHandler(cboQuickCode_TextInput);
            QuickCodeDropDown.AfterSelectionChanged += new SelectionChangedEventHandler(cboQuickCode_AfterSelectionChanged);
            QuickCodeDropDown.HighlightedItemChanged += new EventHandler(cboQuickCode_HighlightedItemChanged);
            QuickCodeDropDown.AfterDropDownClosed += new EventHandler(cboQuickCode_AfterDropDownClosed);
            QuickCodeDropDown.DropDownOpened += new EventHandler(cboQuickCode_DropDownOpened);
            SelectQuickCodeButton.Click += new System.Windows.RoutedEventHandler(butSelect_Click);
            SelectQuickCodeButton.GotFocus += new System.Windows.RoutedEventHandler(butSelect_GotFocus);
            SelectQuickCodeButton.LostFocus += new System.Windows.RoutedEventHandler(butSelect_LostFocus);

            // With nothing to pick, the label, drop-down and button are collapsed rather than just
            // disabled.
            if (!HasQuickCodes)
            {
                SelectQuickCodeButton.IsEnabled = false;
                QuickCodeDropDown.IsEnabled = false;
                SelectQuickCodeButton.Visibility = System.Windows.Visibility.Collapsed;
                QuickCodeDropDown.Visibility = System.Windows.Visibility.Collapsed;
                QuickCodeLabel.Visibility = System.Windows.Visibility.Collapsed;
            }
        }
        
        //Clear the quick code combo box
        public void ClearQuickCodes()
        {
            QuickCodeDropDown.Items.Clear();
        }

        /// <summary>
        /// Works only in brand-filter mode, loading the codes for BrandID, optionally narrowed to
        /// those in CurrentProductTree; otherwise it returns the state set by the constructor.
        /// </summary>
        public bool LoadQuickCodes(TreeNodeList CurrentProductTree, int BrandID)
        {
            if (AppConfig.EachBrandUsesSeparateNodeInProductTree && AppConfig.FilterQuickCodesByBrand)
            {
                QuickCodeList QuickCodeList = AddFormBusinessLogic.GetQuickCodes(BrandID, this.DataAccessDictionary);
                if (AppConfig.FilterQuickCodesByProductTree)
                {
                    QuickCodeList = AddFormBusinessLogic.FilterQuickCodesByTree(CurrentProductTree, QuickCodeList);
                }
                HasQuickCodes = LoadQuickCodesIntoDropDown(QuickCodeList);
            }
            return HasQuickCodes;
        }

        public bool LoadQuickCodesIntoDropDown(QuickCodeList lQuickCodes)
        {
            // A null or empty list leaves the existing items and enabled state as they were and
            // only sets HasQuickCodes false; any non-empty list sets it true, even if none of its
            // codes is visible.
            if (lQuickCodes != null && lQuickCodes.Count > 0)
            {
                SelectQuickCodeButton.IsEnabled = true;
                QuickCodeDropDown.IsEnabled = true;

                //Clear data first
                QuickCodeDropDown.RemoveComboBoxItemValuesChangedHandlers();
                // Handlers were removed first because RemoveComboBoxItemValuesChangedHandlers only
                // walks items still in the list.
                QuickCodeDropDown.Items.Clear();
                QuickCodeDropDown.Text = string.Empty;

                foreach (QuickCode item in lQuickCodes)
                {
                    if (item.Visible)
                    {
                        ComboBoxItem NewItem = new ComboBoxItem();
                        NewItem.Tag = item;
                        NewItem.Content = item.Code;
                        QuickCodeDropDown.AddComboBoxItem(NewItem);
                    }
                }
                HasQuickCodes = true;
            }
            else
            {
                HasQuickCodes = false;
            }
            return HasQuickCodes;
        }

        /// <summary>
        /// Removing newly created delegates works because delegate equality compares target and
        /// method, so each line detaches the handler added in the constructor.
        /// </summary>
        public void UnwireEvents()
        {
            QuickCodeDropDown.GotFocus -= new System.Windows.RoutedEventHandler(cboQuickCode_GotFocus);
            QuickCodeDropDown.LostFocus -= new System.Windows.RoutedEventHandler(cboQuickCode_LostFocus);
            QuickCodeDropDown.KeyUp -= new KeyEventHandler(cboQuickCode_KeyUp);
            QuickCodeDropDown.BeforePreviewKeyDown -= new KeyEventHandler(cboQuickCode_BeforePreviewKeyDown);
            QuickCodeDropDown.TextInput -= new TextCompositionEventHandler(cboQuickCode_TextInput);
            QuickCodeDropDown.AfterSelectionChanged -= new SelectionChangedEventHandler(cboQuickCode_AfterSelectionChanged);
            QuickCodeDropDown.HighlightedItemChanged -= new EventHandler(cboQuickCode_HighlightedItemChanged);
            QuickCodeDropDown.AfterDropDownClosed -= new EventHandler(cboQuickCode_AfterDropDownClosed);
            QuickCodeDropDown.DropDownOpened -= new EventHandler(cboQuickCode_DropDownOpened);
            SelectQuickCodeButton.Click -= new System.Windows.RoutedEventHandler(butSelect_Click);
            SelectQuickCodeButton.GotFocus -= new System.Windows.RoutedEventHandler(butSelect_GotFocus);
            SelectQuickCodeButton.LostFocus -= new System.Windows.RoutedEventHandler(butSelect_LostFocus);
            QuickCodeDropDown.RemoveComboBoxItemValuesChangedHandlers();
        }

        /// <summary>
        /// After the list closes, the preview shows the code matching the typed text; a null result
        /// leaves the preview as it was.
        /// </summary>
        void cboQuickCode_AfterDropDownClosed(object sender, EventArgs e)
        {
            QuickCode newQuickCode = GetSelectedQuickCode(false, true);
            if (newQuickCode != null)
                DoUpdateQuickCodePreviewDisplay(newQuickCode);
        }

        /// <summary>
        /// Measures every item, starting from the drop-down's own width, and passes the widest on
        /// so the preview logic can widen DropDownWidth and re-raise QuickCodePreviewControlLoaded.
        /// Example: Width 120 with items measuring 90 and 150 passes 150. Nothing happens until a
        /// preview control exists.
        /// </summary>
        void cboQuickCode_DropDownOpened(object sender, EventArgs e)
        {
            if (QuickCodePreviewControl != null)
            {
                double dWidth = QuickCodeDropDown.Width;
                foreach (ComboBoxItem item in QuickCodeDropDown.Items)
                {
                    item.Measure(new System.Windows.Size(double.PositiveInfinity, double.PositiveInfinity));
                    if (item.DesiredSize.Width > dWidth)
                    {
                        dWidth = item.DesiredSize.Width;
                    }
                }
                DoUpdateQuickCodePreviewDisplay(GetSelectedQuickCode(false, true), dWidth);
            }
        }

        private void cboQuickCode_AfterSelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ComboBoxItem SelectedQuickCodeItem = (ComboBoxItem)QuickCodeDropDown.SelectedItem;
            QuickCode QuickCode = null;
            if (SelectedQuickCodeItem != null)
                QuickCode = (QuickCode)SelectedQuickCodeItem.Tag;

            if (QuickCode != null)
                DoUpdateQuickCodePreviewDisplay(QuickCode);

            // Skipped while Items.Filter is being replaced, which would otherwise recurse.
            if (!m_bApplyingFilter)
                RecomputeQuickCodeFiltering();
        }

        private void cboQuickCode_HighlightedItemChanged(object sender, EventArgs e)
        {
            // The combo box passes the highlighted ComboBoxItem as sender, so the preview follows
            // the highlight rather than the selection.
            ComboBoxItem SelectedQuickCodeItem = (ComboBoxItem)sender;
            QuickCode QuickCode = null;
            if (SelectedQuickCodeItem != null)
                QuickCode = (QuickCode)SelectedQuickCodeItem.Tag;

            if (QuickCode != null)
                DoUpdateQuickCodePreviewDisplay(QuickCode);
        }

        private void cboQuickCode_GotFocus(object sender, System.Windows.RoutedEventArgs e)
        {
            m_bQuickCodeDropDownActive = true;
            // Verifies text so a selection that no longer matches what is typed is not previewed.
            DoUpdateQuickCodePreviewDisplay(GetSelectedQuickCode(false, true));
        }

        private void cboQuickCode_LostFocus(object sender, System.Windows.RoutedEventArgs e)
        {
            m_bQuickCodeDropDownActive = false;
            if (QuickCodePreviewControl != null)
                QuickCodePreviewControl.Visibility = System.Windows.Visibility.Hidden;
        }

        private void cboQuickCode_KeyUp(object sender, KeyEventArgs e)
        {
            // Both key releases and typed text re-filter; the guard keeps either from running
            // while a filter is being applied.
            if (!m_bApplyingFilter)
                RecomputeQuickCodeFiltering();
        }

        private void cboQuickCode_TextInput(object sender, TextCompositionEventArgs e)
        {
            if (!m_bApplyingFilter)
                RecomputeQuickCodeFiltering();
        }

        private void cboQuickCode_BeforePreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Keys are handled only while the container is absent or visible.
            if (ContainerControl == null || ContainerControl.Visibility == System.Windows.Visibility.Visible)
            {
                // Key.Enter and Key.Return share one value, so either test matches the same key;
                // marking it handled makes QuickCodeComboBox skip the base key handling.
                if (e.Key == System.Windows.Input.Key.Enter || e.Key == System.Windows.Input.Key.Return)
                {
                    DoSelectCurrentQuickCode();
                    e.Handled = true;
                }
                else if ((e.Key == System.Windows.Input.Key.Down) && !String.IsNullOrEmpty(QuickCodeDropDown.Text) && QuickCodeDropDown.Items.Count > 0)
                {
                    // Down with text typed and nothing highlighted jumps to the first item passing
                    // the filter and opens the list; handling the key keeps the base class from
                    // also moving the selection. When an item is already highlighted, the base
                    // ComboBox handles Down as usual.
                    bool bAnyHighlightedItem = false;
                    foreach (ComboBoxItem item in QuickCodeDropDown.Items)
                    {
                        if (item.IsHighlighted)
                        {
                            bAnyHighlightedItem = true;
                            break;
                        }
                    }

                    if (!bAnyHighlightedItem)
                    {
                        ComboBoxItem itemFirstUnfiltered = FindFirstUnfilteredItem();

                        if (itemFirstUnfiltered != null)
                        {
                            QuickCodeDropDown.SelectedItem = itemFirstUnfiltered;
                            QuickCodeDropDown.IsDropDownOpen = true;
                            e.Handled = true;
                        }
                    }
                }
            }
        }

        private void butSelect_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            DoSelectCurrentQuickCode();
        }

        private void butSelect_GotFocus(object sender, System.Windows.RoutedEventArgs e)
        {
            m_bQuickCodeSelectActive = true;
            // Unlike the drop-down's focus handler, the text is not verified, so the current
            // selection is previewed even if the typed text differs.
            DoUpdateQuickCodePreviewDisplay(GetSelectedQuickCode(false, false));
        }

        private void butSelect_LostFocus(object sender, System.Windows.RoutedEventArgs e)
        {
            m_bQuickCodeSelectActive = false;
            if (QuickCodePreviewControl != null)
                QuickCodePreviewControl.Visibility = System.Windows.Visibility.Hidden;
        }

        private void DoSelectCurrentQuickCode()
        {
            // AutoSelect makes an item matched by text become the selection before the event is
            // raised.
            QuickCode newQuickCode = GetSelectedQuickCode(true, false);
            if (newQuickCode != null)
                QuickCodeSelected(newQuickCode);
        }

        private void RecomputeQuickCodeFiltering()
        {
            ComboBoxItem currentSelectedItem = (ComboBoxItem)QuickCodeDropDown.SelectedItem;
            //for some strange reason, at this point, the combo box's selected item reverts to what was originally selected
            //even if it has since changed (the drop down shows one of the filtered things while still showing the original item as selected)
            //stashing a reference and switching back 
            TextBox EditableTextBox = QuickCodeDropDown.Template.FindName("PART_EditableTextBox", QuickCodeDropDown) as TextBox;
            // The template's text box is read directly because its selection separates typed text
            // from auto-completed text; the template must already be applied.
            string Text = EditableTextBox.Text;

            DoUpdateQuickCodePreviewDisplay(GetSelectedQuickCode(false,true));
            string sFilter = null;

            int SelectionLength = EditableTextBox.SelectionLength;
            int SelectionStart = EditableTextBox.SelectionStart;
            int CaretIndex = EditableTextBox.CaretIndex;

            // Empty text clears the filter. A selection starting after position 0 marks an
            // auto-completed tail, so only the text before it counts. Otherwise the whole text
            // counts unless all of it is selected, in which case sFilter stays null and the filter
            // is left alone. Example: text "AB12" with "12" selected (start 2, length 2) gives
            // filter "AB".
            if (string.IsNullOrEmpty(Text))
                sFilter = string.Empty;
            else if (SelectionLength > 0 && SelectionStart > 0)
                sFilter = Text.Substring(0, EditableTextBox.SelectionStart);
            else if(Text.Length != SelectionLength)
                sFilter = Text;
            // Setting Items.Filter re-evaluates every item and may change the selection, hence the
            // guard flag around it.
            if (sFilter != null && !sFilter.Equals(m_sCurrentQuickCodeFilter))
            {
                m_bApplyingFilter = true;
                m_sCurrentQuickCodeFilter = sFilter;
                QuickCodeDropDown.Items.Filter = new Predicate<object>(this.DoFilter);
                m_bApplyingFilter = false;
                
                //we have to replicate highlight behaviour only if the item is matched by the filter
                if (currentSelectedItem != null && QuickCodeDropDown.SelectedItem != currentSelectedItem && DoFilter(currentSelectedItem))
                {
                    QuickCodeDropDown.SelectedItem = currentSelectedItem;
                    // Text and caret are restored too, so re-selecting the item does not replace
                    // what was typed.
                    EditableTextBox.Text = Text;
                    EditableTextBox.CaretIndex = CaretIndex;
                }
            }

            // The list stays open only while there is text and some item passes the filter; the
            // saved text selection is then reapplied so an auto-completed tail stays selected.
            QuickCodeDropDown.IsDropDownOpen = (!string.IsNullOrEmpty(Text) && FindFirstUnfilteredItem() != null);
            if (SelectionLength > 0)
                EditableTextBox.Select(SelectionStart, SelectionLength);
        }
        /// <summary>
        /// -1 means no width, so no preview is created unless a code is given.
        /// </summary>
        private void DoUpdateQuickCodePreviewDisplay(QuickCode QuickCode)
        {
            DoUpdateQuickCodePreviewDisplay(QuickCode, -1);
        }

        private void DoUpdateQuickCodePreviewDisplay(QuickCode QuickCode, double desiredMarginLeft)
        {
            // Entered when a preview must be created for a code, or when a width was measured on
            // drop-down open. The loaded event is raised in both cases so the host can place the
            // control; with no subscriber the width is dropped, but a new preview is still kept
            // and updated below.
            if ((QuickCodePreviewControl == null && QuickCode != null) || (desiredMarginLeft > -1))
            {
                if (QuickCodePreviewControl == null)
                {
                    QuickCodePreviewControl = new QuickCodePreview();
                }
                if (QuickCodePreviewControlLoaded != null)
                {
                    if (desiredMarginLeft > -1)
                        QuickCodeDropDown.DropDownWidth = desiredMarginLeft;

                    QuickCodePreviewControlLoaded(QuickCodePreviewControl);
                }
            }

            // Refreshed on every call, also with a null code, together with both focus flags.
            if (QuickCodePreviewControl != null)
            {
                QuickCodePreviewControl.UpdateQuickCodePreviewDisplay(QuickCode, m_bQuickCodeDropDownActive, m_bQuickCodeSelectActive, DataAccessDictionary, AppConfig);
            }
        }

        /// <summary>
        /// Takes the selected item's code, dropped when VerifyText is set and the typed text
        /// differs from it ignoring case, else the first item whose code equals the text ignoring
        /// case. Example: selection "AB12" with text "ab12" is kept; with text "ab1" it is dropped
        /// and the items are searched for "ab1". AutoSelect also selects an item found by text.
        /// </summary>
        private QuickCode GetSelectedQuickCode(bool AutoSelect, bool VerifyText)
        {
            ComboBoxItem SelectedQuickCodeItem = (ComboBoxItem)QuickCodeDropDown.SelectedItem;
            QuickCode QuickCode = null;
            if (SelectedQuickCodeItem != null)
                QuickCode = (QuickCode)SelectedQuickCodeItem.Tag;

            string QuickCodeText = QuickCodeDropDown.Text;
            if (VerifyText && QuickCode != null && QuickCodeText.ToLower() != QuickCode.Code.ToLower())
                QuickCode = null;

            if (QuickCode == null && !String.IsNullOrEmpty(QuickCodeText))
            {
                foreach (ComboBoxItem item in QuickCodeDropDown.Items)
                {
                    QuickCode TestQuickCode = (QuickCode)item.Tag;
                    if (TestQuickCode.Code.ToLower() == QuickCodeText.ToLower())
                    {
                        QuickCode = TestQuickCode;
                        if (AutoSelect)
                            QuickCodeDropDown.SelectedItem = item;
                        break;

                    }
                }
            }

            return QuickCode;
        }

        /// <summary>
        /// Returns the first item passing DoFilter, or null; decides whether the list may open and
        /// which item Down selects.
        /// </summary>
        private ComboBoxItem FindFirstUnfilteredItem()
        {
            ComboBoxItem foundItem = null;
            foreach (ComboBoxItem item in QuickCodeDropDown.Items)
            {
                if (DoFilter(item))
                {
                    foundItem = item;
                    break;
                }
            }
            return foundItem;
        }

        /// <summary>
        /// An empty filter passes every item; otherwise the code must start with the filter
        /// ignoring case, so "ab" passes "AB12" but not "XAB".
        /// </summary>
        private bool DoFilter(object Target)
        {
            return string.IsNullOrEmpty(m_sCurrentQuickCodeFilter) ||
                        ((QuickCode)((ComboBoxItem)Target).Tag).Code.StartsWith(m_sCurrentQuickCodeFilter, StringComparison.InvariantCultureIgnoreCase);
        }
    }
}
