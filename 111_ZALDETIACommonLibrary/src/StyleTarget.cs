/*
 * Lists the kinds of element a style can target, as plain enum values with no behavior of their
 * own. Button through WindowSetEditor take implicit values 0 to 45, the rest take fixed numbers,
 * and User_Control is an alias sharing UserControl's value 12, so both names parse to 12 and
 * ToString may return either.
 */
using System.Windows.Media;

namespace ZALDETIA.CommonLibrary
{
    public enum StyleTarget
    {
        /// <summary>
        /// Button, at 0, is the value of any unset StyleTarget.
        /// </summary>
        Button,
        ToggleButton,
        Border,
        Image,
        GridSplitterHorizontal,
        GridSplitterVertical,
        TextBlock,
        TextBox,
        StackPanel,
        Window,
        RowDefinition,
        ColumnDefinition,
        UserControl,
        Ellipse,
        ListView,
        ListViewItem,
        Label,
        CheckBox,
        GroupBox,
        GridViewColumnHeader,
        TabItem,
        TabControl,
        Rectangle,
        Grid,
        VisualBrush,
        BulletDecorator,
        ComboBox,
        ComboboxItem,
        GroupItem,
        Polygon,
        MenuItem,
        ContextMenu,
        ScrollViewer,
        WrapPanel,
        RadioButton,
        // Members the callers name (appended).
        ContainerGrid,
        /// <summary>
        /// Inserting a name above here shifts Dialog's 36 and every later implicit value.
        /// </summary>
        Dialog,
        LineNumber,
        Link,
        ListItem,
        MullingOptionsRadioButtons,
        PlainImage,
        Status,
        TextLabel,
        UpdatePK,
        WindowSetEditor,
        // Members the business logic names (appended).
        ButtonStyle = 46,
        /// <summary>
        /// ButtonStyle through UserControlStyle run 46 to 51, right after WindowSetEditor at 45;
        /// nothing is named 52 to 103.
        /// </summary>
        Data = 47,
        GridStyle = 48,
        TextBlockStyle = 49,
        TextBoxStyle = 50,
        UserControlStyle = 51,
        // Named by 009 (WeltaRia.ClientApplication).
        BackgroundImage = 104, BackgroundPattern = 105, Container = 106, EZGlyphButton = 107, Field = 108, LargeModal = 109, MenuTileButton = 110, Panel = 111, RowBar = 112, TouchQuote = 113, TouchQuoteDateFieldTextBlock = 114, TouchQuoteFieldTextBlock = 115, TouchQuoteForWindowsOSQuoteTileContextMenu = 116, TouchQuoteImage = 117, TouchQuoteTextBox = 118, User_Control = UserControl, ucQuoteList = 119, ucTouchQuoteForWindowsOSQuoteReference = 120,
        // Named by 029 (ucLineItemNotes: the note buttons' styles).
        Background = 121,
        // Named by the configurator's screens (132).
        Column = 122,
        ColumnHeader = 123,
        ConfiguratorTab = 124,
        Control = 125,
        HeaderImage = 126,
        ImageBasedButton = 127,
        ImageBasedButtonLabel = 128,
        ImageControl = 129,
        List = 130,
        ListColumn = 131,
        RightReference = 132,
        Row = 133,
        Text = 134,
        // Named by the configurator's screens (132).
        IndentColumnDefinition = 135,
        Shape = 136,
        /// <summary>
        /// All is simply 137; without a Flags attribute it combines no members.
        /// </summary>
        All = 137,
        // Named by the configurator's screens (132).
        ColumnDefinitionGeneric = 138,
        /// <summary>
        /// Element is 140, leaving 139 unnamed, though casting 139 still yields a StyleTarget.
        /// </summary>
        Element = 140,
        GridSplitter = 141,
        GridSplitterGeneric = 142,
        ProductConfiguratorLabel = 143,
        TogglePlay = 144,
        /// <summary>
        /// WPF is the highest value, 145.
        /// </summary>
        WPF = 145
    }
}
