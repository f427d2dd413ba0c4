/*
 * Draws one quotation line item as a row of WPF cells inside the container's Grid, and turns user
 * edits, clicks and drags on those cells back into calls on the bound LineItemDisplayData.
 * OnApplyTemplate builds the column definitions from the shared header's visible columns, sets the
 * selection and background state, then calls RenderData. RenderData either clears or reuses the
 * cells and hands off to the error, Full or Lite layout. Each cell is a Border tagged with a
 * CellInformation record, and FindOrCreateBorder finds cells by that tag, so an in-place refresh
 * updates the existing text boxes, text blocks, buttons and icons instead of rebuilding them. Full
 * view puts the price rows in a nested grid, m_oPriceRowGrid, and can host a custom control loaded
 * by assembly name. Edits are committed through ProcessEditAction on Return or on lost focus, and
 * RefreshLine events from the data object trigger a redraw.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Media;
using System.Windows.Media.Imaging;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;

namespace DorroTo.LineItemControl
{
    /// <summary>
    /// Interaction logic for WPFLineItemDisplayControl.xaml
    /// </summary>
    public partial class WPFLineItemDisplayControl : UserControl
    {
        /// <summary>
        /// Static, so every instance shares it. The constructor holds it around
        /// InitializeComponent, so only one control at a time runs its XAML initialization.
        /// </summary>
        private static Object WPFLineItemDisplayControlLock = new Object();
        /// <summary>
        /// Hidden TextBox that is normally not focusable. RenderData adds a new one on each full
        /// render, and ForceLooseFocus briefly makes it focusable to pull keyboard focus away from
        /// the editing cells. It stays null until the first full render.
        /// </summary>
        private TextBox m_oDummyTextBoxForFocus;
        /// <summary>
        /// Pointer-over state set from outside. IsUserMouseOver combines it with the popup's own
        /// IsMouseOver to decide when the icon popup closes, and m_oIconPopup_MouseLeave reads it
        /// too.
        /// </summary>
        private Boolean m_bIsUserMouseOver = false;
        /// <summary>
        /// The highlight, selection and drag-over flags are the inputs to SetBackGroundColor. Each
        /// has a property whose setter repaints only when the value actually changes.
        /// </summary>
        private Boolean m_bIsUserHighlight = false;
        private Boolean m_bIsUserSelected = false;
        private Boolean m_bIsDragOver;
        /// <summary>
        /// Lock object for m_oIconPopup, taken by the IconPopup property and by the popup event
        /// handlers.
        /// </summary>
        private Object m_oIconPopupLocker = "locker";
        /// <summary>
        /// Popup that lists every icon of the line. imgIcon_ToolTipOpening opens it. It closes when
        /// the pointer leaves the popup while not over the row, or when IsUserMouseOver turns false
        /// while the pointer is not over the popup. It is null while no popup is shown.
        /// </summary>
        private Popup m_oIconPopup = null;
        /// <summary>
        /// Nested grid that holds the manufacturer, dealer and customer price rows in Full view.
        /// SetupPriceGrid creates it the first time a price row is visible, and ClearData drops it
        /// on a full refresh.
        /// </summary>
        private Grid m_oPriceRowGrid = null;
        /// <summary>
        /// Custom control loaded from the configured assembly. RenderDataFull creates it lazily,
        /// the LineItemInformation setter passes new data to it, and ClearData releases it.
        /// </summary>
        private ICustomLineItemControl m_oCustomLineItemControl;
        /// <summary>
        /// Dependency property that holds the line's display data. Almost every method reads its
        /// SharedResources, settings and values, so it must be set before the template is applied.
        /// </summary>
        public static DependencyProperty LineItemInformationProperty =
               DependencyProperty.Register("LineItemInformation", typeof(LineItemDisplayData), typeof(WPFLineItemDisplayControl));

        #region Constructors

        /// <summary>
        /// Wires the instance's mouse handlers once. Dispose removes the double-click and
        /// right-click handlers again.
        /// </summary>
        public WPFLineItemDisplayControl()
        {
            lock (WPFLineItemDisplayControlLock)
            {
                InitializeComponent();
                // No custom control exists yet; RenderDataFull creates one when the settings call
                // for it.
                m_oCustomLineItemControl = null;
            }
            // Preview handlers tunnel from the row down to the element under the pointer, so the
            // row sees the double click and the right press before any child cell's preview
            // handler does.
            this.PreviewMouseDoubleClick += new MouseButtonEventHandler(WPFLineItemDisplayControl_PreviewMouseDoubleClick);

            this.PreviewMouseRightButtonDown += new MouseButtonEventHandler(WPFLineItemDisplayControl_PreviewMouseRightButtonDown);

            // All four registrations pass handledEventsToo as true, so SelectAllText runs even
            // after a TextBox has already marked the mouse or focus event handled. As a result,
            // clicking, double-clicking or tabbing into an editing cell selects all of its text.
            this.AddHandler(Control.GotMouseCaptureEvent, new RoutedEventHandler(SelectAllText), true);
            this.AddHandler(Control.GotKeyboardFocusEvent, new RoutedEventHandler(SelectAllText), true);
            this.AddHandler(Control.MouseDoubleClickEvent, new RoutedEventHandler(SelectAllText), true);
            this.AddHandler(Control.PreviewMouseLeftButtonDownEvent, new RoutedEventHandler(SelectAllText), true);
        }
        #endregion
        /// <summary>
        /// Builds the row once the template exists, and the order of steps matters. The data object
        /// gets its link back to this control first. Columns are defined before any cell is placed.
        /// The selection flag is taken over before the parent list item is forced to re-evaluate.
        /// The RefreshLine subscription is made only after the first full render.
        /// </summary>
        public override void OnApplyTemplate()
        {
            // Tag the control to avoid endless loops
            LineItemInformation.Parent = this;
            
            // Set the display columns for the LineItem row
            SetupColumns();
            
            // Runs after SetupColumns, so the column definitions already exist when the base
            // template logic finishes.
            base.OnApplyTemplate();

            // If the associated data was previously selected, then we need to select the line & its select it
            if (LineItemInformation.SelectedViaCode)
            {
                m_bIsUserSelected = true; //must be done BEFORE the event
            }

            // Force the LineItem to highlight or select depending on the settings
            WPFLineItemControlListViewItem oOurParent = LineItemInformation.ParentListViewItem;
            // A default DependencyPropertyChangedEventArgs is passed because ForceSelectChanged
            // and ForceHightlightChanged have event-handler signatures and are called directly
            // here. The parent list item is dereferenced without a check, so the data must already
            // carry it.
            DependencyPropertyChangedEventArgs dargs = new DependencyPropertyChangedEventArgs();
            if (m_bIsUserSelected)
            {
                // A selected line forces its parent into the selected state; any other line gets
                // ForceHightlightChanged instead.
                oOurParent.ForceSelectChanged(oOurParent, dargs);
            }
            else
            {
                oOurParent.ForceHightlightChanged(oOurParent, dargs);
            }

            // Painted after the parent has been forced into the selected or highlighted state, so
            // the background reflects those flags.
            SetBackGroundColor();
            // SelectedViaCode marks a line that was selected by program code. It is copied into
            // the local flag above and cleared here after painting, so it affects only this
            // template application.
            LineItemInformation.SelectedViaCode = false;

            // Passing true clears any previous cells first, and also creates the hidden focus
            // TextBox that ForceLooseFocus needs.
            RenderData(true); //Render the LineItem as a read only row

            // From here on the data object can request a redraw, and the bool it passes becomes
            // clearExistingControls for RenderData. Each call of OnApplyTemplate adds another
            // subscription, and each call of Dispose removes one.
            LineItemInformation.RefreshLine += new RefreshLineEventHandler(LineItemInformation_RefreshLine);           
            
            //Try to write the zoom cursor to disk
            try
            {
                // The file name and the cursor bytes are both chosen from the current screen DPI,
                // so the file written here matches the name imgDrawing_MouseEnter loads later. Any
                // I/O failure is swallowed; the mouse-enter handler then builds the cursor from
                // the embedded bytes instead.
                File.WriteAllBytes(Path.Combine(LineItemInformation.SharedResources.Settings.AppObject.AppPath, ZoomCursorFilename), ZoomCursorResource);
            }
            catch
            {
                //This is just a fallback
            }
        }
        #region Dispose

        /// <summary>
        /// Dispose
        /// </summary>
        public void Dispose()
        {
            // Removing with new delegate instances works because delegate equality compares target
            // and method, so these lines detach the handlers added in the constructor. The routed
            // AddHandler registrations for SelectAllText stay in place.
            this.PreviewMouseDoubleClick -= new MouseButtonEventHandler(WPFLineItemDisplayControl_PreviewMouseDoubleClick);
            this.PreviewMouseRightButtonDown -= new MouseButtonEventHandler(WPFLineItemDisplayControl_PreviewMouseRightButtonDown);
            // The null check lets Dispose run on a control whose data was never set. Otherwise it
            // detaches the refresh handler and clears the back link set in OnApplyTemplate.
            if (LineItemInformation != null)
            {
                LineItemInformation.RefreshLine -= new RefreshLineEventHandler(LineItemInformation_RefreshLine);
                LineItemInformation.Parent = null;
            }
        }
        #endregion
        #region Public Methods

        /// <summary>
        /// ForceLooseFocus
        /// </summary>
        public void ForceLooseFocus()
        {
            // Focus moves to the hidden dummy TextBox, and Focusable is switched off again
            // straight away. The editor that had focus therefore raises LostFocus, and
            // txt_LostFocus commits its text through ProcessEditAction. Turning Focusable off
            // keeps the dummy out of the tab order. This needs a full render to have happened,
            // because RenderData creates the dummy.
            m_oDummyTextBoxForFocus.Focusable = true;
            m_oDummyTextBoxForFocus.Focus();
            m_oDummyTextBoxForFocus.Focusable = false;
        }

        /// <summary>
        /// SetBackGroundColor
        /// </summary>
        public void SetBackGroundColor()
        {
            // Without a style dictionary, only the line's own back color is used, at full opacity,
            // and highlight, selection and drag-over are not shown.
            if (LineItemInformation.SharedResources.Styles == null)
            {
                this.Background = CreateBackgroundBrush(GetColorFromLegacyColor(LineItemInformation.LineStyle.BackColor), 1);
                return;
            }

            // The brushes are read from the shared dictionary. The selected color is also kept as
            // a raw Color, because the gradients below need the color itself rather than a brush.
            var styles = LineItemInformation.SharedResources.Styles;
            LinearGradientBrush highlightBrush;
            SolidColorBrush selectedBrush;
            Color selectedColor;

            // A Custom key takes priority over the built-in key when it is present. The built-in
            // HightlightedLine, SelectedBackgroundBrush and DragDataOverLineBrush entries act as
            // fallbacks and must exist, because .Color is read from them without a null check.
            if (styles["CustomHighlightedLine"] != null)
            {
                highlightBrush = (LinearGradientBrush)styles["CustomHighlightedLine"];
            }
            else
            {
                highlightBrush = (LinearGradientBrush)styles["HightlightedLine"];
            }

            if (styles["CustomSelectedBackgroundBrush"] != null)
            {
                selectedBrush = (SolidColorBrush)styles["CustomSelectedBackgroundBrush"];
                selectedColor = ((SolidColorBrush)styles["CustomSelectedBackgroundBrush"]).Color;
            }
            else
            {
                selectedBrush = (SolidColorBrush)styles["SelectedBackgroundBrush"];
                selectedColor = ((SolidColorBrush)styles["SelectedBackgroundBrush"]).Color;
            }

            // The line's back color is a System.Drawing.Color, and its equality also compares the
            // known-color name. Only a value equal to System.Drawing.Color.White takes the white
            // branches below; a white built from ARGB values does not.
            System.Drawing.Color backColor = LineItemInformation.LineStyle.BackColor;

            // Precedence: drag-over beats highlight, highlight (with or without selection) beats
            // plain selection, and the plain back color comes last. Every gradient runs from top
            // to bottom.
            if (m_bIsDragOver)
            {
                Color dragColor;
                if (styles["CustomDragDataOverLineBrush"] != null)
                {
                    dragColor = ((SolidColorBrush)styles["CustomDragDataOverLineBrush"]).Color;
                }
                else
                {
                    dragColor = ((SolidColorBrush)styles["DragDataOverLineBrush"]).Color;
                }

                if (backColor == System.Drawing.Color.White)
                {
                    // Example: a white line under a drag gets a gradient from white at the top to
                    // the drag color at the bottom. A colored line gets the same gradient starting
                    // from its own color.
                    this.Background = CreateBackgroundGradiantBrush(GetColorFromLegacyColor(System.Drawing.Color.White), dragColor, 1);
                }
                else
                {
                    this.Background = CreateBackgroundGradiantBrush(GetColorFromLegacyColor(backColor), dragColor, 1);
                }
            }
            else if (m_bIsUserHighlight)
            {
                // Highlighted and selected: the selection color at the top fades into the line
                // color at the bottom.
                if (m_bIsUserSelected)
                {
                    if (backColor == System.Drawing.Color.White)
                    {
                        this.Background = CreateBackgroundGradiantBrush(selectedColor, GetColorFromLegacyColor(System.Drawing.Color.White), 1);
                    }
                    else
                    {
                        this.Background = CreateBackgroundGradiantBrush(selectedColor, GetColorFromLegacyColor(backColor), 1);
                    }
                }
                else if (backColor == System.Drawing.Color.White)
                {
                    // A highlighted, unselected white line uses the prepared highlight brush as it
                    // is. A colored line instead fades from its own color at the top to white at
                    // the bottom.
                    this.Background = highlightBrush;
                }
                else
                {
                    this.Background = CreateBackgroundGradiantBrush(GetColorFromLegacyColor(backColor), GetColorFromLegacyColor(System.Drawing.Color.White), 1);
                }
            }
            else if (m_bIsUserSelected)
            {
                if (backColor == System.Drawing.Color.White)
                {
                    // Selected but not highlighted: a white line takes the selected brush itself,
                    // while a colored line fades from its color at the top to the selection color
                    // at the bottom.
                    this.Background = selectedBrush;
                }
                else
                {
                    this.Background = CreateBackgroundGradiantBrush(GetColorFromLegacyColor(backColor), selectedColor, 1);
                }
            }
            else
            {
                // No state is set, so the line gets a solid brush of its back color.
                this.Background = CreateBackgroundBrush(GetColorFromLegacyColor(LineItemInformation.LineStyle.BackColor), 1);
            }
        }
                
        #endregion
        #region Public Properties
        /// <summary>
        /// IsUserSelected
        /// </summary>
        public Boolean IsUserSelected
        {
            get { return m_bIsUserSelected; }
            set 
            { 
                // Repaints only on a real change, so setting the same value twice does no work.
                // The highlight and drag-over setters follow the same rule.
                if (m_bIsUserSelected != value)
                { 
                    m_bIsUserSelected = value;
                    SetBackGroundColor();
                }
            }
        }
        /// <summary>
        /// IsUserHighlight
        /// </summary>
        public Boolean IsUserHighlight
        {
            get { return m_bIsUserHighlight; }
            set 
            { 
                if (m_bIsUserHighlight != value)
                { 
                    m_bIsUserHighlight = value;
                    SetBackGroundColor();
                }
            }
        }
        /// <summary>
        /// IsDragOver
        /// </summary>
        public Boolean IsDragOver
        {
            get { return m_bIsDragOver; }
            set
            {
                if (m_bIsDragOver != value)
                {
                    m_bIsDragOver = value;
                    SetBackGroundColor();
                }
            }
        }
        /// <summary>
        /// IsUserMouseOver
        /// </summary>
        public Boolean IsUserMouseOver
        {
            get { return m_bIsUserMouseOver; }
            set 
            { 
                // The value is always stored. When the pointer has left the row and is not over
                // the popup either, the icon popup is closed and forgotten. If the pointer moved
                // onto the popup, the popup stays open and m_oIconPopup_MouseLeave closes it
                // later.
                m_bIsUserMouseOver = value;
                if (m_oIconPopup != null && m_bIsUserMouseOver == false && m_oIconPopup.IsMouseOver == false)
                {
                    m_oIconPopup.IsOpen = false;
                    m_oIconPopup = null;
                }
            }
        }       
        /// <summary>
        /// Get/Set the child line item/line header item object
        /// </summary>
        public LineItemDisplayData LineItemInformation
        {
            get
            {
                return (LineItemDisplayData)GetValue(LineItemInformationProperty);
            }
            set
            {
                // Passes the new data on to an existing custom control, so both show the same
                // line. Values set directly through the dependency property, as bindings and XAML
                // do, skip this setter and are not passed on.
                SetValue(LineItemInformationProperty, value);
                if (m_oCustomLineItemControl != null)
                {
                    m_oCustomLineItemControl.LineItemInformation = value;
                }
            }
        } 
        /// <summary>
        /// Get the ScreenDPI based Zoom Cursor
        /// </summary>
        private static Byte[] ZoomCursorResource
        {
            get
            {
                float screenDpi;

                // Graphics.FromHwnd(IntPtr.Zero) returns a graphics object for the whole screen,
                // whose DpiX is the horizontal screen DPI. It is disposed as soon as the value is
                // read.
                using (System.Drawing.Graphics g = System.Drawing.Graphics.FromHwnd(IntPtr.Zero))
                {
                    screenDpi = g.DpiX;
                }

                // Ranges: up to 96 DPI uses the base cursor, up to 120 the 32 variant, up to 144
                // the 48 variant, and anything higher the 64 variant. For example, 120 DPI picks
                // zoom32. ZoomCursorFilename uses the same thresholds and must stay in step with
                // this property.
                if (screenDpi <= 96)
                {
                    return DorroTo.LineItemControl.resources.ResourceCursors.zoom;
                }
                else if (screenDpi <= 120)
                {
                    return DorroTo.LineItemControl.resources.ResourceCursors.zoom32;
                }
                else if (screenDpi <= 144)
                {
                    return DorroTo.LineItemControl.resources.ResourceCursors.zoom48;
                }
                else
                {
                    return DorroTo.LineItemControl.resources.ResourceCursors.zoom64;
                }
            }
        }
        /// <summary>
        /// Get the ScreenDPI based Zoom Cursor name
        /// </summary>
        public static String ZoomCursorFilename
        {
            // Returns the file name that matches ZoomCursorResource for the current DPI.
            // OnApplyTemplate writes the bytes under this name and imgDrawing_MouseEnter reads
            // them back, so both properties must map a given DPI to the same variant.
            get
            {
                float screenDpi;

                using (System.Drawing.Graphics g = System.Drawing.Graphics.FromHwnd(IntPtr.Zero))
                {
                    screenDpi = g.DpiX;
                }

                if (screenDpi <= 96)
                {
                    return "zoom.cur";
                }
                else if (screenDpi <= 120)
                {
                    return "zoom32.cur";
                }
                else if (screenDpi <= 144)
                {
                    return "zoom48.cur";
                }
                else
                {
                    return "zoom64.cur";
                }
            }
        }    
        #endregion
        #region Private Methods
        /// <summary>
        /// Set to true at the start of RenderData and back to false at its end.
        /// </summary>
        private Boolean Loading
        {
            get;
            set;
        }

        /// <summary>
        /// True only while Icon_MouseLeftButtonDown hands the icon click to the data object.
        /// </summary>
        private Boolean ProcessingIcon
        {
            get;
            set;
        }

        /// <summary>
        /// Reads and writes m_oIconPopup under m_oIconPopupLocker. Monitor locks are re-entrant, so
        /// the popup handlers can use this property while they already hold the same lock.
        /// </summary>
        private Popup IconPopup
        {
            get
            {
                lock (m_oIconPopupLocker)
                {
                    return m_oIconPopup;
                }
            }
            set
            {
                lock (m_oIconPopupLocker)
                {
                    m_oIconPopup = value;
                }
            }
        }
        /// <summary>
        /// Selects all the text of the WPFTextBox that raised the routed event. Events from any
        /// other element, including plain TextBoxes such as the hidden focus box, are ignored. It
        /// is static because it only uses the event arguments.
        /// </summary>
        private static void SelectAllText(object sender, RoutedEventArgs e)
        {
            WPFTextBox oTextBox = e.OriginalSource as WPFTextBox;
            if (oTextBox != null)
            {
                oTextBox.SelectAll();
            }
        }
        /// <summary>
        /// Passes a double click on to the data object only when data is set, the left button is
        /// down, the right button is up, and the pointer is not over one of the helper's excluded
        /// element types.
        /// </summary>
        private void WPFLineItemDisplayControl_PreviewMouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            if (LineItemInformation != null)
            {
                if(e.LeftButton == MouseButtonState.Pressed && e.RightButton == MouseButtonState.Released)
                {
                    if (WPFHelper.IsMouseOverStandardExcludedTypes(sender as Visual) == false)
                    {
                        LineItemInformation.ActivateMouseDoubleClick();
                    }
                }
            }
        }

        /// <summary>
        /// Passes every right button press on the row to the data object, so it relies on
        /// LineItemInformation being set.
        /// </summary>
        private void WPFLineItemDisplayControl_PreviewMouseRightButtonDown(object sender, MouseButtonEventArgs e)
        {
            LineItemInformation.ActivateMouseRightClick();
        }

        /// <summary>
        /// Handler for the data object's RefreshLine event. The flag chooses between a full rebuild
        /// and an in-place update.
        /// </summary>
        private void LineItemInformation_RefreshLine(bool clearExistingControls)
        {
            RenderData(clearExistingControls);
        }

        /// <summary>
        /// CreateBackgroundGradiantBrush
        /// </summary>
        /// <param name="ColorFrom"></param>
        /// <param name="ColorTo"></param>
        /// <param name="Opacity"></param>
        /// <returns></returns>
        private LinearGradientBrush CreateBackgroundGradiantBrush(Color ColorFrom, Color ColorTo, double Opacity)
        {
            // The relative points (0,0) and (0,1) make a vertical gradient: ColorFrom at the top
            // edge and ColorTo at the bottom.
            return new LinearGradientBrush(ColorFrom, ColorTo, new Point(0, 0), new Point(0, 1)) { Opacity = Opacity };
        }
        
        /// <summary>
        /// SetupPriceGrid
        /// </summary>
        private void SetupPriceGrid()
        {
            // Builds the price grid's columns from the header's visible price columns, adds two or
            // three price rows, and positions the grid over the price area of the main grid. If
            // the grid already exists, only its column definitions are cleared and rebuilt, and it
            // is not added to LineItemGrid a second time. RenderDataFull calls it only while
            // m_oPriceRowGrid is null.
            Boolean bColumnDefinitionsOnly = false;
            if (m_oPriceRowGrid != null)
            {
                m_oPriceRowGrid.ColumnDefinitions.Clear();
                bColumnDefinitionsOnly = true;
            }
            else
            {
                m_oPriceRowGrid = new Grid();
            }

            // Create the columns in the Grid for the ROW Item Controls
            foreach (WPFLineItemDisplayColumn col in LineItemInformation.SharedResources.HeaderControl.ColumnList.VisiblePriceColumns.Values)
            {
                // Each visible price column gets a definition named after its column type. A
                // second definition follows for its splitter when it has one, so the grid has one
                // definition per column plus one per splitter.
                ColumnDefinition dfn = new ColumnDefinition();
                dfn.Name = "col" + col.LineItemDisplayColumn.ToString();

                m_oPriceRowGrid.ColumnDefinitions.Add(dfn);

                // Now we finally set the style for the control
                StyleHelper.ApplyColumnDefStyle(LineItemInformation.SharedResources.Styles, dfn, col.LineItemDisplayColumn, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);

                // A column of type None becomes a zero-width definition, so it still takes up its
                // index and the columns after it keep their positions.
                if (col.LineItemDisplayColumn == LineItemDisplayColumns.None)
                {
                    dfn.Width = new GridLength(0);
                }
                else
                {
                    // Create the binding definition
                    Binding bnd = new Binding();
                    // A one-way binding to the Width of the column object makes this row column
                    // follow every resize of that column without any code.
                    bnd.Source = col.Column;
                    bnd.Path = new PropertyPath("Width");
                    bnd.Mode = BindingMode.OneWay;

                    // Bind the binding defintion to width property
                    dfn.SetBinding(ColumnDefinition.WidthProperty, bnd);

                    if (col.SplitterColumn != null)
                    {
                        // Create a definition for the column splitter
                        dfn = new ColumnDefinition();
                        dfn.Name = "col" + col.LineItemDisplayColumn.ToString() + "splitter";

                        m_oPriceRowGrid.ColumnDefinitions.Add(dfn);

                        StyleHelper.ApplyColumnDefStyle(LineItemInformation.SharedResources.Styles, dfn, LineItemDisplayColumns.Splitter, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);

                        // Create the binding definition
                        bnd = new Binding();
                        bnd.Source = col.SplitterColumn;
                        bnd.Path = new PropertyPath("Width");
                        bnd.Mode = BindingMode.OneWay;

                        // Bind the binding defintion to width property
                        dfn.SetBinding(ColumnDefinition.WidthProperty, bnd);
                    }
                }
            }

            // The price grid always starts with two rows. A third is added when promotional
            // customer pricing is on or all three price types are visible, which is the same test
            // RenderDataFull uses for its third row.
            int rowsForGrid = 2;
            RowDefinition row1;
            row1 = new RowDefinition();
            StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row1, StyleHelper.PriceRowNumbers.PriceOne, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
            m_oPriceRowGrid.RowDefinitions.Add(row1);
            row1 = new RowDefinition();
            StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row1, StyleHelper.PriceRowNumbers.PriceTwo, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
            m_oPriceRowGrid.RowDefinitions.Add(row1);            
            if (LineItemInformation.SharedResources.Settings.ShowPromotionalCustomerPricing ||
                (LineItemInformation.PriceRowIsVisible(LineItemPriceType.Manufacturer) && LineItemInformation.PriceRowIsVisible(LineItemPriceType.Dealer) && LineItemInformation.PriceRowIsVisible(LineItemPriceType.Customer)))
            {
                row1 = new RowDefinition();
                StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row1, StyleHelper.PriceRowNumbers.PriceThree, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                m_oPriceRowGrid.RowDefinitions.Add(row1);
                rowsForGrid += 1;
            }

            // Set the screen real estate each Grid uses
            int columnSpan = 6;
            // Column span: start at 6, add 2 when the list price column is visible, then subtract
            // 1. Subtract one more when there is no pricing button column, in which case the grid
            // starts at the Price column. Example: list price visible and a pricing button present
            // gives 6+2-1 = 7 columns starting at the button; neither gives 6-1-1 = 4 columns
            // starting at Price.
            if (GetGridVisibleForColumn(LineItemDisplayColumns.ListPrice))
            {
                columnSpan += 2;
            }
            columnSpan -= 1;
            // A negative main-grid display index for the pricing button is treated as having no
            // button column.
            int columnIndex = GetGridDisplayIndexForColumn(LineItemDisplayColumns.PricingButton, LineItemDisplayGridTypes.Main);
            if (columnIndex < 0)
            {
                columnSpan -= 1;
                columnIndex = GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price, LineItemDisplayGridTypes.Main);
            }
            // Set the Grid position & size in the display grid (pos 0) in column Index, using: rows (2/3)
            Grid.SetColumnSpan(m_oPriceRowGrid, columnSpan);
            // The grid sits in main row 0 and spans as many main rows as it has price rows, two or
            // three.
            Grid.SetColumn(m_oPriceRowGrid, columnIndex);
            Grid.SetRow(m_oPriceRowGrid, 0);
            Grid.SetRowSpan(m_oPriceRowGrid, rowsForGrid);

            // Put the grid on the display
            if (bColumnDefinitionsOnly == false)
            {
                // Added only on first creation, because a rebuilt grid is already a child of
                // LineItemGrid.
                LineItemGrid.Children.Add(m_oPriceRowGrid);
            }
        }

        /// <summary>
        /// SetupColumns
        /// </summary>
        private void SetupColumns()
        {
            // Replaces LineItemGrid's column definitions with one per visible header column plus
            // one per splitter, each width bound one way to the header. Afterwards
            // GetVisibleColumnCount equals the number of definitions.
            LineItemGrid.ColumnDefinitions.Clear();

            // Create the columns in the Grid for the ROW Item Controls
            foreach (WPFLineItemDisplayColumn col in LineItemInformation.SharedResources.HeaderControl.ColumnList.Visible.Values)
            {
                ColumnDefinition dfn = new ColumnDefinition();
                dfn.Name = "col" + col.LineItemDisplayColumn.ToString();

                LineItemGrid.ColumnDefinitions.Add(dfn);

                // Now we finally set the style for the control
                StyleHelper.ApplyColumnDefStyle(LineItemInformation.SharedResources.Styles, dfn, col.LineItemDisplayColumn, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);

                // Same zero-width placeholder rule as in SetupPriceGrid.
                if (col.LineItemDisplayColumn == LineItemDisplayColumns.None)
                {
                    dfn.Width = new GridLength(0);
                }
                else
                {
                    // Create the binding definition
                    Binding bnd = new Binding();
                    bnd.Source = col.Column;
                    bnd.Path = new PropertyPath("Width");
                    bnd.Mode = BindingMode.OneWay;

                    // Bind the binding defintion to width property
                    dfn.SetBinding(ColumnDefinition.WidthProperty, bnd);

                    if (col.SplitterColumn != null)
                    { 
                        // Create a definition for the column splitter
                        dfn = new ColumnDefinition();
                        dfn.Name = "col" + col.LineItemDisplayColumn.ToString() + "splitter";

                        // The splitter's definition directly follows the column it belongs to, and
                        // its width is bound to the splitter's own Width.
                        LineItemGrid.ColumnDefinitions.Add(dfn);

                        StyleHelper.ApplyColumnDefStyle(LineItemInformation.SharedResources.Styles, dfn, LineItemDisplayColumns.Splitter, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);

                        // Create the binding definition
                        bnd = new Binding();
                        bnd.Source = col.SplitterColumn;
                        bnd.Path = new PropertyPath("Width");
                        bnd.Mode = BindingMode.OneWay;
                        
                        // Bind the binding defintion to width property
                        dfn.SetBinding(ColumnDefinition.WidthProperty, bnd);
                    }
                }
            }
        }

        /// <summary>
        /// ClearData
        /// </summary>
        private void ClearData()
        {
            // Tears down everything RenderData built, so a full refresh starts from an empty row.
            // The custom control clears its own content first and is released. The price grid is
            // detached from LineItemGrid before its rows and children are cleared. Then the main
            // grid's rows and children go, including the hidden focus TextBox. Column definitions
            // are kept because SetupColumns owns them.
            if (m_oCustomLineItemControl != null)
            {
                m_oCustomLineItemControl.ClearData();
                m_oCustomLineItemControl = null;
            }
            if (m_oPriceRowGrid != null)
            {
                // The price grid is removed from its parent before it is emptied and dropped. Its
                // column definitions are not cleared, because this instance is discarded and a new
                // one is created next time.
                LineItemGrid.Children.Remove(m_oPriceRowGrid);
                m_oPriceRowGrid.RowDefinitions.Clear();
                m_oPriceRowGrid.Children.Clear();
                m_oPriceRowGrid = null;
            }
            LineItemGrid.RowDefinitions.Clear();
            LineItemGrid.Children.Clear();
        }

        /// <summary>
        /// RenderData
        /// </summary>
        /// <param name="clearExistingControls"></param>
        private void RenderData(Boolean clearExistingControls)
        {
            this.Loading = true; //used to hold off wiring up Save events until the dataload is done

            // Only remove and detroy all the controls if we are using this method
            // for full refresh.  This is much slower.
            if (clearExistingControls)
            {
                // Originally the ClearData() method would only get called during a Full Refresh
                // But this brought out the bug in the selcted LineItem losing its TextBox
                // or CheckBox display since the internal row was being regenerated against 
                // the original "Active" row and full populated with controls.  The bug still
                // exists where the editable/readonly display items will not show up unless
                // you select another Row Item.
                ClearData();
            }

            // An error line gets its own two-row layout, whatever the view setting.
            if (LineItemInformation.DisplayStatus == LineItemDisplayStatus.Error)
            {
                RenderDataErrorLine(clearExistingControls);
            }
            else
            {
                // Views other than Full and Lite render no data cells at all.
                switch (LineItemInformation.SharedResources.Settings.LineItemControlView)
                {
                    case LineItemControlViews.Full:
                        RenderDataFull(clearExistingControls);
                        break;
                    case LineItemControlViews.Lite:
                        RenderDataLite(clearExistingControls);
                        break;
                    default:
                        break;
                }
            }

            // Create a dummy TextBox to allow us to ForceLooseFocus.  We need
            // to do this to make sure all Controls properly set data properly
            // even when the user uses a control with out causing a Focus Change.
            if (clearExistingControls)
            {
                // Created only on a full refresh, because ClearData has just removed the previous
                // one; during an in-place update the existing one is still in the grid. It stays
                // hidden and non-focusable until ForceLooseFocus uses it.
                m_oDummyTextBoxForFocus = new TextBox();
                m_oDummyTextBoxForFocus.Visibility = System.Windows.Visibility.Hidden;
                m_oDummyTextBoxForFocus.Focusable = false;
                LineItemGrid.Children.Add(m_oDummyTextBoxForFocus);
            }

            // Reset once all the cells are in place.
            this.Loading = false;
        }

        /// <summary>
        /// RenderDataErrorLine
        /// </summary>
        /// <param name="clearExistingControls"></param>
        private void RenderDataErrorLine(Boolean clearExistingControls)
        {
            // Row 0 shows the line number and row 1 a fixed message, starting at column 1 and
            // spanning as many columns as GetVisibleColumnCount reports.
            int headerRowIndex = 0;
            int errorRowIndex = 1;

            // Any existing row definition means an earlier pass built the layout. Together with
            // the flag, this decides whether rows are added, so an in-place update keeps the two
            // rows it already has.
            Boolean bThereAreRowItems = (LineItemGrid.RowDefinitions.Count > 0) ? true : false;
            if (clearExistingControls || bThereAreRowItems == false)
            {
                RowDefinition row1;
                row1 = new RowDefinition();
                StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row1, StyleHelper.RowNumbers.One, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                LineItemGrid.RowDefinitions.Add(row1);
                row1 = new RowDefinition();
                StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row1, StyleHelper.RowNumbers.Two, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                LineItemGrid.RowDefinitions.Add(row1);
            }

            //LineItemNumber is here because it's possible the user needs to delete the line so we show the LineItemNumber
            if (GetGridVisibleForColumn(LineItemDisplayColumns.LineNumber))
            {
                AddTextBlock(LineItemInformation.LineNumber, headerRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.LineNumber), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.LineNumber), LineItemDisplayColumns.LineNumber, clearExistingControls, LineItemDisplayGridTypes.Main, false);
            }

            // Cell 0,1
            AddTextBlock(LineItemControlResources.Strings.ThisLineItemdoesnothaveavalidentryPleasedeletethelineandrecreate, errorRowIndex, 1, 1, GetVisibleColumnCount(), LineItemDisplayColumns.ErrorMessage, LineItemDisplayPriceTypes.None, clearExistingControls, LineItemDisplayGridTypes.Main, false);
        }

        /// <summary>
        /// RenderDataFull
        /// </summary>
        /// <param name="clearExistingControls"></param>
        private void RenderDataFull(Boolean clearExistingControls)
        {
            // The main cells go in row 0. optionalRowForThreeRowPricing (1) is the row for the
            // icons and the base from which the optional rows are counted. In the other three
            // variables, -1 marks a block that is absent, and the Add helpers skip any negative
            // row.
            int LineItemLineNumberLIMasterIndex = 0;
            int optionalRowForThreeRowPricing = 1;
            int optionalRowForLineItemMessage = -1;
            int optionalRowForPKMessage = -1;
            int optionalRowForLineItemControl = -1;

            // The first three blocks of data below deal with where some sub 
            // blocks need to show. 2 are alwasy shown, 3 for when there are issed or
            // promotions and the last will be for when the internal message block
            // will show.
            Boolean bThereAreRowItems = (LineItemGrid.RowDefinitions.Count > 0) ? true : false;

            // When the master or the line item itself comes from an external source, the expander,
            // line number, quantity and lead time cells below are not drawn.
            Boolean bIsExternalSource = false;
            if (LineItemInformation.LineItemMaster != null && LineItemInformation.LineItemMaster.LineItemSourceType == LineItemSourceType.External)
            {
                bIsExternalSource = true;
            }
            else if (LineItemInformation.LineItem != null && LineItemInformation.LineItem.LineItemSourceType == LineItemSourceType.External)
            {
                bIsExternalSource = true;
            }

            // The two base rows are defined only on a full refresh or when the grid has no rows
            // yet. An in-place update keeps the existing definitions.
            if (clearExistingControls || bThereAreRowItems == false)
            {
                RowDefinition row1;
                row1 = new RowDefinition();
                StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row1, StyleHelper.RowNumbers.One, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                LineItemGrid.RowDefinitions.Add(row1);
                row1 = new RowDefinition();
                StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row1, StyleHelper.RowNumbers.Two, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                LineItemGrid.RowDefinitions.Add(row1);                
            }

            // The third row is needed when promotional pricing is shown or all three price types
            // are visible. optionalRowForLineItemMessage becomes 2 whether or not the row
            // definition is recreated on this pass.
            if (LineItemInformation.SharedResources.Settings.ShowPromotionalCustomerPricing ||
                (LineItemInformation.PriceRowIsVisible(LineItemPriceType.Manufacturer) && LineItemInformation.PriceRowIsVisible(LineItemPriceType.Dealer) && LineItemInformation.PriceRowIsVisible(LineItemPriceType.Customer)))
            {
                if (clearExistingControls || bThereAreRowItems == false)
                {
                    RowDefinition row = new RowDefinition();
                    StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row, StyleHelper.RowNumbers.Three, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                    LineItemGrid.RowDefinitions.Add(row);
                } 
                optionalRowForLineItemMessage = optionalRowForThreeRowPricing + 1;
            }

            // The message row comes next. After a third pricing row it is styled as row four and
            // optionalRowForPKMessage becomes 3; otherwise it is styled as row three and the index
            // becomes 2. The message text itself is placed by AddPKMessage at
            // optionalRowForLineItemMessage, which is 2 only in the three-row layout; at -1
            // AddPKMessage draws nothing.
            if (LineItemInformation.LineItemControlMessage.Length > 0)
            {
                if (clearExistingControls || bThereAreRowItems == false)
                {
                    RowDefinition row = new RowDefinition();
                    if (optionalRowForLineItemMessage > -1)
                    {
                        StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row, StyleHelper.RowNumbers.Four, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                        optionalRowForPKMessage = optionalRowForLineItemMessage + 1;
                    }
                    else
                    {
                        StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row, StyleHelper.RowNumbers.Three, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                        optionalRowForPKMessage = optionalRowForThreeRowPricing + 1;
                    }
                    LineItemGrid.RowDefinitions.Add(row);
                }
            }

            // The custom control row is appended after whichever optional rows exist. Example:
            // three-row pricing plus a message gives rows 0 to 3, so the control goes to row 4;
            // with neither, it goes to row 2. Like the message index, this index stays -1 on an
            // in-place update.
            if ((LineItemInformation.LineItem != null) && LineItemInformation.SharedResources.Settings.ValidSettingsForCustomWPFControl)
            {
                if (clearExistingControls || bThereAreRowItems == false)
                {
                    RowDefinition row = new RowDefinition();
                    if (optionalRowForPKMessage > -1)
                    {
                        StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row, StyleHelper.RowNumbers.Custom, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                        optionalRowForLineItemControl = optionalRowForPKMessage + 1;
                    }
                    else if (optionalRowForLineItemMessage > -1)
                    {
                        StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row, StyleHelper.RowNumbers.Custom, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                        optionalRowForLineItemControl = optionalRowForLineItemMessage + 1;
                    }
                    else
                    {
                        StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row, StyleHelper.RowNumbers.Custom, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                        optionalRowForLineItemControl = optionalRowForThreeRowPricing + 1;
                    }
                    LineItemGrid.RowDefinitions.Add(row);
                }
            }

            //LineItemNumber is here because LI expander needs to be aligned with LI Number column
            //but it's possible the user needs to delete the line so we show the LineItemNumber
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Expander) && !bIsExternalSource)
            {
                // The expander uses row 0 and its own column. AddExpanderButtonForChildren decides
                // whether the cell actually gets a toggle.
                AddExpanderButtonForChildren(String.Empty, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Expander), LineItemInformation.GetButtonInformation(LineItemDisplayColumns.Expander, ButtonTypes.Expander), clearExistingControls, LineItemDisplayGridTypes.Main);
            }
            // Cell 0,0
            //LineItemNumber is here because it's possible the user needs to delete the line so we show the LineItemNumber
            if (GetGridVisibleForColumn(LineItemDisplayColumns.LineNumber) && !bIsExternalSource)
            {
                // Every data cell follows the same pattern: an editable WPFTextBox when the data
                // object allows editing that column, otherwise a read-only text block. It is
                // placed in row 0 at the column's display index with the column's row span.
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.LineNumber))
                {
                    AddEditBlock(LineItemInformation.LineNumber, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.LineNumber), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.LineNumber), LineItemDisplayColumns.LineNumber, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    // The line number keeps its configured alignment. It goes through the long
                    // AddTextBlock overload with grid row 0 and no extra display-row style.
                    AddTextBlock(LineItemInformation.LineNumber, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.LineNumber), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.LineNumber), 1, LineItemDisplayColumns.LineNumber, LineItemDisplayPriceTypes.None, clearExistingControls, LineItemDisplayGridTypes.Main, LineItemInformation.LineNumberAlignment, false, 0, AdditionalDisplayRows.None);
                }
            }

            // Cell 0,1
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Quantity) && !bIsExternalSource)
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.Quantity))
                {
                    AddEditBlock(LineItemInformation.Quantity.ToString(), LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Quantity), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Quantity), LineItemDisplayColumns.Quantity, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    AddTextBlock(LineItemInformation.Quantity.ToString(), LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Quantity), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Quantity), LineItemDisplayColumns.Quantity, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                }
            }


            // Cell 0,2
            if (GetGridVisibleForColumn(LineItemDisplayColumns.LeadTime) && !bIsExternalSource)
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.LeadTime))
                {
                    AddEditBlock(LineItemInformation.LeadTime, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.LeadTime), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.LeadTime), LineItemDisplayColumns.LeadTime, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    AddTextBlock(LineItemInformation.LeadTime, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.LeadTime), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.LeadTime), LineItemDisplayColumns.LeadTime, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                }
            }

            //Cell 1,3
            if (GetGridVisibleForColumn(LineItemDisplayColumns.PKNumber))
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.PKNumber))
                {
                    AddEditBlock(LineItemInformation.PKVersion, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PKNumber), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.PKNumber), LineItemDisplayColumns.PKNumber, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    AddTextBlock(LineItemInformation.PKVersion, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PKNumber), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.PKNumber), LineItemDisplayColumns.PKNumber, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                }
            }

            // Cell 0,4
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Image))
            {
                // The image cell is filled with a new Image on every pass; see CreateImageRecord.
                CreateImageRecord(LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Image), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Image), clearExistingControls);
            }
            
            // Cell 0,5
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Description))
            {
                // Editing takes priority for the description. When editing is not allowed and the
                // configuration asks for it, the long description becomes the tooltip of the short
                // text; otherwise the text itself is used as the tooltip.
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.Description))
                {
                    AddEditBlock(LineItemInformation.Description, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Description), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Description), LineItemDisplayColumns.Description, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowLineItemLongDescriptionAsToolTip)
                {
                    AddTextBlock(LineItemInformation.Description, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Description), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Description), 1, LineItemDisplayColumns.Description, LineItemDisplayPriceTypes.None, clearExistingControls, LineItemDisplayGridTypes.Main, WPFTextAlignment.Left, false, LineItemInformation.LongDescription);
                }
                else
                {
                    AddTextBlock(LineItemInformation.Description, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Description), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Description), LineItemDisplayColumns.Description, clearExistingControls, LineItemDisplayGridTypes.Main, false);                        
                }                    
            }

            // Cell 0,6
            if (GetGridVisibleForColumn(LineItemDisplayColumns.CommentRoom))
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.CommentRoom))
                {
                    AddEditBlock(LineItemInformation.Comment, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.CommentRoom), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.CommentRoom), LineItemDisplayColumns.CommentRoom, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    AddTextBlock(LineItemInformation.Comment, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.CommentRoom), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.CommentRoom), LineItemDisplayColumns.CommentRoom, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                }
            }

            // Cell 0,7
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Reject))
            {
                // The reject check box and the SKU cell are shown only on a master row, or on a
                // child whose master has exactly one visible child line, so LineItemMaster must be
                // set for child rows. When editing is not allowed, the check box is still shown
                // but disabled.
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.Reject))
                {
                    if (LineItemInformation.IsLineItemMaster || (LineItemInformation.LineItemMaster.ChildLineVisibleCount == 1))
                    {
                        AddCheckBox(LineItemInformation.Rejected, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Reject), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Reject), LineItemDisplayColumns.Reject, LineItemDisplayPriceTypes.None, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                    }
                }
                else
                {
                    if (LineItemInformation.IsLineItemMaster || (LineItemInformation.LineItemMaster.ChildLineVisibleCount == 1))
                    {
                        AddCheckBox(LineItemInformation.Rejected, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Reject), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Reject), LineItemDisplayColumns.Reject, LineItemDisplayPriceTypes.None, clearExistingControls, LineItemDisplayGridTypes.Main, true);
                    }
                }
            }

            // Cell 0,8
            if (GetGridVisibleForColumn(LineItemDisplayColumns.SKUIdentifier))
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.SKUIdentifier))
                {
                    if (LineItemInformation.IsLineItemMaster || (LineItemInformation.LineItemMaster.ChildLineVisibleCount == 1))
                    {
                        AddEditBlock(LineItemInformation.SKUIdentifier, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.SKUIdentifier), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.SKUIdentifier), LineItemDisplayColumns.SKUIdentifier, clearExistingControls, LineItemDisplayGridTypes.Main);
                    }
                }
                else
                {
                    if( LineItemInformation.IsLineItemMaster || (LineItemInformation.LineItemMaster.ChildLineVisibleCount == 1))
                    {
                        AddTextBlock(LineItemInformation.Comment, LineItemLineNumberLIMasterIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.SKUIdentifier), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.SKUIdentifier), LineItemDisplayColumns.SKUIdentifier, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                    }

                }
            }

            // The price grid is created once, the first time any price row is visible. Later
            // passes reuse it until ClearData drops it.
            if (m_oPriceRowGrid == null)
            {
                if (LineItemInformation.PriceRowIsVisible(LineItemPriceType.Manufacturer) ||
                    LineItemInformation.PriceRowIsVisible(LineItemPriceType.Dealer) ||
                    LineItemInformation.PriceRowIsVisible(LineItemPriceType.Customer))
                {
                    SetupPriceGrid();
                }
            }

            // Row 2 at least
            AddManufacturerPrice(LineItemInformation.GetPriceRowLocation(LineItemPriceType.Manufacturer), clearExistingControls);
            // Each price helper returns without drawing when its price type is hidden. The row
            // inside the price grid comes from the data object's GetPriceRowLocation. Customer
            // prices go into the price grid here, while Lite view puts them in the main grid.
            AddDealerPrice(LineItemInformation.GetPriceRowLocation(LineItemPriceType.Dealer), clearExistingControls);
            AddCustomerPrice(LineItemInformation.GetPriceRowLocation(LineItemPriceType.Customer), clearExistingControls, LineItemDisplayGridTypes.Price); 
            
            //Add PV icon first so that it shows below the Brand icons
            if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowPublishVersion == true)
            {
                // With publish versions shown, the icons go through the list form of AddIcons.
                // When the brand icon column is visible, brand icons go to row 0, column 2 and the
                // extra icons to row 1, column 3; otherwise only the extra icons go to row 1,
                // column 2.
                List<LineItemDisplayIconInfo> lineItemIconInfo = new List<LineItemDisplayIconInfo>();

                int pvColumnForIconOne = -1;

                if (LineItemInformation.SharedResources.HeaderControl.ColumnList.ContainsKey(LineItemDisplayColumns.BrandIcon) && LineItemInformation.SharedResources.HeaderControl.ColumnList[LineItemDisplayColumns.BrandIcon].Visible == true)
                {
                    pvColumnForIconOne = 2;
                    lineItemIconInfo.Add(new LineItemDisplayIconInfo(LineItemLineNumberLIMasterIndex, pvColumnForIconOne, LineItemDisplayColumns.BrandIcon));
                    pvColumnForIconOne = 3;
                }
                else
                {
                    pvColumnForIconOne = 2;  //same as above, just a way to visually show the variance in Brand Icon presence
                }

                lineItemIconInfo.Add(new LineItemDisplayIconInfo(optionalRowForThreeRowPricing, pvColumnForIconOne, LineItemDisplayColumns.ExtraIcons));
                AddIcons(lineItemIconInfo, false);
            }
            else
            {
                // Without publish versions, all icons share one cell in row 1. It starts at column
                // 1 and spans GetColumnSpanForIcons columns and the ExtraIcons row span.
                AddIcons(optionalRowForThreeRowPricing, 1, GetColumnSpanForIcons(), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ExtraIcons), clearExistingControls, false);
            }
            
            // Row 4
            AddPKMessage(optionalRowForLineItemMessage, 1, GetVisibleColumnCount(), clearExistingControls);


            //We create the control here regardless if clearExistingControls is true or false, because we must properly update the Control with the new values.
            if ((LineItemInformation.LineItem != null) && LineItemInformation.SharedResources.Settings.ValidSettingsForCustomWPFControl)
            {
                // The custom control is created once and kept across passes. Its border and
                // expander button are added only on a full refresh or the first build; on an
                // in-place update the existing border is looked up instead.
                Border oCustomControlBorder = null;
                if (m_oCustomLineItemControl == null)
                {
                    m_oCustomLineItemControl = CreateCustomWPFLineItemControl();
                }

                if (clearExistingControls || bThereAreRowItems == false)
                {
                    if (m_oCustomLineItemControl.ShowExpanderButton)
                    {
                        AddExpanderButtonForCustomControl(String.Empty, optionalRowForLineItemControl, GetGridDisplayIndexForColumn(LineItemDisplayColumns.CustomControlExpander), LineItemInformation.GetButtonInformation(LineItemDisplayColumns.CustomControlExpander, ButtonTypes.CustomControlExpander), clearExistingControls, LineItemDisplayGridTypes.Main);                            
                    }
                    
                    bool bFoundExisting;
                    // Passing clearExistingControls as createOnly means a full refresh always
                    // makes a new border, while a first build on a reused grid can pick up one
                    // already there.
                    oCustomControlBorder = FindOrCreateBorder(LineItemDisplayColumns.LineItemControl, LineItemDisplayPriceTypes.None, ButtonTypes.None, clearExistingControls, out bFoundExisting, LineItemDisplayGridTypes.Main);
                    if (!bFoundExisting)
                    {
                        // A new border takes the control as its child and spans from its start
                        // column to the last column of the main grid, in the custom control row.
                        oCustomControlBorder.Child = (UIElement)m_oCustomLineItemControl;
                        int index = GetGridDisplayIndexForColumn(LineItemDisplayColumns.LineItemControl);
                        Grid.SetColumn(oCustomControlBorder, index);
                        Grid.SetColumnSpan(oCustomControlBorder, GetMaximumColumnSpanFrom(index));
                        Grid.SetRow(oCustomControlBorder, optionalRowForLineItemControl);
                        LineItemGrid.Children.Add(oCustomControlBorder);
                    }
                }


                //This is to load the control created on the prior pass and then just update it with the current data, IF it was defined to BE a child of the container.
                if (oCustomControlBorder == null)
                {
                    // On an in-place update the border is searched for. If none is found,
                    // FindOrCreateBorder returns a fresh border that is not attached anywhere; it
                    // is discarded, and the control renders with a null border.
                    bool bFoundExisting;
                    oCustomControlBorder = FindOrCreateBorder(LineItemDisplayColumns.LineItemControl, LineItemDisplayPriceTypes.None, ButtonTypes.None, clearExistingControls, out bFoundExisting, LineItemDisplayGridTypes.Main);
                    if (!bFoundExisting)
                    {
                        oCustomControlBorder = null;
                    }
                }

                // With an expander button, the control's visibility follows the line's
                // CustomLineItemControlVisibility flag, which CustomLineControlToggleButton_Click
                // toggles. Without the button, the control is always visible.
                if (m_oCustomLineItemControl != null)
                {
                    if (m_oCustomLineItemControl.ShowExpanderButton)
                    {
                        m_oCustomLineItemControl.RenderDataFull(clearExistingControls, oCustomControlBorder, (LineItemInformation.LineItem.CustomLineItemControlVisibility == true) ? Visibility.Visible : Visibility.Collapsed);
                    }
                    else
                    {
                        m_oCustomLineItemControl.RenderDataFull(clearExistingControls, oCustomControlBorder, Visibility.Visible);
                    }
                }
            }
        }

        /// <summary>
        /// Loads the assembly named in the configuration and creates the configured class by name,
        /// ignoring case, cast to ICustomLineItemControl. An empty assembly name returns null.
        /// Assembly.Load throws when the assembly cannot be found, and a class that cannot be
        /// created raises an ApplicationException. The new control receives the current line data
        /// before it is returned.
        /// </summary>
        private ICustomLineItemControl CreateCustomWPFLineItemControl()
        {
            string name;
            string theClass;

            ICustomLineItemControl control = null;

            name = LineItemInformation.SharedResources.Settings.AppObject.AppConfig.WPFCustomLineItemControlAssembly;
            theClass = LineItemInformation.SharedResources.Settings.AppObject.AppConfig.WPFCustomLineItemControlClass;

            if (name.Length > 0)
            {
                Assembly asm = Assembly.Load(name);
                if (asm != null)
                {
                    control = (ICustomLineItemControl)asm.CreateInstance(theClass, true);

                    if (control == null)
                        throw new ApplicationException("Could not create Custom Line Item Control object " + name + "." + theClass);
                }

                control.LineItemInformation = LineItemInformation;
            }
            return control;
        }

        /// <summary>
        /// Changes the row span of an existing cell, found by column, price type and button type.
        /// Because createOnly is false, an existing cell is found. When there is none,
        /// FindOrCreateBorder returns a new border that is not in any grid, and the span then only
        /// affects that detached border.
        /// </summary>
        private void SetRowSpan(LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, ButtonTypes buttonType, int span, LineItemDisplayGridTypes gridType)
        {
            Boolean tagNew;
            Border cell;

            cell = FindOrCreateBorder(type, priceType, buttonType, false, out tagNew, gridType);

            if (cell != null)
            {
                Grid.SetRowSpan(cell, span);
            }
        }

        private void AddCustomerPrice(int row, Boolean clearExistingControls, LineItemDisplayGridTypes gridType)
        {
            // Draws the customer price cells in the given row of the chosen grid. With promotional
            // pricing on and promotions present, it shows the list price row, the promoted price
            // row, an optional units hint and a promotion description. Otherwise it shows the
            // pricing button or label, then the editable or read-only price, list price and
            // extended price.
            if (LineItemInformation.PriceRowIsVisible(LineItemPriceType.Customer))
            {
                AppliedCustomerPromotionList oPromotions = null;
                if (LineItemInformation.SharedResources.Settings.ShowPromotionalCustomerPricing)
                {
                    oPromotions = LineItemInformation.CustomerPromotions;
                }
                if (oPromotions != null)
                {
                    #region Show Exact Customer Promotion Math
                    // Promotion math. A failed parse leaves the value at 0. L is the unit list
                    // price from CustomerList, P the unit price from CustomerPrice, E the extended
                    // price from CustomerExtended, Q the quantity. Extended list = Q*L + (E -
                    // Q*P). Example: L $100, P $80, Q 3, E $230 gives 300 + (230 - 240) = 290, and
                    // the purchase extended shown later is 240.
                    String strCLP = LineItemInformation.CustomerList;
                    double dbExtCLP;
                    double dbTotalDiscount = 0.0;
                    double dbOtherPromotionsApplied = 0.0;
                    double dbOtherPromotionsAppliedExt = 0.0;
                    double.TryParse(strCLP, System.Globalization.NumberStyles.Currency, System.Globalization.CultureInfo.CurrentCulture.NumberFormat, out dbOtherPromotionsApplied);
                    dbExtCLP = LineItemInformation.Quantity * dbOtherPromotionsApplied;
                    double.TryParse(LineItemInformation.CustomerPrice, System.Globalization.NumberStyles.Currency, System.Globalization.CultureInfo.CurrentCulture.NumberFormat, out dbOtherPromotionsAppliedExt);
                    dbOtherPromotionsAppliedExt = dbOtherPromotionsAppliedExt * LineItemInformation.Quantity;

                    double dbCLPRowExt;
                    double.TryParse(LineItemInformation.CustomerExtended, System.Globalization.NumberStyles.Currency, System.Globalization.CultureInfo.CurrentCulture.NumberFormat, out dbCLPRowExt);
                    dbTotalDiscount = dbCLPRowExt - dbOtherPromotionsAppliedExt;
                    dbExtCLP = dbExtCLP + dbTotalDiscount;

                    // clpRow is the row of the promoted price. It moves down by one when the list
                    // price row is drawn above it.
                    int clpRow = row;

                    // Customer List Price display
                    if (LineItemInformation.IsLineItem || (LineItemInformation.IsLineItemMaster && LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowCustomerListPriceOnLineItemMaster))
                    {
                        // The list price row is drawn only in the price grid and only when the
                        // list and price strings differ. The comparison is on the formatted
                        // strings, so any difference in the text counts.
                        if ((gridType == LineItemDisplayGridTypes.Price) && (LineItemInformation.CustomerList != LineItemInformation.CustomerPrice))
                        {
                            #region Customer List Price

                            // Every displayed price goes through OverridePricingDisplay. When it
                            // returns true, OveriddenPriceToDisplay replaces the intended text.
                            // The same parameter object is reused by changing its display type and
                            // intended price between calls.
                            PricingDisplayControlParameters priceDisplayParams = new PricingDisplayControlParameters(LineItemInformation.SharedResources.Settings.AppObject, LineItemInformation.SharedResources.Settings.Quote)
                            {
                                IntendedPriceToDisplay = LineItemInformation.CustomerList,
                                LineItem = null,
                                LineItemMaster = null,
                                PricingDisplayLocation = PricingDisplayLocations.LineItemControl,
                                PricingDisplayType = PricingDisplayTypes.CustomerListPrice
                            };
                            Boolean overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);

                            AddTextBlock((!overridePricingDisplay) ? LineItemInformation.CustomerList : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Price), 1, LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType, WPFTextAlignment.Left, false, row, AdditionalDisplayRows.PromotionalRow1);

                            priceDisplayParams.PricingDisplayType = PricingDisplayTypes.CustomerPurchaseExtendedPrice;
                            // ToString("c") formats the computed extended list value as currency
                            // in the current culture.
                            priceDisplayParams.IntendedPriceToDisplay = dbExtCLP.ToString("c");
                            overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);

                            AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ExtendedPrice, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ExtendedPrice), 1, LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType, WPFTextAlignment.Left, false, row, AdditionalDisplayRows.PromotionalRow1);
                            clpRow++;

                            #endregion
                        }
                    }

                    // Customer Price display
                    PricingDisplayControlParameters customerPriceDisplayParams = new PricingDisplayControlParameters(LineItemInformation.SharedResources.Settings.AppObject, LineItemInformation.SharedResources.Settings.Quote)
                    {
                        IntendedPriceToDisplay = LineItemInformation.CustomerPrice,
                        LineItem = null,
                        LineItemMaster = null,
                        PricingDisplayLocation = PricingDisplayLocations.LineItemControl,
                        PricingDisplayType = PricingDisplayTypes.CustomerPrice
                    };
                    Boolean overrideCustomerPriceDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(customerPriceDisplayParams);

                   
                    AddTextBlock((!overrideCustomerPriceDisplay) ? customerPriceDisplayParams.IntendedPriceToDisplay : customerPriceDisplayParams.OveriddenPriceToDisplay, clpRow, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Price), 1, LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType, WPFTextAlignment.Left, false, clpRow, AdditionalDisplayRows.PromotionalRow2);

                    if (gridType == LineItemDisplayGridTypes.Price)
                    {
                        if (LineItemInformation.CustomerList != LineItemInformation.CustomerPrice)
                        {
                            // The units hint needs configured promotional text and exactly one
                            // promotion, and that promotion must be tiered with a fixed-amount
                            // discount.
                            if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.AdditionalUnitPromotionalTextIsNullOrEmpty() == false)
                            {
                                // Currently we add the following information when there is a single Tiered Promotion with a Fixed $.  In the future we may add additional
                                // promotions, but this would not become known until the customer promotions were re-engineered to apply to mutiple lines.
                                Boolean validData = (oPromotions.Count == 1) && (oPromotions[0].IsTieredPromotion && (oPromotions[0].TieredDiscountType == ZALDETIA.CommonLibrary.CustomerPriceItem.TieredDiscountTypes.Amount));
                                if (validData)
                                {
                                    if (oPromotions[0].TieredDiscountValue != 0 || LineItemInformation.IsLineItemMaster)
                                    {
                                        double dbPurchasePrice;
                                        double.TryParse(LineItemInformation.CustomerPrice, System.Globalization.NumberStyles.Currency, System.Globalization.CultureInfo.CurrentCulture.NumberFormat, out dbPurchasePrice);

                                        if (dbOtherPromotionsApplied > 0)
                                        {
                                            // Units = Q * (L - P) / L, rounded by Convert.ToInt32
                                            // to the nearest integer, with ties going to the even
                                            // number. Example: Q 10, L $100, P $80 gives 2, and a
                                            // result of 2.5 would also give 2. The hint goes one
                                            // row below the promoted price, and only when L is
                                            // above zero, which also keeps the division defined.
                                            int units = Convert.ToInt32(LineItemInformation.Quantity * (dbOtherPromotionsApplied - dbPurchasePrice) / dbOtherPromotionsApplied);
                                            string s = LineItemInformation.SharedResources.Settings.AppObject.AppConfig.AdditionalUnitPromotionalText(units);
                                            AddTextBlock(s, clpRow + 1, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Price), 1, LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType, WPFTextAlignment.Left, false, clpRow + 1, AdditionalDisplayRows.PromotionalRow2);
                                        }
                                    }
                                }
                            }
                        }
                    }

                    customerPriceDisplayParams.PricingDisplayType = PricingDisplayTypes.CustomerPurchaseExtendedPrice;
                    // The purchase extended price shown here is Q*P from the parse above, not the
                    // CustomerExtended string.
                    customerPriceDisplayParams.IntendedPriceToDisplay = dbOtherPromotionsAppliedExt.ToString("c");
                    overrideCustomerPriceDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(customerPriceDisplayParams);

                    
                    AddTextBlock((!overrideCustomerPriceDisplay) ? customerPriceDisplayParams.IntendedPriceToDisplay : customerPriceDisplayParams.OveriddenPriceToDisplay, clpRow, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ExtendedPrice, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ExtendedPrice), 1, LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType, WPFTextAlignment.Left, false, clpRow, AdditionalDisplayRows.PromotionalRow3);

                    //Describe the promotions used
                    if (oPromotions.Count > 0)
                    {
                        // The description goes to row 0 of the main grid's Promotion column,
                        // spanning that column's rows. It stays empty unless the
                        // TranslateCustomerPromotionText hook returns true.
                        int iRowSpan = GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Promotion);
                        CustomerPromotionsInfoParam param = new CustomerPromotionsInfoParam();
                        param.CustomerListPriceExt = dbExtCLP;
                        param.CalcListPrice = LineItemInformation.GetCalculatedPriceInformationForLineItem(LineItemPriceType.Customer, LineItemPriceCategory.Price);
                        param.CustomerPriceExt = LineItemInformation.CustomerExtended;
                        param.Promotions = oPromotions;
                        param.Quantity = Convert.ToDouble(LineItemInformation.Quantity);

                        String strDescription = String.Empty;
                        if (LineItemInformation.SharedResources.Settings.ProgrammingPoints.TranslateCustomerPromotionText(param)) //This event allows the client to format and add a link to each promo or feel free to leave out if not needed.  it will still show the book name passed in as a group link.
                        {
                            strDescription = param.PromotionDescription;
                        }
                        AddTextBlock(strDescription, 0, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Promotion), iRowSpan, 1, LineItemDisplayColumns.Promotion, LineItemDisplayPriceTypes.None, clearExistingControls, LineItemDisplayGridTypes.Main, WPFTextAlignment.Left, false, 0, AdditionalDisplayRows.None);
                    }
                    #endregion
                }
                else
                {
                    // Path without promotions. It is also taken when promotional pricing is on but
                    // the data has no promotion list; in that case the pricing button and label
                    // are skipped.
                    PricingDisplayControlParameters priceDisplayParams = new PricingDisplayControlParameters(LineItemInformation.SharedResources.Settings.AppObject, LineItemInformation.SharedResources.Settings.Quote)
                    {
                        IntendedPriceToDisplay = LineItemInformation.CustomerPrice,
                        LineItem = null,
                        LineItemMaster = null,
                        PricingDisplayLocation = PricingDisplayLocations.LineItemControl,
                        PricingDisplayType = PricingDisplayTypes.CustomerPrice
                    };
                    Boolean overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);

                    if (LineItemInformation.SharedResources.Settings.ShowPromotionalCustomerPricing == false)
                    {
                        if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.HidePricingColumn == false)
                        {
                            if (LineItemInformation.EditPriceScreenAllowed(LineItemPriceType.Customer))
                            {
                                // The button carries the tag from GetButtonInformation for the
                                // customer price form. When the edit screen is not allowed, the
                                // same label is shown as plain text.
                                AddButton(LineItemInformation.GetPriceButtonLabel(LineItemPriceType.Customer), LineItemInformation.GetPriceButtonToolTip(LineItemPriceType.Customer), row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PricingButton, gridType), LineItemInformation.GetButtonInformation(LineItemDisplayColumns.PricingButton, ButtonTypes.CustomerCustomPriceForm), clearExistingControls, gridType);
                            }
                            else
                            {
                                AddTextBlock(LineItemInformation.GetPriceButtonLabel(LineItemPriceType.Customer), row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PricingButton, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.PricingButton), LineItemDisplayColumns.PricingButton, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType, false);
                            }
                        }
                    }
                       
                    if (LineItemInformation.AllowEdit(LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Customer))
                    {
                        AddEditBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Price), LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType);
                    }
                    else
                    {
                        AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Price), LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType, false);
                    }

                    priceDisplayParams.PricingDisplayType = PricingDisplayTypes.CustomerListPrice;
                    priceDisplayParams.IntendedPriceToDisplay = LineItemInformation.CustomerList;
                    overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);
                    
                    // The customer list price is shown when list prices are visible, or on a
                    // master row when the configuration asks for it.
                    if (LineItemInformation.ListPriceIsVisible() || (LineItemInformation.IsLineItemMaster && LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowCustomerListPriceOnLineItemMaster))
                    {
                        if (LineItemInformation.AllowEdit(LineItemDisplayColumns.ListPrice, LineItemDisplayPriceTypes.Customer))
                        {
                            AddEditBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ListPrice, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ListPrice), LineItemDisplayColumns.ListPrice, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType);
                        }
                        else
                        {
                            AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ListPrice, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ListPrice), LineItemDisplayColumns.ListPrice, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType, false);
                        }
                    }

                    priceDisplayParams.PricingDisplayType = PricingDisplayTypes.CustomerPurchaseExtendedPrice;
                    priceDisplayParams.IntendedPriceToDisplay = LineItemInformation.CustomerExtended;
                    overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);
                    
                    if (LineItemInformation.AllowEdit(LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Customer))
                    {
                        AddEditBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ExtendedPrice, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ExtendedPrice), LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType);
                    }
                    else
                    {
                        AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ExtendedPrice, gridType), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ExtendedPrice), LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Customer, clearExistingControls, gridType, false);
                    }
                }
            } 
        }
        /// <summary>
        /// Draws the dealer cells in the price grid. Nothing is drawn when the dealer row is hidden
        /// or promotional customer pricing is on. Column indices come from the one-argument
        /// GetGridDisplayIndexForColumn, which resolves price columns to their price-grid
        /// positions.
        /// </summary>
        private void AddDealerPrice(int row, Boolean clearExistingControls)
        {
            // Dealer options
            if (!LineItemInformation.PriceRowIsVisible(LineItemPriceType.Dealer))
            {
                return;
            }

            // Have our language function format it, even though for now it is the same value for both manu & price
            if (!LineItemInformation.SharedResources.Settings.ShowPromotionalCustomerPricing)
            {
                if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.HidePricingColumn == false)
                {
                    if (LineItemInformation.EditPriceScreenAllowed(LineItemPriceType.Dealer))
                    {
                        // A click on this button reaches newButton_Click, which passes the tag to
                        // ActivateButtonClick.
                        AddButton(LineItemInformation.GetPriceButtonLabel(LineItemPriceType.Dealer), LineItemInformation.GetPriceButtonToolTip(LineItemPriceType.Dealer), row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PricingButton, LineItemDisplayGridTypes.Price), LineItemInformation.GetButtonInformation(LineItemDisplayColumns.PricingButton, ButtonTypes.DealerCustomPriceForm), clearExistingControls, LineItemDisplayGridTypes.Price);
                    }
                    else
                    {
                        AddTextBlock(LineItemInformation.GetPriceButtonLabel(LineItemPriceType.Dealer), row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PricingButton, LineItemDisplayGridTypes.Price), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.PricingButton), LineItemDisplayColumns.PricingButton, LineItemDisplayPriceTypes.Dealer, clearExistingControls, LineItemDisplayGridTypes.Price, false);
                    }
                }

                PricingDisplayControlParameters priceDisplayParams = new PricingDisplayControlParameters(LineItemInformation.SharedResources.Settings.AppObject, LineItemInformation.SharedResources.Settings.Quote)
                {
                    IntendedPriceToDisplay = LineItemInformation.DealerPrice,
                    LineItem = null,
                    LineItemMaster = null,
                    PricingDisplayLocation = PricingDisplayLocations.LineItemControl,
                    PricingDisplayType = PricingDisplayTypes.DealerPrice
                };
                Boolean overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);
                
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Dealer))
                {
                    AddEditBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Price), LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Dealer, clearExistingControls, LineItemDisplayGridTypes.Price);
                }
                else
                {
                    AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Price), LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Dealer, clearExistingControls, LineItemDisplayGridTypes.Price, false);
                }

                priceDisplayParams.PricingDisplayType = PricingDisplayTypes.DealerListPrice;
                priceDisplayParams.IntendedPriceToDisplay = LineItemInformation.DealerList;
                overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);
                
                // The list price cell appears only when the data object reports list prices as
                // visible.
                if ( LineItemInformation.ListPriceIsVisible())
                {
                    if (LineItemInformation.AllowEdit(LineItemDisplayColumns.ListPrice, LineItemDisplayPriceTypes.Dealer))
                    {
                        AddEditBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ListPrice), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ListPrice), LineItemDisplayColumns.ListPrice, LineItemDisplayPriceTypes.Dealer, clearExistingControls, LineItemDisplayGridTypes.Price);
                    }
                    else
                    {
                        AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ListPrice), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ListPrice), LineItemDisplayColumns.ListPrice, LineItemDisplayPriceTypes.Dealer, clearExistingControls, LineItemDisplayGridTypes.Price, false);
                    }
                }

                priceDisplayParams.PricingDisplayType = PricingDisplayTypes.DealerCostExtendedPrice;
                priceDisplayParams.IntendedPriceToDisplay = LineItemInformation.DealerExtended;
                overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);
                
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Dealer))
                {
                    AddEditBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ExtendedPrice), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ExtendedPrice), LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Dealer, clearExistingControls, LineItemDisplayGridTypes.Price);
                }
                else
                {
                    AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ExtendedPrice), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ExtendedPrice), LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Dealer, clearExistingControls, LineItemDisplayGridTypes.Price, false);
                }
            }
        }
        /// <summary>
        /// Manufacturer counterpart of AddDealerPrice, with the same rules: a hidden row or
        /// promotional pricing means nothing is drawn. Here the price override is asked before the
        /// button is placed; the button shows the price label, not the price.
        /// </summary>
        private void AddManufacturerPrice(int row, Boolean clearExistingControls)
        {
            if (!LineItemInformation.PriceRowIsVisible(LineItemPriceType.Manufacturer))
            {
                return;
            }

            // Manufacturer options
            if (!LineItemInformation.SharedResources.Settings.ShowPromotionalCustomerPricing)
            {
                PricingDisplayControlParameters priceDisplayParams = new PricingDisplayControlParameters(LineItemInformation.SharedResources.Settings.AppObject, LineItemInformation.SharedResources.Settings.Quote)
                {
                    IntendedPriceToDisplay = LineItemInformation.ManufacturerPrice,
                    LineItem = null,
                    LineItemMaster = null,
                    PricingDisplayLocation = PricingDisplayLocations.LineItemControl,
                    PricingDisplayType = PricingDisplayTypes.ManufacturerPrice
                };
                Boolean overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);

                if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.HidePricingColumn == false)
                {
                    if (LineItemInformation.EditPriceScreenAllowed(LineItemPriceType.Manufacturer))
                    {
                        AddButton(LineItemInformation.GetPriceButtonLabel(LineItemPriceType.Manufacturer), LineItemInformation.GetPriceButtonToolTip(LineItemPriceType.Manufacturer), row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PricingButton, LineItemDisplayGridTypes.Price), LineItemInformation.GetButtonInformation(LineItemDisplayColumns.PricingButton, ButtonTypes.ManufacturerCustomPriceForm), clearExistingControls, LineItemDisplayGridTypes.Price);
                    }
                    else
                    {
                        AddTextBlock(LineItemInformation.GetPriceButtonLabel(LineItemPriceType.Manufacturer), row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PricingButton, LineItemDisplayGridTypes.Price), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.PricingButton), LineItemDisplayColumns.PricingButton, LineItemDisplayPriceTypes.Manufacturer, clearExistingControls, LineItemDisplayGridTypes.Price, false);
                    }
                }

                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Manufacturer))
                {
                    AddEditBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Price), LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Manufacturer, clearExistingControls, LineItemDisplayGridTypes.Price);
                }
                else
                {
                    AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Price), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Price), LineItemDisplayColumns.Price, LineItemDisplayPriceTypes.Manufacturer, clearExistingControls, LineItemDisplayGridTypes.Price, false);
                }

                priceDisplayParams.PricingDisplayType = PricingDisplayTypes.ManufacturerListPrice;
                priceDisplayParams.IntendedPriceToDisplay = LineItemInformation.ManufacturerList;
                overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);
                
                if (LineItemInformation.ListPriceIsVisible())
                {
                    if (LineItemInformation.AllowEdit(LineItemDisplayColumns.ListPrice, LineItemDisplayPriceTypes.Manufacturer))
                    {
                        AddEditBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ListPrice), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ListPrice), LineItemDisplayColumns.ListPrice, LineItemDisplayPriceTypes.Manufacturer, clearExistingControls, LineItemDisplayGridTypes.Price);
                    }
                    else
                    {
                        AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ListPrice), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ListPrice), LineItemDisplayColumns.ListPrice, LineItemDisplayPriceTypes.Manufacturer, clearExistingControls, LineItemDisplayGridTypes.Price, false);
                    }
                }

                priceDisplayParams.PricingDisplayType = PricingDisplayTypes.ManufacturerCostExtendedPrice;
                priceDisplayParams.IntendedPriceToDisplay = LineItemInformation.ManufacturerExtended;
                overridePricingDisplay = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverridePricingDisplay(priceDisplayParams);
                
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Manufacturer))
                {
                    AddEditBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ExtendedPrice), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ExtendedPrice), LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Manufacturer, clearExistingControls, LineItemDisplayGridTypes.Price);
                }
                else
                {
                    AddTextBlock((!overridePricingDisplay) ? priceDisplayParams.IntendedPriceToDisplay : priceDisplayParams.OveriddenPriceToDisplay, row, GetGridDisplayIndexForColumn(LineItemDisplayColumns.ExtendedPrice), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.ExtendedPrice), LineItemDisplayColumns.ExtendedPrice, LineItemDisplayPriceTypes.Manufacturer, clearExistingControls, LineItemDisplayGridTypes.Price, false);
                }
            }
        }

        /// <summary>
        /// RenderDataLite
        /// </summary>
        /// <param name="clearExistingControls"></param>
        private void RenderDataLite(Boolean clearExistingControls)
        {            
            // Lite view puts every cell in row 0, which is defined only on a full refresh or when
            // the grid has no rows. Unlike Full view, it has no external-source check, no reject
            // or SKU cells and no price grid; the customer price goes straight into the main grid.
            int LIRowIndex = 0;

            Boolean bThereAreRowItems = (LineItemGrid.RowDefinitions.Count > 0) ? true : false;
            if (clearExistingControls || bThereAreRowItems == false)
            {
                RowDefinition row1;
                row1 = new RowDefinition();
                StyleHelper.ApplyRowDefStyle(LineItemInformation.SharedResources.Styles, row1, StyleHelper.RowNumbers.One, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                LineItemGrid.RowDefinitions.Add(row1);                
            }

            // For Lite we have only 1 row

            // Cell 0,0
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Expander))
            {
                // The row index here is 0, so every Add helper places its cell.
                AddExpanderButtonForChildren(String.Empty, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Expander), LineItemInformation.GetButtonInformation(LineItemDisplayColumns.Expander, ButtonTypes.Expander), clearExistingControls, LineItemDisplayGridTypes.Main);
            }            

            if (GetGridVisibleForColumn(LineItemDisplayColumns.LineNumber))
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.LineNumber))
                {
                    AddEditBlock(LineItemInformation.LineNumber, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.LineNumber), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.LineNumber), LineItemDisplayColumns.LineNumber, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    AddTextBlock(LineItemInformation.LineNumber, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.LineNumber), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.LineNumber), 1, LineItemDisplayColumns.LineNumber, LineItemDisplayPriceTypes.None, clearExistingControls, LineItemDisplayGridTypes.Main, LineItemInformation.LineNumberAlignment, false, 0, AdditionalDisplayRows.None);
                }
            }

            // Cell 0,1
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Quantity))
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.Quantity))
                {
                    AddEditBlock(LineItemInformation.Quantity.ToString(), LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Quantity), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Quantity), LineItemDisplayColumns.Quantity, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    AddTextBlock(LineItemInformation.Quantity.ToString(), LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Quantity), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Quantity), LineItemDisplayColumns.Quantity, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                }
            }

            // Cell 0,2
            if (GetGridVisibleForColumn(LineItemDisplayColumns.LeadTime))
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.LeadTime))
                {
                    AddEditBlock(LineItemInformation.LeadTime, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.LeadTime), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.LeadTime), LineItemDisplayColumns.LeadTime, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    AddTextBlock(LineItemInformation.LeadTime, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.LeadTime), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.LeadTime), LineItemDisplayColumns.LeadTime, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                }
            }

            //Cell 1,3
            if (GetGridVisibleForColumn(LineItemDisplayColumns.PKNumber))
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.PKNumber))
                {
                    AddEditBlock(LineItemInformation.PKVersion, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PKNumber), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.PKNumber), LineItemDisplayColumns.PKNumber, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    AddTextBlock(LineItemInformation.PKVersion, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PKNumber), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.PKNumber), LineItemDisplayColumns.PKNumber, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                }
            }

            // Cell 0,4
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Image))
            {
                CreateImageRecord(LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Image), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Image), clearExistingControls);
            }

            // Cell 0,5
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Description))
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.Description))
                {
                    AddEditBlock(LineItemInformation.Description, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Description), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Description), LineItemDisplayColumns.Description, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowLineItemLongDescriptionAsToolTip)
                {
                    AddTextBlock(LineItemInformation.Description, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Description), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Description), 1, LineItemDisplayColumns.Description, LineItemDisplayPriceTypes.None, clearExistingControls, LineItemDisplayGridTypes.Main, WPFTextAlignment.Left, false, LineItemInformation.LongDescription);
                }
                else
                {
                    // Lite view strips line breaks from the read-only description through the last
                    // argument, while Full view keeps them.
                    AddTextBlock(LineItemInformation.Description, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.Description), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.Description), LineItemDisplayColumns.Description, clearExistingControls, LineItemDisplayGridTypes.Main, true);                    
                }
            }

            // Cell 0,6
            if (GetGridVisibleForColumn(LineItemDisplayColumns.CommentRoom))
            {
                if (LineItemInformation.AllowEdit(LineItemDisplayColumns.CommentRoom))
                {
                    AddEditBlock(LineItemInformation.Comment, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.CommentRoom), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.CommentRoom), LineItemDisplayColumns.CommentRoom, clearExistingControls, LineItemDisplayGridTypes.Main);
                }
                else
                {
                    AddTextBlock(LineItemInformation.Comment, LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.CommentRoom), GetGridDisplayRowSpanForColumn(LineItemDisplayColumns.CommentRoom), LineItemDisplayColumns.CommentRoom, clearExistingControls, LineItemDisplayGridTypes.Main, false);
                }
            }


            // Cell -, Cell 0,7
            AddCustomerPrice(LIRowIndex, clearExistingControls, LineItemDisplayGridTypes.Main);


            /*
                * Only display the icon display image if its column is turned "ON", and
                * only if the line item has icons to be shown.
                */
            if (GetGridVisibleForColumn(LineItemDisplayColumns.IconDisplay))
            {
                // The icon display image is drawn only when its column is visible and the line has
                // at least one icon. A single icon is shown as itself, several as a combined image
                // that opens a popup.
                if (LineItemInformation.IconList.Count > 0)
                {
                    AddIconDisplayImage(LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.IconDisplay), 1, clearExistingControls);
                }
            }

            if (GetGridVisibleForColumn(LineItemDisplayColumns.PKMessage))
            {
                if (LineItemInformation.LineItemControlMessage.Length > 0)
                {
                    // Here the message takes its own column with a span of 1, while Full view
                    // spans the visible columns.
                    AddPKMessage(LIRowIndex, GetGridDisplayIndexForColumn(LineItemDisplayColumns.PKMessage), 1, clearExistingControls);
                }
            }
        }

        /// <summary>
        /// GetVisibleColumnCount
        /// </summary>
        /// <returns></returns>
        private int GetVisibleColumnCount()
        {
            // Counts the visible header columns plus their splitters, which matches the number of
            // column definitions SetupColumns makes. Example: five visible columns, two of them
            // with splitters, count as 7.
            int count = 0;            

            foreach (WPFLineItemDisplayColumn col in LineItemInformation.SharedResources.HeaderControl.ColumnList.Visible.Values)
            {
                count++;
                if (col.SplitterColumn != null)
                {
                    count++;
                }
            }

            return count;
        }

        /// <summary>
        /// Helper method used for efficiency when adding an Icons list to a cell in the LineItem grid
        /// </summary>
        /// <param name="border">Border reference will be possibly wired up and ref</param>
        /// <param name="panel">WrapPanel to be possibly wired up and ref</param>
        /// <param name="viewer">ScrollViewer to be possibly wired up and ref</param>
        /// <param name="columnType">The LineItemDisplay type for aligning the o</param>
        /// <param name="forPopup">*If TRUE we don't mess around with any of the Grid
        /// element building we are going to use this object for a different purpose:
        /// Creating a popup window with only the icons so we can easily display the full
        /// icons list.</param>
        /// <returns></returns>
        private Boolean GetBorder(ref Border border, ref WrapPanel panel, ref ScrollViewer viewer, LineItemDisplayColumns columnType, Boolean forPopup, Boolean createBorder)
        {
            // Helper for the list form of AddIcons. It returns a Border whose child is a
            // ScrollViewer holding a WrapPanel, and reports whether the border already existed.
            // Outside popup mode the border always comes from FindOrCreateBorder, with
            // createBorder as its createOnly flag. In popup mode an already non-null border is
            // reused as it is, so every call after the first adds to the same panel.
            bool exists = false;
            if (border == null || !forPopup)
            {
                border = FindOrCreateBorder(columnType, LineItemDisplayPriceTypes.None, ButtonTypes.None, createBorder, out exists, LineItemDisplayGridTypes.Main);
            }
            else
            {
                exists = true;
            }

            // An existing border is expected to hold a ScrollViewer with a WrapPanel, as the else
            // branches build it; any other child would fail the casts.
            if (exists)
            {
                viewer = (ScrollViewer)border.Child;
            }
            else
            {
                viewer = new ScrollViewer();
                StyleHelper.ApplyScrollViewerStyle(LineItemInformation.SharedResources.Styles, viewer, columnType, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                border.Child = viewer;
            }

            if (exists)
            {
                panel = (WrapPanel)viewer.Content;
                // A reused panel is emptied for the grid, so icons are not listed twice. In popup
                // mode it is kept, so each list entry adds its icons to the same popup panel.
                if (!forPopup)
                {
                    panel.Children.Clear();
                }
            }
            else if (panel == null || !forPopup)
            {
                // A new panel is made whenever the border is new, except in popup mode when a
                // panel is already held.
                panel = new WrapPanel();
                StyleHelper.ApplyWrapPanelStyle(LineItemInformation.SharedResources.Styles, panel, columnType, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                viewer.Content = panel;
            }

            return exists;
        }
        /// <summary>
        /// AddIcons(1) - adds the brand and extra icons described by the list
        /// </summary>
        /// <param name="lineItemIconInfoList"></param>
        /// <param name="forPopup"></param>
        /// <returns></returns>
        private Border AddIcons(List<LineItemDisplayIconInfo> lineItemIconInfoList, Boolean forPopup)
        {
            // Lays out icons for each list entry: brand icons when the brand icon setting is on,
            // extra icons when extra or remake icons are enabled, and none for other column types.
            // In the grid, each entry gets a border at its row and column. In popup mode (rows of
            // -1) all entries share one border and panel, which is returned to become the popup's
            // child.
            Border border1 = null;
            WrapPanel panel = null;
            foreach (LineItemDisplayIconInfo lineItemDisplayIconInfo in lineItemIconInfoList)
            {
                Boolean exists = false;
                ScrollViewer viewer = null;
                int rowForPV = -1;
                int columnForPV = -1;
                Collection<Image> iconList = new Collection<Image>();
                Collection<Control> iconControlList = new Collection<Control>();

                switch (lineItemDisplayIconInfo.LineItemColumn)
                {
                    case LineItemDisplayColumns.BrandIcon:
                        if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowBrandsIcon == true)
                        {
                            iconList = LineItemInformation.BrandIconList;
                        }
                        break;
                    case LineItemDisplayColumns.ExtraIcons:
                        if (LineItemInformation.SharedResources.Settings.ShowExtraIcons == true || LineItemInformation.SharedResources.Settings.ShowRemakeIcon == true)
                        {
                            iconList = LineItemInformation.IconList;
                        }
                        break;
                    default:
                        break;
                }
                

                // createBorder is the popup flag. In popup mode the first call creates a fresh
                // border; outside it, the border for the entry's column is looked up and reused.
                exists = GetBorder(ref border1, ref panel, ref viewer, lineItemDisplayIconInfo.LineItemColumn, forPopup, forPopup);            
                // NaN means automatic size in WPF, so the panel fits its content instead of
                // keeping a fixed size.
                panel.Height = Double.NaN;
                panel.Width = Double.NaN;

                foreach (Image icon in iconList)
                {
                    panel.Children.Add(icon);
                    // The click handler is attached each time an icon is added to a panel.
                    icon.MouseLeftButtonDown += new MouseButtonEventHandler(Icon_MouseLeftButtonDown);

                    //If the Package Designer "manage publish version" field for a book is checked, then display the PV Number
                    //This should only be done when highlighting a book's locator icon.
                    if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowPublishVersion == true && forPopup == false && lineItemDisplayIconInfo.LineItemColumn == LineItemDisplayColumns.BrandIcon &&
                        WPFLineItemContainer.LineItemViewOption != null)
                    {
                        // Publish-version labels are built only for brand icons in grid mode when
                        // a view option exists. The brand and version are read from the icon's
                        // IconInformation tag and looked up in the data access layer, and a
                        // positive publish version becomes a label. The labels go one row below
                        // the entry, in the same column.
                        rowForPV = lineItemDisplayIconInfo.Row + 1;
                        columnForPV = lineItemDisplayIconInfo.Column;

                        int iPKVersion;
                        int iBrandID;
                        int iPublishVersion = -1;

                        GetBrandAndPKVersionFromImage(icon, out iBrandID, out iPKVersion);
                        iPublishVersion = LineItemInformation.SharedResources.Settings.AppObject.DataAccess.GetPublishVersion(iBrandID, iPKVersion);
                        if (iPublishVersion > 0)
                        {
                            Label pvLabel = new Label();
                            StyleHelper.ApplyLabelStyle(LineItemInformation.SharedResources.Styles, pvLabel, LineItemDisplayColumns.Description, WPFLineItemContainer.LineItemViewOption.LineItemControlView, StyleHelper.StyleLocations.Row);
                            pvLabel.Content = LineItemControlResources.Strings.Version + iPublishVersion.ToString();
                            iconControlList.Add(pvLabel);
                        }
                    }
                }

                // We only do the Grid portion of the method IF we did not pass the forPopUp param
                if (exists == false && forPopup == false && lineItemDisplayIconInfo.Row > -1)
                {
                    // Actually put the grid layout element into this window
                    Grid.SetRow(border1, lineItemDisplayIconInfo.Row);
                    Grid.SetColumn(border1, lineItemDisplayIconInfo.Column);
                    Grid.SetColumnSpan(border1, GetColumnSpanForIcons());
                    Grid.SetRowSpan(border1, GetGridDisplayRowSpanForColumn(lineItemDisplayIconInfo.LineItemColumn));

                    LineItemGrid.Children.Add(border1);
                }

                // A second border is built for the version labels when the entry is the brand icon
                // column in grid mode and the line has brand icons. Because createBorder is true,
                // GetBorder returns a new border, which is made not hit-testable so it does not
                // take mouse input from the elements it overlaps.
                if (forPopup == false && lineItemDisplayIconInfo.LineItemColumn == LineItemDisplayColumns.BrandIcon &&
                    LineItemInformation.BrandIconList.Count > 0)
                {
                    Boolean exists2 = false;

                    // Build GUI Elements for the Border/ScrollViewer/WrapPanel
                    
                    exists2 = GetBorder(ref border1, ref panel, ref viewer, lineItemDisplayIconInfo.LineItemColumn, forPopup, true);
                    if (exists2 == false)
                    {
                        //this indicates that this is a separate element and is NOT the PrimeContainerIcon
                        border1.IsHitTestVisible = false;
                    }
                    panel.Height = Double.NaN;
                    panel.Width = Double.NaN;


                    // We need to setup the grid to make sure the ICONs position themselves properly on the grid.
                    
                    foreach (Control icon in iconControlList)
                    {
                        panel.Children.Add(icon);
                    }
                    

                    // We only do the Grid portion of the method IF we did not pass the forPopUp param
                    if ((exists2 == false) && (forPopup == false) && (rowForPV > 0) && (columnForPV > 0))
                    {
                        // Actually put the grid layout element into this window
                        Grid.SetRow(border1, rowForPV);
                        Grid.SetColumn(border1, columnForPV);
                        Grid.SetColumnSpan(border1, GetColumnSpanForIcons());
                        Grid.SetRowSpan(border1, GetGridDisplayRowSpanForColumn(lineItemDisplayIconInfo.LineItemColumn));

                        LineItemGrid.Children.Add(border1);
                    }
                }
            }

            // In popup mode this is the shared border filled with every entry's icons. In grid
            // mode it is the last border built; the grid-mode call in RenderDataFull ignores it.
            return border1;
        }

        private void GetBrandAndPKVersionFromImage(Image lineItemImage, out int brandID, out int pkVersion)
        {
            // Both outputs default to -1 and are filled only when the image's Tag is an
            // IconInformation.
            brandID = -1;
            pkVersion = -1;
            IconInformation iconInformation = lineItemImage.Tag as IconInformation;
            if (iconInformation != null)
            {
                brandID = iconInformation.IconBrandID;
                pkVersion = iconInformation.IconPKVersion;
            }
        }
        /// <summary>
        /// AddIcons(2)
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="columnSpan"></param>
        /// <param name="rowSpan"></param>
        /// <param name="createOnly"></param>
        /// <param name="forPopUp"></param>
        /// <returns></returns>
        private Border AddIcons(int row, int column, int columnSpan, int rowSpan, Boolean createOnly, Boolean forPopUp)
        {
            // Single-cell icon layout: brand icons when enabled, followed by extra icons when
            // extra or remake icons are on, all in one ExtraIcons border. Grid mode needs a
            // non-negative row and column. Popup mode passes -1 everywhere, skips placement and
            // returns the filled border for the popup.
            Border border = null;
            if ((row > -1 && column > -1) || forPopUp)
            {
                Boolean exists;
                // createOnly true forces a new border, as happens for the popup or a full refresh.
                // Otherwise the existing ExtraIcons border and its panel are reused and emptied.
                border = FindOrCreateBorder(LineItemDisplayColumns.ExtraIcons, LineItemDisplayPriceTypes.None, ButtonTypes.None, createOnly, out exists, LineItemDisplayGridTypes.Main);
                ScrollViewer viewer;
                if (exists)
                {
                    viewer = (ScrollViewer)border.Child;
                }
                else
                {
                    viewer = new ScrollViewer();

                    // The viewer's style depends on whether brand icons will be shown.
                    if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowBrandsIcon && LineItemInformation.BrandIconList.Count > 0)
                    {
                        StyleHelper.ApplyScrollViewerStyle(LineItemInformation.SharedResources.Styles, viewer, IconTypes.BrandsIcon, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                    }
                    else
                    {
                        StyleHelper.ApplyScrollViewerStyle(LineItemInformation.SharedResources.Styles, viewer, LineItemDisplayColumns.ExtraIcons, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                    }
                    border.Child = viewer;
                }

                WrapPanel panel;
                if (exists)
                {
                    panel = (WrapPanel)viewer.Content;
                    panel.Children.Clear();
                }
                else
                {
                    panel = new WrapPanel();
                    StyleHelper.ApplyWrapPanelStyle(LineItemInformation.SharedResources.Styles, panel, LineItemDisplayColumns.ExtraIcons, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);                    
                    viewer.Content = panel;
                }
                panel.Height = Double.NaN;
                panel.Width = Double.NaN;

                Collection<Image> iconList = null;

                if(LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowBrandsIcon)
                {
                    // When brand icons are on, the extra icons are appended to the collection that
                    // BrandIconList returned, and that combined collection is shown.
                    iconList = LineItemInformation.BrandIconList;
                    if (LineItemInformation.SharedResources.Settings.ShowExtraIcons || LineItemInformation.SharedResources.Settings.ShowRemakeIcon)
                    {
                        foreach (Image icon in LineItemInformation.IconList)
                        {
                            iconList.Add(icon);
                        }
                    }
                }
                else if (LineItemInformation.SharedResources.Settings.ShowExtraIcons || LineItemInformation.SharedResources.Settings.ShowRemakeIcon)
                {
                    iconList = LineItemInformation.IconList;
                }

                if (iconList != null)
                {
                    foreach (Image icon in iconList)
                    {
                        panel.Children.Add(icon);
                        icon.MouseLeftButtonDown += new MouseButtonEventHandler(Icon_MouseLeftButtonDown);
                    }
                }

                // We only do the Grid portion of the method IF we did not pass the forPopUp param
                if (!exists && row > -1)
                {
                    // Actually put the grid layout element into this window
                    Grid.SetRow(border, row);
                    Grid.SetColumn(border, column);
                    Grid.SetColumnSpan(border, columnSpan);
                    Grid.SetRowSpan(border, rowSpan);

                    LineItemGrid.Children.Add(border);
                }
            }

            return border;
        }

        /// <summary>
        /// AddPKMessage
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="columnSpan"></param>
        /// <param name="createOnly"></param>
        private void AddPKMessage(int row, int column, int columnSpan, Boolean createOnly)
        {
            // Shows the line's control message in one text block at the given row and column span;
            // a negative row means no message block. The text and tooltip are refreshed on every
            // call, while the style and the transparent background are applied only to a new
            // block.
            if (row > -1)
            {
                Boolean exists;
                Border border = FindOrCreateBorder(LineItemDisplayColumns.PKMessage, LineItemDisplayPriceTypes.None, ButtonTypes.None, createOnly, out exists, LineItemDisplayGridTypes.Main);
                WPFTextBlock txtBlock = new WPFTextBlock();
                if (exists)
                {
                    txtBlock = (WPFTextBlock)border.Child;
                }
                else
                {
                    txtBlock = new WPFTextBlock();
                    StyleHelper.ApplyTextBlockStyle(LineItemInformation.SharedResources.Styles, (TextBlock)txtBlock, LineItemDisplayColumns.PKMessage, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                    txtBlock.Background = CreateBackgroundBrush(0);
                    border.Child = txtBlock;
                }
                
                txtBlock.Text = LineItemInformation.LineItemControlMessage;
                txtBlock.ToolTip = LineItemInformation.LineItemControlMessage;

                if (!exists)
                {
                    // Actually put the grid layout element into this window
                    Grid.SetRow(border, row);
                    Grid.SetColumn(border, column);
                    Grid.SetColumnSpan(border, columnSpan);

                    LineItemGrid.Children.Add(border);
                }
            }
        }

        /// <summary>
        /// GetGridDisplayRowSpanForColumn
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        private int GetGridDisplayRowSpanForColumn(LineItemDisplayColumns type)
        {            
            // Row spans in Full view: image, description, comment and promotion span 3 rows in the
            // three-row layout and 2 otherwise, and the icons span 2 or 1. Lite view gives 1 for
            // all of these. The custom control cell spans 11 and any other column spans 1. The
            // three-row test is the same one RenderDataFull uses, so the spans match the rows
            // defined there.
            switch (type)
            {
                case LineItemDisplayColumns.Image:
                case LineItemDisplayColumns.Description:
                case LineItemDisplayColumns.CommentRoom:
                case LineItemDisplayColumns.Promotion:
                    if (LineItemInformation.SharedResources.Settings.LineItemControlView == LineItemControlViews.Full)
                    {
                        if (LineItemInformation.SharedResources.Settings.ShowPromotionalCustomerPricing || (LineItemInformation.PriceRowIsVisible(LineItemPriceType.Manufacturer) && LineItemInformation.PriceRowIsVisible(LineItemPriceType.Dealer) && LineItemInformation.PriceRowIsVisible(LineItemPriceType.Customer)))
                        {
                            return 3;
                        }
                        else
                        {
                            return 2;
                        }
                    }
                    return 1;
                case LineItemDisplayColumns.ExtraIcons:
                    if (LineItemInformation.SharedResources.Settings.LineItemControlView == LineItemControlViews.Full)
                    {
                        if (LineItemInformation.SharedResources.Settings.ShowPromotionalCustomerPricing || (LineItemInformation.PriceRowIsVisible(LineItemPriceType.Manufacturer) && LineItemInformation.PriceRowIsVisible(LineItemPriceType.Dealer) && LineItemInformation.PriceRowIsVisible(LineItemPriceType.Customer)))
                        {
                            return 2;
                        }
                        else
                        {
                            return 1;
                        }
                    }
                    else
                    {
                        return 1;
                    }
                case LineItemDisplayColumns.LineItemControl:
                    return 11;
                default:
                    return 1;
            }
        }

        /// <summary>
        /// GetColumnSpanForIcons
        /// </summary>
        /// <returns></returns>
        private int GetColumnSpanForIcons()
        {
            // Span = 4, plus 1 for a visible expander, plus 2 each for visible lead time and PK
            // number columns, minus 1. Example: all three visible gives 4+1+2+2-1 = 8; none
            // visible gives 3.
            int span = 4;
            // We use all of the Row 2 to position the Icon display since its the first free column.
            if (GetGridVisibleForColumn(LineItemDisplayColumns.Expander))
            {
                span += 1;
            }
            // Each added span (to include the Expander) is for a cell that shows only a Title. This pops the Icons to 
            // the same Column as its title.
            if (GetGridVisibleForColumn(LineItemDisplayColumns.LeadTime))
            {
                span += 2;
            }
            if (GetGridVisibleForColumn(LineItemDisplayColumns.PKNumber))
            {
                span += 2;
            }            
            // Always take one off for current implementation
            span -= 1;
            return span;
        }

        /// <summary>
        /// GetGridDisplayIndexForColumn
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        private int GetGridDisplayIndexForColumn(LineItemDisplayColumns type, LineItemDisplayGridTypes gridType)
        {
            // Maps a column type to its index in the main or the price grid. Unknown grid types
            // fall through to the main-grid rules through the shared default label. In the main
            // grid the custom control sits at column 2 when it shows an expander button, which
            // takes column 1, and at column 1 otherwise; that case needs m_oCustomLineItemControl
            // to exist. In the price grid only the four price-related columns use
            // DisplayIndexForPriceGrid.
            switch (gridType)
            {
                default:
                case LineItemDisplayGridTypes.Main:
                    switch (type)
                    {
                        case LineItemDisplayColumns.LineItemControl:
                            if (m_oCustomLineItemControl.ShowExpanderButton)
                            {
                                return 2;
                            }
                            else
                            {
                                return 1;
                            }
                        case LineItemDisplayColumns.CustomControlExpander:
                            return 1;
                        default:
                            return LineItemInformation.SharedResources.HeaderControl.ColumnList.GetColumn(type).DisplayIndex;
                    }
                case LineItemDisplayGridTypes.Price:
                    switch (type)
                    {
                        case LineItemDisplayColumns.PricingButton:
                        case LineItemDisplayColumns.Price:
                        case LineItemDisplayColumns.ListPrice:
                        case LineItemDisplayColumns.ExtendedPrice:
                            return LineItemInformation.SharedResources.HeaderControl.ColumnList.GetColumn(type).DisplayIndexForPriceGrid;
                        default:
                            return LineItemInformation.SharedResources.HeaderControl.ColumnList.GetColumn(type).DisplayIndex;
                    }
            }
        }

        /// <summary>
        /// CreateBackgroundBrush
        /// </summary>
        /// <param name="Opacity"></param>
        /// <returns></returns>
        private Brush CreateBackgroundBrush(double Opacity)
        {
            // Solid brush of the line's back color. The cells pass 0, which gives a fully
            // transparent background so the row brush set by SetBackGroundColor shows through.
            return CreateBackgroundBrush(GetColorFromLegacyColor(LineItemInformation.LineStyle.BackColor), Opacity);
        }
        /// <summary>
        /// CreateBackgroundBrush
        /// </summary>
        /// <param name="color"></param>
        /// <param name="Opacity"></param>
        /// <returns></returns>
        private SolidColorBrush CreateBackgroundBrush(Color color, double Opacity)
        {
            return new SolidColorBrush() { Color = color, Opacity = Opacity };
        }

        /// <summary>
        /// GetGridDisplayIndexForColumn
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        private int GetGridDisplayIndexForColumn(LineItemDisplayColumns type)
        {
            // Apart from the two custom control columns, this resolves through the price-grid
            // mapping. Price, ListPrice, ExtendedPrice and PricingButton therefore get their
            // price-grid positions, and every other column gets its main display index.
            switch (type)
            {
                default:
                    return GetGridDisplayIndexForColumn(type, LineItemDisplayGridTypes.Price);
                case LineItemDisplayColumns.LineItemControl:
                    if (m_oCustomLineItemControl.ShowExpanderButton)
                    {
                        return 2;
                    }
                    else
                    {
                        return 1;
                    }
                case LineItemDisplayColumns.CustomControlExpander:
                    return 1;
            }
        }

        /// <summary>
        /// GetMaximumColumnSpanFrom
        /// </summary>
        /// <param name="startingColumn"></param>
        /// <returns></returns>
        private int GetMaximumColumnSpanFrom(int startingColumn)
        {
            // Number of columns from startingColumn to the end of the main grid. Example: 12
            // definitions starting at column 2 give a span of 10.
            return LineItemGrid.ColumnDefinitions.Count - startingColumn;
        }

        /// <summary>
        /// GetGridVisibleForColumn
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        private Boolean GetGridVisibleForColumn(LineItemDisplayColumns type)
        {
            // Visibility comes from the shared header's column list, so every row follows the same
            // header settings.
            return LineItemInformation.SharedResources.HeaderControl.ColumnList.GetColumn(type).Visible;
        }

        /// <summary>
        /// AddExpanderButtonForCustomControl
        /// </summary>
        /// <param name="name"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="createOnly"></param>
        private void AddExpanderButtonForCustomControl(String name, int row, int column, CellInformationButtons type, Boolean createOnly, LineItemDisplayGridTypes gridType)
        {
            // Places the toggle that shows or hides the custom control. An existing ToggleButton
            // is reused, and its content and checked state are refreshed on each call. The
            // handlers, tag and grid placement are set only for a new button, so they are attached
            // once.
            if (row > -1 && column > -1)
            {
                Boolean exists = false;
                Boolean tagNew = false;
                Border oCellInformationBorder = FindOrCreateBorder(type.ColumnType, LineItemDisplayPriceTypes.None, type.ButtonType, createOnly, out exists, gridType);
                ToggleButton newButton;
                if (exists && (oCellInformationBorder.Child is ToggleButton))
                {
                    newButton = (ToggleButton)oCellInformationBorder.Child;
                }
                else
                {
                    newButton = new ToggleButton();
                    StyleHelper.ApplyToggleButtonStyle(LineItemInformation.SharedResources.Styles, newButton, type.ColumnType, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                    oCellInformationBorder.Child = newButton;
                    tagNew = true;
                }
                newButton.Content = name;

                // IsChecked mirrors the line's custom-control visibility on every pass, so it
                // follows the changes made by the click handler.
                newButton.IsChecked = LineItemInformation.LineItem.CustomLineItemControlVisibility;


                if (tagNew)
                {
                    newButton.Tag = type;
                    newButton.Click += new RoutedEventHandler(CustomLineControlToggleButton_Click);
                    newButton.MouseEnter += new MouseEventHandler(CustomLineControlToggleButton_MouseEnter);
                    newButton.MouseLeave += new MouseEventHandler(CustomLineControlToggleButton_MouseLeave);

                    // Actually put the grid layout element into this window
                    Grid.SetRow(oCellInformationBorder, row);
                    Grid.SetColumn(oCellInformationBorder, column);
                   
                    switch (gridType)
                    {
                        case LineItemDisplayGridTypes.Main:
                            LineItemGrid.Children.Add(oCellInformationBorder);
                            break;
                        case LineItemDisplayGridTypes.Price:
                            m_oPriceRowGrid.Children.Add(oCellInformationBorder);
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// AddExpanderButtonForChildren
        /// </summary>
        /// <param name="name"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="createOnly"></param>
        private void AddExpanderButtonForChildren(String name, int row, int column, CellInformationButtons type, Boolean createOnly, LineItemDisplayGridTypes gridType)
        {
            // Only a master row (no line item) whose master has more than one line gets a toggle,
            // and its checked state and tooltip show whether child lines are visible. Any other
            // row still gets an empty border in the expander cell when none existed, so the column
            // is occupied.
            if (row > -1 && column > -1)
            {
                Boolean exists = false;
                Boolean tagNew = false;
                Border border = FindOrCreateBorder(type.ColumnType, LineItemDisplayPriceTypes.None, type.ButtonType, createOnly, out exists, gridType);
                if ((LineItemInformation.LineItemMaster.LineItemCount() > 1) && (LineItemInformation.LineItem == null))
                {
                    ToggleButton newButton;
                    if (exists && (border.Child is ToggleButton))
                    {
                        newButton = (ToggleButton)border.Child;
                    }
                    else
                    {
                        newButton = new ToggleButton();
                        StyleHelper.ApplyToggleButtonStyle(LineItemInformation.SharedResources.Styles, newButton, type.ColumnType, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);

                        border.Child = newButton;
                        tagNew = true;
                    }
                    newButton.Content = name;
                    newButton.IsChecked = (LineItemInformation.LineItemMaster.ChildLineVisibleCount > 0);
                    if (LineItemInformation.LineItemMaster.ChildLineVisibleCount > 0)
                    {
                        newButton.ToolTip = LineItemControlResources.Strings.HideChildLines;
                    }
                    else
                    {
                        newButton.ToolTip = LineItemControlResources.Strings.ShowChildLines;
                    }

                    if (tagNew)
                    {
                        newButton.Tag = type;
                        newButton.Click += new RoutedEventHandler(ChildLinesToggleButton_Click);

                        // Actually put the grid layout element into this window
                        Grid.SetRow(border, row);
                        Grid.SetColumn(border, column);
                        switch (gridType)
                        {
                            case LineItemDisplayGridTypes.Main:
                                LineItemGrid.Children.Add(border);
                                break;
                            case LineItemDisplayGridTypes.Price:
                                m_oPriceRowGrid.Children.Add(border);
                                break;
                            default:
                                break;
                        }

                        // Called only for a newly created toggle, after it is placed, and not on
                        // later refreshes.
                        LineItemInformation.ChangeChildLineVisibilty();
                    }
                }
                else if (!exists)
                {
                    // Actually put the grid layout element into this window
                    Grid.SetRow(border, row);
                    Grid.SetColumn(border, column);
                    switch (gridType)
                    {
                        case LineItemDisplayGridTypes.Main:
                            LineItemGrid.Children.Add(border);
                            break;
                        case LineItemDisplayGridTypes.Price:
                            m_oPriceRowGrid.Children.Add(border);
                            break;
                        default:
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// AddButton
        /// </summary>
        /// <param name="name"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="createOnly"></param>
        /// <remarks>This will create a new button for EVERY row.  A currency button for Cell column 0,7 both rows; or a 
        /// Manufacturer button row 2.</remarks>
        private void AddButton(String name, String toolTip, int row, int column, CellInformationButtons type, Boolean createOnly, LineItemDisplayGridTypes gridType)
        {
            // Creates or reuses the button in a cell identified by column and button type. Content
            // and tooltip are refreshed on each call, while the tag, click handler and grid
            // placement are set only for a new button. A negative row or column draws nothing.
            if (row > -1 && column > -1)
            {
                Boolean exists = false;
                Boolean tagNew = false;
                Border border = FindOrCreateBorder(type.ColumnType, LineItemDisplayPriceTypes.None, type.ButtonType, createOnly, out exists, gridType);
                Button newButton;
                if (exists && (border.Child is Button))
                {
                    newButton = (Button)border.Child;
                }
                else
                {
                    newButton = new Button();
                    StyleHelper.ApplyButtonStyle(LineItemInformation.SharedResources.Styles, newButton, type.ColumnType, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);  
                    border.Child = newButton;
                    tagNew = true;
                }                               
                newButton.Content = name;
                newButton.ToolTip = toolTip;

                if (tagNew)
                {
                    newButton.Tag = type;
                    newButton.Click += new RoutedEventHandler(newButton_Click);

                    // Actually put the grid layout element into this window
                    Grid.SetRow(border, row);
                    Grid.SetColumn(border, column);
                    switch (gridType)
                    {
                        case LineItemDisplayGridTypes.Main:
                            LineItemGrid.Children.Add(border);
                            break;
                        case LineItemDisplayGridTypes.Price:
                            m_oPriceRowGrid.Children.Add(border);
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// AddIconDisplayImage
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        private void AddIconDisplayImage(int row, int column, int rowSpan, Boolean createNewBorder)
        {
            // With exactly one icon, that icon's own Image is put in the cell and keeps its
            // source. With several, a new Image shows the combined IconDisplayImage and gets a
            // ToolTip whose opening builds the icon popup. The style is applied in both cases, and
            // the cell is placed in the grid only when no border was found.
            if (row > -1 && column > -1)
            {
                bool bIsDefaultTagNew;
                Border cell = FindOrCreateBorder(LineItemDisplayColumns.IconDisplay, LineItemDisplayPriceTypes.None, ButtonTypes.None, createNewBorder, out bIsDefaultTagNew, LineItemDisplayGridTypes.Main);
                Image newImage = (LineItemInformation.IconList.Count == 1) ? LineItemInformation.IconList[0] : null;
                Boolean setHandlers = (newImage == null);
                if (newImage == null)
                {
                    newImage = new Image();
                }

                StyleHelper.ApplyImageStyle(LineItemInformation.SharedResources.Styles, newImage, LineItemDisplayColumns.IconDisplay, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);

                // Setting Child on every call replaces whatever the border held before.
                cell.Child = newImage;

                if (setHandlers)
                {
                    newImage.Source = LineItemInformation.IconDisplayImage;
                    newImage.ToolTip = new ToolTip();
                    newImage.ToolTipOpening += new ToolTipEventHandler(imgIcon_ToolTipOpening);
                }

                if (!bIsDefaultTagNew)
                {
                    // Actually put the grid layout element into this window
                    Grid.SetRow(cell, row);
                    Grid.SetColumn(cell, column);
                    Grid.SetRowSpan(cell, rowSpan);

                    LineItemGrid.Children.Add(cell);
                }
            }
        }

        /// <summary>
        /// CreateImageRecord
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        private void CreateImageRecord(int row, int column, int rowSpan, Boolean createNewBorder)
        {
            // Builds a new Image from DisplayImage on each call. When the data has no image, the
            // border gets no new child but is still placed. The tooltip preview and zoom cursor
            // are turned on only for a non-blank image that has prime containers, or when the
            // configuration saves line item images.
            Boolean exists = false;
            Border oCellInformationBorder = FindOrCreateBorder(LineItemDisplayColumns.Image, LineItemDisplayPriceTypes.None, ButtonTypes.None, createNewBorder, out exists, LineItemDisplayGridTypes.Main);
            BitmapImage oImage = null;

            oImage = LineItemInformation.DisplayImage;
                        
            if (oImage != null)
            {
                // create image for display
                Image newImage = new Image();

                oCellInformationBorder.Child = newImage;
                newImage.Source = oImage;
                StyleHelper.ApplyImageStyle(LineItemInformation.SharedResources.Styles, newImage, LineItemDisplayColumns.Image, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);

                // Make sure that we only allow clicking to see picture if picture means something
                if ((LineItemInformation.HasBlankImage == false))
                {
                    if (LineItemInformation.HasPrimeContainters || LineItemInformation.SharedResources.Settings.AppObject.AppConfig.SaveLineItemImage)
                    {
                        newImage.ToolTip = new ToolTip();
                        ToolTipService.SetShowDuration(newImage, LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowToolTipCaptionInMilliSeconds);
                        newImage.ToolTipOpening += new ToolTipEventHandler(imgDrawing_ToolTipOpening);
                        newImage.MouseEnter += new MouseEventHandler(imgDrawing_MouseEnter);
                        newImage.MouseLeave += new MouseEventHandler(imgDrawing_MouseLeave);
                    }
                }
            }
            if (!exists)
            {
                // Actually put the grid layout element into this window
                Grid.SetRow(oCellInformationBorder, row);
                Grid.SetColumn(oCellInformationBorder, column);
                Grid.SetRowSpan(oCellInformationBorder, rowSpan);

                LineItemGrid.Children.Add(oCellInformationBorder);
            }
        }
        /// <summary>
        /// AddEditBlock
        /// </summary>
        /// <param name="text"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="createNewBorder"></param>
        private void AddEditBlock(String text, int row, int column, int rowSpan, LineItemDisplayColumns type, Boolean createNewBorder, LineItemDisplayGridTypes gridType)
        {
            // simply call the AddEditBlock passing price type of NONE
            AddEditBlock(text, row, column, rowSpan, type, LineItemDisplayPriceTypes.None, createNewBorder, gridType);
        }

        /// <summary>
        /// AddEditBlock
        /// </summary>
        /// <param name="text"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="createNewBorder"></param>
        private void AddEditBlock(String text, int row, int column, int rowSpan, LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, Boolean createNewBorder, LineItemDisplayGridTypes gridType)
        {
            // Creates or reuses the WPFTextBox in a cell identified by column and price type,
            // fills in its text and tag, and places it when the border is new. A negative row or
            // column draws nothing. Event handlers are attached only to a new text box, so reuse
            // does not attach them twice.
            if (row > -1 && column > -1)
            {
                Boolean exists = false;
                Boolean tagNew = false;
                Border oCellInformationBorder = FindOrCreateBorder(type, priceType, ButtonTypes.None, createNewBorder, out exists, gridType);
                WPFTextBox txtEdit;

                if (exists && (oCellInformationBorder.Child is WPFTextBox))
                {
                    txtEdit = (WPFTextBox)oCellInformationBorder.Child;
                }
                else
                {
                    txtEdit = new WPFTextBox();
                    StyleHelper.ApplyEditBlockStyle(LineItemInformation.SharedResources.Styles, txtEdit, type, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);                    

                    /* The following hack to get around the INTENSITY button row override being to strong for the default
                     * Edit blocks.
                     */
                    if (LineItemInformation.SharedResources.Styles != null)
                    {
                        // The SelectedItemColor entry must exist in the style dictionary. It is
                        // applied only to newly made boxes.
                        txtEdit.Background = (Brush)LineItemInformation.SharedResources.Styles["SelectedItemColor"];
                    }

                    oCellInformationBorder.Child = txtEdit;
                    tagNew = true;
                }

                // Height limit: in Full view, a box flagged BindMaxHeightToImageHeight has its
                // MaxHeight bound one way to the image column's width through
                // GridLengthToDoubleConvertor, so it grows with that column. Otherwise the preset
                // height for 1 to 4 rows is used when it is positive, and any other row span
                // throws.
                if (txtEdit.BindMaxHeightToImageHeight && LineItemInformation.SharedResources.Settings.LineItemControlView == LineItemControlViews.Full)
                {
                    // This causes the image and the textbox to always share the same height.
                    // Create the binding definition
                    Binding bnd = new Binding();
                    bnd.Source = LineItemInformation.SharedResources.HeaderControl.ColumnList.GetColumn(LineItemDisplayColumns.Image).Column;
                    bnd.Path = new PropertyPath("Width");
                    bnd.Mode = BindingMode.OneWay;
                    bnd.Converter = new GridLengthToDoubleConvertor();
                    bnd.ConverterParameter = new PropertyPath("Width");

                    // Bind the binding definition to Height property
                    txtEdit.SetBinding(WPFTextBox.MaxHeightProperty, bnd);
                }
                else
                {
                    switch (rowSpan)
                    {
                        case 1:
                            if (txtEdit.OneRowHeight > 0)
                            {
                                txtEdit.MaxHeight = txtEdit.OneRowHeight;
                            }
                            break;
                        case 2:
                            if (txtEdit.TwoRowHeight > 0)
                            {
                                txtEdit.MaxHeight = txtEdit.TwoRowHeight;
                            }
                            break;
                        case 3:
                            if (txtEdit.ThreeRowHeight > 0)
                            {
                                txtEdit.MaxHeight = txtEdit.ThreeRowHeight;
                            }
                            break;
                        case 4:
                            if (txtEdit.FourRowHeight > 0)
                            {
                                txtEdit.MaxHeight = txtEdit.FourRowHeight;
                            }
                            break;
                        default:
                            throw new Exception("ERROR - unhandled rowspan (" + rowSpan.ToString() + ")!");
                    }
                }
                txtEdit.Text = text;
                // The border's CellInformation tag is copied to the box. txt_KeyDown,
                // CancelTxtEditing and ProcessEditAction cast it to find the column and price
                // type.
                txtEdit.Tag = oCellInformationBorder.Tag;
                if (tagNew)
                {
                    txtEdit.GotFocus += new RoutedEventHandler(txt_GotFocus);
                    txtEdit.LostFocus += new RoutedEventHandler(txt_LostFocus);
                    txtEdit.KeyDown += new KeyEventHandler(txt_KeyDown);
                    txtEdit.MouseEnter += new MouseEventHandler(txt_MouseEnter);
                    txtEdit.MouseLeave += new MouseEventHandler(txt_MouseLeave);
                    txtEdit.PreviewDragOver += new DragEventHandler(txt_PreviewDragOver);                    
                }
                if (type == LineItemDisplayColumns.CommentRoom)
                {
                    // Comment cells are limited to the configured maximum comment length.
                    txtEdit.MaxLength = LineItemInformation.SharedResources.Settings.MaxCommentLength;
                }
 
                // for keeping data and error handling we store text and tooltip
                if (text != null && text.Length > 0)
                {
                    // An empty text leaves any earlier tooltip in place.
                    txtEdit.ToolTip = text;
                }

                if (!exists)
                {
                    // Actually put the grid layout element into this window
                    Grid.SetRow(oCellInformationBorder, row);
                    Grid.SetColumn(oCellInformationBorder, column);
                    Grid.SetRowSpan(oCellInformationBorder, rowSpan);

                    switch (gridType)
                    {
                        case LineItemDisplayGridTypes.Main:
                            LineItemGrid.Children.Add(oCellInformationBorder);
                            break;
                        case LineItemDisplayGridTypes.Price:
                            m_oPriceRowGrid.Children.Add(oCellInformationBorder);
                            break;
                        default:
                            break;
                    }
                }

                // The tooltip show duration from the configuration is applied on every pass.
                ToolTipService.SetShowDuration(txtEdit, LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowToolTipCaptionInMilliSeconds);
            }
        }

        /// <summary>
        /// AddCheckBox
        /// </summary>
        /// <param name="name"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="createNewBorder"></param>
        private void AddCheckBox(Boolean check, int row, int column, int rowSpan, LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, Boolean createNewBorder, LineItemDisplayGridTypes gridType, Boolean readOnly)
        {
            // Creates or reuses the check box for a cell and sets its state. On a new box,
            // IsChecked is set before the Checked and Unchecked handlers are attached, so the
            // first render does not report an edit. On a reused box, a changed value raises those
            // events and reaches LineItemEdited. readOnly only disables the box.
            if (row > -1 && column > -1)
            {
                Boolean exists = false;
                Boolean tagNew = false;
                Border oCellInformationBorder = FindOrCreateBorder(type, priceType, ButtonTypes.None, createNewBorder, out exists, gridType);
                CheckBox checkBox = new CheckBox();
                if (exists && (oCellInformationBorder.Child is CheckBox))
                {
                    checkBox = (CheckBox)oCellInformationBorder.Child;
                }
                else
                {
                    checkBox = new CheckBox();
                    StyleHelper.ApplyCheckboxStyle(LineItemInformation.SharedResources.Styles, checkBox, type, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                    oCellInformationBorder.Child = checkBox;
                    tagNew = true;
                }

                checkBox.IsChecked = check;
                checkBox.Tag = oCellInformationBorder.Tag;
                checkBox.IsEnabled = !readOnly;

                if (tagNew)
                {
                    checkBox.GotFocus += new RoutedEventHandler(cb_GotFocus);
                    checkBox.Checked += new RoutedEventHandler(cb_Checked);
                    checkBox.Unchecked += new RoutedEventHandler(cb_Unchecked);
                }

                if (!exists)
                {
                    // Actually put the grid layout element into this window
                    Grid.SetRow(oCellInformationBorder, row);
                    Grid.SetColumn(oCellInformationBorder, column);
                    Grid.SetRowSpan(oCellInformationBorder, rowSpan);
                    
                    switch (gridType)
                    {
                        case LineItemDisplayGridTypes.Main:
                            LineItemGrid.Children.Add(oCellInformationBorder);
                            break;
                        case LineItemDisplayGridTypes.Price:
                            m_oPriceRowGrid.Children.Add(oCellInformationBorder);
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// FindOrCreateBorder
        /// </summary>
        /// <param name="type"></param>
        /// <param name="priceType"></param>
        /// <param name="buttonType"></param>
        /// <param name="createOnly"></param>
        /// <param name="foundExisting"></param>
        /// <returns></returns>
        private Border FindOrCreateBorder(LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, ButtonTypes buttonType, Boolean createOnly, out Boolean foundExisting, LineItemDisplayGridTypes gridType)
        {
            return FindOrCreateBorder(type, priceType, buttonType, createOnly, out foundExisting, gridType, 0);
        }

        /// <summary>
        /// FindOrCreateBorder
        /// </summary>
        /// <param name="type"></param>
        /// <param name="priceType"></param>
        /// <param name="buttonType"></param>
        /// <param name="createOnly"></param>
        /// <param name="foundExisting"></param>
        /// <returns></returns>
        private Border FindOrCreateBorder(LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, ButtonTypes buttonType, Boolean createOnly, out Boolean foundExisting, LineItemDisplayGridTypes gridType, int gridRowNumber)
        {
            // Searches the chosen grid's children for a Border with a matching tag, unless
            // createOnly asks for a new one. A match needs the same column type; price tags must
            // also have the same price type (and the same grid row number when one above 0 is
            // given), and button tags the same button type. The first match wins. Every non-null
            // Border tag must be a CellInformation. A new border is styled, given a transparent
            // background and tagged, but not added to any grid; the callers place it.
            Border newBorder = null;
            Boolean tagNew = false;
            foundExisting = false;
            Grid grid = null;
            // Main searches LineItemGrid and Price the nested price grid, which must exist when it
            // is searched.
            switch (gridType)
            {
                case LineItemDisplayGridTypes.Main:
                    grid = LineItemGrid;
                    break;
                case LineItemDisplayGridTypes.Price:
                    grid = m_oPriceRowGrid;
                    break;
                default:
                    break;
            }

            if (!createOnly)
            {

                // Only direct children of the chosen grid are searched, so cells inside the price
                // grid are found only when the Price grid type is passed.
                foreach (UIElement u in grid.Children)
                {
                    if (u is Border)
                    {
                        Border container = (Border)u;
                        if ((container.Tag != null) && ((((CellInformation)container.Tag).ColumnType) == type))
                        {
                            if (container.Tag is CellInformationPrices)
                            {
                                if (((CellInformationPrices)container.Tag).PriceType == priceType)
                                {
                                    if (gridRowNumber > 0)
                                    {
                                        if (((CellInformationPrices)container.Tag).GridRowNumber == gridRowNumber)
                                        {
                                            newBorder = container;
                                            break;
                                        }
                                    }
                                    else
                                    {
                                        newBorder = container;
                                        break;
                                    }
                                }
                            }
                            else if (container.Tag is CellInformationButtons)
                            {
                                if (((CellInformationButtons)container.Tag).ButtonType == buttonType)
                                {
                                    newBorder = container;
                                    break;
                                }
                            }
                            else
                            {
                                newBorder = container;
                                break;
                            }
                        }
                    }
                }
            }

            if (newBorder == null)
            {
                newBorder = new Border();
                StyleHelper.ApplyBorderStyle(LineItemInformation.SharedResources.Styles, newBorder, type, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                newBorder.Background = CreateBackgroundBrush(0);
                tagNew = true;
            }
            else
            {
                foundExisting = true;
            }

            // Tags on a child row carry the master and line item IDs; a master row has no line
            // item and uses Guid.Empty instead. Button cells take their tag from
            // GetButtonInformation, price cells get a CellInformationPrices with the grid row
            // number, and all others a plain CellInformation. LineItemMaster must be set in every
            // case.
            if (tagNew && LineItemInformation.LineItem != null)
            {
                if (buttonType != ButtonTypes.None)
                {
                    newBorder.Tag = LineItemInformation.GetButtonInformation(type, buttonType);                  
                }
                else if(priceType != LineItemDisplayPriceTypes.None)
                {
                    newBorder.Tag = new CellInformationPrices(type, priceType, LineItemInformation.LineItemMaster.LineItemMasterID, LineItemInformation.LineItem.LineItemID, gridRowNumber);
                }
                else
                {
                    newBorder.Tag = new CellInformation(type, LineItemInformation.LineItemMaster.LineItemMasterID, LineItemInformation.LineItem.LineItemID);
                }                
            }
            else if (tagNew)
            {
                if (buttonType != ButtonTypes.None)
                {
                    newBorder.Tag = LineItemInformation.GetButtonInformation(type, buttonType);
                }
                else if(priceType != LineItemDisplayPriceTypes.None)
                {
                    newBorder.Tag = new CellInformationPrices(type, priceType, LineItemInformation.LineItemMaster.LineItemMasterID, Guid.Empty, gridRowNumber);
                }
                else
                {
                    newBorder.Tag = new CellInformation(type, LineItemInformation.LineItemMaster.LineItemMasterID, Guid.Empty);
                }
            }
            return newBorder;
        }

        /// <summary>
        /// GetColorFromLegacyColor
        /// </summary>
        /// <param name="color"></param>
        /// <returns></returns>
        private Color GetColorFromLegacyColor(System.Drawing.Color color)
        {
            // Copies the alpha, red, green and blue channels one by one from the System.Drawing
            // color into the WPF color.
            return Color.FromArgb(color.A, color.R, color.G, color.B);
        }

        /// <summary>
        /// CancelTxtEditing
        /// </summary>
        /// <param name="sender"></param>
        private void CancelTxtEditing(object sender)
        {
            // reset to original table info
            TextBox txtEdit = (TextBox)sender;
            // Restores the text and tooltip from the data for the comment, the dealer or customer
            // price, the line number and the quantity. Other columns and price types keep what was
            // typed.
            CellInformation cell = (CellInformation)((TextBox)sender).Tag;
            switch (cell.ColumnType)
            {
                case LineItemDisplayColumns.CommentRoom:
                    txtEdit.Text = LineItemInformation.Comment;
                    txtEdit.ToolTip = txtEdit.Text;
                    break;
                case LineItemDisplayColumns.Price:
                    switch (((CellInformationPrices)cell).PriceType)
                    {
                        case LineItemDisplayPriceTypes.Dealer:
                            txtEdit.Text = LineItemInformation.DealerPrice;
                            txtEdit.ToolTip = txtEdit.Text;
                            break;
                        case LineItemDisplayPriceTypes.Customer:
                            txtEdit.Text = LineItemInformation.CustomerPrice;
                            txtEdit.ToolTip = txtEdit.Text;
                            break;
                        default:
                            break;
                    }
                    break;
                case LineItemDisplayColumns.LineNumber:
                    txtEdit.Text = LineItemInformation.LineNumber;
                    txtEdit.ToolTip = txtEdit.Text;
                    break;
                case LineItemDisplayColumns.Quantity:
                    txtEdit.Text = LineItemInformation.Quantity.ToString();
                    txtEdit.ToolTip = txtEdit.Text;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// AddTextBlock
        /// </summary>
        /// <param name="text"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="createNewBorder"></param>
        private void AddTextBlock(String text, int row, int column, int rowSpan, LineItemDisplayColumns type, Boolean createNewBorder, LineItemDisplayGridTypes gridType, Boolean removeLineFeeds)
        {
            // simply call the AddTextBlock passing price type of NONE
            AddTextBlock(text, row, column, rowSpan, type, LineItemDisplayPriceTypes.None, createNewBorder, gridType, removeLineFeeds);
        }

        /// <summary>
        /// AddTextBlock
        /// </summary>
        /// <param name="text"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="createNewBorder"></param>
        private void AddTextBlock(String text, int row, int column, int rowSpan, LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, Boolean createNewBorder, LineItemDisplayGridTypes gridType, Boolean removeLineFeeds)
        {
            // simply call the AddTextBlock passing a column span of 1
            AddTextBlock(text, row, column, rowSpan, 1, type, priceType, createNewBorder, gridType, removeLineFeeds);
        }

        /// <summary>
        /// AddTextBlock which calls the private AddTextBlock passing
        /// LeftAligned (current default).
        /// </summary>
        /// <param name="text"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="rowSpan"></param>
        /// <param name="columnSpan"></param>
        /// <param name="type"></param>
        /// <param name="priceType"></param>
        /// <param name="createNewBorder"></param>
        /// <param name="gridType"></param>
        /// <param name="removeLineFeeds"></param>
        /// <returns></returns>
        private Border AddTextBlock(String text, int row, int column, int rowSpan, int columnSpan, LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, Boolean createNewBorder, LineItemDisplayGridTypes gridType, Boolean removeLineFeeds)
        {
            // Default Alignment is Left.  We may allow more types later.
            return AddTextBlock(text, row, column, rowSpan, columnSpan, type, priceType, createNewBorder, gridType, WPFTextAlignment.Left, removeLineFeeds);
        }

        /// <summary>
        /// AddTextBlock (Private)
        /// </summary>
        /// <remarks>The tool tip for a selected LINE item is curious.  It may not be properly showing text
        /// and the text may actually have to be a hard string instead of Binding such as in LeadTime 
        /// column 0,2.  Seems odd, but when you think it is a DataGridview you might place everything
        /// on the screen intelligently and then not make it "work" that way.  The added benefit of 
        /// using the Binding worked for most of the columns.</remarks>
        /// <param name="text"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="priceType"></param>
        /// <param name="createNewBorder"></param>
        /// <param name="gridType"></param>
        /// <param name="alignment"></param>
        /// <param name="removeLineFeeds"></param>
        /// <returns></returns>
        private Border AddTextBlock(String text, int row, int column, int rowSpan, int columnSpan, LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, Boolean createNewBorder, LineItemDisplayGridTypes gridType, WPFTextAlignment alignment, Boolean removeLineFeeds)
        {
        
            int imessages;
            // A lead time that parses as an integer gets a readable tooltip, while the cell text
            // stays the raw number. For example, 5 gives "5 days", and 1, 0 or a negative value
            // gives the singular form. Non-numeric lead times and all other columns use the text
            // itself as the tooltip.
            if (type == LineItemDisplayColumns.LeadTime && int.TryParse(text, out imessages))
            {
                //incoming Leadtime value

                string s;
                if (imessages > 1)
                {
                    s = String.Format("{0} days", imessages);
                }
                else
                {
                    s = String.Format("{0} day", imessages);
                }

                return AddTextBlock(text, row, column, rowSpan, columnSpan, type, priceType, createNewBorder, gridType, alignment, removeLineFeeds, s);

            }

            //everything else
            return AddTextBlock(text, row, column, rowSpan, columnSpan, type, priceType, createNewBorder, gridType, alignment, removeLineFeeds, text);
        }

        /// <summary>
        /// AddTextBlock (Private)
        /// </summary>
        /// <remarks>The tool tip for a selected LINE item is curious.  It may not be properly showing text
        /// and the text may actually have to be a hard string instead of Binding such as in LeadTime 
        /// column 0,2.  Seems odd, but when you think it is a DataGridview you might place everything
        /// on the screen intelligently and then not make it "work" that way.  The added benefit of 
        /// using the Binding worked for most of the columns.</remarks>
        /// <param name="text"></param>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <param name="type"></param>
        /// <param name="priceType"></param>
        /// <param name="createNewBorder"></param>
        /// <param name="gridType"></param>
        /// <param name="alignment"></param>
        /// <param name="removeLineFeeds"></param>
        /// <param name="toolTip"></param>
        /// <returns></returns>
        private Border AddTextBlock(String text, int row, int column, int rowSpan, int columnSpan, LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, Boolean createNewBorder, LineItemDisplayGridTypes gridType, WPFTextAlignment alignment, Boolean removeLineFeeds, String toolTip)
        {
            return AddTextBlock(text, row, column, rowSpan, columnSpan, type, priceType, createNewBorder, gridType, alignment, removeLineFeeds, toolTip, 0, AdditionalDisplayRows.None);
        }

        private Border AddTextBlock(String text, int row, int column, int rowSpan, int columnSpan, LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, Boolean createNewBorder, LineItemDisplayGridTypes gridType, WPFTextAlignment alignment, Boolean removeLineFeeds, int gridRowNumber, AdditionalDisplayRows nonColumnStyleType)
        {
            return AddTextBlock(text, row, column, rowSpan, columnSpan, type, priceType, createNewBorder, gridType, alignment, removeLineFeeds, text, gridRowNumber, nonColumnStyleType);
        }       

        private Border AddTextBlock(String text, int row, int column, int rowSpan, int columnSpan, LineItemDisplayColumns type, LineItemDisplayPriceTypes priceType, Boolean createNewBorder, LineItemDisplayGridTypes gridType, WPFTextAlignment alignment, Boolean removeLineFeeds, String toolTip, int gridRowNumber, AdditionalDisplayRows nonColumnStyleType)
        {
            // A negative row or column returns null without drawing. Otherwise every layout value
            // goes to OverrideLineItemControlHoverText, and every field of the response replaces
            // its argument, so the hook can change the text, position, span, style key and tooltip
            // of any text cell.
            if (row > -1 && column > -1)
            {
                LineItemControlHoverTextParams data = new LineItemControlHoverTextParams(LineItemInformation.SharedResources.Settings.AppObject, LineItemInformation.SharedResources.Settings.Quote);
                data.Text = text;
                data.Row = row;
                data.Column = column;
                data.RowSpan = rowSpan;
                data.ColumnSpan = columnSpan;
                data.Type = type;
                data.PriceType = priceType;
                data.CreateNewBorder = createNewBorder;
                data.GridType = gridType;
                data.TAlignment = alignment;
                data.RemoveLineFeeds = removeLineFeeds;
                data.ToolTip = toolTip;
                data.GridRowNumber = gridRowNumber;
                data.NonColumnStyleType = nonColumnStyleType;
                LineItemControlHoverTextResponse response = LineItemInformation.SharedResources.Settings.ProgrammingPoints.OverrideLineItemControlHoverText(data);

                text = response.Text;
                row = response.Row;
                column = response.Column;
                rowSpan = response.RowSpan;
                columnSpan = response.ColumnSpan;
                type = response.Type;
                priceType = response.PriceType;
                createNewBorder = response.CreateNewBorder;
                gridType = response.GridType;
                alignment = response.TAlignment;
                removeLineFeeds = response.RemoveLineFeeds;
                toolTip = response.ToolTip;
                gridRowNumber = response.GridRowNumber;
                nonColumnStyleType = response.NonColumnStyleType;

                Boolean exists = false;
                Boolean setup = false;
                // The lookup uses the type, price type and grid row number from the hook response,
                // which may differ from the arguments.
                Border border = FindOrCreateBorder(type, priceType, ButtonTypes.None, createNewBorder, out exists, gridType, gridRowNumber);
                
                WPFTextBlock txtBlock;
                if (exists)
                {
                    // If the border found holds something other than a WPFTextBlock, a new block
                    // replaces it.
                    if (border.Child is WPFTextBlock)
                    {
                        txtBlock = (WPFTextBlock)border.Child;
                    }
                    else
                    {
                        txtBlock = new WPFTextBlock();
                        setup = true;                            
                    }                    
                }
                else
                {
                    txtBlock = new WPFTextBlock();                    
                    // The style key is the extra display-row kind when one is given, otherwise the
                    // column type, so promotional rows can be styled apart from the column's
                    // normal cells.
                    object color = type;
                    if (nonColumnStyleType != AdditionalDisplayRows.None)
                    {
                        color = nonColumnStyleType;
                    }
                    StyleHelper.ApplyTextBlockStyle(LineItemInformation.SharedResources.Styles, txtBlock, color, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);

                    // The promotion details keep their own styled background.
                    if (type != LineItemDisplayColumns.Promotion)
                    {
                        txtBlock.Background = CreateBackgroundBrush(0);
                    }

                    setup = true;

                    /* We need to hard code a text alignment change if an item is being adjusted as the table
                     * layout will automatically center it.
                     */
                    if (alignment != WPFTextAlignment.Left)
                    {
                        // Alignment is applied only to a new block. The enum cast relies on
                        // WPFTextAlignment values matching TextAlignment, and stretching the block
                        // lets the alignment work across the whole cell.
                        txtBlock.TextAlignment = (TextAlignment)alignment;
                        txtBlock.HorizontalAlignment = System.Windows.HorizontalAlignment.Stretch;
                    }
                }

                // Wire stuff up that we only want to do once.
                if (setup)
                {
                    border.Child = txtBlock;
                }
                txtBlock.Tag = border.Tag;

                if (txtBlock.BindMaxHeightToImageHeight && LineItemInformation.SharedResources.Settings.LineItemControlView == LineItemControlViews.Full)
                {
                    // This causes the image and the textbox to always share the same height.
                    // Create the binding definition
                    Binding bnd = new Binding();
                    bnd.Source = LineItemInformation.SharedResources.HeaderControl.ColumnList.GetColumn(LineItemDisplayColumns.Image).Column;
                    bnd.Path = new PropertyPath("Width");
                    bnd.Mode = BindingMode.OneWay;
                    bnd.Converter = new GridLengthToDoubleConvertor();
                    bnd.ConverterParameter = new PropertyPath("Width");

                    // Bind the binding defintion to Height property
                    txtBlock.SetBinding(WPFTextBlock.MaxHeightProperty, bnd);
                }
                else
                {
                    // Row spans 1 to 4 map to cases 0 to 3; for example, a span of 3 picks
                    // ThreeRowHeight. A height of 0 or less leaves MaxHeight unchanged, and any
                    // other span throws.
                    switch (rowSpan - 1)
                    {
                        case 0:
                            if (txtBlock.OneRowHeight > 0)
                            {
                                txtBlock.MaxHeight = txtBlock.OneRowHeight;
                            }
                            break;
                        case 1:
                            if (txtBlock.TwoRowHeight > 0)
                            {
                                txtBlock.MaxHeight = txtBlock.TwoRowHeight;
                            }
                            break;
                        case 2:
                            if (txtBlock.ThreeRowHeight > 0)
                            {
                                txtBlock.MaxHeight = txtBlock.ThreeRowHeight;
                            }
                            break;
                        case 3:
                            if (txtBlock.FourRowHeight > 0)
                            {
                                txtBlock.MaxHeight = txtBlock.FourRowHeight;
                            }
                            break;
                        default:
                            throw new Exception("ERROR - unhandled rowspan (" + rowSpan.ToString() + ")!");
                    }
                }
                if (removeLineFeeds)
                {
                    // Only Environment.NewLine sequences are replaced with spaces, so on Windows a
                    // line feed without a carriage return stays in the text.
                    txtBlock.Text = text.Replace(Environment.NewLine, " ");
                }
                else
                {
                    txtBlock.Text = text;
                }
                // Unless the hook disables it, the tooltip text is the explicit tooltip, or else
                // the cell text. It is then wrapped in a ToolTip holding a wrapping TextBlock so
                // long texts break into lines. ToString reads the string before the ToolTip object
                // replaces it.
                if (!response.DisableToolTip)
                {
                    if (!string.IsNullOrEmpty(toolTip))
                    {
                        txtBlock.ToolTip = toolTip;
                    }
                    else
                    {
                        txtBlock.ToolTip = text;
                    }

                    var tb = new TextBlock();

                    tb.TextWrapping = System.Windows.TextWrapping.Wrap;
                    tb.Text = txtBlock.ToolTip.ToString();
                    var tt = new ToolTip();
                    tt.Content = tb;
                    txtBlock.ToolTip = tt;
                }

                if (!exists)
                {
                    // Actually put the grid layout element into this window
                    Grid.SetRow(border, row);
                    Grid.SetColumn(border, column);
                    Grid.SetRowSpan(border, rowSpan);
                    Grid.SetColumnSpan(border, columnSpan);

                    switch (gridType)
                    {
                        case LineItemDisplayGridTypes.Main:
                            LineItemGrid.Children.Add(border);
                            break;
                        case LineItemDisplayGridTypes.Price:
                            m_oPriceRowGrid.Children.Add(border);
                            break;
                        default:
                            break;
                    }
                }

                // The tooltip show duration from the configuration is applied on every call, to
                // new and reused blocks alike.
                ToolTipService.SetShowDuration(txtBlock, LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowToolTipCaptionInMilliSeconds); 
                return border;
            } 
            return null;           
        }
        #endregion
        #region Event Handlers
        #region Mouse Events
        /// <summary>
        /// Icon_MouseLeftButtonDown - This is used to handle the click event for an Icon.  Currently only the 
        /// URL Icon has an associated event click, which is a called back to the client to deterimine if
        /// that client should perform an operation when this icon is clicked.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Icon_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // The Image's tag must be the icon's IconInformation. ProcessingIcon is true only
            // while the data object handles the click.
            Image img = (Image)sender;
            ProcessingIcon = true;
            LineItemInformation.ActivateIconClick((IconInformation)img.Tag);
            ProcessingIcon = false;
        }

        /// <summary>
        /// newButton_Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void newButton_Click(object sender, RoutedEventArgs e)
        {
            // The tag is the CellInformationButtons set in AddButton, which tells the data object
            // which price form button was pressed.
            System.Windows.Controls.Button b = (System.Windows.Controls.Button)sender;
            LineItemInformation.ActivateButtonClick((CellInformationButtons)b.Tag);
        }

        /// <summary>
        /// CustomLineControlToggleButton_Click - This method handles the Custom Line Item Control button click event.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CustomLineControlToggleButton_Click(object sender, RoutedEventArgs e)
        {
            // Flips the line's custom-control visibility and redraws in place, so RenderDataFull
            // passes the new visibility to the existing custom control.
            if (LineItemInformation.LineItem.CustomLineItemControlVisibility == true)
            {
                LineItemInformation.LineItem.CustomLineItemControlVisibility = false;
            }
            else
            {
                LineItemInformation.LineItem.CustomLineItemControlVisibility = true;
            }
            RenderData(false);
        }

        /// <summary>
        /// CustomLineControlToggleButton_MouseLeave
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CustomLineControlToggleButton_MouseLeave(object sender, MouseEventArgs e)
        {
            // Drag and drop of the row is switched back on when the pointer leaves the toggle;
            // MouseEnter switches it off.
            LineItemInformation.EnableDragAndDrop();
        }

        /// <summary>
        /// CustomLineControlToggleButton_MouseEnter
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CustomLineControlToggleButton_MouseEnter(object sender, MouseEventArgs e)
        {
            LineItemInformation.DisableDragAndDrop();
        }

        /// <summary>
        /// ChildLinesToggleButton_Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ChildLinesToggleButton_Click(object sender, RoutedEventArgs e)
        {
            // If any child line is visible, all of them are hidden; if none is, they are shown.
            // The data object is then told that the visibility changed.
            ToggleButton b = (ToggleButton)sender;            
            if (LineItemInformation.LineItemMaster != null)
            {
                if (LineItemInformation.LineItemMaster.ChildLineVisibleCount > 0)
                {
                    LineItemInformation.LineItemMaster.SetChildLineItemVisible(false);
                    
                }
                else
                {
                    LineItemInformation.LineItemMaster.SetChildLineItemVisible(true);
                }
            }
            LineItemInformation.ChangeChildLineVisibilty();
        }

        /// <summary>
        /// imgDrawing_MouseLeave
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void imgDrawing_MouseLeave(object sender, MouseEventArgs e)
        {
            // Restores the arrow cursor after the zoom cursor set over the image.
            Cursor = System.Windows.Input.Cursors.Arrow;
        }

        /// <summary>
        /// imgDrawing_MouseEnter
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void imgDrawing_MouseEnter(object sender, MouseEventArgs e)
        {
            try
            {
                // First tries the cursor file written by OnApplyTemplate. If that fails, it builds
                // the cursor from the embedded bytes for the current DPI, and if that fails too,
                // the cursor stays as it was.
                Cursor = new System.Windows.Input.Cursor(Path.Combine(LineItemInformation.SharedResources.Settings.AppObject.AppPath, ZoomCursorFilename));
            }
            catch
            {
                try
                {
                    //Perform using the internal resource, as the file MIGHT not have been written 
                    //at time of display due to UAC rights or something else??
                    using(MemoryStream ms = new MemoryStream(ZoomCursorResource))
                    {
                        Cursor = new System.Windows.Input.Cursor(ms);
                    }
                }
                catch
                {
                    //Failure fallback is to do nothing
                }
            }
        }

        /// <summary>
        /// imgDrawing_MouseLeftButtonDown
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void imgDrawing_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Only the first click of a sequence opens the image viewer, as a modal dialog showing
            // the line's prime containers.
            if (e.ClickCount == 1)
            {
                ViewImage viewImageForm = new ViewImage(LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ApplicationIconActual, LineItemInformation.PrimeContainters);
                viewImageForm.ShowDialog();
            }
        }
        /// <summary>
        /// imgDrawing_ToolTipOpening
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void imgDrawing_ToolTipOpening(object sender, ToolTipEventArgs e)
        {
            // Replaces the image's tooltip with a viewer of the tooltip image, in software
            // rendering mode. For a blank image the event is marked handled, which stops the
            // tooltip from opening.
            ViewImageAsToolTip viewImageAsToolTip = new ViewImageAsToolTip();
            viewImageAsToolTip.ForceSoftwareMode = true;
            BitmapImage image = LineItemInformation.DisplayImageForToolTip;
            if(LineItemInformation.HasBlankImage)
            {
                e.Handled = true;
                return; //no value is found in the resourceasset variable so don't do anything
            }
                          
            // Initialize takes the tooltip image, and the viewer becomes the image's new tooltip.
            viewImageAsToolTip.Initialize(image);
            ((Image)sender).ToolTip = viewImageAsToolTip;
        }

        /// <summary>
        /// m_oIconPopup_MouseLeave
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void m_oIconPopup_MouseLeave(object sender, MouseEventArgs e)
        {
            // Closes the popup when the pointer leaves it while not over the row, detaches this
            // handler and forgets the popup. If the pointer went back to the row, the popup stays
            // open until IsUserMouseOver turns false.
            lock (m_oIconPopupLocker)
            {
                if (IconPopup != null && m_bIsUserMouseOver == false)
                {
                    IconPopup.IsOpen = false;
                    IconPopup.MouseLeave -= new MouseEventHandler(m_oIconPopup_MouseLeave);
                    IconPopup = null;
                }
            }
        }

        /// <summary>
        /// imgIcon_ToolTipOpening
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void imgIcon_ToolTipOpening(object sender, ToolTipEventArgs e)
        {
            // Builds a new icon popup each time the combined-icon image's tooltip is about to
            // open. With publish versions on, the list form of AddIcons fills one border with
            // brand and extra icons; otherwise the single-cell form does. The popup is anchored to
            // the image, and marking the event handled stops the empty ToolTip from showing.
            lock (m_oIconPopupLocker)
            {
                IconPopup = new Popup();
                StyleHelper.ApplyPopUpStyle(LineItemInformation.SharedResources.Styles, IconPopup, LineItemDisplayColumns.ExtraIcons, LineItemInformation.SharedResources.Settings.LineItemControlView, StyleHelper.StyleLocations.Row);
                
                if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.ShowPublishVersion == true)
                {
                    List<LineItemDisplayIconInfo> lineItemIDIList = new List<LineItemDisplayIconInfo>();
                    lineItemIDIList.Add(new LineItemDisplayIconInfo(-1, -1, LineItemDisplayColumns.BrandIcon));
                    lineItemIDIList.Add(new LineItemDisplayIconInfo(-1, -1, LineItemDisplayColumns.ExtraIcons));
                    IconPopup.Child = AddIcons(lineItemIDIList, true);
                }
                else
                {
                    IconPopup.Child = AddIcons(-1, -1, -1, -1, true, true);
                }
                IconPopup.PlacementTarget = (Image)sender;
                IconPopup.MouseLeave += new MouseEventHandler(m_oIconPopup_MouseLeave);
                IconPopup.IsOpen = true;
                e.Handled = true;
            }
        }

        /// <summary>
        /// txt_PreviewDragOver
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txt_PreviewDragOver(object sender, DragEventArgs e)
        {
            // Accepts a move only when the line allows drops. The event is always marked handled,
            // so later drag-over handlers, including the text box's own, do not run. It is then
            // passed to the data object as a drag enter.
            if (LineItemInformation.AllowDrop)
            {
                e.Effects = DragDropEffects.Move;                
            }
            e.Handled = true;
            LineItemInformation.ControlDragEnter(sender, e);
        }
        /// <summary>
        /// txt_MouseLeave
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txt_MouseLeave(object sender, MouseEventArgs e)
        {
            // Drag and drop of the row is switched back on when the pointer leaves an edit box.
            LineItemInformation.EnableDragAndDrop();
        }

        /// <summary>
        /// txt_MouseEnter
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txt_MouseEnter(object sender, MouseEventArgs e)
        {
            // Drag and drop of the row is switched off while the pointer is over an edit box.
            LineItemInformation.DisableDragAndDrop();
        }
        #endregion

        #region Text Events
        /// <summary>
        /// txt_KeyDown
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txt_KeyDown(object sender, KeyEventArgs e)
        {
            // Escape restores the stored value. In line number and quantity cells every key is
            // checked: allowed keys pass, others show a message and are marked handled, and Return
            // commits the edit. In other columns only Return is acted on, and it commits the edit.
            String newText = "";
            if (e.Key == System.Windows.Input.Key.Escape)
            {
                // Cancel editing and go back to base value
                CancelTxtEditing(sender);
                e.Handled = true;
            }
            else 
            {
                TextBox txt = (TextBox)sender;
                CellInformation cell = (CellInformation)((TextBox)sender).Tag;

                if (cell.ColumnType == LineItemDisplayColumns.LineNumber || cell.ColumnType == LineItemDisplayColumns.Quantity)
                {
                    string msg = LineItemControlResources.Strings.ThisFieldOnlyAllowsDigits;

                    if (e.Key != System.Windows.Input.Key.Return && e.Key != System.Windows.Input.Key.Tab)
                    {
                        // Decimal guard. With a decimal-capable line item, once three digits
                        // follow the dot and the caret is after it, any key other than Return or
                        // Tab is refused; for example, 2.125 with the caret at the end. Without
                        // that flag, any dot already in the text refuses such keys. This guard
                        // uses only the line item's flag, while the period key below also checks
                        // the master's.
                        int decimalIndex = txt.Text.IndexOf(".", 0);
                        if (LineItemInformation.LineItem != null && LineItemInformation.LineItem.QuantityCanHaveDecimal)
                        {
                            if (decimalIndex != -1 && txt.CaretIndex > decimalIndex && txt.Text.Split(new char[] { '.' })[1].Length == 3)
                            {
                                ZALDETIA.CommonLibrary.ZALDETIABox.Show(LineItemControlResources.Strings.ThisFieldOnlyAllows3DecimalDigits, LineItemControlResources.Strings.InvalidData, System.Windows.Forms.MessageBoxButtons.OK);
                                e.Handled = true;
                                return;
                            }
                        }
                        else if (decimalIndex != -1)
                        {
                            ZALDETIA.CommonLibrary.ZALDETIABox.Show(LineItemControlResources.Strings.ThisFieldOnlyAllowsDigits, LineItemControlResources.Strings.InvalidData, System.Windows.Forms.MessageBoxButtons.OK);
                            e.Handled = true;
                            return;
                        }
                    }

                    Boolean invalidInput = false;

                    switch (e.Key)
                    {
                        // value column
                        case System.Windows.Input.Key.Return:
                            newText = ((TextBox)sender).Text;
                            // For line numbers, leading zeros are stripped before committing,
                            // keeping at least one character: "007" becomes "7" and "000" becomes
                            // "0".
                            if (newText.Length > 1)
                            {
                                if (newText[0] == '0' && cell.ColumnType == LineItemDisplayColumns.LineNumber)
                                {
                                    while ( newText.Length > 1 && newText[0] == '0')
                                    {
                                        newText = newText.Substring(1);
                                    }
                                    ((TextBox)sender).Text = newText;
                                }
                            }                        

                            // Return commits through the same path as losing focus.
                            ProcessEditAction((TextBox)sender);
                            break;

                        #region verify the data input

                        // Digits from both key rows, Back, Delete, Tab, NumLock and the modifier
                        // keys pass. Arrow keys, Home and End are not listed, so they fall to the
                        // default case.
                        case System.Windows.Input.Key.Back:
                        case System.Windows.Input.Key.Tab:
                        case System.Windows.Input.Key.Delete:
                        case System.Windows.Input.Key.D0:
                        case System.Windows.Input.Key.D1:
                        case System.Windows.Input.Key.D2:
                        case System.Windows.Input.Key.D3:
                        case System.Windows.Input.Key.D4:
                        case System.Windows.Input.Key.D5:
                        case System.Windows.Input.Key.D6:
                        case System.Windows.Input.Key.D7:
                        case System.Windows.Input.Key.D8:
                        case System.Windows.Input.Key.D9:
                        case System.Windows.Input.Key.NumLock:
                        case System.Windows.Input.Key.NumPad0:
                        case System.Windows.Input.Key.NumPad1:
                        case System.Windows.Input.Key.NumPad2:
                        case System.Windows.Input.Key.NumPad3:
                        case System.Windows.Input.Key.NumPad4:
                        case System.Windows.Input.Key.NumPad5:
                        case System.Windows.Input.Key.NumPad6:
                        case System.Windows.Input.Key.NumPad7:
                        case System.Windows.Input.Key.NumPad8:
                        case System.Windows.Input.Key.NumPad9:
                        case System.Windows.Input.Key.LeftShift:
                        case System.Windows.Input.Key.RightShift:
                        case System.Windows.Input.Key.LeftCtrl:
                        case System.Windows.Input.Key.RightCtrl:
                        case System.Windows.Input.Key.LeftAlt:
                        case System.Windows.Input.Key.RightAlt:
                        case System.Windows.Input.Key.System:
                            
                            //Allow these keys
                            break;

                        // Minus is allowed only outside the line number column. With installation
                        // lines enabled, it is allowed when any line of the master is installable
                        // or negative quantities are allowed; otherwise only when negative
                        // quantities are allowed. A refused minus shows the positive-digits
                        // message.
                        case System.Windows.Input.Key.OemMinus:

                            if (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.InstallationLinesEnabled && cell.ColumnType != LineItemDisplayColumns.LineNumber)
                            {
                                bool isInstallable = false;
                                foreach (clsLineItem oLineItem in LineItemInformation.LineItemMaster.LineItems)
                                {
                                    if (oLineItem.Installable == Installable.Yes)
                                    {
                                        isInstallable = true;
                                        break;
                                    }
                                }

                                if ((isInstallable) || (LineItemInformation.SharedResources.Settings.AppObject.AppConfig.AllowNegativeLIQuantity))
                                {
                                    break;
                                }
                            }
                            else
                            {
                                if (cell.ColumnType != LineItemDisplayColumns.LineNumber && LineItemInformation.SharedResources.Settings.AppObject.AppConfig.AllowNegativeLIQuantity)
                                {
                                    break;
                                }
                            }
                            msg = LineItemControlResources.Strings.ThisFieldOnlyAllowsPositiveDigits;
                            invalidInput = true;
                            break;

                        // A decimal point is allowed only in the quantity column, using the line
                        // item's flag, or the master's when the line item is null or its flag is
                        // false, and only once. A second point shows the three-decimals message;
                        // other refusals keep the digits-only message.
                        case System.Windows.Input.Key.Decimal:
                        case System.Windows.Input.Key.OemPeriod:

                            bool isQuantity = false;
                            if (cell.ColumnType == LineItemDisplayColumns.Quantity)
                            {
                                if (LineItemInformation.LineItem != null && LineItemInformation.LineItem.QuantityCanHaveDecimal)
                                {
                                    isQuantity = true;
                                }
                                else
                                {
                                    isQuantity = LineItemInformation.LineItemMaster.QuantityCanHaveDecimal;
                                }
                            }

                            if (!isQuantity)
                            {
                                invalidInput = true;
                            }
                            //if found, then that is not allowed
                            else if (txt.Text.IndexOf(".", 0) != -1)
                            {
                                msg = LineItemControlResources.Strings.ThisFieldOnlyAllows3DecimalDigits;
                                invalidInput = true;
                            }

                            break;

                        // Activates an invalid input response
                        default:
                            // Any other key, letters included, is refused.
                            invalidInput = true;
                            break;

                        #endregion
                    }

                    // A refused key is marked handled after the message box closes.
                    if (invalidInput)
                    {
                        ZALDETIA.CommonLibrary.ZALDETIABox.Show(msg, LineItemControlResources.Strings.InvalidData, System.Windows.Forms.MessageBoxButtons.OK);
                        e.Handled = true;
                    }
                }
                else if (e.Key == System.Windows.Input.Key.Return)
                {
                    ProcessEditAction((TextBox)sender);
                }
            }
        }

        /// <summary>
        /// txt_GotFocus
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txt_GotFocus(object sender, RoutedEventArgs e)
        {
            // Focus selects the line and marks an edit as in progress; ProcessEditAction ends that
            // state.
            LineItemInformation.LineItemSelected();
            LineItemInformation.SetLineItemControlDataEdit(true);
        }

        /// <summary>
        /// txt_LostFocus
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void txt_LostFocus(object sender, RoutedEventArgs e)
        {
            // Leaving the box commits its text, the same as pressing Return; ForceLooseFocus
            // relies on this.
            ProcessEditAction((TextBox)sender);
        }

        /// <summary>
        /// ProcessEditAction
        /// </summary>
        /// <param name="txt"></param>
        private void ProcessEditAction(TextBox txt)
        {
            // Commits a text box's value to the data object according to its cell tag. Each
            // handled column asks AllowEditedText first; accepted text goes to LineItemEdited, and
            // refused text is replaced by the stored value. Description, lead time, PK number,
            // list and extended prices, and manufacturer prices are not handled here.
            LineItemInformation.SetLineItemControlDataEdit(false);            
            LineItemInformation.SetLineItemControlDataEventInProgress(true);
            CellInformation cell = (CellInformation)txt.Tag;
            switch (cell.ColumnType)
            {
                case LineItemDisplayColumns.CommentRoom:
                    // Comment edits run only when the text actually changed. Afterwards the box is
                    // set to whatever the data now holds, so a refused or adjusted comment shows
                    // the stored value, and then the line and its parent are refreshed.
                    if (LineItemInformation.Comment != txt.Text)
                    {
                        if (LineItemInformation.AllowEditedText(cell.ColumnType, LineItemDisplayPriceTypes.None, txt.Text))
                        {
                            LineItemInformation.LineItemEdited(LineItemEditType.Comment, new LineItemEditedData(txt.Text));
                        }
                        if (txt.Text != LineItemInformation.Comment)
                        {
                            txt.Text = LineItemInformation.Comment;
                        }
                        txt.ToolTip = LineItemInformation.Comment;
                        if (LineItemInformation.LineItemMaster != null)
                        {
                            LineItemInformation.RefreshAllInformation(false);
                            LineItemInformation.RefreshThisParentLine(false); //checked = this
                        }
                    }
                    break;
                case LineItemDisplayColumns.LineNumber:
                    if (LineItemInformation.AllowEditedText(cell.ColumnType, LineItemDisplayPriceTypes.None, txt.Text))
                    {
                        LineItemInformation.LineItemEdited(LineItemEditType.LineNumber, new LineItemEditedData(txt.Text));
                    }
                    else
                    {
                        // A refused line number is reset to the stored one, along with its
                        // tooltip.
                        txt.Text = LineItemInformation.LineNumber;
                        txt.ToolTip = txt.Text;
                    }
                    break;
                case LineItemDisplayColumns.Price:
                    switch (((CellInformationPrices)cell).PriceType)
                    {
                        case LineItemDisplayPriceTypes.Dealer:
                            if (LineItemInformation.AllowEditedText(cell.ColumnType, ((CellInformationPrices)cell).PriceType, txt.Text))
                            {
                                // The converted currency value is rounded to two decimals before
                                // the edit, so 19.999 becomes 20. The line and its parent are then
                                // refreshed.
                                LineItemInformation.LineItemEdited(LineItemEditType.DealerPrice, new LineItemEditedData(Math.Round(MyUtilities.CurrencyToDouble(txt.Text), 2)));
                                if (LineItemInformation.LineItemMaster != null)
                                {
                                    LineItemInformation.RefreshAllInformation(false);
                                    LineItemInformation.RefreshThisParentLine(false); //checked = this
                                }
                            }
                            else
                            {
                                txt.Text = LineItemInformation.DealerPrice;                                
                            }                            
                            break;
                        case LineItemDisplayPriceTypes.Customer:
                            if (LineItemInformation.AllowEditedText(cell.ColumnType, ((CellInformationPrices)cell).PriceType, txt.Text))
                            {
                                LineItemInformation.LineItemEdited(LineItemEditType.CustomerPrice, new LineItemEditedData(Math.Round(MyUtilities.CurrencyToDouble(txt.Text), 2)));
                                if (LineItemInformation.LineItemMaster != null)
                                {
                                    LineItemInformation.RefreshAllInformation(false);
                                    LineItemInformation.RefreshThisParentLine(false); //checked = this
                                }
                            }
                            else
                            {
                                txt.Text = LineItemInformation.CustomerPrice;
                            }
                            break;
                        default:
                            break;
                    }
                    break;
                case LineItemDisplayColumns.Quantity:
                    // A master row (no line item) edits the master quantity and refreshes all
                    // child lines. A child row edits only its own quantity and refreshes the line
                    // information.
                    if (LineItemInformation.LineItem == null)
                    {
                        if (LineItemInformation.AllowEditedText(cell.ColumnType, LineItemDisplayPriceTypes.None, txt.Text))
                        {
                            LineItemInformation.LineItemEdited(LineItemEditType.MasterQuantity, new LineItemEditedData(txt.Text));
                            if (LineItemInformation.LineItemMaster != null)
                            {
                                LineItemInformation.RefreshAllInformation(false);
                                LineItemInformation.RefreshAllChildLines(false); //checked = this
                            }
                        }
                        else
                        {
                            txt.Text = LineItemInformation.Quantity.ToString();
                        }
                    }
                    else
                    {
                        if (LineItemInformation.AllowEditedText(cell.ColumnType, LineItemDisplayPriceTypes.None, txt.Text))
                        {
                            LineItemInformation.LineItemEdited(LineItemEditType.Quantity, new LineItemEditedData(txt.Text));
                            if (LineItemInformation.LineItemMaster != null)
                            {
                                LineItemInformation.RefreshAllInformation(false);
                            }
                        }
                        else
                        {
                            txt.Text = LineItemInformation.Quantity.ToString();
                        }
                    }
                    break;
                case LineItemDisplayColumns.SKUIdentifier:
                        // SKU edits follow the comment pattern: they run only on a change, the box
                        // is then set back to the stored value, and the line and its parent are
                        // refreshed.
                        if (LineItemInformation.SKUIdentifier != txt.Text)
                        {
                            if (LineItemInformation.AllowEditedText(cell.ColumnType, LineItemDisplayPriceTypes.None, txt.Text))
                            {
                                LineItemInformation.LineItemEdited(LineItemEditType.SKUIdentifier, new LineItemEditedData(txt.Text));
                            }
                            if (txt.Text != LineItemInformation.SKUIdentifier)
                            {
                                txt.Text = LineItemInformation.SKUIdentifier;
                            }
                            txt.ToolTip = LineItemInformation.SKUIdentifier;
                            if (LineItemInformation.LineItemMaster != null)
                            {
                                LineItemInformation.RefreshAllInformation(false);
                                LineItemInformation.RefreshThisParentLine(false); //checked = this
                            }
                        }
                    break;
                default:    
                    break;
            }

            // The in-progress flag is cleared through Dispatcher.BeginInvoke, so it drops only
            // after this handler returns and the work already queued at the same or a higher
            // priority has run. RefreshLineEventHandler is reused as the delegate type because it
            // also takes one bool.
            RefreshLineEventHandler del = new RefreshLineEventHandler(this.LineItemInformation.SetLineItemControlDataEventInProgress);
            object[] oArr = new object[1];
            oArr[0] = false;

            Dispatcher.BeginInvoke(del, oArr); 
        }
        #endregion
        #region CheckBox Events
        /// <summary>
        /// cb_GotFocus
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cb_GotFocus(object sender, RoutedEventArgs e)
        {
            // Focus on the reject check box selects the line and marks an edit as in progress.
            LineItemInformation.LineItemSelected();

            LineItemInformation.SetLineItemControlDataEdit(true);
        }

        /// <summary>
        /// cb_Checked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cb_Checked(object sender, RoutedEventArgs e)
        {
            // Checked and Unchecked both select the line and then send the Rejected edit with the
            // box's current IsChecked value.
            LineItemInformation.LineItemSelected();

            CheckBox cb = (CheckBox)sender;
            LineItemInformation.LineItemEdited(LineItemEditType.Rejected, new LineItemEditedData(cb.IsChecked));
        }

        /// <summary>
        /// cb_Unchecked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cb_Unchecked(object sender, RoutedEventArgs e)
        {
            LineItemInformation.LineItemSelected();
            CheckBox cb = (CheckBox)sender;
            LineItemInformation.LineItemEdited(LineItemEditType.Rejected, new LineItemEditedData(cb.IsChecked));
        }
        #endregion
        #endregion
    }
}
