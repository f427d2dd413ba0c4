using System;
using System.Collections.Generic;
using System.Drawing;
using WeltaRia.Data;

using System.Xml.Serialization;
using System.Threading;

namespace WeltaRia
{
    /// <summary>
    /// This is a container for the the various parameters that are passed into the OverrideQuestionMapping and OverrideDimensionMapping methods
    /// of the PluginManager.
    /// </summary>
    public class OverrideMappingParameters
    {
        /// <summary>
        /// May or may not be null but is indicates if the mapping was generated off of a question or dimension/dimensionlevel
        /// </summary>
        public QuestionOrDimensionLevel QuestionOrDimensionLevel { get; set; }

        /// <summary>
        /// Context to be set before calling any methods like windowgroup changing as these may result in other threads. Can be null
        /// </summary>
        public SynchronizationContext SynchronizationContext { get; set; }
        
        /// <summary>
        /// The source window group being copied from.  Can be null
        /// </summary>
        public AWindowGroup SourceWindowGroup { get; set; }

        /// <summary>
        /// The target window group being copied to.  Can be null
        /// </summary>
        public AWindowGroup TargetWindowGroup { get; set; }

        /// <summary>
        /// The source windowset being copied from.  Will not be null
        /// </summary>
        public AWindowset SourceWindowSet { get; set; }

        /// <summary>
        /// The target windowset being copied to.  Will not be null
        /// </summary>
        public AWindowset TargetWindowSet { get; set; }

        /// <summary>
        /// The source window being copied from.  Can be null
        /// </summary>
        public AWindow SourceWindow { get; set; }

        /// <summary>
        /// The target window being copied to. Can be null
        /// </summary>
        public AWindow TargetWindow { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the OverrideDimensionMapping
    /// of the PluginManager.
    /// </summary>
    public class OverrideMappingDimensionParameters : OverrideMappingParameters
    {
       /// <summary>
        /// A list of all of the source dimensions that are being mapped.  Can be null
       /// </summary>
        public DimensionList SourceDimensions { get; set; }

       /// <summary>
        /// A list of all of the target dimensions that are being mapped.  Can be null
       /// </summary>
        public DimensionList TargetDimensions { get; set; }

        /// <summary>
        /// A dictionary of of mappings from source dimensions to the targets.  Can be empty but cannot be null
        /// </summary>
        public Dictionary<Dimension, Dimension> OverrideMappings { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the OverrideQuestionMapping
    /// of the PluginManager.
    /// </summary>
    public class OverrideMappingQuestionParameters : OverrideMappingParameters
    {
        /// <summary>
        /// Simple Constructor initializes the override mappings. 
        /// </summary>
        public OverrideMappingQuestionParameters()
        {
            // Both maps are created here, so hooks can add entries without checking for null.
            // Setting them back to null through the setters is still possible.
            this.OverrideMappings = new Dictionary<Question, List<Question>>();
            this.OverrideGroupMappings = new Dictionary<string, string>();
        }

        /// <summary>
        /// A list of all of the source questions that are being mapped.  Can be null
        /// </summary>
        public QuestionList SourceQuestions { get; set; }

        /// <summary>
        /// A list of all of the target questions that are being mapped.  Can be null
        /// </summary>
        public QuestionList TargetQuestions { get; set; }

        /// <summary>
        /// A dictionary of of mappings from source questions to the targets.  Can be empty but cannot be null
        /// </summary>
        public Dictionary<Question, List<Question>> OverrideMappings { get; set; }

        /// <summary>
        /// A dictionary of mappings from source group names to the targets.  Can be empty but cannot be null
        /// </summary>
        public Dictionary<string, string> OverrideGroupMappings { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the UpdateSynchronizationParameters
    /// of the PluginManager.
    /// </summary>
    public class OverrideMappingDimensionAnswerParameters : OverrideMappingParameters
    {
        /// <summary>
        /// The source dimension
        /// </summary>
        public Dimension SourceDimension { get; set; }

        /// <summary>
        /// The target dimension
        /// </summary>
        public Dimension TargetDimension { get; set; }

        /// <summary>
        /// The source answer
        /// </summary>
        public Answer Answer { get; set; }

        /// <summary>
        /// Indicates if syncronization between the source and target window sets should occur
        /// </summary>
        public bool PerformSynchronization { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the UpdateSynchronizationParameters
    /// of the PluginManager.
    /// </summary>
    public class OverrideMappingQuestionAnswerParameters : OverrideMappingParameters
    {
        /// <summary>
        /// The source question
        /// </summary>
        public Question SourceQuestion { get; set; }

        /// <summary>
        /// The target question
        /// </summary>
        public Question TargetQuestion { get; set; }

        /// <summary>
        /// Answer source
        /// </summary>
        public Answer Answer { get; set; }

        /// <summary>
        /// Indicates if syncronization between the source and target window sets should occur
        /// </summary>
        public bool PerformSynchronization { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the various transformation methods
    /// of the PluginManager.
    /// </summary>
    public class TransformationParameters
    {
        /// <summary>
        /// Indicates the source window group
        /// </summary>
        public AWindowGroup SourceWindowGroup { get; set; }

        /// <summary>
        /// Indicates the target window group
        /// </summary>
        public AWindowGroup TargetWindowGroup { get; set; }

        /// <summary>
        /// Never set by ParadigmPlus, It is used for plugins to store stuff between methods.
        /// </summary>
        public object State { get; set; }
    }

    /// <summary>
    /// This is a container for the variables that are passed into
    /// the CalculateTransformationMapping DirectMainForm method.
    /// </summary>
    public class CalculateTransformationMappingArguments
    {
        #region Properties

        /// <summary>
        /// Gets or sets the source window group.
        /// </summary>
        /// <value>
        /// The source window group.
        /// </value>
        public AWindowGroup SourceWindowGroup { get; set; }

        /// <summary>
        /// Gets or sets the window set mapping.
        /// </summary>
        /// <value>
        /// The window set mapping.
        /// </value>
        public Dictionary<AWindowset, TransformationMapping> WindowsetMapping { get; set; }

        /// <summary>
        /// Gets or sets the brands.
        /// </summary>
        /// <value>
        /// The brands.
        /// </value>
        public ZALDETIA.CommonLibrary.Brands.BrandList Brands { get; set; }

        /// <summary>
        /// Indicates whether a transformation is taking place or only the mapping should occur.
        /// </summary>
        /// <value>
        /// <c>true</c> if [do transformation]; otherwise, <c>false</c>.
        /// </value>
        public bool DoTransformation { get; set; }

        #endregion
    }

    /// <summary>
    /// This is a container for the various parameters that are passed into the StackingBeforeCopyQuestions DirectMainForm method.
    /// </summary>
    public class StackingBeforeCopyQuestionsParameters
    {
        #region Variables

        private AWindowset m_oNewWS = null;
        private AWindowset m_oLowerWS = null;
        private AWindowGroup m_oWG = null;
        private Mull m_oNewMull = null;
        private bool m_ChangeUnit = false;

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="StackingBeforeCopyQuestionsParameters"></see> class.
        /// </summary>
        /// <param name="BSRDP">The bsrdp.</param>
        public StackingBeforeCopyQuestionsParameters(BeforeStackingRulesDisplayedParameters BSRDP)
        {
            // This copies from the displayed-rules parameters, so any options a hook changed
            // there, such as ChangeUnit and side-by-side, carry over here.
            m_ChangeUnit = BSRDP.ChangeUnit;
            m_oNewMull = BSRDP.NewMull;
            m_oWG = BSRDP.WindowGroup;
            m_oLowerWS = BSRDP.LowerWindowset;
            m_oNewWS = BSRDP.NewWindowSet;
            AddingSideBySide = BSRDP.AddingSideBySide;
            // The lists are copied, not shared, so edits made to them here do not reach the
            // originating parameters object.
            SelectedMullingSites = new MullingSiteList(BSRDP.SelectedMullingSites);
            NewMulls = new MullList(BSRDP.NewMulls);
            UpperWindowset = BSRDP.UpperWindowset;
            // This is always false on this path. Only the explicit constructor can mark the
            // addition as coming from EDI.
            AddingFromEDI = false;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="StackingBeforeCopyQuestionsParameters">StackingBeforeCopyQuestionsParameters</see> class.
        /// </summary>
        /// <param name="NewWS">The new ws.</param>
        /// <param name="NewMull">The new mull.</param>
        /// <param name="WGroup">The w group.</param>
        /// <param name="LowerWS">The lower ws.</param>
        /// <param name="EDIFlag">if set to <c>true</c> [EDI flag].</param>
        public StackingBeforeCopyQuestionsParameters(AWindowset NewWS, Mull NewMull, AWindowGroup WGroup, AWindowset LowerWS, bool EDIFlag)
        {
            m_oNewWS = NewWS;
            m_oNewMull = NewMull;
            m_oWG = WGroup;
            m_oLowerWS = LowerWS;
            m_ChangeUnit = false;
            AddingSideBySide = false;
            UpperWindowset = null;
            AddingFromEDI = EDIFlag;
            // The list is always created, holding the mull only when it is non-null, so NewMulls
            // is never null.
            NewMulls = new MullList(1);
            if (m_oNewMull != null)
            {
                NewMulls.Add(m_oNewMull);
            }
            
            SelectedMullingSites = new MullingSiteList(1);
            // Unlike the displayed-rules constructor, this one guards against a missing lower
            // windowset or stack range and then leaves the site list empty.
            if(LowerWS != null && LowerWS.StackRange != null)
            {
                // The site spans the lower windowset's stack range. Its width is EndX minus
                // StartX, so 100 to 350 gives 250.
                MullingSite m = MullingSite.ConstructForTopSide(LowerWS, LowerWS.StackRange.StartX, LowerWS.StackRange.EndX - LowerWS.StackRange.StartX, new GenerateMullingSitesParameters(m_oWG));
                if (m != null)
                {
                    SelectedMullingSites.Add(m);
                }
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets a value indicating whether [adding from EDI].
        /// </summary>
        /// <value>
        ///   <c>true</c> if [adding from EDI]; otherwise, <c>false</c>.
        /// </value>
        public bool AddingFromEDI { get; private set; }

        /// <summary>
        /// Gets a value indicating whether adding side by side is occurring
        /// </summary>
        /// <value><c>true</c> if [adding side by side]; otherwise, <c>false</c>.</value>
        public bool AddingSideBySide { get; private set; }

        /// <summary>
        /// Gets the selected mulling sites list
        /// </summary>
        /// <value>The mulling sites.</value>
        public MullingSiteList SelectedMullingSites { get; private set; }

        /// <summary>
        /// Gets the new mulls list
        /// </summary>
        /// <value>The new mulls.</value>
        public MullList NewMulls { get; private set; }

        /// <summary>
        /// Gets the upper windowset. (null unless adding side by side is occurring)
        /// </summary>
        /// <value>The upper windowset.</value>
        public AWindowset UpperWindowset { get; private set; }

        /// <summary>
        /// Gets a value indicating whether [change unit].
        /// </summary>
        /// <value><c>true</c> if [change unit]; otherwise, <c>false</c>.</value>
        public bool ChangeUnit
        {
            get
            {
                return m_ChangeUnit;
            }
        }

        /// <summary>
        /// Gets the new mull.
        /// </summary>
        public Mull NewMull
        {
            get
            {
                return m_oNewMull;
            }
        }


        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup
        {
            get
            {
                return m_oWG;
            }
        }

        /// <summary>
        /// Gets the lower windowset.
        /// </summary>
        public AWindowset LowerWindowset
        {
            get
            {
                return m_oLowerWS;
            }
        }

        /// <summary>
        /// Gets the new window set.
        /// </summary>
        public AWindowset NewWindowSet
        {
            get
            {
                return m_oNewWS;
            }
        }

        #endregion
    }

    /// <summary>
    /// This is a container for the various variables that are passed into the BeforeStackingRulesDisplayed DirectMainForm method.
    /// </summary>
    public class BeforeStackingRulesDisplayedParameters
    {
        #region Nested Types

        /// <summary>
        /// Indicates the modes for stacking rules
        /// </summary>
        public enum StackingRulesMode
        {
            /// <summary>
            /// Regular windows to be stacked 
            /// </summary>
            NormalMull,

            /// <summary>
            /// Copied windows for a grouped unit to be stacked
            /// </summary>
            CopyAndMullGroupedUnit,

            /// <summary>
            /// Copied windows for a single unit to be stacked
            /// </summary>
            CopyAndMullSingleUnit,
            // Members the business logic names (appended).
            CopyUnit = 3,
            MultipleMulls = 4,
            Normal = 5,
            UseExistingSettings = 6,
            // Named by the configurator's screens (132).
            AddUnit = 7,
            Automatic = 8,
            ClearExistingMullRules = 9,
            CopyMullDefaultOnly = 10,
            Default = 11,
            // Named by the configurator's screens (132).
            Unknown = 12,
            // Named by 132's steps configurator (appended).
            StackWindowSetAsMulled = Default,
            StackUnitsAsMulled = CopyMullDefaultOnly
        }

        #endregion //Nested Types

        #region Variables

        private AWindowset m_oNewWS = null;
        private AWindowset m_oLowerWS = null;
        private AWindowGroup m_oWG = null;
        private Mull m_oNewMull = null;
        private bool m_ChangeUnit = false;

        private bool m_EnableCustomAlignmentStacking = false;
        private bool m_EnableOneWideStacking = false;
        private bool m_EnableMatchLowerStacking = false;

        #endregion

        #region Constructors
        
        /// <summary>
        /// Simple Constructor.
        /// </summary>
        /// <param name="NewWS">The New Window Set, which holds the Programs and Unit Alignment Preferences.</param>
        /// <param name="NewMull">The New Mull being added.</param>
        /// <param name="WGroup">The Window Group (Window Sets Group).</param>
        /// <param name="LowerWS">The Window Set Below, used for stacking.</param>
        /// <param name="ChangeFlag">A flag that tells me if we are stacking because some one changed a unit to a different unit.</param>
        public BeforeStackingRulesDisplayedParameters(AWindowset NewWS, Mull NewMull, AWindowGroup WGroup, AWindowset LowerWS, bool ChangeFlag)
            : this(NewWS, NewMull, WGroup, LowerWS, ChangeFlag, null)
        {
        }

        /// <summary>
        /// Simple Constructor.
        /// </summary>
        /// <param name="NewWS">The new Window Set, which holds the Programs and Unit Alignment Preferences.</param>
        /// <param name="NewMull">The new Mull being added.</param>
        /// <param name="WGroup">The Window Group (Window Sets Group).</param>
        /// <param name="LowerWS">The Window Set Below, used for stacking.</param>
        /// <param name="ChangeFlag">A flag that tells me if we are stacking because some one changed a unit to a different unit.</param>
        /// <param name="UpperWS">The Window Set Above, used for stacking. If not provided, the value will be determined automatically from the selected mulling sites.</param>
        public BeforeStackingRulesDisplayedParameters(AWindowset NewWS, Mull NewMull, AWindowGroup WGroup, AWindowset LowerWS, bool ChangeFlag, AWindowset UpperWS)
        {
            m_oNewWS = NewWS;
            m_oNewMull = NewMull;
            m_oWG = WGroup;
            m_oLowerWS = LowerWS;
            this.m_ChangeUnit = ChangeFlag;
            // All three stacking options start enabled. A hook may switch any of them off through
            // the setters.
            m_EnableCustomAlignmentStacking = true;
            m_EnableMatchLowerStacking = true;
            m_EnableOneWideStacking = true;
            AddingSideBySide = false;
            // Here the upper windowset is taken as given, with no inference from sites, unlike the
            // side-by-side constructor.
            UpperWindowset = UpperWS; // caller is required to provide a correct value
            // Match-upper stacking is offered only when an upper windowset was supplied.
            EnableMatchUpperStacking = UpperWS != null;
            // The list is always created, so NewMulls is never null, even when NewMull is null.
            NewMulls = new MullList(1);
            if (m_oNewMull != null)
            {
                NewMulls.Add(m_oNewMull);
            }

            // LowerWS and its StackRange are dereferenced without a check, so this constructor
            // requires both to be non-null. The site covers the stack range from StartX over a
            // width of EndX minus StartX; for example, 100 to 350 gives width 250.
            MullingSite m = MullingSite.ConstructForTopSide(LowerWS, LowerWS.StackRange.StartX, LowerWS.StackRange.EndX - LowerWS.StackRange.StartX, new GenerateMullingSitesParameters(m_oWG));
            SelectedMullingSites = new MullingSiteList(1);
            // The site factory may return null, in which case SelectedMullingSites stays empty
            // rather than holding null.
            if (m!= null)
            {
                SelectedMullingSites.Add(m);
            }
        }

        /// <summary>
        /// Simple Constructor.
        /// </summary>
        /// <param name="NewWS">The New Window Set, which holds the Programs and Unit Alignment Preferences.</param>
        /// <param name="NewMulls">The New Mulls being added.</param>
        /// <param name="SelectedSites">The selected mulling sites where the mulls are being placed.</param>
        /// <param name="WGroup">The Window Group (Window Sets Group).</param>
        /// <param name="ChangeFlag">A flag that tells me if we are stacking because some one changed a unit to a different unit.</param>
        public BeforeStackingRulesDisplayedParameters(AWindowset NewWS, MullList NewMulls, MullingSiteList SelectedSites, AWindowGroup WGroup, bool ChangeFlag)
            : this(NewWS, NewMulls, SelectedSites, WGroup, ChangeFlag, null)
        {
        }

        /// <summary>
        /// Simple Constructor.
        /// </summary>
        /// <param name="NewWS">The New Window Set, which holds the Programs and Unit Alignment Preferences.</param>
        /// <param name="NewMulls">The New Mulls being added.</param>
        /// <param name="SelectedSites">The selected mulling sites where the mulls are being placed.</param>
        /// <param name="WGroup">The Window Group (Window Sets Group).</param>
        /// <param name="ChangeFlag">A flag that tells me if we are stacking because some one changed a unit to a different unit.</param>
        /// <param name="copiedWindowset">The windowset that is or was copied from.</param>
        public BeforeStackingRulesDisplayedParameters(AWindowset NewWS, MullList NewMulls, MullingSiteList SelectedSites, AWindowGroup WGroup, bool ChangeFlag, AWindowset copiedWindowset)
        {
            // This constructor is the side-by-side path. Lower and upper windowsets are not passed
            // in but inferred from the selected sites below.
            m_oNewWS = NewWS;
            // The sites and mulls are copied into new lists, so later changes to the caller's
            // lists do not alter this object.
            SelectedMullingSites = new MullingSiteList(SelectedSites);
            this.NewMulls = new MullList(NewMulls);
            // The first new mull becomes NewMull. With an empty list NewMull stays null, while
            // NewMulls is still an empty, non-null list.
            if (NewMulls.Count != 0)
            {
                m_oNewMull = NewMulls[0];
            }
            m_oWG = WGroup;
            m_ChangeUnit = ChangeFlag;
            m_EnableCustomAlignmentStacking = true;
            m_EnableMatchLowerStacking = true;
            m_EnableOneWideStacking = true;
            // This is always true on this path. The single-mull constructors set it to false.
            AddingSideBySide = true;
            CopiedWindowset = copiedWindowset;

            // Bottom and top sites are counted separately, so the inferred neighbour can be
            // discarded when more than one site is on a side.
            int lowerCount = 0;
            int upperCount = 0;

            foreach (MullingSite m in SelectedSites)
            {
                // A bottom site marks the windowset to stack on. It is taken as the lower
                // windowset only when the site spans that windowset's full width, meaning its
                // start and width match exactly.
                if (m.Side == MullingSides.Bottom)
                {
                    lowerCount++;
                    // Only the first full-width bottom site wins. Later matches are ignored
                    // because the field is no longer null.
                    if (m_oLowerWS == null && m.DrawingRectangle.StartX == m.WindowSet.StartX && m.DrawingRectangle.Width == m.WindowSet.Width)
                    {
                        m_oLowerWS = m.WindowSet;
                    }
                }
                else if (m.Side == MullingSides.Top)
                {
                    upperCount++;
                    // This mirrors the bottom case. The first top site spanning its windowset's
                    // full width becomes the upper windowset.
                    if (UpperWindowset == null && m.DrawingRectangle.StartX == m.WindowSet.StartX && m.DrawingRectangle.Width == m.WindowSet.Width)
                    {
                        UpperWindowset = m.WindowSet;
                    }
                }
            }

            // Stacking against one neighbour is only meaningful when exactly one site lies on that
            // side. Zero or several bottom sites leave the lower windowset null, even if one
            // matched.
            if (lowerCount != 1)
            {
                m_oLowerWS = null;
            }

            // The same single-site rule applies on the top side.
            if (upperCount!=1)
            {
                UpperWindowset = null;
            }
            // This is set last, after the upper windowset is final. Matching the upper windowset
            // is therefore offered only when exactly one full-width top site was found.
            EnableMatchUpperStacking = UpperWindowset != null;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets a value indicating whether [adding side by side].
        /// </summary>
        /// <value><c>true</c> if [adding side by side]; otherwise, <c>false</c>.</value>
        public bool AddingSideBySide { get; private set; }

        /// <summary>
        /// Gets the selected mulling sites list
        /// </summary>
        /// <value>The mulling sites.</value>
        public MullingSiteList SelectedMullingSites { get; private set; }

        /// <summary>
        /// Gets the list of new mulls
        /// </summary>
        /// <value>The type of the new mull.</value>
        public MullList NewMulls { get; private set; }

        /// <summary>
        /// Gets the upper windowset. (null unless adding side by side is occurring)
        /// </summary>
        /// <value>The upper windowset.</value>
        public AWindowset UpperWindowset { get; private set; }

        /// <summary>
        /// Gets or sets whether the stack with the windows of the upper windowset is enabled
        /// </summary>
        public bool EnableMatchUpperStacking { get; set; }

        /// <summary>
        /// Gets a value indicating whether [change unit].
        /// </summary>
        /// <value><c>true</c> if [change unit]; otherwise, <c>false</c>.</value>
        public bool ChangeUnit
        {
            get
            {
                return m_ChangeUnit;
            }
        }

        /// <summary>
        /// Gets or sets whether the stack with width match without stacking for each window group option is enabled
        /// </summary>
        public bool EnableOneWideStacking
        {
            get
            {
                return m_EnableOneWideStacking;
            }
            set
            {
                m_EnableOneWideStacking = value;
            }
        }

        /// <summary>
        /// Gets or sets whether the stack with width match without any stacking option is enabled
        /// </summary>
        public bool EnableMatchLowerStacking
        {
            get
            {
                return m_EnableMatchLowerStacking;
            }
            set
            {
                m_EnableMatchLowerStacking = value;
            }
        }

        /// <summary>
        /// Gets or sets whether the custom alignment option is enabled.
        /// </summary>
        public bool EnableCustomAlignmentStacking
        {
            get
            {
                return m_EnableCustomAlignmentStacking;
            }
            set
            {
                m_EnableCustomAlignmentStacking = value;
            }
        }

        /// <summary>
        /// If the windowset.AllowCenterStack variable should be set, it will be set with this value
        /// </summary>
        public bool AllowCenterStack
        {
            // These properties write straight through to the new windowset. A hook setting them
            // changes that windowset, not a copy, and they require NewWindowSet to be non-null.
            get
            {
                return m_oNewWS.AllowCenterStack;
            }
            set
            {
               m_oNewWS.AllowCenterStack = value;
            }
        }

        /// <summary>
        /// if the windowset.CenterStacked variable should be set, it will be set with this value
        /// </summary>
        public bool CenterStacked
        {
            get
            {
                return m_oNewWS.CenterStacked;
            }
            set
            {
                m_oNewWS.CenterStacked = value;
            }
        }

        /// <summary>
        /// If the windowset.StackingType variable should be set, it will be set with this value
        /// </summary>
        public StackingTypes StackingType
        {
            // As above, the stacking type is read from and written to the new windowset directly.
            get
            {
                return m_oNewWS.StackingType;
            }
            set
            {
                m_oNewWS.StackingType = value;
            }
        }

        /// <summary>
        /// Gets the new mull.
        /// </summary>
        public Mull NewMull
        {
            get
            {
                return m_oNewMull;
            }
        }


        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup
        {
            get
            {
                return m_oWG;
            }
        }

        /// <summary>
        /// Gets the lower windowset.
        /// </summary>
        public AWindowset LowerWindowset
        {
            get
            {
                return m_oLowerWS;
            }
        }

        /// <summary>
        /// Gets the new window set.
        /// </summary>
        public AWindowset NewWindowSet
        {
            get
            {
                return m_oNewWS;
            }
        }

        /// <summary>
        /// Gets the copied windowset.
        /// </summary>
        public AWindowset CopiedWindowset { get; private set; }

        /// <summary>
        /// Gets or sets what mode the stacking rules were invoked.  Use this to determine why the stacking rules form was invoked
        /// </summary>
        public StackingRulesMode Mode
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets the source window used for copying.
        /// </summary>
        /// <value>
        /// The source window.
        /// </value>
        public AWindow SourceWindow
        {
            get;
            set;
        }

        #endregion
    }

    /// <summary>
    /// This is a container for the various parameters that are passed into the BeforeApplyStackingPoints DirectMainForm method.
    /// </summary>
    public class BeforeApplyStackingPointsParameters
    {
        #region Variables

        private AWindowGroup m_oWG;
        private AWindowset m_oLowerWS;
        private AWindowset m_oUpperWS;
        private Mull m_oM;
        private PointList m_lPoints;
        private PointMakerList m_lMakers;
        private string m_sCancelMessage;
        
        #endregion

        #region Constructors

        /// <summary>
        /// Simple Constructor.
        /// </summary>
        /// <param name="WG">The Window Group (Window Sets Group).</param>
        /// <param name="LowerWS">The Window Set below.</param>
        /// <param name="UpperWS">The Window Set above.</param>
        /// <param name="M">The Mull.</param>
        /// <param name="Points">The Stacking Points found.</param>
        /// <param name="Makers">The Stacking Point Markers.</param>
        public BeforeApplyStackingPointsParameters(AWindowGroup WG, AWindowset LowerWS, AWindowset UpperWS, Mull M, PointList Points, PointMakerList Makers)
        {
            m_oWG = WG;
            m_oLowerWS = LowerWS;
            m_oUpperWS = UpperWS;
            m_oM = M;
            // The caller's lists are stored by reference, so a hook editing them in place changes
            // the caller's data. Replacing them through the setters swaps the whole list.
            m_lPoints = Points;
            m_lMakers = Makers;
            // There is no cancel message until a hook sets one.
            m_sCancelMessage = null;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the cancel message
        /// </summary>
        /// <value>The cancel message.</value>
        public string CancelMessage
        {
            get
            {
                return m_sCancelMessage;
            }
            set
            {
                m_sCancelMessage = value;
            }
        }

        /// <summary>
        /// Gets or sets the point makers.
        /// </summary>
        public PointMakerList PointMakers
        {
            get
            {
                return m_lMakers;
            }
            set
            {
                m_lMakers = value;
            }
        }

        /// <summary>
        /// Gets or sets the stacking points.
        /// </summary>
        public PointList StackingPoints
        {
            get
            {
                return m_lPoints;
            }
            set
            {
                m_lPoints = value;
            }
        }

        /// <summary>
        /// Gets the mull.
        /// </summary>
        public Mull Mull
        {
            get
            {
                return m_oM;
            }
        }

        /// <summary>
        /// Gets the upper window set.
        /// </summary>
        public AWindowset UpperWindowset
        {
            get
            {
                return m_oUpperWS;
            }
        }

        /// <summary>
        /// Gets the lower window set.
        /// </summary>
        public AWindowset LowerWindowset
        {
            get
            {
                return m_oLowerWS;
            }
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup
        {
            get
            {
                return m_oWG;
            }
        }

        #endregion
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the GetDimensionPreviewMinMaxValuesParameters method
    /// of the PluginManager.
    /// </summary>
    public class GetDimensionPreviewMinMaxValuesParameters
    {
        /// <summary>
        /// Minimum value
        /// </summary>
        public float MinVal { get; set; }

        /// <summary>
        /// Maximum value
        /// </summary>
        public float MaxVal { get; set; }

        /// <summary>
        /// If set el limits for the xml must be between minval and maxval
        /// </summary>
        public bool MinValCodedLimitation { get; set; }

        /// <summary>
        /// If set el limits for the xml must be between minval and maxval
        /// </summary>
        public bool MaxValCodedLimitation { get; set; }
        
        /// <summary>
        /// This is an optional parameter, do not expect it to be valid
        /// </summary>
        public QASnapshotList QASnapShots { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the GenerateMullingSites DirectMainForm method.
    /// </summary>
    public class GenerateMullingSitesParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="GenerateMullingSitesParameters"></see> class.
        /// </summary>
        /// <param name="WG">The WG.</param>
        public GenerateMullingSitesParameters(AWindowGroup WG)
        {
            WindowGroup = WG;
            WindowSetToCopy = null;
            WindowToCopy = null;
            SiteThickness = 3.0f; //mm
            MinimumLengthForDisplay = 6.0f; //mm
            MinimumAlignedWithGap = 6.0f; //mm
            // The lower and upper clamps are locals, so they apply only while this constructor
            // sizes the site thickness. The copy constructor and later property sets are never
            // clamped.
            float minimumThickness = 0.5f; //mm (used as the minimum possible thickness)
            float maximumThickness = 5f; //mm (used as the maximum possible thickness)
            // The default tolerance is 0.00001, used for comparing line positions held as floats.
            // The inch branch below replaces it with 0.01.
            LineEqualityTolerance = 0.00001f;
            // Under an inch backend, every millimetre default above is multiplied by 25.4 before
            // the extent check, so the bounds and the thickness stay in one unit. For example, a
            // thickness of 3 becomes 76.2, the lower clamp 12.7 and the upper clamp 127.
            if (WindowGroup.DataAccess.BackendMeasurementType == ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes.Imperial)
            {
                SiteThickness *= 25.4f; //convert thickness to inches
                MinimumLengthForDisplay *= 25.4f;//convert length to inches
                MinimumAlignedWithGap *= 25.4f; //convert gap to inches
                minimumThickness *= 25.4f;  //convert minimum to inches
                maximumThickness *= 25.4f; //convert maximum to inches
                //because we are using INCHES, LineEqualityTolerance must be the same as the drawing tolerance of .01"
                LineEqualityTolerance = .01f;
            }
            // Setup the default site thickness.
            if (WindowGroup.WindowSets.Count != 0)
            {
                // The bounding box is seeded from the first windowset rather than from zero or
                // infinity, so groups that do not start at the origin still get their true extent.
                float MinX = WindowGroup.WindowSets[0].StartX;
                float MinY = WindowGroup.WindowSets[0].StartY;
                float MaxX = WindowGroup.WindowSets[0].EndX;
                float MaxY = WindowGroup.WindowSets[0].EndY;
                for (int x = 1; x < WindowGroup.WindowSets.Count; x++)
                {
                    AWindowset oWS = WindowGroup.WindowSets[x];
                    MinX = Math.Min(MinX, oWS.StartX);
                    MinY = Math.Min(MinY, oWS.StartY);
                    MaxX = Math.Max(MaxX, oWS.EndX);
                    MaxY = Math.Max(MaxY, oWS.EndY);
                }
                // The larger side of the bounding box drives sizing, so a long, narrow group is
                // scaled by its long side.
                float DrawingWidth = MaxX - MinX, DrawingDepth = MaxY - MinY;
                double DrawingLarger = Math.Max(DrawingWidth, DrawingDepth);
                // Drawings smaller than ten site thicknesses get a thinner site, one tenth of the
                // extent, so markers do not swamp the drawing. For example, in mm an extent of 20
                // gives 2, and an extent of 4 gives 0.4, which is raised to the 0.5 floor.
                if (DrawingLarger < SiteThickness * 10f)
                {
                    // The division is done in double and then narrowed back to float for the
                    // property.
                    SiteThickness = (float)(DrawingLarger / 10f);
                    if (SiteThickness < minimumThickness)
                    {
                        SiteThickness = minimumThickness;
                    }
                }
                else if (DrawingLarger > SiteThickness * 40f)
                {
                    SiteThickness = (float)(DrawingLarger / 40f);
                    if (SiteThickness > maximumThickness)
                    {
                        SiteThickness = maximumThickness;
                    }
                }
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="GenerateMullingSitesParameters"></see> class.
        /// </summary>
        /// <param name="CopyFrom">The copy from.</param>
        public GenerateMullingSitesParameters(GenerateMullingSitesParameters CopyFrom)
        {
            // This copies every stored value field by field, including the already-sized
            // thickness, so a copy never re-measures the group. The window group and copy targets
            // are shared references, not cloned.
            this.MinimumAlignedWithGap = CopyFrom.MinimumAlignedWithGap;
            this.MinimumLengthForDisplay = CopyFrom.MinimumLengthForDisplay;
            this.SiteThickness = CopyFrom.SiteThickness;
            this.WindowGroup = CopyFrom.WindowGroup;
            this.WindowToCopy = CopyFrom.WindowToCopy;
            this.WindowSetToCopy = CopyFrom.WindowSetToCopy;
            this.LineEqualityTolerance = CopyFrom.LineEqualityTolerance;
        }

        /// <summary>
        /// This chains to the group constructor first, so thickness and tolerances are sized before
        /// the windowset to copy is recorded.
        /// </summary>
        public GenerateMullingSitesParameters(AWindowGroup WG, AWindowset windowset)
            : this(WG)
        {
            WindowSetToCopy = windowset;
        }

        /// <summary>
        /// This chains to the group constructor first, so thickness and tolerances are sized before
        /// the window to copy is recorded.
        /// </summary>
        public GenerateMullingSitesParameters(AWindowGroup WG, AWindow window)
            : this(WG)
        {
            WindowToCopy = window;
        }

        /// <summary>
        /// Gets or sets the site thickness.
        /// </summary>
        public float SiteThickness { get; set; }

        /// <summary>
        /// Gets or sets the minimum length for display.
        /// </summary>
        public float MinimumLengthForDisplay { get; set; }

        /// <summary>
        /// Gets or sets the minimum aligned with gap.
        /// </summary>
        public float MinimumAlignedWithGap { get; set; }
        
        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Gets or sets the tolerance used to compare if two lines are "equal", this is needed to be used when comparing floats for equality.
        /// </summary>
        /// <value>
        /// The line equality tolerance.
        /// </value>
        public float LineEqualityTolerance { get; set; }

        /// <summary>
        /// Gets or sets the windowset to copy.
        /// </summary>
        /// <value>
        /// The windowset to copy.
        /// </value>
        public AWindowset WindowSetToCopy { get; set; }

        /// <summary>
        /// Gets or sets the window to copy.
        /// </summary>
        /// <value>
        /// The window to copy.
        /// </value>
        public AWindow WindowToCopy { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the AfterRegenerateMulls DirectMainForm method.
    /// </summary>
    public class AfterRegenerateMullsParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="AfterRegenerateMullsParameters"></see> class.
        /// </summary>
        /// <param name="WG">The Window Group.</param>
        /// <param name="OldMulls">The Old Mulls.</param>
        public AfterRegenerateMullsParameters(AWindowGroup WG, MullList OldMulls)
        {
            this.WindowGroup = WG;
            this.OldMulls = OldMulls;
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Gets the old mulls.
        /// </summary>
        public MullList OldMulls { get; private set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the MullCopyWindowset DirectMainForm method.
    /// </summary>
    public class MullCopyWindowsetParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="MullCopyWindowsetParameters"></see> class.
        /// </summary>
        /// <param name="wg">The Window Group.</param>
        /// <param name="list">The Mulls being copied to.</param>
        /// <param name="sourceWindowset">The source windowset.</param>
        /// <param name="targetWindowset">The target windowset.</param>
        public MullCopyWindowsetParameters(AWindowGroup wg, List<MullingSite> list, AWindowset sourceWindowset, AWindowset targetWindowset)
        {
            this.WindowGroup = wg;
            // The caller's site list is stored by reference, not copied.
            this.MullingSites = list;
            this.SourceWindowset = sourceWindowset;
            this.TargetWindowset = targetWindowset;
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Gets the Mulls being copied to.
        /// </summary>
        public List<MullingSite> MullingSites { get; private set; }

        /// <summary>
        /// Gets or sets the obsolete copied windowset. <see cref="TargetWindowset"/>
        /// </summary>
        [Obsolete("This property is obsolete, please use TargetWindowset instead")]
        public AWindowset CopiedWindowset
        {
            // This is an alias that returns the same reference as TargetWindowset.
            get { return TargetWindowset; }
        }

        /// <summary>
        /// Gets or sets the source windowset.
        /// </summary>
        /// <value>
        /// The source windowset.
        /// </value>
        public AWindowset SourceWindowset { get; private set; }

        /// <summary>
        /// Gets or sets the target windowset.
        /// </summary>
        /// <value>
        /// The target windowset.
        /// </value>
        public AWindowset TargetWindowset { get; private set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the MullCopyWindow DirectMainForm method.
    /// </summary>
    public class MullCopyWindowParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="MullCopyWindowParameters"></see> class.
        /// </summary>
        /// <param name="wg">The Window Group.</param>
        /// <param name="list">The Mulls being copied to.</param>
        /// <param name="sourceWindow">The source window that was copied from.</param>
        /// <param name="targetWindow">The target window that was copied to.</param>
        public MullCopyWindowParameters(AWindowGroup wg, List<MullingSite> list, AWindow sourceWindow, AWindow targetWindow)
        {
            this.WindowGroup = wg;
            // The caller's site list is stored by reference, not copied.
            this.MullingSites = list;
            this.SourceWindow = sourceWindow;
            this.TargetWindow = targetWindow;
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Gets the Mulls being copied to.
        /// </summary>
        public List<MullingSite> MullingSites { get; private set; }

        /// <summary>
        /// Gets or sets the obsolete copied window. <see cref="TargetWindow"/>
        /// </summary>
        [Obsolete("This property is obsolete, please use TargetWindow instead")]
        public AWindow CopiedWindow
        {
            // This is an alias that returns the same reference as TargetWindow.
            get { return TargetWindow; }
        }

        /// <summary>
        /// Gets or sets the source window that was copied from.
        /// </summary>
        /// <value>
        /// The source window.
        /// </value>
        public AWindow SourceWindow { get; private set; }

        /// <summary>
        /// Gets or sets the target window that was copied to.
        /// </summary>
        /// <value>
        /// The target window.
        /// </value>
        public AWindow TargetWindow { get; private set; }
        
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the CanWindowBeCopied DirectMainForm method.
    /// </summary>
    public class CanWindowBeCopiedParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="CanWindowBeCopiedParameters"></see> class.
        /// </summary>
        /// <param name="wg">The WG.</param>
        /// <param name="ws">The WS.</param>
        public CanWindowBeCopiedParameters(AWindowGroup wg, AWindow ws)
        {
            this.WindowGroup = wg;
            this.CopiedWindow= ws;
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Gets the window copied.
        /// </summary>
        public AWindow CopiedWindow { get; private set; }
    }
    
    /// <summary>
    /// This is a container for the the various parameters that are passed into the BeforeRebuildWindowGroup DirectMainForm method.
    /// </summary>
    public class BeforeRebuildWindowGroupParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="BeforeRebuildWindowGroupParameters"></see> class.
        /// </summary>
        /// <param name="WG">The Window Group.</param>
        public BeforeRebuildWindowGroupParameters(AWindowGroup WG)
        {
            this.WindowGroup = WG;
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup { get; private set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the AfterRebuildWindowGroup DirectMainForm method.
    /// </summary>
    public class AfterRebuildWindowGroupParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="AfterRebuildWindowGroupParameters"></see> class.
        /// </summary>
        /// <param name="WG">The Window Group.</param>
        public AfterRebuildWindowGroupParameters(AWindowGroup WG)
        {
            this.WindowGroup = WG;
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup { get; private set; }
    }
    
    /// <summary>
    /// This is a container for the the various parameters that are passed into PluginManager.WindowsetPricingCalculation.
    /// </summary>
    public class WindowsetPricingCalculationParams
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="WindowsetPricingCalculationParams"></see> class.
        /// </summary>
        /// <param name="windowset">The windowset.</param>
        /// <param name="dimset">The dimension set.</param>
        /// <param name="PreRoundDir">The pre rounding direction.</param>
        /// <param name="PreRoundPrecis">The pre rounding precision.</param>
        /// <param name="PostRoundDir">The post rounding direction.</param>
        /// <param name="PostRoundPrecis">The post rounding precision.</param>
        /// <param name="backendName">The backend name.</param>
        public WindowsetPricingCalculationParams(AWindowset windowset, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecis, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecis, string backendName)
        {
            this.Windowset = windowset;
            this.DimensionSet = dimset;
            this.PreRoundingDirection = PreRoundDir;
            this.PreRoundingPrecision = PreRoundPrecis;
            this.PostRoundingDirection = PostRoundDir;
            this.PostRoundingPrecision = PostRoundPrecis;
            this.BackendName = backendName;
        }

        /// <summary>
        /// OBSOLETE.
        /// </summary>
        /// <param name="windowset"></param>
        /// <param name="dimset"></param>
        /// <param name="PreRoundDir"></param>
        /// <param name="PreRoundPrecis"></param>
        /// <param name="PostRoundDir"></param>
        /// <param name="PostRoundPrecis"></param>
        public WindowsetPricingCalculationParams(AWindowset windowset, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecis, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecis)
            : this(windowset, dimset, PreRoundDir, PreRoundPrecis, PostRoundDir, PostRoundPrecis, string.Empty)
        {
        }

        /// <summary>
        /// Gets or sets the windowset.
        /// </summary>
        public AWindowset Windowset { get; set; }

        /// <summary>
        /// Gets or sets the dimension set.
        /// </summary>
        public PricingVariableDimensions DimensionSet { get; set; }

        /// <summary>
        /// Gets or sets the preroudning direction.
        /// </summary>
        public RoundingDirectionsApplication PreRoundingDirection { get; set; }

        /// <summary>
        /// Gets or sets the postrounding direction.
        /// </summary>
        public RoundingDirectionsApplication PostRoundingDirection { get; set; }

        /// <summary>
        /// Gets or sets the prerounding precision.
        /// </summary>
        public float PreRoundingPrecision { get; set; }

        /// <summary>
        /// Gets or sets the postrounding precision.
        /// </summary>
        public float PostRoundingPrecision { get; set; }

        /// <summary>
        /// Gets or sets the backend.
        /// </summary>
        public string BackendName { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into PluginManager.WindowsetPricingDimensionLook.
    /// </summary>
    public class WindowsetPricingDimensionLookupParams
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="WindowsetPricingDimensionLookupParams"></see> class.
        /// </summary>
        /// <param name="windowset">The windowset.</param>
        /// <param name="dimset">The dimset.</param>
        /// <param name="bestfit">if set to <c>true</c> [bestfit].</param>
        /// <param name="rorder">The rorder.</param>
        /// <param name="code">The code.</param>
        /// <param name="groupid">The groupid.</param>
        /// <param name="bookid">The bookid.</param>
        /// <param name="dataaccess">The dataaccess.</param>
        public WindowsetPricingDimensionLookupParams(AWindowset windowset, PricingVariableDimensions dimset, bool bestfit, WeltaRia.Data.RoundFirst rorder, string code, int groupid, int bookid, WeltaRia.Data.IDataAccess dataaccess)
        {
            this.Windowset = windowset;
            this.DimensionSet = dimset;
            this.BestFit = bestfit;
            this.RoundFirst = rorder;
            this.PricingCode = code;
            this.PricingGroupID = groupid;
            this.PriceBookID = bookid;
            this.DataAccess = dataaccess;
        }

        /// <summary>
        /// Gets or sets the windowset.
        /// </summary>
        public AWindowset Windowset { get; set; }

        /// <summary>
        /// Gets or sets the dimension set.
        /// </summary>
        public PricingVariableDimensions DimensionSet { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether [best fit].
        /// </summary>
        public bool BestFit { get; set; }

        /// <summary>
        /// Gets or sets the round first.
        /// </summary>
        public WeltaRia.Data.RoundFirst RoundFirst { get; set; }

        /// <summary>
        /// Gets or sets the pricing code.
        /// </summary>
        public string PricingCode { get; set; }

        /// <summary>
        /// Gets or sets the pricing group ID.
        /// </summary>
        public int PricingGroupID { get; set; }

        /// <summary>
        /// Gets or sets the price book ID.
        /// </summary>
        public int PriceBookID { get; set; }
        
        /// <summary>
        /// Gets or sets the data access.
        /// </summary>
        public WeltaRia.Data.IDataAccess DataAccess { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the PluginManager.CalculateSKUHashCode DirectMainForm method.
    /// </summary>
    public class CalculateSKUHashCodeParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="CalculateSKUHashCodeParameters"></see> class.
        /// </summary>
        /// <param name="WG">The Window Group.</param>
        public CalculateSKUHashCodeParameters(AWindowGroup WG, ZALDETIA.CommonLibrary.StockUnits.StockUnitHashMethods HashMethod)
        {
            this.WindowGroup = WG;
            this.HashMethod = HashMethod;
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Gets the hash method.
        /// </summary>
        public ZALDETIA.CommonLibrary.StockUnits.StockUnitHashMethods HashMethod { get; private set; }
    }
    
    /// <summary>
    /// This is a container for the the various parameters that are passed into the SyncWindowSetData DirectMainForm method.
    /// </summary>
    public class SyncWindowSetDataParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SyncWindowSetDataParameters"></see> class.
        /// </summary>
        /// <param name="SourceWindowset">The Source Windowset.</param>
        /// <param name="TargetWindowset">The Target/Destination Windowset being Synchronized to the SourceWindowset.</param>
        /// <param name="ForSeriesChange">A flag that tells me if we are syncing because of a change from one Series to another Series (SeriesID1 != SeriesID2) or because of a Change Unit (SeriesID1 == SeriesID2).</param>
        /// <param name="CanSyncByCallWidth">Tells me whether the PluginManager should Sync Windowsets by Call Width.</param>
        /// <param name="CanSyncByCallHeight">Tells me whether the PluginManager should Sync Windowsets by Call Height.</param>
        public SyncWindowSetDataParameters(AWindowset SourceWindowset, AWindowset TargetWindowset, bool ForSeriesChange, bool CanSyncByCallWidth, bool CanSyncByCallHeight)
        {
            this.SourceWindowset = SourceWindowset;
            this.TargetWindowset = TargetWindowset;
            this.ForSeriesChange = ForSeriesChange;
            this.CanSyncByCallWidth = CanSyncByCallWidth;
            this.CanSyncByCallHeight = CanSyncByCallHeight;
        }

        /// <summary>
        /// Gets the source windowset.
        /// </summary>
        public AWindowset SourceWindowset { get; private set; }

        /// <summary>
        /// Gets the target windowset.
        /// </summary>
        public AWindowset TargetWindowset { get; private set; }

        /// <summary>
        /// Gets if the windowseries are changing from one series to another.
        /// </summary>
        public bool ForSeriesChange { get; private set; }

        /// <summary>
        /// Gets or sets whether the PluginManager should Sync Windowsets by Call Width.
        /// </summary>
        public bool CanSyncByCallWidth { get; set; }

        /// <summary>
        /// Gets or sets whether the PluginManager should Sync Windowsets by Call Height.
        /// </summary>
        public bool CanSyncByCallHeight { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the OverrideSeriesChangeMapping DirectMainForm method.
    /// </summary>
    public class OverrideSeriesChangeMappingParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="OverrideSeriesChangeMappingParameters"></see> class.
        /// </summary>
        /// <param name="originalWS">The windowset before the change.</param>
        /// <param name="targetSeries">The target windowseries after the change.</param>
        /// <param name="targetWSID">The target windowset after the change.</param>
        public OverrideSeriesChangeMappingParameters(AWindowset originalWS, string targetSeries, int targetWSID)
        {
            OriginalWindowSet = originalWS;
            TargetSeries = targetSeries;
            TargetWSID = targetWSID;
        }

        /// <summary>
        /// Gets the windowset before the change.
        /// </summary>
        public AWindowset OriginalWindowSet { get; private set; }

        /// <summary>
        /// Gets the target windowseries after the change.
        /// </summary>
        public string TargetSeries { get; private set; }

        /// <summary>
        /// Gets or sets the target windowset after the change.
        /// </summary>
        public int TargetWSID { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the Additional Attribute DirectMainForm method.
    /// </summary>
    public class AdditionalAttribute
    {
        /// <summary>
        /// Both fields default to an empty string, so the parameterless constructor never yields
        /// null strings.
        /// </summary>
        private string sName = string.Empty;
        private string sValue = string.Empty;
        
        /// <summary>
        /// Initializes a new instance of the <see cref="AdditionalAttribute"></see> class.
        /// </summary>
        public AdditionalAttribute()
        {
        }
        
        /// <summary>
        /// Initializes a new instance of the <see cref="AdditionalAttribute"></see> class.
        /// </summary>
        /// <param name="NewName">The key.</param>
        /// <param name="NewValue">The value.</param>
        public AdditionalAttribute(string NewName, string NewValue)
            : this()
        {
            this.Name = NewName;
            this.Value = NewValue;
        }

        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        public string Name
        {
            get
            {
                return sName;
            }
            set
            {
                // Assignment is skipped when the value is equal. Null is accepted and replaces the
                // empty-string default.
                if (sName != value)
                {
                    sName = value;
                }
            }
        }

        /// <summary>
        /// Gets or sets the value.
        /// </summary>
        public string Value
        {
            get
            {
                return sValue;
            }
            set
            {
                // This follows the same rule as Name: equal values are skipped and null is stored
                // as given.
                if (sValue != value)
                {
                    sValue = value;
                }
            }
        }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the CustomDimensionRequiredAnswers DirectMainForm method.
    /// </summary>
    public class CustomDimensionRequiredAnswersParameters
    {
        /// <summary>
        /// Gets or sets the Windowset.
        /// </summary>
        /// <value>
        /// The windowset.
        /// </value>
        public AWindowset Windowset { get; set; }

        /// <summary>
        /// Gets or sets the custom dimensions and answers as strings. The key is the dimension name.
        /// This may include custom attributes in the answer.
        /// </summary>
        /// <value>
        /// The custom dimensions and answers.
        /// </value>
        public Dictionary<string, string> CustomDimensionsAndAnswers { get; set; }

        /// <summary>
        /// Gets or sets the required window dimensions answers (dimension, answer)
        /// </summary>
        /// <value>
        /// The required window dimensions answers.
        /// </value>
        public Dictionary<Dimension, Answer> RequiredWindowDimensionAnswers { get; set; }

        /// <summary>
        /// Gets or sets the required windowset dimensions answers (dimension, answer)
        /// </summary>
        public Dictionary<Dimension, Answer> RequiredWindowsetDimensionAnswers { get; set; }

        /// <summary>
        /// Gets or sets the required window questions answers (question, answer)
        /// </summary>
        /// <value>
        /// The required question answers.
        /// </value>
        public Dictionary<Question, Answer> RequiredWindowQuestionAnswers { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the CustomDimensions DirectMainForm method.
    /// </summary>
    public class CustomDimensionsParameters
    {
        /// <summary>
        /// Gets or sets the Windowset 
        /// </summary>
        /// <value>
        /// The windowset.
        /// </value>
        public AWindowset Windowset { get; set; }

        /// <summary>
        /// Gets or sets the operator specific dimensions. If non zero length, this list will be used.  Otherwise
        /// all dimensions will be examined.
        /// </summary>
        /// <value>
        /// The list of dimensions
        /// </value>
        public DimensionList Dimensions { get; set; }
    }
    
    /// <summary>
    /// This is a container for the the various parameters that are passed into the SeriesChangeSyncMullData DirectMainForm method.
    /// </summary>
    public class SeriesChangeSyncMullDataParameters
    {
        private AWindowGroup m_oSourceWindowGroup = null;
        private AWindowGroup m_oTargetWindowGroup = null;
        private Mull m_oSourceMull = null;
        private Mull m_oTargetMull = null;
        private bool m_bForSeriesChange = false;

        /// <summary>
        /// Gets the Source Window Group.
        /// </summary>
        public AWindowGroup SourceWindowGroup
        {
            get
            {
                return m_oSourceWindowGroup;
            }
            protected set
            {
                m_oSourceWindowGroup = value;
            }
        }

        /// <summary>
        /// Gets the Target Window Group.
        /// </summary>
        public AWindowGroup TargetWindowGroup
        {
            get
            {
                return m_oTargetWindowGroup;
            }
            protected set
            {
                m_oTargetWindowGroup = value;
            }
        }

        /// <summary>
        /// Gets the Source Mull.
        /// </summary>
        public Mull SourceMull
        {
            get
            {
                return m_oSourceMull;
            }
            protected set
            {
                m_oSourceMull = value;
            }
        }

        /// <summary>
        /// Gets the Target Mull.
        /// </summary>
        public Mull TargetMull
        {
            get
            {
                return m_oTargetMull;
            }
            protected set
            {
                m_oTargetMull = value;
            }
        }

        /// <summary>
        /// Gets a value indicating where the Mull Sync is occurring for a changing in Series.
        /// </summary>
        public bool ForSeriesChange
        {
            get
            {
                return m_bForSeriesChange;
            }
            protected set
            {
                m_bForSeriesChange = value;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="SeriesChangeSyncMullDataParameters"></see> class.
        /// </summary>
        /// <param name="NewSourceWindowGroup">The Source Window Group.</param>
        /// <param name="NewTargetWindowGroup">The Target Window Group.</param>
        /// <param name="NewSourceMull">The Source Mull.</param>
        /// <param name="NewTargetMull">The Target Mull.</param>
        /// <param name="NewForSeriesChange">Determines whether the Mull Sync is occurring for a Change in Series.</param>
        public SeriesChangeSyncMullDataParameters(AWindowGroup NewSourceWindowGroup, AWindowGroup NewTargetWindowGroup, Mull NewSourceMull, Mull NewTargetMull, bool NewForSeriesChange)
        {
            this.SourceWindowGroup = NewSourceWindowGroup;
            this.TargetWindowGroup = NewTargetWindowGroup;
            this.SourceMull = NewSourceMull;
            this.TargetMull = NewTargetMull;
            this.ForSeriesChange = NewForSeriesChange;
        }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the SelectUnitTestDimensions DirectMainForm method.
    /// </summary>
    public class SelectUnitTestDimensionsParameters
    {
        /// <summary>
        /// Gets or sets a value indicating whether [check call size vs limitation].
        /// </summary>
        public bool CheckCallSizeVsLimitation { get; set; }

        /// <summary>
        /// Gets or sets the call size vs limitation message.
        /// </summary>
        public string CallSizeVsLimitationMessage { get; set; }

        /// <summary>
        /// Gets or sets the window set.
        /// </summary>
        public AWindowset Windowset { get; set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the AllowEditToApplyGlobally DirectMainForm method.
    /// </summary>
    public class AllowEditToApplyGloballyParam
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="AllowEditToApplyGloballyParam"></see> class.
        /// </summary>
        /// <param name="windowGroup">The Window Group.</param>
        /// <param name="disallowApplying">Determines whether changes to the question should be disallowed from being default.</param>
        /// <param name="questionType">Determines the type of question that is being modified.</param>
        /// <param name="questionBackendName">The backend "BackendName" of the question being modified.</param>
        public AllowEditToApplyGloballyParam(AWindowGroup windowGroup, bool disallowApplying, QADifferenceType questionType, string questionBackendName)
        {
            this.WindowGroup = windowGroup;
            this.DisallowGlobalChange = disallowApplying;
            // Both flags take the same constructor value. They can be set apart afterwards through
            // their setters.
            this.DisallowApplyingAsDefault = disallowApplying;
            this.QuestionType = questionType;
            this.QuestionBackendName = questionBackendName;
        }

        /// <summary>
        /// Gets the Window Group.
        /// </summary>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Determines whether changes to the question are allowed to be applied globally.  Despite the different descriptions these two properties are currently tied to the same checkbox.
        /// </summary>
        public bool DisallowGlobalChange { get; set; }

        /// <summary>
        /// Determines whether changes to the question are allowed to be default
        /// </summary>
        public bool DisallowApplyingAsDefault { get; set; }

        /// <summary>
        /// Gets the question type.
        /// </summary>
        public QADifferenceType QuestionType { get; private set; }

        /// <summary>
        /// Gets the question backend name.
        /// </summary>
        public string QuestionBackendName { get; private set; }
    }

    /// <summary>
    /// This is a container for the the various parameters that are passed into the ApplyNomenclatureDimensions DirectMainForm method.
    /// </summary>
    public class ApplyNomenclatureDimensionsParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ApplyNomenclatureDimensionsParameters"></see> class.
        /// </summary>
        /// <param name="nomDims">The nomenclature dimensions.</param>
        /// <param name="applyDefaults">if set to <c>true</c> [apply defaults].</param>
        /// <param name="wg">The window group</param>
        /// <param name="nomUOM">The nom UOM</param>
        /// <param name="role">The nom role</param>
        public ApplyNomenclatureDimensionsParameters(DimensionList nomDims, bool applyDefaults, AWindowGroup wg, ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes nomUOM, NomenclatureRoles role)
        {
            this.ApplyDefaults = applyDefaults;
            this.NomenclatureDimensions = nomDims;
            this.WindowGroup = wg;
            this.NomenclatureUnitOfMeasure = nomUOM;
            // Every nomenclature dimension starts out listed as failed, in a separate list. A hook
            // is expected to remove the ones it applies, so anything left over stays reported as
            // failed.
            this.FailedDimensions = new DimensionList(nomDims);
            this.Role = role;
        }

        /// <summary>
        /// [OBSOLETE] Initializes a new instance of the <see cref="ApplyNomenclatureDimensionsParameters"></see> class.
        /// </summary>
        /// <param name="nomDims">The nomenclature dimensions.</param>
        /// <param name="applyDefaults">if set to <c>true</c> [apply defaults].</param>
        /// <param name="wg">The window group</param>
        /// <param name="nomUOM">The nom UOM</param>
        [Obsolete]
        public ApplyNomenclatureDimensionsParameters(DimensionList nomDims, bool applyDefaults, AWindowGroup wg, ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes nomUOM)
            : this(nomDims, applyDefaults, wg, nomUOM, NomenclatureRoles.MullType1)
        {
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        /// <value>
        /// The window group.
        /// </value>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Gets the nomenclature unit of measure.
        /// </summary>
        /// <value>
        /// The nomenclature unit of measure.
        /// </value>
        public ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes NomenclatureUnitOfMeasure { get; private set; }

        /// <summary>
        /// Gets a value indicating whether [apply defaults].
        /// </summary>
        /// <value>
        /// <c>true</c> if [apply defaults]; otherwise, <c>false</c>.
        /// </value>
        public bool ApplyDefaults { get; private set; }

        /// <summary>
        /// Gets the nomenclature dimensions.
        /// </summary>
        /// <value>
        /// The nomenclature dimensions.
        /// </value>
        public DimensionList NomenclatureDimensions { get; private set; }

        /// <summary>
        /// Gets the failed dimensions.
        /// </summary>
        /// <value>
        /// The failed dimensions.
        /// </value>
        public DimensionList FailedDimensions { get; private set; }

        /// <summary>
        /// The nomenclature role.
        /// </summary>
        public NomenclatureRoles Role { get; private set; }
    }
    
    /// <summary>
    /// This is a container for the the various parameters that are passed into the UpdateNomenclatureDimensions DirectMainForm method.
    /// </summary>
    public class UpdateNomenclatureDimensionsParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="UpdateNomenclatureDimensionsParameters"></see> class.
        /// </summary>
        /// <param name="nomDims">The nomenclature dimensions.</param>
        /// <param name="wg">The window group</param>
        /// <param name="nomUOM">The nom UOM</param>
        /// <param name="role">The nom role</param>
        public UpdateNomenclatureDimensionsParameters(DimensionList nomDims, AWindowGroup wg, ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes nomUOM, NomenclatureRoles role)
        {
            this.NomenclatureDimensions = nomDims;
            this.WindowGroup = wg;
            this.NomenclatureUnitOfMeasure = nomUOM;
            this.Role = role;
        }

        /// <summary>
        /// [OBSOLETE] Initializes a new instance of the <see cref="UpdateNomenclatureDimensionsParameters"></see> class.
        /// </summary>
        /// <param name="nomDims">The nomenclature dimensions.</param>
        /// <param name="wg">The window group</param>
        /// <param name="nomUOM">The nom UOM</param>
        [Obsolete]
        public UpdateNomenclatureDimensionsParameters(DimensionList nomDims, AWindowGroup wg, ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes nomUOM)
            : this(nomDims, wg, nomUOM, NomenclatureRoles.MullType1)
        {
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        /// <value>
        /// The window group.
        /// </value>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Gets the nomenclature unit of measure.
        /// </summary>
        /// <value>
        /// The nomenclature unit of measure.
        /// </value>
        public ZALDETIA.CommonLibrary.ManufacturerMeasurementTypes NomenclatureUnitOfMeasure { get; private set; }

        /// <summary>
        /// Gets the nomenclature dimensions.
        /// </summary>
        /// <value>
        /// The nomenclature dimensions.
        /// </value>
        public DimensionList NomenclatureDimensions { get; private set; }

        /// <summary>
        /// Gets the nomenclature mull type.
        /// </summary>
        /// <value>
        /// The mull type.
        /// </value>
        public NomenclatureRoles Role { get; private set; }
    }
    
    /// <summary>
    /// This is a container for the the various parameters that are passed into the BeforeRunCustomLogicForAnswerSelection DirectMainForm method.
    /// </summary>
    public class BeforeRunCustomLogicForAnswerSelectionParameters
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="BeforeRunCustomLogicForAnswerSelectionParameters"></see> class.
        /// </summary>
        /// <param name="windowGroup">The window group.</param>
        /// <param name="questionGroup">The question group.</param>
        /// <param name="question">The question.</param>
        /// <param name="answer">The answer.</param>
        public BeforeRunCustomLogicForAnswerSelectionParameters(AWindowGroup windowGroup, QuestionGroup questionGroup, Question question, Answer answer)
        {
            WindowGroup = windowGroup;
            CurrentQuestionGroup = questionGroup;
            CurrentQuestion = question;
            CurrentAnswer = answer;
        }

        /// <summary>
        /// Gets the window group.
        /// </summary>
        /// <value>
        /// The window group.
        /// </value>
        public AWindowGroup WindowGroup { get; private set; }

        /// <summary>
        /// Gets the current question group.
        /// </summary>
        /// <value>
        /// The current question group.
        /// </value>
        public QuestionGroup CurrentQuestionGroup { get; private set; }

        /// <summary>
        /// Gets the current question.
        /// </summary>
        /// <value>
        /// The current question.
        /// </value>
        public Question CurrentQuestion { get; private set; }

        /// <summary>
        /// Gets the current answer.
        /// </summary>
        /// <value>
        /// The current answer.
        /// </value>
        public Answer CurrentAnswer { get; private set; }

        /// <summary>
        /// Gets or sets the custom settings.
        /// </summary>
        /// <value>
        /// The custom settings.
        /// </value>
        public string CustomSettings { get; set; }
    }
}
