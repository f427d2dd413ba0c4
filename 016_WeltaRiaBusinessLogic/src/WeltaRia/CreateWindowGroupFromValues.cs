/*
 * Builds a configured window group from import data by driving a ConfigurationSession. The first
 * imported windowset starts the session, and each later one is mulled onto windowsets already
 * created. After each successful creation, that windowset's question groups are answered, first at
 * windowset level and then per unit. ImportUnitMapping is the shared state that ties import IDs to
 * the created windowsets and windows, so mulling targets and per-unit questions can find the
 * objects they refer to. Each answer passes through group fallback handling, the per-question
 * apply-type rules, a search for the session question by class and name, and a search for the
 * answer by value; top-level question groups are applied last, with no unit selected.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

using WeltaRia.BusinessLogic;
using WeltaRia.Data;


namespace WeltaRia {
	public static class CreateWindowGroupFromValues {
		/// <summary>
		/// Maps import IDs to the session objects created for them: windowsets by windowset import
		/// ID and windows by unit import ID. Both keys must be unique across the whole import,
		/// because Dictionary.Add throws on a repeated key.
		/// </summary>
		private class ImportUnitMapping {
			private Dictionary<string, AWindow> _windows;
			private Dictionary<string, AWindowset> _windowsets;
			public ImportUnitMapping() {
				_windows = new Dictionary<string, AWindow>();
				_windowsets = new Dictionary<string, AWindowset>();
			}

			public IReadOnlyDictionary<string, AWindow> Windows {
				get {
					return _windows;
				}
			}
			public IReadOnlyDictionary<string, AWindowset> Windowsets {
				get {
					return _windowsets;
				}
			}

			/// <summary>
			/// Must be called right after the windowset exists in the session, since its units are
			/// resolved by position in its Windows list.
			/// </summary>
			public void AddWindowset(FENMEROImportWindowset source, AWindowset windowset) {
				_windowsets.Add(source.ID, windowset);

				foreach (var unit in source.Units) {
					// IntegerID is one-based: IntegerID 1 maps to Windows[0] and IntegerID 3 to
					// Windows[2]. An IntegerID of 0, or one above the window count, throws
					// ArgumentOutOfRangeException.
					_windows.Add(unit.ID, windowset.Windows[unit.IntegerID - 1]);
				}
			}

			/// <summary>
			/// Empties both maps once the whole import has been applied.
			/// </summary>
			public void Clear() {      
				_windows.Clear();
				_windowsets.Clear();

			}
		}

		/// <summary>
		/// Processes windowsets in import order, so a windowset's mulling targets must appear
		/// earlier in the list to be found in the mapping. Throws if the first windowset cannot
		/// start the session; failures on later windowsets are only logged, and their questions are
		/// skipped. Returns the session's window group.
		/// </summary>
		public static AWindowGroup CreateWindowGroupFromNameValues(FENMEROImport nameValues, ConfigurationSessionParameters configInfo, Data.IAppDataAccess oBrandDA, FENMEROUnitImportLog logger) {
			logger.AddMessage(() => "==Starting creation of configuration==");

			var session = new ConfigurationSession(configInfo, ConfigurationSessionContexts.NewLine);

			// Lives for this call only and is passed to every helper below.
			ImportUnitMapping importMapping = new ImportUnitMapping();

            foreach (var windowset in nameValues.Windowsets)
            {
				var didMullOperationOccur = false;

				logger.AddMessage(() => $"Processing windowset {windowset.ShortString()}");

				// An empty mapping means no windowset has been created yet, so this one starts the
				// session instead of being mulled. After the first pass the mapping is never empty
				// again, because a failure here throws.
				if (importMapping.Windowsets.Count == 0)
                {
                    // Any return other than NoError aborts the whole import with an exception.
                    var result = session.TryInitiateSessionFromWindowSetID((int)windowset.WindowSetID, configInfo.MainDataAccess.CurrentBrandID, InitiateSessionFromWindowSetWhenToEnterConfigurationMode.NoUnansweredLayoutQuestions, false, windowset.NumberWide);
                    if (result != InitiateSessionFromWindowSetIDResult.NoError)
                    {
						throw new Exception(string.Format("Failed to create the windowset using ID {0} and number wide {1} the return code was {2}", windowset.WindowSetID.Value, windowset.NumberWide, result));
                    }

					if (session.WindowGroup.WindowSets.Count == 0)
                    {
						throw new Exception(string.Format("Failed to create the windowset using ID {0} and number wide {1}. No windowset was created.", windowset.WindowSetID.Value, windowset.NumberWide));
					}
					// The session's first windowset is the one just created, so the import units
					// are mapped onto its windows.
					importMapping.AddWindowset(windowset, session.WindowGroup.WindowSets[0]);
					didMullOperationOccur = true;
                }
				else
                {
					// do what we are we always do for all subsequent windows and mulls
					session.ChangeSpecifiedUnitSelectionState(Guid.Empty, SelectionChangeType.RemoveAll); // remove anything that is removable

					// A false result leaves this windowset out of the mapping. Later windowsets
					// that name it as a mulling target will not find it, and its questions are not
					// applied.
					didMullOperationOccur = MullWindowSet(windowset, session, importMapping, logger, oBrandDA);
				}

                // apply questions
				if (didMullOperationOccur)
                {
					// Questions are applied only to windowsets that now exist in the mapping,
					// since per-unit questions look up their window by unit ID.
					ApplyQuestions(windowset, logger, session, importMapping);
				}
            }

			// Clears any unit selection left by the loop before the top-level groups are matched.
			session.ChangeSpecifiedUnitSelectionState(Guid.Empty, SelectionChangeType.RemoveAll); // remove anything that is removable

			if (nameValues.QuestionGroups.Count > 0) {
				// Top-level groups are logged with an empty id and applied as non-sub-unit
				// questions, so the window mapping is not consulted for them.
				ApplyQuestions(nameValues.QuestionGroups, String.Empty, logger, session, importMapping, false);
			}

			importMapping.Clear();

			return session.WindowGroup;
		}

        /// <summary>
        /// Windowset-level groups are applied before the groups of each unit, in unit order; only
        /// the unit pass selects a single window per question.
        /// </summary>
        private static void ApplyQuestions(FENMEROImportWindowset windowset, FENMEROUnitImportLog logger, ConfigurationSession session, ImportUnitMapping importMapping) {
			logger.AddMessage(() => "Applying questions");

			ApplyQuestions(windowset.QuestionGroups, windowset.ID, logger, session, importMapping, false);

			foreach (var unit in windowset.Units) {
				ApplyQuestions(unit.QuestionGroups, unit.ID, logger, session, importMapping, true);
			}
        }

        /// <summary>
        /// Walks the groups in order, applying each at most once. A group flagged AddedAsFallback
        /// is skipped in this pass and is only reached as another group's fallback. When a group
        /// with UseFallbackOnFailure applies no question and its named fallback exists, the
        /// fallback runs instead; a fallback's own fallback is not followed. Example: with groups A
        /// (fallback B) and B, if A applies nothing then B runs and is recorded, so the loop skips
        /// B when it reaches it.
        /// </summary>
        private static void ApplyQuestions(FENMEROImportQuestionGroups groups, string id, FENMEROUnitImportLog logger, ConfigurationSession session, ImportUnitMapping importMapping, bool subUnit)
        {
			logger.AddMessage(() => "Applying questions for " + id);
			HashSet<string> appliedQuestionIds = new HashSet<string>();
			// Holds processed groups, fallbacks included, so that none is applied twice in one
			// call.
			HashSet<FENMEROImportQuestionGroup> groupsUsed = new HashSet<FENMEROImportQuestionGroup>();

			foreach (var group in groups)
            {
				if (groupsUsed.Contains(group) == false && group.AddedAsFallback == false)
                {
					int questionsApplied = 0;

					logger.AddMessage(() => "Processing group " + group.Name);
					appliedQuestionIds.Clear(); // the parent IDs are only valid within the group

					ApplyQuestionGroup(group, appliedQuestionIds, id, subUnit, session, importMapping, logger, out questionsApplied);

					// if the group was not successful, and there was a fallback defined, apply the fallback. In this file format we don't allow nested fallbacks
					if (group.UseFallbackOnFailure && questionsApplied == 0 && groups.GetGroup(group.NameOfFallbackGroup) != null)
					{
						logger.AddMessage(() => "Processing group " + group.Name + " failed; however, a fallback group " + groups.GetGroup(group.NameOfFallbackGroup).Name + " was set and will be processed instead");
						// The fallback reuses the set of applied IDs, which is empty here: IDs are
						// added only for applied questions, and none was applied.
						ApplyQuestionGroup(groups.GetGroup(group.NameOfFallbackGroup), appliedQuestionIds, id, subUnit, session, importMapping, logger, out questionsApplied);
						groupsUsed.Add(groups.GetGroup(group.NameOfFallbackGroup));
					}

					groupsUsed.Add(group);
				}
			}
        }

		/// <summary>
		/// Adds this windowset to the group by mulling it against windowsets already created.
		/// Returns true only when the mulling workflow succeeds and the new windowset is registered
		/// in the mapping. A disabled AddUnit action or an invalid site selection is logged; the
		/// other failures return false without a message.
		/// </summary>
		private static bool MullWindowSet(FENMEROImportWindowset windowset, ConfigurationSession session, ImportUnitMapping importMapping, FENMEROUnitImportLog logger, IAppDataAccess oBrandDA) {
			// AddUnit must be among the allowed mulling actions, otherwise nothing is mulled.
			if(session.DetermineAllowedMullingActions(true).Contains(MullingActions.AddUnit)) {
				// Calling with an empty site list returns the available mulling sites. SelectSites
				// picks positions in that list, and the second call validates them.
				var results = session.MullingSiteSelection(MullingActions.AddUnit, new List<int>(), null, null);

				var sites = SelectSites(results, windowset, importMapping);
				results = session.MullingSiteSelection(MullingActions.AddUnit, sites, null, null);

				if (results.IsSelectionValid) {
					// The count before mulling is the index the new windowset is read from after
					// the workflow. For example, with 2 windowsets before mulling, the new one is
					// read from WindowSets[2].
					var numberOfWindowsetsBeforeMulling = session.WindowGroup.WindowSets.Count;

					// create the windowset
					var windowsetInfo = session.RetrieveChosenWindowsetObject((int)windowset.WindowSetID, session.WindowGroup.DataAccess.CurrentBrandID, session.WindowGroup, false, false);

					// A windowset that is not accessible in the session's tree is not mulled.
					if(session.WindowsetIsAccessibleInTree(windowsetInfo)) {
						MullingSiteList mullingSites = new MullingSiteList(results.SelectedItems);
						// NumberWide is passed here just as when the first windowset was created.
						if (session.PerformMullingWorkflowForNewWindowset(mullingSites, windowsetInfo, windowset.NumberWide, true)) {

							importMapping.AddWindowset(windowset, session.WindowGroup.WindowSets[numberOfWindowsetsBeforeMulling]);

							return true;
						} else {
							return false;
						}

						// no need to apply questions as that is handled later
					}
					else {
						return false;
					}
				} else {
					logger.AddMessage(() => "Mulling locations are not valid. " + results.InvalidSelectionMessage);
				}
			} else {
				logger.AddMessage(() => "Failed to mull windowset " + windowset.ID + " - the configurator session indicating that mulling is disabled");
			}

			return false;
		}

		/// <summary>
		/// Turns the import's mulling rules into positions in sites.AvailableItems. Each rule's
		/// target import IDs are resolved through the mapping; unknown or null entries are ignored,
		/// and a rule with none resolved adds nothing. Every available site on the rule's
		/// TargetSide whose windowset is a target is then taken, each position at most once.
		/// Example: sites [ws1 Left, ws1 Right, ws2 Right] and a rule for ws1 on Right give [1]; a
		/// second rule for ws1 and ws2 on Right adds only 2.
		/// </summary>
		private static List<int> SelectSites(ConfigurationSession.ItemSelectionResults<MullingSite> sites, FENMEROImportWindowset windowset, ImportUnitMapping importMapping) {
			List<int> availableSites = new List<int>();

			foreach (var mulling in windowset.Mulling) {
				List<AWindowset> windowsets = new List<AWindowset>();

				foreach (var ID in mulling.TargetIDs) {
					AWindowset windowsetAsset;
					if (importMapping.Windowsets.TryGetValue(ID, out windowsetAsset) && windowsetAsset != null) {
						windowsets.Add(windowsetAsset);
					}
				}

				if (windowsets.Count > 0) {
					int x = 0;

					foreach (var available in sites.AvailableItems) {
						// x counts every available site, matched or not, so it stays equal to the
						// site's position in AvailableItems.
						if (available.Side == mulling.TargetSide && windowsets.Contains(available.WindowSet) && !availableSites.Contains(x)) {
							availableSites.Add(x);
						}
						x++;
					}
				}
			}

			return availableSites;
		}

		/// <summary>
		/// Applies a group's questions in order and reports how many succeeded. The running count
		/// tells ApplyQuestion whether an OnlyOne question may still run, and appliedIds lets later
		/// questions in the group depend on earlier ones.
		/// </summary>
		private static void ApplyQuestionGroup(FENMEROImportQuestionGroup group, HashSet<string> appliedIds, string id, bool isSubUnit, ConfigurationSession session, ImportUnitMapping importMapping, FENMEROUnitImportLog logger, out int appliedQuestionCount) {
			appliedQuestionCount = 0;

			foreach (var question in group.Questions) {
				if (ApplyQuestion(logger, question, appliedQuestionCount > 0, appliedIds, id, isSubUnit, session, importMapping)) {
					appliedQuestionCount++;
				}
			}
        }

        /// <summary>
        /// Decides from ApplyType whether to try the question, then records the ID of a successful
        /// question so that OnlyIfParentDid children can run. An ApplyType without a case here
        /// leaves the result false.
        /// </summary>
        private static bool ApplyQuestion(FENMEROUnitImportLog logger, FENMEROImportQuestion question, bool haveAppliedOneQuestion, HashSet<string> appliedIds, string ID, bool isSubUnit, ConfigurationSession session, ImportUnitMapping importMapping) {
			var result = false;

			switch(question.ApplyType) {

				case FENMEROImportApplyValueTypes.Always:
					logger.AddMessage(() => "We will attempt to process question " + question.ToLongString() + " because the apply type is always");

					result = ApplyQuestion(ID, isSubUnit, question, session, importMapping, logger);
					break;

				case FENMEROImportApplyValueTypes.OnlyOne:
					// Any earlier success in the group blocks this question, whatever apply type
					// that earlier question had.
					if(!haveAppliedOneQuestion) {
						logger.AddMessage(() => "We will attempt to process question " + question.ToLongString() + " because no other question has been applied");

						result = ApplyQuestion(ID, isSubUnit, question, session, importMapping, logger);
					} else {
						logger.AddMessage(() => "We will NOT attempt to process question " + question.ToLongString() + " because a previous question in this group was already applied");
					}
					break;

				// The parent must have been applied earlier in the same group, because the ID set
				// is cleared per group and questions run in list order; a parent placed later in
				// the list never counts.
				case FENMEROImportApplyValueTypes.OnlyIfParentDid:
					{
						if(string.IsNullOrEmpty(question.ParentID)) {
							logger.AddMessage(() => "We will NOT attempt to process question " + question.ToLongString() + " because it is set to only process if a parent did, but the parent id is not set");
						} else if(!string.IsNullOrEmpty(question.ParentID) && !appliedIds.Contains(question.ParentID)) {
							logger.AddMessage(() => "We will NOT attempt to process question " + question.ToLongString() + " because its parent output rule " + question.ParentID + " did not execute");
						} else {
							logger.AddMessage(() => "We will attempt to process question " + question.ToLongString() + " because the parent was processed");
						}

						if (string.IsNullOrEmpty(question.ParentID) == false && appliedIds.Contains(question.ParentID))
                        {
							result = ApplyQuestion(ID, isSubUnit, question, session, importMapping, logger);
						} else if (string.IsNullOrEmpty(question.ParentID))
                        {
							result = ApplyQuestion(ID, isSubUnit, question, session, importMapping, logger);
						}
					}

					break;
			}

			// A question with no ID can be applied but can never act as a parent.
			if(result && !string.IsNullOrEmpty(question.ID)) {
				appliedIds.Add(question.ID);
			}

			return result;
		}

		/// <summary>
		/// Finds the session question and applies the import value to it. Locked questions are left
		/// unchanged and count as not applied. Text-box questions take the raw value, and other
		/// questions need a matching answer tag.
		/// </summary>
		private static bool ApplyQuestion(string id, bool isSubInit, FENMEROImportQuestion inputQuestion, ConfigurationSession session, ImportUnitMapping mapping, FENMEROUnitImportLog logger) {
			bool result = false;

			QuestionInformation question;

			if(!isSubInit) {
				question = FindQuestion(inputQuestion, session, false, logger);
            } else {
				// Replace makes this unit's window the only selected unit before the search.
				// mapping.Windows throws KeyNotFoundException for a unit ID that was never mapped.
				session.ChangeSpecifiedUnitSelectionState(mapping.Windows[id].ID, SelectionChangeType.Replace);
				question = FindQuestion(inputQuestion, session, true, logger);
			}

			if(question != null) {
				logger.AddMessage(() => "found question " + inputQuestion.ToLongString() + ". Display name is " + question.QuestionText);
				if (question.IsLocked)
				{
					logger.AddMessage(() => question.QuestionText + " is locked and will not be changed");
				}
				else if (question.EnteredViaTextBox)   //Sends a string of text typed by end-user; used for UI_Text or similar question types
				{
					// The import's QuestionValue is sent unchanged as the typed text.
					result = session.ApplyTextAnswer(question, inputQuestion.QuestionValue);
					if (result)
					{
						logger.AddMessage(() => "Applied question " + inputQuestion.ToLongString() + " via session API");
					}
					else
					{
						logger.AddMessage(() => "Failed to apply question " + inputQuestion.ToLongString() + " via session API");
					}
				}
				else
				{
					var answer = FindAnswer(question, inputQuestion, session, logger);
					if (answer != null)
					{
						logger.AddMessage(() => "found answer for " + inputQuestion.ToLongString() + ". Display name is " + answer.AnswerText);
						// ApplyMultichoiceAnswer returns null on success, so any returned object
						// counts as a failure.
						result = session.ApplyMultichoiceAnswer(question, answer, false) == null;
						if (result)
						{
							logger.AddMessage(() => "Applied question " + inputQuestion.ToLongString() + " via session API");
						}
						else
						{
							logger.AddMessage(() => "Failed to apply question " + inputQuestion.ToLongString() + " via session API");
						}
					}
					else
					{
						logger.AddMessage(() => "Failed to find answer for question " + inputQuestion.ToLongString());
					}
				}
				// Drops the unit selection made above once a found question has been handled.
				if (isSubInit) {
					session.ChangeSpecifiedUnitSelectionState(Guid.Empty, SelectionChangeType.RemoveAll);
				}
			} else {
				logger.AddMessage(() => "Failed to find question " + inputQuestion.ToLongString());
			}

			return result;
		}

		/// <summary>
		/// Returns the first answer tag whose class-specific value matches the import's
		/// QuestionValue, or null. The best match reported by the session is never used as a
		/// default. Classes without a case below, such as MullCustomValue or RoomComment, find no
		/// answer here.
		/// </summary>
		private static AnswerTag FindAnswer(QuestionInformation question, FENMEROImportQuestion inputQuestion, ConfigurationSession session, FENMEROUnitImportLog logger) {
			AnswerTag bestMatchTag;
			foreach (var oNextAnswer in session.GetAnswerTagsForQuestion(question, false, false, out bestMatchTag))
			{
				// The question class is the same on every pass; the switch only chooses which
				// field of the tag is compared.
				switch (question.QuestionClass)
				{
					case QuestionClass.WindowGroupDimension:
					case QuestionClass.WindowGroupTipToTipMeasurementEntryType:
					case QuestionClass.WindowGroupTipToTipDimension:
					case QuestionClass.WindowSetDimension:
					case QuestionClass.WindowSetTipToTipMeasurementEntryType:
					case QuestionClass.WindowSetTipToTipDimension:
					case QuestionClass.WindowQuestion:
					case QuestionClass.WindowDimension:
					case QuestionClass.WindowGrilleTypeQuestion:
					case QuestionClass.WindowGrillePatternQuestion:
					case QuestionClass.CommonQuestion:
					case QuestionClass.CommonGrilleTypeQuestion:
					case QuestionClass.CommonGrillePatternQuestion:
					case QuestionClass.CommonDimension:
					case QuestionClass.LayoutQuestion:
					case QuestionClass.WrappingQuestion:
						// Compared on the answer's backend name, using the import's matching mode.
						if (oNextAnswer.Answer != null && BusinessLogicLineImport.StringMatches(oNextAnswer.Answer.BackendName, inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching))
						{
							logger.AddMessage(() => $"Name Matched: [{oNextAnswer.Answer.BackendName}] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}
						break;

                    case QuestionClass.MullExtensibleQuestion:
						if(oNextAnswer.ExtensibleMullAnswer != null && BusinessLogicLineImport.StringMatches(oNextAnswer.ExtensibleMullAnswer.BackendName, inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching)) {
							logger.AddMessage(() => $"Name Matched: [{oNextAnswer.ExtensibleMullAnswer}] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}
						break;

					case QuestionClass.WindowGrillePattern:
					case QuestionClass.CommonGrillePattern:
						if (oNextAnswer.GrillePattern != null)
						{
							// The numeric GPI is tried before the backend name, so a value that
							// matches a GPI selects by ID.
							if (BusinessLogicLineImport.StringMatches(oNextAnswer.GrillePattern.GPI.ToString(), inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching))
							{
								logger.AddMessage(() => $"Name Matched: [{oNextAnswer.GrillePattern.GPI.ToString()}] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
								bestMatchTag = oNextAnswer;
								return bestMatchTag;
							}
						}

						if (oNextAnswer.GrillePattern != null && BusinessLogicLineImport.StringMatches(oNextAnswer.GrillePattern.BackendName, inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching))
						{
							logger.AddMessage(() => $"Name Matched: [{oNextAnswer.GrillePattern.BackendName}] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}
						break;

					case QuestionClass.WindowGrilleType:
					case QuestionClass.CommonGrilleType:
						if (oNextAnswer.GrilleApp != null)
						{
							// As with patterns, GAI is tried before the display name.
							if (BusinessLogicLineImport.StringMatches(oNextAnswer.GrilleApp.GAI.ToString(), inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching))
							{
								logger.AddMessage(() => $"Name Matched: [{oNextAnswer.GrilleApp.GAI.ToString()}] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
								bestMatchTag = oNextAnswer;
								return bestMatchTag;
							}
						}

						if (oNextAnswer.GrilleApp != null && BusinessLogicLineImport.StringMatches(oNextAnswer.GrilleApp.DisplayName, inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching))
						{
							logger.AddMessage(() => $"Name Matched: [{oNextAnswer.GrilleApp.DisplayName}] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}

						break;
					case QuestionClass.MullValue:
						if (oNextAnswer.MullValue != null && BusinessLogicLineImport.StringMatches(oNextAnswer.MullValue.BackendName, inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching))
						{
							logger.AddMessage(() => $"Name Matched: [{oNextAnswer.MullValue.BackendName}] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}
						break;
					case QuestionClass.MullType:
						// After parsing, enum values are compared exactly, so
						// QuestionValueMatching is ignored. Enum.TryParse is case-sensitive here
						// and also accepts a numeric string. The same holds for MullMirror and the
						// facing classes.
						if (oNextAnswer.MullType.HasValue && Enum.TryParse(inputQuestion.QuestionValue, out MullTypes parseMullTypeResult) && parseMullTypeResult == oNextAnswer.MullType.Value)
						{
							logger.AddMessage(() => $"MullType Matched: [{oNextAnswer.MullType.Value}] matched on [{inputQuestion.QuestionValue}]");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}
						break;
					case QuestionClass.MullMirror:
						if (oNextAnswer.MullMirror.HasValue && Enum.TryParse(inputQuestion.QuestionValue, out CommonMirrorAnswer parseMullMirrorResult) && parseMullMirrorResult == oNextAnswer.MullMirror.Value)
						{
							logger.AddMessage(() => $"MullMirror Matched: [{oNextAnswer.MullMirror.Value}] matched on [{inputQuestion.QuestionValue}]");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}
						break;

					case QuestionClass.IsSpecialOrder:
						if (BusinessLogicLineImport.StringMatches(oNextAnswer.AnswerText, inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching))
						{
							logger.AddMessage(() => $"Name Matched: [{oNextAnswer.AnswerText}] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}
						break;
					case QuestionClass.WindowFacing:
					case QuestionClass.WindowSetFacing:
						if(oNextAnswer.FacingType.HasValue && Enum.TryParse(inputQuestion.QuestionValue, out FacingTypes parsedFacingResult) && parsedFacingResult == oNextAnswer.FacingType) {
							logger.AddMessage(() => $"FacingType Matched: [{oNextAnswer.FacingType.Value}] matched on [{inputQuestion.QuestionValue}]");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}
						break;
					// IntID is tried before the tree node ID, and a match on IntID is not logged.
					case QuestionClass.WindowTreeNode:
						if(oNextAnswer.IntID.HasValue) {
							if(BusinessLogicLineImport.StringMatches(oNextAnswer.IntID.Value.ToString(), inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching)) {
								bestMatchTag = oNextAnswer;
								return bestMatchTag;
							}
						}

						if(BusinessLogicLineImport.StringMatches(oNextAnswer.TreeNode.ID.ToString(), inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching)) {
							logger.AddMessage(() => $"Name Matched: {oNextAnswer.TreeNode.ID.ToString()} matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
							bestMatchTag = oNextAnswer;
							return bestMatchTag;
						}

						break;

					case QuestionClass.WindowGroupSizing:
					case QuestionClass.WindowSetSizing:

						// Sizing answers carry only a flag, so the import names them by fixed
						// texts: GrowSize true matches "Grow as needed", false matches "Keep
						// Size", and a tag without GrowSize never matches.
						if(oNextAnswer.GrowSize.HasValue && oNextAnswer.GrowSize.Value) {
							if(BusinessLogicLineImport.StringMatches("Grow as needed", inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching)) {
								logger.AddMessage(() => $"Name Matched: [Grow as needed] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
								bestMatchTag = oNextAnswer;
								return bestMatchTag;
							}
						} else if (oNextAnswer.GrowSize.HasValue && oNextAnswer.GrowSize.Value == false)
						{
							if (BusinessLogicLineImport.StringMatches("Keep Size", inputQuestion.QuestionValue, inputQuestion.QuestionValueMatching))
							{
								logger.AddMessage(() => $"Name Matched: [Keep Size] matched on [{inputQuestion.QuestionValue}] using match type of {inputQuestion.QuestionValueMatching}");
								bestMatchTag = oNextAnswer;
								return bestMatchTag;
							}
						}

						break;
				}
			}

			return null;
		}

		/// <summary>
		/// Finds the session question the import question refers to. The import's classes are tried
		/// in their listed order; for each class, every section and its questions are scanned in
		/// session order, and the first hit wins. Throws if the import lists NotSet. Throws
		/// NotImplementedException when a listed class without a case below meets a session
		/// question of that class. Returns null when nothing matches.
		/// </summary>
		private static QuestionInformation FindQuestion(FENMEROImportQuestion inputQuestion, ConfigurationSession session, bool forSubUnit, FENMEROUnitImportLog logger) {
			if(inputQuestion.QuestionClass.Contains(QuestionClass.NotSet)) {
				throw new Exception("[" + inputQuestion.ToLongString() + "] The question class is not set and so we don't know where to look for this question. Check your setup");
			}

			foreach(var questionClass in inputQuestion.QuestionClass) {
				foreach(var section in session.QuestionSections) {
					foreach(var question in section.EnumerateQuestions(true, forSubUnit)) {
						if(question.QuestionClass == questionClass) {
							// Skips the question when the import names a section type that differs
							// from this section's; a null SectionType accepts every section.
							if(inputQuestion.SectionType != null && (inputQuestion.SectionType == null || inputQuestion.SectionType != section.SectionType)) {
								continue;
							}

							switch(question.QuestionClass) {
								// Matches if QuestionName equals the current answer's IntID, the
								// current answer's tree node ID, or the ID of any node the
								// question offers.
								case QuestionClass.WindowTreeNode:
									{
										if(question.AnswerIntID.HasValue) {
											if(BusinessLogicLineImport.StringMatches(question.AnswerIntID.Value.ToString(), inputQuestion.QuestionName, inputQuestion.QuestionNameMatching)) {
												return question;
											}
										}

										if(question.AnswerTreeNode != null) {
											if(BusinessLogicLineImport.StringMatches(question.AnswerTreeNode.ID.ToString(), inputQuestion.QuestionName, inputQuestion.QuestionNameMatching)) {
												logger.AddMessage(() => $"Name Matched: [{question.AnswerTreeNode.ID.ToString()}] matched on [{inputQuestion.QuestionName}] using match type of {inputQuestion.QuestionNameMatching}");
												return question;
											}
										}

										if(question.TreeNodeAnswers is TreeNodeList) {
											var arrayList = (TreeNodeList) question.TreeNodeAnswers;

											foreach(TreeNode node in arrayList) {
												if(BusinessLogicLineImport.StringMatches(node.ID.ToString(), inputQuestion.QuestionName, inputQuestion.QuestionNameMatching)) {
													logger.AddMessage(() => $"Name Matched: [{node.ID.ToString()}] matched on [{inputQuestion.QuestionName}] using match type of {inputQuestion.QuestionNameMatching}");
													return question;
												}
											}
										} else if(question.TreeNodeAnswers is ArrayList) {
											// Each ArrayList element is cast to NormalTreeNode by
											// the foreach, so an element of another type throws
											// InvalidCastException.
											var arrayList = (ArrayList) question.TreeNodeAnswers;

											foreach(NormalTreeNode node in arrayList) {
												if(BusinessLogicLineImport.StringMatches(node.ID.ToString(), inputQuestion.QuestionName, inputQuestion.QuestionNameMatching)) {
													logger.AddMessage(() => $"Name Matched: [{node.ID.ToString()}] matched on [{inputQuestion.QuestionName}] using match type of {inputQuestion.QuestionNameMatching}");
													return question;
												}
											}
										}
									}
									break;

								// These classes are matched on the common descriptor of their
								// question definition.
								case QuestionClass.WindowQuestion:
								case QuestionClass.WindowGrilleTypeQuestion:
								case QuestionClass.WindowGrillePatternQuestion:
								case QuestionClass.CommonQuestion:
								case QuestionClass.CommonGrilleTypeQuestion:
								case QuestionClass.CommonGrillePatternQuestion:
								case QuestionClass.LayoutQuestion:
								case QuestionClass.WrappingQuestion:
									
									if(question.Question != null) {
										if(BusinessLogicLineImport.StringMatches(question.Question.CommonDescriptor, inputQuestion.QuestionName, inputQuestion.QuestionNameMatching)) {
											logger.AddMessage(() => $"Name Matched: [{question.Question.CommonDescriptor}] matched on [{inputQuestion.QuestionName}] using match type of {inputQuestion.QuestionNameMatching}");
											return question;
										}
									}

									break;

								case QuestionClass.WindowGrilleType:
								case QuestionClass.WindowGrillePattern:
								case QuestionClass.CommonGrilleType:
								case QuestionClass.CommonGrillePattern:
									// Grille classes are matched on the grille question's backend
									// name.
									if(question.GrilleQuestion != null) {
										if(BusinessLogicLineImport.StringMatches(question.GrilleQuestion.BackendName, inputQuestion.QuestionName, inputQuestion.QuestionNameMatching)) {
											logger.AddMessage(() => $"Name Matched: [{question.GrilleQuestion.BackendName}] matched on [{inputQuestion.QuestionName}] using match type of {inputQuestion.QuestionNameMatching}");
											return question;
										}
									}
									break;
								case QuestionClass.WindowGroupDimension:
								case QuestionClass.WindowGroupTipToTipMeasurementEntryType:
								case QuestionClass.WindowGroupTipToTipDimension:
								case QuestionClass.WindowSetDimension:
								case QuestionClass.WindowSetTipToTipMeasurementEntryType:
								case QuestionClass.WindowSetTipToTipDimension:
								case QuestionClass.WindowDimension:
								case QuestionClass.CommonDimension:
									if(question.Dimension != null) {
										if(BusinessLogicLineImport.StringMatches(question.Dimension.CommonDescriptor, inputQuestion.QuestionName, inputQuestion.QuestionNameMatching)) {
											logger.AddMessage(() => $"Name Matched: [{question.Dimension.CommonDescriptor}] matched on [{inputQuestion.QuestionName}] using match type of {inputQuestion.QuestionNameMatching}");
											return question;
										}
									}
									break;

								case QuestionClass.MullExtensibleQuestion:
									if(BusinessLogicLineImport.StringMatches(question.ExtensibleMullQuestion.CommonDescriptor, inputQuestion.QuestionName, inputQuestion.QuestionNameMatching)) {
										logger.AddMessage(() => $"Name Matched: [{question.ExtensibleMullQuestion.CommonDescriptor}] matched on [{inputQuestion.QuestionName}] using match type of {inputQuestion.QuestionNameMatching}");
										return question;
									}
									break;

								// For these classes, the first question of the class in an
								// accepted section is returned without comparing QuestionName.
								case QuestionClass.WindowGroupSizing:
								case QuestionClass.WindowSetFacing:
								case QuestionClass.WindowSetSizing:
								case QuestionClass.WindowFacing:
                                case QuestionClass.MullValue:
								case QuestionClass.MullType:
								case QuestionClass.MullMirror:
								case QuestionClass.MullCustomValue:
								case QuestionClass.IsSpecialOrder:
								case QuestionClass.RoomComment:
								case QuestionClass.IsSpecialOrderNotes:
									return question;
								case QuestionClass.NotSet:
								default:
									
									throw new NotImplementedException(string.Format("{0} is not supported and should not be present in the mapping file. Check your setup", questionClass));
							}
						}
					}
				}
			}

			// No listed class produced a match; the caller logs this and treats the question as
			// not applied.
			return null;
		}
	}
}
