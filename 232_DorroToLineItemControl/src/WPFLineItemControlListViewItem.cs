namespace DorroTo.LineItemControl
{
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using System.Windows.Media;

    /// <summary>
    /// A class representing a line item row in the grid
    /// </summary>
    public class WPFLineItemControlListViewItem : System.Windows.Controls.ListViewItem
    {
        /// <summary>
        /// Handles the left-mouse button down event
        /// </summary>
        /// <param name="e">Mouse button event args</param>
        protected override void OnMouseLeftButtonDown(System.Windows.Input.MouseButtonEventArgs e)
        {
            // Only allow de-selection if the user is clicking really onto a listviewitem
                
            if (this.IsSelected && (Keyboard.Modifiers & ModifierKeys.Control) == 0)
            {
                // When the row is already selected and Ctrl is not held, the base press handler is
                // skipped, so the press does not change the selection. For that case, selection is
                // applied on release instead.
                return;
            }

            // With Ctrl held, or on a row that is not yet selected, the base press handling runs
            // here as usual.
            base.OnMouseLeftButtonDown(e);
        }

        /// <summary>
        /// Handles the left-mouse button up event
        /// </summary>
        /// <param name="e">Mouse button event args</param>
        protected override void OnMouseLeftButtonUp(System.Windows.Input.MouseButtonEventArgs e)
        {
            // Without Ctrl, the base press handling runs again on release, with the release args
            // passed to it. This applies the selection that was skipped on press for an already
            // selected row. With Ctrl held, release leaves the selection as the press set it.
            if ((Keyboard.Modifiers & ModifierKeys.Control) == 0)
            {
                // Only allow selection if the user is clicking really onto a listviewitem

                base.OnMouseLeftButtonDown(e);
            }

            base.OnMouseLeftButtonUp(e);
        }

        /// <summary>
        /// Used to set whether or not this line item is a Master, and has multiple children lines
        /// </summary>
        /// <remarks>This property is used for resource style triggering</remarks>
        public static DependencyProperty IsLineItemMasterWithMultipleChildrenProperty = 
            DependencyProperty.Register("IsLineItemMasterWithMultipleChildren", typeof(bool), typeof(WPFLineItemControlListViewItem));

        /// <summary>
        /// Used to set whether or not this line item is a Master, and has multiple children lines
        /// </summary>
        /// <remarks>This property is intended for binding</remarks>
        public bool IsLineItemMasterWithMultipleChildren
        {
            get
            {
                // Registered with no metadata, so the value is false until SetValue or a binding
                // sets it. The wrapper only forwards to GetValue and SetValue.
                return (bool)this.GetValue(IsLineItemMasterWithMultipleChildrenProperty);
            }
            set
            {
                this.SetValue(IsLineItemMasterWithMultipleChildrenProperty, value);
            }
        }

        /// <summary>
        /// Used to set whether or not this line item is the last child master which has at least one visible line item
        /// </summary>
        /// <remarks>This property is used for resource style triggering</remarks>
        public static DependencyProperty IsLineItemLastVisualChildProperty = 
            DependencyProperty.Register("IsLineItemLastVisualChild", typeof(bool), typeof(WPFLineItemControlListViewItem));

        /// <summary>
        /// Used to set whether or not this line item is last child master which has at least one visible line item
        /// </summary>
        /// <remarks>This property is intended for binding</remarks>
        public bool IsLineItemLastVisualChild
        {
            get
            {
                return (bool)this.GetValue(IsLineItemLastVisualChildProperty);
            }
            set
            {
                this.SetValue(IsLineItemLastVisualChildProperty, value);
            }
        }

        /// <summary>
        /// Used to set whether or not this line item is a Master, and has multiple children lines visible
        /// </summary>
        /// <remarks>This property is used for resource style triggering</remarks>
        public static DependencyProperty IsLineItemMasterWithMultipleVisibleChildrenProperty =
            DependencyProperty.Register("IsLineItemMasterWithMultipleVisibleChildren", typeof(bool), typeof(WPFLineItemControlListViewItem));

        /// <summary>
        /// Used to set whether or not this line item is a Master, and has multiple children lines visible
        /// </summary>
        /// <remarks>This property is intended for binding</remarks>
        public bool IsLineItemMasterWithMultipleVisibleChildren
        {
            get
            {
                return (bool)this.GetValue(IsLineItemMasterWithMultipleVisibleChildrenProperty);
            }
            set
            {
                this.SetValue(IsLineItemMasterWithMultipleVisibleChildrenProperty, value);
            }
        }

        /// <summary>
        /// Used to set whether or not this line item is a Master
        /// </summary>
        /// <remarks>This property is used for resource style triggering</remarks>
        public static DependencyProperty IsLineItemMasterProperty =
            DependencyProperty.Register("IsLineItemMaster", typeof(bool), typeof(WPFLineItemControlListViewItem));

        /// <summary>
        /// Used to set whether or not this line item is a Master
        /// </summary>
        /// <remarks>This property is intended for binding</remarks>
        public bool IsLineItemMaster
        {
            get
            {
                return (bool)this.GetValue(IsLineItemMasterProperty);
            }
            set
            {
                this.SetValue(IsLineItemMasterProperty, value);
            }
        }

        /// <summary>
        /// Used to set whether or not this line item is an actual line item
        /// </summary>
        /// <remarks>This property is used for resource style triggering</remarks>
        public static DependencyProperty IsLineItemProperty =
            DependencyProperty.Register("IsLineItem", typeof(bool), typeof(WPFLineItemControlListViewItem));

        /// <summary>
        /// Used to set whether or not this line item is an actual line item
        /// </summary>
        /// <remarks>This property is intended for binding</remarks>
        public bool IsLineItem
        {
            get
            {
                return (bool)this.GetValue(IsLineItemProperty);
            }
            set
            {
                this.SetValue(IsLineItemProperty, value);
            }
        }

        /// <summary>
        /// Used to set whether or not this line item is a line item with siblings
        /// </summary>
        /// <remarks>This property is used for resource style triggering</remarks>
        public static DependencyProperty IsLineItemWithSiblingsProperty =
            DependencyProperty.Register("IsLineItemWithSiblings", typeof(bool), typeof(WPFLineItemControlListViewItem));

        /// <summary>
        /// Used to set whether or not this line item is a line item with siblings
        /// </summary>
        /// <remarks>This property is intended for binding</remarks>
        public bool IsLineItemWithSiblings
        {
            get
            {
                return (bool)this.GetValue(IsLineItemWithSiblingsProperty);
            }
            set
            {
                this.SetValue(IsLineItemWithSiblingsProperty, value);
            }
        }

        /// <summary>
        /// Used to set whether or not the UI is highlighting this row (mouse over)
        /// </summary>
        /// <remarks>This property is used for resource style triggering</remarks>
        public static DependencyProperty UserMouseOverProperty = DependencyProperty.Register(
            "UserMouseOver", typeof(bool), typeof(WPFLineItemControlListViewItem), new FrameworkPropertyMetadata(IsUserMouseOverChanged));

        /// <summary>
        /// Used to set whether or not the UI is highlighting this row (mouse over)
        /// </summary>
        /// <remarks>This property is intended for binding</remarks>
        public bool UserMouseOver
        {
            get
            {
                // Setting this runs IsUserMouseOverChanged. Setting the value it already holds
                // does not, because the property system calls the callback only on a real change.
                return (bool)this.GetValue(UserMouseOverProperty);
            }
            set
            {
                this.SetValue(UserMouseOverProperty, value);
            }
        }

        /// <summary>
        /// This function catches the event when the UserMouseOverProperty is changed and refeshes the associated line item display
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void IsUserMouseOverChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {            
            // Only forwards the new hover state to the row's WPFLineItemDisplayControl; no brush
            // is changed here. Content must be LineItemDisplayData, and a non-null Parent must be
            // a WPFLineItemDisplayControl or the cast throws.
            if (d is WPFLineItemControlListViewItem)
            {
                WPFLineItemControlListViewItem listViewItem = d as WPFLineItemControlListViewItem;
                
                if (listViewItem != null && listViewItem.Content != null && listViewItem.Content is LineItemDisplayData )
                {
                    LineItemDisplayData liData = (LineItemDisplayData)listViewItem.Content;
                    
                    if ( liData.Parent != null)
                    {
                        ((WPFLineItemDisplayControl)liData.Parent).IsUserMouseOver = ((bool)e.NewValue);
                    }
                }
            }
        }

        /// <summary>
        /// Used to set whether or not the UI is highlighting this row (any reason)
        /// </summary>
        /// <remarks>This property is used for resource style triggering</remarks>
        public static DependencyProperty UserHighlightProperty = DependencyProperty.Register(
            "UserHighlight", typeof(bool), typeof(WPFLineItemControlListViewItem), new FrameworkPropertyMetadata(IsUserHighlightChanged));

        /// <summary>
        /// Used to set whether or not the UI is highlighting this row (any reason)
        /// </summary>
        /// <remarks>This property is intended for binding</remarks>
        public bool UserHighlight
        {
            get
            {
                return (bool)this.GetValue(UserHighlightProperty);
            }
            set
            {
                this.SetValue(UserHighlightProperty, value);
            }
        }

        /// <summary>
        /// This function catches the event when the UserHighlightProperty is changed and refreshes the associated line item display
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void IsUserHighlightChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is WPFLineItemControlListViewItem)
            {
                WPFLineItemControlListViewItem listViewItem = d as WPFLineItemControlListViewItem;

                if (listViewItem != null && listViewItem.Content != null && listViewItem.Content is LineItemDisplayData)
                {
                    LineItemDisplayData liData = (LineItemDisplayData)listViewItem.Content;

                    if (liData.Parent != null)
                    {
                        // When the template has not been applied, bd is null and only the
                        // parent's IsUserHighlight is updated; no brush is painted.
                        Border bd = (Border)listViewItem.GetTemplateChild("Border");
                        if (bd == null)
                        {
                            if (e.NewValue != null)
                            {
                                ((WPFLineItemDisplayControl)liData.Parent).IsUserHighlight = ((bool)e.NewValue);
                            }
                            return;
                        }
                        // The comparisons with Color.White below use System.Drawing equality,
                        // which also compares the known-colour name. A white made with
                        // Color.FromArgb(255, 255, 255, 255) is not equal and takes the coloured
                        // branches.
                        System.Drawing.Color bgColor = liData.LineStyle.BackColor;

                        // A null NewValue comes only from args built by a caller of
                        // ForceHightlightChanged. It paints the plain line colour and returns
                        // before the parent control is updated.
                        if (e.NewValue == null)
                        {
                            bd.Background = CreateBackgroundBrush(GetColorFromLegacyColor(bgColor), 1.0);
                            return;
                        }

                        ((WPFLineItemDisplayControl)liData.Parent).IsUserHighlight = ((bool)e.NewValue);

                        LinearGradientBrush tempHighlightColor = new LinearGradientBrush();
                        SolidColorBrush tempSelectColor = new SolidColorBrush();
                        Color selectedColor = new Color();

                        // Check if the highlight color has overridden in the resources
                        if (liData.SharedResources.Styles["CustomHighlightedLine"] != null)
                        {
                            // A missing key makes the ResourceDictionary indexer return null, so
                            // the custom entry is optional. When it is present it must be a
                            // LinearGradientBrush, or the cast throws.
                            tempHighlightColor = (LinearGradientBrush)liData.SharedResources.Styles["CustomHighlightedLine"];
                        }
                        else
                        {
                            // The key is spelled HightlightedLine and must match the resource
                            // entry exactly.
                            tempHighlightColor = (LinearGradientBrush)liData.SharedResources.Styles["HightlightedLine"];
                        }

                        // Check if the selected color has overridden in the resources
                        if (liData.SharedResources.Styles["CustomSelectedBackgroundBrush"] != null)
                        {
                            // The custom entry must be a SolidColorBrush for this cast to succeed.
                            tempSelectColor = (SolidColorBrush)liData.SharedResources.Styles["CustomSelectedBackgroundBrush"];
                            // Extracting the color from the selected brush
                            selectedColor = ((SolidColorBrush)liData.SharedResources.Styles["CustomSelectedBackgroundBrush"]).Color;
                        }
                        else
                        {
                            // SelectedBackgroundBrush must exist when there is no custom entry,
                            // because reading Color from a null brush throws.
                            tempSelectColor = (SolidColorBrush)liData.SharedResources.Styles["SelectedBackgroundBrush"];
                            selectedColor = ((SolidColorBrush)liData.SharedResources.Styles["SelectedBackgroundBrush"]).Color;
                        }

                        // Gradients run from top to bottom. Highlighted and selected: selection
                        // colour fading to the line colour. Highlighted only: the HightlightedLine
                        // brush on white lines, otherwise line colour fading to white. Selected
                        // only: solid selection colour on white lines, otherwise line colour
                        // fading to selection colour. Neither: solid line colour.
                        if ((bool)e.NewValue)
                        {
                            // For certain categories with White as background color, a highlighted line decorator will not be visible, thus we use the select color as a Highlight Decoration solution
                            if (listViewItem.UserSelected)
                            {
                                if (bgColor == System.Drawing.Color.White)
                                {
                                    bd.Background = CreateBackgroundGradiantBrush(selectedColor, GetColorFromLegacyColor(System.Drawing.Color.White), 1.0);

                                }
                                else
                                {
                                    bd.Background = CreateBackgroundGradiantBrush(selectedColor
                                                                                 , GetColorFromLegacyColor(bgColor), 1.0);
                                }
                            }
                            else
                            {
                                if (bgColor == System.Drawing.Color.White)
                                {
                                    bd.Background = tempHighlightColor;
                                }
                                else
                                {
                                    Color normalBGColor = GetColorFromLegacyColor(bgColor);
                                    Color WhiteBGColor = GetColorFromLegacyColor(System.Drawing.Color.White);

                                    bd.Background = CreateBackgroundGradiantBrush(normalBGColor, WhiteBGColor, 1.0);
                                }
                            }
                        }
                        else
                        {
                            if (listViewItem.UserSelected)
                            {
                                if (bgColor == System.Drawing.Color.White)
                                {
                                    bd.Background = CreateBackgroundBrush(selectedColor, 1.0);
                                }
                                else
                                {
                                    Color normalBGColor = GetColorFromLegacyColor(bgColor);
                                    Color SelectedBGColor = selectedColor;
                                    bd.Background = CreateBackgroundGradiantBrush(normalBGColor, SelectedBGColor, 1.0);
                                }
                            }
                            else
                            {
                                bd.Background = CreateBackgroundBrush(GetColorFromLegacyColor(bgColor), 1.0);
                            }
                        }
                    }
                }
            }
        }

        #region Highlight checking
        /// <summary>
        /// Used to force a local highlight test against the dependancy propertly FOR PERFORMANCE
        /// </summary>
        public void ForceHightlightChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // Repaints without changing UserHighlight, since setting an unchanged value never
            // reaches the handler. Args with a null NewValue reset the row to its line colour.
            IsUserHighlightChanged(d, e);
        }

        /// <summary>
        /// Used to force a local selectchange test against the dependancy property FOR PERFORMANCE
        /// </summary>
        public void ForceSelectChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // Repaints without changing UserSelected. A null NewValue is treated as selected and
            // also sets the parent's IsUserSelected to true.
            IsUserSelectedChanged(d, e);
        }

        private static LinearGradientBrush CreateBackgroundGradiantBrush(Color ColorFrom, Color ColorTo, double Opacity)
        {
            // ColorFrom sits at the top edge (0,0) and ColorTo at the bottom edge (0,1), in
            // coordinates relative to the painted area.
            LinearGradientBrush brush = new LinearGradientBrush(ColorFrom, ColorTo, new Point(0, 0), new Point(0, 1));
            brush.Opacity = Opacity;
            return brush;
        }

        private static Color GetColorFromLegacyColor(System.Drawing.Color color)
        {
            // Alpha is carried over. Only the ARGB values survive, not the colour name, so the
            // result is not affected by the name check used on System.Drawing colours.
            return Color.FromArgb(color.A, color.R, color.G, color.B);
        }

        private static SolidColorBrush CreateBackgroundBrush(Color color, double Opacity)
        {
            SolidColorBrush brush = new SolidColorBrush(color);

            brush.Opacity = Opacity;

            return brush;
        }
        #endregion

        /// <summary>
        /// Used to set whether or not the UI is selecing this row (any reason)
        /// </summary>
        /// <remarks>This property is used for resource style triggering</remarks>
        public static DependencyProperty UserSelectedProperty = DependencyProperty.Register(
            "UserSelected", typeof(bool), typeof(WPFLineItemControlListViewItem), new FrameworkPropertyMetadata(IsUserSelectedChanged));

        /// <summary>
        /// Used to set whether or not the UI is selecting this row (any reason)
        /// </summary>
        /// <remarks>This property is intended for binding</remarks>
        public bool UserSelected
        {
            get
            {
                return (bool)this.GetValue(UserSelectedProperty);
            }
            set
            {
                this.SetValue(UserSelectedProperty, value);
            }
        }

        /// <summary>
        /// This function catches the event when the UserSelectedProperty is changed and refreshes the associated line item display
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void IsUserSelectedChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            if (d is WPFLineItemControlListViewItem)
            {
                WPFLineItemControlListViewItem listViewItem = d as WPFLineItemControlListViewItem;
                
                if (listViewItem != null && listViewItem.Content != null && listViewItem.Content is LineItemDisplayData)
                {
                    
                    LineItemDisplayData liData = (LineItemDisplayData)listViewItem.Content;
                    
                    if (liData.Parent != null)
                    {
                        bool isSelect = false;

                        // Get a reference to the border object
                        Border bd = (Border)listViewItem.GetTemplateChild("Border");

                        // When the template has not been applied, bd is null and nothing happens:
                        // neither the brush nor the parent's IsUserSelected is updated.
                        if (bd != null)
                        {
                            System.Drawing.Color bgColor = liData.LineStyle.BackColor;

                            // A null NewValue, from ForceSelectChanged, counts as selected.
                            if (e.NewValue == null)
                            {
                                ((WPFLineItemDisplayControl)liData.Parent).IsUserSelected = true;
                                isSelect = true;
                            }
                            else
                            {
                                ((WPFLineItemDisplayControl)liData.Parent).IsUserSelected = ((bool)e.NewValue);
                                isSelect = (bool)e.NewValue;
                            }

                            SolidColorBrush tempSelectColor = new SolidColorBrush();
                            Color selectedColor = new Color();
                            
                            // Check if the selected color has overridden in the resources
                            if (liData.SharedResources.Styles["CustomSelectedBackgroundBrush"] != null)
                            {
                                tempSelectColor = (SolidColorBrush)liData.SharedResources.Styles["CustomSelectedBackgroundBrush"];
                                // Extracting the color from the selected brush
                                selectedColor = ((SolidColorBrush)liData.SharedResources.Styles["CustomSelectedBackgroundBrush"]).Color;
                            }
                            else
                            {
                                tempSelectColor = (SolidColorBrush)liData.SharedResources.Styles["SelectedBackgroundBrush"];
                                selectedColor = ((SolidColorBrush)liData.SharedResources.Styles["SelectedBackgroundBrush"]).Color;
                            }
                            
                            // Each branch gives the same brush as the matching case in
                            // IsUserHighlightChanged, so the row looks the same whichever handler
                            // ran last.
                            if (isSelect)
                            {

                                if (bgColor == System.Drawing.Color.White)
                                {
                                    Color whiteBGColor = GetColorFromLegacyColor(System.Drawing.Color.White);
                                    Color orgColor = selectedColor;
                                    Color newColor = whiteBGColor;
                                    
                                    if (listViewItem.UserHighlight)
                                        bd.Background = CreateBackgroundGradiantBrush(orgColor, newColor, 1.0);
                                    else
                                        bd.Background = CreateBackgroundBrush(selectedColor, 1.0);
                                }
                                else
                                {
                                    Color orgColor = selectedColor;
                                    Color newColor = GetColorFromLegacyColor(bgColor);

                                    if (listViewItem.UserHighlight)
                                        bd.Background = CreateBackgroundGradiantBrush(orgColor, newColor, 1.0);
                                    else
                                        bd.Background = CreateBackgroundGradiantBrush(newColor, orgColor, 1.0);
                                }
                            }
                            else
                            {
                                // Deselecting paints the plain line colour even while
                                // UserHighlight is still true. The highlight look returns only
                                // when IsUserHighlightChanged runs again.
                                if (bgColor == System.Drawing.Color.White)
                                {
                                    bd.Background = CreateBackgroundBrush(GetColorFromLegacyColor(System.Drawing.Color.White), 1.0);
                                }
                                else
                                {
                                    bd.Background = CreateBackgroundBrush(GetColorFromLegacyColor(bgColor), 1.0);
                                }
                            }
                        }
                    }
                }
            }
        }
    }
}
