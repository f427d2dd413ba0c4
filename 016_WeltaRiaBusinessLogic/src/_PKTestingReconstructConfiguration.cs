/*
 * Three plain data holders carry the state of rebuilding a window group: one bundles the inputs,
 * one gathers working objects and lookup maps during the rebuild, and one returns the result. They
 * only store values, so any rule about order or content lives in the code that fills and reads
 * them.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections.Generic;
namespace WeltaRia.BusinessLogic
{
    public class ReconstructWindowGroupParam
    {
        /// <summary>
        /// Each argument goes unchanged into its matching property; nothing is checked, so nulls
        /// and any version number pass straight through, and every property can be reassigned
        /// later.
        /// </summary>
        public ReconstructWindowGroupParam(AWindowGroup windowGroupToReconstruct, NumericDisplayParameters numericDisplayParameters, MultiBrandDataAccess allDataAccess, ConfiguratorAppObject configuratorAppObject, clsApplicationObject appObject, string token, int pkVersionNumber, PricingVersions pricingVersion, clsQuotation quote, DateTime markupDate)
        {
            WindowGroupToReconstruct = windowGroupToReconstruct;
            NumericDisplayParams = numericDisplayParameters;
            AllDataAccess = allDataAccess;
            ConfiguratorAppObject = configuratorAppObject;
            AppObject = appObject;
            Token = token;
            PKVersionNumber = pkVersionNumber;
            PricingVersion = pricingVersion;
            Quote = quote;
            MarkupDate = markupDate;
        }

        public AWindowGroup WindowGroupToReconstruct { get; set; }
        public NumericDisplayParameters NumericDisplayParams { get; set; }
        public MultiBrandDataAccess AllDataAccess { get; set; }
        public ConfiguratorAppObject ConfiguratorAppObject { get; set; }
        public clsApplicationObject AppObject { get; set; }
        public string Token { get; set; }
        public int PKVersionNumber { get; set; }
        public PricingVersions PricingVersion { get; set; }
        public clsQuotation Quote { get; set; }
        public DateTime MarkupDate { get; set; }
    }

    public class ReconstructWindowGroupInfo
    {
        /// <summary>
        /// Only this set is created here; every other reference and collection property starts null
        /// and must be assigned before it is read or added to.
        /// </summary>
        public ReconstructWindowGroupInfo()
        {
            // Being a set, adding equal details twice keeps one entry, judged by that type's
            // equality.
            TotalQuestionsIncluded = new HashSet<PKTestingMismatchQuestionDetails>();
        }
        /// <summary>
        /// Several properties come in same-typed ToReconstruct and Reconstructed pairs, so code
        /// comparing the two sides needs both of them set.
        /// </summary>
        public AddFormBusinessLogic AddFormBusLogicToReconstruct { get; set; }
        public ItemBusinessLogic ItemBusLogicToReconstruct { get; set; }
        public ItemBusinessLogic ItemBusLogicReconstructed { get; set; }
        public AddFormBusinessLogic AddFormBusLogicReconstructed { get; set; }
        public BusinessLogicLayoutQuestions BusLogicLayoutQuestions { get; set; }
        public BusinessLogicDEC BusLogicDEC { get; set; }
        public BusinessLogicWrapping BusLogicWrapping { get; set; }
        public MultiBrandDataAccess AllDataAccessToReconstruct { get; set; }
        public MultiBrandDataAccess AllDataAccessReconstructed { get; set; }
        public ProductTreeInfo InitialProductTree { get; set; }
        public QuestionSectionInformation NewProductSelectionSection { get; set; }
        public List<QuestionSectionInformation> NewQuestionSections { get; set; }
        public AWindowGroup ReconstructedWindowGroup { get; set; }
        public List<Guid> ForceDiffersBreakoutsForQuestions { get; set; }
        public AWindowset ProductSelectionWindowset { get; set; }
        public bool ResetGrilleTruncation { get; set; }
        public Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs { get; set; }
        /// <summary>
        /// These caches nest a second dictionary under each outer Guid key, so a lookup must first
        /// find or create the inner dictionary for that key.
        /// </summary>
        public Dictionary<Guid, Dictionary<int, Guid>> WindowSetStaticPropIDs { get; set; }
        public Dictionary<Guid, Dictionary<Guid, Guid>> WindowSetDimensionCache { get; set; }
        public Dictionary<Guid, Dictionary<Guid, Guid>> WrappingQuestionCache { get; set; }
        public Dictionary<Guid, Dictionary<Guid, Guid>> WrappingCategoryCache { get; set; }
        public Dictionary<int, Guid> HorizontalMullExtensibleQuestionsCache { get; set; }
        public Dictionary<int, Guid> VerticalMullExtensibleQuestionsCache { get; set; }
        public HashSet<PKTestingMismatchQuestionDetails> TotalQuestionsIncluded { get; set; }
    }

    /// <summary>
    /// Nothing is set on construction, so both properties stay null until the caller assigns them.
    /// </summary>
    public class ReconstructOutput
    {
        public PKTestingReconstructConfigurationOutput ReturnReconstructOutput { get; set; }
        public AWindowGroup ReconstructedWindowGroup { get; set; }
    }
}
