namespace WeltaRia.DECGraphic.CustomUI
{
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Controls.Primitives;
    using System.Windows.Media.Effects;
    using WeltaRia.DECGraphic.CustomUIEvents;
    using VisualStudio = Microsoft.VisualBasic;
    using ZALDETIA.CustomUIFramework.Events;
    using WeltaRia.BusinessLogic;
    using WeltaRia.DECGraphic.Steps;
    using ZALDETIA.User;

    /// <summary>
    /// Plain settable container with no constructor, so every member starts at its default, Visible
    /// false and references null, until the caller assigns it.
    /// </summary>
    public class CustomTabParameters
    {
        /// <summary>
        /// The window group which is currently displayed
        /// </summary>
        public AWindowGroup WindowGroup { get; set; }

        /// <summary>
        /// Configurator application object which is available
        /// </summary>
        public ConfiguratorAppObject ConfigAppObject { get; set; }

        /// <summary>
        /// User class
        /// </summary>
        public ZALDETIA.User.clsUser User { get; set; }

        /// <summary>
        /// Custom tab type
        /// </summary>
        public GraphicDecDefaultTabOptions TabType { get; set; }

        /// <summary>
        /// Whether or not the tab should be visible;
        /// </summary>
        public Boolean Visible { get; set; }

        /// <summary>
        /// Recommended display name
        /// </summary>
        public String TabName { get; set; }
    }

    /// <summary>
    /// Payload for the configurator and mull region events. The constructor only copies references
    /// and never checks any argument for null, so members are null if the caller passed null.
    /// </summary>
    public class CustomMullRegionParameters
    {
        /// <summary>
        /// Current styles of the control
        /// </summary>
        public ResourceDictionary ParentStyles { get; set; }
        /// <summary>
        /// Current window group
        /// </summary>
        public AWindowGroup WindowGroup { get; set; }

        /// <summary>
        /// Current configurator application object
        /// </summary>
        public ConfiguratorAppObject ConfigAppObject { get; set; }

        /// <summary>
        /// Current DEC configuration 
        /// </summary>
        public CombinedProductSelectionAndDECConfiguration Configuration { get; set; }

        /// <summary>
        /// Current DEC screen
        /// </summary>
        public CombinedProductSelectionAndDEC ParentForm { get; set; }

        /// <summary>
        /// Current user
        /// </summary>
        public ZALDETIA.User.clsUser User { get; set; }
        /// <summary>
        /// Filled from the sixth constructor argument, subconfiguratorContextInformation.
        /// </summary>
        public SubconfiguratorContextInformation SubconfiguratorContextInformation { get; set; }

        /// <summary>
        /// Initializes container with passed arguments
        /// </summary>
        /// <param name="windowGroup">Current window group</param>
        /// <param name="configAppobject">Current configurator application object</param>
        /// <param name="configuration">Current DEC configuration</param>
        /// <param name="parentForm">Current DEC screen</param>
        /// <param name="user">Current user</param>
        public CustomMullRegionParameters(AWindowGroup windowGroup, ConfiguratorAppObject configAppobject, CombinedProductSelectionAndDECConfiguration configuration, CombinedProductSelectionAndDEC parentForm, ZALDETIA.User.clsUser user, SubconfiguratorContextInformation subconfiguratorContextInformation, ResourceDictionary currentStyles)
        {
            // Assignment order does not follow argument order. Each line is an independent
            // property set, so reordering changes nothing.
            WindowGroup = windowGroup;
            ConfigAppObject = configAppobject;
            User = user;
            Configuration = configuration;
            ParentForm = parentForm;
            SubconfiguratorContextInformation = subconfiguratorContextInformation;
            // currentStyles is the last argument but fills ParentStyles, the first property
            // declared.
            ParentStyles = currentStyles;
        }
    }
}
