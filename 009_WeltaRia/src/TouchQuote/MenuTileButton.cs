/*
 * A Button subclass that holds a menu tile's content and per-part styles as dependency properties,
 * so a template can bind the tile's type, image, description, price text, price visibility,
 * highlight state and the style of each part. Only QuoteObject is a plain property, so it takes no
 * part in binding, styling or animation. Each registration passes no metadata, so an unset
 * property reads as its type's default: null for styles, strings and the image, false for
 * IsHighlighted, and Visible for PriceVisibility. No code here reacts to a change of value; the
 * values are only stored for the template to read.
 */
using ZALDETIA.CommonLibrary.Quotation;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// Any behaviour comes from the inherited Button and from whatever style or template uses these
    /// properties.
    /// </summary>
    class MenuTileButton : Button
    {
        /// <summary>
        /// This is a plain CLR property with no change notification, so a binding reads it only
        /// once.
        /// </summary>
        public QuoteRelationShip QuoteObject { get; set; }

        public MenuTileButton() : base()
        {
        }

        /// <summary>
        /// The tile type is assigned through the dependency property, so a local value set here
        /// takes precedence over a value from a style setter.
        /// </summary>
        public MenuTileButton(MenuTileType MenuTileType) : base()
        {
            this.MenuTileType = MenuTileType;
        }

        /// <summary>
        /// When it has not been set, the getter returns the enum's zero value, because the
        /// registration gives no default.
        /// </summary>
        public MenuTileType MenuTileType
        {
            get { return (MenuTileType)GetValue(MenuTileTypeProperty); }
            set { SetValue(MenuTileTypeProperty, value); }
        }
        // Using a DependencyProperty as the backing store for MenuTileType.  This enables animation, styling, binding, etc...
        public static DependencyProperty MenuTileTypeProperty = DependencyProperty.Register("MenuTileType", typeof(MenuTileType), typeof(MenuTileButton));

        /// <summary>
        /// The pre-indent, indent, image, description, price and description-grid styles each hold
        /// one Style for one part of the tile. Each stays null until it is set.
        /// </summary>
        public Style PreIndentStyle
        {
            get { return (Style)GetValue(PreIndentStyleProperty); }
            set { SetValue(PreIndentStyleProperty, value); }
        }
        public static DependencyProperty PreIndentStyleProperty = DependencyProperty.Register("PreIndentStyle", typeof(Style), typeof(MenuTileButton));

        public Style IndentStyle
        {
            get { return (Style)GetValue(IndentStyleProperty); }
            set { SetValue(IndentStyleProperty, value); }
        }
        public static DependencyProperty IndentStyleProperty = DependencyProperty.Register("IndentStyle", typeof(Style), typeof(MenuTileButton));

        public Style ImageStyle
        {
            get { return (Style)GetValue(ImageStyleProperty); }
            set { SetValue(ImageStyleProperty, value); }
        }
        public static DependencyProperty ImageStyleProperty = DependencyProperty.Register("ImageStyle", typeof(Style), typeof(MenuTileButton));

        /// <summary>
        /// This holds the tile's picture. Image styling is kept separate in ImageStyle.
        /// </summary>
        public ImageSource ImageSource
        {
            get { return (ImageSource)GetValue(ImageSourceProperty); }
            set { SetValue(ImageSourceProperty, value); }
        }
        public static DependencyProperty ImageSourceProperty = DependencyProperty.Register("ImageSource", typeof(ImageSource), typeof(MenuTileButton));

        public Style DescriptionStyle
        {
            get { return (Style)GetValue(DescriptionStyleProperty); }
            set { SetValue(DescriptionStyleProperty, value); }
        }
        public static DependencyProperty DescriptionStyleProperty = DependencyProperty.Register("DescriptionStyle", typeof(Style), typeof(MenuTileButton));

        public Style PriceStyle
        {
            get { return (Style)GetValue(PriceStyleProperty); }
            set { SetValue(PriceStyleProperty, value); }
        }
        public static DependencyProperty PriceStyleProperty = DependencyProperty.Register("PriceStyle", typeof(Style), typeof(MenuTileButton));

        /// <summary>
        /// DescriptionText and PriceText are plain strings. No formatting is applied here, so a
        /// price arrives already formatted.
        /// </summary>
        public string DescriptionText
        {
            get { return (string)GetValue(DescriptionTextProperty); }
            set { SetValue(DescriptionTextProperty, value); }
        }
        public static DependencyProperty DescriptionTextProperty = DependencyProperty.Register("DescriptionText", typeof(string), typeof(MenuTileButton));

        public string PriceText
        {
            get { return (string)GetValue(PriceTextProperty); }
            set { SetValue(PriceTextProperty, value); }
        }
        public static DependencyProperty PriceTextProperty = DependencyProperty.Register("PriceText", typeof(string), typeof(MenuTileButton));

        /// <summary>
        /// Price visibility is set independently of PriceText, so a tile can keep price text while
        /// hiding it.
        /// </summary>
        public Visibility PriceVisibility
        {
            get { return (Visibility)GetValue(PriceVisibilityProperty); }
            set { SetValue(PriceVisibilityProperty, value); }
        }
        public static DependencyProperty PriceVisibilityProperty = DependencyProperty.Register("PriceVisibility", typeof(Visibility), typeof(MenuTileButton));

        /// <summary>
        /// IsHighlighted defaults to false. It is only a flag that a style or trigger can react to.
        /// </summary>
        public bool IsHighlighted
        {
            get { return (bool)GetValue(IsHighlightedProperty); }
            set { SetValue(IsHighlightedProperty, value); }
        }
        public static DependencyProperty IsHighlightedProperty = DependencyProperty.Register("IsHighlighted", typeof(bool), typeof(MenuTileButton));

        public Style DescriptionTextGridStyle
        {
            get { return (Style)GetValue(DescriptionTextGridStyleProperty); }
            set { SetValue(DescriptionTextGridStyleProperty, value); }
        }
        public static DependencyProperty DescriptionTextGridStyleProperty = DependencyProperty.Register("DescriptionTextGridStyle", typeof(Style), typeof(MenuTileButton));
    }
}
