/*
 * Keeps per-user window layout preferences for several forms and stores them as XML in a file one
 * directory above the given root. These include sizes, maximized flags, splitter positions, a
 * layout choice, a default accept action, and proportions for the combined and step layouts. The
 * constructor fixes the file path and default values. Load resets the presence flags, reads any
 * groups it recognises, works out which groups hold data, and clears the dirty flag. Each property
 * setter sets the shared dirty flag when its value really changes. Save writes nothing unless that
 * flag is set; otherwise it rewrites the whole file, one group per form whose presence flag is
 * true. The usual order is construct, Load, set properties while the forms run, then Save.
 */
using System;
using System.Drawing;
using System.Xml;
using ZALDETIA.CommonLibrary;
using System.Globalization;
using System.IO;

namespace WeltaRia
{
    /// <summary>
    /// All public setters feed one dirty flag, m_AnyChanged, which Save reads. The Has* presence
    /// flags work apart from it: they decide which XML groups Save writes, and changing them never
    /// marks the object dirty.
    /// </summary>
    public class ApplicationPrefs
    {
        /// <summary>
        /// These element names are shared by the DEC branch of Load and of Save, so the name that
        /// is written always matches the name that is read.
        /// </summary>
        private const string ELEMENT_NAME_SHOW_SIMPLE_UNIT_DIMENSIONS = "ShowSimpleUnitDims";
        private const string ELEMENT_NAME_COMBINED_DRAWING_HEIGHT = "CombinedDrawingHeight";
        private const string ELEMENT_NAME_COMBINED_ANSWERS_HEIGHT = "CombinedAnswersHeight";
        private const string ELEMENT_NAME_COMBINED_TABS_HEIGHT = "CombinedTabsHeight";
        private const string ELEMENT_NAME_COMBINED_DISPLAY_TABS = "CombinedDisplayTabs";
        private const string ELEMENT_NAME_COMBINED_LEFT_SIDE_WIDTH = "CombinedLeftSideWidth";
        private const string ELEMENT_NAME_COMBINED_RIGHT_SIDE_WIDTH = "CombinedRightSideWidth";
        private const string ELEMENT_NAME_PRESERVE_CONFIGURATOR_SIZE = "PreserveConfiguratorSize";
        private const string ELEMENT_NAME_HIDE_PREFERENCES_THAT_DO_NOT_APPLY = "HideInapplicablePreferences";
        /// <summary>
        /// Joined with a backslash to the parent of the directory passed to the constructor.
        /// </summary>
        private const string FILENAME = "PProperties.xml";
        /// <summary>
        /// Stored in the XML as the integer behind each member, through a cast. Reordering or
        /// inserting members before existing ones would change what numbers already in saved files
        /// mean. The explicit values keep later members fixed.
        /// </summary>
        public enum DECFormLayouts
        {
            /// <summary>
            /// Value 0, the default. Load resets the layout to this before reading, so a file
            /// without a DECLayout element yields Unknown.
            /// </summary>
            Unknown, // Legacy, this is set when the form is enable for a new layout, we remember default layout per user
            ClassicTabs,
            ClassicTree,
            Graphical,
            /// <summary>
            /// Save writes the combined heights, tab flag, widths, preserve-size flag and
            /// hide-preferences flag only when this layout is current.
            /// </summary>
            CombinedProductSelectionAndDEC,
            /// <summary>
            /// With this layout, Save writes only the left and right widths in place of the
            /// splitter block, and Load sets HasStepSettings to true.
            /// </summary>
            StepConfigurator,
            // Named by the configurator's screens (132).
            AllCombined = 6,
            DpiSensitive = 7,
            ListInExpanders = 8,
            // Named by 132's steps configurator (appended).
            SplitThreeLeft = 9
        }
        /// <summary>
        /// Stored as its integer value, like DECFormLayouts. Load casts the parsed number with no
        /// range check, so a number with no named member is kept as it is.
        /// </summary>
        public enum DECAcceptActions
        {
            /// <summary>
            /// Value 0. Load resets to this, so a file without a DECDefaultAcceptAction element
            /// yields Unknown.
            /// </summary>
            Unknown, // legacy, should be here but it will be set if the form is enabled for the new feature
            AcceptClose,
            AcceptNew,
            AcceptCopy,
            // Named by the configurator's screens (132).
            AutoNone = 4
        }

        /// <summary>
        /// After Load, a nonzero Width (or the matching maximized flag) is what marks the form's
        /// group as present for Save.
        /// </summary>
        Size m_szDEC, m_szWrap;
        /// <summary>
        /// Splitter positions for the DEC form. The two fields ending in 2 are changed through
        /// their properties only when the new value differs by more than a small threshold.
        /// </summary>
        int m_nDECVSplitPos, m_nDECHSplitPos, m_nWrapVSplitPos, m_nDECVSplitPos2, m_nDECHSplitPos2;
        DECFormLayouts m_eDECLayout;
        DECAcceptActions m_eDECDefaultAction;
        bool m_DECMaximized, m_WrapMaximized;
        /// <summary>
        /// Read and written only inside the DEC group, and only when the layout is not
        /// StepConfigurator.
        /// </summary>
        bool m_bUpdatePreferencesOnAccept;

        /// <summary>
        /// After the constructor, m_sRootDir holds the parent of the given directory, and
        /// m_sFullPath is the settings file that both Load and Save use.
        /// </summary>
        string m_sRootDir, m_sFullPath;
        /// <summary>
        /// Set by setters when a value differs. Cleared at the end of Load, and by Save before it
        /// writes, so it means "changed since the last Load or Save attempt".
        /// </summary>
        bool m_AnyChanged;

        /// <summary>
        /// Load recomputes these flags from what it read. Save writes a group only when its flag is
        /// true, so a form whose flag is false loses its group from the file the next time Save
        /// runs.
        /// </summary>
        bool m_HasWrapSettings, m_HasDECSettings, m_HasAddSettings, m_HasRoomCfgSettings;
        /// <summary>
        /// Saved only in the DEC group for layouts other than StepConfigurator.
        /// </summary>
        int m_nSplitterLimitsPos, m_nSplitterQuestionsPos;
        int m_nSplitterTopPos;
        int m_nSplitterRenderControlPos;
        int m_nSplitterContainerLimitsPos;
        int m_nSplitterContainerTopPos;
        /// <summary>
        /// Defaults to true. Load never resets it, so if the element is missing it keeps whatever
        /// value it had.
        /// </summary>
        bool m_bShowSimpleUnitDimensions;
        /// <summary>
        /// Sizes and splitters for the room configurator form. Its group is written only when
        /// m_HasRoomCfgSettings is true.
        /// </summary>
        Size m_szRoomCfg;
        int m_iRoomCfgHSplitPos, m_iRoomCfgVTopSplitPos, m_iRoomCfgVBottomSplitPos;
        bool m_RoomCfgMaximized;
        Size m_szAdd;
        int m_iAddSplitPos;
        bool m_AddMaximized;
        /// <summary>
        /// Not set in the constructor, so it starts as the default Size of 0 by 0. Load then treats
        /// that as "no settings" for this form.
        /// </summary>
        Size m_szSideBySideStackingRulesFormSize;
        bool m_bSideBySideStackingRulesFormMaximized;

        /// <summary>
        /// These combined-layout values are not set in the constructor, so they are 0.0 until Load
        /// reads them or a setter assigns them. The heights and tab flag are saved only for
        /// CombinedProductSelectionAndDEC; the two widths are saved for that layout and for
        /// StepConfigurator.
        /// </summary>
        double m_dCombinedDrawingHeight;
        double m_dCombinedAnswersHeight;
        double m_dCombinedTabsHeight;
        bool m_bCombinedDisplayTabs;
        double m_dCombinedLeftSideWidth;
        double m_dCombinedRightSideWidth;
        /// <summary>
        /// Not set in the constructor, so false until Load runs. Load sets it to true before
        /// reading, so that is the value when the file lacks the element.
        /// </summary>
        bool m_bPreserveConfiguratorSize;

        /// <summary>
        /// Defaults to true in the constructor. It is written to the file only for the
        /// CombinedProductSelectionAndDEC layout.
        /// </summary>
        bool m_bHidePreferencesThatDoNotApply;

        /// <summary>
        /// Takes a directory path and keeps only its parent for the settings file. No file is read
        /// here; Load must be called to pick up stored values. A null rootDir throws
        /// NullReferenceException at the Substring call.
        /// </summary>
        public ApplicationPrefs(string rootDir)
        {
            // The raw argument is kept only briefly; the next statement replaces it with the
            // trimmed parent path.
            m_sRootDir = rootDir;
            // Cuts the path back to its last separator, so "C:\App\Data" becomes "C:\App" and the
            // file is "C:\App\PProperties.xml" (a path the running system gives, such as the assembly's
            // location under Mono, may use "/"). A path ending in a separator only loses that
            // separator. A path with none makes LastIndexOfAny return -1, and Substring then
            // throws ArgumentOutOfRangeException.
            m_sRootDir = m_sRootDir.Substring(0, m_sRootDir.LastIndexOfAny(new[] { '\\', '/' })); // One directory above

            // Fill in current path
            m_sFullPath = m_sRootDir + @"\" + FILENAME;

            // Every size and splitter starts at zero, so the Has* derivation in Load sees no
            // stored settings until the file supplies them.
            m_szDEC = new Size(0, 0);
            m_szWrap = new Size(0, 0);
            m_nDECVSplitPos = 0;
            m_nDECHSplitPos = 0;
            m_nWrapVSplitPos = 0;
            m_nDECHSplitPos2 = 0;
            m_nDECVSplitPos2 = 0;
            // Unknown here matches the reset Load does, so a new object and a loaded object
            // without these elements agree.
            m_eDECLayout = DECFormLayouts.Unknown;
            m_DECMaximized = false;
            m_eDECDefaultAction = DECAcceptActions.Unknown;
            m_nSplitterLimitsPos = 0;
            m_nSplitterQuestionsPos = 0;
            m_nSplitterTopPos = 0;
            m_nSplitterRenderControlPos = 0;
            m_nSplitterContainerLimitsPos = 0;
            m_nSplitterContainerTopPos = 0;

            // Unlike most booleans here, this one starts as true.
            m_bShowSimpleUnitDimensions = true;
            m_szRoomCfg = new Size(0, 0);
            m_iRoomCfgHSplitPos = 0;
            m_iRoomCfgVTopSplitPos = 0;
            m_iRoomCfgVBottomSplitPos = 0;
            m_RoomCfgMaximized = false;
            m_szAdd = new Size(0, 0);
            m_iAddSplitPos = 0;
            m_AddMaximized = false;
            // Off unless the file's DEC group says otherwise.
            m_bUpdatePreferencesOnAccept = false;
            // Starts as true, like ShowSimpleUnitDimensions.
            m_bHidePreferencesThatDoNotApply = true;
        }

        /// <summary>
        /// Like most setters here, it ORs the comparison into m_AnyChanged. The flag stays set once
        /// any change was made, even if the value is later set back: false to true to false still
        /// leaves the object dirty, and Save still writes.
        /// </summary>
        public bool UpdatePreferencesOnAccept
        {
            get { return m_bUpdatePreferencesOnAccept; }
            set
            {
                m_AnyChanged |= m_bUpdatePreferencesOnAccept != value;
                m_bUpdatePreferencesOnAccept = value;
            }
        }
        /// <summary>
        /// The Has* setters do not touch m_AnyChanged. Setting one to true alone does not make Save
        /// write; some other change must mark the object dirty first.
        /// </summary>
        public bool HasAddFormSettings
        {
            get { return m_HasAddSettings; }
            set { m_HasAddSettings = value; }
        }
        public bool HasWrapFormSettings
        {
            get { return m_HasWrapSettings; }
            set { m_HasWrapSettings = value; }
        }
        public bool HasDECFormSettings
        {
            get { return m_HasDECSettings; }
            set { m_HasDECSettings = value; }
        }
        /// <summary>
        /// Load sets this from the layout after reading. Save does not consult it; Save checks the
        /// layout directly.
        /// </summary>
        public bool HasStepSettings { get; set; }
        public bool HasRoomConfiguratorSettings
        {
            get { return m_HasRoomCfgSettings; }
            set { m_HasRoomCfgSettings = value; }
        }
        /// <summary>
        /// Size equality compares both Width and Height, so changing either one marks the object
        /// dirty.
        /// </summary>
        public Size AddFormSize
        {
            get { return m_szAdd; }
            set
            {
                m_AnyChanged |= !m_szAdd.Equals(value);
                m_szAdd = value;
            }
        }
        /// <summary>
        /// Written to the AddForm group as the Splitter element.
        /// </summary>
        public int AddFormSplitPosition
        {
            get { return m_iAddSplitPos; }
            set
            {
                m_AnyChanged |= m_iAddSplitPos != value;
                m_iAddSplitPos = value;
            }
        }
        public bool AddFormMaximized
        {
            get { return m_AddMaximized; }
            set
            {
                m_AnyChanged |= m_AddMaximized != value;
                m_AddMaximized = value;
            }
        }
        /// <summary>
        /// A true value alone is enough for Load to count the DEC group as present, even when the
        /// width is 0.
        /// </summary>
        public bool DECMaximized
        {
            get { return m_DECMaximized; }
            set
            {
                m_AnyChanged |= m_DECMaximized != value;
                m_DECMaximized = value;
            }
        }
        public bool WrapMaximized
        {
            get { return m_WrapMaximized; }
            set
            {
                m_AnyChanged |= m_WrapMaximized != value;
                m_WrapMaximized = value;
            }
        }
        /// <summary>
        /// Width drives presence. With Height set but Width 0, and the form not maximized, Load
        /// finds no DEC settings.
        /// </summary>
        public Size DECSize
        {
            get { return m_szDEC; }
            set
            {
                m_AnyChanged |= !m_szDEC.Equals(value);
                m_szDEC = value;
            }
        }
        public Size WrapSize
        {
            get { return m_szWrap; }
            set
            {
                m_AnyChanged |= !m_szWrap.Equals(value);
                m_szWrap = value;
            }
        }
        public int DECVSplitPosition
        {
            get { return m_nDECVSplitPos; }
            set
            {
                m_AnyChanged |= m_nDECVSplitPos != value;
                m_nDECVSplitPos = value;
            }
        }
        public int WrapVSplitPosition
        {
            get { return m_nWrapVSplitPos; }
            set
            {
                m_AnyChanged |= m_nWrapVSplitPos != value;
                m_nWrapVSplitPos = value;
            }
        }
        public int DECHSplitPosition
        {
            get { return m_nDECHSplitPos; }
            set
            {
                m_AnyChanged |= m_nDECHSplitPos != value;
                m_nDECHSplitPos = value;
            }
        }
        /// <summary>
        /// Changes of 2 or less are ignored entirely: the old value stays and nothing is marked
        /// dirty. Example: stored 100, setting 102 keeps 100; setting 103 stores 103 and marks the
        /// object dirty. Load assigns the field directly, so the threshold does not apply when
        /// reading.
        /// </summary>
        public int DECHSplitPosition2
        {
            get { return m_nDECHSplitPos2; }
            set
            {
                if (System.Math.Abs(m_nDECHSplitPos2 - value) > 2)
                {
                    m_AnyChanged = true;
                    m_nDECHSplitPos2 = value;
                }
            }
        }
        /// <summary>
        /// Same idea as DECHSplitPosition2 but with a threshold of 4. Example: stored 200, setting
        /// 196 or 204 is ignored, while 205 is stored and marks the object dirty.
        /// </summary>
        public int DECVSplitPosition2
        {
            get { return m_nDECVSplitPos2; }
            set
            {
                if (System.Math.Abs(m_nDECVSplitPos2 - value) > 4)
                {
                    m_AnyChanged = true;
                    m_nDECVSplitPos2 = value;
                }
            }
        }
        /// <summary>
        /// Changing the layout also changes which elements Save writes in the DEC group: the
        /// step-only widths, the splitter block, or the splitter block plus the combined block.
        /// </summary>
        public DECFormLayouts DECLayout
        {
            get { return m_eDECLayout; }
            set
            {
                if (m_eDECLayout != value)
                {
                    m_eDECLayout = value;
                    m_AnyChanged = true;
                }
            }
        }
        /// <summary>
        /// Saved only for layouts other than StepConfigurator.
        /// </summary>
        public DECAcceptActions DECDefaultAcceptAction
        {
            get { return m_eDECDefaultAction; }
            set
            {
                if (m_eDECDefaultAction != value)
                {
                    m_eDECDefaultAction = value;
                    m_AnyChanged = true;
                }
            }
        }
        /// <summary>
        /// Load goes through this property and the other Splitter*Pos properties rather than their
        /// fields. That can set m_AnyChanged while reading, but Load clears the flag when it
        /// finishes.
        /// </summary>
        public int SplitterLimitsPos
        {
            get { return m_nSplitterLimitsPos; }
            set
            {
                m_AnyChanged |= m_nSplitterLimitsPos != value;
                m_nSplitterLimitsPos = value;
            }
        }
        public int SplitterQuestionsPos
        {
            get { return m_nSplitterQuestionsPos; }
            set
            {
                m_AnyChanged |= m_nSplitterQuestionsPos != value;
                m_nSplitterQuestionsPos = value;
            }
        }
        public int SplitterTopPos
        {
            get { return m_nSplitterTopPos; }
            set
            {
                m_AnyChanged |= m_nSplitterTopPos != value;
                m_nSplitterTopPos = value;
            }
        }
        public int SplitterRenderControlPos
        {
            get { return m_nSplitterRenderControlPos; }
            set
            {
                m_AnyChanged |= m_nSplitterRenderControlPos != value;
                m_nSplitterRenderControlPos = value;
            }
        }
        public int SplitterContainerLimitsPos
        {
            get { return m_nSplitterContainerLimitsPos; }
            set
            {
                m_AnyChanged |= m_nSplitterContainerLimitsPos != value;
                m_nSplitterContainerLimitsPos = value;
            }
        }
        public int SplitterContainerTopPos
        {
            get { return m_nSplitterContainerTopPos; }
            set
            {
                m_AnyChanged |= m_nSplitterContainerTopPos != value;
                m_nSplitterContainerTopPos = value;
            }
        }

        /// <summary>
        /// The comparison is an exact double comparison, so any tiny difference marks the object
        /// dirty. Because NaN never equals itself, assigning NaN marks the object dirty every time.
        /// </summary>
        public double CombinedDrawingHeight
        {
            get { return m_dCombinedDrawingHeight; }
            set
            {
                if (m_dCombinedDrawingHeight != value)
                {
                    m_AnyChanged = true;
                    m_dCombinedDrawingHeight = value;
                }
            }
        }

        public double CombinedAnswersHeight
        {
            get { return m_dCombinedAnswersHeight; }
            set
            {
                if (m_dCombinedAnswersHeight != value)
                {
                    m_AnyChanged = true;
                    m_dCombinedAnswersHeight = value;
                }
            }
        }

        public double CombinedTabsHeight
        {
            get { return m_dCombinedTabsHeight; }
            set
            {
                if (m_dCombinedTabsHeight != value)
                {
                    m_AnyChanged = true;
                    m_dCombinedTabsHeight = value;
                }
            }
        }

        /// <summary>
        /// Backed by m_bCombinedDisplayTabs and stored under the CombinedDisplayTabs element. It is
        /// saved only for the CombinedProductSelectionAndDEC layout.
        /// </summary>
        public bool CombinedShowTabs
        {
            get { return m_bCombinedDisplayTabs; }
            set
            {
                if (m_bCombinedDisplayTabs != value)
                {
                    m_AnyChanged = true;
                    m_bCombinedDisplayTabs = value;
                }
            }
        }

        /// <summary>
        /// Saved for both the StepConfigurator and the CombinedProductSelectionAndDEC layouts, so
        /// it survives a switch between them.
        /// </summary>
        public double CombinedLeftSideWidth
        {
            get { return m_dCombinedLeftSideWidth; }
            set
            {
                if (m_dCombinedLeftSideWidth != value)
                {
                    m_AnyChanged = true;
                    m_dCombinedLeftSideWidth = value;
                }
            }
        }

        public double CombinedRightSideWidth
        {
            get { return m_dCombinedRightSideWidth; }
            set
            {
                if (m_dCombinedRightSideWidth != value)
                {
                    m_AnyChanged = true;
                    m_dCombinedRightSideWidth = value;
                }
            }
        }

        /// <summary>
        /// Load defaults this to true before reading. It is written only for the
        /// CombinedProductSelectionAndDEC layout, so under any other layout the stored value is
        /// dropped on Save.
        /// </summary>
        public bool PreserveConfiguratorSize
        {
            get { return m_bPreserveConfiguratorSize; }
            set
            {
                if (m_bPreserveConfiguratorSize != value)
                {
                    m_AnyChanged = true;
                    m_bPreserveConfiguratorSize = value;
                }
            }
        }

        /// <summary>
        /// Saved in the DEC group for any layout except StepConfigurator.
        /// </summary>
        public bool ShowSimpleUnitDimensions
        {
            get { return m_bShowSimpleUnitDimensions; }
            set
            {
                m_AnyChanged |= m_bShowSimpleUnitDimensions != value;
                m_bShowSimpleUnitDimensions = value;
            }
        }
        /// <summary>
        /// Its group is written only when HasRoomConfiguratorSettings is true, which Load derives
        /// from this width or the maximized flag.
        /// </summary>
        public Size RoomConfiguratorSize
        {
            get { return m_szRoomCfg; }
            set
            {
                m_AnyChanged |= !m_szRoomCfg.Equals(value);
                m_szRoomCfg = value;
            }
        }
        public int RoomConfiguratorHSplitterPos
        {
            get { return m_iRoomCfgHSplitPos; }
            set
            {
                m_AnyChanged |= m_iRoomCfgHSplitPos != value;
                m_iRoomCfgHSplitPos = value;
            }
        }
        public int RoomConfiguratorVTopSplitterPos
        {
            get { return m_iRoomCfgVTopSplitPos; }
            set
            {
                m_AnyChanged |= m_iRoomCfgVTopSplitPos != value;
                m_iRoomCfgVTopSplitPos = value;
            }
        }
        public int RoomConfiguratorVBottomSplitterPos
        {
            get { return m_iRoomCfgVBottomSplitPos; }
            set
            {
                m_AnyChanged |= m_iRoomCfgVBottomSplitPos != value;
                m_iRoomCfgVBottomSplitPos = value;
            }
        }
        public bool RoomConfiguratorMaximized
        {
            get { return m_RoomCfgMaximized; }
            set
            {
                m_AnyChanged |= m_RoomCfgMaximized != value;
                m_RoomCfgMaximized = value;
            }
        }

        /// <summary>
        /// Auto-property, reset by Load and then derived from the size width and the maximized
        /// flag, the same way as the other forms.
        /// </summary>
        public bool HasSideBySideStackingRulesFormSettings { get; set; }

        public Size SideBySideStackingRulesFormSize
        {
            get { return m_szSideBySideStackingRulesFormSize; }
            set
            {
                m_AnyChanged |= !m_szSideBySideStackingRulesFormSize.Equals(value);
                m_szSideBySideStackingRulesFormSize = value;
            }
        }

        public bool SideBySideStackingRulesFormMaximized
        {
            get { return m_bSideBySideStackingRulesFormMaximized; }
            set
            {
                m_AnyChanged |= m_bSideBySideStackingRulesFormMaximized != value;
                m_bSideBySideStackingRulesFormMaximized = value;
            }
        }

        /// <summary>
        /// Read by Load in any DEC group, but written only for the CombinedProductSelectionAndDEC
        /// layout.
        /// </summary>
        public bool HidePreferencesThatDoNotApply
        {
            get { return m_bHidePreferencesThatDoNotApply; }
            set
            {
                m_AnyChanged |= m_bHidePreferencesThatDoNotApply != value;
                m_bHidePreferencesThatDoNotApply = value;
            }
        }

        /// <summary>
        /// Resets the presence flags, layout and accept action, then overlays values from the file
        /// if it exists. Unrecognised groups and elements are skipped. Fields not in the file,
        /// other than the ones reset here, keep their current values. For a repeated element, the
        /// last one read wins. Any exception is swallowed. An exception before the flag derivation
        /// leaves all Has* flags false and any values read so far in place. In every case the dirty
        /// flag ends up cleared.
        /// </summary>
        public void Load()
        {
            // Cleared first, so a file that fails to load reports no stored settings for any form.
            m_HasAddSettings = false;
            m_HasDECSettings = false;
            m_HasRoomCfgSettings = false;
            m_HasWrapSettings = false;
            HasSideBySideStackingRulesFormSettings = false;
            // Reset so a file without these elements does not carry over values from an earlier
            // Load or a setter call.
            m_eDECLayout = DECFormLayouts.Unknown;
            m_eDECDefaultAction = DECAcceptActions.Unknown;
            // The default applied when the DEC group lacks the PreserveConfiguratorSize element.
            m_bPreserveConfiguratorSize = true;
            HasStepSettings = false;
            // The invariant culture keeps parsing independent of the user's locale, matching the
            // way Save formats numbers. Example: "0.35" reads as 0.35 even where a comma is the
            // decimal separator.
            IFormatProvider culture = CultureInfo.InvariantCulture;

            try
            {
                // Check if this file exists :
                if (File.Exists(m_sFullPath))
                {
                    // Create the document and load the file
                    XmlDocument doc = new XmlDocument();
                    // A malformed file throws here. The empty catch below absorbs it, leaving the
                    // reset flags and the constructor or earlier values.
                    doc.Load(m_sFullPath);

                    // Get all the nodes of root

                    string sValue;
                    // The root element's name is not checked, so any root with recognised child
                    // groups is read.
                    foreach (XmlNode gnode in doc.DocumentElement.ChildNodes)
                    {
                        // Skips comments, whitespace and other non-element nodes at group level.
                        if (gnode.NodeType != XmlNodeType.Element)
                            continue;

                        // Check the group
                        switch (gnode.Name)
                        {
                            case "DEC":
                                // Non-element children, such as comments, have names like
                                // "#comment" that match no case, so they are ignored without a
                                // type check.
                                foreach (XmlNode node in gnode.ChildNodes)
                                {
                                    sValue = node.InnerText;
                                    switch (node.Name)
                                    {
                                        case "Width":
                                            // Convert.ToInt32 throws on non-numeric or
                                            // out-of-range text. That aborts the whole remaining
                                            // Load, including the Has* derivation.
                                            m_szDEC.Width = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Height":
                                            m_szDEC.Height = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "VSplitter":
                                            m_nDECVSplitPos = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "HSplitter":
                                            m_nDECHSplitPos = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "VSplitter2New":
                                            m_nDECVSplitPos2 = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "HSplitter2":
                                            m_nDECHSplitPos2 = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "DECLayout":
                                            // int.Parse here uses the current culture, not the
                                            // invariant one. The cast accepts any integer,
                                            // including one with no named member.
                                            m_eDECLayout = (DECFormLayouts)int.Parse(sValue);
                                            break;
                                        case "DECDefaultAcceptAction":
                                            m_eDECDefaultAction = (DECAcceptActions)int.Parse(sValue);
                                            break;
                                        case "Maximized":
                                            // Convert.ToBoolean on a string accepts "True" or
                                            // "False" without regard to case, which matches what
                                            // bool.ToString writes in Save.
                                            m_DECMaximized = Convert.ToBoolean(sValue, culture);
                                            break;
                                        case "SplitterLimitsPos":
                                            // Set through the property, which may mark the object
                                            // dirty; the flag is cleared again at the end of Load.
                                            SplitterLimitsPos = int.Parse(sValue, culture);
                                            break;
                                        case "SplitterQuestionsPos":
                                            SplitterQuestionsPos = int.Parse(sValue, culture);
                                            break;
                                        case "SplitterTopPos":
                                            SplitterTopPos = int.Parse(sValue, culture);
                                            break;
                                        case "SplitterRenderControlPos":
                                            SplitterRenderControlPos = int.Parse(sValue, culture);
                                            break;
                                        case "SplitterContainerTopPos":
                                            SplitterContainerTopPos = int.Parse(sValue, culture);
                                            break;
                                        case "SplitterContainerLimitsPos":
                                            SplitterContainerLimitsPos = int.Parse(sValue, culture);
                                            break;
                                        case "UpdatePreferencesOnAccept":
                                            {
                                                // Set through the property as well. Boolean.Parse
                                                // throws on anything other than true or false text.
                                                UpdatePreferencesOnAccept = Boolean.Parse(sValue);
                                                break;
                                            }
                                        // Simple/Detail unit dimension display preference
                                        case ELEMENT_NAME_SHOW_SIMPLE_UNIT_DIMENSIONS:
                                            m_bShowSimpleUnitDimensions = Convert.ToBoolean(sValue, culture);
                                            break;
                                        case ELEMENT_NAME_COMBINED_DRAWING_HEIGHT:
                                            // Parsed with the invariant culture to match Save,
                                            // which writes doubles with
                                            // CultureInfo.InvariantCulture.
                                            this.m_dCombinedDrawingHeight = Convert.ToDouble(sValue, CultureInfo.InvariantCulture);
                                            break;
                                        case ELEMENT_NAME_COMBINED_ANSWERS_HEIGHT:
                                            this.m_dCombinedAnswersHeight = Convert.ToDouble(sValue, CultureInfo.InvariantCulture);
                                            break;
                                        case ELEMENT_NAME_COMBINED_TABS_HEIGHT:
                                            this.m_dCombinedTabsHeight = Convert.ToDouble(sValue, CultureInfo.InvariantCulture);
                                            break;
                                        case ELEMENT_NAME_COMBINED_DISPLAY_TABS:
                                            // Boolean.Parse throws on text that is not true or
                                            // false, which ends Load early.
                                            this.m_bCombinedDisplayTabs = Boolean.Parse(sValue);
                                            break;
                                        case ELEMENT_NAME_COMBINED_LEFT_SIDE_WIDTH:
                                            this.m_dCombinedLeftSideWidth = Convert.ToDouble(sValue, CultureInfo.InvariantCulture);
                                            break;
                                        case ELEMENT_NAME_COMBINED_RIGHT_SIDE_WIDTH:
                                            this.m_dCombinedRightSideWidth = Convert.ToDouble(sValue, CultureInfo.InvariantCulture);
                                            break;
                                        case ELEMENT_NAME_PRESERVE_CONFIGURATOR_SIZE:
                                            // Overrides the default of true set at the start of
                                            // Load.
                                            this.m_bPreserveConfiguratorSize = Boolean.Parse(sValue);
                                            break;

                                        case ELEMENT_NAME_HIDE_PREFERENCES_THAT_DO_NOT_APPLY:
                                            this.m_bHidePreferencesThatDoNotApply = Boolean.Parse(sValue);
                                            break;
                                    }
                                }
                                break;
                            // Same element names as the DEC group, but only the four Wrap fields
                            // are read here.
                            case "Wrap":
                                foreach (XmlNode node in gnode.ChildNodes)
                                {
                                    sValue = node.InnerText;
                                    switch (node.Name)
                                    {
                                        case "Width":
                                            m_szWrap.Width = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Height":
                                            m_szWrap.Height = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "VSplitter":
                                            m_nWrapVSplitPos = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Maximized":
                                            m_WrapMaximized = Convert.ToBoolean(sValue, culture);
                                            break;
                                    }
                                }
                                break;
                            // The room configurator group has three splitters: one horizontal and
                            // two vertical.
                            case "RoomConfigurator":

                                foreach (XmlNode node in gnode.ChildNodes)
                                {
                                    sValue = node.InnerText;
                                    switch (node.Name)
                                    {
                                        case "Width":
                                            m_szRoomCfg.Width = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Height":
                                            m_szRoomCfg.Height = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "HSplitter":
                                            m_iRoomCfgHSplitPos = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "VTopSplitter":
                                            m_iRoomCfgVTopSplitPos = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "VBottomSplitter":
                                            m_iRoomCfgVBottomSplitPos = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Maximized":
                                            m_RoomCfgMaximized = Convert.ToBoolean(sValue, culture);
                                            break;
                                    }
                                }
                                break;
                            // The AddForm group uses Splitter, not VSplitter, for its single
                            // splitter position.
                            case "AddForm":
                                foreach (XmlNode node in gnode.ChildNodes)
                                {
                                    sValue = node.InnerText;
                                    switch (node.Name)
                                    {
                                        case "Width":
                                            m_szAdd.Width = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Height":
                                            m_szAdd.Height = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Splitter":
                                            m_iAddSplitPos = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Maximized":
                                            m_AddMaximized = Convert.ToBoolean(sValue, culture);
                                            break;
                                    }
                                }
                                break;
                            // Fills the side-by-side stacking rules form size, which otherwise
                            // stays at 0 by 0.
                            case "SideBySideStackingRulesForm":
                                foreach (XmlNode node in gnode.ChildNodes)
                                {
                                    sValue = node.InnerText;
                                    switch (node.Name)
                                    {
                                        case "Width":
                                            m_szSideBySideStackingRulesFormSize.Width = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Height":
                                            m_szSideBySideStackingRulesFormSize.Height = Convert.ToInt32(sValue, culture);
                                            break;
                                        case "Maximized":
                                            m_bSideBySideStackingRulesFormMaximized = Convert.ToBoolean(sValue, culture);
                                            break;
                                    }
                                }
                                break;
                        }
                    }
                }
                // A group counts as present when its form was maximized or its width is nonzero.
                // Example: Width 0, Height 600, not maximized gives false, so the next Save drops
                // that group. This also runs when the file is missing, and then uses the in-memory
                // values.
                m_HasDECSettings = m_DECMaximized || m_szDEC.Width != 0;
                // Derived from the layout alone, whatever the DEC sizes are.
                HasStepSettings = this.DECLayout == DECFormLayouts.StepConfigurator;
                m_HasWrapSettings = m_WrapMaximized || m_szWrap.Width != 0;
                m_HasRoomCfgSettings = m_RoomCfgMaximized || m_szRoomCfg.Width != 0;
                m_HasAddSettings = m_AddMaximized || m_szAdd.Width != 0;
                HasSideBySideStackingRulesFormSettings = m_bSideBySideStackingRulesFormMaximized || m_szSideBySideStackingRulesFormSize.Width != 0;
            }
            catch
            {
            }
            // Nothing to save since we just loaded all settings from file
            m_AnyChanged = false;
        }
        /// <summary>
        /// Does nothing unless something changed since the last Load or Save. Otherwise it rewrites
        /// the whole file: groups whose Has* flag is false are left out and so vanish from the
        /// file. Any write error is swallowed.
        /// </summary>
        public void Save()
        {
            if (!m_AnyChanged)
                return;

            // Cleared before writing. If the write fails, the flag stays false and a later Save
            // skips writing until another change marks the object dirty.
            m_AnyChanged = false;

            try
            {
                // Setup the encoding and write out the file
                using (XmlWriter xtw = XmlWriter.Create(m_sFullPath, XmlSettingHelper.GetSettings()))
                {
                    // Integers and booleans are written in the invariant culture so that Load's
                    // invariant parsing reads them back unchanged.
                    IFormatProvider culture = CultureInfo.InvariantCulture;

                    // Write out the root tag element
                    xtw.WriteStartDocument();
                    // Load does not check this root name; it only walks the root's children.
                    xtw.WriteStartElement("AppPreferences");
                    // The DEC group depends on m_HasDECSettings, not on the current size. A form
                    // whose size is set only after Load, with no public HasDECFormSettings = true,
                    // is not saved.
                    if (m_HasDECSettings)
                    {
                        xtw.WriteStartElement("DEC");
                        xtw.WriteElementString("Width", m_szDEC.Width.ToString(culture));
                        xtw.WriteElementString("Height", m_szDEC.Height.ToString(culture));
                        // Written as its integer value. Load reads it back with int.Parse and a
                        // cast.
                        xtw.WriteElementString("DECLayout", ((int)m_eDECLayout).ToString(culture));
                        xtw.WriteElementString("Maximized", m_DECMaximized.ToString(culture));
                        // The step layout saves only the two widths. The splitters, accept action,
                        // UpdatePreferencesOnAccept, ShowSimpleUnitDimensions and the combined
                        // block are not written, so after a reload they keep their default or
                        // in-memory values.
                        if (this.DECLayout == DECFormLayouts.StepConfigurator)
                        {
                            xtw.WriteElementString(ELEMENT_NAME_COMBINED_LEFT_SIDE_WIDTH, this.m_dCombinedLeftSideWidth.ToString(CultureInfo.InvariantCulture));
                            xtw.WriteElementString(ELEMENT_NAME_COMBINED_RIGHT_SIDE_WIDTH, this.m_dCombinedRightSideWidth.ToString(CultureInfo.InvariantCulture));
                        }
                        else
                        {
                            xtw.WriteElementString("VSplitter", m_nDECVSplitPos.ToString(culture));
                            xtw.WriteElementString("HSplitter", m_nDECHSplitPos.ToString(culture));
                            xtw.WriteElementString("VSplitter2New", m_nDECVSplitPos2.ToString(culture));
                            xtw.WriteElementString("HSplitter2", m_nDECHSplitPos2.ToString(culture));
                            xtw.WriteElementString("DECDefaultAcceptAction", ((int)m_eDECDefaultAction).ToString(culture));
                            xtw.WriteElementString("SplitterLimitsPos", SplitterLimitsPos.ToString(culture));
                            xtw.WriteElementString("SplitterQuestionsPos", SplitterQuestionsPos.ToString(culture));
                            xtw.WriteElementString("SplitterTopPos", SplitterTopPos.ToString(culture));
                            xtw.WriteElementString("SplitterRenderControlPos", SplitterRenderControlPos.ToString(culture));
                            xtw.WriteElementString("SplitterContainerTopPos", SplitterContainerTopPos.ToString(culture));
                            xtw.WriteElementString("SplitterContainerLimitsPos", SplitterContainerLimitsPos.ToString(culture));
                            // No culture is passed here, but bool.ToString gives "True" or "False"
                            // in every culture, and Boolean.Parse in Load accepts those.
                            xtw.WriteElementString("UpdatePreferencesOnAccept", UpdatePreferencesOnAccept.ToString());
                            xtw.WriteElementString(ELEMENT_NAME_SHOW_SIMPLE_UNIT_DIMENSIONS, m_bShowSimpleUnitDimensions.ToString(culture));
                            // The combined block is written only for this layout. Under any other
                            // layout the combined heights, tab flag, preserve-size flag and
                            // hide-preferences flag are dropped from the file.
                            if (m_eDECLayout == DECFormLayouts.CombinedProductSelectionAndDEC)
                            {
                                xtw.WriteElementString(ELEMENT_NAME_PRESERVE_CONFIGURATOR_SIZE, this.m_bPreserveConfiguratorSize.ToString());
                                xtw.WriteElementString(ELEMENT_NAME_COMBINED_DRAWING_HEIGHT, this.m_dCombinedDrawingHeight.ToString(CultureInfo.InvariantCulture));
                                xtw.WriteElementString(ELEMENT_NAME_COMBINED_ANSWERS_HEIGHT, this.m_dCombinedAnswersHeight.ToString(CultureInfo.InvariantCulture));
                                xtw.WriteElementString(ELEMENT_NAME_COMBINED_TABS_HEIGHT, this.m_dCombinedTabsHeight.ToString(CultureInfo.InvariantCulture));
                                xtw.WriteElementString(ELEMENT_NAME_COMBINED_DISPLAY_TABS, this.m_bCombinedDisplayTabs.ToString());
                                xtw.WriteElementString(ELEMENT_NAME_COMBINED_LEFT_SIDE_WIDTH, this.m_dCombinedLeftSideWidth.ToString(CultureInfo.InvariantCulture));
                                xtw.WriteElementString(ELEMENT_NAME_COMBINED_RIGHT_SIDE_WIDTH, this.m_dCombinedRightSideWidth.ToString(CultureInfo.InvariantCulture));
                                xtw.WriteElementString(ELEMENT_NAME_HIDE_PREFERENCES_THAT_DO_NOT_APPLY, this.m_bHidePreferencesThatDoNotApply.ToString());
                            }
                        }
                        xtw.WriteEndElement();
                    }
                    // Wrap form settings are written when m_HasWrapSettings is true, with the same
                    // element names that Load's Wrap case expects.
                    if (m_HasWrapSettings)
                    {
                        xtw.WriteStartElement("Wrap");
                        xtw.WriteElementString("Width", m_szWrap.Width.ToString(culture));
                        xtw.WriteElementString("Height", m_szWrap.Height.ToString(culture));
                        xtw.WriteElementString("VSplitter", m_nWrapVSplitPos.ToString(culture));
                        xtw.WriteElementString("Maximized", m_WrapMaximized.ToString(culture));
                        xtw.WriteEndElement();
                    }
                    // Element names here must stay in step with the RoomConfigurator case in Load.
                    if (m_HasRoomCfgSettings)
                    {
                        xtw.WriteStartElement("RoomConfigurator");
                        xtw.WriteElementString("Width", m_szRoomCfg.Width.ToString(culture));
                        xtw.WriteElementString("Height", m_szRoomCfg.Height.ToString(culture));
                        xtw.WriteElementString("HSplitter", m_iRoomCfgHSplitPos.ToString(culture));
                        xtw.WriteElementString("VTopSplitter", m_iRoomCfgVTopSplitPos.ToString(culture));
                        xtw.WriteElementString("VBottomSplitter", m_iRoomCfgVBottomSplitPos.ToString(culture));
                        xtw.WriteElementString("Maximized", m_RoomCfgMaximized.ToString(culture));
                        xtw.WriteEndElement();
                    }
                    // Uses Splitter, matching the AddForm case in Load.
                    if (m_HasAddSettings)
                    {
                        xtw.WriteStartElement("AddForm");
                        xtw.WriteElementString("Width", m_szAdd.Width.ToString(culture));
                        xtw.WriteElementString("Height", m_szAdd.Height.ToString(culture));
                        xtw.WriteElementString("Splitter", m_iAddSplitPos.ToString(culture));
                        xtw.WriteElementString("Maximized", m_AddMaximized.ToString(culture));
                        xtw.WriteEndElement();
                    }
                    // Uses the auto-property that Load derived from the side-by-side size and
                    // maximized flag.
                    if(this.HasSideBySideStackingRulesFormSettings)
                    {
                        xtw.WriteStartElement("SideBySideStackingRulesForm");
                        xtw.WriteElementString("Width", m_szSideBySideStackingRulesFormSize.Width.ToString(culture));
                        xtw.WriteElementString("Height", m_szSideBySideStackingRulesFormSize.Height.ToString(culture));
                        xtw.WriteElementString("Maximized", m_bSideBySideStackingRulesFormMaximized.ToString(culture));
                        xtw.WriteEndElement();
                    }
                    // Closes the root. Disposing the writer at the end of the using block flushes
                    // the document to disk.
                    xtw.WriteEndElement();
                    xtw.WriteEndDocument();
                }
            }
            catch
            {
            }
        }

    };
}
