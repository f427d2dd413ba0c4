//---------------------------------------------------------------------------
// Purpose: Used to contain all methods related to QandA logic.
//---------------------------------------------------------------------------

using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Linq;

namespace WeltaRia.BusinessLogic {
	/// <summary>
	/// Contains methods related to question and answer logic.
	/// </summary>
	public partial class BusinessLogicQandA {

		#region Create Question Info Classes methods

		/// <summary>
		/// Verifies we have valid node information to create a QuestionInformation object.
		/// Constructs a QuestionInformation object.
		/// </summary>
		/// <param name="questionNode">A valid Node</param>
		/// <param name="answerNodes">A valid ArrayList of nodes representing the initial answer.</param>
		/// <returns>A QuestionInformation object.</returns>
		private static QuestionInformation CreateQuestionBrandSelection(TreeNode questionNode, IList answerNodes, bool Locked,
			MultiBrandDataAccess DataAccessDictionary, ParadigmPlusAppConfig ConfiguratorConfig) {

			// Create the question.
			QuestionInformation question = new QuestionInformation();

			// Set the question and answer nodes.
			question.TreeNode = questionNode;
			question.TreeNodeAnswers = answerNodes;
			question.IsLocked = Locked;
			question.StopType = StopTypeEnum.None;

			// Set the brand.
			question.BrandID = DataAccessDictionary.FirstProductSelectionBrandID;
			question.QuestionClass = QuestionClass.Brand;

			// Set the question value.
			string questionValue = ConfiguratorConfig.ProductSelectionBrandQuestionName;
			// A null or empty configured name falls back to the resource string.
			if (string.IsNullOrEmpty(questionValue)) {
				questionValue = Resources.Strings.ProductSelectionBrandQuestionName;
			}
			question.QuestionText = questionValue;

			return question;
		}

		/// <summary>
		/// Verifies we have valid node information to create a QuestionInformation object.
		/// Constructs a QuestionInformation object.
		/// </summary>
		/// <param name="questionNode">A valid Node</param>
		/// <param name="answerNodes">A valid ArrayList of nodes representing the initial answer.</param>
		/// <returns>A QuestionInformation object.</returns>
		private static QuestionInformation CreateQuestionProductTreeRoot(TreeNode questionNode, IList answerNodes, bool Locked,
			MultiBrandDataAccess DataAccessDictionary, ParadigmPlusAppConfig ConfiguratorConfig) {

			// Create the question.
			QuestionInformation question = new QuestionInformation {
				// Set the question and answer nodes.
				TreeNode = questionNode,
				TreeNodeAnswers = answerNodes,
				IsLocked = Locked,
				StopType = StopTypeEnum.None,
				QuestionClass = QuestionClass.WindowTreeNode
			};

			int brandID;
			// When the question node is itself a product-selection or brand node, its brand is
			// always used and the fallbacks below are skipped.
			if (questionNode != null && (questionNode.NodeType == TreeNodeType.ProductSelection || questionNode.NodeType == TreeNodeType.Brand)) {
				// Always establish brand context from the question 
				brandID = questionNode.BrandID;
			}
			else {
				// Fallback order is first answer, then the loaded brand ID, then the first
				// product-selection brand; a negative LoadedBrandID counts as not set.
				if (answerNodes != null && answerNodes.Count > 0) {
					// If we are adding rows without the user answering the product selection question, it comes in here
					// Set context based on the first answer
					brandID = ((TreeNode)answerNodes[0]).BrandID;
				}
				else if (ConfiguratorConfig.LoadedBrandID >= 0) {
					// If we are adding rows without the user answering the product selection question, it could come in here
					// Set context based on the Brand ID requested in the URL parameter.
					brandID = ConfiguratorConfig.LoadedBrandID;
				}
				else {
					// If we are adding rows without the user answering the product selection question, it could come in here
					brandID = DataAccessDictionary.FirstProductSelectionBrandID;
				}

				// Whatever the fallback produced, an ID that is not in the brand dictionary is
				// replaced with the first product-selection brand so the lookups below do not
				// throw.
				if (!DataAccessDictionary.All.ContainsKey(brandID)) {
					// We do the check because the Brand ID from ConfiguratorConfig.LoadedBrandID
					// is 0 if we are using it on board configurators.
					// We set brandID to ProductSelectionBrandID because if we are using it on board configurators, it's only 1 brand
					brandID = DataAccessDictionary.FirstProductSelectionBrandID;
				}
			}

			// Set the source brand.
			question.BrandID = brandID;

			// Set the question Root Product Selection Question Name.
			question.QuestionText = DataAccessDictionary.All[brandID].LoadConfiguratorSettingsValue("RootProductSelectionQuestionName");

			// Set the question Root Product Selection Question InfoLink URL.
			// Set the question Root Product Selection Question InfoLink IconURL.
			// Set the question Root Product Selection Question InfoLink message.
			question.SpecialInfoLink = new InfoLinkDefaults {
				InfoLinkURL = DataAccessDictionary.All[brandID].LoadConfiguratorSettingsValue("InfoLinkURLQuestionName"),
				InfoLinkIconURL = DataAccessDictionary.All[brandID].LoadConfiguratorSettingsValue("InfoLinkIconURLQuestionName"),
				InfoLinkToolTipMessage = DataAccessDictionary.All[brandID].LoadConfiguratorSettingsValue("RootProductSelectionQuestionMarketingText")
			};

			return question;
		}

		/// <summary>
		/// Verifies we have valid node information to create a QuestionInformation object.
		/// Constructs a QuestionInformation object.
		/// </summary>
		/// <param name="questionNode">A valid Node</param>
		/// <param name="answerNodes">A valid ArrayList of nodes representing the initial answer.</param>
		/// <returns>A QuestionInformation object.</returns>
		private static QuestionInformation CreateQuestionPartTree(TreeNode questionNode, IList answerNodes, bool Locked) {

			// Create the question.
			QuestionInformation question = new QuestionInformation {
				// Set the question and answer nodes.
				TreeNode = questionNode,
				PartsTreeNodeAnswers = (ArrayList)answerNodes,
				IsLocked = Locked,
				StopType = StopTypeEnum.None,

				QuestionClass = QuestionClass.PartTreeNode,

				// Set the source brand.
				BrandID = questionNode.BrandID,

				// Set the question text.
				QuestionText = ((NormalTreeNode)questionNode).QuestionName
			};

			return question;
		}

		/// <summary>
		/// Verifies we have valid node information to create a QuestionInformation object.
		/// Constructs a QuestionInformation object.
		/// </summary>
		/// <param name="questionNode">A valid Node</param>
		/// <param name="answerNodes">A valid ArrayList of nodes representing the initial answer.</param>
		/// <returns>A QuestionInformation object.</returns>
		private static QuestionInformation CreateQuestionProductTree(TreeNode questionNode, IList answerNodes, bool Locked) {

			// Create the question.
			QuestionInformation question = new QuestionInformation {
				// Set the question and answer nodes.
				TreeNode = questionNode,
				TreeNodeAnswers = answerNodes,
				IsLocked = Locked,
				StopType = StopTypeEnum.None,

				QuestionClass = QuestionClass.WindowTreeNode,

				// Set the source brand.
				BrandID = questionNode.BrandID,

				// Set the question text.
				QuestionText = ((NormalTreeNode)questionNode).QuestionName
			};

			return question;
		}

		/// <summary>
		/// Verifies we have valid node information to create a QuestionInformation object.
		/// Constructs a QuestionInformation object.
		/// </summary>
		/// <param name="questionNode">A valid Node</param>
		/// <returns>A QuestionInformation object.</returns>
		private static QuestionInformation CreateQuestionMyFavorites(TreeNode questionNode, bool Locked) {

			// Create the question.
			QuestionInformation question = new QuestionInformation {
				// Set the question and answer nodes.
				TreeNode = questionNode,
				IsLocked = Locked,
				StopType = StopTypeEnum.None,

				QuestionClass = QuestionClass.MyFavorite,

				// Set the source brand.
				BrandID = questionNode.BrandID,

				// Set the question text.
				QuestionText = ((NormalTreeNode)questionNode).QuestionName
			};

			return question;
		}
		#endregion

		#region Layout Questions methods
		/// <summary>
		/// Decides whether we can exectue layout question changes and then executes the appropriate methods.
		/// </summary>
		public static void AttemptLayoutQuestionChangeUpdate(AWindowGroup sourceWG, AddFormBusinessLogic addFormLogic, ConfiguratorAppObject appObject, ParadigmPlusAppConfig ConfiguratorConfig) {

			// Only groups with one or two windowsets are rebuilt here; empty groups, groups with
			// three or more windowsets, sun room configurations and the stacking mulling workflow
			// are left untouched.
			if (sourceWG.WindowSets.Count > 0 && sourceWG.WindowSets.Count <= 2 && !sourceWG.DataAccess.InSunRoomConfigurator && sourceWG.MullingWorkflow != MullingWorkflows.Stacking) {
				for (int i = 0; i < sourceWG.WindowSets.Count; i++) {
					AttemptLayoutQuestionChangeUpdateForWindowset(sourceWG, sourceWG.WindowSets[i], addFormLogic, appObject, ConfiguratorConfig);
				}
			}
		}

		/// <summary>
		/// Decides whether we can exectue layout question changes and then executes the appropriate methods.
		/// </summary>
		private static void AttemptLayoutQuestionChangeUpdateForWindowset(AWindowGroup sourceWindowgroup, AWindowset windowset, AddFormBusinessLogic addFormLogic, ConfiguratorAppObject appObject, ParadigmPlusAppConfig configuratorConfig) {

			if (windowset.UpdateLayoutQuestionList.Count > 0) {

				BusinessLogicLayoutQuestions logicLayoutQuestions = new BusinessLogicLayoutQuestions(appObject, false);

				var newWS = addFormLogic.RetrieveChosenWindowsetObject(windowset.WSID, sourceWindowgroup.DataAccess.CurrentBrandID, sourceWindowgroup, false, false);
				newWS.UpdateLayoutQuestionList = windowset.UpdateLayoutQuestionList;

				//We need to pass in the old window set to prevent the new one from being slammed with ALL question options.
				// See DEF1008596 and other associated tfs for more information.
				sourceWindowgroup.ChangingUnit = true;
				// The old windowset is passed alongside the new one so that answers are carried
				// over from it instead of the new windowset taking every question option;
				// ChangingUnit is set to true around this call and the workflow below.
				logicLayoutQuestions.SetAnswersForUpdatedLayout(newWS, windowset.UpdateLayoutQuestionList, windowset, false, null);
				// The pending list is cleared only after SetAnswersForUpdatedLayout has consumed
				// it, because newWS shares the same list instance as the old windowset.
				newWS.UpdateLayoutQuestionList.Clear();

				newWS.AllowUserDelete = windowset.AllowUserDelete;
				PerformLayoutQuestionChangeWorkflow(sourceWindowgroup, windowset, newWS, addFormLogic, appObject, configuratorConfig);
				// The flag is cleared even though the workflow may already have cleared it, so it
				// is always false once this method returns.
				sourceWindowgroup.ChangingUnit = false;
			}
		}

		/// <summary>
		/// Starts the process logic for layout question changes and then executes the appropriate methods.
		/// </summary>
		private static void PerformLayoutQuestionChangeWorkflow(AWindowGroup sourceWG, AWindowset oldWS, AWindowset newWS, AddFormBusinessLogic addFormLogic, ConfiguratorAppObject appObject, ParadigmPlusAppConfig ConfiguratorConfig) {
			bool needUpdateActions = false;

			//Get the index of the changing WS
			int iCounter = 0;
			// Reference equality finds the old windowset's position; if it is not in the group,
			// iCounter ends equal to WindowSets.Count and that index is handed to the change-unit
			// calls.
			foreach (AWindowset existingWS in sourceWG.WindowSets) {
				if (existingWS == oldWS) { break; }
				iCounter++;
			}

			// The stacking change always returns true today, so the resync below always runs after
			// a layout change.
			if (PerformChangeLogicForStandardStackingCase(sourceWG, newWS, iCounter, addFormLogic)) {
				needUpdateActions = true;
			}

			//Resync the windowset data
			if (needUpdateActions) {

				// Width sync is checked against the whole group and height sync against the old
				// windowset; both need AllowSyncingByCallSize to be enabled.
				bool canSyncByCallWidth = ConfiguratorConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallWidth(sourceWG, ConfiguratorConfig.CustomDimensionNameWidth);
				bool canSyncByCallHeight = ConfiguratorConfig.AllowSyncingByCallSize && SyncWindowSetObjects.CanSyncByCallHeight(oldWS, ConfiguratorConfig.CustomDimensionNameHeight);

				// A local copy is passed by ref so that SyncWindowSetData cannot replace the
				// caller's newWS reference.
				AWindowset tempWS = newWS;
				SyncWindowSetObjects.SyncWindowSetData(sourceWG, oldWS, ref tempWS, false, ConfiguratorConfig.CustomDimensionNameWidth, ConfiguratorConfig.CustomDimensionNameHeight, canSyncByCallWidth, canSyncByCallHeight, SynchronizationContext.CBWA);

				//Reset flag
				sourceWG.ChangingUnit = false;
				// The pending list is cleared again in case the sync step queued more layout
				// questions.
				newWS.UpdateLayoutQuestionList.Clear();
			}
		}

		/// <summary>
		/// Performs the business logic for the standard destructive stacking case. 
		/// It copies the data over, changes the proper flags, and replaces the windowset.
		/// </summary>
		private static bool PerformChangeLogicForStandardStackingCase(AWindowGroup sourceWG, AWindowset newWS, int iIndex, AddFormBusinessLogic addFormLogic) {
			AWindowset selectedWindowset = null;
			AWindowset newUnitWindowset = null;

			//Update initial data in WindowSets to indicate change in progress
			addFormLogic.PerformChangeUnitStart(sourceWG, iIndex, newWS, out selectedWindowset, out newUnitWindowset);

			//Handles the unstacking logic.
			addFormLogic.PerformChangeUnitNotStacking(newWS);

			//Update objects back to indicate change complete and refresh UI
			addFormLogic.PerformChangeUnitFinish(sourceWG, newWS, iIndex);

			// No failure path exists here; the return value is kept so the caller can decide
			// whether a resync is needed.
			return true;
		}
		#endregion

		#region Grille visibility methods

		/// <summary>
		/// Returns a list of grille apps that are visible in the current configured system.
		/// </summary>
		/// <param name="grillAppList">The list of grille apps from the database with visibility being set on the client.</param>
		/// <returns>A list of grille apps that are visible in the current configured system.</returns>        
		internal static GrilleAppList GetVisibleGrilleAppList(GrilleAppList grillAppList) {
			GrilleAppList visibleGrilleAppList = new GrilleAppList();

			// A null or empty list gives a new empty list, never null.
			if (grillAppList != null && grillAppList.Count > 0) {
				foreach (AGrilleApp grilleApp in grillAppList) {
					if (grilleApp.Visible) {
						visibleGrilleAppList.Add(grilleApp);
					}
				}
			}

			return visibleGrilleAppList;
		}

		/// <summary>
		/// Returns a list of grille apterns that are visible in the current configured system.
		/// </summary>
		/// <param name="grillePatternList">The list of grille Patterns from the database with visibility being set on the client.</param>
		/// <returns>A list of grille Patterns that are visible in the current configured system.</returns>
		private static GrillePatternList GetVisibleGrillePatternList(GrillePatternList grillePatternList) {
			GrillePatternList visibleGrillePatternList = new GrillePatternList();

			// A null or empty list gives a new empty list, never null.
			if (grillePatternList != null && grillePatternList.Count > 0) {
				foreach (AGrillePattern grillePattern in grillePatternList) {
					if (grillePattern.Visible) {
						visibleGrillePatternList.Add(grillePattern);
					}
				}
			}

			return visibleGrillePatternList;
		}
		#endregion

		#region Cache methods.
		/// <summary>
		/// The method clone a cache to another cache.
		/// </summary>
		/// <param name="cache">The cache to clone.</param>
		/// <returns>The cloned cache.</returns>
		public static Dictionary<Guid, Dictionary<Int32, Guid>> CloneCache(Dictionary<Guid, Dictionary<Int32, Guid>> cache) {
			if (cache == null) {
				return null;
			}

			Dictionary<Guid, Dictionary<Int32, Guid>> clonedCache = new Dictionary<Guid, Dictionary<Int32, Guid>>(cache.Count);

			foreach (KeyValuePair<Guid, Dictionary<Int32, Guid>> pair in cache) {
				// The inner dictionaries are copied so edits to the clone do not reach the source;
				// the Guid keys and values are value types, so they are copied too.
				clonedCache.Add(pair.Key, new Dictionary<int, Guid>(pair.Value));
			}

			return clonedCache;
		}

		/// <summary>
		/// The method clone a cache to another cache.
		/// </summary>
		/// <param name="cache">The cache to clone.</param>
		/// <returns>The cloned cache.</returns>
		public static Dictionary<Guid, Dictionary<Guid, Guid>> CloneCache(Dictionary<Guid, Dictionary<Guid, Guid>> cache) {
			if (cache == null) {
				return null;
			}

			Dictionary<Guid, Dictionary<Guid, Guid>> clonedCache = new Dictionary<Guid, Dictionary<Guid, Guid>>(cache.Count);

			foreach (KeyValuePair<Guid, Dictionary<Guid, Guid>> pair in cache) {
				// The inner dictionaries are copied here as well so the clone and the source stay
				// independent.
				clonedCache.Add(pair.Key, new Dictionary<Guid, Guid>(pair.Value));
			}

			return clonedCache;
		}
		#endregion
		#region Size Recommendation methods

		private static bool DoesTreeStartWithNomenclatureVsBrands(TreeNodeList tree) {
			if (tree != null) {
				// This returns true if any node in the tree list is a Nomenclature node, not only
				// the first one; a null tree counts as false.
				return tree.Any(x => x.NodeType == TreeNodeType.Nomenclature);
			}

			return false;
		}

		/// <summary>
		/// Applies a size recommendation to a windowset.
		/// </summary>
		/// <param name="SourceWindowset">The source windowset that will receive the recommendation.</param>
		/// <param name="StandardRecommendation">The standard recommendation to apply.</param>
		public static void ApplyStandardSizeRecommendation(AWindowset SourceWindowset, IStandardSizeRecommendation StandardRecommendation) {

			// The third argument is passed as true on every call from here.
			WeltaRia.ApplySizeRecommendationToWindowsetParams uparams = new WeltaRia.ApplySizeRecommendationToWindowsetParams(SourceWindowset,
																																					StandardRecommendation,
																																					true);

			SourceWindowset.LibraryObject.ApplySizeRecommendationToWindowset(uparams);

		}

		/// <summary>
		/// Gets the Size Recommendation Filter Tolerances for the passed in windowset.
		/// </summary>
		/// <param name="SourceWindowset">The SourceWindowset.</param>
		/// <returns>The Size Recommendation Filter Tolerances.</returns>
		public static ObservableCollection<IStandardSizeRecommendationFilterTolerance> GetStandardSizeRecommendationFilterTolerances(AWindowset SourceWindowset) {
			return SourceWindowset.LibraryObject.GetStandardSizeRecommendationFilterTolerances();
		}

		/// <summary>
		/// This method returns the available sort methods.
		/// </summary>
		/// <returns>A list of sort method objects.</returns>
		public static ObservableCollection<IStandardSizeRecommendationSortMethod> GetStandardSizeRecommendationSortMethods() {
			ObservableCollection<IStandardSizeRecommendationSortMethod> sortMethods = new ObservableCollection<IStandardSizeRecommendationSortMethod>();

			//Create low to high
			List<string> propertyNames = new List<string>();
			List<bool> sortDirections = new List<bool>();
			propertyNames.Add("Price");
			// A true direction means ascending, so this entry sorts price from low to high.
			sortDirections.Add(true);
			sortMethods.Add(new StandardSizeRecommendationSortMethod(propertyNames, Resources.Strings.SizeRecommendationPriceLowToHighSortMethod, sortDirections, null));

			//Create high to low
			propertyNames = new List<string>();
			propertyNames.Add("Price");
			sortDirections = new List<bool>();
			sortDirections.Add(false);
			sortMethods.Add(new StandardSizeRecommendationSortMethod(propertyNames, Resources.Strings.SizeRecommendationPriceHighToLowSortMethod, sortDirections, null));

			//Create best fit
			propertyNames = new List<string>();
			sortDirections = new List<bool>();
			// Best fit has no property names or directions and relies on its comparer alone.
			sortMethods.Add(new StandardSizeRecommendationSortMethod(propertyNames, Resources.Strings.SizeRecommendationBestFitSortMethod, sortDirections, new StandardSizeRecommendationBestFitComparer()));

			return sortMethods;
		}

		/// <summary>
		/// Used to determine whether or not the window set was entered as a look.
		/// </summary>
		/// <param name="SourceWindowset">Source windowset being isnpected.</param>
		/// <returns>True if it was and false if it wasn't.</returns>
		public static bool GetIfWindowsetEnteredByOverallSize(AWindowset SourceWindowset) {
			return SourceWindowset.LibraryObject.UsedLookWorkflow(new UsedLookWorkflowParams(SourceWindowset));
		}

		/// <summary>
		/// Helper to get whether the windowset used a standard size recommendation as a
		/// starting point.
		/// </summary>
		/// <param name="SourceWindowset">The windowset being inspected.</param>
		/// <returns>True if it was and false if it wasn't.</returns>
		public static bool GetIfWindowsetUsedStandardSizeRecommendation(AWindowset SourceWindowset) {
			return SourceWindowset.LibraryObject.UsedStandardSizeRecommendation(new UsedStandardSizeRecommendationParams(SourceWindowset));
		}

		/// <summary>
		/// Loads size recommendation awards into the given windowset.
		/// </summary>
		/// <param name="SourceWindowset">The windowset to load with awards.</param>
		public static List<IStandardSizeRecommendationAward> LoadAwards(AWindowset SourceWindowset) {
			return SourceWindowset.DataAccess.LoadAwards();
		}

		/// <summary>
		/// Runs the engine to apply discounts to the passed in recommendations. The discounted recommendations are loaded into the windowsets
		/// size recommendation engine for consumption when binding to the size recommendation grid.
		/// </summary>
		/// <param name="validatedRecs">The recommendations returned from the size recommendation engine.</param>
		/// <param name="LibraryWindowset">The library windowset to use for this operation.</param>
		public static void RunSizeRecommendationEngineAwardApplication(IStandardSizeRecommendationCollection validatedRecs, AWindowset LibraryWindowset) {
			// Awards are applied only when the collection holds at least one; otherwise the
			// recommendations are left as they are.
			if (validatedRecs.Awards != null && validatedRecs.Awards.Count > 0) {
				ApplySizeRecommendationAwardsToRecommendationsParams params1 = new ApplySizeRecommendationAwardsToRecommendationsParams() {
					AwardsToApply = validatedRecs.Awards,
					RecommendationsToAward = validatedRecs.Recommendations
				};

				LibraryWindowset.LibraryObject.ApplySizeRecommendationAwards(params1);
			}
		}
		#endregion

		/// <summary>
		/// Determines if any set of grilles 'are' visible.
		/// </summary>
		/// <param name="windows">All windows to examine.</param>
		/// <returns>True if any visible grille will be found.</returns>
		public static bool AreGrillesVisible(WindowList windows) {
			// The first window with visible grilles ends the loop; an empty list returns false.
			foreach (AWindow window in windows) {
				if (AreGrillesVisible(window)) {
					return true;
				}
			}

			return false;
		}

		/// <summary>
		/// Method to select a question for auto-advance.
		/// </summary>
		/// <param name="previouslySelectedQuestion">The question that was previously selected, if there was one.</param>
		/// <param name="questionSections">The collection of sections to use when selecting an auto-advance question.</param>
		/// <param name="doAutoAdvance">Indicates if auto-advance should occur.</param>
		/// <param name="targetDimension">The target dimension.</param>
		/// <param name="onlyAdvanceToQuestionsNeedingAttention">Flag indicating if auto-advancement should only advance to questions needing attention</param>
		/// <param name="advanceToLockedQuestion">
		/// Since I'm using this in both UCQuestionSectionLayover and UCQuestionSectionPopOut,
		/// pass in through configurator settings.
		/// </param>
		/// <returns>The question.</returns>
		public static QuestionSectionInformation.QuestionInformationWithParents SelectAppropriateQuestion(
			QuestionSectionInformation.QuestionInformationWithParents previouslySelectedQuestion,
			List<QuestionSectionInformation> questionSections,
			bool doAutoAdvance,
			string targetDimension,
			bool onlyAdvanceToQuestionsNeedingAttention,
			bool advanceToLockedQuestion) {

			QuestionSectionInformation.QuestionInformationWithParents questionToSelect = null;
			List<QuestionInformation> foundQuestionDifferQuestions = null;
			if (previouslySelectedQuestion != null) {
				// A lookup by identity is only tried when the previous question has a non-empty
				// UniqueIdentifier; otherwise matching falls through to class and text below.
				if (previouslySelectedQuestion.Question.UniqueIdentifier != Guid.Empty) {
					// Double-Conditional here - does UniqueId match, or does the message match
					foreach (QuestionSectionInformation.QuestionInformationWithParents question in QuestionSectionInformation.EnumerateQuestionsWithParents(questionSections)) {
						if (question.DoesQuestionMatch(previouslySelectedQuestion)) {
							questionToSelect = question;
							break;
						}
					}
				} // If no match was found yet, find question in question sections that matches previously selected question.
				if (questionToSelect == null) {
					//Check if previously selected question is question that is in both the dimension and answers sections
					//Differing AssociatedSystem or Position questions will be in the Answers section and Dimension section 
					//and these questions are tied together and should not be individually displayed.
					//They should only be displayed in the opposite section or the section that is not currently being displayed.
					bool checkingForQuestionInDims = QuestionClassStatic.IsWindowGroupDimensionType(previouslySelectedQuestion.Question.QuestionClass) ||
						QuestionClassStatic.IsWindowSetDimensionType(previouslySelectedQuestion.Question.QuestionClass) ||
						previouslySelectedQuestion.Question.QuestionClass == QuestionClass.CommonDimension ||
						previouslySelectedQuestion.Question.QuestionClass == QuestionClass.WindowDimension ||
						previouslySelectedQuestion.Question.QuestionClass == QuestionClass.WindowCommonDimension;
					foreach (QuestionSectionInformation.QuestionInformationWithParents question in QuestionSectionInformation.EnumerateQuestionsWithParents(questionSections)) {
						if (question.Question.QuestionClass == previouslySelectedQuestion.Question.QuestionClass) {
							if (checkingForQuestionInDims) {
								if (question.TopLevelParentSection.SectionType != QuestionSectionType.Dimensions) {
									continue;
								}
								// Windowset dimension questions are matched on text plus windowset
								// name, because several windowsets can share the same question
								// text under one parent section.
								if (QuestionClassStatic.IsWindowSetDimensionType(previouslySelectedQuestion.Question.QuestionClass)) {
									//need to be checking for same window set in addition to same question text
									//put these in if statement because each one is bad in general scheme of things and I don't want huge if
									if (previouslySelectedQuestion.Question.QuestionText != question.Question.QuestionText ||
										previouslySelectedQuestion.Question.Windowset.Name != question.Question.Windowset.Name) {
										continue;
									}
									questionToSelect = question;
									break;
								} else {
									// All other dimension questions are matched on text plus the
									// name of their immediate parent section.
									if (previouslySelectedQuestion.Question.QuestionText != question.Question.QuestionText ||
										previouslySelectedQuestion.ParentSection.SectionName != question.ParentSection.SectionName) {
										continue;
									}
									questionToSelect = question;
									break;
								}

							} else {
								if (previouslySelectedQuestion.Question.QuestionText != question.Question.QuestionText ||
									previouslySelectedQuestion.ParentSection.SectionName != question.ParentSection.SectionName) {
									continue;
								}
								questionToSelect = question;
								break;
							}
						}
					}
				}

				// When the previous question was a differs breakout, the found question is swapped
				// for the sub-question at the same breakout index, so for example index 2 selects
				// SubQuestions[2].
				if (questionToSelect != null && previouslySelectedQuestion.Question.IsDiffersBreakoutQuestion && questionToSelect.Question.SubQuestions != null) {
					//this is the case where we found the previously selected question and it was a differs break out question with a selection of "Differs"
					//we need to find whether the question is in the forms sections and update to the real question being displayed by the user.
					foundQuestionDifferQuestions = questionToSelect.Question.SubQuestions;

					//this replaces the found question in the sections with the correct breakout question.
					if (questionToSelect.Question.SubQuestions.Count > previouslySelectedQuestion.Question.DiffersBreakoutIndex) {
						questionToSelect.Question = questionToSelect.Question.SubQuestions[previouslySelectedQuestion.Question.DiffersBreakoutIndex];
					}
				}
			}

			//if we are supposed to auto-advance, then calculate the next question to auto advance to
			QuestionSectionInformation.QuestionInformationWithParents questionToAutoAdvanceTo = null;
			if (doAutoAdvance) {
				//So we don't find a question to advance to, find our target next, or find the first question in sequence if none are found.
				bool wasAutoAdvanceQuestionFoundViaTarget = false;
				if (!string.IsNullOrEmpty(targetDimension)) {
					//First look at the next section, dimensions is always the last section so no need to check
					if (questionToSelect != null && questionToSelect.TopLevelParentSection.SectionType == QuestionSectionType.Dimensions) {
						foreach (QuestionSectionInformation.QuestionInformationWithParents question in QuestionSectionInformation.EnumerateQuestionsWithParents(questionToSelect.ParentSection)) {
							if (question.Question.Dimension != null && question.Question.Dimension.BackendName == targetDimension) {
								wasAutoAdvanceQuestionFoundViaTarget = true;
								questionToAutoAdvanceTo = question;
								break;
							}
						}
					}

					//we didn't find the question in the next section, look in the last section
					if (!wasAutoAdvanceQuestionFoundViaTarget) {
						// Otherwise the whole Dimensions section is searched; the first question
						// whose dimension backend name matches wins.
						foreach (QuestionSectionInformation.QuestionInformationWithParents question in QuestionSectionInformation.EnumerateQuestionsWithParents(QuestionSectionInformation.GetSection(questionSections, QuestionSectionType.Dimensions))) {
							if (question.Question.Dimension != null && question.Question.Dimension.BackendName == targetDimension) {
								wasAutoAdvanceQuestionFoundViaTarget = true;
								questionToAutoAdvanceTo = question;
								break;
							}
						}
					}
				}

				if (!wasAutoAdvanceQuestionFoundViaTarget) {
					// With nothing previously selected, the search starts from the first
					// stop-worthy question, and product-selection sections are skipped.
					if (questionToSelect == null) {
						//since we aren't doing auto-advance to question in question sections, we have no question in the question sections to use.
						//find the default auto advance question and set it to the question to advance to.
						questionToAutoAdvanceTo = GetFirstAutoAdvanceQuestion(questionSections, false, onlyAdvanceToQuestionsNeedingAttention, advanceToLockedQuestion);
					} else {
						bool foundAnAutoAdvanceQuestionLocally = false;
						if (questionToSelect.Question.IsDiffersBreakoutQuestion && foundQuestionDifferQuestions != null) {
							//this is the case where we selected the Differs question and we are auto-advancing to the next question.
							//we need to be sure we move to the next break out question and then if its the last question in the break out questions, 
							//then we leave and look for the next auto-advance question.
							for (int i = questionToSelect.Question.DiffersBreakoutIndex + 1; i < foundQuestionDifferQuestions.Count; i++) {
								if (!foundQuestionDifferQuestions[i].IsLocked) {
									questionToSelect.Question = foundQuestionDifferQuestions[i];
									questionToAutoAdvanceTo = questionToSelect;
									foundAnAutoAdvanceQuestionLocally = true;
									break;
								}
							}
						}

						if (!foundAnAutoAdvanceQuestionLocally) {
							//we are auto-advancing to the next available question so we need to find the answer we just answered and 
							//grab the next available question after it.
							bool foundAnAutoAdvanceQuestion = false;
							foreach (QuestionSectionInformation.QuestionInformationWithParents question in QuestionSectionInformation.EnumerateQuestionsWithParents(questionSections)) {
								if (!foundAnAutoAdvanceQuestion) {
									// Once we find the question object for the question that was just answered, we can start evaluating qustion objects for auto-advance stop questions
									foundAnAutoAdvanceQuestion = question.Question == questionToSelect.Question;
								} else {
									if (StopAtQuestionForAutoAdvance(question.Question, onlyAdvanceToQuestionsNeedingAttention, advanceToLockedQuestion)) {
										// This will run once - we will skip past any locked questions encountered after the question that was just answered, and advance to the next non-locked question *that needs attention*
										questionToAutoAdvanceTo = question;
										break;
									}
								}
							}
						}
					}
				}
			}

			// When doAutoAdvance is false the matched previous question is returned; otherwise
			// null is returned when no stop-worthy question follows.
			return doAutoAdvance ? questionToAutoAdvanceTo : questionToSelect;
		}

		/// <summary>
		/// This method is used to find the first question that auto-advance should advance to.
		/// </summary>
		/// <param name="questionSections">The sections that we need to look through to find the first question.</param>
		/// <param name="processProductSelection">Has to do with this code when in the ProductSelectionQuestionSection.</param>
		/// <param name="onlyAdvanceToQuestionsNeedingAttention">Indicates whether auto-advance should stop at locked questions.</param>
		/// <param name="advanceToLockedQuestion">Since I'm using this in both UCQuestionSectionLayover and UCQuestionSectionPopOut,
		/// pass in through configurator settings.</param>
		/// <returns>The question object.</returns>
		public static QuestionSectionInformation.QuestionInformationWithParents GetFirstAutoAdvanceQuestion(List<QuestionSectionInformation> questionSections,
			bool processProductSelection = false,
			bool onlyAdvanceToQuestionsNeedingAttention = false,
			bool advanceToLockedQuestion = false) {
			QuestionSectionInformation.QuestionInformationWithParents questionToSelect = null;
			foreach (QuestionSectionInformation section in questionSections) {
				// Product-selection sections take part only when processProductSelection is true;
				// sections are scanned in list order and the first hit ends the search.
				if (section.SectionType != QuestionSectionType.ProductSelection || section.SectionType == QuestionSectionType.ProductSelection && processProductSelection) {
					foreach (QuestionSectionInformation.QuestionInformationWithParents question in QuestionSectionInformation.EnumerateQuestionsWithParents(section)) {
						if (StopAtQuestionForAutoAdvance(question.Question, onlyAdvanceToQuestionsNeedingAttention, advanceToLockedQuestion)) {
							questionToSelect = question;
							break;
						}
					}
				}
				if (questionToSelect != null) {
					break;
				}
			}

			return questionToSelect;
		}

		/// <summary>
		/// Method to determine if a question is stop-worthy for auto-advance.
		/// </summary>
		/// <param name="question">The question information object.</param>
		/// <param name="onlyAdvanceToQuestionsNeedingAttention">Indicates whether auto-advance should stop at locked questions.</param>
		/// <param name="advanceToLockedQuestion">Since I'm using this in both UCQuestionSectionLayover and UCQuestionSectionPopOut,
		/// pass in through configurator settings.</param>
		/// <returns>True if auto-advance should stop at this question.</returns>
		public static bool StopAtQuestionForAutoAdvance(QuestionInformation question, bool onlyAdvanceToQuestionsNeedingAttention, bool advanceToLockedQuestion) {
			// Locked questions are skipped unless advanceToLockedQuestion is set.
			if (!advanceToLockedQuestion && question.IsLocked) {
				return false;
			}
			// When only questions needing attention are wanted, answered questions are skipped
			// unless their stop type is Windows.
			if (onlyAdvanceToQuestionsNeedingAttention && !question.IsUnanswered() && question.StopType != StopTypeEnum.Windows) {
				return false;
			}

			return true;
		}

		/// <summary>
		/// Evaluates structural information for a given question against a collection of sections.
		/// </summary>
		/// <param name="sectionsToSearch">The collection of sections to search.</param>
		/// <param name="questionToFind">The question we are attempting to find.</param>
		/// <returns>The question if found, otherwise null.</returns>
		public static QuestionSectionInformation.QuestionInformationWithParents FindQuestionInSections(List<QuestionSectionInformation> sectionsToSearch, QuestionSectionInformation.QuestionInformationWithParents questionToFind) {
			QuestionSectionInformation.QuestionInformationWithParents foundQuestion = null;
			foreach (QuestionSectionInformation.QuestionInformationWithParents question in
							QuestionSectionInformation.EnumerateQuestionsWithParents(sectionsToSearch)) {
				// A question matches only when parent section, top-level section, text and class
				// all agree; the first such question is returned and null if there is none.
				if (question.ParentSection.SectionName == questionToFind.ParentSection.SectionName &&
					question.TopLevelParentSection.SectionName == questionToFind.TopLevelParentSection.SectionName &&
					question.Question.QuestionText == questionToFind.Question.QuestionText &&
					question.Question.QuestionClass == questionToFind.Question.QuestionClass) {
					//re-adding this qualifier created country+electric opening defaulting to hinged-left DEF1008720
					foundQuestion = question;
					break;
				}
			}

			return foundQuestion;
		}

		/// <summary>
		/// Methodt to get the key/string value that identifies an answer
		/// </summary>
		/// <param name="answer">The AnswerTag</param>
		/// <returns>The key/string value that identifies the answer.</returns>
		public static string GetAnswerIdentifier(AnswerTag answer) {

			string result = string.Empty;

			// The checks run in a fixed order and the first populated field decides the
			// identifier; an answer with none of them yields an empty string.
			if (answer.ProductTreeImageKind.HasValue) {
				if (answer.ProductTreeImageKind.Value == ProductTreeImageType.Image) {
					// For image-kind product tree answers IntID must have a value, or reading
					// .Value throws.
					result = answer.IntID.Value.ToString();
				} else {
					result = answer.TreeNode.UniqueID.ToString();
				}
			} else if (answer.Answer != null) {
				result = answer.Answer.ID.ToString();
			} else if (answer.GrilleApp != null) {
				result = answer.GrilleApp.GAI.ToString();
			} else if (answer.GrillePattern != null) {
				result = answer.GrillePattern.GPI.ToString();
			} else if (answer.GrowSize != null) {
				// Boolean answers map true to "1" and false to "2".
				result = answer.GrowSize.Value ? "1" : "2";
			} else if (answer.FacingType != null) {
				// Facing values are shifted up by one, so enum value 0 becomes "1".
				result = ((Convert.ToInt32(answer.FacingType.Value) + 1)).ToString();
			} else if (answer.MullMirror != null) {
				result = ((Convert.ToInt32(answer.MullMirror.Value))).ToString();
			} else if (answer.StackingType != null) {
				result = ((Convert.ToInt32(answer.StackingType.Value))).ToString();
			} else if (answer.HardcodedTrueFalseAnswer != null) {
				result = answer.HardcodedTrueFalseAnswer.Value ? "1" : "2";
			} else if (answer.MullType != null) {
				//NOTE: 
				//MullType is an enum that starts with unknown first
				//MullTypeEnum.Unknown = 0, //Unknown is essentially none
				//MullTypeEnum.Mull = 1,
				//MullTypeEnum.Post = 2,
				//MullTypeEnum.None = 3
				//since CONSTANTS starts with None first, we need to adjust the answer by one
				result = ((Convert.ToInt32(answer.MullType.Value) + 1)).ToString();
			} else if (answer.MullOption != null) {
				result = answer.MullOption.MullID.ToString();
			} else if (answer.MullValue != null) {
				result = answer.MullValue.ID.ToString();
			} else if (answer.ExtensibleMullAnswer != null) {
				result = answer.ExtensibleMullAnswer.IntID.ToString();
			} else if (answer.IsCustomMullValue) {
				// The ID of the answer node is hardcoded in the database.
				// The node may not exist if the site database does not contain any mull values
				// that have the IsCustom property set to true.
				result = IS_CUSTOM_MULL_VALUE_ANSWER.ToString();
			}

			return result;
		}

		#region Areas that DictationFunctions can use
		// Section marked for use by Dictation Functions - Begin

		/// <summary>
		/// Returns the information whether the question being processed has its answer being defaulted or not in context of this session, takes configuration and security settings into account.
		/// Note that if the site does not prohibit defaulted icon programatically, then no check for security is required.
		/// It also respects the "different" state.
		/// If the answer has changed in this session as well, returns false.
		/// </summary>
		/// <param name="questionInfo">Information about a question.</param>
		/// <param name="appObject">The configurator's main app object</param>
		/// <returns>True if the question's answer is defaulted.</returns>
		public static bool IsAnswerToQuestionDefaultedWithConfigurationAndSecuritySettingsCheck(QuestionInformation questionInfo, ConfiguratorAppObject appObject) {
			if (appObject == null) {
				throw new ArgumentNullException("appObject");
			}

			if (appObject.AppConfig == null) {
				throw new ArgumentNullException("appConfig");
			}

			if (questionInfo == null) {
				throw new ArgumentNullException("questionInfo");
			}

			// The configuration switch is checked first, and then a user holding the
			// DisableDefaultIcon right also suppresses the defaulted flag; when there is no user,
			// only the configuration switch applies.
			if (appObject.AppConfig.DisableDefaultIcon) {
				return false;
			}

			if (appObject.User != null && appObject.User.ValidateSecurity("DisableDefaultIcon")) {
				return false;
			}

			return IsAnswerToQuestionDefaulted(questionInfo);

		}

		/// <summary>
		/// Returns the information whether the question being processed has its answer being defaulted or not in context of this session.
		/// It also respects the "different" state.
		/// If the answer has changed in this session as well, returns false.
		/// </summary>
		/// <param name="questionInfo">Information about a question.</param>
		/// <returns>True if the question's answer is defaulted.</returns>
		private static bool IsAnswerToQuestionDefaulted(QuestionInformation questionInfo) {
			//If the question is in the "different" state, then we return false.
			//The "different" state is an internal state that any set of questions can be found in.
			//IsUnanswered is also concerned with the "Differs" state.
			if (questionInfo.AnswerText == Resources.Strings.AnswersDiffer) {
				return false;
			}
			if (questionInfo.IsUnanswered()) {
				return false;
			}
			if (questionInfo.IsLocked) {
				return false;
			}

			// Each question class reads its answered-by value from its own source; for grille and
			// mull classes only the first target window or first mull is looked at, and a missing
			// source means not defaulted.
			switch (questionInfo.QuestionClass) {
				case QuestionClass.WindowGroupDimension:
				case QuestionClass.WindowSetDimension:
				case QuestionClass.WindowDimension:
				case QuestionClass.WindowCommonDimension:
				case QuestionClass.CommonDimension:
					if (questionInfo.Dimension == null) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.Dimension.AnsweredBy);
				case QuestionClass.WindowQuestion:
				case QuestionClass.WindowCommonQuestion:
				case QuestionClass.WindowGrilleTypeQuestion:
				case QuestionClass.WindowGrillePatternQuestion:
				case QuestionClass.CommonQuestion:
				case QuestionClass.CommonGrilleTypeQuestion:
				case QuestionClass.CommonGrillePatternQuestion:
				case QuestionClass.WrappingQuestion:
					if (questionInfo.Question == null) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.Question.AnsweredBy);
				case QuestionClass.WindowGrilleType:
				case QuestionClass.CommonGrilleType:
					if (questionInfo.TargetWindows == null || questionInfo.TargetWindows.Count == 0) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.TargetWindows[0].GrilleAppAnsweredBy);
				case QuestionClass.WindowGrillePattern:
				case QuestionClass.CommonGrillePattern:
					if (questionInfo.TargetWindows == null || questionInfo.TargetWindows.Count == 0) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.TargetWindows[0].GrillePatternAnsweredBy);
				case QuestionClass.WindowSetFacing:
					if (questionInfo.Windowset == null) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.Windowset.FacingAnsweredBy);
				case QuestionClass.MullExtensibleQuestion:
					if (questionInfo.ExtensibleMullQuestion == null) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.ExtensibleMullQuestion.AnsweredBy);
				case QuestionClass.MullType:
					if (questionInfo.SourceMulls == null || questionInfo.SourceMulls.Count == 0) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.SourceMulls[0].MullTypeAnsweredBy);
				case QuestionClass.MullOption:
					if (questionInfo.SourceMulls == null || questionInfo.SourceMulls.Count == 0) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.SourceMulls[0].MullOptionAnsweredBy);
				case QuestionClass.MullValue:
				case QuestionClass.MullCustomValue:
					if (questionInfo.SourceMulls == null || questionInfo.SourceMulls.Count == 0) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.SourceMulls[0].MullValueAnsweredBy);
				case QuestionClass.MullMirror:
					if (questionInfo.SourceMulls == null || questionInfo.SourceMulls.Count == 0) {
						return false;
					}
					return IsAnswerDefaultedBasedOnAnsweredBy(questionInfo.SourceMulls[0].MullMirrorAnsweredBy);
				default:
					break;
			}

			// Classes not listed above are never reported as defaulted.
			return false;
		}

		/// <summary>
		/// Performs a check based on the <paramref name="answeredBy"/> parameter to see if
		/// the answer is being defaulted.
		/// </summary>
		/// <param name="answeredBy">Indicates who answered the question</param>
		/// <returns>True if the answer is defaulted,false otherwise.</returns>
		/// <seealso cref="AnsweredBy"/>
		private static bool IsAnswerDefaultedBasedOnAnsweredBy(AnsweredBy answeredBy) {
			// Product defaults, filter defaults and engineering rules count as defaulted; any
			// other answered-by value, including a user answer, does not.
			return answeredBy == AnsweredBy.ProductDefault || answeredBy == AnsweredBy.FilterDefault || answeredBy == AnsweredBy.EngineeringRule;
		}

		// Section marked for use by Dictation Functions - End
		#endregion
	}
}
