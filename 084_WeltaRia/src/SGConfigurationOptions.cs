/*
 * Stores the display options for a configuration screen: eleven on/off flags (which tabs or
 * sections to show), ten tab captions, and whether a secondary backer is allowed. Every value
 * lives in a private field that starts at its initializer, and the constructor does nothing. Each
 * property reads or writes its field and runs no other code, so callers can set options in any
 * order and read them back at any time. Eight of the flags default to true; ShowGrooves,
 * ShowMetalGrooves and ShowMetalMaterialGrooveOptions default to false.
 */
namespace WeltaRia
{
    public class SGConfigurationOptions
    {
        /// <summary>
        /// Backing fields for the visibility flags; their initial values are the defaults a new
        /// instance reports before any setter runs.
        /// </summary>
        private bool bShowCommon = true;
        private bool bShowBacker = true;
        private bool bShowSpacer = true;
        private bool bShowChannel = true;
        private bool bShowComponent = true;
        private bool bShowCaming = true;
        /// <summary>
        /// The three groove-related flags start false, so those sections stay hidden until a caller
        /// turns them on.
        /// </summary>
        private bool bShowGrooves = false;
        private bool bShowMetalGrooves = false;
        private bool bShowMetalMaterialGrooveOptions = false;
        private bool bShowGlass = true;
        private bool bShowTitleBlock = true;

        /// <summary>
        /// All defaults come from field initializers, so this constructor needs no body.
        /// </summary>
        public SGConfigurationOptions() { }

        /// <summary>
        /// Each setter compares before it assigns, but the result is the same as a plain
        /// assignment: the field ends up equal to the value passed in, and no event or other side
        /// effect follows.
        /// </summary>
        public bool ShowCommon
        {
            get { return bShowCommon; }
            set
            {
                if (bShowCommon != value)
                    bShowCommon = value;
            }
        }

        public bool ShowBacker
        {
            get { return bShowBacker; }
            set
            {
                if (bShowBacker != value)
                    bShowBacker = value;
            }
        }

        public bool ShowSpacer
        {
            get { return bShowSpacer; }
            set
            {
                if (bShowSpacer != value)
                    bShowSpacer = value;
            }
        }

        public bool ShowChannel
        {
            get { return bShowChannel; }
            set
            {
                if (bShowChannel != value)
                    bShowChannel = value;
            }
        }

        public bool ShowComponent
        {
            get { return bShowComponent; }
            set
            {
                if (bShowComponent != value)
                    bShowComponent = value;
            }
        }

        public bool ShowCaming
        {
            get { return bShowCaming; }
            set
            {
                if (bShowCaming != value)
                    bShowCaming = value;
            }
        }

        /// <summary>
        /// A false default means a caller that never touches this property gets no grooves section.
        /// </summary>
        public bool ShowGrooves
        {
            get { return bShowGrooves; }
            set
            {
                if(bShowGrooves != value)
                    bShowGrooves = value;
            }
        }

        public bool ShowMetalGrooves
        {
            get { return bShowMetalGrooves; }
            set
            {
                if (bShowMetalGrooves != value)
                    bShowMetalGrooves = value;
            }
        }

        public bool ShowGlass
        {
            get { return bShowGlass; }
            set
            {
                if (bShowGlass != value)
                    bShowGlass = value;
            }
        }

        public bool ShowTitleBlock
        {
            get { return bShowTitleBlock; }
            set
            {
                if (bShowTitleBlock != value)
                    bShowTitleBlock = value;
            }
        }

        /// <summary>
        /// These public constants are the initial captions and a fallback a caller can read; as
        /// const values they are compiled into any code that references them.
        /// </summary>
        public const string DEFAULT_TAB_NAME_COMMON = "Common";
        public const string DEFAULT_TAB_NAME_BACKER = "Backer";
        public const string DEFAULT_TAB_NAME_SPACER = "Spacer";
        public const string DEFAULT_TAB_NAME_CHANNEL = "Channel";
        public const string DEFAULT_TAB_NAME_COMPONENT = "Component";
        public const string DEFAULT_TAB_NAME_CAMING = "Caming";
        public const string DEFAULT_TAB_NAME_GROOVES = "Grooves";
        public const string DEFAULT_TAB_NAME_METALGROOVES = "Metal Grooves";
        public const string DEFAULT_TAB_NAME_GLASS = "Glass";
        public const string DEFAULT_TAB_NAME_TITLEBLOCK = "Title Block";
        /// <summary>
        /// Caption fields start at the matching constants; the setters below accept any string,
        /// including null or empty, without checking it.
        /// </summary>
        private string sCommonTabName = DEFAULT_TAB_NAME_COMMON;
        private string sBackerTabName = DEFAULT_TAB_NAME_BACKER;
        private string sSpacerTabName = DEFAULT_TAB_NAME_SPACER;
        private string sChannelTabName = DEFAULT_TAB_NAME_CHANNEL;
        private string sComponentTabName = DEFAULT_TAB_NAME_COMPONENT;
        private string sCamingTabName = DEFAULT_TAB_NAME_CAMING;
        private string sGroovesTabName = DEFAULT_TAB_NAME_GROOVES;
        private string sMetalGroovesTabName = DEFAULT_TAB_NAME_METALGROOVES;
        private string sGlassTabName = DEFAULT_TAB_NAME_GLASS;
        private string sTitleBlockTabName = DEFAULT_TAB_NAME_TITLEBLOCK;

        /// <summary>
        /// Returns whatever caption was last assigned, or "Common" if none was.
        /// </summary>
        public string CommonTabName
        {
            get { return sCommonTabName; }
            set
            {
                if (sCommonTabName != value)
                    sCommonTabName = value;
            }
        }

        public string BackerTabName
        {
            get { return sBackerTabName; }
            set
            {
                if (sBackerTabName != value)
                    sBackerTabName = value;
            }
        }

        public string SpacerTabName
        {
            get { return sSpacerTabName; }
            set
            {
                if (sSpacerTabName != value)
                    sSpacerTabName = value;
            }
        }

        public string ChannelTabName
        {
            get { return sChannelTabName; }
            set
            {
                if (sChannelTabName != value)
                    sChannelTabName = value;
            }
        }

        public string ComponentTabName
        {
            get { return sComponentTabName; }
            set
            {
                if (sComponentTabName != value)
                    sComponentTabName = value;
            }
        }

        public string CamingTabName
        {
            get { return sCamingTabName; }
            set
            {
                if (sCamingTabName != value)
                    sCamingTabName = value;
            }
        }

        /// <summary>
        /// The grooves caption can be set and read even while ShowGrooves is false; the two values
        /// are stored independently.
        /// </summary>
        public string GroovesTabName
        {
            get { return sGroovesTabName; }
            set
            {
                if (sGroovesTabName != value)
                    sGroovesTabName = value;
            }
        }

        /// <summary>
        /// Note that the default here contains a space ("Metal Grooves"), unlike the field name.
        /// </summary>
        public string MetalGroovesTabName
        {
            get { return sMetalGroovesTabName; }
            set
            {
                if (sMetalGroovesTabName != value)
                    sMetalGroovesTabName = value;
            }
        }

        public string GlassTabName
        {
            get { return sGlassTabName; }
            set
            {
                if (sGlassTabName != value)
                    sGlassTabName = value;
            }
        }

        /// <summary>
        /// Last caption property; ShowMetalMaterialGrooveOptions has no caption constant or caption
        /// property of its own.
        /// </summary>
        public string TitleBlockTabName
        {
            get { return sTitleBlockTabName; }
            set
            {
                if (sTitleBlockTabName != value)
                    sTitleBlockTabName = value;
            }
        }

        /// <summary>
        /// Defaults to true and is stored separately from ShowBacker, so setting one never changes
        /// the other.
        /// </summary>
        private bool bAllowSecondaryBacker = true;
        public bool AllowSecondaryBacker
        {
            get { return bAllowSecondaryBacker; }
            set
            {
                if (bAllowSecondaryBacker != value)
                    bAllowSecondaryBacker = value;
            }
        }

        /// <summary>
        /// Uses the field declared with the other flags, so its default is false.
        /// </summary>
        public bool ShowMetalMaterialGrooveOptions
        {
            get { return bShowMetalMaterialGrooveOptions; }
            set
            {
                if (bShowMetalMaterialGrooveOptions != value)
                    bShowMetalMaterialGrooveOptions = value;
            }
        }
    }
}
