/*
 * Holds shared helpers, fixed Guid identifiers and parameter objects for the question-and-answer
 * logic of window configuration. The static helpers do three things: they carry a full selection
 * down to sub-units that have just become visible, they choose the brand for an answer, and they
 * find an answer's image folder. The parameter classes group many arguments so that a single
 * object can be passed on to the handlers' PropChanged-style methods. Each of these classes sets
 * its defaults in a parameterless constructor and chains the larger constructors through it, so
 * later assignments overwrite those defaults. PropChangedAnswer turns several kinds of answer
 * source into one object whose AnswerType tells which of its properties are filled.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.Data;
namespace WeltaRia.BusinessLogic
{
    public partial class BusinessLogicQandA
    {
        #region Static Methods
        /// <summary>
        /// Compares the unit lists from before and after a change and adds to CurrentSelectedUnits
        /// the ID of each window that appears only in the after list and whose nearest ancestor
        /// that already existed was fully selected before. For example, if P was fully selected and
        /// the change reveals its child C and C's child G, then for G the walk skips C because C is
        /// also new and reaches P, so both C and G are added. The passed list is changed in place
        /// and nothing is returned.
        /// </summary>
        public static void AddNewSubUnitsAsSelectedIfChildrenOfPreviouslyFullySelectedUnits(List<SelectableUnitInformation> beforeUnitInfo, List<SelectableUnitInformation> afterUnitInfo,
            List<Guid>CurrentSelectedUnits)
        {
            // Lookup of the earlier state by ID; if the before list repeats an ID, the last entry
            // wins.
            var beforeUnitInfoDictionary=new Dictionary<Guid,SelectableUnitInformation>();
            // Set of windows that are visible now but were not before; the parent walk below tests
            // membership in this set.
            var newlyVisible=new HashSet<AWindow>();

            foreach (var unitInfo in beforeUnitInfo)
            {
                beforeUnitInfoDictionary[unitInfo.ID] = unitInfo;
            }

            foreach (SelectableUnitInformation unitInfo in afterUnitInfo)
            {
                // Only window entries count; other unit kinds in the after list are ignored even
                // if they are new.
                if (unitInfo.IsWindow && !beforeUnitInfoDictionary.ContainsKey(unitInfo.ID))
                {
                    newlyVisible.Add(unitInfo.Window);
                }
            }

            foreach (var window in newlyVisible)
            {
                AWindow parentWindow = window.ParentWindow;
                // Climbs past ancestors that are themselves new, so a chain of nested new windows
                // inherits the selection state of the closest ancestor that existed before the
                // change.
                while (parentWindow != null && newlyVisible.Contains(parentWindow))
                {
                    parentWindow = parentWindow.ParentWindow;
                }

                // A window is left unselected if the walk runs off the top of the tree (null), if
                // the ancestor it reaches is missing from the before list, or if that ancestor was
                // only partly selected or not selected.
                if (parentWindow != null && beforeUnitInfoDictionary.TryGetValue(parentWindow.ID, out var parentUnitInfo) && parentUnitInfo.IsFullySelected)
                {
                    CurrentSelectedUnits.Add(window.ID);
                }
            }
        }

        /// <summary>
        /// An answer's own BrandID wins when the answer is non-null and has one; otherwise the
        /// question's BrandID is used. For example, answer BrandID 3 and question BrandID 7 give 3,
        /// and a null answer or a null answer BrandID gives 7. The question itself must not be
        /// null.
        /// </summary>
        public static int GetAnswerBrandID(QuestionInformation question, AnswerTag answer)
        {
            return answer?.BrandID ?? question.BrandID;
        }

        /// <summary>
        /// Chooses the image folder in order: first the product tree image's own ImageBasePath if
        /// it is set and not empty, then the configurator images path of the answer's brand, and
        /// failing that the configurator images path of the question's brand. The answer must not
        /// be null, because it is dereferenced at once.
        /// </summary>
        public static string GetAnswerImageBasePath(AnswerTag answer, MultiBrandDataAccess dataAccess, int questionBrandID)
        {
            if (answer.ProductTreeImage != null && !string.IsNullOrEmpty(answer.ProductTreeImage.ImageBasePath))
            {
                return answer.ProductTreeImage.ImageBasePath;
            }
            else
            {
                if (answer.BrandID == null)  // assume the question must be brand specific in this case.
                {
                    return dataAccess.All[questionBrandID].ConfiguratorImagesPath;
                }
                else
                {
                    // The cast is valid because the branch above has already handled a null
                    // BrandID.
                    return dataAccess.All[(int) answer.BrandID].ConfiguratorImagesPath;
                }
            }
        }
        #endregion Static Methods


        #region Known IDs
        /// <summary>
        /// Fixed identifiers created once, when the class is first used. The private ones can only
        /// be read inside BusinessLogicQandA, while the public and internal ones below are also
        /// visible to other classes. Many of them share the same first groups and differ only in
        /// the last hex digit, so a one-character edit can silently turn one ID into another.
        /// </summary>
        private static readonly Guid SPECIAL_ORDER_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF927B");
        private static readonly Guid SPECIAL_ORDER_NOTES_ID = new Guid("D2BB0ABB-5947-45DD-A9C2-B362374C762A");
        private static readonly Guid ROOM_COMMENT_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF927C");


        private static readonly Guid WINDOW_GROUP_DIMENSIONS_SUBSECTION_ID =
            new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF927D");
        private static readonly Guid WINDOW_GROUP_TIP_TO_TIP_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9271");
        private static readonly Guid WINDOW_GROUP_KEEP_GROW_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9270");

        private static readonly Guid SELECTED_UNITS_DIMENSIONS_SUBSECTION_ID =
            new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF927E");
        /// <summary>
        /// GRILLE_CONNECTION_POINTS_ID and VERTICALMULL_MULLTYPE_QUESTION_ID have the same last
        /// group and differ only in the third group (4721 against 4621). GRILLE_PATTERN_ID and
        /// HORIZONTALMULL_MULLTYPE_QUESTION_ID match each other in the same way.
        /// </summary>
        private static readonly Guid WINDOW_START_X_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9272");
        private static readonly Guid WINDOW_FACING_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9273");
        private static readonly Guid GRILLE_CONNECTION_POINTS_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9276");
        private static readonly Guid APPLIED_IMAGE_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9277");

        #region Horizontal Mull Questions
        /// <summary>
        /// Each horizontal mull ID matches its vertical counterpart below except for the last hex
        /// digit (for example F068 against F069 and FEED against FEEE), so keep the two sets in
        /// step when editing.
        /// </summary>
        private static readonly Guid HORIZONTALMULL_MULLTYPE_QUESTION_ID = new Guid("3CB393D0-C6CE-4621-8144-1EC2A3CF9275");
        private static readonly Guid HORIZONTALMULL_MULLOPTION_QUESTION_ID = new Guid("9E311D98-E998-4c1e-81D2-0BED06C3F068");
        private static readonly Guid HORIZONTALMULL_MULLVALUE_QUESTION_ID = new Guid("2F906227-FBF4-4308-8D34-27F8409AFEED");
        private static readonly Guid HORIZONTALMULL_CUSTOMMULLVALUE_QUESTION_ID = new Guid("563A35B7-2FCD-4bb3-A4B2-DD2782B586B3");
        private static readonly Guid HORIZONTALMULL_MIRROR_QUESTION_ID = new Guid("4F8565BB-17FD-48b0-8CF5-8812F77D7EB3");
        #endregion
        #region Vertical Mull Questions
        private static readonly Guid VERTICALMULL_MULLTYPE_QUESTION_ID = new Guid("3CB393D0-C6CE-4621-8144-1EC2A3CF9276");
        private static readonly Guid VERTICALMULL_MULLOPTION_QUESTION_ID = new Guid("9E311D98-E998-4c1e-81D2-0BED06C3F069");
        private static readonly Guid VERTICALMULL_MULLVALUE_QUESTION_ID = new Guid("2F906227-FBF4-4308-8D34-27F8409AFEEE");
        private static readonly Guid VERTICALMULL_CUSTOMMULLVALUE_QUESTION_ID = new Guid("563A35B7-2FCD-4bb3-A4B2-DD2782B586B4");
        private static readonly Guid VERTICALMULL_MIRROR_QUESTION_ID = new Guid("4F8565BB-17FD-48b0-8CF5-8812F77D7EB4");
        #endregion

        public static readonly Guid GRILLE_TYPE_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9274");
        public static readonly Guid GRILLE_PATTERN_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9275");


        public static readonly Guid TOP_LEVEL_PRODUCT_SELECTION_QUESTION_ID =
            new Guid("1451FFE4-1756-4280-817F-7154735EC355");

        public static readonly Guid IS_CUSTOM_MULL_VALUE_ANSWER = new Guid("2DC1943E-751C-426B-9A11-FC91E4F4CC6B");


        /// <summary>
        /// Section IDs share one prefix with IS_CUSTOM_MULL_VALUE_ANSWER and differ from it only in
        /// the last digit (6A, 6B, 6C, 6D, 6E, 6F), even though that one is named as an answer.
        /// </summary>
        public static readonly Guid SELECTED_UNITS_DIMENSIONS_SECTION_ID = new Guid("2DC1943E-751C-426B-9A11-FC91E4F4CC6A");
        public static readonly Guid SELECTED_UNITS_GRILLES_SECTION_ID = new Guid("2DC1943E-751C-426B-9A11-FC91E4F4CC6C");
        public static readonly Guid SELECTED_UNITS_WRAPPING_SECTION_ID = new Guid("2DC1943E-751C-426B-9A11-FC91E4F4CC6D");
        public static readonly Guid SELECTED_UNITS_GENERAL_SECTION_ID = new Guid("2DC1943E-751C-426B-9A11-FC91E4F4CC6E");
        public static readonly Guid PRODUCT_SELECTION_SECTION_ID = new Guid("2DC1943E-751C-426B-9A11-FC91E4F4CC6F");

        public static readonly Guid SELECTED_UNITS_GRILLE_APPS_SECTION_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9278");

        //added for applydefaults feature
        internal static readonly Guid NOMENCLATURE_SECTION_ID = new Guid("2F281BB7-7608-4d7e-8B6B-0C4D1B49ACA2");
        public static readonly Guid NOMENCLATURE_SUBSECTION_ID = new Guid("CD65D743-AEAE-49ad-AFDE-D1246A045817");
        public static readonly Guid APPLY_DEFAULTS_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF9279");

        //added for Stacking Types
        public static readonly Guid STACKING_TYPE_QUESTION_ID = new Guid("3CB393D0-C6CE-4721-8144-1EC2A3CF927A");

        //added for HD-5849 "Center Stack" Questions (Global and Window-Level)
        public static readonly Guid CENTER_STACKED_QUESTION_ID = new Guid("898CCFE6-CAC1-46A5-B602-2E2FFB007BE7");

        //added for HD-5909 - window set ending and staring quetions
        public static readonly Guid WINDOWSETENDX_QUESTION_ID = new Guid("0C038A2D-B047-46D8-8E73-6A4D852074AE");
        public static readonly Guid WINDOWSETENDY_QUESTION_ID = new Guid("AA784622-D216-40CE-B84F-F490B47038ED");
        public static readonly Guid WINDOWSETFACING_QUESTION_ID = new Guid("9E1722BE-F62E-46A6-92AE-02ADE0C78379");
        public static readonly Guid WINDOWSETSIZING_QUESTION_ID = new Guid("64FB484D-E59B-46B8-8269-CFC5974D5EF5");
        public static readonly Guid WINDOWSETSTARTX_QUESTION_ID = new Guid("7A32A611-698D-4725-9584-4CF1D12548F4");
        public static readonly Guid WINDOWSETSTARTXOVERRIDE_QUESTION_ID = new Guid("BEB7F1B5-592F-42CB-B764-E28FA7B0EED2");
        public static readonly Guid WINDOWSETSTARTY_QUESTION_ID = new Guid("A067FC23-8C85-4A19-B8AC-FDF35ADDEDF8");
        public static readonly Guid WINDOWSETSTARTYOVERRIDE_QUESTION_ID = new Guid("E26BE73D-8EFA-4EEE-B377-1B250A70A08A");
        public static readonly Guid WINDOWSETTIPTOTIPMEASUREMENTENTRYTYPE_QUESTION_ID = new Guid("252FC088-C83F-4B12-9E0B-043FBB876623");
        #endregion
    }

    /// <summary>
    /// Provides parameters for LibraryConstants.GetExportValue() on how to process a dimensions value
    /// </summary>
    public class NumericDisplayParameters
    {
        /// <summary>
        /// Public mutable fields that the constructor fills and callers may overwrite later.
        /// </summary>
        public ManufacturerMeasurementTypes DisplayMeasurementType;
        public ManufacturerMeasurementTypes BackendMeasurementType;
        public float FractionTolerance;

        public NumericDisplayParameters(ManufacturerMeasurementTypes DisplayMeasurementType, ManufacturerMeasurementTypes BackendMeasurementType, float FractionTolerance)
        {
            this.DisplayMeasurementType = DisplayMeasurementType;
            this.BackendMeasurementType = BackendMeasurementType;
            this.FractionTolerance = FractionTolerance;
        }

        /// <summary>
        /// True whenever the display and backend measurement types differ. For example,
        /// Display=Backend gives false, and any mismatch gives true, whatever the two types are.
        /// </summary>
        public bool ConvertMeasurementValues
        {
            get
            {
                return !(DisplayMeasurementType == BackendMeasurementType);
            }
        }
    }

    /// <summary>
    /// Contains parameters which will be used to delam the PropChanged method on the Window Handler.
    /// This method is the generic "Single Window" method that is used by all handler classes when an
    /// answer is selected.  The purpose of this class is to remove the necessity for hardcoded Guid checks
    /// when possible.
    /// </summary>
    public class PropChangedParams
    {
        /// <summary>
        /// Private, so it can only be reached through this() chaining from the public constructors.
        /// Dimension, WindowQuestionType and TargetDimension are not set here and keep their type
        /// defaults.
        /// </summary>
        private PropChangedParams(){
            Answer= null;
            FacingChange= false;
            MirrorHold= false;
            Operation= TimedInfoOperation.jiNotSet;
            Question= null;
            QuestionGroup= null;
            ResetGrilleTruncation= false;
            SubunitsForCommon= new WindowList();
            TriggerChange= false;
            Window= null;
            WindowDimension= false;
            WindowGroup= null;
            Windowset= null;
        }

        /// <summary>
        /// The SubunitsForCommon argument replaces the empty WindowList created by this(), so
        /// passing null leaves the property null rather than empty.
        /// </summary>
        public PropChangedParams(Question question, QuestionGroup questionGroup, Dimension dimension, AWindow window, AWindowset windowset, AWindowGroup windowGroup, PropChangedAnswer answer, WindowList subunitsForCommon, WindowQuestionType windowQuestionType, bool mirrorHold):this()
        {
            Question = question;
            QuestionGroup = questionGroup;
            Dimension = dimension;
            Window = window;
            Windowset = windowset;
            WindowGroup = windowGroup;
            Answer = answer;
            SubunitsForCommon = subunitsForCommon;
            WindowQuestionType = windowQuestionType;
            MirrorHold = mirrorHold;
        }

        /// <summary>
        /// Chains to the ten-argument constructor first, so the flags and Operation assigned here
        /// are applied after question, window and answer are already set. TargetDimension is still
        /// left unset.
        /// </summary>
        public PropChangedParams(Question question, QuestionGroup questionGroup, Dimension dimension, AWindow window, AWindowset windowset, AWindowGroup windowGroup, PropChangedAnswer answer, bool triggerChange, bool facingChange, bool mirrorHold, bool resetGrilleTruncation, bool windowDimension, TimedInfoOperation operation, WindowList subunitsForCommon, WindowQuestionType windowQuestionType)
            : this(question, questionGroup, dimension, window, windowset, windowGroup, answer, subunitsForCommon, windowQuestionType, mirrorHold)
        {
            TriggerChange = triggerChange;
            FacingChange = facingChange;
            ResetGrilleTruncation = resetGrilleTruncation;
            WindowDimension = windowDimension;
            Operation = operation;
        }

        public Question Question { get; set; }
        public QuestionGroup QuestionGroup { get; set; }
        public Dimension Dimension { get; set; }
        public AWindow Window { get; set; }
        public AWindowset Windowset { get; set; }
        public AWindowGroup WindowGroup { get; set; }
        public PropChangedAnswer Answer { get; set; }
        public bool TriggerChange { get; set; }
        public bool FacingChange { get; set; }
        public bool MirrorHold { get; set; }
        public bool ResetGrilleTruncation { get; set; }
        public bool WindowDimension { get; set; }
        public TimedInfoOperation Operation { get; set; }
        public WindowList SubunitsForCommon { get; set; }
        public WindowQuestionType WindowQuestionType { get; set; }
        /// <summary>
        /// No constructor assigns TargetDimension; it is null until a caller sets it.
        /// </summary>
        public string TargetDimension { get; set; }
    }

    /// <summary>
    /// Contains parameters which will be used to delam the PropChangedCommon method on the Window Handler.
    /// This method is the generic "Common Questions" method that is used by all handler classes when an
    /// answer is selected.  The purpose of this class is to remove the necessity for hardcoded Guid checks
    /// when possible.
    /// 
    /// NOTE: This class is meant to only provide parameters that are not available via PropChangedParams.
    /// </summary>
    public class CommonPropChangedParams
    {
        /// <summary>
        /// Public, unlike the private default in PropChangedParams, so callers may start from these
        /// defaults: empty lists, WindowsetIndex -1 and a CommonQuestionType of
        /// WindowCommonEnum.Question. Dimension and TargetDimension are not set here.
        /// </summary>
        public CommonPropChangedParams(){
            Answer= null;
            ApplyToAll= false;
            CommonGrilleApps= new GrilleAppList();
            CommonGrillePatterns= new GrillePatternList();
            CommonQuestionType= WindowCommonEnum.Question;
            Operation= TimedInfoOperation.jiNotSet;
            Question= null;
            QuestionGroup= null;
            ResetGrilleTruncation= false;
            TriggerChange= false;
            WindowGroup= null;
            WindowGuidList= new List<Guid>();
            WindowList= new WindowList();
            Windowset= null;
            WindowsetIndex= -1;
        }

        /// <summary>
        /// Sets only the question context, and every other member keeps the defaults from this().
        /// </summary>
        public CommonPropChangedParams(QuestionGroup questionGroup, Question question, Dimension dimension)
            : this()
        {
            QuestionGroup = questionGroup;
            Question = question;
            Dimension = dimension;
        }

        /// <summary>
        /// Here applyToAll comes before answer, while the sixteen-argument constructor below takes
        /// answer before applyToAll, so check the argument order when switching between the two.
        /// Null lists passed in replace the empty defaults.
        /// </summary>
        public CommonPropChangedParams(QuestionGroup questionGroup, Question question, Dimension dimension, WindowCommonEnum type, AWindowset windowset, AWindowGroup windowGroup, int windowsetIndex, bool applyToAll, PropChangedAnswer answer, List<Guid> windows, WindowList windowList, GrilleAppList grilleApps, GrillePatternList grillePatterns)
            : this(questionGroup, question, dimension)
        {
            CommonQuestionType = type;
            Windowset = windowset;
            WindowGroup = windowGroup;
            ApplyToAll = applyToAll;
            WindowsetIndex = windowsetIndex;
            Answer = answer;
            WindowGuidList = windows;
            WindowList = windowList;
            CommonGrilleApps = grilleApps;
            CommonGrillePatterns = grillePatterns;
        }

        /// <summary>
        /// Forwards everything to the thirteen-argument constructor, reordering answer and
        /// applyToAll, and then sets the three extra values.
        /// </summary>
        public CommonPropChangedParams(QuestionGroup questionGroup, Question question, Dimension dimension, WindowCommonEnum type, AWindowset windowset, AWindowGroup windowGroup, int windowsetIndex, PropChangedAnswer answer, bool applyToAll, bool triggerChange, bool resetGrilleTruncation, TimedInfoOperation operation, List<Guid> windows, WindowList windowList, GrilleAppList grilleApps, GrillePatternList grillePatterns)
            : this(questionGroup,question,dimension,type, windowset, windowGroup, windowsetIndex,applyToAll,answer,windows,windowList,grilleApps,grillePatterns)
        {
            TriggerChange = triggerChange;
            ResetGrilleTruncation = resetGrilleTruncation;
            Operation = operation;
        }

        public QuestionGroup QuestionGroup { get; set; }
        public Question Question { get; set; }
        public Dimension Dimension { get; set; }
        public AWindowset Windowset { get; set; }
        public AWindowGroup WindowGroup { get; set; }
        public int WindowsetIndex { get; set; }
        public PropChangedAnswer Answer { get; set; }
        public bool TriggerChange { get; set; }
        public bool ResetGrilleTruncation { get; set; }
        public bool ApplyToAll { get; set; }
        public TimedInfoOperation Operation { get; set; }
        public List<Guid> WindowGuidList { get; set; }
        public WindowList WindowList { get; set; }
        public GrilleAppList CommonGrilleApps { get; set; }
        public GrillePatternList CommonGrillePatterns { get; set; }
        public WindowCommonEnum CommonQuestionType { get; set; }
        public string TargetDimension { get; set; }
    }

    public class WindowGroupPropChangedParams
    {
        /// <summary>
        /// The default QuestionType is the first member of WindowGroupQuestionEnum, because it is
        /// not assigned here. TipToTipDimensions starts as an empty DimensionList.
        /// </summary>
        public WindowGroupPropChangedParams(){
            Answer= null;
            Dimension= null;
            Operation= TimedInfoOperation.jiNotSet;
            TipToTipDimensions= new DimensionList();
            TriggerChange= false;
            WindowGroup= null;
        }

        public WindowGroupPropChangedParams(Dimension dimension, PropChangedAnswer answer):this()
        {
            Answer = answer;
            Dimension = dimension;
        }

        /// <summary>
        /// Passing null for tipToTipDimensions replaces the empty default list with null.
        /// </summary>
        public WindowGroupPropChangedParams(Dimension dimension, PropChangedAnswer answer, WindowGroupQuestionEnum type, AWindowGroup windowGroup, DimensionList tipToTipDimensions)
            : this(dimension, answer)
        {
            QuestionType = type;
            WindowGroup = windowGroup;
            TipToTipDimensions = tipToTipDimensions;
        }

        /// <summary>
        /// Runs the five-argument chain first and then sets TriggerChange and Operation.
        /// </summary>
        public WindowGroupPropChangedParams(Dimension dimension, PropChangedAnswer answer, WindowGroupQuestionEnum type, AWindowGroup windowGroup, bool triggerChange, TimedInfoOperation operation, DimensionList tipToTipDimensions)
            : this(dimension, answer, type, windowGroup, tipToTipDimensions)
        {
            TriggerChange = triggerChange;
            Operation = operation;
        }


        public Dimension Dimension { get; set; }
        public PropChangedAnswer Answer { get; set; }
        public AWindowGroup WindowGroup { get; set; }
        public bool TriggerChange { get; set; }
        public TimedInfoOperation Operation { get; set; }
        public DimensionList TipToTipDimensions { get; set; }
        public WindowGroupQuestionEnum QuestionType { get; set; }
        public string TargetDimension { get; set; }
    }

    public class WindowsetPropChangedParams
    {
        /// <summary>
        /// Private, so the seven-argument constructor is the smallest public entry point.
        /// TipToTipDimensions, QuestionType and TargetDimension are not set here.
        /// </summary>
        private WindowsetPropChangedParams(){
            Answer= null;
            Dimension= null;
            FacingChange = false;
            MajorChanged= false;
            Operation= TimedInfoOperation.jiNotSet;
            ResetGrilleTruncation= false;
            ShowDrawingCoordinates= false;
            TriggerChange= false;
            WindowDimension= false;
            WindowGroup= null;
            Windowset= null;
        }

        /// <summary>
        /// Assigns every reference member except TargetDimension; the flags other than
        /// ShowDrawingCoordinates keep the false defaults from this().
        /// </summary>
        public WindowsetPropChangedParams(Dimension dimension, PropChangedAnswer answer, WindowSetQuestionEnum type, AWindowset windowset, AWindowGroup windowGroup, bool showDrawingCoords, DimensionList tipToTipDimensions)
            : this()
        {
            Dimension = dimension;
            Answer = answer;
            QuestionType = type;
            Windowset = windowset;
            WindowGroup = windowGroup;
            ShowDrawingCoordinates = showDrawingCoords;
            TipToTipDimensions = tipToTipDimensions;
        }

        /// <summary>
        /// Builds on the seven-argument constructor and then overwrites the false defaults with the
        /// given flags and Operation.
        /// </summary>
        public WindowsetPropChangedParams(Dimension dimension, PropChangedAnswer answer, WindowSetQuestionEnum type, AWindowset windowset, AWindowGroup windowGroup, bool triggerChange, bool facingChange, bool majorChanged, bool resetGrilleTruncation, bool windowDimension, bool showDrawingCoords, TimedInfoOperation operation, DimensionList tipToTipDimensions)
            : this(dimension, answer, type, windowset, windowGroup, showDrawingCoords, tipToTipDimensions)
        {
            TriggerChange = triggerChange;
            FacingChange = facingChange;
            MajorChanged = majorChanged;
            ResetGrilleTruncation = resetGrilleTruncation;
            WindowDimension = windowDimension;
            Operation = operation;
        }

        public Dimension Dimension { get; set; }
        public PropChangedAnswer Answer { get; set; }
        public AWindowset Windowset { get; set; }
        public AWindowGroup WindowGroup { get; set; }
        public bool TriggerChange { get; set; }
        public bool FacingChange { get; set; }
        public bool MajorChanged { get; set; }
        public bool ResetGrilleTruncation { get; set; }
        public bool WindowDimension { get; set; }
        public bool ShowDrawingCoordinates { get; set; }
        public TimedInfoOperation Operation { get; set; }
        public DimensionList TipToTipDimensions { get; set; }
        public WindowSetQuestionEnum QuestionType { get; set; }
        public string TargetDimension { get; set; }
    }

    #region Classes: PropChangedAnswer
    /// <summary>
    /// Contains information about the selected answer for the PropChanged method.
    /// </summary>
    public class PropChangedAnswer
    {
        /// <summary>
        /// Tells which properties hold data: Text for Text, DisplayName and ID (and IntID only in
        /// one constructor) for NameID, Standard for Standard, and CallSize for CallSize. The
        /// properties of the other kinds keep their defaults.
        /// </summary>
        public enum AnswerTypes
        {
            NotSet,
            Text,
            NameID,
            Standard,
            CallSize
        }

        /// <summary>
        /// Private setters make an instance fixed once it is built; the constructors are the only
        /// place its kind is chosen.
        /// </summary>
        public AnswerTypes AnswerType { get; private set; }
        public string Text { get; private set; }
        public string DisplayName { get; private set; }
        public Guid ID { get; private set; }
        public int IntID { get; private set; }
        public Standard Standard { get; private set; }
        public WindowCallSizeAnswer CallSize { get; private set; }

        /// <summary>
        /// Unset state
        /// </summary>
        public PropChangedAnswer()
        {
            AnswerType = AnswerTypes.NotSet;
        }

        /// <summary>
        /// AnswerTag constructor.
        /// </summary>
        /// <param name="answer"></param>
        public PropChangedAnswer(AnswerTag answer)
        {
            // Chooses the kind in order: a call size answer wins over a linked Answer object,
            // which wins over plain text. A tag with both CallSizeAnswer and Answer set becomes
            // CallSize, and the Answer is ignored.
            if (answer.CallSizeAnswer != null)
            {
                AnswerType = AnswerTypes.CallSize;
                CallSize = answer.CallSizeAnswer;
            }
            else if (answer.Answer != null)
            {
                // DisplayName is taken from the tag's AnswerText, not from the linked Answer's own
                // name, and IntID stays 0.
                AnswerType = AnswerTypes.NameID;
                DisplayName = answer.AnswerText;
                ID = answer.Answer.ID;
            }
            else
            {
                // Fallback when the tag has neither kind of object; Text may be null if the tag's
                // AnswerText is null.
                AnswerType = AnswerTypes.Text;
                Text = answer.AnswerText;
            }
        }

        /// <summary>
        /// Callsize answer type
        /// </summary>
        /// <param name="callSize"></param>
        public PropChangedAnswer(WindowCallSizeAnswer callSize)
        {
            AnswerType = AnswerTypes.CallSize;
            CallSize = callSize;
        }

        /// <summary>
        /// Standard answer type
        /// </summary>
        /// <param name="standard"></param>
        public PropChangedAnswer(Standard standard)
        {
            AnswerType = AnswerTypes.Standard;
            Standard = standard;
        }

        /// <summary>
        /// Text answer type
        /// </summary>
        /// <param name="text"></param>
        public PropChangedAnswer(string text)
        {
            AnswerType = AnswerTypes.Text;
            Text = text;
        }

        /// <summary>
        /// Guid and string answer type
        /// </summary>
        /// <param name="answer"></param>
        public PropChangedAnswer(Answer answer)
        {
            // IntID stays 0 here; only the three-argument NameID constructor sets it.
            AnswerType = AnswerTypes.NameID;
            DisplayName = answer.DisplayName;
            ID = answer.ID;
        }

        /// <summary>
        /// Guid and string answer type
        /// </summary>
        /// <param name="id"></param>
        /// <param name="displayName"></param>
        public PropChangedAnswer(Guid id, int intId, string displayName)
        {
            // The only constructor that fills IntID alongside the Guid and the display name.
            AnswerType = AnswerTypes.NameID;
            DisplayName = displayName;
            ID = id;
            IntID = intId;
        }
    }
    #endregion

    /// <summary>
    /// Data holder with public fields eType, oD and oWS and no logic; all three start at their type
    /// defaults until assigned.
    /// </summary>
    public class WindowSetQuestionTag
    {
        public WindowSetQuestionEnum eType;
        public Dimension oD;
        public AWindowset oWS;
    }

    /// <summary>
    /// Same shape as WindowSetQuestionTag but without a windowset field.
    /// </summary>
    public class WindowGroupQuestionTag
    {
        public WindowGroupQuestionEnum eType;
        public Dimension oD;
    }

    /// <summary>
    /// List of AnswerTag whose constructors pass straight to List&lt;AnswerTag&gt;; the only added
    /// behavior is HasMarketingText.
    /// </summary>
    public class AnswerTagList : List<AnswerTag>
    {
        public AnswerTagList(): base()
        {
        }

        public AnswerTagList(int capacity) : base(capacity)
        {
        }

        public AnswerTagList(IEnumerable<AnswerTag> collection) : base(collection)
        {
        }

        /// <summary>
        /// Stops at the first tag whose MarketingTextRespectingOverrides has at least one entry and
        /// returns true. An empty list, or one where every tag has an empty collection, returns
        /// false. Every element and its collection must be non-null.
        /// </summary>
        public bool HasMarketingText()
        {
            bool hasMarketingText = false;
            foreach (var answerTag in this)
            {
                if (answerTag.MarketingTextRespectingOverrides.Count > 0)
                {
                    hasMarketingText = true;
                    break;
                }
            }

            return hasMarketingText;
        }
    }
}
