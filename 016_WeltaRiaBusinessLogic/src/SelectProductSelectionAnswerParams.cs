/*
 * Carries every input needed to process one answer in the product-selection question flow: brand
 * data access, the current question and its index, the windowsets and window group involved, and
 * the side-by-side stacking and part data settings. The main constructor sets the core values
 * through a private initializer and gives the collection members fresh empty objects. The copy
 * constructor duplicates an existing instance's references, so a caller can vary a few fields
 * without rebuilding the rest. The two read-only properties take their values from WindowGroup.
 */
using System.Collections.Generic;

namespace WeltaRia.BusinessLogic {
  public class SelectProductSelectionAnswerParams {
    public AddFormBusinessLogic AddFormBusinessLogicObject { get; set; }
    public MultiBrandDataAccess AllDataAccess { get; set; }
    public bool AutoAdvance { get; set; }
    /// <summary>
    /// Not stored: each read goes through the current WindowGroup, so it follows any later change
    /// to that property and needs WindowGroup to be set first.
    /// </summary>
    public ParadigmPlusAppConfig ConfiguratorAppConfig { get => WindowGroup.ParadigmPlusAppConfig; }
    public CurrentConfiguratorState ConfiguratorState { get; set; }
    public ProductTreeInfo CurrentProductTree { get; set; }
    public int CurrentQuestionIndex { get; set; }
    public QuestionInformation CurrentQuestionInfo { get; set; }
    public BusinessLogicLayoutQuestions LayoutQuestionsBusinessLogic { get; set; }
    public NumericDisplayParameters NumericDisplayParametersObject { get; set; }
    public bool ProductSelectionIsForChangeWorkflow { get; set; }
    public QuestionSectionInformation ProductSelectionSection { get; set; }
    public bool RestoreProductSelectionAnswers { get; set; }
    public AWindowset ProductSelectionWindowset { get; set; }
    public AnswerTag SelectedAnswerTag { get; set; }
    public string SelectedAnswerText { get; set; }
    public AWindowset SelectedWindowset { get; set; }
    /// <summary>
    /// Like ConfiguratorAppConfig, this is read live from WindowGroup rather than captured at
    /// construction.
    /// </summary>
    public CommonLibrary.WebConfiguratorContext WebContext { get => WindowGroup.WebContext; }
    public AWindowGroup WindowGroup { get; set; }
    public ProductListSelections ProductListSelections { get; set; }
    public SideBySideStackingParams SideBySideParams { get; set; }
    /// <summary>
    /// Internal, so only code in the same assembly can set it. The main constructor leaves it null,
    /// and copies share the same stack instance.
    /// </summary>
    internal Stack<QuestionInformation> PreviouslySelectedQuestions { get; set; }
    public ProductSelectionPartDataParams PartDataParams { get; set; }
    public bool GatherWindowSetIDOnly { get; set; }
    public List<QuickCode> QuickCodeList { get; set; }
    public List<UnitTakeoffData> TakeoffData { get; set; }
    public AWindowGroup AssessmentWindowGroup { get; set; }
    public bool ChangeWorkflowIsForClearAnswers { get; set; }
    public CommonLibrary.UserConfigurationChangeManager UserConfigurationChanges { get; set; }
    public bool IsStepsConfigurator { get; set; }
    public bool UsingProductList { get; set; }

    /// <summary>
    /// Only the values passed here are set. PartDataParams, TakeoffData, ProductListSelections,
    /// AssessmentWindowGroup, UserConfigurationChanges, PreviouslySelectedQuestions and the
    /// remaining flags keep their defaults (null or false) until a caller assigns them.
    /// </summary>
    public SelectProductSelectionAnswerParams(AddFormBusinessLogic addFormBusinessLogicObject, MultiBrandDataAccess allDataAccess, bool autoAdvance, CurrentConfiguratorState configuratorState, ProductTreeInfo currentProductTree, int currentQuestionIndex, QuestionInformation currentQuestionInfo, BusinessLogicLayoutQuestions layoutQuestionsBusinessLogic, NumericDisplayParameters numericDisplayParametersObject, bool productSelectionIsForChangeWorkflow, QuestionSectionInformation productSelectionSection, AWindowset productSelectionWindowset, bool restoreProductSelectionAnswers, AnswerTag selectedAnswerTag, string selectedAnswerText, AWindowset selectedWindowset, AWindowGroup windowGroup) {
      InitializedSelectProductSelectionAnswerParams(addFormBusinessLogicObject, allDataAccess, autoAdvance, configuratorState, currentProductTree, currentQuestionIndex, currentQuestionInfo, layoutQuestionsBusinessLogic, numericDisplayParametersObject, productSelectionIsForChangeWorkflow, productSelectionSection, productSelectionWindowset, restoreProductSelectionAnswers, selectedAnswerTag, selectedAnswerText, selectedWindowset, windowGroup);
    }

    private void InitializedSelectProductSelectionAnswerParams(AddFormBusinessLogic addFormBusinessLogicObject, MultiBrandDataAccess allDataAccess, bool autoAdvance, CurrentConfiguratorState configuratorState, ProductTreeInfo currentProductTree, int currentQuestionIndex, QuestionInformation currentQuestionInfo, BusinessLogicLayoutQuestions layoutQuestionsBusinessLogic, NumericDisplayParameters numericDisplayParametersObject, bool productSelectionIsForChangeWorkflow, QuestionSectionInformation productSelectionSection, AWindowset productSelectionWindowset, bool restoreProductSelectionAnswers, AnswerTag selectedAnswerTag, string selectedAnswerText, AWindowset selectedWindowset, AWindowGroup windowGroup) {
      AddFormBusinessLogicObject = addFormBusinessLogicObject;
      AllDataAccess = allDataAccess;
      AutoAdvance = autoAdvance;
      ConfiguratorState = configuratorState;
      CurrentProductTree = currentProductTree;
      CurrentQuestionIndex = currentQuestionIndex;
      CurrentQuestionInfo = currentQuestionInfo;
      // Not a parameter, so it starts false and changes only through a later assignment.
      IsStepsConfigurator = false;
      LayoutQuestionsBusinessLogic = layoutQuestionsBusinessLogic;
      NumericDisplayParametersObject = numericDisplayParametersObject;
      ProductSelectionIsForChangeWorkflow = productSelectionIsForChangeWorkflow;
      ProductSelectionSection = productSelectionSection;
      ProductSelectionWindowset = productSelectionWindowset;
      // Starts as an empty list rather than null, so quick codes can be added right away.
      QuickCodeList = new List<QuickCode>();
      RestoreProductSelectionAnswers = restoreProductSelectionAnswers;
      SelectedAnswerTag = selectedAnswerTag;
      SelectedAnswerText = selectedAnswerText;
      SelectedWindowset = selectedWindowset;
      // A fresh instance from the parameterless constructor: the four site flags and
      // DidCustomAlignment are false, and its mull lists stay null until Initialize runs.
      SideBySideParams = new SideBySideStackingParams();
      WindowGroup = windowGroup;
    }

    /// <summary>
    /// Copy constructor
    /// </summary>
    /// <param name="original"></param>
    public SelectProductSelectionAnswerParams(SelectProductSelectionAnswerParams original) {
      // Copies references, not contents. The new object shares the data access, state, lists,
      // stack and SideBySideParams with the original, so mutating any of them through either
      // instance affects both. Only replacing a property on one instance leaves the other
      // unchanged.
      AddFormBusinessLogicObject = original.AddFormBusinessLogicObject;
      AllDataAccess = original.AllDataAccess;
      AutoAdvance = original.AutoAdvance;
      ConfiguratorState = original.ConfiguratorState;
      CurrentProductTree = original.CurrentProductTree;
      CurrentQuestionIndex = original.CurrentQuestionIndex;
      CurrentQuestionInfo = original.CurrentQuestionInfo;
      GatherWindowSetIDOnly = original.GatherWindowSetIDOnly;
      IsStepsConfigurator = original.IsStepsConfigurator;
      LayoutQuestionsBusinessLogic = original.LayoutQuestionsBusinessLogic;
      NumericDisplayParametersObject = original.NumericDisplayParametersObject;
      PartDataParams = original.PartDataParams;
      PreviouslySelectedQuestions = original.PreviouslySelectedQuestions;
      ProductSelectionIsForChangeWorkflow = original.ProductSelectionIsForChangeWorkflow;
      ProductSelectionSection = original.ProductSelectionSection;
      ProductSelectionWindowset = original.ProductSelectionWindowset;
      // The copy and the original add to the same quick code list.
      QuickCodeList = original.QuickCodeList;
      RestoreProductSelectionAnswers = original.RestoreProductSelectionAnswers;
      SelectedAnswerText = original.SelectedAnswerText;
      SelectedWindowset = original.SelectedWindowset;
      SideBySideParams = original.SideBySideParams;
      TakeoffData = original.TakeoffData;
      WindowGroup = original.WindowGroup;
      AssessmentWindowGroup = original.AssessmentWindowGroup;
      UserConfigurationChanges = original.UserConfigurationChanges;
      ProductListSelections = original.ProductListSelections;
      UsingProductList = original.UsingProductList;
      ChangeWorkflowIsForClearAnswers = original.ChangeWorkflowIsForClearAnswers;
    }
  }
}
