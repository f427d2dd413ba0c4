/*
 * Bundles the inputs for question-and-answer generation and wraps a selected unit, either a window
 * or a mull, for display. GenerateDecModeQandAParams stores the caller's lists and dictionaries by
 * reference, so caches filled during generation stay visible to the caller. It also builds its own
 * configuration, interrogators and web context from the window group. SelectableUnitInformation
 * holds one window or mull, exposes its ID and kind, and builds a display name and tooltip from
 * visual-indicator lookups.
 */
using WeltaRia.CommonQAManagement;
using System;
using System.Collections.Generic;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.BusinessLogic;
using WeltaRia.BusinessLogic.Resources;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Carries settings, selections and caches through generation; the caller creates one instance
    /// and the generation code reads from it and adds to it.
    /// </summary>
    public class GenerateDecModeQandAParams
    {
        public List<Guid> SelectedWindowIDs { get; set; }
        public WindowList SelectedWindows { get; set; }
        public ParadigmPlusAppConfig ConfiguratorConfig { get; set; }
        public AWindowGroup WindowGroup { get; set; }
        public Interrogator2D InterrogatorDimensions { get; set; }
        public Interrogator2Q InterrogatorQuestions { get; set; }
        public IDictionary<string, clsPreferences> DimensionPreferences { get; set; }
        public IDictionary<string, clsPreferences> NonDimensionPreferences { get; set; }
        public Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs { get; set; }
        public Boolean InSelectedUnitMode { get; set; }
        public List<Guid> SelectedWindowSetIDs { get; set; }
        public Dictionary<Guid, Dictionary<int, Guid>> WindowSetStaticPropIDs { get; set; }
        public NumericDisplayParameters NumericDisplayParameters { get; set; }
        public Dictionary<Guid, Dictionary<Guid, Guid>> WindowSetDimensionCache { get; set; }
        public List<Guid> ForceDiffersBreakoutsForQuestions { get; set; }
        public Dictionary<AWindow, VisualIndicator> WindowVisualIndicators { get; set; }
        public Dictionary<Guid, VisualIndicator> MullVisualIndicators { get; set; }
        public MullList SelectedVerticalMulls { get; set; }
        public MullList SelectedHorizontalMulls { get; set; }
        public Dictionary<int, Guid> HorizontalMullExtensibleQuestionsCache { get; set; }
        public Dictionary<int, Guid> VerticalMullExtensibleQuestionsCache { get; set; }
        public int WrappingIndex { get; set; }
        public Dictionary<Guid, Dictionary<Guid, Guid>> WrappingQuestionCache { get; set; }
        public Dictionary<Guid, Dictionary<Guid, Guid>> WrappingCategoryCache { get; set; }
        public clsUser User { get; set; }
        public Boolean OnceSpecialOrderApproved { get; set; }
        /// <summary>
        /// Not a constructor argument; it is copied from the window group during construction.
        /// </summary>
        public CommonLibrary.WebConfiguratorContext WebContext { get; set; }
        public Boolean UseIDNotRandom { get; set; }
        public Boolean ForceDiffersOnAllQuestions { get; set; }
        /// <summary>
        /// AssessmentWindowGroup, ForAssessmentConfiguratorGridConfiguration and
        /// ForceCommonQuestions are not set by the constructor, so they stay null or false until
        /// the caller assigns them.
        /// </summary>
        public AWindowGroup AssessmentWindowGroup { get; set; }
        public Boolean ForAssessmentConfiguratorGridConfiguration { get; set; }
        public List<Guid> ForceCommonQuestions { get; set; }

        public bool AppendWindowsetNameToDimension { get; set; }
        public bool PrependMullOrientationToMullQuestion { get; set; }
        public bool IncludeSubunitNameInQuestionName { get; set; }

        public GenerateDecModeQandAParams(
            List<Guid> selectedWindowIDs
            , WindowList selectedWindows
            , AWindowGroup windowGroup
            , IDictionary<string, clsPreferences> dimensionPreferences
            , IDictionary<string, clsPreferences> nonDimensionPreferences
            , Dictionary<int, Guid> windowGroupTipToTipDimensionIDs
            , Boolean inSelectedUnitMode
            , List<Guid> selectedWindowSetIDs
            , Dictionary<Guid, Dictionary<int, Guid>> windowSetStaticPropIDs
            , NumericDisplayParameters numericDisplayParameters
            , Dictionary<Guid, Dictionary<Guid, Guid>> windowSetDimensionCache
            , List<Guid> forceDiffersBreakoutsForQuestions
            , Dictionary<AWindow, VisualIndicator> windowVisualIndicators
            , Dictionary<Guid, VisualIndicator> mullVisualIndicators
            , MullList selectedVerticalMulls
            , MullList selectedHorizontalMulls
            , Dictionary<int, Guid> horizontalMullExtensibleQuestionsCache
            , Dictionary<int, Guid> verticalMullExtensibleQuestionsCache
            , int wrappingIndex
            , Dictionary<Guid, Dictionary<Guid, Guid>> wrappingQuestionCache
            , Dictionary<Guid, Dictionary<Guid, Guid>> wrappingCategoryCache
            , clsUser user
            , Boolean onceSpecialOrderApproved
            , Boolean useIDNotRandom
            , Boolean forceDiffersOnAllQuestions
            , Boolean includeSubunitNameInQuestionName
            , bool appendWindowsetNameToDimension
            , bool prependMullOrientationToMullQuestion
        )
        {
            this.SelectedWindowIDs = selectedWindowIDs;
            this.SelectedWindows = selectedWindows;
            // windowGroup must be non-null, because its members are read here and it is passed to
            // both interrogators.
            this.ConfiguratorConfig = windowGroup.ParadigmPlusAppConfig;
            this.WindowGroup = windowGroup;
            // Each params instance builds its own dimension and question interrogators over the
            // same window group.
            this.InterrogatorDimensions = new Interrogator2D(windowGroup);
            this.InterrogatorQuestions = new Interrogator2Q(windowGroup);
            this.DimensionPreferences = dimensionPreferences;
            this.NonDimensionPreferences = nonDimensionPreferences;
            this.WindowGroupTipToTipDimensionIDs = windowGroupTipToTipDimensionIDs;
            this.InSelectedUnitMode = inSelectedUnitMode;
            this.SelectedWindowSetIDs = selectedWindowSetIDs;
            this.WindowSetStaticPropIDs = windowSetStaticPropIDs;
            this.NumericDisplayParameters = numericDisplayParameters;
            this.WindowSetDimensionCache = windowSetDimensionCache;
            this.ForceDiffersBreakoutsForQuestions = forceDiffersBreakoutsForQuestions;
            this.WindowVisualIndicators = windowVisualIndicators;
            this.MullVisualIndicators = mullVisualIndicators;
            this.SelectedVerticalMulls = selectedVerticalMulls;
            this.SelectedHorizontalMulls = selectedHorizontalMulls;
            this.HorizontalMullExtensibleQuestionsCache = horizontalMullExtensibleQuestionsCache;
            this.VerticalMullExtensibleQuestionsCache = verticalMullExtensibleQuestionsCache;
            this.WrappingIndex = wrappingIndex;
            this.WrappingQuestionCache = wrappingQuestionCache;
            this.WrappingCategoryCache = wrappingCategoryCache;
            this.User = user;
            this.OnceSpecialOrderApproved = onceSpecialOrderApproved;
            // This reads through this.WindowGroup, so it must stay after the WindowGroup
            // assignment above; moved earlier, it would dereference null.
            this.WebContext = this.WindowGroup.WebContext;
            this.UseIDNotRandom = useIDNotRandom;
            this.ForceDiffersOnAllQuestions = forceDiffersOnAllQuestions;
            this.IncludeSubunitNameInQuestionName = includeSubunitNameInQuestionName;
            this.AppendWindowsetNameToDimension = appendWindowsetNameToDimension;
            this.PrependMullOrientationToMullQuestion = prependMullOrientationToMullQuestion;
        }
    }

    /// <summary>
    /// Wraps a window or a mull so either can appear in one selection list, with selection flags
    /// and an optional visual indicator.
    /// </summary>
    public class SelectableUnitInformation
    {
        /// <summary>
        /// Only the constructors assign this, and each rejects null, so it always holds the window
        /// or mull it was built with.
        /// </summary>
        private Object Source { get; set; }

        public VisualIndicator VisualIndicator { get; private set; }
        public bool IsSelected { get; set; }
        public bool IsFullySelected { get; set; }

        /// <summary>
        /// Returns the window's ID or the mull's MullID, whichever the source is; if it is neither,
        /// it falls back to Guid.Empty.
        /// </summary>
        public Guid ID
        {
            get
            {
                Guid Result = Guid.Empty;
                AWindow AsWindow = this.Source as AWindow;
                if (AsWindow != null)
                {
                    Result = AsWindow.ID;
                }
                else
                {
                    Mull AsMull = this.Source as Mull;
                    if (AsMull != null)
                    {
                        Result = AsMull.MullID;
                    }
                }
                return Result;
            }
        }

        public bool IsWindow { get { return this.Source is AWindow; } }
        public bool IsMull { get { return this.Source is Mull; } }

        /// <summary>
        /// Builds the text by looking the unit up in the supplied dictionaries rather than using
        /// the VisualIndicator property. Only the dictionary for the unit's own kind is read, and
        /// that one must be non-null.
        /// </summary>
        public void GetVisualIndicatorText(
            Dictionary<Guid, VisualIndicator> MullVisualIndicators,
            Dictionary<AWindow, VisualIndicator> WindowVisualIndicators,
            Boolean IncludeWindowsetNameInUnitName,
            out String UnitName,
            out String UnitTooltip)
        {
            // Both out parameters start empty, so every path assigns them and the unknown fallback
            // below can test UnitName.
            UnitName = UnitTooltip = String.Empty;

            VisualIndicator VisualIndicator = null;

            // Get the right visual indicator for the unit that is selected.
            if (this.IsMull)
            {
                Mull Mull = (Mull) this.Source;
                // Mulls are keyed by MullID; on a miss TryGetValue leaves the indicator null and
                // both strings stay empty.
                MullVisualIndicators.TryGetValue(Mull.MullID, out VisualIndicator);
                if (VisualIndicator != null)
                {
                    UnitName = UnitTooltip = VisualIndicator.ToString();
                }
            }
            else if (this.IsWindow)
            {
                AWindow Window = (AWindow) this.Source;
                // Windows are keyed by the window object itself, not by its ID, so the instance
                // passed in must match the dictionary key.
                WindowVisualIndicators.TryGetValue(Window, out VisualIndicator);
                if (VisualIndicator != null)
                {
                    String ProductName = VisualIndicator.ToString();
                    // The tooltip always joins the parent windowset's display name with the
                    // product name through the resource format, so ParentWindowset must be
                    // non-null.
                    UnitTooltip = String.Format(Strings.UnitAndProductNames, Window.ParentWindowset.DisplayName, ProductName);
                    // With IncludeWindowsetNameInUnitName false, the name is just the indicator
                    // text and only the tooltip carries the windowset; with true, both get the
                    // combined string.
                    UnitName = IncludeWindowsetNameInUnitName ? UnitTooltip : ProductName;
                }
            }

            // If we couldn't figure out what it was, tell them it's unknown.
            if (String.IsNullOrEmpty(UnitName))
            {
                UnitName = UnitTooltip = Strings.UnknownSelectedUnit;
            }

            return;
        }

        /// <summary>
        /// A null window throws InvalidOperationException, not ArgumentNullException, so the
        /// wrapped source is never null.
        /// </summary>
        public SelectableUnitInformation(AWindow Window, VisualIndicator VisualIndicator)
        {
            this.Source = Window ?? throw new InvalidOperationException();
            // Stored for callers to read; GetVisualIndicatorText ignores it and uses its
            // dictionary arguments.
            this.VisualIndicator = VisualIndicator;
        }

        public SelectableUnitInformation(WeltaRia.Mull Mull, WeltaRia.BusinessLogic.VisualIndicator VisualIndicator)
        {
            this.Source = Mull ?? throw new InvalidOperationException();
            this.VisualIndicator = VisualIndicator;
        }

        /// <summary>
        /// Typed access to the wrapped mull; it throws InvalidOperationException when the source is
        /// a window, so callers should check IsMull first.
        /// </summary>
        public WeltaRia.Mull Mull
        {
            get
            {
                if (!this.IsMull)
                {
                    throw new InvalidOperationException();
                }
                return (WeltaRia.Mull) Source;
            }
        }

        /// <summary>
        /// Typed access to the wrapped window; it throws InvalidOperationException when the source
        /// is a mull, so callers should check IsWindow first.
        /// </summary>
        public AWindow Window
        {
            get
            {
                if (!this.IsWindow)
                {
                    throw new InvalidOperationException();
                }
                return (AWindow) Source;
            }
        }
    }
}
