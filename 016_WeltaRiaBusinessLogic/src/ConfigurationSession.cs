using ZALDETIA.CommonLibrary;
using static ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic.SavedState;
using WeltaRia.Data;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace WeltaRia.BusinessLogic
{
	/// <summary>
	/// An object that tracks the state of a web configurator session for a window (DEC mode only).
	/// </summary>
	/// <remarks>
	/// This object generally stores UI state across postbacks and caches business logic on a per
	/// window basis. The exception to this rule is the sides configurator, where state is managed
	/// by the desktop configurator, and caching on a per-unit or per-side basis is not really needed.
	/// </remarks>
	public class ConfigurationSession
	{
		#region Simple Properties (generally set only on construction)
		public string TopInfo { get; private set; }
		/// <summary>
		/// A flag that indicates if the user choose to accept and copy the line
		/// </summary>
		bool IsAcceptAndCopyLine { get; set; }
		/// <summary>
		/// Is the session currently in a subconfigurator?
		/// </summary>
		public bool InSubconfigurator { get { return this.SubconfiguratorContextInformation != null; } }
		/// <summary>
		/// Has the session completed - should the package be closed after the most recent postback
		/// completes?
		/// </summary>
		public bool HasEnded { get; private set; }
		/// <summary>
		/// If not null, stores an exception that occurred during the session.
		/// </summary>
		public Exception Exception { get; private set; }
		/// <summary>
		/// Stores the time that the configuration was started.
		/// </summary>
		private DateTime ConfigurationStartTime { get; set; }
		/// <summary>
		/// Stores the changes made over the lifetime of the session.
		/// </summary>
		public RecordedChanges RecordedChanges { get; set; }
		/// <summary>
		/// Stores information about performance of the web configurator session.
		/// </summary>
		public WebConfiguratorSessionPerformanceInfo PerformanceInfo { get; set; }
		/// <summary>
		/// A count of the number of mouse clicks that we believe happened on answers.
		/// </summary>
		/// <remarks>This field must be updated by the UI, which must maintain record of the actions it displayed and that the user performed.</remarks>
		public int NumAnswerClicks { get; set; }
		/// <summary>
		/// A count of the number of mouse clicks that we believe happened for navigation.
		/// </summary>
		/// <remarks>This field must be updated by the UI, which must maintain record of the actions it displayed and that the user performed.</remarks>
		public int NumNavClicks { get; set; }
		/// <summary>
		/// A count of the number of key strokes that we believe happened on answers.
		/// </summary>
		/// <remarks>This field must be updated by the UI, which must maintain record of the actions it displayed and that the user performed.</remarks>
		public int NumAnswerKeyStrokes { get; set; }
		/// <summary>
		/// A count of the number of key strokes that we believe happened for navigation.
		/// </summary>
		/// <remarks>This field must be updated by the UI, which must maintain record of the actions it displayed and that the user performed.</remarks>
		public int NumNavKeyStrokes { get; set; }
		/// <summary>
		/// Stores the list of possible preferences that may be auto selected based on the project, if any
		/// </summary>
		public GlobalChangeList Preferences { get; set; }
        /// <summary>
        /// Stores the favorite data ID if a MF was used to support building a window/window group.
        /// </summary>
        public int? ConfigurationFavoriteID { get; private set; }
        #endregion

        #region Properties needed to be setup before Construction complete.
        /// <summary>
        /// The preferences that apply for the product selection dimension questions for
        /// the new dataaccess object.
        /// </summary>
        /// <remarks>This is done by calling <see cref="IAppDataAccess.GetPreferenceLookupDictionary"/>.</remarks>
        IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> DimensionPreferences { get; set; }
		/// <summary>
		/// The preferences that apply for the product selection non-dimension questions for
		/// the new dataaccess object.
		/// </summary>
		/// <remarks>This is done by calling <see cref="IAppDataAccess.GetPreferenceLookupDictionary"/>.</remarks>
		IDictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences> NonDimensionPreferences { get; set; }
        /// <summary>
        /// The language specific information that is to be used in our subconfiguration tool.
        /// </summary>
        ProductTreeInfo ChangeWorkflowProductTree { get; set; }
        /// <summary>
        /// Stores IDs of horizontal mulls in scope for the current question-of-interest.
        /// </summary>
        /// <remarks>
        /// This is the full set in scope - it is not narrowed to MullList items. This is updated
        /// by the refresh each time the questions of interest change, it is not
        /// stored with SavedState.
        /// </remarks>
        List<Guid> SelectedHorizontalMullIDs { get; set; }
        /// <summary>
        /// Stores IDs of vertical mulls in scope for the current question-of-interest.
        /// </summary>
        /// <remarks>
        /// This is the full set in scope - it is not narrowed to MullList items. This is updated
        /// by the refresh each time the questions of interest change, it is not
        /// stored with SavedState.
        /// </remarks>
        List<Guid> SelectedVerticalMullIDs { get; set; }
        /// <summary>
        /// Stores the questions to ask for the current configuration state.
        /// </summary>
        /// <remarks>This is updated by session methods that would change it.</remarks>
        public List<QuestionSectionInformation> QuestionSections { get; private set; }
        /// <summary>
        /// Stores window IDs in scope for the current question of interest.
        /// </summary>
        /// <remarks>
        /// This is the full set in scope - it is not narrowed to AWindow items. This is updated
        /// by the refresh each time the questions of interest change, it is not
        /// stored with SavedState.
        /// </remarks>
        List<Guid> SelectedWindowIDs { get; set; }
        #endregion

        #region Properties needed to be setup after Construction complete.
        /// <summary>
        /// A list of all units contained within the window group, for operating on via the sub-unit
        /// questions.
        /// </summary>
        public List<SelectableUnitInformation> SelectableUnits { get; private set; }
        /// <summary>
        /// If more than one unit is selected, stores the guids of selected items - else, is null.
        /// </summary>
        public List<Guid> CurrentSelectedUnits { get; private set; }
        /// <summary>
		/// Tests if the question and answers will show only the units selected.
		/// </summary>
		/// <returns>A value indicating whether the question and answers will show only the units that are selected.</returns>
		public bool DisplayingQandAForSelectedUnits() { return this.CurrentSelectedUnits != null; }
		/// <summary>
		/// Tests if the question and answers will show common properties over  all of the units.
		/// </summary>
		/// <returns>
		/// A value indicating whether the question and answers will show common properties over 
		/// all of the units.
		/// </returns>
		public bool DisplayingQandAForCommonOverAllUnits() { return this.CurrentSelectedUnits == null; }
        /// <summary>
        /// Switches the session to show all of the common question and answers over all of the units of the
        /// window group.
        /// </summary>
        private void SwitchToDisplayQandAForCommonOverAllUnits() { this.CurrentSelectedUnits = null; }
        /// <summary>
        /// If there are no selected units, then the questions and answers which are common over
        /// all of the units of the window group will be displayed. This method switches the session
        /// to that mode.
        /// </summary>
        /// <returns>A value indicating whether the display was switched to DisplayQandAForCommonOverAllUnits</returns>
        private bool SwitchToDisplayQandAForCommonOverAllUnitsIfThereAreNoSelectedUnitsRemaining()
        {
            bool switchedTo = (this.CurrentSelectedUnits.Count == 0);
            if (switchedTo) SwitchToDisplayQandAForCommonOverAllUnits();
            return switchedTo;
        }
        /// <summary>
        /// Test to indicate if the line has been booked into a sales order
        /// </summary>
        public bool WasBooked { get; set; }
        #endregion

        #region Fields
        /// <summary>
        /// Stores the text to use when displaying the title of the current configuration screen.
        /// </summary>
        private string m_strTopInfo = null;
		/// <summary>
		/// Stores whether the preferences have been made available on the data access object for
		/// this line.
		/// </summary>
		private bool m_bDataAccessHasPreferences;
		/// <summary>
		/// A snapshot of the references to QAObject at the previous business logic refresh.
		/// </summary>
		/// <remarks>This may be needed to determine which objects may need to be worked with when the reset answer API is called.</remarks>
		private List<QASnapshot> OldQASnapshots;
		/// <summary>
		/// Stores the queue of all of the changes that need to be made in order to apply or restore this session.
		/// </summary>
		private Queue<RecordedChange> _changesBeingReplayed = null;
		/// <summary>
		/// Store any PK error messages that occurred while converting a favorite to a window group.
		/// </summary>
		private ArrayList _myFavoritePKUpdateMessages = null;
		/// <summary>
		/// Stores a flag that indicates if we use my favorite/stored project to configurator a line
		/// </summary>
		private bool _useMyFavoriteToConfigureLine;
		/// <summary>
		/// Stores the info config specific parameters provided when the configuration session was created.
		/// </summary>
		private ConfigurationSessionParameters _configInfo;

		private SideBySideStackingParams _sideBySideParams;
        /// <summary>
        /// The language specific information that is all ready in our catalog.
        /// </summary>
        ProductTreeInfo FullProductTree;
        /// <summary>
        /// A flag indicating if the unit has been completed. 
        /// </summary>
        bool IsUnitComplete { get; set; }
        /// <summary>
		/// Compatibility option used in <see cref="RefreshQuestionsDuringProductSelection"/>. This is used to speed
		/// up the tbl_pp_dimension_by_tree lookup by precalculating an approximation of how many levels the tree goes down.
		/// </summary>
		int _previousQuoteAssociatedProductGroupCount;
		/// <summary>
		/// The visual indicators for the mulled units in the configuration.
		/// </summary>
		private Dictionary<Guid, VisualIndicator> _mullVisualIndicators;
		/// <summary>
		/// The visual indicators for the windows in the configuration.
		/// </summary>
		private Dictionary<AWindow, VisualIndicator> _windowVisualIndicators;
		/// <summary>
		/// The visual indicators for the windowsets in the configuration.
		/// </summary>
		private Dictionary<AWindowset, VisualIndicator> _windowsetVisualIndicators;
		/// <summary>
		/// The part tree nodes, grouped by additional database ID.
		/// </summary>
		private Dictionary<int, List<PartTreeNode>> m_lsAllPartTreeNodesByAdditionalDatabaseID = new Dictionary<int, List<PartTreeNode>>();
		#endregion

		#region Private Properties
		/// <summary>
		/// Stores counts of the number of times that preferences were used.
		/// </summary>
		int _grillePreferencesUsed = 0, _windowPreferencesUsed = 0;
		/// <summary>
		/// For tracking purposes, stores the window that is being edited when a new LIM is being created to represent
		/// an edited line.
		/// </summary>
		AWindowGroup _originalEditWindowGroup;
		#endregion

		#region Steps Properties

		/// <summary>
		/// Stores the possible steps that can be presented to the customer.
		/// </summary>
		AvailableStepSetInformation _possibleStepSet;
		/// <summary>
		/// The list of questions that are displayed on the product selection screen - this is the only question section
		/// that is not a part of the business logic.
		/// </summary>
		QuestionSectionInformation _productSelectionSection;
		/// <summary>
		/// Exposes the steps that should be presented to the customer.
		/// </summary>
		public StepSetInformation StepsForEndUserDisplay { get; private set; }

		#endregion

		#region Session State Properties

		/// <summary>
		/// Gets a value indicating whether the main configurator is editing an existing line.
		/// </summary>
		public bool ForEdit
		{
			get
			{
				ConfigurationSessionContexts context = this.MainConfiguratorContext;
				return context == ConfigurationSessionContexts.EditLine
					|| context == ConfigurationSessionContexts.ChangeToSimilarProduct
					|| context == ConfigurationSessionContexts.BuildFromAssessment;
			}
		}
		/// <summary>
		/// Gets the context of the main configurator (even while a subconfigurator is open).
		/// </summary>
		private ConfigurationSessionContexts MainConfiguratorContext
		{
			get
			{
				if (this.SubconfiguratorContextInformation != null)
					return this.SubconfiguratorContextInformation.MainConfiguratorContext;
				return this.Context;
			}
		}
		/// <summary>
		/// All the messages (limitations and conflict notifications) to display.
		/// </summary>
		private LimitationList AllMessages { get; set; }
		/// <summary>
		/// The limitation messages for the current window group.
		/// </summary>
		public LimitationList LimitationMessages { get; set; }
		/// <summary>
		/// The conflict notification messages generated by the most recent answer.
		/// </summary>
		public LimitationList ConflictNotificationMessages { get; private set; }
		/// <summary>
		/// The primes for the main drawing.
		/// </summary>
		public DorroTo.RenderControl.Primes.PrimeContainerList MainDrawingPrimes { get; set; }
		/// <summary>
		/// The special order status of the line.
		/// </summary>
		public SpecialOrderStatus SpecialOrderStatus { get; set; }
		/// <summary>
		/// Indicates if the line was once approved as a special order.
		/// </summary>
		private bool OnceSpecialOrderApproved { get; set; }
		/// <summary>
		/// Questions for which the differs breakouts are forced to show.
		/// </summary>
		private List<Guid> ForceDiffersBreakoutsForQuestions { get; set; }
		/// <summary>
		/// Questions which are forced to be displayed as common.
		/// </summary>
		private List<Guid> ForceCommonQuestions { get; set; }
		private Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs { get; set; }
		private Dictionary<Guid, Dictionary<int, Guid>> WindowSetStaticPropIDs { get; set; }
		private Dictionary<Guid, Dictionary<Guid, Guid>> WindowSetDimensionCache { get; set; }
		private Dictionary<Guid, Dictionary<Guid, Guid>> WrappingQuestionCache { get; set; }
		private Dictionary<Guid, Dictionary<Guid, Guid>> WrappingCategoryCache { get; set; }
		private Dictionary<int, Guid> HorizontalMullExtensibleQuestionsCache { get; set; }
		private Dictionary<int, Guid> VerticalMullExtensibleQuestionsCache { get; set; }
		/// <summary>
		/// The method used to complete the initial configuration of the line.
		/// </summary>
		private InitialConfigurationMethods CompletedInitialConfigurationMethod { get; set; }
		/// <summary>
		/// Indicates that the change workflow was started to clear answers.
		/// </summary>
		private bool ChangeWorkflowIsForClearAnswers { get; set; }
		/// <summary>
		/// The product tree currently in use.
		/// </summary>
		private ProductTreeInfo CurrentProductTree { get; set; }
		/// <summary>
		/// The method that will be used to complete the initial configuration, once it completes.
		/// </summary>
		public InitialConfigurationMethods TentativeInitialConfigurationMethod { get; set; }
		/// <summary>
		/// The parameters supplied when the session was created.
		/// </summary>
		public ConfigurationSessionParameters Parameters { get { return _configInfo; } }
		/// <summary>
		/// The current context of the session.
		/// </summary>
		public ConfigurationSessionContexts Context { get; private set; }
		/// <summary>
		/// The line item master being configured.
		/// </summary>
		private clsLineItemMaster NextLIM { get; set; }
		/// <summary>
		/// The window group being configured.
		/// </summary>
		public AWindowGroup WindowGroup { get; private set; }
		/// <summary>
		/// The windowset chosen during product selection.
		/// </summary>
		private AWindowset ProductSelectionWindowset { get; set; }
		private AddFormBusinessLogic AddFormBusinessLogic { get; set; }
		private BusinessLogicLayoutQuestions BusinessLogicLayoutQuestions { get; set; }
		private BusinessLogicDEC BusinessLogicDEC { get; set; }
		private BusinessLogicWrapping BusinessLogicWrapping { get; set; }
		private CustomerPricingBusinessLogic CustomerPricingBL { get; set; }
		/// <summary>
		/// Information about the open subconfigurator, or null.
		/// </summary>
		private SubsessionContextInformation SubconfiguratorContextInformation { get; set; }
		public NumericDisplayParameters NumericDisplayParameters { get; private set; }
		public CurrentConfiguratorState CurrentConfiguratorState { get; private set; }
		/// <summary>
		/// The display line number of the line being configured.
		/// </summary>
		public int LineNumber { get { return this.NextLIM.NumberForDisplay; } }
		/// <summary>
		/// Indicates if the line was modified in this session.
		/// </summary>
		public bool Modified { get; set; }
		public List<Tuple<QuestionInformation, Limitations>> QuestionLimitationList { get; private set; }

		#endregion

		#region Misc Private

		/// <summary>
		/// A flag that indicates if any window confinguration was done for the session.
		/// Used to determine if we need to switch from color chooser to product tiles.
		/// </summary>
		bool _productSelectionIsForChangeWorkflow;
		/// <summary>
		/// The windowset selected within the main window group.
		/// </summary>
		AWindowset _selectedWindowset;
		/// <summary>
		/// The index of _selectedWindowset within the main window group.
		/// </summary>
		int _selectedWindowsetIndex;
		/// <summary>
		/// The window group as it appears before any mulling actions have occurred.
		/// </summary>
		AWindowGroup _assessmentWindowGroup;
		/// <summary>
		/// A non-null value if we are supposed to figure out what to do after a user clicks an
		/// answer.
		/// </summary>
		/// <remarks>
		/// This provides the state that is needed to determine if we should ignore property conflict
		/// notifications and force the initiating question's properties to common. (The answers
		/// may in some cases have been selected due to system logic instead of the user.)
		/// </remarks>
		private QuestionInformationForReselection _questionBeingAnswered;
		/// <summary>
		/// The set of question-oriented conflict notification messages (from <see cref="ConflictNotificationMessages"/>
		/// that are associated with the answer the user just chose. (The user may never see the question and answers
		/// that generated those messages.)
		/// </summary>
		private QuestionInformationForReselection _questionThatTriggeredConflictNotifications;
		/// <summary>
		/// Stores calculated pricing information (dealer) for a configured line.
		/// </summary>
        public CustomerPricingOutput CustomerPrice;
		/// <summary>
		/// Caches the result of the GetAvailableDrawingsForDEC API, set back to null if things change.
		/// </summary>
		private DrawingSectionList _availableDrawings;
		#endregion
		#region Customer Pricing Private Properties
		/// <summary>
		/// A quote used by customer pricing that is stored between asynch callbacks.
		/// </summary>
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation _customerPriceWorkerQuote;
		/// <summary>
		/// The data member to store the snapshot of windowgroup which is used for cloning. <see cref="WindowGroupCloneSnapshot"/>
		/// </summary>
		private WindowGroupCloneSnapshot _currentWindowGroupCloneSnapshot;
		/// <summary>
		/// The data access object which is used in the cloned data access object.
		/// </summary>
		private IAppDataAccess _dataAccessClone;
		#endregion
		#region Predictive Pricing Private Properties
		/// <summary>
		/// The worker quote used in computing predictive prices for questions.
		/// </summary>
		/// <remarks>We keep this object between postbacks so that the caches are linked.</remarks>
		private clsQuotation _answerPredictionWorkerQuote;
		#endregion

		/// <summary>
		/// Do general work when the constructor is finished
		/// </summary>
		/// <param name="configInfo">
		/// The platform specific objects needed to run the class.
		/// </param>
		private void ConstructorShared(ConfigurationSessionParameters configInfo)
		{
			_configInfo = configInfo;
			this.SubconfiguratorContextInformation = null;
			this.LimitationMessages = new LimitationList();
			this.AllMessages = new LimitationList();
			this.MainDrawingPrimes = new DorroTo.RenderControl.Primes.PrimeContainerList();
			this.ConflictNotificationMessages = new LimitationList();
			this.QuestionLimitationList = new List<Tuple<QuestionInformation, Limitations>>();
			this.SelectableUnits = new List<SelectableUnitInformation>();
			this.CustomerPrice = new CustomerPricingOutput();

			this.AddFormBusinessLogic = new AddFormBusinessLogic(_configInfo.AllDataAccess, _configInfo.ConfiguratorAppObject, true);
			this.ItemBusinessLogic = new ItemBusinessLogic(_configInfo.AllDataAccess, _configInfo.ConfiguratorAppConfig, _configInfo.CenterpointApplicationObject);
			this.BusinessLogicLayoutQuestions = new BusinessLogicLayoutQuestions(_configInfo.ConfiguratorAppObject, true);
			this.BusinessLogicDEC = new BusinessLogicDEC(_configInfo.ConfiguratorAppObject, true);
			this.BusinessLogicWrapping = new BusinessLogicWrapping(_configInfo.ConfiguratorAppObject, true);
			this.CustomerPricingBL = new CustomerPricingBusinessLogic(_configInfo.ConfiguratorAppObject);
			this.NumericDisplayParameters = new NumericDisplayParameters(_configInfo.DisplayMeasurementType, ManufacturerMeasurementTypes.Unknown, _configInfo.FractionTolerance);

			this.Preferences = configInfo.Preferences;

			this.RecordedChanges = new RecordedChanges();
			this.PerformanceInfo = new WebConfiguratorSessionPerformanceInfo();
		}

		/// <summary>
		/// Initializes a new, empty ConfigurationSession
		/// </summary>
		/// <param name="configInfo">The platform specific objects needed to run the class.</param>
		/// <param name="context">Indicates the context under which this configuration session is starting or continuing.</param>
		/// <remarks>Use contexts such as NewLine instead of subconfiguration modes.</remarks>
		public ConfigurationSession(ConfigurationSessionParameters configInfo, ConfigurationSessionContexts context)
		{
			//Lots of constraints during construction because context rules out some possibilities - test those up front.
			switch (context)
			{
				case ConfigurationSessionContexts.SubconfiguratorForSelected:
					throw new ArgumentException("Unit selection mode is not accomplished with a subconfigurator for a session.");
				case ConfigurationSessionContexts.SubconfiguratorForMulledUnit:
				case ConfigurationSessionContexts.SubconfiguratorForMullWindowGroup:
					//These contexts may not be main configurator contexts, so they don't make sense as the context value to construct with.
					throw new ArgumentException("Subconfigurator contexts cannot be used to construct the session.");
				case ConfigurationSessionContexts.ChangeToSimilarProduct:
				case ConfigurationSessionContexts.BuildFromAssessment:
					throw new NotImplementedException("The specified context has not been implemented in this class yet.");
				case ConfigurationSessionContexts.NewLine:
				case ConfigurationSessionContexts.EditLine:
					if (configInfo.MainDataAccess.InSunRoomConfigurator)
						throw new NotImplementedException("Sunroom configurations have not been implemented in this class yet.");
					this.ConstructorShared(configInfo);
					this.Context = context;
					this.InitializeTopInfo();
					this.InitializeConfiguration();
					return;
				default:
					throw new NotImplementedException("The specified context has not been implemented.");
			}
		}

        /// <summary>
        /// Loads a configuration session from saved state.
        /// </summary>
        /// <param name="configInfo">The configure information.</param>
        /// <param name="savedState">State of the saved.</param>
		public ConfigurationSession(ConfigurationSessionParameters configInfo, byte[] savedState)
		{
			//Setup the state that this class needs to set the actual properties.
			this.ConstructorShared(configInfo);
			ConfigurationSessionSavedState savedSessionState = new ConfigurationSessionSavedState();
			savedSessionState.LoadBinarySerialization(savedState);
			this.Context = savedSessionState.MainConfiguratorContext;
			this.HasEnded = savedSessionState.HasEnded;
			this.NumAnswerClicks = savedSessionState.NumAnswerClicks;
			this.NumNavClicks = savedSessionState.NumNavClicks;
			this.NumAnswerKeyStrokes = savedSessionState.NumAnswerKeyStrokes;
			this.NumNavKeyStrokes = savedSessionState.NumNavKeyStrokes;
			_configInfo.TouchQuoteParameters = savedSessionState.TouchQuoteParameters;
			_configInfo.OutputLineItemMasters = savedSessionState.OutputLineItemMasters;
			if (savedSessionState.InitialProductListSelections != null)
				_configInfo.InitialProductListSelections = BusinessLogicProductLists.LoadProductListSelections(savedSessionState.InitialProductListSelections, _configInfo.AllDataAccess);
            this.ConfigurationFavoriteID = savedSessionState.ConfigurationFavoriteID;
			this.PerformanceInfo = savedSessionState.PerformanceInfo;
			this.InitializeTopInfo();
			// Passing true makes product selection skip the automatic single-answer step. Replay
			// then reproduces only the recorded answers and does not add an extra answer the
			// recording never saw.
			this.InitializeConfiguration(true);
			// InitializeConfiguration stamps the start time with the current time, so the saved
			// start time is restored after it. Setting it earlier would be overwritten.
			this.ConfigurationStartTime = savedSessionState.ConfigurationStartTime;
			// Replay runs after InitializeConfiguration has built the starting window group, and
			// before the position-based cache remapping below. The remapping depends on the
			// windowsets and mull groups that replay produces.
			this.ReplayUserChanges(savedSessionState.RecordedChanges);
			// The saved list replaces the list that replay itself filled in. Each replayed action
			// also records a change, so keeping the replay-built list would leave a second copy of
			// the same history.
			this.RecordedChanges = savedSessionState.RecordedChanges;
			if (savedSessionState.MullGroupIds != null && savedSessionState.MullGroupIds.Count > 0)
			{
				int count = 0;
				foreach(AMullWindowGroup mwg in this.WindowGroup.mullWindowGroups)
				{
					if (count < savedSessionState.MullGroupIds.Count)
					{
						Guid oldID = savedSessionState.MullGroupIds[count];
						Guid newID = mwg.ID;
						Dictionary<Guid, Guid> guidMap;
                        //Puts the IDs of the new mull win group objects into the caches where they will be looked up later.
						if (savedSessionState.WrappingCategoryCache != null && savedSessionState.WrappingCategoryCache.TryGetValue(oldID, out guidMap))
							this.WrappingCategoryCache[newID] = new Dictionary<Guid, Guid>(guidMap);
						if (savedSessionState.WrappingQuestionCache != null && savedSessionState.WrappingQuestionCache.TryGetValue(oldID, out guidMap))
							this.WrappingQuestionCache[newID] = new Dictionary<Guid, Guid>(guidMap);
					}
					count++;
				}
			}
			if (savedSessionState.WindowSetIds != null && savedSessionState.WindowSetIds.Count > 0)
			{
				int count = 0;
				foreach(AWindowset ws in this.WindowGroup.WindowSets)
				{
					if (count < savedSessionState.WindowSetIds.Count)
					{
						Guid oldID = savedSessionState.WindowSetIds[count];
						Guid newID = ws.ID;
						Dictionary<Guid, Guid> guidMap;
						Dictionary<int, Guid> staticPropMap;
                        //Puts the IDs of the new window set objects into the caches where they will be looked up later.
						if (savedSessionState.WindowSetDimensionCache != null && savedSessionState.WindowSetDimensionCache.TryGetValue(oldID, out guidMap))
							this.WindowSetDimensionCache[newID] = new Dictionary<Guid, Guid>(guidMap);
						if (savedSessionState.WindowSetStaticPropIDs != null && savedSessionState.WindowSetStaticPropIDs.TryGetValue(oldID, out staticPropMap))
							this.WindowSetStaticPropIDs[newID] = new Dictionary<int, Guid>(staticPropMap);
					}
					count++;
				}
			}

			//Do state restore
			if (savedSessionState.WindowGroupTipToTipDimensionIDs != null)
				this.WindowGroupTipToTipDimensionIDs = savedSessionState.WindowGroupTipToTipDimensionIDs;
			if (savedSessionState.HorizontalMullExtensibleQuestionsCache != null)
				this.HorizontalMullExtensibleQuestionsCache = savedSessionState.HorizontalMullExtensibleQuestionsCache;
			if (savedSessionState.VerticalMullExtensibleQuestionsCache != null)
				this.VerticalMullExtensibleQuestionsCache = savedSessionState.VerticalMullExtensibleQuestionsCache;
			// Saved tree mappings restore the unique identifiers that recorded question indexes
			// and answers were built against. Without them, restored question identifiers could
			// fail to match the tree nodes.
			if (savedSessionState.HadFullTree && this.FullProductTree != null)
				ItemBusinessLogic.SetUniqueIdentifiers(this.FullProductTree.ProductTree, savedSessionState.FullTreeMapping);
			// When the current tree is the same object as the full tree and the full mapping was
			// already applied, the second mapping is skipped so the same tree is not remapped
			// twice.
			if (savedSessionState.HadCurrentTree && this.CurrentProductTree != null && !(this.CurrentProductTree == this.FullProductTree && savedSessionState.HadFullTree))
				ItemBusinessLogic.SetUniqueIdentifiers(this.CurrentProductTree.ProductTree, savedSessionState.CurrentTreeMapping);
            // In DEC mode the questions are refreshed without conflict detection, which would
            // otherwise compare against an empty snapshot. Any messages that refresh generates are
            // then replaced by the conflict notifications that were in place after replay.
            if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC)
			{
				//Redo the limitation and conflict notification messages from the messages generated by RefreshAllQuestions.
                QuestionInformationForReselection holder = _questionThatTriggeredConflictNotifications;
				// The conflict notifications produced by the last replayed answer are copied
				// first, because the list is cleared and refilled by the refresh below.
				ArrayList alteredConflictNotifications = new ArrayList(this.ConflictNotificationMessages);
				foreach (Limitations limitation in alteredConflictNotifications)
                    this.AllMessages.Remove(limitation);
				this.ConflictNotificationMessages.Clear();
				this.RefreshAllQuestions(skipConflictNotifications: true);
                
                foreach (Limitations limitation in this.ConflictNotificationMessages)
                        this.AllMessages.Remove(limitation);
				this.ConflictNotificationMessages.Clear();
				this.ConflictNotificationMessages.AddRange(alteredConflictNotifications);
				// The restored notifications are inserted at the front of AllMessages, the same
				// position RefreshAllQuestions uses when it adds conflict messages.
				this.AllMessages.InsertRange(0, alteredConflictNotifications);
                if (alteredConflictNotifications.Count > 0) //conflict messages were generated
                {
                    // The question that triggered the conflicts is set as the question being
                    // answered only for this rebuild, so the messages attach to the right
                    // question. It is cleared again straight afterwards, as ApplyMultichoiceAnswer
                    // does in its finally block.
                    this._questionBeingAnswered = holder;
                    this.BuildQuestionLimitationList(); //reapply messages
                    this._questionBeingAnswered = null;
                }
			}
            else if (_productSelectionSection != null)
            {
                //make sure it is up to date
                foreach (QuestionInformation question in _productSelectionSection.EnumerateQuestions())
                {
                    // Outside DEC mode, the product selection questions take their identifiers
                    // from their tree nodes, which now carry the restored mappings. The top-level
                    // question keeps its fixed identifier.
                    if (question.TreeNode != null && question.UniqueIdentifier != BusinessLogicQandA.TOP_LEVEL_PRODUCT_SELECTION_QUESTION_ID)
                        question.UniqueIdentifier = question.TreeNode.UniqueID;
                }
            }
		}

		/// <summary>
		/// Returns the specified preference
		/// </summary>
		/// <param name="brandId">Gets the brand id</param>
		/// <param name="questionName">Gets the question name</param>
        /// <param name="prefType">Gets the preference type</param>
		/// <returns>The preference, null if not found</returns>
        public GlobalChange GetPreference(int brandId, string questionName, ConfiguratorPreferenceType prefType)
        {
			GlobalChange change = null;
			if (this.Preferences !=null)
			{
				foreach(GlobalChange mod in this.Preferences)
					if (mod.BrandID==brandId
						&& mod.TreatAsPreference
						&& mod.Name.Trim().ToUpperInvariant()==questionName.Trim().ToUpperInvariant()
						&& mod.PreferenceType==prefType)
					{
						change = mod;
						break;
					}
			}
			return change;
		}

		/// <summary>
		/// Removes a given preference
		/// </summary>
		/// <param name="brandId">Gets the brand id</param>
		/// <param name="questionName">Gets the question name</param>
        /// <param name="prefType">Gets the preference type</param>
        public void RemovePreference(int brandId, string questionName, ConfiguratorPreferenceType prefType)
        {
			if (this.Preferences!=null)
			{
					GlobalChange change = this.GetPreference(brandId, questionName, prefType);
					if (change!=null)
						this.Preferences.Remove(change);
			}
		}

		/// <summary>
		/// Updates a given preference
		/// </summary>
		/// <param name="brandId">Gets the brand id</param>
		/// <param name="questionName">Gets the question name</param>
		/// <param name="answerName">Gets the replacement answer name value</param>
		/// <param name="answerValue">Gets the replacement answer value</param>
        /// <param name="prefType">Gets the preference type</param>
        public void UpdatePreference(int brandId, string questionName, string answerName, string answerValue, ConfiguratorPreferenceType prefType)
        {
			if (this.Preferences==null)
				this.Preferences = new GlobalChangeList();

			GlobalChange change = this.GetPreference(brandId, questionName, prefType);
			if (change !=null)
			{
				change.ReplacementAnswerValue = answerValue;
				change.ReplacementValue = answerName;
			}
			else
			{
				GlobalChange newChange = new GlobalChange();
				newChange.ReplacementValue = answerName;
				newChange.ReplacementAnswerValue = answerValue;
				newChange.BrandID = brandId;
				newChange.Name = questionName;
				newChange.MatchUnanswered = true;
                newChange.PreferenceType = prefType;
				this.Preferences.Add(newChange);
			}
		}

		/// <summary>
		/// Activates a preference
		/// </summary>
		/// <param name="brandId">Gets the brand id</param>
		/// <param name="questionName">Gets the question name</param>
        /// <param name="prefType">Gets the preference type</param>
        /// <returns>True if the preference was activated</returns>
        public bool ActivatePreference(int brandId, string questionName, ConfiguratorPreferenceType prefType)
        {
			return this.SetPreferenceActiveFlag(brandId, questionName, prefType, true);
		}

		/// <summary>
		/// Deactivates a preference
		/// </summary>
		/// <param name="brandId">Gets the brand id</param>
		/// <param name="questionName">Gets the question name</param>
        /// <param name="prefType">Gets the preference type</param>
        /// <returns>True if the preference was deactivated</returns>
        public bool DeactivatePreference(int brandId, string questionName, ConfiguratorPreferenceType prefType)
        {
            return this.SetPreferenceActiveFlag(brandId, questionName, prefType, false);
		}

		/// <summary>
		/// Sets a preference to the specified active value
		/// </summary>
		/// <param name="brandId">Gets the brand id</param>
		/// <param name="questionName">Gets the question name</param>
        /// <param name="prefType">Gets the preference type</param>
        /// <returns>True if the preference was found</returns>
        private bool SetPreferenceActiveFlag(int brandId, string questionName, ConfiguratorPreferenceType prefType, bool active)
        {
			bool retValue = false;
			if (this.Preferences !=null)
			{
				GlobalChange change = this.GetPreference(brandId, questionName, prefType);
				if (change !=null)
				{
					change.PreferenceIsActive = active;
					retValue=true;
				}
			}
			return retValue;
		}

        /// <summary>
        /// Performs the saved user changes (actions).
        /// </summary>
        /// <param name="changes">The changes.</param>
        /// <exception cref="System.InvalidOperationException">Cannot call this recursively.</exception>
        /// <exception cref="System.NotImplementedException">An entry was found during playback that can't be replayed. This session cannot be restored.</exception>
        private void ReplayUserChanges(RecordedChanges changes)
		{
			// The replay queue doubles as the re-entry guard and as the signal
			// HandleReplayOfPreferencesAndDefaults uses to read preference actions from the queue.
			// A nested replay would consume the outer replay's queue.
			if (_changesBeingReplayed != null)
				throw new InvalidOperationException("Cannot call this recursively.");
			try
			{
				// The recorded changes are copied into a queue. SetInDECMode, reached during
				// replay, may dequeue ApplyWebPreferences and ApplySecondLineDefaults entries
				// ahead of this loop.
				_changesBeingReplayed = new Queue<RecordedChange>(changes);
				while (_changesBeingReplayed.Count != 0)
				{
					RecordedChange next = _changesBeingReplayed.Dequeue();
					// An entry flagged as not restorable stops the restore immediately, instead of
					// replaying a session that would diverge from the one that was saved.
					if (next.DisallowRestore)
						throw new NotImplementedException("An entry was found during playback that can't be replayed. This session cannot be restored.");
					switch (next.Action)
					{
						case RecordedActions.ApplyMultichoiceAnswer:
							{
								QuestionInformation question = this.GetQuestionByIndex(next);
								AnswerTag answer = this.GetAnswerByIndex(question, next);
								// Replayed answers pass false for alreadySelected, the same value
								// used when the answer was first applied through replay.
								this.ApplyMultichoiceAnswer(question, answer, false);
							}
							break;
						case RecordedActions.ApplyTextAnswer:
							{
								QuestionInformation question = this.GetQuestionByIndex(next);
								this.ApplyTextAnswer(question, next.AnswerFreeText);
							}
							break;
                        case RecordedActions.SetQuestionBreakoutMode:
							{
								QuestionInformation question = this.GetQuestionByIndex(next);
                                this.SetQuestionBreakoutMode(question, next.BreakoutMode, false);
                            }
							break;
						case RecordedActions.ChangeQty:
							float f;
							// Quantities are parsed with the invariant culture, so a value like
							// "2.5" reads the same on any server culture. A value that cannot be
							// parsed ends the replay.
							if (float.TryParse(next.AnswerFreeText, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, out f))
							{
								string errorMessage;
								// The hard-coded maximum and the visibility check are both off
								// during replay, so a quantity that was accepted when it was
								// recorded is accepted again.
								this.TrySetQuantity(f, false, out errorMessage, false);
							}
							else throw new InvalidOperationException("The quantity for replay was in an invalid format.");
							break;
						case RecordedActions.CopyAndMullUnit:
							{
								AWindowset ws;
								// The windowset is located by its recorded position in the current
								// window group. A position past the end means the replayed group
								// has drifted from the recorded one.
								if (next.UnitIndex < this.WindowGroup.WindowSets.Count)
								{
									ws = this.WindowGroup.WindowSets[next.UnitIndex];
								}
								else throw new IndexOutOfRangeException("failed to locate windowset for copy and mull replay.");
								string autoSelect = next.CustomChange;
								// An empty auto-select value means false; a non-empty value must
								// be a boolean string or Convert.ToBoolean throws.
								bool autoSelectAsBool = !string.IsNullOrEmpty(autoSelect) && Convert.ToBoolean(autoSelect);
                                ItemSelectionResults<MullingSite> results = this.MullingSiteSelection(MullingActions.AddCopyOfUnit, next.MullingSiteIndexes.ToList<int>(), ws, null);			
								this.CopyAndMullUnit(ws, new MullingSiteList(results.SelectedItems), new MullingSiteList(results.AvailableItems), autoSelectAsBool);
							}
							break;
						case RecordedActions.ChangeUnitSelection:
							{
								// For unit selection, the custom change holds the
								// SelectionChangeType as an integer. RemoveAll carries no unit, so
								// the empty GUID is passed.
								SelectionChangeType changeType = (SelectionChangeType)Convert.ToInt32(next.CustomChange);
								Guid unitID;
								if (changeType == SelectionChangeType.RemoveAll)
									unitID = Guid.Empty;
								else
								{
									int unitIndex = next.UnitIndex;
									// Units are recorded by their position in SelectableUnits
									// rather than by ID, because IDs change between the original
									// session and the replay.
									if (unitIndex >= 0 && unitIndex < this.SelectableUnits.Count)
									{
										unitID = this.SelectableUnits[unitIndex].ID;
									}
									else throw new IndexOutOfRangeException("failed to locate unit for change unit selection replay.");
								}
								this.ChangeSpecifiedUnitSelectionState(unitID, changeType);
							}
							break;
						case RecordedActions.Custom:
							throw new NotImplementedException("Custom actions replay not currently supported.");
						case RecordedActions.DeleteUnit:
							{
								AWindowset ws;
								if (next.UnitIndex < this.WindowGroup.WindowSets.Count)
								{
									ws = this.WindowGroup.WindowSets[next.UnitIndex];
								}
								else throw new IndexOutOfRangeException("failed to locate windowset for delete replay.");
								this.DeleteUnit(ws);
							}
							break;
						case RecordedActions.FinishMullingSubsession:
							{
								string autoSelect = next.CustomChange;
								bool autoSelectAsBool = !string.IsNullOrEmpty(autoSelect) && Convert.ToBoolean(autoSelect);
								List<int> stackingPoints  = new List<int>();
								// Missing stacking indexes replay as an empty list, which
								// FinishMullingSubsession accepts for non-custom workflows.
								if (next.MullingSiteIndexes != null)
									stackingPoints.AddRange(next.MullingSiteIndexes);
								string failureMessage = FinishMullingSubsession(autoSelectAsBool, stackingPoints);
								// A mulling finish that returned a message during replay is turned
								// into an exception, because the recording only exists for a
								// finish that succeeded.
								if (!string.IsNullOrEmpty(failureMessage))
									throw new Exception(failureMessage);
							}
							break;
						case RecordedActions.CancelMullingSubsession:
							this.CancelMullingSubsession();
							break;
						case RecordedActions.NotSet:
							throw new NotImplementedException("Logic error - an action of NotSet was found when replaying actions.");
						case RecordedActions.StartProductSelectionForMullUnit:
                            ItemSelectionResults<MullingSite> selections = this.MullingSiteSelection(MullingActions.AddUnit, next.MullingSiteIndexes.ToList<int>(), null, null);
							this.StartProductSelectionForMullUnit(new MullingSiteList(selections.AvailableItems), new MullingSiteList(selections.SelectedItems), true);
							break;
						case RecordedActions.TryInitiateSessionFromWindowSetID:
							{
								// The custom change has up to three '|'-separated fields: the
								// enter-mode enum name, the number wide, and the auto-default
								// flag. For example, "NoUnansweredLayoutQuestions|3|True" gives
								// that mode, number wide 3 and auto-default true. Missing fields
								// keep their defaults.
								string fromCustomChange = next.CustomChange ?? string.Empty;
								int? withNumberWide = null;
								string[] parts = fromCustomChange.Split('|');
								InitiateSessionFromWindowSetWhenToEnterConfigurationMode whenToEnterConfigurationMode = InitiateSessionFromWindowSetWhenToEnterConfigurationMode.NoUserChoicesForLayoutQuestions;
								bool autoDefaultLayoutQuestions = false;
								if (parts.Length >= 1)
								{
									string rawValue = parts[0];
									InitiateSessionFromWindowSetWhenToEnterConfigurationMode parsed;
									// An unknown mode name falls back to
									// NoUserChoicesForLayoutQuestions, the default used when the
									// field is absent.
									if (!Enum.TryParse<InitiateSessionFromWindowSetWhenToEnterConfigurationMode>(rawValue, out parsed))
										parsed = InitiateSessionFromWindowSetWhenToEnterConfigurationMode.NoUserChoicesForLayoutQuestions;
									whenToEnterConfigurationMode = parsed;							
								}
								if (parts.Length >= 2)
								{
									string rawValue = parts[1];
									// An empty second field means no number wide was requested.
									if (!string.IsNullOrEmpty(rawValue))
										withNumberWide = Convert.ToInt32(rawValue);
								}
								if (parts.Length >= 3)
								{
									autoDefaultLayoutQuestions = Convert.ToBoolean(parts[2]);
								}
                                this.TryInitiateSessionFromWindowSetID(next.WindowSetId, next.BrandId, whenToEnterConfigurationMode, autoDefaultLayoutQuestions, withNumberWide);						
							}
							break;
						case RecordedActions.FinishAndCopy:
							// The copied line is found by the LIM ID stored in the answer text. It
							// has to be present among the output line item masters restored from
							// saved state.
							if (this._configInfo.OutputLineItemMasters.ContainsID(Guid.Parse(next.AnswerFreeText)))
							{
								clsLineItemMaster lim = this._configInfo.OutputLineItemMasters.GetLineItemMaster(Guid.Parse(next.AnswerFreeText));
								this.DoFinishAndCopy(lim);										
							}
							else throw new InvalidOperationException(string.Format("Failed to find LIM {0} in list for replay.", next.AnswerFreeText));
							break;
						case RecordedActions.FinishAndNew:
							// Just add an entry to the record for FinishAndNew.
							this.RecordedChanges?.Add(RecordedChange.FinishAndNew());
							break;
						case RecordedActions.ApplyNewProductListTile:
							{
								string failureMessage;
								// A tile action with no selection parameters is skipped and raises
								// no error.
								if (next.ProductListSelection != null)
								{
									if (!this.SelectNewProductListTile(next.ProductListSelection, out failureMessage, true))
										throw new InvalidOperationException(failureMessage);
								}
							}
							break;
						case RecordedActions.ConvertFavoriteToWindowGroup:
							if (next.FavoriteId.HasValue)
								this.TryInitiateSessionFromMyFavorite(next.FavoriteId.Value);
							break;
						case RecordedActions.ApplyWebPreferences:
						case RecordedActions.ApplySecondLineDefaults:
							//This indicates that there were one or more actions which have to be replayed after
							//SetInDECMode. The caller should have automatically advanced past these.
							throw new ApplicationException(string.Format(string.Format("Action {0} was found at an unexpected time and could not be replayed.", next.Action)));
						default:
							throw new NotImplementedException(string.Format("The replay type of {0} was not handled.", next.Action));
					}
				}
			}
			catch(Exception ex)
			{
				// The exception carries the expected action list and the actions actually recorded
				// during replay, so the point where they diverged can be seen.
				StringBuilder dump = new StringBuilder();
				dump.Append("Failed to replay the saved session's actions. ").AppendLine(ex.Message);
				if (changes != null)
				{
					dump.AppendLine("Expected actions:");
					foreach(RecordedChange change in changes)
						dump.AppendLine(RecordedChange.LoadRecordedChangeInfo(change));
				}
				if (this.RecordedChanges != null)
				{
					dump.AppendLine("Actual actions:");
					foreach(RecordedChange change in this.RecordedChanges)
						dump.AppendLine(RecordedChange.LoadRecordedChangeInfo(change));
				}

				int currentBrandId = _configInfo.MainDataAccess.CurrentBrandID;
				dump.AppendFormat("Current brand ID: {0}", currentBrandId).AppendLine();
				// The brand lookup can return null; the null-conditional keeps the dump from
				// throwing while it reports a failure.
				dump.AppendFormat("Current brand name: {0}", _configInfo.ConfiguratorAppConfig.Brands.Find(currentBrandId)?.BackendName);

				throw new ConfigurationSessionReplayException(dump.ToString(), ex);
			}
			finally
			{
				// The queue is always cleared, so a failed replay does not leave the session
				// treating later preference application as replay.
				_changesBeingReplayed = null;
			}
		}

		/// <summary>
		/// Creates binary serialize data that can be saved and later used to restore the current session state.
		/// </summary>
		/// <returns>A byte array that can be used to restore this session to the current state.</returns>
		/// <remarks>This method does not provide a complete solution to state restore. For example, while this method can restore a session that is in DEC mode,
		/// after product selection was performed, and while before it returned the user to DEC mode, there is not support for restoring into the product selection screen after
		/// the selection has completed (even if the session had that capability).</remarks>
		public byte[] CreateStateForRestore()
		{
            // These two structures cannot be saved, so the method refuses rather than producing a
            // state that would restore incorrectly.
            if (this.ChangeWorkflowProductTree != null)
                throw new NotSupportedException("The change work flow product tree is not supported");
			if (this.m_lsAllPartTreeNodesByAdditionalDatabaseID != null && this.m_lsAllPartTreeNodesByAdditionalDatabaseID.Count > 0)
				throw new NotSupportedException("The AllPartTreeNodesByAdditionalDatabaseID collection is not supported");

			//Despite the name, this stores the complete of state of the configuration not serialization of the state of this object.
			var savedState = new ConfigurationSessionSavedState()
			{
				MainConfiguratorContext = this.MainConfiguratorContext,
				WindowSetStaticPropIDs = this.WindowSetStaticPropIDs,
				WindowGroupTipToTipDimensionIDs = this.WindowGroupTipToTipDimensionIDs,
				WindowSetDimensionCache = this.WindowSetDimensionCache,
				WrappingQuestionCache = this.WrappingQuestionCache,
				WrappingCategoryCache = this.WrappingCategoryCache,
				HorizontalMullExtensibleQuestionsCache = this.HorizontalMullExtensibleQuestionsCache,
				VerticalMullExtensibleQuestionsCache = this.VerticalMullExtensibleQuestionsCache,
				HasEnded = this.HasEnded,
				ConfigurationStartTime = this.ConfigurationStartTime,
				RecordedChanges = this.RecordedChanges,
				NumAnswerClicks = this.NumAnswerClicks,
				NumNavClicks = this.NumNavClicks,
				NumAnswerKeyStrokes = this.NumAnswerKeyStrokes,
				NumNavKeyStrokes = this.NumNavKeyStrokes,
				HadFullTree = this.FullProductTree != null,
				FullTreeMapping = ItemBusinessLogic.GetUniqueIdentifiers(this.FullProductTree?.ProductTree),
				HadCurrentTree = this.CurrentProductTree != null,
				CurrentTreeMapping = ItemBusinessLogic.GetUniqueIdentifiers(this.CurrentProductTree?.ProductTree),
				TouchQuoteParameters = _configInfo.TouchQuoteParameters,
				OutputLineItemMasters = _configInfo.OutputLineItemMasters,
				InitialProductListSelections = _configInfo.InitialProductListSelections?.InputParameters,
				PerformanceInfo = this.PerformanceInfo,
                ConfigurationFavoriteID = this.ConfigurationFavoriteID
			};
			//Stores window group mulling 
			if (this.WindowGroup != null && this.WindowGroup.aMullWindowGroups != null)
			{
				savedState.MullGroupIds = new List<Guid>();
				foreach(AMullWindowGroup mwg in this.WindowGroup.mullWindowGroups)
				{
					savedState.MullGroupIds.Add(mwg.ID);
				}				
			}
			// Windowset IDs are saved in order for the same position-based cache remapping.
			if (this.WindowGroup != null && this.WindowGroup.WindowSets.Count > 0)
			{
				savedState.WindowSetIds = new List<Guid>();
				foreach(AWindowset ws in this.WindowGroup.WindowSets)
				{
					savedState.WindowSetIds.Add(ws.ID);
				}
			}
			return savedState.GetBinarySerialization();
		}

		/// <summary>
		/// Updates the <see cref="TopInfo "/> display value in accordance with the new line.
		/// </summary>
		private void InitializeTopInfo()
		{
			this.m_strTopInfo = ConfigurationSessionHelper.GetTopInfoForConfiguration(this.SubconfiguratorContextInformation != null, this._configInfo, this.Context);
			this.TopInfo = m_strTopInfo;
		}

		/// <summary>
		/// Gets the question info object identified by the replay safe question index.
		/// </summary>
		/// <param name="change">stores the replay state.</param>
		/// <returns>the question corresponding to the replay safe index.</returns>
		private QuestionInformation GetQuestionByIndex(RecordedChange change)
		{
            //We are replaying the actions, so question will be a valid object.
            QuestionInformation quest = QuestionSectionInformation.EnumerateQuestions(this.QuestionSections).ElementAtOrDefault(change.QuestionIndex);
            // Questions are found by their position in the flattened question sections. The
            // breakout mode and the question text must also match the recording, so a shifted
            // index is caught and never answers the wrong question.
            if (quest == null)
                throw new Exception(string.Format("Question {0} not found for index {1} and breakout {2}. Index out of range.", change.QuestionText, change.QuestionIndex, change.QuestionDiffersBreakout));
            //One should never mix up questions but if we do then there will an awful mess:
            int breakoutMode = RecordedChange.GetQuestionBreakoutIndex(quest);
            bool valid = change.QuestionDiffersBreakout == breakoutMode;
            // A recording with no question text skips the text check and relies on the index and
            // breakout alone.
            if (valid && change.QuestionText != null && change.QuestionText != quest.QuestionText)
                valid = false;
            if (!valid)
                throw new Exception(string.Format("Question {0} not found for index {1} and breakout {2}. That index instead has question {3} and breakout {4}.", 
                    change.QuestionText, change.QuestionIndex, change.QuestionDiffersBreakout, quest.QuestionText, breakoutMode));
            return quest;
		}

		/// <summary>
		/// Gets the replay compatible answer tag for the supplied question.
		/// </summary>
		/// <param name="question">the question the answer belongs to.</param>
		/// <param name="change">when replaying, stores state that points to the answer.</param>
		/// <returns>the asked answer.</returns>
		private AnswerTag GetAnswerByIndex(QuestionInformation question, RecordedChange change)
		{
			AnswerTag selectedAnswer, answer;
			//This cannot be null since we are replaying a previous configuration that came through here.
			answer = GetAnswerTagsForQuestion(question, false, false, out selectedAnswer).ElementAtOrDefault(change.AnswerIndex);
			if (answer == null)
			{
				throw new Exception(string.Format("Question {0} answer {1} not found for index {2} in question {3}. Index out of range.", change.QuestionText, change.AnswerText, change.AnswerIndex, question.QuestionText));
			}
            // A null recorded answer text skips the text check.
            if (change.AnswerText != null && change.AnswerText != answer.AnswerText)
			{
				throw new Exception(string.Format("Question {0} answer {1} not found for index {2} in question {3}. That index instead has answer {4}.", change.QuestionText, change.AnswerText, change.AnswerIndex, question.QuestionText, answer.AnswerText));
			}
			return answer;		
		}

		/// <summary>
		/// Re-initializes the session.
		/// </summary>
		/// <param name="replaySession">A value indicating whether this is part of a session replay.</param>
		private void InitializeConfiguration(bool replaySession = false)
		{
            bool loadedMyFavorite = false;
            bool isMullingCreateNewLine = false;
			AWindowGroup oldWindowGroup = null;
			bool wasBooked = false;
			SpecialOrderStatus status = SpecialOrderStatus.None;
			string topInfo = "";
			//Handle NextLIM, We may need to prompt for a new line number
			NextLIM = ConfigurationSessionHelper.InitializeNextLIM(this.SubconfiguratorContextInformation, this.Context, this._configInfo, this.NextLIM, out wasBooked, out status, m_strTopInfo, out topInfo);
			if (!string.IsNullOrEmpty(topInfo))
				this.TopInfo = topInfo;
			this.WasBooked = wasBooked;
			this.SpecialOrderStatus = status;
			this._assessmentWindowGroup = ConfigurationSessionHelper.InitializeAssessment(this._configInfo, this.Context, NextLIM, this.SubconfiguratorContextInformation);
			AnswerTag layoutAnswer = null;
			AWindowGroup newWindowGroup = ConfigurationSessionHelper.InitializeWindowGroup(this.Context, this._configInfo, NextLIM, _assessmentWindowGroup, out layoutAnswer, out loadedMyFavorite, out isMullingCreateNewLine, out this._originalEditWindowGroup, out oldWindowGroup);
			this.SetWindowGroup(newWindowGroup, false);
			this.SetCurrentConfigurationBrandID(this.WindowGroup.DataAccess.CurrentBrandID);
            bool addSideBySide = false;
            // A new line that was not filled from a favorite, a mulled-unit subconfigurator and a
            // mulling create-new-line all start on product selection. An edit line or a loaded
            // favorite goes straight to DEC mode below.
            if ((this.Context == ConfigurationSessionContexts.NewLine
                    && !loadedMyFavorite)
                || this.Context == ConfigurationSessionContexts.SubconfiguratorForMulledUnit
                || isMullingCreateNewLine)
            {
                // Replay never auto-answers a single-choice product selection, so only recorded
                // answers are applied.
                bool skipTryAnswerProductSelectionWhenNoChoice = (replaySession || _configInfo.SkipTryAnswerProductSelectionWhenNoChoice);
                this.StartOnProductSelection(addSideBySide, false, skipTryAnswerProductSelectionWhenNoChoice);
            }
			if (this.Context == ConfigurationSessionContexts.SubconfiguratorForSelected)
				throw new InvalidOperationException();
			if (this.Context == ConfigurationSessionContexts.SubconfiguratorForMullWindowGroup)
				throw new InvalidOperationException();
			// Edit lines keep the initial configuration method stored on the line.
			// BuildFromAssessment only does so when it is not creating a new line by mulling.
			if (this.Context == ConfigurationSessionContexts.EditLine
				|| (this.Context == ConfigurationSessionContexts.BuildFromAssessment && !isMullingCreateNewLine))
			{
				this.CompletedInitialConfigurationMethod = NextLIM.InitialConfigurationMethod;
				this.SetInDECMode(false, true, false, false);
			}
			else if (loadedMyFavorite)
			{
				this.CompletedInitialConfigurationMethod = InitialConfigurationMethods.Unspecified;
				this.SetInDECMode(false, true, false, false);
			}
			// The start time is stamped last, after any DEC mode setup, and on every
			// reinitialisation, including after FinishAndNew and FinishAndNext.
			this.ConfigurationStartTime = DateTime.Now;
		}

        void StartOnProductSelection(bool quickCodesAvailable, bool forChangeProductListTile, bool skipTryAnswerProductSelectionWhenNoChoice)
		{
			bool productSelectionIsForChangeWorkflow = false;
			// A fresh start picks the product selection state from the context. Changing a tile
			// instead keeps or converts the existing state.
			if (!forChangeProductListTile)
				this.CurrentConfiguratorState = this.Context == ConfigurationSessionContexts.SubconfiguratorForMulledUnit ? CurrentConfiguratorState.ProductSelectionForMulledUnit : CurrentConfiguratorState.ProductSelectionForNewLine;
			else
			{
				if (InSubconfigurator)
					throw new InvalidOperationException("You cannot change products while in a subconfigurator.");
				switch (this.CurrentConfiguratorState)
				{
					case CurrentConfiguratorState.DEC:
						this.CurrentConfiguratorState = CurrentConfiguratorState.ProductSelectionForChange;
                        // Moving from DEC to product selection for a change flags the window group
                        // as changing a unit. PerformChangeWorkflow clears the flag once the
                        // change is made.
                        this.WindowGroup.ChangingUnit = true;
						break;
					case CurrentConfiguratorState.ProductSelectionForChange:
					case CurrentConfiguratorState.ProductSelectionForNewLine:
						break;//No change required.
					default:
						throw new InvalidOperationException("You cannot change products while in this state.");
				}
				// A tile change made while still on a new line's product selection is not a change
				// workflow.
				if (this.CurrentConfiguratorState != CurrentConfiguratorState.ProductSelectionForNewLine)
					productSelectionIsForChangeWorkflow = true;
			}
			//Get the top product configuration questions
			ProductTreeInfo currentTree;
			ConfigurationSessionHelper.InitializeProductSelection(_configInfo, this.ItemBusinessLogic, this.Context, _assessmentWindowGroup, quickCodesAvailable,
				productSelectionIsForChangeWorkflow, this.SubconfiguratorContextInformation,
				out currentTree, out _productSelectionSection);
			this.CurrentProductTree = currentTree;
			//Get the actually applicable questions
			this.RefreshQuestionsDuringProductSelection();
			// Skipped during replay and when the caller asks, so the automatic answer is not
			// applied twice.
			if (!skipTryAnswerProductSelectionWhenNoChoice)
				this.TryAnswerProductSelectionWhenNoChoice();
		}

        /// <summary>
        /// Attempts to select the answer from a product selection question when there isn't a choice available
        /// </summary>
        /// <returns>bool indicating weather there was an attempt to answer the product selection</returns>
        private bool TryAnswerProductSelectionWhenNoChoice()
        {
			//If there is only one question and only one answer then choose it.
			if (this._productSelectionSection.SubQuestions.Count == 1)
			{
				QuestionInformation question = _productSelectionSection.SubQuestions[0];
				AnswerTag firstAnswer = null;
				AnswerTag nullAnswer;
				foreach(AnswerTag answer in this.GetAnswerTagsForQuestion(question, false, false, out nullAnswer))
				{
					if (firstAnswer == null)
						firstAnswer = answer;
					else return false;
				}

				// If the only entry is the null answer, or there are no answers at all, nothing is
				// applied.
				if (nullAnswer != firstAnswer)
					return (this.ApplyMultichoiceAnswer(question, firstAnswer, false) == null); //operation was allowed
			}
            return false;
        }

        /// <summary>
        /// Update the questions to reflect the current state of the operations and logic for the unit.
        /// </summary>
        /// <param name="skipConflictNotifications">Skips any checks for conflict notifications</param>
        private void RefreshAllQuestions(bool skipConflictNotifications)
        {
            // Product selection screens have no DEC questions; calling this there throws instead
            // of producing empty sections.
            if (this.CurrentConfiguratorState != CurrentConfiguratorState.DEC && this.CurrentConfiguratorState != CurrentConfiguratorState.NomenclatureSelection)
                throw new InvalidOperationException ("Cannot be used during product selection.");
			//Empty prior conflict notifications	
			foreach (Limitations oldLimitation in this.ConflictNotificationMessages)
				this.AllMessages.Remove(oldLimitation);
			this.ConflictNotificationMessages.Clear();

			// This is a compatibility behavior for switching between unit selection modes.
			if (this.DisplayingQandAForSelectedUnits())
			{
				// Selected IDs that no longer appear among the selectable units (for example,
				// after a delete or a remull) are dropped. If none are left, the view falls back
				// to common questions over all units.
				List<Guid> removeIDs = new List<Guid>(this.CurrentSelectedUnits);
				foreach (SelectableUnitInformation currentUnitChoice in this.SelectableUnits)
					removeIDs.Remove(currentUnitChoice.ID);
				if (removeIDs.Count > 0)
				{
					foreach (Guid guid in removeIDs)
						this.CurrentSelectedUnits.Remove(guid);
					this.SwitchToDisplayQandAForCommonOverAllUnitsIfThereAreNoSelectedUnitsRemaining();
				}
			}
            //Now that we have updated the unit selection list, determine if there are any restrictions on the answers to window, windowset,
            //horizontal mull, and vertical mull questions.
            bool displayForSelectedUnits = (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC && this.DisplayingQandAForSelectedUnits());
            List<Guid> selectedUnits = displayForSelectedUnits ? this.CurrentSelectedUnits : null;
            List<Guid> selectedWindowIDs, selectedWindowsetIDs, selectedVerticalMullIDs, selectedHorizontalMullIDs;
            WindowList selectedWindows;
            MullList selectedVerticalMulls, selectedHorizontalMulls;
            BusinessLogicQandA.DetermineSelectedObjects(displayForSelectedUnits, this.WindowGroup, selectedUnits,
                out selectedWindowIDs, out selectedWindowsetIDs,
                out selectedWindows, out selectedVerticalMullIDs, out selectedVerticalMulls, out selectedHorizontalMullIDs, out selectedHorizontalMulls);
            this.SelectedWindowIDs = selectedWindowIDs;
            this.SelectedVerticalMullIDs = selectedVerticalMullIDs;
            this.SelectedHorizontalMullIDs = selectedHorizontalMullIDs;
            //Determine if we need to compute the unit selection answers over all the units (these may be used to apply window-level answers to unit-level questions).
            List<Guid> commonSelectedWindowIDs, commonSelectedWindowsetIDs, commonSelectedVerticalMullIDs, commonSelectedHorizontalMullIDs;
            WindowList commonSelectedWindows;
            MullList commonSelectedVerticalMulls, commonSelectedHorizontalMulls;
            // In selected-unit mode, the all-units selection is also computed, because the step
            // set and the snapshots for step configurators need the full unit set.
            if (displayForSelectedUnits)
                BusinessLogicQandA.DetermineSelectedObjects(false, this.WindowGroup, null,
                    out commonSelectedWindowIDs, out commonSelectedWindowsetIDs, 
                    out commonSelectedWindows, out commonSelectedVerticalMullIDs, out commonSelectedVerticalMulls, out commonSelectedHorizontalMullIDs, out commonSelectedHorizontalMulls);
            else
            {
                commonSelectedWindowIDs = selectedWindowIDs; commonSelectedWindowsetIDs = selectedWindowsetIDs;
                commonSelectedVerticalMullIDs = selectedVerticalMullIDs; commonSelectedHorizontalMullIDs = selectedHorizontalMullIDs;
                commonSelectedWindows = selectedWindows;
                commonSelectedVerticalMulls = selectedVerticalMulls; commonSelectedHorizontalMulls = selectedHorizontalMulls;
            }
			//Determine if product selection is permitted (we need to know this before calling generate DEC Mode Q&A because the product selection
			//questions may cause some of those checks to skip and this info also helps handle the case of windowsets which cannot be changed).
			bool impliedProductSelectionPermitted = WeltaRia.BusinessLogic.BusinessLogicDEC.DetermineSelectedWindowset(this.WindowGroup, displayForSelectedUnits, SelectedWindowIDs,
				out this._selectedWindowset, out this._selectedWindowsetIndex);
			//Make sure the product selection section is accurate for this unit otherwise set it to be empty.
			this._productSelectionSection = null;
			//Make sure the previous steps are not used.
			_sideBySideParams = null;
			bool productSelectionIsForChangeWorkflow, productSelectionAllowed;
			BusinessLogicQandA.DetermineIfChangeWorkflowPermitted(this.WindowGroup, this._selectedWindowset,
				this.InSubconfigurator, displayForSelectedUnits,
				out productSelectionIsForChangeWorkflow, out productSelectionAllowed);
			this._productSelectionIsForChangeWorkflow = productSelectionIsForChangeWorkflow;
			this.ChangeWorkflowProductTree = null;
			if (impliedProductSelectionPermitted)
			{
				//Go forward with the product selection! We need this for custom applications that modify the QandA based on the contents of the tree or the tree image questions
				//which are not dispalyed in the new product selection screen.
				this.MakeFullProductTree();
				this.CurrentProductTree = this.FullProductTree;
				// Fixed at 1, so the section passed in is always null and the returned section
				// always replaces it.
				int FirstTime = 1; //Keeping code in sync with the deskop configurator - This is an initial product selection - this happens once if at all.
				QuestionSectionInformation objPSQNA = BusinessLogicQandA.RefreshProductSelectionQuestions(FirstTime != 0 ? null : this._productSelectionSection, FullProductTree.ProductTree,
					this._productSelectionIsForChangeWorkflow, displayForSelectedUnits || this.InSubconfigurator, this._selectedWindowset,
					this._selectedWindowsetIndex, this.WindowGroup, this._configInfo.AllDataAccess, true, 0, 0);
				if (FirstTime != 0)
					this._productSelectionSection = objPSQNA;
				this.FilterProductSelectionSection();
			}
			//the qand for dec mode could be generated earlier, but selectedwindowset wasn't up to date
			//so we need have this here in case any questions were removed
			if (this.CurrentConfiguratorState != CurrentConfiguratorState.NomenclatureSelection)
			{
                bool enableGeneratePictureForEmpty = false;
                bool enableGeneratePictureForSO = false;
                bool enableGeneratePictureForCustom = false;
                // Web CP API contexts turn on all three picture options; every other context
                // leaves them off.
                if (WeltaRia.BusinessLogic.ItemBusinessLogic.ContextUsesWebCpApi(this.WindowGroup.WebContext))
                {
                    enableGeneratePictureForEmpty = true;
                    enableGeneratePictureForCustom = true;
                    enableGeneratePictureForSO = true;
                }
                GenerateDecModeQandAParams p = new GenerateDecModeQandAParams(this.SelectedWindowIDs, selectedWindows, this.WindowGroup, DimensionPreferences,
                    NonDimensionPreferences, WindowGroupTipToTipDimensionIDs, displayForSelectedUnits,
                    selectedWindowsetIDs, this.WindowSetStaticPropIDs, NumericDisplayParameters, WindowSetDimensionCache, ForceDiffersBreakoutsForQuestions, this._windowVisualIndicators, this._mullVisualIndicators,
					selectedVerticalMulls, selectedHorizontalMulls,
                    HorizontalMullExtensibleQuestionsCache, this.VerticalMullExtensibleQuestionsCache, this.Context == ConfigurationSessionContexts.SubconfiguratorForMullWindowGroup ? SubconfiguratorContextInformation.WrappingIndex : -1,
                    WrappingQuestionCache, WrappingCategoryCache, _configInfo.MainDataAccess.UserObject, OnceSpecialOrderApproved, false, false,
                    enableGeneratePictureForEmpty, enableGeneratePictureForSO, enableGeneratePictureForCustom);

                //Assessment flags answers as hightlighted that match the assessment
                p.AssessmentWindowGroup = _assessmentWindowGroup;
                p.ForceCommonQuestions = ForceCommonQuestions;

				List<QuestionSectionInformation> AllQuestions = BusinessLogicQandA.GenerateDECModeQandA(p);
				this.QuestionSections = AllQuestions;
                bool ShowConflictMessages = _configInfo.ConfiguratorAppConfig.ShowConflictNotificationMessages && ContextUsesConflictNotifications(WindowGroup.WebContext);
                List<QuestionSectionInformation> stepEligibleQuestionSections = null;
                // In selected-unit mode, the sections used for steps are only generated when
                // conflict messages and steps are both enabled. Otherwise they stay null and no
                // step snapshots are built.
                if (displayForSelectedUnits) //need to get list of un-selecteed objects to compute the full step set
                {
                    if (ShowConflictMessages && Parameters.IsStepsConfigurator)
                    {
                        // The same parameters object is reused for the all-units pass by swapping
                        // its selection fields. It is not used again after this.
                        p.InSelectedUnitMode = false;
                        p.SelectedWindowIDs = commonSelectedWindowIDs;
                        p.SelectedWindows = commonSelectedWindows;
                        p.SelectedWindowSetIDs = commonSelectedWindowsetIDs;
                        p.SelectedHorizontalMulls = commonSelectedHorizontalMulls;
                        p.SelectedVerticalMulls = commonSelectedVerticalMulls;
                        stepEligibleQuestionSections = BusinessLogicQandA.GenerateDECModeQandA(p);
                    }
                }
                else
                    stepEligibleQuestionSections = AllQuestions;
                if (_assessmentWindowGroup != null)
                {
                    BusinessLogicNomenclature.FlagMatchesAssessment(this.WindowGroup, _assessmentWindowGroup, AllQuestions);
                }
				if (_productSelectionSection != null)
                {
                    // Product selection goes first in both lists. The step list only gets it
                    // separately when it is a different list object, so it is never inserted twice
                    // into one list.
                    AllQuestions.Insert(0, _productSelectionSection);
                    if (stepEligibleQuestionSections != null && !ReferenceEquals(stepEligibleQuestionSections, AllQuestions))
                        stepEligibleQuestionSections.Insert(0, _productSelectionSection);
                }
				//Steps

				if (this.Parameters.IsStepsConfigurator)
					this.StepsForEndUserDisplay = StepHelper.GetActiveStepsFromQandA(AllQuestions, this._possibleStepSet, this.DisplayingQandAForCommonOverAllUnits(), null);
				else
					this.StepsForEndUserDisplay = null;
				if (ShowConflictMessages)
				{
					//Now we need to mitigate our Q&A Snapshot
					List<QASnapshot> qaSnaps = new List<QASnapshot>();
					// The snapshot list starts with the question being answered, which lets
					// difference messages be tied to that question.
					if (this._questionBeingAnswered != null && this._questionBeingAnswered.SelectedQuestion != null)
						this._questionBeingAnswered.SelectedQuestion.BuildQASnapshotList(this.WindowGroup, null, string.Empty, ref qaSnaps, false, null);

                    List<QASnapshot> newSnapshots;
					if (!this.Parameters.IsStepsConfigurator)
                        newSnapshots = BusinessLogicQandA.BuildSnapshots(this.WindowGroup, qaSnaps, WindowGroupTipToTipDimensionIDs, WindowSetStaticPropIDs, NumericDisplayParameters, WindowSetDimensionCache, ForceDiffersBreakoutsForQuestions,
                            HorizontalMullExtensibleQuestionsCache, VerticalMullExtensibleQuestionsCache, WrappingQuestionCache, WrappingCategoryCache);
                    else
                    {
                        StepSetInformation eligibleSteps = this.StepsForEndUserDisplay;
                        if (!ReferenceEquals(stepEligibleQuestionSections, AllQuestions))
                            eligibleSteps = StepHelper.GetActiveStepsFromQandA(stepEligibleQuestionSections, this._possibleStepSet, true, null); //always go from question snapshots with no visibility filtering
                        newSnapshots = BusinessLogicQandA.BuildSnapshotsForSteps(eligibleSteps, this.WindowGroup, qaSnaps, NumericDisplayParameters, false);
                    }

					// The first refresh after a reset has no old snapshot to compare with, so it
					// only stores one. Refreshes with skipConflictNotifications set update the
					// snapshot but report nothing.
					if (this.OldQASnapshots != null && !skipConflictNotifications)
					{
						LimitationList qaConflictNotifications = BusinessLogicQandA.GetQADifferenceMessages(this.WindowGroup, this.OldQASnapshots, newSnapshots, false);
						this.ConflictNotificationMessages.InsertRange(0, qaConflictNotifications);
						this.AllMessages.InsertRange(0, qaConflictNotifications);
					}
					// The new snapshots become the baseline for the next answer even when no
					// messages are produced.
					this.OldQASnapshots = newSnapshots;
				}

			}
			this.BuildQuestionLimitationList();
        }

        /// <summary>
        /// Determines whether conflict notifications are used for the given web context.
        /// </summary>
        /// <param name="context">The web configurator context.</param>
        private static bool ContextUsesConflictNotifications(WebConfiguratorContext context)
        {
            // Only these web contexts show conflict notifications; every other context suppresses
            // them even if the app config turns them on.
            switch (context)
            {
                case WebConfiguratorContext.DesktopConfigurator:
                case WebConfiguratorContext.SpecialOrder:
                case WebConfiguratorContext.EXTConfigurator:
                case WebConfiguratorContext.CustomConfigurator:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Takes one pass at calculating the difference between the message set found in
        /// <see cref="LimitationMessages"/> and puts the difference messages into the AllMessages
        /// and  <see cref="ConflictNotificationMessages"/> lists.
        /// </summary>
        private void BuildQuestionLimitationList()
        {
			ConfigurationSessionHelper.BuildQuestionLimitationList(this.QuestionLimitationList, out this._questionThatTriggeredConflictNotifications, this._questionBeingAnswered, this.WindowGroup, this.QuestionSections, this.AllMessages, this.ConflictNotificationMessages);
        }

        /// <summary>
        /// Gets the complete list of product selection options for the current brand, and caches the results for
        /// this session (avoiding unnecessary extra database hits).
        /// </summary>
        private void MakeFullProductTree()
        {
			ConfigurationSessionHelper.MakeFullProductTree(_configInfo, this.ItemBusinessLogic, this.Context, 0, this.InSubconfigurator, ref this.FullProductTree, ref this._previousQuoteAssociatedProductGroupCount);
        }

        /// <summary>
        /// An object that should be supplied by the front-end.
        /// </summary>
        private ItemBusinessLogic ItemBusinessLogic { get; set; }

        /// <summary>
        /// Recalculates the product selection section and related items. Should be called after anything that
        /// could change the list of product selection questions or answers.
        /// </summary>
        private void RefreshQuestionsDuringProductSelection()
        {
			// During product selection the product selection section is the only question section,
			// and all unit selection and messages are cleared because no window group is being
			// shown.
			this.QuestionSections = new List<QuestionSectionInformation>() { _productSelectionSection };
			this.FilterProductSelectionSection();
			if (this.Parameters.IsStepsConfigurator)
				this.StepsForEndUserDisplay = StepHelper.GetActiveStepsFromQandA(this.QuestionSections, this._possibleStepSet, true, null);
			else
				this.StepsForEndUserDisplay = null;
			this.SelectableUnits = new List<SelectableUnitInformation>();
			this.QuestionLimitationList.Clear();
			this.ConflictNotificationMessages.Clear();
			this.LimitationMessages.Clear();
			this.AllMessages.Clear();
		}

        /// <summary>
        /// Sets whether the differs breakouts are shown for the question.
        /// </summary>
        /// <param name="question">The question.</param>
        /// <param name="showBreakouts">True to force breakouts, false to force common display, null for the default.</param>
        /// <param name="skipQuestionsRefresh">True to skip refreshing the questions.</param>
        public void SetQuestionBreakoutMode(QuestionInformation question, bool? showBreakouts, bool skipQuestionsRefresh)
        {
            ThrowIfEnded();
            try
            {
                if (RecordedChanges != null)
                    RecordedChanges.Add(RecordedChange.SetQuestionBreakoutMode(QuestionSections, question, showBreakouts));
                // The question is removed from both lists before it is added to at most one of
                // them, so it can never be forced to breakouts and to common at once. Null
                // restores the default.
                ForceDiffersBreakoutsForQuestions.Remove(question.UniqueIdentifier);
                ForceCommonQuestions.Remove(question.UniqueIdentifier);
                if (showBreakouts.HasValue)
                {
                    if (showBreakouts.Value)
                        ForceDiffersBreakoutsForQuestions.Add(question.UniqueIdentifier);
                    else
                        ForceCommonQuestions.Add(question.UniqueIdentifier);
                }
                if (!skipQuestionsRefresh)
                    RefreshAllQuestions(skipConflictNotifications: true);
            }
            catch (Exception ex)
            {
                this.HandleException(ex);
                throw;
            }
        }
        /// <summary>
        /// Applies the answer for the question which has text input.
        /// </summary>
        /// <param name="question"></param>
        /// <param name="answerText"></param>
        /// <returns>
        /// True if the answer was applied or its application was attempted, false if doing so would violate
        /// constraints such as available space on the window or visibility during an editing session.
        /// </returns>
        public bool ApplyTextAnswer(QuestionInformation question, string answerText)
        {
            this.ThrowIfEnded();
            try
            {
                List<SelectableUnitInformation> beforeUnitInfo = null;
                // The units before the answer are captured so that units created by the answer can
                // be added to the selection if their parent was fully selected.
                if (DisplayingQandAForSelectedUnits())
                    beforeUnitInfo = BusinessLogicQandA.GetSelectableUnits(WindowGroup, CurrentSelectedUnits, false);
                bool ok = true;
                if (RecordedChanges != null)
                    RecordedChanges.Add(RecordedChange.ApplyTextAnswer(this.QuestionSections, question, answerText));
                this._questionBeingAnswered = new QuestionInformationForReselection(question, this.QuestionSections);
                using (var p = new ZALDETIA.CommonLibrary.ParadigmPerformanceDisposable(this._configInfo.MainDataAccess.ParadigmPerformanceList,
                    "AcceptTextEntry:" + question.QuestionText, "How long it took to apply an answer for a question"))
                {
                    DateTime dtStart = DateTime.Now;
                    ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation eTimedInfoOperation = ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.NotApplicable;
                    if (_configInfo.ConfiguratorAppConfig.CanViewQAScriptHistory)
                        ConfigurationSessionHelper.ClearAllQAHistoryLogs(WindowGroup);
                    // Layout question text answers go through product selection handling instead
                    // of the DEC text answer path.
                    if (question.QuestionClass == QuestionClass.LayoutQuestion)
                        HandleProductSelectionSelected(null, answerText, false, question);
                    else
                    {
                        bool resetGrilleTruncation;
                        string targetDimension;
                        // The world is only refreshed when the answer was saved. A rejected entry
                        // returns false and leaves the drawing and messages as they were.
                        if (AttemptSaveTextEntry(question, answerText, out resetGrilleTruncation, out targetDimension, ref eTimedInfoOperation))
                            this.UpdateTheWorld(resetGrilleTruncation, true, false, true, targetDimension, null, beforeUnitInfo);
                        else
                            ok = false;
                    }
                    if (CanRecordPerformanceData && eTimedInfoOperation != ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.NotApplicable)
                        AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtStart, DateTime.Now, eTimedInfoOperation, true, ConfiguratorTypes.WindowConfigurator,
                        string.Empty, _configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, question.BrandID);
                }
                // Modified is set even when the answer was rejected.
                this.Modified = true;
                return ok;
            }
            catch (Exception ex)
            {
                this.HandleException(ex);
                throw;
            }
            finally
            {
                // Cleared on every exit, so a later refresh does not attach conflict messages to a
                // question that has finished being answered.
                this._questionBeingAnswered = null;
            }
        }

        /// <summary>
        /// Attempts to apply an answer for the question which has text input.
        /// </summary>
        /// <param name="question"></param>
        /// <param name="answerText"></param>
        /// <param name="ResetGrilleTruncation"></param>
        /// <returns></returns>
        private bool AttemptSaveTextEntry(QuestionInformation question, string answerText, out bool ResetGrilleTruncation, out string TargetDimension,
            ref ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation eTimedInfoOperation)
        {
            TargetDimension = null;
            bool bRetValue = false;
            bool ProductSelectionAttempted = false;
            ResetGrilleTruncation = false;

            bool InSelectedUnitMode = this.InSubconfigurator || this.DisplayingQandAForSelectedUnits();
            if (question != null)
                ConfigurationSessionHelper.TrackEditsForGlobalChanges(this._configInfo.UserConfigurationChanges, this._configInfo.AllDataAccess, question, true, answerText, false, null, WindowGroup, InSelectedUnitMode);
            BusinessLogicQandA.ApplyTextNonProductSelectionAnswer(question, answerText, ref bRetValue, ref ResetGrilleTruncation, ref eTimedInfoOperation, ref TargetDimension, BusinessLogicQandA.GetTipToTipDimensionListForCurrentQuestion(this.QuestionSections, question), this.WindowGroup, NumericDisplayParameters, this.ForceDiffersBreakoutsForQuestions, this.BusinessLogicWrapping, this.GetWrappingIndexForQuestion(question), ref ProductSelectionAttempted, AnsweredBy.Back_End, this.ForceCommonQuestions);
            return bRetValue;
        }

        /// <summary>
        /// Applies a multichoice answer. Identifies which mode responds to the action - product selection, dec, or sub-configurator and delegates to a method to do the work.
        /// </summary>
        /// <param name="question">
        /// The question that the answer being answered for.
        /// </param>
        /// <param name="sourceAnswer">
        /// The answer being selected. May/typically is in another context.
        /// </param>
        /// <param name="alreadySelected"></param>
        /// <returns>An error message if the answer could not be applied, or an operation was not permitted. Else, null.</returns>
        public string ApplyMultichoiceAnswer(QuestionInformation question, AnswerTag sourceAnswer, bool alreadySelected)
        {
            this.ThrowIfEnded();
            try
            {
                if (RecordedChanges != null)
                {
                    AnswerTag selectedAnswer;
                    // The recording takes the answer list in the same form GetAnswerByIndex uses
                    // during replay, so the stored index can be resolved again.
                    this.RecordedChanges.Add(RecordedChange.ApplyMultichoiceAnswer(this.QuestionSections, question, this.GetAnswerTagsForQuestion(question, false, false, out selectedAnswer), sourceAnswer));
                }
                this._questionBeingAnswered = new QuestionInformationForReselection(question, this.QuestionSections);
                this.Modified = true;
                return this.SelectAnswer(sourceAnswer, false, question, alreadySelected);
            }
            catch (Exception ex)
            {
                this.HandleException(ex);
                throw;
            }
            finally
            {
                this._questionBeingAnswered = null;
            }
        }

        /// <summary>
        /// Select an Answer for a question described by the <paramref name="sourceAnswer"/>
        /// </summary>
        /// <param name="sourceAnswer"></param>
        /// <param name="clearAnswers"></param>
        /// <param name="question"></param>
        /// <returns></returns>
        private string SelectAnswer(AnswerTag sourceAnswer, bool clearAnswers, QuestionInformation question, bool alreadySelected)
        {
            List<SelectableUnitInformation> beforeUnitInfo = null;
            if (DisplayingQandAForSelectedUnits())
                beforeUnitInfo = BusinessLogicQandA.GetSelectableUnits(WindowGroup, CurrentSelectedUnits, false);
            string PerformQuickCodeResult = null;
            ZALDETIA.CommonLibrary.ParadigmPerformance performance = null;
            if (this._configInfo.MainDataAccess.ParadigmPerformanceList != null && !clearAnswers && question != null && sourceAnswer != null)
            {
                string operationName = "SelectAnswer:" + question.QuestionText + ":" + sourceAnswer.AnswerText;
                performance = this._configInfo.MainDataAccess.ParadigmPerformanceList.AddCounter(operationName, "How long it took to apply an answer for a question");
                performance.Start();
            }
            ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation eTimedInfoOperation = ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.NotApplicable;
            DateTime dtDEC_Start = DateTime.Now;
            DateTime dtSideBySide_Stop = DateTime.Now;
            bool AutoAdvance = false;
            bool bAnswerApplied = false;
            bool bResetGrilleTruncation = false;
            bool InSelectedUnitMode = this.InSubconfigurator || this.DisplayingQandAForSelectedUnits();
            string TargetDimension = null;
            if (sourceAnswer != null && question != null)
                ConfigurationSessionHelper.TrackEditsForGlobalChanges(this._configInfo.UserConfigurationChanges, this._configInfo.AllDataAccess, question, false, null, alreadySelected, sourceAnswer, WindowGroup, InSelectedUnitMode);
            if (_configInfo.ConfiguratorAppConfig.CanViewQAScriptHistory)
                ConfigurationSessionHelper.ClearAllQAHistoryLogs(WindowGroup);
            // The clear-answers path goes through product selection handling with no answer text,
            // regardless of the answer's kind.
            if (clearAnswers)
            {
                eTimedInfoOperation = this.HandleProductSelectionSelected(sourceAnswer, null, true, question);
            }
            else if (sourceAnswer.TreeNode != null //has a tree node
                || (sourceAnswer.ProductTreeImageKind.HasValue && sourceAnswer.ProductTreeImageKind.Value == ProductTreeImageType.WindowSet)
                || question.QuestionClass == QuestionClass.LayoutQuestion
                || question.QuestionClass == QuestionClass.StackingType
                || question.QuestionClass == QuestionClass.CenterStacked
                || question.QuestionClass == QuestionClass.ApplyLineDefaults
                ) //or is a windowset, layout question, stacking type, center stacked, or apply line defaults
            {
                eTimedInfoOperation = this.HandleProductSelectionSelected(sourceAnswer, null, false, question);
            }
            else if (sourceAnswer.ProductTreeImageKind.HasValue && sourceAnswer.ProductTreeImageKind.Value == ProductTreeImageType.QuickCode)
            {
                //Check to see if quick code
                QuickCodeInTree objQC = (QuickCodeInTree)sourceAnswer.ProductTreeImage;
                PerformQuickCodeResult = this.PerformQuickCode(objQC.QuickCode);
            }
            else if (question.QuestionClass == QuestionClass.MyFavorite)
            {
                //Check to see if my favorite
                if (sourceAnswer.IntID != null //id applies
                    && sourceAnswer.IntID > 0) //id is meaningful 
                {
                    var userFavorite = this._configInfo.CenterpointApplicationObject.DataAccess.GetUserFavorite((int)sourceAnswer.IntID, true);
                    PerformQuickCodeResult = this.ConvertMyFavoriteToWindowGroup(userFavorite);
                }
            }
            else
            {
                BusinessLogicQandA.ApplyMultiChoiceNonProductSelectionAnswer(question, sourceAnswer, ref AutoAdvance, ref bAnswerApplied, ref bResetGrilleTruncation, ref eTimedInfoOperation, ref TargetDimension,
                    BusinessLogicQandA.GetTipToTipDimensionListForCurrentQuestion(this.QuestionSections, question),
                    this.WindowGroup, this.NumericDisplayParameters, this.ForceDiffersBreakoutsForQuestions, this.BusinessLogicWrapping,
                    GetWrappingIndexForQuestion(question), AnsweredBy.Back_End, this.ForceCommonQuestions);
            }
            if (sourceAnswer!=null)
                ConfigurationSessionHelper.PerformCustomLogicForAnswerSelection(sourceAnswer, this.WindowGroup, question, this._configInfo,ref AutoAdvance);
            dtSideBySide_Stop = DateTime.Now;
            // DEC refreshes only run when the answer asked to auto-advance. Product selection
            // paths handle their own refreshes.
            if (AutoAdvance)
                this.UpdateTheWorld(bResetGrilleTruncation, true, false, !alreadySelected, TargetDimension,null, beforeUnitInfo);
            if (CanRecordPerformanceData && eTimedInfoOperation != ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.NotApplicable)
            {
                // Unless only business logic is being timed, the timing stop is moved past the
                // world update.
                if (!this._configInfo.ConfiguratorAppObject.AppConfig.TimeBusinessLogicOnlyForPerformanceData)
                    dtSideBySide_Stop = DateTime.Now;
                AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtDEC_Start, dtSideBySide_Stop, eTimedInfoOperation, true, ConfiguratorTypes.WindowConfigurator,
                 string.Empty, this._configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, BusinessLogicQandA.GetAnswerBrandID(question, sourceAnswer));
            }
            if (performance != null)
                performance.Stop();
            return PerformQuickCodeResult;
        }

        /// <summary>
        /// Obtains the wrapping index for the provided question.
        /// </summary>
        /// <param name="question">The question.</param>
        private int GetWrappingIndexForQuestion(QuestionInformation question)
        {
            int wrappingIndex = 0;
            // Only wrapping, room comment and special order notes questions have a wrapping index.
            // Inside a mull window group subconfigurator the subconfigurator's index always wins
            // over the question's own.
            if (question.QuestionClass == QuestionClass.WrappingQuestion || question.QuestionClass == QuestionClass.RoomComment || question.QuestionClass == QuestionClass.IsSpecialOrderNotes)
            {
                if (this.Context == ConfigurationSessionContexts.SubconfiguratorForMullWindowGroup)
                    wrappingIndex = SubconfiguratorContextInformation.WrappingIndex;
                else if (question.WrappingIndex.HasValue)
                    wrappingIndex = question.WrappingIndex.Value;
            }
            return wrappingIndex;
        }

        /// <summary>
        /// Try to initialize the configuration session from my favorite
        /// </summary>
        /// <param name="favoriteId"></param>
        /// <returns></returns>
        public string TryInitiateSessionFromMyFavorite(int favoriteId)
        {
            this.ThrowIfEnded();
            // Favorites can only seed a new line's product selection; any other state throws
            // before the database is touched.
            if (this.CurrentConfiguratorState != CurrentConfiguratorState.ProductSelectionForNewLine)
                throw new InvalidOperationException(Resources.Strings.FavoritesCanOnlyBeUsedOnANewLine);
            try
            {
                string sMsg = string.Empty;
                var favorite = _configInfo.CenterpointApplicationObject.DataAccess.GetUserFavorite(favoriteId, true);
                if (favorite != null && favorite.FavoriteID > 0)
                {
                    // A favorite owned by another user is reported the same way as a missing one.
                    if (favorite.UserID != _configInfo.CenterpointApplicationObject.DataAccess.UserID)
                        sMsg = Resources.Strings.TheFavoriteDoesNotExist;
                    else if (this._configInfo.AllDataAccess.ProductSelectionBrands.FirstOrDefault(x => x.CurrentBrandID == favorite.BrandID) == null)
                        sMsg = Resources.Strings.TheFavoritesBrandIsNotAvailable;
                    else
                    {
                        // Only a favorite that passed the ownership and brand checks is recorded,
                        // so replay does not repeat a rejected attempt.
                        this.RecordedChanges?.Add(RecordedChange.ConvertFavoriteToWindowGroup(favoriteId));
                        sMsg = this.ConvertMyFavoriteToWindowGroup(favorite);
                        //Product selection was answered manually, so clear the corresponding flag; in replay it helps to ensure Product Selection doesnt skip.
                        this._configInfo.SkipTryAnswerProductSelectionWhenNoChoice = false;
                    }
                }
                else sMsg = Resources.Strings.TheFavoriteDoesNotExist;
                return sMsg;
            }
            catch (Exception ex)
            {
                this.HandleException(ex);
                throw;
            }
        }

		/// <summary>
		/// Initializes the unit with a copy of a given window/window group.
		/// </summary>
		/// <param name="favorite"></param>
		/// <returns></returns>
		private string ConvertMyFavoriteToWindowGroup(ZALDETIA.CommonLibrary.Favorite favorite)
		{
			AWindowGroup wg = this.WindowGroup;
			string sErrorMessage = string.Empty;
			bool shownPartialInitializationMessage = AddFormBusinessLogic.ConvertMyFavoriteToWindowGroup(favorite, ref wg, ref sErrorMessage, _configInfo.Token);
			// When the favorite only partly converted, the window group and mode are left as they
			// were and a user message is returned. On success, null is returned.
			if (!shownPartialInitializationMessage)
			{
				// The converted group takes the line number of the line being configured.
				wg.BaseNumber = this.NextLIM.Number;
				// Messages about primary keys are kept until the next world update adds them to
				// the end of AllMessages.
				this.BuildLimitationMessageFromPKUpdateMessage(sErrorMessage);
				this.SetWindowGroup(wg, false);
				this.SetCurrentConfigurationBrandID(favorite.BrandID);
				this.SetInDECMode(true, true, false, true);
				this._useMyFavoriteToConfigureLine = true;
                this.ConfigurationFavoriteID = favorite.FavoriteID;
			}
			if (shownPartialInitializationMessage)
			{
				string myFavoritesNameSingular_Lower = _configInfo.CenterpointApplicationObject.AppConfig.MyFavoritesNameSingular;
				return string.Format(Resources.Strings.ThisFavoriteIsNotValidForTheCurrentQuote, myFavoritesNameSingular_Lower);
			}
			return null;
		}

		/// <summary>
		/// Builds the limitation messates from PK update message
		/// It checks if any answers have been reset because the dependent questions/answers are not available and display limitation message to user
		/// </summary>
		/// <param name="sPKUpdateMessage"></param>
		private void BuildLimitationMessageFromPKUpdateMessage(string sPKUpdateMessage)
		{
			PKConversionErrorList PKMessages = new PKConversionErrorList();
			PKMessages.LoadSerialization(sPKUpdateMessage);

			foreach (PKConversionErrors error in PKMessages)
			{
				Limitations limitation = new Limitations();

				limitation.Message = error.ErrorMessage;
				limitation.LimitationType = LimitationTypes.Hard;
				limitation.LimitationLevel = LimitationLevels.Unit;

				// A missing question is treated as a system limitation. A missing answer and every
				// other kind count as configuration limitations, and all of them are hard.
				if (error.PKConversionError == PKConversionErrorsType.QuestionMissing)
				{
					limitation.LimitationSource = LimitationSources.System;
				}
				else if (error.PKConversionError == PKConversionErrorsType.AnswerMissing)
				{
					limitation.LimitationSource = LimitationSources.Configuration;
				}
				else
				{
					limitation.LimitationSource = LimitationSources.Configuration;
				}
				if (this._myFavoritePKUpdateMessages == null)
					this._myFavoritePKUpdateMessages = new ArrayList();
				this._myFavoritePKUpdateMessages.Add(limitation);
			}
		}

		/// <summary>
		/// Resets the window code based on the Quick Code supplied and applies any layout questions with AutoAdvance.
		/// </summary>
		/// <param name="c">Which cannot be null.</param>
		/// <returns>
		/// The quick code failure message if an error occurred, null otherwise.
		/// </returns>
		private string PerformQuickCode(QuickCode c)
		{
			string sReturnValue = null;
			bool bApply = false;
			AWindowGroup wg = this.WindowGroup;
			bool bRunLogicForFirstWindowOfUnit = false;
			PerformQuickCodeResult retval = this.AddFormBusinessLogic.PerformQuickCode(c, ref wg, out bRunLogicForFirstWindowOfUnit);
			// The window group is replaced only when the quick code logic says it ran logic for
			// the first window of the unit.
			if (bRunLogicForFirstWindowOfUnit)
			{
				this.SetWindowGroup(wg, false);
			}
			switch (retval)
			{
				case PerformQuickCodeResult.OK:
					bApply = true;
					break;
				case PerformQuickCodeResult.InvalidQuickCode:
					sReturnValue = Resources.Strings.ChosenQuickCodeIsInvalidMessage;
					bApply = false;
					break;
				case PerformQuickCodeResult.NormalQuickCode:
					StandardList oList;
					AWindowset oWS = this.AddFormBusinessLogic.ApplyLayoutQuestionsForNormalQuickCode(c, out oList);
					if (oWS == null)
					{
						sReturnValue = Resources.Strings.ChosenQuickCodeIsInvalidMessage;
						bApply = false;
						break;
					}
					// Quick codes that stop at layout throw here, after the layout questions were
					// applied but before the quick code itself is applied.
					if (c.StopAtLayout)
						throw new NotImplementedException("Quick codes with the Stop At Layout flag haven't been implemented in this class.");

					bool bAddWindowSet = false;
					this.AddFormBusinessLogic.ApplyQuickCode(c, ref wg, oWS, out bAddWindowSet);
					// The IDs are reset when the quick code added a windowset, so the new objects
					// do not share IDs with the source.
					if (bAddWindowSet == true)
					{
						this.SetWindowGroup(wg, true);
					}
					bApply = true;
					break;
			}
			if (bApply)
			{
                this.SetCurrentConfigurationBrandID(c.BrandID);
                // Window standard quick codes enter DEC mode as if applying a favorite, which
                // skips preferences.
                if(c.QuickCodeType == QuickCodeTypes.WindowStandard)
                    this.SetInDECMode(forNewLine: true, firstTimeForConfiguration: true, isFinishAndCopy: false, applyingFavorite: true);
                else 
				    this.SetInDECMode(forNewLine: true, firstTimeForConfiguration: true, isFinishAndCopy: false, applyingFavorite: false);
            }
			return sReturnValue;
		}

		#region Product Tree Support (HandleProductSelectionSelected and subroutines)

        /// <summary>
        /// Advances the configuration to the next product selection screen.
        /// </summary>
        /// <param name="sourceAnswer">The selected answer.</param>
        /// <param name="answerText">The answer text.</param>
        /// <param name="clearAnswers">A value indicating whether the answers should be cleared.</param>
        /// <param name="question">The question.</param>
        /// <returns>
        /// The performance operation for the product selection answer.
        /// </returns>
		private ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation HandleProductSelectionSelected(AnswerTag sourceAnswer, string answerText, bool clearAnswers, QuestionInformation question)
		{
			// Product selection answers cannot be applied while a subset of units is selected.
			if (this.DisplayingQandAForSelectedUnits())
				throw new InvalidOperationException();
			ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation eTimedInfoOperation = ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.NotApplicable;
			//Compute parameters for answer advancement or lack thereof
			int indexInSection = this._productSelectionSection.SubQuestions.IndexOf(question);
			// Outside a subconfigurator, any non-layout product selection answer marks the line as
			// configured through question selections. This only becomes final when DEC mode is
			// entered.
			if ((!this.InSubconfigurator) && question.QuestionClass != QuestionClass.LayoutQuestion)
				this.TentativeInitialConfigurationMethod = InitialConfigurationMethods.QuestionSelections;
			var p = new SelectProductSelectionAnswerParams(this.AddFormBusinessLogic, this._configInfo.AllDataAccess,
				true, this.CurrentConfiguratorState, this.CurrentProductTree, indexInSection, question,
				this.BusinessLogicLayoutQuestions, NumericDisplayParameters,
				this._productSelectionIsForChangeWorkflow,
				this._productSelectionSection, this.ProductSelectionWindowset, true, sourceAnswer, answerText,
				this._selectedWindowset, this.WindowGroup);
			if (SubconfiguratorContextInformation == null)
				p.PartDataParams = new ProductSelectionPartDataParams(m_lsAllPartTreeNodesByAdditionalDatabaseID, this._configInfo.CanAddParts, this._configInfo.PartsDA);
			if (_configInfo.TouchQuoteParameters != null && _configInfo.TouchQuoteParameters.TakeOffData != null && _configInfo.TouchQuoteParameters.TakeOffData.Count > 0)
			{
				p.TakeoffData = this._configInfo.TouchQuoteParameters.TakeOffData;
			}
			if (this.Context == ConfigurationSessionContexts.BuildFromAssessment)
				p.AssessmentWindowGroup = this._assessmentWindowGroup;
			// Clear-answers neither restores earlier product selection answers nor advances. The
			// flag is kept until PerformChangeWorkflow consumes it.
			if (clearAnswers)
			{
				p.RestoreProductSelectionAnswers = false;
				p.AutoAdvance = false;
				this.ChangeWorkflowIsForClearAnswers = true;//Code ported from desktop configurator
			}
			p.UserConfigurationChanges = this._configInfo.UserConfigurationChanges;
			p.ChangeWorkflowIsForClearAnswers = this.ChangeWorkflowIsForClearAnswers;
			if (_sideBySideParams != null)
				p.SideBySideParams = this._sideBySideParams;
			p.ProductListSelections = this._configInfo.ProductListSelections;
			p.UsingProductList = this._configInfo.UsingProductList;
			//Launch the processing of the product selection screen
			SelectProductSelectionAnswerReturn results = WeltaRia.BusinessLogic.ItemBusinessLogic.SelectProductSelectionAnswer(p, AnsweredBy.Back_End);
			//setting this can happen even with autoadvance=false.
			this._sideBySideParams = p.SideBySideParams;
			// Answering product selection from DEC starts a change workflow.
			if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC)
				this.CurrentConfiguratorState = CurrentConfiguratorState.ProductSelectionForChange; //because this is the actual intial answersing of the product selection questions as opposed to restoring from an edit
			//Update the question being displayed based on the results of the action
			this.ProductSelectionWindowset = results.ProductSelectionWindowset;
			this.RefreshQuestionsDuringProductSelection();
			// A negative next question index means product selection has finished. The method then
			// either changes the existing windowset or creates the new line, depending on the
			// state.
			if (results.NewQuestionIndex < 0)
			{
				//need to add a windowset or change a windowset
				if (this.CurrentConfiguratorState == CurrentConfiguratorState.ProductSelectionForChange && this.ProductSelectionWindowset != null)
				{
					this.PerformChangeWorkflow(results.ApplyLineDefaults);
				}
				else if (this.CurrentConfiguratorState == CurrentConfiguratorState.ProductSelectionForNewLine && this.ProductSelectionWindowset != null)
				{
					this.FinishNewProductSelection(results.ApplyLineDefaults);
					eTimedInfoOperation = ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.PSBL_RefreshQuestions;
				}
			}
			return eTimedInfoOperation;
		}

        /// <summary>
        /// Creates the new unit with the windowset that is selected in product Selection.
        /// </summary>
        /// <param name="applyLineDefaults">Apply line defaults sets the line defaults</param>
        /// <exception cref="System.InvalidOperationException"></exception>
        private void FinishNewProductSelection(bool? applyLineDefaults)
		{
			if (this.CurrentConfiguratorState != CurrentConfiguratorState.ProductSelectionForNewLine)
				throw new InvalidOperationException();
			bool bAddStandard = false; //not valid after product selection
			AWindowGroup oWG = this.WindowGroup;
			// After product selection, bAddStandard is only used to decide whether the window
			// group object was replaced.
			this.AddFormBusinessLogic.RunLogicForWindowSetAdd(out bAddStandard, ref oWG, ProductSelectionWindowset, EUnitType.Custom, null, Guid.Empty, this._originalEditWindowGroup);
			if (bAddStandard)
			{
				this.SetWindowGroup(oWG, false);
			}
			this.AddFormBusinessLogic.PerformMullValidation(this.WindowGroup, this.ProductSelectionWindowset);
			this.SetCurrentConfigurationBrandID(oWG.DataAccess.CurrentBrandID);
            if (_configInfo.TouchQuoteParameters != null && _configInfo.TouchQuoteParameters.TakeOffData != null)
            {
                var fromTakeoffParams = new FromTakeoffAfterProductSelectionParameters();
                fromTakeoffParams.WindowGroup = oWG;
                fromTakeoffParams.TakeoffData = _configInfo.TouchQuoteParameters.TakeOffData;
                fromTakeoffParams.WindowSetIndex = 0;
                ((MIREVELLibrary)(object)_configInfo.MainDataAccess.GetLibrary()).FromTakeoffAfterProductSelection(fromTakeoffParams);
                _configInfo.TouchQuoteParameters.TakeOffData = null;
            }
            // Preset dimensions are applied before DEC mode so the first refresh shows them.
            if (_configInfo.PresetDimensions != null && _configInfo.PresetDimensions.ConfigurationDimensions != null)
                PresetWindowGroupDimensions(oWG, _configInfo.PresetDimensions);

            this.SetInDECMode(forNewLine: true, firstTimeForConfiguration: true, isFinishAndCopy: false, applyingFavorite: false, applyLineDefaults: applyLineDefaults);
		}
        /// <summary>
        /// Sets the <paramref name="windowGroup"/> dimnesions to dimension values present in the <paramref name="dimensionParameters"/> object through global preferences.
        /// </summary>
        /// <param name="windowGroup">Specifies the window group to which new dimension value should be applied</param><param name="dimensionParameters">Specifies dimensions that needs to inserted into widowgroup or window objects</param>
        /// <returns>Return a list indicating the nomenclature dimension properties which are failed to set given dimension object to the window</returns>
        private DimensionList PresetWindowGroupDimensions(AWindowGroup windowGroup, PresetDimensionParameters dimensionParameters)
        {
            ApplyNomenclatureDimensionsParameters nomenclatureDimensionParameters = new ApplyNomenclatureDimensionsParameters((DimensionList)dimensionParameters.ConfigurationDimensions.Clone(), false, windowGroup, dimensionParameters.MeasurementType, dimensionParameters.Role);
            windowGroup.LibraryObject.ApplyNomenclatureDimensions(nomenclatureDimensionParameters);
            return nomenclatureDimensionParameters.FailedDimensions;
        }

        /// <summary>
        /// Moves some product selection data to the active windowgroup and applies the windowgroup settings to it.
		/// </summary>
        /// <param name="applyLineDefaults">Apply Line Defaults Option</param>
		private void PerformChangeWorkflow(bool? applyLineDefaults)
		{
			bool MadeChange = false;
			bool DropOutReplace = false;
			// Clear-answers outside a subconfigurator always takes the drop-out replacement path.
			bool UnselectedProductSelection = this.ChangeWorkflowIsForClearAnswers && !this.InSubconfigurator;
			if (this._productSelectionIsForChangeWorkflow && 
				!UnselectedProductSelection && 
				this.ProductSelectionWindowset.DataAccess.CurrentBrandID == this.WindowGroup.DataAccess.CurrentBrandID)
			{
				//Deal with side by side stacking if needed
				bool CanDoChangeWorkflow = false;
                if (this.WindowGroup.MullingWorkflow == MullingWorkflows.FullySpecified || this.WindowGroup.MullingWorkflow == MullingWorkflows.ProvideDimensions)
				{
					if (ConfigurationSessionHelper.PerformSideBySideStackingLogic(
							ProductSelectionWindowset, 
							true, 
							_selectedWindowsetIndex, 
							this.CurrentProductTree.SelectedMullingSites,
							false, 
							null,
							BeforeStackingRulesDisplayedParameters.StackingRulesMode.MultipleMulls,
							AddFormBusinessLogic, WindowGroup, _configInfo, NumericDisplayParameters))
					{
						CanDoChangeWorkflow = true;
					}
				}
				else if (PerformChangeLogicForStandardStackingCase())
					CanDoChangeWorkflow = true;
				//Perform a change workflow, replace the current windowset with selected windowset
				if (CanDoChangeWorkflow)
				{
					// Syncing by call size needs the config setting and a window group or
					// windowset that supports it.
					bool CanSyncByCallWidth = this._configInfo.ConfiguratorAppConfig.AllowSyncingByCallSize &&
											 SyncWindowSetObjects.CanSyncByCallWidth(this.WindowGroup, this._configInfo.ConfiguratorAppConfig.CustomDimensionNameWidth, false);
					bool CanSyncByCallHeight = this._configInfo.ConfiguratorAppConfig.AllowSyncingByCallSize &&
											 SyncWindowSetObjects.CanSyncByCallHeight(_selectedWindowset, this._configInfo.ConfiguratorAppConfig.CustomDimensionNameHeight);
					AWindowset oNewWS = this.ProductSelectionWindowset;
					SyncWindowSetObjects.SyncWindowSetData(this.WindowGroup, _selectedWindowset, ref oNewWS, false,
						this._configInfo.ConfiguratorAppConfig.CustomDimensionNameWidth,
						this._configInfo.ConfiguratorAppConfig.CustomDimensionNameHeight,
						CanSyncByCallWidth, CanSyncByCallHeight, SynchronizationContext.ChangingUnit);
					this.WindowGroup.ChangingUnit = false;
					MadeChange = true;
				}
				// DEC state is restored even when the change could not be done. In that case
				// MadeChange stays false and no DEC mode refresh runs.
				this.CurrentConfiguratorState = CurrentConfiguratorState.DEC;
			}
			else
			{
				//Drop out replace this windowset with a new one
				this.SetWindowGroup(AddFormBusinessLogic.GetNewWindowGroupFromExistingGroup(this._configInfo.AllDataAccess.All[ProductSelectionWindowset.DataAccess.CurrentBrandID], WindowGroup), false);
            
                if (this.WindowGroup.AccentColorChanged)
                {
                    //Reset all the object colors to default.
                    this.WindowGroup.ResetObjectColorsToDefault();
                }
                this.WindowGroup.CopyLineItemInfoOnBrandChange(this._originalEditWindowGroup);
                bool DoAddWindowsetStandard = false;
                AWindowGroup Copy = this.WindowGroup;
                this.AddFormBusinessLogic.RunLogicForWindowSetAdd(out DoAddWindowsetStandard, ref Copy, this.ProductSelectionWindowset, EUnitType.Custom, null, Guid.Empty, this._originalEditWindowGroup);

                if (DoAddWindowsetStandard)
                {
                    this.SetWindowGroup(Copy, false);
                }
				this.AddFormBusinessLogic.PerformMullValidation(this.WindowGroup, this.ProductSelectionWindowset);
				this.SetCurrentConfigurationBrandID(Copy.DataAccess.CurrentBrandID);
				DropOutReplace = true;
				MadeChange = true;
			}
			if (MadeChange)
			{
				// Product list post-processing only runs for an in-place change. The rebuilt group
				// skips it.
				if (!DropOutReplace)
                    BusinessLogicProductLists.AfterProductSelection(this.WindowGroup, this.ProductSelectionWindowset, true);
				if (this.ChangeWorkflowIsForClearAnswers)
				{
					//The prodsel question will be restored, but the session will use the DEC side default value instead - which hasn't been answered yet.
					this.ChangeWorkflowIsForClearAnswers = false;
				}
				if (this._configInfo.UserConfigurationChanges != null)
				{
					// Primary tracking is cancelled after a product change. Secondary tracking is
					// only cleared when the group was rebuilt.
					this._configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.PrimarySession);
					if (DropOutReplace)
						this._configInfo.UserConfigurationChanges.ClearTracking(UserConfigurationChangeWorkflows.SecondarySession);
				}
				if (TentativeInitialConfigurationMethod != InitialConfigurationMethods.Unspecified)
					CompletedInitialConfigurationMethod = TentativeInitialConfigurationMethod;
				//If multiple objects are selected, drop out of that mode so that the common properties over all objects are shown after the product change.
				this.SwitchToDisplayQandAForCommonOverAllUnits();
				// The drop-out path enters DEC mode as a new line so that preferences and defaults
				// are applied again.
				this.SetInDECMode(DropOutReplace, false, false, false, applyLineDefaults);
			}
		}

		/// <summary>
		/// Performs change wrokflow logic for the standard or stacking case.
		/// </summary>
		/// <returns></returns>
		private bool PerformChangeLogicForStandardStackingCase()
		{
			AWindowset OldWS = null;
			AWindowset newWS = null;
			this.AddFormBusinessLogic.PerformChangeUnitStart(this.WindowGroup, this._selectedWindowsetIndex, ProductSelectionWindowset, out OldWS, out newWS);
			// Only the first windowset can be changed in the standard stacking case. The start
			// step has already run when this throws.
			if (this._selectedWindowsetIndex > 0)
			{
				throw new NotImplementedException();
			}
			this.AddFormBusinessLogic.PerformChangeUnitNotStacking(ProductSelectionWindowset);
			this.AddFormBusinessLogic.PerformChangeUnitFinish(this.WindowGroup, this.ProductSelectionWindowset, this._selectedWindowsetIndex);
			return true;
		}

		#endregion

		/// <summary>
		/// Do a state change operation that updates the configurator to start DEC mode.
		/// </summary>
		/// <param name="forNewLine">
		/// A value that indicates the DEC mode operation is to establish answers on a new line that is being presented for DEC mode for the first time.
		/// </param>
		/// <param name="firstTimeForConfiguration">
		/// If this is for the new line that is being created, pass true, otherwise pass false. If we pass true, then <see cref="CompletedInitialConfigurationMethod"/>
		/// will be set if <see cref="TentativeInitialConfigurationMethod"/> is set.
		/// </param>
		/// <param name="isFinishAndCopy">
		/// Indicates that we are performing a FinishAndCopy operation, so we won't use the values from the clipboard to set the active quote type or the percent off markup handling mode.
		/// </param>
		/// <param name="applyingFavorite">
		/// Inidcates that we are applying a favorite to the new line and do not wish to use preferences (we assume that the favorite was already given preferences at an earlier time).
		/// </param>
        /// <param name="applyLineDefaults">Indicates whether the line defaults should be applied.</param>
        private void SetInDECMode(bool forNewLine, bool firstTimeForConfiguration, bool isFinishAndCopy, bool applyingFavorite, bool? applyLineDefaults = null)
		{
            GlobalChangeList prefBrandChanges = null;

			// The possible step set is rebuilt from the window group on every entry into DEC mode.
			// It is null when steps are off.
			if (this.Parameters.IsStepsConfigurator)
				this._possibleStepSet = WeltaRia.BusinessLogic.BusinessLogicDEC.GetStepsForConfiguration(_configInfo.WindowGroup, _possibleStepSet);
			else
				this._possibleStepSet = null;
			if (firstTimeForConfiguration && this.TentativeInitialConfigurationMethod != InitialConfigurationMethods.Unspecified)
				CompletedInitialConfigurationMethod = this.TentativeInitialConfigurationMethod;
			// The tentative method is always cleared, whether or not it was promoted.
			this.TentativeInitialConfigurationMethod = InitialConfigurationMethods.Unspecified;
			LimitationList oPreferencesFailures = new LimitationList();
			if (forNewLine)
			{
                // Web Preferences On First Time DEC
				AWindowGroup oReferenceInChoosingReferenceDefault = null;
				NomenclatureRoles role = NomenclatureRoles.None;
				if (this.Context == ConfigurationSessionContexts.BuildFromAssessment)
				{
					oReferenceInChoosingReferenceDefault = _assessmentWindowGroup;
					role = NomenclatureRoles.AssessmentDefaults;
				}
                GlobalChangeList lineDefaults = new GlobalChangeList();
                // Line defaults from the secondary session are only gathered when the caller
                // explicitly asked to apply them, and only for changes of the current brand.
                if (applyLineDefaults.HasValue)
                {
                    if (this.CanRecordPerformanceData)
                    {
                        var operationType = applyLineDefaults.Value == true ? ZALDETIA.CommonLibrary.PerformanceData.OperationType.UsePreviousLineChanges : ZALDETIA.CommonLibrary.PerformanceData.OperationType.IgnorePreviousLineChanges;
                        AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(operationType, true,
                            ConfiguratorTypes.WindowConfigurator, 1, true, WindowGroup.DataAccess.CurrentBrandID);
                    }
                    if (applyLineDefaults.Value && this._configInfo.UserConfigurationChanges != null)
                    {
                        // Fetch all transferable LineDefaults(SetInDECmode Call) and convert to GlobalChange for execution in BusinessLogicDEC.BetweenInitialProductSelectionAndDEC API
                        foreach (var userChange in this._configInfo.UserConfigurationChanges.GetSuggestedChanges(UserConfigurationChangeWorkflows.SecondarySession))
                        {
                            if (this.WindowGroup.DataAccess.CurrentBrandID == userChange.BrandID)
                                lineDefaults.Add(new GlobalChange { MatchUnanswered = true, Name = userChange.Question, ReplacementValue = userChange.Answer });
                        }
                    }
                }
                prefBrandChanges = this.Preferences;
				// During replay, the live preferences and defaults are replaced by the ones that
				// were recorded. Outside replay, the ones in use are recorded.
				this.HandleReplayOfPreferencesAndDefaults(ref prefBrandChanges, ref lineDefaults);
				BusinessLogicDEC.BetweenInitialProductSelectionAndDEC(this.WindowGroup, oReferenceInChoosingReferenceDefault,
					out oPreferencesFailures, _configInfo.SpecialOrderUnitByDefault,
					ref this._windowPreferencesUsed,
					ref this._grillePreferencesUsed, 
					role, lineDefaults, prefBrandChanges, applyingFavorite);

				// An empty window group marked as custom process is finished at once, so DEC mode
				// setup stops here and the session ends.
				bool bPerformStandardCustomFlags = this._configInfo.ConfiguratorAppConfig.EmptyWindowGroupsAreCustomProcess && WeltaRia.WindowGroup.IsWindowGroupEmpty(this.WindowGroup);
				if (bPerformStandardCustomFlags) 
				{
					this.FinishLine(FinishTypes.FinishAndExit);
					// A mull window group is created if none exists, so the custom process flags
					// have somewhere to be set.
					if (this.WindowGroup.mullWindowGroups.Count == 0)
					{
						MullWindowGroups oMWG = new MullWindowGroups();
						oMWG.CommonDLL = new VSACommon();
						oMWG.WrappingDLL = new VSAWrapping();
						oMWG.WrappingDLL.QuestionGroups = new QuestionGroupList();
						this.WindowGroup.mullWindowGroups.Add(oMWG);
					}

					foreach (AMullWindowGroup oMWG in this.WindowGroup.mullWindowGroups)
					{
						oMWG.CommonDLL.CustomProcess = true;
						oMWG.CommonDLL.UserSelectedCustomProcess = true;
					}

					return;
				}

			}
			// Failure messages from a product change are used once and then cleared from the
			// parameters.
			if (this._configInfo.ChangeProductFailureMessages != null)
			{
				oPreferencesFailures = this._configInfo.ChangeProductFailureMessages;
				this._configInfo.ChangeProductFailureMessages = null;
			}
			this.CurrentConfiguratorState = CurrentConfiguratorState.DEC;

			//Clear dicitionaries of tip to tip wsid static prop cache records.
			this.WindowGroupTipToTipDimensionIDs = new Dictionary<int, Guid>();
			this.WindowSetStaticPropIDs = new Dictionary<Guid, Dictionary<int, Guid>>();
			this.WindowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
			this.HorizontalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
			this.VerticalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
			this.WrappingQuestionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
			this.WrappingCategoryCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();

			this.ClearDiffersBreakoutQuestions();

			// Clearing the old snapshots stops the first refresh in DEC mode from reporting every
			// difference from the previous layout as a conflict.
			if (this.OldQASnapshots != null)
				this.OldQASnapshots.Clear();

			this.UpdateTheWorld(false, false, firstTimeForConfiguration, true, null, oPreferencesFailures, null);

            if (forNewLine)
            {
                // Metrics only apply the first time a new line enters DEC mode.
                bool hasWindowPreferences = this.WindowGroup.DataAccess.GetPreferences(new List<int> { this.WindowGroup.DataAccess.CurrentBrandID }).Count > 0;
                int? totalQuestions = null;
                if (_productSelectionSection != null && _productSelectionSection.SubQuestions != null)
                    totalQuestions = _productSelectionSection.SubQuestions.Count;
                BusinessLogicDEC.CalculateInitalQuestionMetrics(this.WindowGroup.DataAccess.CurrentBrandID, totalQuestions, this.QuestionSections, hasWindowPreferences);
            }
		}

        /// <summary>
        /// Handles the replay of preferences and defaults.
        /// </summary>
        /// <param name="webPreferences">The web preferences.</param>
        /// <param name="lineDefaults">The line defaults.</param>
        private void HandleReplayOfPreferencesAndDefaults(ref GlobalChangeList webPreferences, ref GlobalChangeList lineDefaults)
        {
            if (_changesBeingReplayed != null)
            {
                // During replay, line defaults and web preferences come only from the recorded
                // entries next in the queue, never from the live profile. The preferences entry
                // must come before the defaults entry.
                lineDefaults = new GlobalChangeList(); //nullify line defaults (not available in restore state)
                webPreferences = new GlobalChangeList();
                if (_changesBeingReplayed.Count != 0 && _changesBeingReplayed.Peek().Action == RecordedActions.ApplyWebPreferences)
                    webPreferences.LoadSerialization(_changesBeingReplayed.Dequeue().CustomChange);
                if (_changesBeingReplayed.Count != 0 && _changesBeingReplayed.Peek().Action == RecordedActions.ApplySecondLineDefaults)
                    lineDefaults.LoadSerialization(_changesBeingReplayed.Dequeue().CustomChange);
            }
            // Non-empty sets are recorded, so the original session's values can be replayed in
            // place.
            if (webPreferences != null && webPreferences.Count != 0)
                RecordedChanges?.Add(RecordedChange.ApplyWebPreferences(webPreferences));
            if (lineDefaults != null && lineDefaults.Count != 0)
                RecordedChanges?.Add(RecordedChange.ApplySecondLineDefaults(lineDefaults));
        }

        /// <summary>
        /// Updates the cached information to reflect new answers on the current window group
        /// </summary>
        /// <param name="ResetGrilleTruncation"></param>
		/// <param name="AutoAdvance"></param>
		/// <param name="FirstTimeForConfiguration"></param>
		/// <param name="TargetDimension"></param>
		/// <param name="nomenclatureMessages"></param>
		private void UpdateTheWorld(bool ResetGrilleTruncation, bool AutoAdvance,
			bool FirstTimeForConfiguration, bool clearAnswerPricingCache, string TargetDimension, LimitationList nomenclatureMessages, List<SelectableUnitInformation> beforeUnitInfo)
		{
            // Reset pricing cache to force a recalc.
			this._currentWindowGroupCloneSnapshot = null;
			this._availableDrawings = null;
			// Windowset removal is processed before windowsets are added, and both run before the
			// start Ys and the mull groups are calculated.
			BusinessLogicDEC.ProcessWindowsetRequestRemoval(this.WindowGroup);
            ConfigurationSessionHelper.ProcessWindowsetAddWindow(this.WindowGroup, this._configInfo, this.AddFormBusinessLogic, NumericDisplayParameters);
            BusinessLogicQandA.AttemptLayoutQuestionChangeUpdate(this.WindowGroup, this.AddFormBusinessLogic, this._configInfo.ConfiguratorAppObject, this._configInfo.ConfiguratorAppConfig);
			if (!this.WindowGroup.DrawMeUpdatesStartYs)
				this.WindowGroup.CalculateStartYs();
			this.WindowGroup.CalcMullWindowGroups(false);
            if (FirstTimeForConfiguration)
            {
                OnceSpecialOrderApproved = false;
                if (this.SpecialOrderStatus == ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus.ApprovedByDesksnap)
                    OnceSpecialOrderApproved = true;
                else
                {
                    // Special order approval is worked out from the first mull window group only,
                    // and the result is stamped on it and on its parent.
                    AMullWindowGroup oMWG = this.WindowGroup.mullWindowGroups[0];
                    OnceSpecialOrderApproved = ((oMWG.CommonDLL.CustomProcessApproved && oMWG.CommonDLL.CustomProcessComplete) ||
                        oMWG.ParentWindowGroup.OnceSpecialOrderApproved || oMWG.OnceSpecialOrderApproved);
                }
                if (OnceSpecialOrderApproved)
                {
                    this.WindowGroup.mullWindowGroups[0].ParentWindowGroup.OnceSpecialOrderApproved = true;
                    this.WindowGroup.mullWindowGroups[0].OnceSpecialOrderApproved = true;
                }
            }
			//must follow calcwindows because drawme depends on re-calculated window widths(handles).
			this.WindowGroup.DrawMe();

            //With the addition of the floor wrapping, we need to set the grilles AFTER the windows are drawn since the 
            //drawing of the floor wrapping uses the grille starting points to draw the grilles on the floor wrapping. 
            this.WindowGroup.GrilleEngine.ApplyGrilles();

			//This must follow DrawMe because it uses the drawn Upper/Lower IndividualWindowGrillePattern objects
			this.WindowGroup.LoadGrillesTruncations(ResetGrilleTruncation);
			this.LimitationMessages.Clear();
            // Limitations are rebuilt from scratch, and AllMessages starts from them. Conflict
            // notifications come back only through the final RefreshAllQuestions.
            this.LimitationMessages.AddRange(this.WindowGroup.CalcAllLimitations(false, false, this.ForEdit));
			this.AllMessages.Clear();
			this.ConflictNotificationMessages.Clear();
			this.AllMessages.AddRange(this.LimitationMessages);
			// The second DrawMe picks up the grille truncations loaded after the first draw.
			this.WindowGroup.DrawMe();
            this.MainDrawingPrimes.Clear();
            this.MainDrawingPrimes.AddRange(this.WindowGroup.GetPrimeContainers(false));
            this.IsUnitComplete = WeltaRia.BusinessLogic.BusinessLogicDEC.DetermineIfUnitComplete(this.LimitationMessages, CurrentConfiguratorState, this.WindowGroup);
            var noUnAnsweredIndication = _configInfo.ConfiguratorAppConfig.NoUnAnsweredIndication;
            // The unit-complete message is only added for the two data-crunch indication modes,
            // and it goes at the front of the messages.
            bool isItNeededSaysUnitIsComplete = noUnAnsweredIndication == NoUnAnsweredIndications.AsyncDataCrunch || noUnAnsweredIndication == NoUnAnsweredIndications.SyncDataCruch;
            if (IsUnitComplete && isItNeededSaysUnitIsComplete)
            {
                var completedUnitMessage = new Limitations();
                completedUnitMessage.LimitationType = LimitationTypes.GeneralMessage;
                completedUnitMessage.LimitationLevel = LimitationLevels.Unknown;
                completedUnitMessage.Message = Resources.Strings.UnitIsComplete;
                completedUnitMessage.ReferenceToSource = string.Empty;
                this.AllMessages.Insert(0, completedUnitMessage);
            }
			this.SelectableUnits = WeltaRia.BusinessLogic.BusinessLogicQandA.GetSelectableUnits(this.WindowGroup, null, true);
			WeltaRia.BusinessLogic.BusinessLogicQandA.DetermineVisualIndicators(out this._mullVisualIndicators, out this._windowVisualIndicators, out this._windowsetVisualIndicators, this.SelectableUnits);
			bool showSpecialOrderNotesMessages = WindowGroup.WebContext == WebConfiguratorContext.SpecialOrder || WindowGroup.WebContext == WebConfiguratorContext.CustomConfigurator;
			WeltaRia.BusinessLogic.BusinessLogicDEC.CalculateLimitationLocation(this.AllMessages, this.WindowGroup, showSpecialOrderNotesMessages, ref this._mullVisualIndicators, ref this._windowVisualIndicators, ref this._windowsetVisualIndicators);
			// PK messages needs to be added at the end, since they are at line level
			if (this._myFavoritePKUpdateMessages != null && this._myFavoritePKUpdateMessages.Count > 0)
			{
				this.AllMessages.AddRange(this._myFavoritePKUpdateMessages);
				this._myFavoritePKUpdateMessages = null;
			}
			if (IsCustomerPricingEnabled)
				RefreshWindowGroupCloneSnapshot();
			// Units created by this change are added to the selection when their parent unit was
			// fully selected before.
			if (beforeUnitInfo != null)
				BusinessLogicQandA.AddNewSubUnitsAsSelectedIfChildrenOfPreviouslyFullySelectedUnits(beforeUnitInfo, this.SelectableUnits, this.CurrentSelectedUnits);
			// The question refresh runs last, because it reads the selectable units and the
			// messages built above.
			this.RefreshAllQuestions(false);
		}

		/// <summary>
		/// Clears all the current differs breakout establishing the defaults where the window and windowset questions are not flagged to show breakouts (even if the values differ over all objects).
		/// </summary>
		private void ClearDiffersBreakoutQuestions()
		{
            this.ForceDiffersBreakoutsForQuestions = new List<Guid>();
            this.ForceCommonQuestions = new List<Guid>();
		}

		/// <summary>
		/// A flag that indicates if the performance data can be stored.
		/// </summary>
		bool CanRecordPerformanceData { get { return this._configInfo != null && this._configInfo.CanRecordPerformanceData; } }

		#region Logic Specific Properties
		/// <summary>
		/// Set the brand id on this configuration
		/// </summary>
		/// <param name="BrandID"></param>
        private void SetCurrentConfigurationBrandID(int BrandID)
        {
            // The brand change check must run before MainDataAccess is replaced, because it
            // compares against the old brand.
            bool brandChanged = BrandID != this._configInfo.MainDataAccess.CurrentBrandID;
            this._configInfo.MainDataAccess = _configInfo.AllDataAccess.All[BrandID];
            if (brandChanged && !string.IsNullOrEmpty(this._configInfo.Token))
                this._configInfo.TokenID = this._configInfo.MainDataAccess.GetTokenNodeID(this._configInfo.Token);
			this.ComputePreferenceLookupDictionaries();
			this.NumericDisplayParameters.BackendMeasurementType = this._configInfo.MainDataAccess.BackendMeasurementType;
        }


		/// <summary>
		/// Computes the preference lookup dictionaries and stores them in <see cref="DimensionPreferences"/> and <see cref="NonDimensionPreferences"/>.
		/// </summary>
		private void ComputePreferenceLookupDictionaries()
		{
			IDictionary<string, clsPreferences> dimensionPreferences = null, nondimensionPreferences = null;
			// Edit lines, including subconfigurators opened from one, use the quote's saved
			// preferences instead of the live ones, so an edit keeps the defaults the line was
			// built with.
			if (this.Context == ConfigurationSessionContexts.EditLine || (this.SubconfiguratorContextInformation != null && this.SubconfiguratorContextInformation.MainConfiguratorContext == ConfigurationSessionContexts.EditLine))
			{
				//Use the preferences from before the edit occurred in this case.
				clsPreferencesList availablePreferences = null;
				if (this._configInfo.Quote != null)
					availablePreferences = this._configInfo.Quote.ConfiguratorPreferences;

				ZALDETIA.CommonLibrary.AttributeDisplayData.GetPreferenceLookupDictionary(availablePreferences, out dimensionPreferences, out nondimensionPreferences, WindowGroup.DataAccess.CurrentBrandID);
			}
			else
			{
				_configInfo.MainDataAccess.GetPreferenceLookupDictionary(out dimensionPreferences, out nondimensionPreferences);
			}
			this.DimensionPreferences = dimensionPreferences;
			this.NonDimensionPreferences = nondimensionPreferences;
		}

        /// <summary>
        /// Set the window group.  Used when restarting the configurator.
        /// </summary>
        /// <param name="WindowGroup">The window group to use.</param>
        /// <param name="ResetIDs">A boolean indicating whether or not to reset the window group IDs.</param>
        private void SetWindowGroup(AWindowGroup WindowGroup, bool ResetIDs)
        {
			this.WindowGroup = WindowGroup;
			this._configInfo.WindowGroup = WindowGroup;
			// Resetting the IDs gives every object in a copied group new IDs.
			if (ResetIDs)
                this.WindowGroup.ResetIDs();
        }

		/// <summary>
		/// Used to delete a given unit.
		/// </summary>
		/// <param name="unit">The unit to delete.</param>
		public void DeleteUnit(AWindowset unit)
		{
			this.ThrowIfEnded();

			if (this.CurrentConfiguratorState != CurrentConfiguratorState.DEC)
				throw new InvalidOperationException("Cannot delete a unit during product selection.");
			if (DisplayingQandAForSelectedUnits())
				throw new InvalidOperationException("Cannot delete a unit while units are selected.");

			try
			{
				try
				{
					if (this.RecordedChanges != null)
						this.RecordedChanges.Add(RecordedChange.DeleteUnit(this.WindowGroup, unit));

					BusinessLogicDEC.DeleteUnit(this.WindowGroup, unit);
					this.Modified = true;
				}
				finally
				{
					this.WindowGroup.DeletingUnit = false;
				}
				UpdateTheWorld(true, false, false, true, null, null, null);
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Copies a unit and mulls the copy at the specified mulling sites.
		/// </summary>
		/// <param name="unitToCopy">The unit to copy.</param>
		/// <param name="sites">The selected mulling sites.</param>
		/// <param name="allSites">All the available mulling sites.</param>
		/// <param name="autoSelectNewlyAddedUnits">Indicates whether the newly added units should be selected.</param>
		public void CopyAndMullUnit(AWindowset unitToCopy, MullingSiteList sites, MullingSiteList allSites, bool autoSelectNewlyAddedUnits)
		{
			this.ThrowIfEnded();
			if (unitToCopy == null)
				throw new ArgumentNullException("unitToCopy");
			if (sites == null || sites.Count == 0)
				throw new ArgumentException("Must provide a mulling site.");
			if (this.CurrentConfiguratorState != CurrentConfiguratorState.DEC)
				throw new InvalidOperationException("Cannot copy and mull a unit during product selection.");
			if (this.DisplayingQandAForSelectedUnits())
				throw new InvalidOperationException("Cannot copy and mull a unit while units are selected.");
			// The change is recorded before the try, so it is written even if the mull later
			// fails.
			if (this.RecordedChanges != null)
				this.RecordedChanges.Add(RecordedChange.CopyAndMullUnit(this.WindowGroup, unitToCopy, allSites, sites, autoSelectNewlyAddedUnits));
			try
			{
				// The existing IDs are captured before the copy, so the new units can be told
				// apart afterwards.
				HashSet<Guid> idsOfEntryUnits = autoSelectNewlyAddedUnits ? GetAllCurrentConfigurationUnitIDs() : null;
				this.WindowGroup.StackingInProgress = true;
				if (this._configInfo.UserConfigurationChanges != null)
					this._configInfo.UserConfigurationChanges.PauseTracking();
				AWindowset newWindowset = this.AddFormBusinessLogic.RetrieveChosenWindowsetObject(unitToCopy.WSID, this.WindowGroup.DataAccess.CurrentBrandID, this.WindowGroup, false, true);
				bool mulled = ConfigurationSessionHelper.PerformSideBySideStackingLogic(newWindowset, false, -1, sites, true, unitToCopy,
					BeforeStackingRulesDisplayedParameters.StackingRulesMode.CopyUnit, this.AddFormBusinessLogic, this.WindowGroup, this._configInfo, this.NumericDisplayParameters);
				if (mulled)
				{
					this.Modified = true;
					SyncWindowSetObjects.SyncWindowSetData(this.WindowGroup, unitToCopy, ref newWindowset, false,
						this.WindowGroup.ParadigmPlusAppConfig.CustomDimensionNameWidth,
						this.WindowGroup.ParadigmPlusAppConfig.CustomDimensionNameHeight,
						true, true, SynchronizationContext.CopyAndMull, true);
					MullCopyWindowsetParameters copyParameters = new MullCopyWindowsetParameters(this.WindowGroup, sites, unitToCopy, newWindowset);
					this.WindowGroup.LibraryObject.MullCopyWindowsetSetup(copyParameters);
					this.WindowGroup.StackingInProgress = false;
					if (autoSelectNewlyAddedUnits)
						this.SelectNewUnits(idsOfEntryUnits);
					this.SetInDECMode(false, false, false, false);
				}
				// Tracking resumes whether or not the mull happened. Primary tracking is cancelled
				// after a real mull and resumed when nothing changed.
				if (this._configInfo.UserConfigurationChanges != null)
				{
					this._configInfo.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.SecondarySession);
					if (mulled)
						this._configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.PrimarySession);
					else
						this._configInfo.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.PrimarySession);
				}
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw new Exception("An error has occurred during the copy and mull unit work flow", ex);
			}
			finally
			{
				this.WindowGroup.StackingInProgress = false;
			}
		}

		/// <summary>
		/// Determines the mulling actions that are allowed for the current configuration.
		/// </summary>
		/// <param name="longCheck">Indicates whether the full check should be performed.</param>
		/// <returns>The allowed mulling actions.</returns>
		public List<MullingActions> DetermineAllowedMullingActions(bool longCheck)
		{
			// Mulling is not offered inside a subconfigurator or while units are selected.
			if (this.SubconfiguratorContextInformation != null || this.DisplayingQandAForSelectedUnits())
				return new List<MullingActions>();
			MullingWorkflows[] supportedWorkflows = new MullingWorkflows[] { MullingWorkflows.FullySpecified };
			return BusinessLogicDEC.DetermineAllowedMullingActions(this.WindowGroup, this.WasBooked, this._configInfo.AddingStandard, this._configInfo.AddingWindowSetStandard,
				this.WindowGroup.RotationAngle != 0f, longCheck, supportedWorkflows, this._configInfo.TokenID);
		}

		/// <summary>
		/// Gets the stacking points that may be selected for the mull in progress.
		/// </summary>
		/// <param name="selectedIndexes">The indexes of the selected stacking points.</param>
		/// <param name="RequiredStackingPointCount">The number of stacking points that must be selected.</param>
		/// <returns>The selection results.</returns>
		public ItemSelectionResults<StackingPoint> StackingPointSelection(List<int> selectedIndexes, out int RequiredStackingPointCount)
		{
			this.ThrowIfEnded();
			if (!this.RequireStackingPoints())
				throw new InvalidOperationException(Resources.Strings.StackingPointsAreNotUsedForThisMullingWorkflow);
			BeforeStackingRulesDisplayedParameters b = this._sideBySideParams.BeforeStackingRulesDisplayed;
			DorroTo.RenderControl.Primes.PrimeContainerList drawingPrimes;
			List<StackingPoint> availablePoints;
			BusinessLogicStacking.GetAvailableStackingPointInfo(b.LowerWindowset, selectedIndexes, false, out drawingPrimes, out availablePoints);
			List<int> chosenIndexes = new List<int>();
			List<Guid> chosenIds = new List<Guid>();
			List<StackingPoint> chosenPoints = new List<StackingPoint>();
			int index = 0;
			foreach (StackingPoint point in availablePoints)
			{
				if (point.Status == StackingPointStatus.Selected)
				{
					chosenIndexes.Add(index);
					chosenIds.Add(point.PC.ID);
					chosenPoints.Add(point);
				}
				index++;
			}
			// The required count uses the same rule as FinishMullingSubsession: windowsets wide
			// plus one. The selection is valid only when exactly that many points have the
			// Selected status.
			RequiredStackingPointCount = BusinessLogicStacking.GetNewWindowsetNumberWide(b) + 1;
			bool isValid = chosenIndexes.Count == RequiredStackingPointCount;
			string invalidMessage = isValid ? null : string.Format(Resources.Strings.NumberStackingPointsAreRequired, RequiredStackingPointCount);
			return new ItemSelectionResults<StackingPoint>()
			{
				AvailableItems = availablePoints,
				DrawingPrimes = drawingPrimes,
				SelectedIndexes = chosenIndexes,
				SelectedIds = chosenIds,
				SelectedItems = chosenPoints,
				AllowMultiSelect = true,
				IsSelectionValid = isValid,
				InvalidSelectionMessage = invalidMessage
			};
		}

		/// <summary>
		/// Gets the mulling sites that may be selected for the specified mulling action.
		/// </summary>
		/// <param name="action">The mulling action.</param>
		/// <param name="selectedIndexes">The indexes of the selected sites, or null for the default.</param>
		/// <param name="windowsetToCopy">The windowset being copied, if any.</param>
		/// <param name="windowToCopy">The window being copied, if any.</param>
		/// <returns>The selection results.</returns>
		public ItemSelectionResults<MullingSite> MullingSiteSelection(MullingActions action, List<int> selectedIndexes, AWindowset windowsetToCopy, AWindow windowToCopy)
		{
			if (this.CurrentConfiguratorState != CurrentConfiguratorState.DEC)
				throw new InvalidOperationException("Cannot mull during product selection.");
			switch (action)
			{
				case MullingActions.AddUnit:
					break;
				case MullingActions.AddCopyOfUnit:
					if (windowsetToCopy == null)
						throw new ArgumentNullException("windowsetToCopy", "This action requires a windowset to be selected before selecting a site.");
					break;
				case MullingActions.AddCopyOfPartialUnit:
					if (windowToCopy == null)
						throw new ArgumentNullException("windowToCopy", "This action requires a window to be selected before selecting a site.");
					break;
				default:
					throw new ArgumentException("Invalid action for mulling site selection.");
			}
			MullingSiteList sites;
			MullingSite defaultSite;
			bool anySites;
			DorroTo.RenderControl.Primes.PrimeContainerList drawingPrimes;
			bool allowMultiSelect;
			BusinessLogicStacking.GenerateSites(this.WindowGroup, out sites, out defaultSite, out anySites, out drawingPrimes, out allowMultiSelect);
			// With no indexes given, the default site is preselected when there is one.
			if (selectedIndexes == null && defaultSite != null)
			{
				selectedIndexes = new List<int>();
				selectedIndexes.Add(sites.IndexOf(defaultSite));
			}
			List<int> chosenIndexes = new List<int>();
			List<Guid> chosenIds = new List<Guid>();
			List<MullingSite> chosenSites = new List<MullingSite>();
			if (selectedIndexes != null)
			{
				foreach (int index in selectedIndexes)
				{
					// Indexes that are out of range or repeated are ignored without an error.
					if (index >= 0 && index < sites.Count && !chosenIndexes.Contains(index))
					{
						chosenIndexes.Add(index);
						chosenIds.Add(sites[index].ID);
						chosenSites.Add(sites[index]);
					}
				}
			}
			MullingSiteList impliedSites;
			string invalidMessage;
			StackingValidation validation = BusinessLogicStacking.ValidateStacking(this.WindowGroup, sites, chosenIds, out impliedSites, out invalidMessage);
			if (validation == StackingValidation.OK)
			{
				// Copy actions also need the copied unit to fit the implied sites. A failure turns
				// validation into a hard error with its own message.
				if (action == MullingActions.AddCopyOfPartialUnit || action == MullingActions.AddCopyOfUnit)
				{
					if (!BusinessLogicDEC.CanMullThisUnit(true, true, windowsetToCopy, windowToCopy, impliedSites, this.WindowGroup, this._configInfo.TokenID))
					{
						validation = StackingValidation.HardError;
						invalidMessage = Resources.Strings.InvalidMullSiteForCopiedUnit;
					}
				}
			}
			return new ItemSelectionResults<MullingSite>()
			{
				AvailableItems = sites,
				DrawingPrimes = drawingPrimes,
				SelectedIndexes = chosenIndexes,
				SelectedIds = chosenIds,
				SelectedItems = chosenSites,
				AllowMultiSelect = allowMultiSelect,
				IsSelectionValid = validation == StackingValidation.OK,
				InvalidSelectionMessage = invalidMessage
			};
		}

		/// <summary>
		/// Gets the windowsets that may be selected for the specified mulling action.
		/// </summary>
		/// <param name="action">The mulling action.</param>
		/// <param name="selectedIndexes">The indexes of the selected windowsets, or null for the default.</param>
		/// <returns>The selection results.</returns>
		public ItemSelectionResults<AWindowset> WindowsetSelection(MullingActions action, List<int> selectedIndexes)
		{
			if (this.CurrentConfiguratorState != CurrentConfiguratorState.DEC)
				throw new InvalidOperationException("Cannot mull during product selection.");
			switch (action)
			{
				case MullingActions.AddCopyOfUnit:
				case MullingActions.AddCopyOfPartialUnit:
				case MullingActions.RemoveUnit:
					break;
				default:
					throw new ArgumentException("Invalid action for windowset selection.");
			}
			List<AWindowset> availableWindowsets = new List<AWindowset>();
			foreach (AWindowset ws in this.WindowGroup.WindowSets)
				availableWindowsets.Add(ws);
			if (selectedIndexes == null && availableWindowsets.Count != 0)
			{
				// The default selection is the first windowset when copying, and the last one
				// otherwise.
				if (action == MullingActions.AddCopyOfUnit)
					selectedIndexes = new List<int>() { 0 };
				else
					selectedIndexes = new List<int>() { availableWindowsets.Count - 1 };
			}
			List<int> chosenIndexes = new List<int>();
			List<Guid> chosenIds = new List<Guid>();
			List<AWindowset> chosenWindowsets = new List<AWindowset>();
			if (selectedIndexes != null)
			{
				foreach (int index in selectedIndexes)
				{
					if (index >= 0 && index < availableWindowsets.Count && !chosenIndexes.Contains(index))
					{
						chosenIndexes.Add(index);
						chosenIds.Add(availableWindowsets[index].ID);
						chosenWindowsets.Add(availableWindowsets[index]);
					}
				}
			}
			bool allowMultiSelect = false;
			string invalidMessage = null;
			if (chosenWindowsets.Count == 0)
				invalidMessage = Resources.Strings.InvalidSelectionNoUnitSelected;
			else if (!allowMultiSelect && chosenWindowsets.Count != 1)
				invalidMessage = Resources.Strings.InvalidSelectionMultipleUnitsSelected;
			else if (action == MullingActions.RemoveUnit)
			{
				// Only the last chosen windowset's message survives, although only one can be
				// chosen here.
				foreach (AWindowset ws in chosenWindowsets)
				{
					if (!ws.AllowUserDelete)
						invalidMessage = Resources.Strings.InvalidSelectionMayNotDelete;
					else
						BusinessLogicDEC.CanDeleteWindowset(this.WindowGroup, ws, out invalidMessage);
				}
			}
			DorroTo.RenderControl.Primes.PrimeContainerList drawingPrimes = BusinessLogicStacking.GenerateDrawingForSelectingWindowsets(availableWindowsets);
			return new ItemSelectionResults<AWindowset>()
			{
				AvailableItems = availableWindowsets,
				DrawingPrimes = drawingPrimes,
				SelectedIndexes = chosenIndexes,
				SelectedIds = chosenIds,
				SelectedItems = chosenWindowsets,
				AllowMultiSelect = allowMultiSelect,
				IsSelectionValid = invalidMessage == null,
				InvalidSelectionMessage = invalidMessage
			};
		}

		/// <summary>
		/// Determines whether the mull in progress requires the user to select stacking points.
		/// </summary>
		/// <returns>True if stacking points are required.</returns>
		public bool RequireStackingPoints()
		{
			// Stacking points are only needed while selecting a mulled unit's product with a
			// custom stacking type that allows custom alignment.
			if (this.CurrentConfiguratorState != CurrentConfiguratorState.ProductSelectionForMulledUnit)
				return false;
			if (this._sideBySideParams == null)
				return false;
			BeforeStackingRulesDisplayedParameters b = this._sideBySideParams.BeforeStackingRulesDisplayed;
			if (b == null)
				return false;
			if (!BusinessLogicStacking.AllowCustomAlignment(b))
				return false;
			return b.StackingType == StackingTypes.Custom;
		}

		/// <summary>
		/// Determines whether all of the product selection questions have been answered.
		/// </summary>
		/// <returns>True if all of the product selection questions have been answered.</returns>
		public bool HasAnsweredAllProductSelection()
		{
			switch (this.CurrentConfiguratorState)
			{
				case CurrentConfiguratorState.ProductSelectionForNewLine:
				case CurrentConfiguratorState.ProductSelectionForMulledUnit:
				case CurrentConfiguratorState.ProductSelectionForChange:
					if (this.ProductSelectionWindowset == null)
						return false;
					return BusinessLogicQandA.AllQuestionsInSectionAnswered(this._productSelectionSection);
				case CurrentConfiguratorState.DEC:
					return true;
				default:
					throw new NotImplementedException();
			}
		}

		/// <summary>
		/// Moves into product selection to allow a unit to be created at a stacking/mulling site in the specified window
		/// group. Any windowsets that need to be added to support mulling at that site are automatically added at the appropriate
		/// positions support the mull.
		/// </summary>
		/// <param name="allMullingSites">All of the mulling sites.</param>
		/// <param name="selectedMullingSites">The selected mulling sites.</param>
		/// <param name="skipTryAnswerProductSelectionWhenNoChoice">Specifies whether to skip answering product selection when there is no choice.</param>
		public void StartProductSelectionForMullUnit(MullingSiteList allMullingSites, MullingSiteList selectedMullingSites, bool skipTryAnswerProductSelectionWhenNoChoice)
		{
            this.ThrowIfEnded();
			if (this.InSubconfigurator)
				throw new InvalidOperationException("A subconfigurator is already open.");
			else if (this.CurrentConfiguratorState != CurrentConfiguratorState.DEC)
				throw new InvalidOperationException("Cannot begin mulling when not in DEC mode.");
			else if (this.DisplayingQandAForSelectedUnits())
				throw new InvalidOperationException("Cannot begin mulling while units are selected.");
			if (selectedMullingSites == null)
				throw new ArgumentNullException();
			else if (selectedMullingSites.Count < 1)
				throw new ArgumentException("Must provide at least one mulling site.");				
			
			//Record the mulling action.
			if (this.RecordedChanges != null)
				this.RecordedChanges.Add(RecordedChange.StartProductSelectionForMullUnit(allMullingSites, selectedMullingSites));			
			
			try
			{
				this.WindowGroup.StackingInProgress = true;
				if (this._configInfo.UserConfigurationChanges != null)
					this._configInfo.UserConfigurationChanges.PauseTracking();	
				//Set up information that can be read to set up the special window/room sizing controls.
				int tokenID = 0;
				// The first windowset with a positive token ID sets the token for the product
				// tree; zero means none.
				foreach (AWindowset ws in this.WindowGroup.WindowSets) { if (ws.TokenID > 0) { tokenID = ws.TokenID; break; } }
				SubsessionContextInformation ci = new SubsessionContextInformation();
				TreeNodeList allNodes = ItemBusinessLogic.GetProductTreeFromInclusionFilters(this.WindowGroup.DataAccess, selectedMullingSites.GetInclusionFilters(),
					false,
					tokenID, null);
                switch (WindowGroup.WebContext)
                {
                    case WebConfiguratorContext.DesktopConfigurator:
                    case WebConfiguratorContext.EXTConfigurator:
                        break;
                    default:
                        // Web contexts other than desktop and EXT need unique identifiers assigned
                        // to the new tree nodes.
                        allNodes.AssignUniqueIdentifiers();
                        break;
                }				
				ci.ProductTreeForStackingOrMulling = ProductTreeInfo.CreateForAddingSideBySide(allNodes, null, selectedMullingSites);
				//Move into mode
				this.OnOpenUnitConfigurator(ci, ConfigurationSessionContexts.SubconfiguratorForMulledUnit, skipTryAnswerProductSelectionWhenNoChoice);
			}
			catch(Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Moves into product selection to select the window group (and remainder of label line items) that contribute to the configuration.
		/// </summary>
		private void OnOpenUnitConfigurator(SubsessionContextInformation contextInfo, ConfigurationSessionContexts context, bool skipTryAnswerProductSelectionWhenNoChoice)
		{	
			// The main context, LIM and full tree are stored, so that closing the subconfigurator
			// can restore them.
			contextInfo.MainConfiguratorContext = this.Context;
			contextInfo.OriginalContext = context;
            contextInfo.NextLIM = this.NextLIM;
			contextInfo.MainConfiguratorFullProductTree = this.FullProductTree;
			this.Context = context;
			this.SubconfiguratorContextInformation = contextInfo;
			if (this.FullProductTree != null)
				FullProductTree = ProductTreeInfo.CopyDecModeForUnitConfigurator(this.FullProductTree, this.WindowGroup.DataAccess.CurrentBrandID);
			switch(context)
			{
				case ConfigurationSessionContexts.SubconfiguratorForMulledUnit:
					StartOnProductSelection(false, false, skipTryAnswerProductSelectionWhenNoChoice);
					break;
				case ConfigurationSessionContexts.SubconfiguratorForSelected:
				case ConfigurationSessionContexts.SubconfiguratorForMullWindowGroup:
					throw new InvalidOperationException();
				default:
					break;
			}
		}

		/// <summary>
		/// Moves back into drag and erase mode normally.
		/// </summary>
		private void OnCloseUnitConfigurator()
		{
			if (!this.InSubconfigurator)
			    throw new InvalidOperationException("The subconfigurator has already been closed.");
			SubsessionContextInformation subConfigInfo = this.SubconfiguratorContextInformation;
			ConfigurationSessionContexts subContext = this.Context;
			this.Context = subConfigInfo.MainConfiguratorContext;
			this.SubconfiguratorContextInformation = null;
			this.CurrentConfiguratorState = CurrentConfiguratorState.DEC;
			this.FullProductTree = subConfigInfo.MainConfiguratorFullProductTree;
            // Tracking is only resumed when it was paused for mulling and the subconfigurator was
            // opened for a mulled unit.
            if (this._configInfo.UserConfigurationChanges != null && this._configInfo.UserConfigurationChanges.TrackingIsPaused(UserConfigurationChangeWorkflows.SubsessionMulling)
                && subConfigInfo.OriginalContext == ConfigurationSessionContexts.SubconfiguratorForMulledUnit)
            {
                this._configInfo.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.SecondarySession);
                if (subContext == ConfigurationSessionContexts.SubconfiguratorForMulledUnit)
                    this._configInfo.UserConfigurationChanges.ResumeTracking(UserConfigurationChangeWorkflows.PrimarySession);
                else
                    this._configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.PrimarySession);
            }
			if (subContext == ConfigurationSessionContexts.SubconfiguratorForMulledUnit)
				this.WindowGroup.StackingInProgress = false;
			// The snapshots are cleared so the layout change from the mull is not reported as
			// conflicts.
			if (this.OldQASnapshots != null)
				this.OldQASnapshots.Clear();
			this.UpdateTheWorld(false, false, false, true, null, null, null);
		}

		/// <summary>
		/// Finishes a special configuration session that was opened with <see cref="StartProductSelectionForMullUnit" />.
		/// The mull has either autoarranged or manualldy arranged windowsets.
		/// </summary>
		/// <param name="autoSelectNewlyAddedUnits">Specifies a value indicating whether the units that are added after the mull completes should be automatically selected.</param>
		/// <param name="stackingPointIndexes">The indexes of the selected stacking points.</param>
		public string FinishMullingSubsession(bool autoSelectNewlyAddedUnits, List<int> stackingPointIndexes)
		{
			this.ThrowIfEnded();
			if (this.Context != ConfigurationSessionContexts.SubconfiguratorForMulledUnit)
				throw new InvalidOperationException("Cannot finish mulling without first starting mulling.");
			int count = 0;
			if (stackingPointIndexes != null)
			{
				// Duplicates are dropped and the indexes sorted ascending, so the loop below walks
				// the stacking points from left to right by index. For example, { 3, 1, 3, 0 }
				// becomes { 0, 1, 3 }, and count becomes 3.
				stackingPointIndexes = stackingPointIndexes.Distinct().ToList<int>();
				stackingPointIndexes.Sort();
				count = stackingPointIndexes.Count;
			}
			try
			{
                HashSet<Guid> idsOfEntryUnits = autoSelectNewlyAddedUnits ? GetAllCurrentConfigurationUnitIDs() : null;

				// The flag is reset on every attempt, so a failed earlier attempt cannot leave it
				// reading true. It is only set back to true after the custom stacking points are
				// applied without a failure message.
				this._sideBySideParams.DidCustomAlignment = false;
				if (this.AddFormBusinessLogic.PerformSideBySideStackCheckCustom(this._sideBySideParams))
				{
					BeforeStackingRulesDisplayedParameters b = this._sideBySideParams.BeforeStackingRulesDisplayed;
					// The number of points required is one more than the number of windowsets
					// wide. For example, a new windowset three wide needs four stacking points:
					// one at each outer edge and one at each of the two joins between them.
					int numberExpected = Convert.ToInt32(BusinessLogicStacking.GetNewWindowsetNumberWide(b)) + 1;
                    if (count != numberExpected) //Seems superfluous - once into custom mull placemetn we should have the right number of sites.
                        return string.Format(Resources.Strings.NumberStackingPointsAreRequired, numberExpected);

					PointList points = b.LowerWindowset.StackingConnectionPoints;
					PointList pointsToSave = new PointList();
					PointMakerList workList = new PointMakerList();
					int lastIndex = count - 1;
					int totalPoints = points.Count;
					for (int i = 0; i < count; i++)
					{
						int userGivenIndex = stackingPointIndexes[i];
						// Any index outside the lower windowset's connection points rejects the
						// whole selection before any mull is created, so no partial set of point
						// makers is passed on.
						if (userGivenIndex < 0 || userGivenIndex >= totalPoints)
						    return Resources.Strings.TheSelectedStackingPointsAreNotValidTryAgain;
						Point userSuppliedCoordinate = points[userGivenIndex], cloned = userSuppliedCoordinate.CloneMe();
						pointsToSave.Add(userSuppliedCoordinate);
						PointMaker addMakerForSlot;
                        // The first and last chosen points are the outer edges of the new run, so
                        // they get a plain point maker with no mull. Every point between them gets
                        // a mull created for stacking.
                        if (i == lastIndex || i == 0)
                            addMakerForSlot = new PointMaker(cloned); //Creates a new stacking point that is not a mull or row or bay point.
						else
						{
							addMakerForSlot = new PointMaker(cloned, this.AddFormBusinessLogic.CreateMullForStacking(b.WindowGroup, b.NewWindowSet), true);
                            // When the mull is split, the point is moved left by half the mull
                            // value so the mull is centred on the chosen point. For example, a
                            // point at X = 40 with a mull value of 1.5 becomes X = 39.25.
                            if (addMakerForSlot.SplitMull)
                                addMakerForSlot.Point.X = Convert.ToSingle(addMakerForSlot.Point.X - addMakerForSlot.Mull.Value / 2f);
						}
						workList.Add(addMakerForSlot); 
					}
					string failureMessage = BusinessLogicStacking.TryMullUsingCustomStackingPoints(b.WindowGroup, b, pointsToSave, workList, this.AddFormBusinessLogic, true);

					if (string.IsNullOrEmpty(failureMessage))
						this._sideBySideParams.DidCustomAlignment = true;
					else
						return failureMessage;
				}
				else if (count > 0)
					return Resources.Strings.StackingPointsAreNotUsedForThisMullingWorkflow;
				this.AddFormBusinessLogic.PerformBeforeSideBySideStackFinish(this._sideBySideParams, true);
				this.WindowGroup.StackingInProgress = false;
				this.Modified = true;
			    if (autoSelectNewlyAddedUnits)
			       this.SelectNewUnits(idsOfEntryUnits);
				// The subconfigurator is closed before the change is recorded. A failure earlier
				// in this method either returns a message or throws, and in both cases no
				// FinishMullingSubsession entry is written for replay to repeat.
				this.OnCloseUnitConfigurator();
				//Add a recorded change only if things actually got completed correctly.
				if (this.RecordedChanges != null)
					this.RecordedChanges.Add(RecordedChange.FinishMullingSubsession(autoSelectNewlyAddedUnits, stackingPointIndexes));
				return null;
			}
			catch(Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Calls the processing methods for side by side stacking. This method should only be called or
		/// used when needed (for example, when another form has to take over to handle additional user input).
		/// </summary>
		/// <param name="mullingSites">Stores information about mulling sites in the window - this should nearly always be the
		/// sites that the user selected prior to adding the new winodwset.</param>
		/// <param name="newWindowset">The proposed windowset that will be added into the mulling site.</param>
		/// <param name="numberWide">For cases where a unit was spanned, this may drive the number of windowsets that are automatically created.</param>
		/// <param name="autoSelectNewlyAddedUnits">Specifies a value indicating whether the units that are added should be automatically selected.</param>
		/// <returns>True if the mull was performed.</returns>
		/// <exception cref="System.Exception">Thrown when there are layout questions that need to be answered.</exception>
		public bool PerformMullingWorkflowForNewWindowset(MullingSiteList mullingSites, AWindowset newWindowset, int? numberWide, bool autoSelectNewlyAddedUnits)
		{
			if (this._configInfo.UserConfigurationChanges != null)
				this._configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.PrimarySession);

            HashSet<Guid> idsOfEntryUnits = autoSelectNewlyAddedUnits ? GetAllCurrentConfigurationUnitIDs() : null;

			// Mulling cannot answer layout questions other than number wide, so visible ones stop
			// the workflow.
			if (newWindowset.ShowLayoutQuestions && newWindowset.VisibleLayoutQuestions(false) > 0)
			throw new Exception("There are layout questions other than number wide that need to be answered; however, we do not support answering these questions as part of mulling currently");
			bool Result = this.PerformSideBySideStackingLogic(newWindowset, mullingSites, numberWide);
			if (Result)
			{
				this.WindowGroup.StackingInProgress = false;
				// The context is switched to the selected-unit subconfigurator value before
				// entering DEC mode.
				this.Context = ConfigurationSessionContexts.SubconfiguratorForSelected;
                this.SetInDECMode(false, false, false, false);
                if (autoSelectNewlyAddedUnits)
                    this.SelectNewUnits(idsOfEntryUnits);
			}
			return Result;
		}

		/// <summary>
		/// Calls the processing methods for side by side stacking.
		/// </summary>
		/// <param name="newWindowset">The proposed windowset that will be added into the mulling site.</param>
		/// <param name="mullingSites">Stores information about mulling sites in the window.</param>
		/// <param name="numberWide">For cases where a unit was spanned, this may drive the number of windowsets that are automatically created.</param>
		/// <returns>True if the stacking successfully took place.</returns>
		private bool PerformSideBySideStackingLogic(AWindowset newWindowset, MullingSiteList mullingSites, int? numberWide)
		{
			// Without a site there is nothing to stack and the method returns false.
			if (mullingSites.Count == 0)
				return false;

			SideBySideStackingParams synchronization = new SideBySideStackingParams(this.WindowGroup, newWindowset, mullingSites, false);
			this.AddFormBusinessLogic.PerformSideBySideInitialLogic(synchronization);
			this.AddFormBusinessLogic.PerformBeforeSideBySideStackStart(synchronization);

			if (numberWide != null)
			{
				//Adjust to #wide so the wizards doesnt have to handle this case
				foreach (Question q in newWindowset.LayoutQuestions)
				{
					if (q.LayoutQuestionType == LayoutQuestionTypes.NumberWideSide)
					{
						foreach (Answer objAnswer in q.Answers)
						{
							// The number-wide answer must equal the requested count exactly; with
							// no match, the question keeps its answer.
							if (objAnswer.FloatValue == numberWide.Value)
							{
								this.BusinessLogicLayoutQuestions.SetAnswer(q, objAnswer.ID, newWindowset, AnsweredBy.Auto_Answer);
								break;
							}
						}
					}
				}
			}
			//Perform what would be the mulling wizard answer processing if this was a real workflow, but use standard settings since a real wizard is not displayed
			StackingTypes type = BusinessLogicStacking.DetermineSideBySideStackingType(synchronization.BeforeStackingRulesDisplayed, false);
			// The standard defaults are used, because no mulling wizard is shown.
			synchronization.BeforeStackingRulesDisplayed.NewWindowSet.CenterStacked = false;//standard mulling default
			synchronization.BeforeStackingRulesDisplayed.NewWindowSet.StackingType = type;
			if (this.AddFormBusinessLogic.PerformSideBySideStackCheckCustom(synchronization))
			{
				throw new Exception("Custom alignment is not supported - we should not have gotten here");
			}
			this.AddFormBusinessLogic.PerformBeforeSideBySideStackFinish(synchronization, true);
			return true;
		}

        private HashSet<Guid> GetAllCurrentConfigurationUnitIDs()
        {
            HashSet<Guid> ids = new HashSet<Guid>();
            foreach(var sui in BusinessLogicQandA.GetSelectableUnits(this.WindowGroup, null, false))
            {
                ids.Add(sui.ID);
            }
            return ids;
        }

	    private void SelectNewUnits(HashSet<Guid> existingUnitIDs)
		{
		    List<Guid> newUnitIDs = new List<Guid>();
			foreach (var sui in BusinessLogicQandA.GetSelectableUnits(this.WindowGroup, null, false))
            {
                Guid id = sui.ID;
                if (!existingUnitIDs.Contains(id))
                    newUnitIDs.Add(id);
            }
            // With no new units, the view falls back to common questions instead of an empty
            // selection.
            if (newUnitIDs.Count > 0)
                this.CurrentSelectedUnits = newUnitIDs;
            else
                this.SwitchToDisplayQandAForCommonOverAllUnits();
		}

		/// <summary>
		/// Cancels a special configuration session that was opened with <see cref="StartProductSelectionForMullUnit" />.
		/// (This method may be called during stacking point selection.)
		/// </summary>
		public void CancelMullingSubsession()
		{
			this.ThrowIfEnded();
			if (this.Context != ConfigurationSessionContexts.SubconfiguratorForMulledUnit)
				throw new InvalidOperationException("You must begin product selection before cancelling the new mulled unit.");
			try
			{
				if (this.RecordedChanges != null)
					this.RecordedChanges.Add(RecordedChange.CancelMullingSubsession());
				// The stack is only undone when a new windowset was set up for it.
				if (this._sideBySideParams != null && this._sideBySideParams.NewWindowset != null)
					this.AddFormBusinessLogic.PerformUserCanceledSideBySideStack(this._sideBySideParams);
				this.WindowGroup.StackingInProgress = false;
				this.OnCloseUnitConfigurator();
			}
			catch(Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Finishes the configurator session and exits - this should call back into the checkin logic to save your work.
		/// </summary>
		public string FinishLine(FinishTypes finishType)
		{
			this.ThrowIfEnded();
			this.ThrowIfSubConfigurator();
			try
			{
				switch (finishType)
				{
					case FinishTypes.FinishAndExit:
                        this.PerformUnitFinish(FinishTypes.FinishAndExit);
                        this._configInfo.ConfigurationSessionPerformanceInfo.ConfigurationFinishedTime = DateTime.Now;
                        this._configInfo.ConfigurationSessionPerformanceInfo.BrandID = WindowGroup.DataAccess.CurrentBrandID;
						this.Parameters.ReturnCode = ConfiguratorReturnCode.CompletedNormally;
						// The session is marked ended only after the unit is finished, so a failed
						// finish is handled as an exception.
						this.HasEnded = true;
						return null;
					case FinishTypes.FinishAndNew:
					case FinishTypes.FinishAndNext:
						this.DoFinishAndNewOrNext(finishType);
						return null;
					case FinishTypes.FinishAndCopy:
						return DoFinishAndCopy();
					default:
						throw new NotImplementedException();
				}
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Cancels the configuration session
		/// </summary>
		public void CancelLine()
		{
			this.ThrowIfEnded();
			this.ThrowIfSubConfigurator();
			try
			{

				//Log the user canceled a session entry on both the session information and for performance
				if (this.CanRecordPerformanceData)
				{
					DateTime dtNow = DateTime.Now;
					// No cancel timing is logged when the start time was never set.
					if (this.ConfigurationStartTime != DateTime.MinValue)
					{
						AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(this.ConfigurationStartTime, dtNow, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.ConfiguratorSessionCanceledTime, true, ConfiguratorTypes.WindowConfigurator,
							Windowset.GetIdentifierForWindowSetList(this.WindowGroup.WindowSets), this._configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, this.WindowGroup.DataAccess.CurrentBrandID);
						if (this.Context == ConfigurationSessionContexts.EditLine)
						{
							AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(this.ConfigurationStartTime, dtNow, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.EditEditLineTotalTime, true, ConfiguratorTypes.WindowConfigurator,
								Windowset.GetIdentifierForWindowSetList(this.WindowGroup.WindowSets), this._configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, this.WindowGroup.DataAccess.CurrentBrandID);
						}
					}
				}
				this.Parameters.ReturnCode = ConfiguratorReturnCode.UserCanceledSession;
				this.HasEnded = true;
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Throws if the session has ended.
		/// </summary>
		private void ThrowIfEnded()
		{
			if (this.HasEnded)
			{
				// A session that ended after an exception reports that exception as the inner
				// exception.
				if (this.Parameters.ReturnCode == ConfiguratorReturnCode.EndedAfterException)
					throw new InvalidOperationException("This configuration session has encountered an error and may no longer be used. Close it and try again.", this.Exception);
				else
					throw new InvalidOperationException("This session has ended and may no longer be used.");
			}
		}

		private void ThrowIfSubConfigurator()
		{
			if (this.InSubconfigurator)
				throw new InvalidOperationException("This operation cannot be performed while in a subconfigurator (during mulling, while editing a subset of units, etc).");
		}

		/// <summary>
		/// Handles an exception that may have left the session in an unstable state. Marks the session as having ended and puts
		/// the return code in the state where the front-end will understand why the session ended.
		/// </summary>
		/// <param name="ex">
		/// The exception that was generated.
		/// </param>
		private void HandleException(Exception ex)
		{
			// Every public operation that catches an exception calls this, so any failure ends the
			// session. Only the first exception is kept.
			this.Parameters.ReturnCode = ConfiguratorReturnCode.EndedAfterException;
			if (this.Exception == null)
				this.Exception = ex;
			this.HasEnded = true;
		}

		/// <summary>
		/// Saves the current window group in the export data set and changes things to a state that is prepared to start primary session again. 
		/// </summary>
		private void DoFinishAndNewOrNext(FinishTypes finishType)
		{
			switch (finishType)
			{
                case FinishTypes.FinishAndNew:
                case FinishTypes.FinishAndNext:
                    this.PerformUnitFinish(finishType);
                    this.ResetForNextLine(finishType);
                    // The window group is cleared before reinitialising, so the helpers build a
                    // new one.
                    _configInfo.WindowGroup = null;
                    
					if (this.RecordedChanges != null)
					{
						if (finishType == FinishTypes.FinishAndNext)
							this.RecordedChanges.Add(RecordedChange.FinishAndNext());
						else this.RecordedChanges.Add(RecordedChange.FinishAndNew());
					}
                    // Recording happens after the reset, so the FinishAndNew or FinishAndNext
                    // entry starts the new recorded list.
                    this.InitializeConfiguration();
                    break;

                default:
                    throw new ArgumentException("finishType");
			}
		}

		private string DoFinishAndCopy()
		{
			this.PerformUnitFinish(FinishTypes.FinishAndCopy);
            // The line just finished is the last output LIM, because PerformUnitFinish appends it.
            clsLineItemMaster oCompletedLIM = _configInfo.OutputLineItemMasters[_configInfo.OutputLineItemMasters.Count - 1];
            return DoFinishAndCopy(oCompletedLIM);
		}

        /// <summary>
        /// Does the finish and copy.
        /// </summary>
        /// <param name="completedLIM">The completed lim.</param>
        /// <returns></returns>
        private string DoFinishAndCopy( clsLineItemMaster completedLIM)
		{
			this.ResetForNextLine(FinishTypes.FinishAndCopy);

			// The clone takes the next base number and loses overridden dealer and customer
			// pricing.
			clsLineItemMaster oClonedLIM = completedLIM.SmartClone(ConfigurationSessionHelper.GetBaseNumberForNewLine(_configInfo));
			oClonedLIM.ResetFieldsForCopy(true, false, false, true, true);
			oClonedLIM.RemoveOverriddenDealerPricing();
            oClonedLIM.RemoveOverriddenCustomerPricing();

            string sWarning = null;// Error messages such as frame renumbering.
            if (this.RecordedChanges != null)
                this.RecordedChanges.Add(RecordedChange.FinishAndCopy(completedLIM.LineItemMasterID));
            AWindowGroup wgClone = ConfigurationSessionHelper.ConvertExistingLIMToWG(_configInfo, oClonedLIM, true, out sWarning);
			bool wasBooked;
			SpecialOrderStatus status;
			string topInfo = ConfigurationSessionHelper.SetNextLIM(oClonedLIM, true, out wasBooked, out status, this.SubconfiguratorContextInformation != null, this.m_strTopInfo);
			if (!string.IsNullOrWhiteSpace(topInfo))
				this.TopInfo = topInfo;
			this.WasBooked = wasBooked;
			this.SpecialOrderStatus = status;
			this.NextLIM = oClonedLIM;
			this.SetWindowGroup(wgClone, false);
			this.SetInDECMode(false, true, true, false);
			return sWarning;
		}

		/// <summary>
		/// Indicates that a NewLine/NextLine action has completed and the next line is being setup.
		/// </summary>
		/// <param name="finishType">The FinishType that indicates which FinishLine method is being
		/// performed - it determines which state properties are reset.</param>
		private void ResetForNextLine(FinishTypes finishType)
		{
            // Finish-and-copy keeps the product list, full tree and initial method, so the copy is
            // configured the same way.
            if (finishType != FinishTypes.FinishAndCopy)
            {
                this._configInfo.InitialProductListSelections = null;
                this.FullProductTree = null;
                this.CompletedInitialConfigurationMethod = InitialConfigurationMethods.Unspecified;
            }
            this.IsAcceptAndCopyLine = finishType == FinishTypes.FinishAndCopy;
			this._productSelectionIsForChangeWorkflow = false;
			this.ChangeWorkflowProductTree = null;
			this._assessmentWindowGroup = null;
			this._questionBeingAnswered = null;
			this._questionThatTriggeredConflictNotifications = null;
			this.QuestionLimitationList.Clear();
			this.ConflictNotificationMessages.Clear();
			this.LimitationMessages.Clear();
			this.AllMessages.Clear();
			this.CustomerPrice = null;
			this._mullVisualIndicators = null;
			this._windowVisualIndicators = null;
			this._windowsetVisualIndicators = null;
			this.SelectableUnits = new List<SelectableUnitInformation>();
            this.ConfigurationFavoriteID = null;
			// Finish-and-next keeps the current context; every other finish type goes back to a
			// new line.
			if (finishType != FinishTypes.FinishAndNext)
				this.Context = ConfigurationSessionContexts.NewLine;
			this.IsUnitComplete = false;
			this._configInfo.EditedLIM = null;			
			// Each new line starts its own recorded change list.
			this.RecordedChanges = new RecordedChanges();
			this.Modified = false;
		}

		/// <summary>
		/// Does processing for either type of unit finish - save a completed new unit, or save changes to an edited unit.
		/// </summary>
		/// <param name="finishType"></param>
		private void PerformUnitFinish(FinishTypes finishType)		
		{
            this._originalEditWindowGroup = null;
            if (this._configInfo.UserConfigurationChanges != null)
            {
                // Exit finishes all tracking. The other finish types cancel primary tracking, then
                // finish and restart secondary tracking for the next line.
                if (finishType == FinishTypes.FinishAndExit)
                    this._configInfo.UserConfigurationChanges.FinishAndProcessTracking();
                else
                {
                    this._configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.PrimarySession);
                    this._configInfo.UserConfigurationChanges.FinishAndProcessTracking(UserConfigurationChangeWorkflows.SecondarySession);
                    this._configInfo.UserConfigurationChanges.StartTracking(UserConfigurationChangeWorkflows.SecondarySession);
                }
            }
		    if (this.CurrentConfiguratorState == CurrentConfiguratorState.SelectPart) throw new NotImplementedException();
			if (this._configInfo.MainDataAccess.InSunRoomConfigurator)
			{
				if (finishType != FinishTypes.FinishAndExit)
					throw new NotImplementedException("Attempting to finish a sunroom configuration with action " + finishType.ToString() + ".");
				this.PerformUnitFinishMetrics(finishType);
				return;
			}


			BusinessLogicDEC.ClearSoftStops(this.WindowGroup);
			clsLineItemMaster InputLIM;
			if (this.Context == ConfigurationSessionContexts.NewLine)
			{
				Convertor Converter = this.GetConvertor();
				InputLIM = Converter.ConvertWGToLIMForNewLine(this.NextLIM, this.WindowGroup, ConfigurationStatus.CompletedNormally,
				this._configInfo.CenterpointAppConfig, this._configInfo.IsDealerQuoteLine, this._configInfo.KeepOverrideDealerPricing, this._configInfo.KeepOverrideCustomerPricing,
				this._configInfo.VersionInfo, this._configInfo.ShowSpecialOrderForm,
				Resources.Strings.SpecialDescription, this._configInfo.NextMinorLineNumber, this.CompletedInitialConfigurationMethod, true);
				InputLIM.LineItemMasterID = this.NextLIM.LineItemMasterID;
				Converter.SaveAssessmentToConfiguredLine(InputLIM, this._assessmentWindowGroup, this._configInfo.VersionInfo, this.WindowGroup, this._configInfo.UpdateAssessmentBasedOnConfiguration);
				Converter.SaveTouchQuoteGridToConfiguredLine(InputLIM, this.WindowGroup, NumericDisplayParameters);
				InputLIM.GrillePrefsUsed = this._grillePreferencesUsed;
				InputLIM.WindowPrefsUsed = this._windowPreferencesUsed;
			}
			else if (this.Context == ConfigurationSessionContexts.EditLine || this.Context == ConfigurationSessionContexts.ChangeToSimilarProduct || this.Context == ConfigurationSessionContexts.BuildFromAssessment)
			{
				Convertor Converter = this.GetConvertor();
				InputLIM = Converter.ConvertWGToLIMForEditLine(this.NextLIM, this.WindowGroup, ConfigurationStatus.CompletedNormally,
					this._configInfo.CenterpointAppConfig, this._configInfo.KeepOverrideDealerPricing, this._configInfo.KeepOverrideCustomerPricing, this._configInfo.VersionInfo,
					this._configInfo.ShowSpecialOrderForm,
					Resources.Strings.SpecialDescription, this._configInfo.NextMinorLineNumber, this.CompletedInitialConfigurationMethod, this._configInfo.DisplayWarrantyInfo);
				Converter.SaveAssessmentToConfiguredLine(InputLIM, this._assessmentWindowGroup, this._configInfo.VersionInfo, this.WindowGroup, this._configInfo.UpdateAssessmentBasedOnConfiguration);
				Converter.SaveTouchQuoteGridToConfiguredLine(InputLIM, this.WindowGroup, NumericDisplayParameters);
				this._configInfo.ForceQuoteSpecialOrderApproval = this.WindowGroup.ForceQuoteSpecialOrderApproval;
			}
			else throw new NotImplementedException("Attempting to finish a configuration under context " + this.Context.ToString() + ".");

			// The preference use counters are reset after they are saved to a new line, so the
			// next line starts at zero.
			this._grillePreferencesUsed = 0;
			this._windowPreferencesUsed = 0;
            // Lines from accept and copy get a reset PO ID.
            if (this.IsAcceptAndCopyLine)
                InputLIM.ResetPOID();
			ConfigurationSessionHelper.UpdateNextMinorLineNumber(_configInfo, InputLIM);

			this._configInfo.OutputLineItemMasters.Add(InputLIM);
			this.PerformUnitFinishFilteringUpdates(InputLIM);
			this.PerformUnitFinishPreferenceUpdates(finishType);
			this.PerformUnitFinishMetrics(finishType);
		}

		/// <summary>
		/// Collects metrics as part of <see cref="PerformUnitFinish"/>.
		/// </summary>
		private void PerformUnitFinishMetrics(FinishTypes finishType)
		{
			if (!this.CanRecordPerformanceData)
				return;
			bool bCustomMullScrapAdded = false, bEmptyUnitAdded = false, bCustomMullAdded = false;
            ConfigurationSessionHelper.PerformUnitFinishMetrics(
                finishType, 
                this.WindowGroup, 
                this.ConfigurationStartTime, 
                this.Context, 
                this._configInfo,
                this.NumAnswerClicks, this.NumNavClicks, this.NumAnswerKeyStrokes, this.NumNavKeyStrokes, this.CompletedInitialConfigurationMethod,
                ref this._useMyFavoriteToConfigureLine, ref bCustomMullScrapAdded, ref bEmptyUnitAdded, ref bCustomMullAdded);

			if (finishType != FinishTypes.FinishAndExit)
			{
				// Any finish other than exit starts a new performance session ID and start time
				// for the next line.
				this._configInfo.ConfiguratorAppObject.ConfiguratorSessionID = this._configInfo.ConfigurationSessionPerformanceInfo.ConfigurationSessionID= Guid.NewGuid();
				this.ConfigurationStartTime = DateTime.Now;
			}
		}

		/// <summary>
		/// Copies all the preferences (web and quote) to the clipboard and flushes them
		/// to the backend if needed (after copying they are only kept in the clipboard).
		/// </summary>
		private void PerformUnitFinishPreferenceUpdates(FinishTypes finishType)
		{
			if (finishType != FinishTypes.FinishAndExit && this.Context == ConfigurationSessionContexts.EditLine)
			{
				//When browsing a quote, provide quote the preferences of quote from backend.
				MakeQuotePreferencesAvailable();
			}
			// Always false here, so the update flag and the save below are never triggered from
			// this method.
			bool bIsThereNewWindowPreferences = false;
			this._configInfo.ConfiguratorAppObject.UpdateConfigurationPreferences |= bIsThereNewWindowPreferences;
			if (bIsThereNewWindowPreferences)
			{
				BusinessLogicQandA.SavePreferenceChanges(this.WindowGroup, _configInfo.ConfiguratorAppObject, _configInfo.PreferenceGroupsConfiguration, _configInfo.PreferenceGroupsConfigurationXML);
				ComputePreferenceLookupDictionaries();
			}
		}

		/// <summary>
		/// Makes the preferences available in the quote data access object.
		/// </summary>
		private void MakeQuotePreferencesAvailable()
		{
			// Quote preferences are loaded into data access at most once per session.
			if (!this.m_bDataAccessHasPreferences)
			{
				m_bDataAccessHasPreferences = true;
				ConfigurationSessionHelper.MakeQuotePreferencesAvailable(this._configInfo);
			}
		}

		/// <summary>
		/// Deals with issues related to tracking intial filtering and window session configurals.
		/// </summary>
		/// <param name="completedLIM"></param>
		private void PerformUnitFinishFilteringUpdates(clsLineItemMaster completedLIM)
		{
			bool UpdateTreePointer = false;
			ConfigurationSessionHelper.PerformUnitFinishFilteringUpdates(this._configInfo, completedLIM, out UpdateTreePointer);
			if (UpdateTreePointer)
				this.FullProductTree = null;
		}

        /// <summary>
        /// Returns the appropriate convertor instance.
        /// </summary>
        /// <returns></returns>
		private Convertor GetConvertor()
		{
			return new Convertor(this._configInfo.NoClientStockUnits, this._configInfo.ConfiguratorAppObject, true);
		}
        /// <summary>
        /// Checks for the messages before finishing the line(length validation)
        /// </summary>
        /// <param name="finishType"></param>
        /// <returns></returns>
		public string PassesFinishValidationChecks(FinishTypes finishType)
		{
			this.ThrowIfEnded();
			this.ThrowIfSubConfigurator();
			try
			{
				if (this.Parameters.ReadOnly)
					return Resources.Strings.ViewOnlyLineMessage;
				if (this.CurrentConfiguratorState != CurrentConfiguratorState.DEC)
					return Resources.Strings.ProductSelectionIncompleteMessage;
				if (this.DisplayingQandAForSelectedUnits())
					return Resources.Strings.CannotFinishWhileUnitsAreSelected;
				if (!BusinessLogicDEC.CanCreateCustomMulledUnit(this._configInfo.MainDataAccess, this._configInfo.MainDataAccess.UserObject, this._configInfo.MainDataAccess.DebugMode))
				{
					if (!this._configInfo.MainDataAccess.DebugMode)
					{
						if (this.WindowGroup.HasCustomMullUnits())
							return Resources.Strings.ConfigurationHasCustomMulledUnitsMessage;
					}
				}
				if (this._configInfo.AddingWindowSetStandard)
				{
					// The only check is that every window in the first windowset is not custom.
					foreach (AWindow window in this.WindowGroup.WindowSets[0].Windows)
						if (window.WhatIsTheStandardStatus() == "Custom") return Resources.Strings.AllUnitsInAWindowsetStandardMustBeWindowStandards;
					if (!this.BusinessLogicDEC.AllStandardsHaveSameWrapping(this._configInfo.MainDataAccess, this.WindowGroup)) return Resources.Strings.AllWindowStandardsInAWindowsetStandardMustHaveTheSameWrappingQuestionsDefined;
				}
				bool onlyUnitLevelLimitations = true;
				bool haveCustomLine = this.BusinessLogicDEC.HaveCustomLine(this.WindowGroup);
				bool hardStopDetail;
				if (BusinessLogicQandA.ContextShowsSpecialOrderNotesQuestion(this.WindowGroup.WebContext))
				{
					QuestionInformation notesQuestion = BusinessLogicQandA.CheckForQuestion(this.QuestionSections, QuestionClass.IsSpecialOrderNotes);
					if (notesQuestion != null && notesQuestion.StopType == StopTypeEnum.HardStop)
						return Resources.Strings.SpecialOrderNotesAreRequired;
				}
				if (this.LimitationMessages.Count > 0)
				{
					QuestionInformation soQuestion = BusinessLogicQandA.CheckForSpecialOrderQuestion(this.QuestionSections);
					bool specialOrder;
					// Without a special order question, the first mull group's custom process flag
					// decides whether the line is a special order. Both checks below use it.
					if (soQuestion == null)
						specialOrder = this.WindowGroup.mullWindowGroups[0].CommonDLL.CustomProcess;
					else
						specialOrder = soQuestion.IsSpecialOrder.Value;
					foreach (Limitations limitation in this.LimitationMessages)
					{
						if (limitation.LimitationLevel != LimitationLevels.Unit)
							onlyUnitLevelLimitations = false;
					}
					// Users without hard limitation rights cannot finish with limitations above
					// unit level unless the line is custom.
					if (this._configInfo.MainDataAccess.UserObject == null || !UserSecurityParser.ValidateSecurity(this._configInfo.MainDataAccess.UserObject.SecurityXML, "AllowHardLimitations"))
					{
						if (!onlyUnitLevelLimitations && !haveCustomLine)
						{
							if (soQuestion == null)
								return Resources.Strings.MustResolveHardLimitationsMessage;
							else
								return Resources.Strings.MustResolveHardLimitationsOrSpecialOrderMessage;
						}
					}
				}
				if (this._configInfo.MainDataAccess.UserObject == null || !this._configInfo.MainDataAccess.UserObject.ValidateSecurity("AllowHardLimitations"))
				{
					if (!haveCustomLine && BusinessLogicDEC.CheckForHardStop(this.WindowGroup, false, out hardStopDetail))
						return Resources.Strings.HardStopNonSunroomConfigurator;
				}
				return null;
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Given a tbl_assembly row identifier and a brand identifier, initiates the configurator session.
		/// </summary>
		/// <param name="windowSetId">The tbl_assembly identifier, which is referenced as the WSID in the API.</param>
		/// <param name="brandId">The brand for which the session should proceed, which most generally is also the brand that owns the tbl_assembly entry.</param>
		/// <param name="whenToEnterConfigurationMode">A value that indicates when the configurator should skip answering the layout questions.</param>
		/// <param name="autoDefaultLayoutQuestions">A value that indicates if unanswered layout questions should be automatically answered.</param>
		/// <param name="numberWide">If not null, indicates an exact number wide to try to answer.</param>
		/// <returns>The result of the attempt.</returns>
		public InitiateSessionFromWindowSetIDResult TryInitiateSessionFromWindowSetID(int windowSetId, int brandId, InitiateSessionFromWindowSetWhenToEnterConfigurationMode whenToEnterConfigurationMode, bool autoDefaultLayoutQuestions, int? numberWide)
		{			
			this.ThrowIfEnded();
			try
			{
				if (this.CurrentConfiguratorState != CurrentConfiguratorState.ProductSelectionForNewLine)
					throw new InvalidOperationException();
				if (_configInfo.AllDataAccess.ProductSelectionBrands.FirstOrDefault(x => x.CurrentBrandID == brandId) == null) 
					return InitiateSessionFromWindowSetIDResult.InvalidBrand;				
				AWindowset oWS = this.AddFormBusinessLogic.RetrieveChosenWindowsetObject(windowSetId, brandId, this.WindowGroup, false, false);
				if (oWS == null)
					return InitiateSessionFromWindowSetIDResult.InvalidWindowSet;
				if (oWS.ObjectType != WindowObjectTypes.Normal)
					return InitiateSessionFromWindowSetIDResult.InvalidWindowSet;
				if (!WindowsetIsAccessibleInTree(oWS))
					return InitiateSessionFromWindowSetIDResult.WindowSetNotPresentInProductTree;
				bool setNumberWide = numberWide.HasValue;
				int number = numberWide ?? int.MinValue;
				if (setNumberWide || autoDefaultLayoutQuestions)
				{
					// At most 10 answering rounds run, because each answer can change which
					// answers are available.
					int cycleCount = 0;
					do
					{
						//Find a question that we can answer.
						Answer answerToUse = null;
						Question questionWithSameAnswer = null;
						foreach (Question targetQuestion in oWS.LayoutQuestions)
						{
							QuestionTypes qType = targetQuestion.QuestionType;
							if (targetQuestion.Visible && !targetQuestion.Locked && (qType == QuestionTypes.SelectOne || qType == QuestionTypes.SelectOneOrNone))
							{
								bool targetNumberWideQuestion = setNumberWide && targetQuestion.LayoutQuestionType == LayoutQuestionTypes.NumberWideSide;
								// A number-wide question that already has the requested value is
								// skipped.
								if ((!targetNumberWideQuestion) || targetQuestion.CurrentAnswer == null || targetQuestion.CurrentAnswer.FloatValue != number)
								{
									if (targetNumberWideQuestion || (autoDefaultLayoutQuestions && targetQuestion.IsNotAnswered()))
									{
										bool found = false;
										foreach (Answer ans in targetQuestion.Answers)
										{
											if (ans.Visible)
											{
												bool usedAnswer = false;
												if (targetNumberWideQuestion)
												{
													if (ans.FloatValue == number)
														usedAnswer = found = true;
												}
												else if (ans.IsDefaultAnswer(targetQuestion.DefaultAnswer, qType))
												{
													usedAnswer = found = true;
												}
												else if (answerToUse == null)
													usedAnswer = !ans.IsBlankAnswer();
												if (usedAnswer)
													answerToUse = ans;
												if (found) break;
											}
										}
									}
									if (answerToUse != null)
									{
										questionWithSameAnswer = targetQuestion;
										break;
									}
								}
							}
						}
						if (answerToUse == null)
							break;//We're done
						//Set the answer and repeat - the set of valid answers should change this time.
						this.BusinessLogicLayoutQuestions.SetAnswer(questionWithSameAnswer, answerToUse.ID, oWS, AnsweredBy.Auto_Answer);
						cycleCount++;
					} while (cycleCount < 10);
				}

				bool numberWideFound = false;
                bool needProductSelection = false;
				foreach (Question q in oWS.LayoutQuestions)
				{
					if (q.Visible)
					{
						QuestionTypes questionType = q.QuestionType;
						bool validQuestionType = questionType == QuestionTypes.SelectOne || questionType == QuestionTypes.SelectOneOrNone;
						if (validQuestionType && setNumberWide && q.LayoutQuestionType == LayoutQuestionTypes.NumberWideSide)
						{
							numberWideFound = (q.CurrentAnswer != null && q.CurrentAnswer.FloatValue == number);
						}
						if (!q.Locked)
						{
							bool isNotAnswered = q.IsNotAnswered();
							// Auto-default mode fails if any visible, unlocked single-choice
							// question is still unanswered.
							if (autoDefaultLayoutQuestions && validQuestionType && isNotAnswered)
							{
								return InitiateSessionFromWindowSetIDResult.CouldNotAnswerAllLayoutQuestions;
							}
							else if (whenToEnterConfigurationMode == InitiateSessionFromWindowSetWhenToEnterConfigurationMode.NoUnansweredLayoutQuestions)
							{
								if (isNotAnswered)
									needProductSelection = true;
							}
							else if (whenToEnterConfigurationMode == InitiateSessionFromWindowSetWhenToEnterConfigurationMode.NoUserChoicesForLayoutQuestions)
							{
								if (validQuestionType)
									needProductSelection |= ((q.VisibleAnswerCount() > 1) | isNotAnswered);
								else
									needProductSelection = true;
							}
						}
					}
				}
				//Note case where someone passes in a wider unit than we can supply, then also asks to default layout questions and check number wide: NumberWideFound=false because we
				//couldn't answer it exactly so we report that to the calling code.
				if (setNumberWide && !numberWideFound)
				{
					return InitiateSessionFromWindowSetIDResult.CouldNotSetSpecifiedNumberWide;
				}
				this.ProductSelectionWindowset = oWS;
                if (needProductSelection)
				{
					this._productSelectionSection = WeltaRia.BusinessLogic.ItemBusinessLogic.ConstructProductSelectionSectionForWindowSet(this.CurrentProductTree, this.ProductSelectionWindowset, this.WindowGroup, this._configInfo.AllDataAccess, this.AddFormBusinessLogic, this.CurrentConfiguratorState, this.BusinessLogicLayoutQuestions, this.NumericDisplayParameters);
					this.RefreshQuestionsDuringProductSelection();
				}
				else this.FinishNewProductSelection(null);
				//Record the change
				if (this.RecordedChanges != null)
					this.RecordedChanges.Add(RecordedChange.TryInitiateSessionFromWindowSetID(brandId, windowSetId, whenToEnterConfigurationMode, autoDefaultLayoutQuestions, numberWide));
                this._configInfo.SkipTryAnswerProductSelectionWhenNoChoice = false;
				return InitiateSessionFromWindowSetIDResult.Success;
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Retrieves the windowset object for the given windowset id and brand.
		/// </summary>
		/// <returns>The windowset.</returns>
		public AWindowset RetrieveChosenWindowsetObject(int WSID, int BrandID, AWindowGroup windowGroup, bool GatherWSIDOnly, bool AddingStackable)
		{
			return this.AddFormBusinessLogic.RetrieveChosenWindowsetObject(WSID, BrandID, windowGroup, GatherWSIDOnly, AddingStackable);
		}

		
		/// <summary>
		/// Checks if window set is accessable in current product tree
		/// </summary>
		/// <param name="oWS"></param>
		/// <returns></returns>
		internal bool WindowsetIsAccessibleInTree(AWindowset oWS)
		{
			// The data access is cast to the app interface; a null windowset or data access
			// returns false.
			IAppDataAccess oDA = (IAppDataAccess)oWS?.DataAccess;
			if (oWS == null || oDA == null)
				return false;
			else if (oWS.TreeParentIDs == null || oWS.TreeParentIDs.Length == 0)
				return false;
			//We need to get the complete tree, and the windowsets because these give us the line item masters that will be returned in the tree.
			bool restrictions = false;
            var itemLogic = new ItemBusinessLogic(new MultiBrandDataAccess(oDA), oDA.ParadigmPlusAppConfig, null);
            TreeNodeList completeProductTree = itemLogic.GetProductTree(this._configInfo.Token, false, false, false, this.CurrentProductTree.RestrictToWindowsets, false, restrictions, 0);
			ArrayList currentChildren = new ArrayList(completeProductTree);
            // Tree parent IDs go from the leaf up, so they are walked from the root (the last
            // entry) down to the leaf.
            for (int i = oWS.TreeParentIDs.Length - 1; i >= 0; i--)
			{
				if (currentChildren == null)
					return false;
				NormalTreeNode found = null;
				foreach (TreeNode n in currentChildren)
				{
					if (n.ID == oWS.TreeParentIDs[i] && n.NodeType == TreeNodeType.Normal)
					{
						found = (NormalTreeNode) n;
						break;
					}
				}
				if (found == null)
					return false;
				currentChildren = found.Children;
			}
			//Check for the correct windowset
			TreeNodeData ws = new TreeNodeData();
			ws.BrandID = oDA.CurrentBrandID;
			// The leaf node, the first entry, must list the windowset by its WSID.
			ws.ID = oWS.TreeParentIDs[0];
			ProductTreeInfo treeInfo = ProductTreeInfo.CreateForMainConfiguratorDecMode(completeProductTree, this.CurrentProductTree.RestrictToWindowsets);
            List<QuickCode> quickCodes = new List<QuickCode>();
			bool foundWS = false;
			foreach (IProductTreeImage image in this.AddFormBusinessLogic.GetProductTreeImagesForTreeNode(ws, treeInfo, quickCodes))
			{
				if (image.Type == ProductTreeImageType.WindowSet && ((WindowSetImages) image).WindowSetID == oWS.WSID)
				{
					foundWS = true;
					break;
				}
			}
			return foundWS;
		}

		/// <summary>
		/// Gets the answer tags for a question. (Does NOT apply any restrictions imposed by <see cref="DisplayingQandAForSelectedUnits"/>)
		/// </summary>
		/// <param name="questionInfo">
		/// The question for which to get the answer tags.
		/// </param>
		/// <param name="displayUnansweredAnswer">
		/// A value indicating whether the 'unanswered' answer (representing unset state) should be shown. If hidden-dependencies are computed, this value will be considered
		/// as if it were true.
		/// </param>
		/// <param name="includeInvisibleAnswers">
		/// If false, answers which are marked as hidden in the database will be ignored. If true, they will show as options the user can select.
		/// </param>
		/// <param name="selectedAnswer"></param>
		/// <returns></returns>
		public IEnumerable<AnswerTag> GetAnswerTagsForQuestion(QuestionInformation questionInfo, bool displayUnansweredAnswer, bool includeInvisibleAnswers, out AnswerTag selectedAnswer)
		{
			this.ThrowIfEnded();
			try
			{
                List<QuickCode> quickCodes = new List<QuickCode>();
                return ConfigurationSessionHelper.GetAnswerTagsForQuestion(
                    questionInfo,
                    displayUnansweredAnswer,
                    includeInvisibleAnswers,
                    out selectedAnswer, 
                    this._configInfo, 
                    this.Context, 
                    this._productSelectionIsForChangeWorkflow, 
                    this._productSelectionSection, 
                    NumericDisplayParameters, 
                    this.CurrentProductTree, 
                    quickCodes);

			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		#endregion

		#region Individual and Group Operations (at various contextual levels)

		/// <summary>
		/// Sets a new quantity for the window.
		/// </summary>
		/// <param name="quantity">The new quantity to use.</param>
		/// <param name="EnforceHardcodedMaxQuantity"></param>
		/// <param name="errorMessage"></param>
		/// <param name="alwaysAllowQuantity"></param>
		/// <returns>False and error set if there is a failure or an operation shouldn't have been accepted (such as an invalid amount).</returns>
		public bool TrySetQuantity(float quantity, bool EnforceHardcodedMaxQuantity, out string errorMessage, bool alwaysAllowQuantity)
		{
			this.ThrowIfEnded();
			try
			{
				//Requirement: There are configuration settings which can be created which will hide the quantity selection in the UI. If you tracked to that state, it would accept a lookup when you
				//tried to edit quantity. Better to simply not accept this operation. Behavior of other cases would just result in no visible changes.
				if (!alwaysAllowQuantity && this.HideQuantity())
				{
					errorMessage = Resources.Strings.QuantityShouldHaveBeenHidden;
					return false;
				}
				else if (quantity < 0)
				{
					errorMessage = Resources.Strings.QuantityMustBePositive;
					return false;
				}
				else if (float.IsNaN(quantity) || float.IsInfinity(quantity))
				{
					errorMessage = Resources.Strings.QuantityMustBeANumber;
					return false;
				}
				else if (EnforceHardcodedMaxQuantity && quantity > 999999)
				{
					errorMessage = Resources.Strings.QuantityMustBeLess;
					return false;
				}
				else if (quantity % 1 != 0)
				{
					errorMessage = Resources.Strings.QuantityMustBeAWholeNumber;
					return false;
				}
				else if (quantity == 0)
				{
					errorMessage = Resources.Strings.QuantityCannotBeZero;
					return false;
				}
				if (this.RecordedChanges != null)
					this.RecordedChanges.Add(RecordedChange.TrySetQuantity(quantity));
				this.WindowGroup.Quantity = quantity;
				if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC)
				{
					//Recompute pricing for the quantity change
					this.UpdateTheWorld(false, false, false, true, null, null, null);
				}
				errorMessage = null;
				this.Modified = true;
				return true;
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Determines if the quantity in the current spot should be hidden.
		/// </summary>
		/// <returns>True if the quantity should be hidden.</returns>
		public bool HideQuantity()
		{ 
			return !ConfigurationSessionHelper.IsQuantityVisible(this.WindowGroup.ParadigmPlusAppConfig, this.Parameters.Quote, this.Parameters.ConfiguratorAppObject);
		}

		/// <summary>
		/// Determines whether the mull unit field and drop down window should be hidden.
		/// </summary>
		/// <returns></returns>
		public bool HideMullUnit()
		{ 
			return this.WindowGroup.ParadigmPlusAppConfig.HideMullUnit || this.CurrentConfiguratorState != CurrentConfiguratorState.DEC;
		}

		/// <summary>
		/// Determines the product photos for the line desribed by the current session state.
		/// </summary>
		/// <param name="ProductPhotos"></param>
		/// <param name="Disclaimer"></param>
		public void GetProductPhotos(out DrawingSectionList ProductPhotos, out string Disclaimer)
		{
			ProductPhotos = null;
			Disclaimer = null;
			this.ThrowIfEnded();
			try
			{
				if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC)
				{
					ProductPhotos = BusinessLogicDEC.GetProductPhotos(this.WindowGroup);
					if (ProductPhotos != null && ProductPhotos.Count > 0)
						Disclaimer = this.WindowGroup.ParadigmPlusAppConfig.VisualizationText;
				}
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// If in DEC mode, gets the available drawings for the current line.
		/// </summary>
		/// <returns>The available drawings, or an empty list if not applicable.</returns>
		public DrawingSectionList GetAvailableDrawingsForDEC()
		{
			this.ThrowIfEnded();
            try
            {
                if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC)
                {
                    // The drawings are cached until UpdateTheWorld clears them.
                    if (this._availableDrawings==null)
                        this._availableDrawings = BusinessLogicDEC.GetAvailableDrawingsForDEC(this.WindowGroup, null, true);
                    return this._availableDrawings;
                }
            }
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
			return new DrawingSectionList();
        }

        /// <summary>
        /// This API is used to provide data for create steps to configure 'Available Steps', used in the UI to show next step to the customer
        /// </summary>
        /// <param name="CurrentSteps"></param>
        /// <returns></returns>
        public AvailableStepSetInformation GetStepsForConfiguration(AvailableStepSetInformation CurrentSteps)
        {
            this.ThrowIfEnded();
            try
            {
                return BusinessLogicDEC.GetStepsForConfiguration(this.WindowGroup, CurrentSteps);
            }
            catch (Exception ex)
            {
                this.HandleException(ex);
                throw;
            }
        }

		/// <summary>
		/// If in DEC mode, computes the pricing the line (includes keep dealer and keep customer pricing).
		/// </summary>
		/// <param name="displayFunction">
		/// Callback logic from back end code.
		/// </param>
		/// <param name="state">
		/// State object from back end code.
		/// </param>
		public void ComputePricingForDisplayLogic(BusinessLogicDEC.ComputePricingForDisplayDisplayLogic displayFunction, object state)
		{
            if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC)
                BusinessLogicDEC.ComputePricingForDisplayLogic(this.WindowGroup, this.WindowGroup.ParadigmPlusAppConfig, _configInfo.ConfiguratorAppObject, true, displayFunction, state);
		}

		/// <summary>
		/// Returns the identifiers of the selectee unit that the given question applies to.
		/// </summary>
		/// <param name="question">
		/// The question on for which to make the determination.
		/// </param>
		/// <returns>
		/// A list of selected unit identifiers.
		/// </returns>
		public List<Guid> GetSelectedUnitIdsForQuestion(QuestionInformation question)
		{
			int numSelected = 0;
			// With no selected windows, zero is passed.
			if (this.SelectedWindowIDs != null && this.SelectedWindowIDs.Count>0)
				numSelected = this.SelectedWindowIDs.Count;
			return BusinessLogicQandA.GetUnitIDsForQuestionInformation(question, this.WindowGroup, 
				this.SelectedHorizontalMullIDs, this.SelectedVerticalMullIDs, numSelected);
		}

		#endregion

		#region Predictive/Customer Pricing Support

		/// <summary>
		/// Gets the <see cref="BuildMoreParameters"/> for the current line.
		/// </summary>
		/// <returns></returns>
		public BuildMoreParameters GetBuildMoreInfo()
		{
			BuildMoreParameters resultInfo = new BuildMoreParameters(this.WindowGroup);
			this.WindowGroup.LibraryObject.GetBuildMoreInfo(resultInfo);
			return resultInfo;
		}

		/// <summary>
		/// Applies the answers in the supplied list to the given question sections.
		/// </summary>
		/// <param name="questionAnswerList">A list of answers, with synchronized items for questions and answers.</param>
		/// <returns>An error message if an error occurred, else null.</returns>
		private string ApplyBuildMoreAnswersToQuestionSections(List<Tuple <BuildMoreQuestion, BuildMoreAnswer>> questionAnswerList)
		{
			string errorMessage = null;
			//Apply the layout questions to the window set.
			foreach (var entry in questionAnswerList)
			{
				bool error = false;
				QuestionInformation qInfo = null;
				foreach (var qs in this.QuestionSections)
				{
					foreach (QuestionInformation q in qs.EnumerateQuestions())
					{
						//Find the matching question by name.
						if ((q.QuestionClass == QuestionClass.CommonQuestion
							|| q.QuestionClass == QuestionClass.WindowQuestion
							|| q.QuestionClass == QuestionClass.WindowCommonQuestion
							|| q.QuestionClass== QuestionClass.CommonDimension 
							|| q.QuestionClass == QuestionClass.WindowDimension
							|| q.QuestionClass == QuestionClass.WindowCommonDimension))
						{
							if ((q.Question != null && q.Question.CommonDescriptor == entry.Item1.CommonDescriptor) || (q.Dimension != null && q.Dimension.CommonDescriptor==entry.Item1.CommonDescriptor))
							{
								qInfo = q;
								break;
							}
						}
					}
				}
				//Get the answer
				if (qInfo == null)
				{
					errorMessage = string.Format(Resources.Strings.BuildMoreFailedToFindQuestion, entry.Item1.DisplayName);
					error = true;
				}
				else if (qInfo.QuestionType == QuestionTypes.OpenText)
				{
					//Just grab the question and apply as needed.
					if (qInfo.Question!=null && qInfo.Question.CurrentStringValue!=entry.Item2.BackendName)
					{
						if (qInfo.IsLocked)
						{
							errorMessage = string.Format(Resources.Strings.BuildMoreFailedToAnswerLockedQuestion, entry.Item1.DisplayName);
							error = true;
						}
						else
						{
							error = !this.ApplyTextAnswer(qInfo, entry.Item2.DisplayName);
							if (error)
								errorMessage=string.Format(Resources.Strings.BuildMoreFailedToApplyAnswer, entry.Item1.DisplayName, entry.Item2.DisplayName);
						}
					}
				}
				else if (qInfo.QuestionType == QuestionTypes.FreeEntryNumeric)
				{
					//Just grab the value and convert to a float.
					float num = 0;
					if (!float.TryParse(entry.Item2.BackendName, out num))
					{
						errorMessage = string.Format(Resources.Strings.BuildMoreFailedToAnswerLockedQuestion, entry.Item1.DisplayName);
						error = true;
					}
					else if ((qInfo.Question!=null && qInfo.Question.CurrentFloatValue!=num) || (qInfo.Dimension!=null && qInfo.Dimension.Value!=num))
					{
						if (qInfo.IsLocked)
						{
							errorMessage = string.Format(Resources.Strings.BuildMoreFailedToAnswerLockedQuestion, entry.Item1.DisplayName);
							error = true;
						}
						else
						{
							error = !this.ApplyTextAnswer(qInfo, entry.Item2.DisplayName);
							if (error)
								errorMessage=string.Format(Resources.Strings.BuildMoreFailedToApplyAnswer, entry.Item1.DisplayName, entry.Item2.DisplayName);
						}
					}
				}
				else
				{
					AnswerTag selectedTag = null;
					AnswerTag findMyTag = null;
					foreach (AnswerTag tag in this.GetAnswerTagsForQuestion(qInfo, false, false, out selectedTag))
					{
						if (tag.Answer != null && tag.Answer.BackendName == entry.Item2.BackendName)
						{
							findMyTag = tag;
							break;
						}
					}
					if (findMyTag == null)
					{
						errorMessage = string.Format(Resources.Strings.BuildMoreFailedToApplyAnswer, entry.Item1.DisplayName, entry.Item2.DisplayName);
						error = true;
					}
					else if (findMyTag != selectedTag)
					{
						if (qInfo.IsLocked)
						{
							errorMessage = string.Format(Resources.Strings.BuildMoreFailedToAnswerLockedQuestion, entry.Item1.DisplayName);
							error = true;
						}
						else
						{
							string returnCode = this.ApplyMultichoiceAnswer(qInfo, findMyTag, false);
							if (!string.IsNullOrWhiteSpace(returnCode))
							{
								errorMessage = returnCode;
								error = true;
							}
						}
					}
				}
				if (error)
					break;
			}
			return errorMessage;
		}

		/// <summary>
		/// Adds buildmore lines to the given Rfq.
		/// </summary>
		/// <param name="lines">A list of windows to create. Pass an empty list to not create any lines. These windows will be configured per the current state of this line.</param>
		/// <returns>An error message that indicates which lines could not be created. If no lines failed, a null or empty string is returned.</returns>
		public string CreateLinesForBuildMore(List<BuildMoreLine> lines)
		{
			this.ThrowIfEnded();
			this.ThrowIfSubConfigurator();
			try
			{
				// Build-more only runs on an unmodified edit line.
				if (this.Context != ConfigurationSessionContexts.EditLine || this.Modified)
					return Resources.Strings.CannotBuildMoreAfterModifications;
				//We don't want to do anything if there is work in progress right now. This saves work or at least doesn't potentially prompt the user to save other changes later on.
				BuildMoreParameters objParameters = this.GetBuildMoreInfo();
				List<List<Tuple<BuildMoreQuestion, BuildMoreAnswer>>> qaLists = new List<List<Tuple<BuildMoreQuestion, BuildMoreAnswer>>>();
				foreach (BuildMoreLine line in lines)
				{
					List<Tuple<BuildMoreQuestion, BuildMoreAnswer>> qaList;
					string failureMessage = this.ValidateBuildMoreLine(line, objParameters, out qaList);
					if (!string.IsNullOrEmpty(failureMessage))
						return failureMessage;
					qaLists.Add(qaList);
				}
				// An empty list returns null without finishing the line.
				if (lines.Count == 0)
					return null;
				this.FinishLine(FinishTypes.FinishAndCopy);
				string firstFailureMessage = null;
				int numFailures = 0;
				for (int i = 0; i < lines.Count; i++)
				{
					BuildMoreLine line = lines[i];
					string errorMessage = null;
					errorMessage = this.ApplyBuildMoreAnswersToQuestionSections(qaLists[i]);
					if (string.IsNullOrEmpty(errorMessage))
					{
						//Access the quantity
						this.TrySetQuantity(line.Quantity, true, out errorMessage, true);
					}
					if (string.IsNullOrEmpty(errorMessage))
					{
						// Every line except the last is finished with copy; the last one finishes
						// and ends the session.
						FinishTypes finishType = (i + 1 >= lines.Count) ? FinishTypes.FinishAndExit : FinishTypes.FinishAndCopy;
						this.FinishLine(finishType);
						//Now apply the room comment for the unit that just got saved.
						clsLineItemMaster LastLIM = this.Parameters.OutputLineItemMasters[this.Parameters.OutputLineItemMasters.Count - 1];
						LastLIM.SetAllRoom(line.RoomComment ?? string.Empty);
                        LastLIM.InitialConfigurationMethod = InitialConfigurationMethods.BuildMoreFromConfigurator;
					}
					else
					{
						numFailures++;
						if (string.IsNullOrEmpty(firstFailureMessage))
							firstFailureMessage = errorMessage;
					}
				}
				if (!string.IsNullOrEmpty(firstFailureMessage))
					return string.Format(Resources.Strings.BuildMoreLinesFailedMessage, numFailures, firstFailureMessage);
				return null;
			}
			catch(Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Validates the supplied build more line.
		/// </summary>
		/// <param name="line">
		/// The line to check for validity.
		/// </param>
		/// <param name="parameters">
		/// The object provided by <see cref="GetBuildMoreInfo()"/> that describes the different questions that need to be answered.
		/// </param>
		/// <param name="questionAnswerList">
		/// A list of the question and answers provided in the line.
		/// </param>
		/// <returns>The user message that indicates why this particular line couldn't be autocompleted, else an empty string.</returns>
		private string ValidateBuildMoreLine(BuildMoreLine line, BuildMoreParameters parameters, out List<Tuple<BuildMoreQuestion, BuildMoreAnswer>> questionAnswerList)
		{
			questionAnswerList = new List<Tuple<BuildMoreQuestion, BuildMoreAnswer>>();
			foreach (BuildMoreLineQuestionAnswer questionAnswer in line.QuestionAnswers)
			{
				//Find the matching question.
				BuildMoreQuestion question = parameters.Questions.FirstOrDefault(x => x.QuestionDisplayType == questionAnswer.QuestionDisplayType && x.CommonDescriptor == questionAnswer.CommonDescriptor);
				if (question == null || questionAnswerList.Any(x => x.Item1 == question))
					return string.Format(Resources.Strings.BuildMoreExtraQuestion, questionAnswer.CommonDescriptor, questionAnswer.QuestionDisplayType);
				//Find the matching answer for this question based on how we are supposed to validate it.
				BuildMoreAnswer foundAnswer = null;
				if (questionAnswer.Answer == null)
					questionAnswer.Answer = string.Empty;
				switch(question.QuestionDisplayType)
				{
					case BuildMoreQuestionDisplayType.List:
					case BuildMoreQuestionDisplayType.Dropdown:
						//Validate the answer as a backend string
						foundAnswer = question.Answers.FirstOrDefault(x => x.BackendName == questionAnswer.Answer);
						if (foundAnswer == null)
							return string.Format(Resources.Strings.BuildMoreFailedToApplyAnswer, question.DisplayName, questionAnswer.Answer);
						break;
					case BuildMoreQuestionDisplayType.OpenText:
						//Copy the answer is required.
						foundAnswer = new BuildMoreAnswer(questionAnswer.Answer, questionAnswer.Answer);
						if (question.Required && string.IsNullOrWhiteSpace(questionAnswer.Answer))
							return string.Format(Resources.Strings.BuildMoreMissingRequiredAnswer, question.DisplayName);
						break;
					case BuildMoreQuestionDisplayType.FreeEntryNumeric:
						if (string.IsNullOrWhiteSpace(questionAnswer.Answer))
							questionAnswer.Answer = (-1).ToString();
						float value;
						if (!float.TryParse(questionAnswer.Answer, out value))
							return string.Format(Resources.Strings.BuildMoreFailedToApplyAnswer, question.DisplayName, questionAnswer.Answer);
						if (question.Required && value == -1f)
							return string.Format(Resources.Strings.BuildMoreMissingRequiredAnswer, question.DisplayName);
						foundAnswer = new BuildMoreAnswer(questionAnswer.Answer, questionAnswer.Answer);
						break;
					default:
						throw new InvalidOperationException(string.Format("Invalid question display type {0}.", question.QuestionDisplayType));
				}
				questionAnswerList.Add(new Tuple<BuildMoreQuestion, BuildMoreAnswer>(question, foundAnswer));
			}
			//Validate that we got all the questions
			foreach (BuildMoreQuestion question in parameters.Questions)
			{
				if ((question.QuestionDisplayType == BuildMoreQuestionDisplayType.List
					|| question.QuestionDisplayType == BuildMoreQuestionDisplayType.Dropdown
					|| question.QuestionDisplayType == BuildMoreQuestionDisplayType.OpenText
					|| question.QuestionDisplayType == BuildMoreQuestionDisplayType.FreeEntryNumeric))
				{
					if (!questionAnswerList.Any(x => x.Item1 == question))
						return string.Format(Resources.Strings.BuildMoreMissingRequiredAnswer, question.DisplayName);
				}
			}
			//Sort the parameters in the exact question order needed to apply the build more line.
			questionAnswerList.Sort((x, y) => parameters.Questions.IndexOf(x.Item1).CompareTo(parameters.Questions.IndexOf(y.Item1)));
			//success
			return string.Empty;
		}

		/// <summary>
		/// Selects the new product list tile.
		/// </summary>
		/// <param name="productListParams">The product list selection parameters.</param>
        /// <param name="errorMessage">If couldn't able to select product list tile error message returns.</param>
        /// <param name="skipTryAnswerProductSelectionWhenNoChoice">skipTryAnswerProductSelectionWhenNoChoice specifies whether skip try answer product selection or no.</param>
		/// <returns><c>true</c> if the action succeeded, otherwise false.</returns>
        public bool SelectNewProductListTile(ProductListSelectionParameters productListParams, out string errorMessage, bool skipTryAnswerProductSelectionWhenNoChoice)
		{
			this.ThrowIfEnded();
			try
			{
				// The full tree is dropped so it is acquired again.
				this.FullProductTree = null;//Point of this is to re-aquire the PKs, if we want to optimize for PKs we have to persist this.
				ProductListSelections productListSelections = BusinessLogicProductLists.LoadProductListSelections(productListParams, this.Parameters.AllDataAccess);//try to restore - could return null on failure
				if (!this.MaySelectNewProductListTile())
				{
					errorMessage = Resources.Strings.MayNotSwitchProducts;
				}
				else if (productListSelections == null)
				{
					errorMessage = Resources.Strings.ProductListTileNotFound;
				}
				else
				{
					//if we are displaying for all units in a window group with multiple units, switch it over to working for all the common properties since that is what will now
					//be controlled by the user selection.
					if (this.DisplayingQandAForSelectedUnits())
						this.ChangeSpecifiedUnitSelectionState(Guid.Empty, SelectionChangeType.RemoveAll);
					if (this.RecordedChanges != null)
						this.RecordedChanges.Add(RecordedChange.ApplyNewProductListTile(productListParams));
					this._configInfo.ProductListSelections = productListSelections;
                    StartOnProductSelection(false, true, skipTryAnswerProductSelectionWhenNoChoice);
					errorMessage = null;
					this.Modified = true;
				}
			}
			catch(Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
			return string.IsNullOrEmpty(errorMessage);
		}

		/// <summary>
		/// Identifies if the configurator may be moved into a different product group.
		/// </summary>
		/// <returns>True if the configurator may be moved into a different product group.</returns>
		public bool MaySelectNewProductListTile()
		{
			try
			{
				if (this.HasEnded)
					return false;
				else if (this.InSubconfigurator)
					return false;
				switch (this.CurrentConfiguratorState)
				{
					case CurrentConfiguratorState.ProductSelectionForNewLine:
						return true;
					case CurrentConfiguratorState.ProductSelectionForChange:
						return true;
					case CurrentConfiguratorState.DEC:
						return BusinessLogicDEC.AllowChangeWorkflow(this.WindowGroup);
					default:					
						return false;
				}
			}
			catch(Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Exposes information about the current exterior node and product map.
		/// </summary>
		/// <returns>The current product map and exterior node, or null if none.</returns>
		public ProductListSelectionParameters GetProductListSelections()
		{
			this.ThrowIfEnded();
			try
			{
				if (_configInfo.ProductListSelections != null)
					return _configInfo.ProductListSelections.InputParameters;
				return BusinessLogicProductLists.GetCurrentSelections(this.WindowGroup);
			}
			catch(Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		/// <summary>
		/// Adds or removes a unit from the list of units that selection is applied to.
		/// </summary>
		/// <param name="unitID">
		/// The identifier of the unit within the selectable units.
		/// </param>
		/// <param name="changeType">
		/// The kind of selection change.
		/// </param>
		/// <returns>True if the selection changed, otherwise false.</returns>
		public bool ChangeSpecifiedUnitSelectionState(Guid unitID, SelectionChangeType changeType)
		{
			this.ThrowIfEnded();
			if (this.CurrentConfiguratorState != CurrentConfiguratorState.DEC)
				throw new InvalidOperationException("Cannot change unit selections during product selection.");
			try
			{
				if (changeType == SelectionChangeType.Remove || changeType == SelectionChangeType.RemoveAll)
				{
					//Edge case: this case is easy to hit - someone goes into delete mode but then exits that and goes back into clear answers (edit answers is separate).
					//We haven't selected anything, and then we shouldn't do anything when clear answers is pressed other than report we are already in common mode.
					if (DisplayingQandAForCommonOverAllUnits())
						return false;
				}
				if (changeType == SelectionChangeType.RemoveAll)
				{
					if (this.RecordedChanges != null)
						this.RecordedChanges.Add(RecordedChange.ChangeUnitSelection(0, changeType));
					this.SwitchToDisplayQandAForCommonOverAllUnits();
				}
				else
				{
					// Selection is ignored when there are fewer than two units.
					if (this.SelectableUnits.Count < 2)
					{
						//There are rare cases of window groups with only one or zero units - here we just ignore the attempt to select units.
						return false;
					}
					int? unitIndex = null;
					int counter = 0;
					AWindow windowToProcess = null;
					foreach(SelectableUnitInformation unitInfo in this.SelectableUnits)
					{
						if (unitInfo.ID == unitID)
						{
							unitIndex = counter;
							if (unitInfo.IsWindow)
								windowToProcess = unitInfo.Window;
							break;
						}
						counter++;
					}					
					if (unitIndex == null)
						return false;
					if (changeType == SelectionChangeType.Toggle)
					{
						// Toggle turns into Add when nothing is selected or the unit is not
						// selected, and into Remove otherwise.
						if (this.DisplayingQandAForCommonOverAllUnits() || !this.CurrentSelectedUnits.Contains(unitID))
						{
							changeType = SelectionChangeType.Add;
						}
						else
						{
							changeType = SelectionChangeType.Remove;
						}
					}
					if (this.RecordedChanges != null)
						this.RecordedChanges.Add(RecordedChange.ChangeUnitSelection(unitIndex.Value, changeType));
					List<Guid> guidsToAdd = new List<Guid>(new Guid[] { unitID });
                    //Add all the sub units of a window/mull/or mull subunit if we are trying to set only that unit to the selected state.
                    if (windowToProcess != null)
                    {
                        // Adding or replacing a window also selects its sub-units.
                        if (changeType == SelectionChangeType.Replace || changeType == SelectionChangeType.Add)
                            guidsToAdd.AddRange(BusinessLogicQandA.GetSubUnitIDs(windowToProcess));
                    }
					if (changeType == SelectionChangeType.Replace)
					{
						//Don't trash everything for the selected mode if the user clicked on the currently selected unit.
						if (this.DisplayingQandAForSelectedUnits() && this.CurrentSelectedUnits.Count == guidsToAdd.Count)
						{
							bool found = true;
							foreach (Guid gid in this.CurrentSelectedUnits)
							{
								if (!guidsToAdd.Contains(gid))
								{
									found = false;
									break;
								}
							}
							if (found)
								return false;
						}
						this.CurrentSelectedUnits = guidsToAdd;
					}
					else if (changeType == SelectionChangeType.Add)
					{
						if (this.DisplayingQandAForCommonOverAllUnits())
						{
							// Special case corresponding to "Show All" in edit answers mode. The units were initialized to include all of the guids of the windows,
							// except that list is not saved in session state.
							this.CurrentSelectedUnits = guidsToAdd;
						}
						else
						{
							bool anyChange = false;
							// Add the guids of the window or window set for the specified Unit ID.
							foreach (Guid gid in guidsToAdd)
							{
								if (!this.CurrentSelectedUnits.Contains(gid))
								{
									anyChange = true;
									this.CurrentSelectedUnits.Add(gid);
								}
							}
							if (!anyChange)
								return false;
						}
					}
					else if (changeType == SelectionChangeType.Remove)
					{
						if (this.CurrentSelectedUnits.Contains(unitID))
						{
							this.CurrentSelectedUnits.Remove(unitID);
							//Fixes the case where someone selects >1 and removes them from the selection.
							this.SwitchToDisplayQandAForCommonOverAllUnitsIfThereAreNoSelectedUnitsRemaining();
						}
						else
						{
							return false;
						}
					}
					else throw new InvalidOperationException();
				}
				this.RefreshAllQuestions(skipConflictNotifications: true);
				return true;
			}
			catch(Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}
		
		/// <summary>
		/// Populates Filter product selections questions
		/// </summary>
		private void FilterProductSelectionSection()
		{
            List<QuickCode> quickCodes = new List<QuickCode>();
			ConfigurationSessionHelper.FilterProductSelectionSection(_configInfo, this.Context, this._productSelectionIsForChangeWorkflow, this.CurrentConfiguratorState,
				this._productSelectionSection, this.NumericDisplayParameters, this.CurrentProductTree, quickCodes);
		}

		#endregion

		#region SketchUp Support
		/// <summary>
		/// Retrieves latest DC Drawing update
		/// </summary>
		/// <param name="dcd"></param>
		public void GetLatestPrimes(DCDrawing dcd)
		{
			this.ThrowIfEnded();
			try
			{
                if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC)
                    BusinessLogicDEC.GetLatestPrimes(dcd, this._configInfo.WindowGroup);
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}
		#endregion
		#region Customer Pricing Support
		/// <summary>
		/// Determines Is Customer Pricing Enabled
		/// </summary>
		public bool IsCustomerPricingEnabled { get { return BusinessLogicDEC.IsCustomerPricingEnabled(this._configInfo.User, this._configInfo.ConfiguratorAppConfig); } }

		/// <summary>
		/// Refresh clonded Window group, data access and preferences to reimplement customer pricing
		/// </summary>
		private void RefreshWindowGroupCloneSnapshot()
		{
			if (this._currentWindowGroupCloneSnapshot == null)
				this._currentWindowGroupCloneSnapshot = this.WindowGroup.GetSnapshotForClone();
			// The data access is cloned on every refresh, while the window group snapshot is only
			// taken when it was cleared.
			_dataAccessClone = (IAppDataAccess)((System.ICloneable)this.WindowGroup.DataAccess).Clone();
		}

		/// <summary>
		/// Computes the pricing for a customer price.
		/// </summary>
		/// <returns>The pricing result.</returns>
		/// <remarks>May be called from an asynchronous operation.</remarks>
		public CustomerPricingOutput CalculateCustomerPrice()
		{
			this.ThrowIfEnded();
			try
			{
                if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC && this.IsCustomerPricingEnabled)
				{
					CustomerPrice = BusinessLogicDEC.CalculateCustomerPrice(_configInfo, null, ref _customerPriceWorkerQuote, _dataAccessClone, _currentWindowGroupCloneSnapshot);
				}
				else
				{
					this.CustomerPrice = new CustomerPricingOutput();
					this.CustomerPrice.IsTBDPrice = true;
				}
				return CustomerPrice;
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}

		#endregion

		#region Predictive Pricing Support

		/// <summary>
		/// Determines if standard window predictive pricing is enabled.
		/// </summary>
		public bool IsPredictivePricingEnabled { get { return CustomerPricingBusinessLogic.IsPredictivePricingEnabled(_configInfo.User, _configInfo.ConfiguratorAppConfig); } }

		/// <summary>
		/// Calculates the AnswerPricing that should be displayed for each possible answer of a question. Does not calculate
		/// customer pricing.
		/// </summary>
		/// <param name="answeredQuestion">The question for which to compute answer pricing or answer quote differences.</param>
		/// <param name="selectedAnswerTag">The selected answer.</param>
		public AnswerPricing CalculatePredictivePricing(QuestionInformation answeredQuestion, AnswerTag selectedAnswerTag)
		{
			this.ThrowIfEnded();
			try
			{
				AnswerPricing result;

				QuestionSectionInformation questionSection = new QuestionSectionInformation();
				if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC && this.IsPredictivePricingEnabled)
				{
					foreach (var qSection in QuestionSections)
					{
						if (qSection.SubQuestions != null && qSection.SubQuestions.Count > 0 && qSection.SubQuestions.Contains(answeredQuestion))
						{
							questionSection = qSection;
							break;
						}
					}
					bool showPricing = this.IsPredictivePricingEnabled;
					bool showQaDifferences = this._configInfo.ConfiguratorAppConfig.ShowConflictNotificationMessages && this._configInfo.ConfiguratorAppConfig.PredictConflictNotificationMessages;
					AnswerPredictionParameters parameters = new AnswerPredictionParameters()
					{
						CurrentAnswerPricing = this.CustomerPrice,
						AnswerList = new List<AnswerTag>(),
						Question = answeredQuestion,
						QuestionSection = questionSection,
						TipToTipDimensions = new DimensionList(),
						WindowGroupSnapShot = this._currentWindowGroupCloneSnapshot,
						DataAccess = this._dataAccessClone,
						DoCustomerPricingDifferences = showPricing,
						DoQADifferences = showQaDifferences,
                        AnswerTag = selectedAnswerTag,
						DoDrawingPreview = false,
						DoMinMaxPreview = false,
					};
					CustomerPricingBusinessLogic.CalculatePredictivePricing(null, parameters, _configInfo, this.NumericDisplayParameters, ref _answerPredictionWorkerQuote, out result);
				}
				else
				{
					result = new AnswerPricing();
					result.PricingValid = false;
				}
				return result;
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
		}
		#endregion
		
		/// <summary>
		/// Forces an exception to test the logging of a session that ends after an exception.
		/// </summary>
		public bool EndSessionForLogging()
		{
			this.ThrowIfEnded();
			bool bReturn = false;

			//Force an exception to test logging.
			try
			{
				string[] testArray = new string[2] { "Hello", "World" };
				// Writes past the end of a two-element array on purpose, which throws
				// IndexOutOfRangeException and ends the session.
				testArray[4] = "For testing";
				bReturn = true;
			}
			catch (Exception ex)
			{
				this.HandleException(ex);
				throw;
			}
			return bReturn;
		}
        #region GenerateBOMXml
        /// <summary>
        /// This methos is to call public api to Genarate BOM pdf for the Bom configurator
        /// </summary>
        /// <returns></returns>
        public string GenerateBOMXml()
        {
            string bomOrders = null;
            this.ThrowIfEnded();
            if (this.CurrentConfiguratorState == CurrentConfiguratorState.DEC && this.MayViewBOM() && this.WindowGroup != null && this.WindowGroup.WindowCount() > 0)
            {
                bomOrders = this.BusinessLogicDEC.GetMultiBOMXML(this.WindowGroup);
            }
            return bomOrders;
        }
        #endregion
        #region Properties
        /// <summary>
        /// Gets the brand id
        /// </summary>
        public int? BrandID
        {
            get
            {
                switch (this.CurrentConfiguratorState)
                {
                    case CurrentConfiguratorState.ProductSelectionForNewLine:
                    case CurrentConfiguratorState.ProductSelectionForChange:
                    case CurrentConfiguratorState.ProductSelectionForMulledUnit:
                        if (this.ProductSelectionWindowset != null)
                            return this.ProductSelectionWindowset.DataAccess.CurrentBrandID;
                        break;
                }
                // Outside product selection, or before a windowset is picked, the brand comes from
                // the window group and may be null.
                return this.WindowGroup?.DataAccess?.CurrentBrandID;
            }
        }
        /// <summary>
        /// Gets the brand's display name
        /// </summary>
        public string BrandDisplayName
        {
            get
            {
                int? brandID = this.BrandID;
                if (this.WindowGroup?.ParadigmPlusAppConfig?.Brands != null && brandID.HasValue)
                    return this.WindowGroup.ParadigmPlusAppConfig.Brands.FirstOrDefault<ZALDETIA.CommonLibrary.Brands.Brand>(b => b.BrandID == brandID.Value)?.DisplayName;
                else
                    return null;
            }
        }
        /// <summary>
        /// Gets the window set name
        /// </summary>
        public string WindowSetName
        {
            get
            {
                switch (this.CurrentConfiguratorState)
                {
                    case CurrentConfiguratorState.DEC:
                        if (this.WindowGroup != null && this.WindowGroup.WindowSets.Count > 0)
                            return this.WindowGroup.WindowSets[0].Name;
                        return null;
                    default:
                        return null;
                }
            }
        }
        /// <summary>
        /// This function checks whether User has Permission to view BOM
        /// </summary>
        /// <returns>returns a boolean to indicate to the front end whether or not to display the BOM into the front end.</returns>
        public bool MayViewBOM()
        {
            bool bDisplayBOM = true; // default
            // BOM viewing needs the ViewBOM right without HideBOMInWindowConfigurator; a missing
            // user hides it.
            if (this._configInfo.MainDataAccess.UserObject == null ||
                !this._configInfo.MainDataAccess.UserObject.ValidateSecurity("ViewBOM") ||
                this._configInfo.MainDataAccess.UserObject.ValidateSecurity("HideBOMInWindowConfigurator"))
            {
                bDisplayBOM = false;
            }
            return bDisplayBOM;
        }
        #endregion

        public class ItemSelectionResults<T>
        {
            public List<T> AvailableItems { get; set; }
            public List<int> SelectedIndexes { get; set; }
            public List<Guid> SelectedIds { get; set; }
            public List<T> SelectedItems { get; set; }
            public DorroTo.RenderControl.Primes.PrimeContainerList DrawingPrimes { get; set; }
            public bool AllowMultiSelect { get; set; }
            public bool IsSelectionValid { get; set; }
            public string InvalidSelectionMessage { get; set; }
        }
    }
}
