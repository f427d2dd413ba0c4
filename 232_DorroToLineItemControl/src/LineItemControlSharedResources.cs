namespace DorroTo.LineItemControl
{
    using System.Collections.Generic;
    using System.Windows;
    using ZALDETIA.CommonLibrary.Brands;
    using WeltaRia.ProgrammingPoints;

    /// <summary>
    /// A class that holds resource references to styles and templates also includes the ability to add dynamic images
    /// </summary>
    public class LineItemControlSharedResources
    {
        //Local data store check against a row, if it has a pk available value, i.e. was it marked as an icon already, if so we can skip the check
        public Dictionary<string, PKAvailable> PKAvailableCache;

        /// <summary>
        /// A constructor for the class that pulls the base information needed for styles
        /// </summary>
        /// <param name="settings">An object containing the settings for the LineItem Control</param>
        /// <param name="headerControl">An object containing our Line item header control</param>
        /// <param name="styles">A Resource Dictionary containing the styles used in rendering the control</param>
        /// <param name="templates">A Resource Dictionary containing the templates used for rendering the
        /// controls</param>
        public LineItemControlSharedResources(LineItemControlSettings settings, WPFLineItemHeaderControl headerControl, ResourceDictionary styles, ResourceDictionary templates)
        {
            this.Settings = settings;
            this.HeaderControl = headerControl;
            this.Styles = styles;
            // The row background handlers read the highlight and selection brushes from Styles by
            // key. SelectedBackgroundBrush must be present unless CustomSelectedBackgroundBrush
            // is.
            this.Templates = templates;
            // The cache starts empty and is a public field that callers fill directly. Keys use
            // the default case-sensitive string comparer, and Add with an existing key throws.
            // BrandImages is not set here and stays null until assigned.
            PKAvailableCache = new Dictionary<string, PKAvailable>();
        }

        /// <summary>
        /// An object containing the settings for the program
        /// </summary>
        public LineItemControlSettings Settings
        {
            get;
            set;
        }

        /// <summary>
        /// WPF Line item introduces an entirely reworked and rethought header, this property is the WPF header control
        /// </summary>
        public WPFLineItemHeaderControl HeaderControl
        {
            get;
            set;
        }

        /// <summary>
        /// A Dictionary containing the styles used in rendering the control
        /// </summary>
        public ResourceDictionary Styles
        {
            get;
            set;
        }

        /// <summary>
        /// A Dictionary containing the templates used in rendering the control
        /// </summary>
        public ResourceDictionary Templates
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets a list of brand images to use
        /// </summary>
        public CPBrandList BrandImages
        {
            get;
            set;
        }
    }
}
