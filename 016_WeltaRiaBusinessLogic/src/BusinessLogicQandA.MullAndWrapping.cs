/*
 * Builds the question-and-answer entries for selected mulls and for wrapping questions.
 * ComputeMullQuestions turns one list of mulls into type, option, value, custom-value, mirror and
 * extensible questions, using one shared set of mull helpers for every lookup. AddMullSection
 * calls it for the horizontal or vertical selection and puts the results into a section. When
 * several mulls are selected, it calls it again once per mull to attach per-mull "differs"
 * breakout sub-questions. AddWrapQuestion formats a single wrapping question and reads or adds its
 * identifier through the nested caches in the shared parameters. DetermineVisualIndicators maps
 * selected units to the indicators that label those breakouts.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Linq;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.CommonQAManagement;

#endregion

namespace WeltaRia.BusinessLogic
{
	public partial class BusinessLogicQandA
	{
		#region Mull Methods

		/// <summary>
		/// As written, there is no way that the mull type, options, etc
		/// could ever possibly be "different"
		/// from the mull data that is passed in, because it is ground zero - the source of truth
		/// for the question - full stop
		/// </summary>
		public static void ComputeMullQuestions(MullOrientations eMullOrientation, MullList Mulls,
			out QuestionInformation MullTypeQuestion, out QuestionInformation MullOptionQuestion,
			out QuestionInformation MullValueQuestion, out QuestionInformation MullValueCustomQuestion,
			out QuestionInformation MullMirrorQuestion, out List<QuestionInformation> ExtensibleMullQuestions,
			bool ForDiffersBreakouts, string VisualIndicator, GenerateDecModeQandAParams generateDECParams, string PrependMullOrientation)
		{
			//initial var values
			bool isHMull = (eMullOrientation == MullOrientations.Horizontal);
			string generalQuestionName;
			// The extensible question cache is chosen per orientation below and handed to every
			// AddExtensibleMullQuestion call, so horizontal and vertical questions never share
			// cache entries.
			Dictionary<int, Guid> extensibleMullQuestionCache = null;


			// Every out parameter is set before any work is done. Questions that are not built
			// stay null, and callers must check each one for null.
			MullTypeQuestion = null;
			MullOptionQuestion = null;
			MullValueQuestion = null;
			MullValueCustomQuestion = null;
			MullMirrorQuestion = null;
			ExtensibleMullQuestions = new List<QuestionInformation>();

			//variables - split for HM & VM
			Guid uniqMullTypeID;
			Guid uniqMullOptionID;
			Guid uniqMullValueID;
			Guid uniqMullCustomValueID;
			Guid uniqMirrorID;

			// Any orientation other than Horizontal takes the vertical branch, and the parameter
			// is rewritten to Vertical. The later GetQuestionNames call then only ever sees one of
			// the two values.
			if (isHMull)
			{
				eMullOrientation = MullOrientations.Horizontal;

				uniqMullTypeID = HORIZONTALMULL_MULLTYPE_QUESTION_ID;
				uniqMullOptionID = HORIZONTALMULL_MULLOPTION_QUESTION_ID;
				uniqMullValueID = HORIZONTALMULL_MULLVALUE_QUESTION_ID;
				uniqMullCustomValueID = HORIZONTALMULL_CUSTOMMULLVALUE_QUESTION_ID;
				uniqMirrorID = HORIZONTALMULL_MIRROR_QUESTION_ID;
				extensibleMullQuestionCache = generateDECParams.HorizontalMullExtensibleQuestionsCache;
			}
			else
			{
				eMullOrientation = MullOrientations.Vertical;

				uniqMullTypeID = VERTICALMULL_MULLTYPE_QUESTION_ID;
				uniqMullOptionID = VERTICALMULL_MULLOPTION_QUESTION_ID;
				uniqMullValueID = VERTICALMULL_MULLVALUE_QUESTION_ID;
				uniqMullCustomValueID = VERTICALMULL_CUSTOMMULLVALUE_QUESTION_ID;
				uniqMirrorID = VERTICALMULL_MIRROR_QUESTION_ID;
				extensibleMullQuestionCache = generateDECParams.VerticalMullExtensibleQuestionsCache;
			}

			// The helper array is built once and passed to every later BusinessLogicMulls call, so
			// validation, lock, type, option, value and mirror results all come from the same
			// helper state. Validation runs first, before any of those results are read.
			MullHelper[] arHelper = BusinessLogicMulls.CreateMullHelpers(Mulls, null, generateDECParams.WindowGroup);
			BusinessLogicMulls.ValidateMulls(true, generateDECParams.WindowGroup, arHelper, AnsweredBy.User);

			bool allMullsLocked = BusinessLogicMulls.CalculateAllLock(Mulls, false, arHelper);
			bool allInWS = BusinessLogicMulls.AllMullsInWindowsetSelected(Mulls, generateDECParams.WindowGroup);

			//Mull Type
			MullTypeList typesList;
			// typesList receives the type choices offered for this set of mulls, and the return
			// value is the single type they share.
			MullTypes commonMullType = BusinessLogicMulls.GetMullType(out typesList, arHelper);

			MullTypeQuestion = new QuestionInformation();
			MullTypeQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
			generalQuestionName = generateDECParams.ConfiguratorConfig.MullTypeQuestionName;
			if (ForDiffersBreakouts)
			{
				MullTypeQuestion.DiffersVisualIndicator = VisualIndicator;
				generalQuestionName = MullTypeQuestion.DiffersVisualIndicator + " " + generalQuestionName;
			}
			MullTypeQuestion.QuestionText = PrependMullOrientation + generalQuestionName;
			MullTypeQuestion.AnswerText = BusinessLogicMulls.GetDisplayName(commonMullType, generateDECParams.ConfiguratorConfig);
			MullTypeQuestion.CurrentMullType = commonMullType;
			MullTypeQuestion.SourceMulls = Mulls;
			MullTypeQuestion.MullTypes = typesList;
			MullTypeQuestion.IsLocked = allMullsLocked;
			MullTypeQuestion.UniqueIdentifier = uniqMullTypeID;
			MullTypeQuestion.QuestionClass = QuestionClass.MullType;
			MullTypeQuestion.IsDiffersBreakoutQuestion = ForDiffersBreakouts;
			// Shown as differs only for a non-breakout question with more than one mull, and only
			// when the question is unlocked or the common type is negative. For example, three
			// locked mulls sharing type 2 give false, while the same mulls unlocked give true.
			MullTypeQuestion.DisplayAnswersDiffer = !ForDiffersBreakouts && Mulls.Count > 1 && (!MullTypeQuestion.IsLocked || commonMullType < 0);
			MullTypeQuestion.StopType = Mulls.MullTypeStopType;


			//Mull Options
			MullOption commonMullOption;
			List<MullOption> MullOptions;
			// The option question is built only when AddMullOptions returns true; otherwise
			// MullOptionQuestion stays null.
			if (BusinessLogicMulls.AddMullOptions(out commonMullOption, out MullOptions, commonMullType,
				arHelper, generateDECParams.ConfiguratorConfig))
			{
				string answerTextMO;
				if (commonMullOption == null)
				{
					// With no shared option, a single mull shows a blank answer and several mulls
					// show the answers-differ text.
					answerTextMO = (Mulls.Count == 1) ? string.Empty : BusinessLogicMulls.ANSWERS_DIFFER;
				}
				else
				{
					answerTextMO = commonMullOption.DisplayName;
				}
				MullOptionQuestion = new QuestionInformation();
				MullOptionQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
				generalQuestionName = generateDECParams.ConfiguratorConfig.MullOptionQuestionName;
				if (ForDiffersBreakouts)
				{
					MullOptionQuestion.DiffersVisualIndicator = VisualIndicator;
					generalQuestionName = MullOptionQuestion.DiffersVisualIndicator + " " + generalQuestionName;
				}
				MullOptionQuestion.QuestionText = PrependMullOrientation + generalQuestionName;
				MullOptionQuestion.AnswerText = answerTextMO;
				MullOptionQuestion.SourceMulls = Mulls;
				MullOptionQuestion.CurrentMullOption = commonMullOption;
				MullOptionQuestion.MullOptions = MullOptions;
				MullOptionQuestion.IsLocked = allMullsLocked;
				MullOptionQuestion.UniqueIdentifier = uniqMullOptionID;
				MullOptionQuestion.QuestionClass = QuestionClass.MullOption;
				MullOptionQuestion.IsDiffersBreakoutQuestion = ForDiffersBreakouts;
				MullOptionQuestion.DisplayAnswersDiffer = !ForDiffersBreakouts && Mulls.Count > 1 && (!MullOptionQuestion.IsLocked || MullOptionQuestion.AnswerText == BusinessLogicMulls.ANSWERS_DIFFER);
				MullOptionQuestion.StopType = Mulls.MullOptionStopType;
			}

			//Mull Value, Custom Mull Value
			bool allowCustomValue = Mulls.AllAllowCustomValue;
			// Unlike AllAllowCustomValue above, this is true if any one mull allows a standard
			// value. The legacy branch uses the two together to pick an edit type.
			bool atLeastOneMullAllowsNonCustom = Mulls.AnyAllowStandardValue;//some Mulls may be Custom
			AnswerList commonMullValues = BusinessLogicMulls.GetCommonMullAnswers(Mulls, out bool commonMullsCustom, out MullAnswer commonMullValue, out float commonMullCustomValue, arHelper);
			// Reads the unit-conversion flag from the first mull only, so Mulls must hold at least
			// one entry. AddMullSection only calls in with a non-empty list.
			bool convertUOM = Mulls[0].ConvertUOM;
			bool differentCustomMulls = false;
			MullList customOrBlankMulls = new MullList();
			//Filter Mulls to get only ones that are custom or blank values
			for (int i = 0; i < Mulls.Count; i++)
			{
				if (Mulls[i].IsCustom || Mulls[i].CurrentAnswer == null)
				{
					customOrBlankMulls.Add(Mulls[i]);
				}
			}
			// A mixed set is true only when some, but not all, of several mulls are custom or
			// blank. With 3 mulls and 1 custom the flag is true; with 3 custom or 0 custom it is
			// false; with a single mull it is always false.
			if (Mulls.Count > 1)
			{
				differentCustomMulls = customOrBlankMulls.Count > 0 && (customOrBlankMulls.Count != Mulls.Count);
			}
			string answerTextMV;
			string answerTextMCV = null;
			// Mixed set: the standard value shows its converted common value or answers-differ,
			// and the custom answer always shows answers-differ.
			if (differentCustomMulls)
			{
				if (commonMullValue == null)
				{
					answerTextMV = BusinessLogicMulls.ANSWERS_DIFFER;
				}
				else
				{
					answerTextMV = GeneralMath.DoFrontEndConversion(generateDECParams.NumericDisplayParameters.ConvertMeasurementValues,
						generateDECParams.NumericDisplayParameters.BackendMeasurementType,
						generateDECParams.NumericDisplayParameters.DisplayMeasurementType, convertUOM,
						generateDECParams.NumericDisplayParameters.FractionTolerance,
						commonMullValue.DisplayName);
				}
				answerTextMCV = BusinessLogicMulls.ANSWERS_DIFFER;
			}
			else if (commonMullsCustom)
			{
				answerTextMV = BusinessLogicMulls.CUSTOMMULLVALUE_ANSWER_DISPNAME;
				// This exact float from GetCommonMullAnswers routes the custom answer to the
				// answers-differ text instead of a converted number.
				if (commonMullCustomValue == -666.666f)
				{
					answerTextMCV = BusinessLogicMulls.ANSWERS_DIFFER;
				}
				else
				{
					answerTextMCV = GeneralMath.DoFrontEndConversion(generateDECParams.NumericDisplayParameters.ConvertMeasurementValues,
						generateDECParams.NumericDisplayParameters.BackendMeasurementType,
						generateDECParams.NumericDisplayParameters.DisplayMeasurementType, true,
						generateDECParams.NumericDisplayParameters.FractionTolerance,
						commonMullCustomValue);
					// If converting a zero custom value yields an empty string, "0" is shown so
					// that an explicit zero is not displayed as unanswered.
					if (commonMullCustomValue == 0 && answerTextMCV.Length == 0)
					{
						//This is a "0" value, but being supplied as a custom value
						answerTextMCV = "0";
					}
				}
			}
			else
			{
				if (commonMullValue == null)
				{
					answerTextMV = BusinessLogicMulls.ANSWERS_DIFFER;
				}
				else
				{
					answerTextMV = GeneralMath.DoFrontEndConversion(generateDECParams.NumericDisplayParameters.ConvertMeasurementValues,
						generateDECParams.NumericDisplayParameters.BackendMeasurementType,
						generateDECParams.NumericDisplayParameters.DisplayMeasurementType, convertUOM,
						generateDECParams.NumericDisplayParameters.FractionTolerance,
						commonMullValue.DisplayName);
				}
				// No custom answer text in the all-standard case. The custom question below is not
				// built here, because neither commonMullsCustom nor differentCustomMulls is set.
				answerTextMCV = null;
			}

			BusinessLogicMulls.GetQuestionNames(eMullOrientation, out string mvQuestionName, out string mcvQuestionName, generateDECParams.ConfiguratorConfig);
			// The extended structure produces separate value and custom-value questions. The
			// legacy branch folds both into one value question whose edit type depends on what the
			// mulls allow.
			if (generateDECParams.ConfiguratorConfig.UseExtendedMullDatabaseStructure)
			{
				//Mull Value
				MullValueQuestion = new QuestionInformation();
				MullValueQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
				generalQuestionName = mvQuestionName;
				if (ForDiffersBreakouts)
				{
					MullValueQuestion.DiffersVisualIndicator = VisualIndicator;
					generalQuestionName = MullValueQuestion.DiffersVisualIndicator + " " + generalQuestionName;
				}
				MullValueQuestion.QuestionText = PrependMullOrientation + generalQuestionName;
				MullValueQuestion.AnswerText = answerTextMV;
				// The override display text comes from the same answer text the question shows.
				MullValueQuestion.AnswerOverrideDisplayText = GetMullAlternateAttribute(answerTextMV, null, Mulls, generateDECParams.ConfiguratorConfig, generateDECParams.WindowGroup);
				MullValueQuestion.SourceMulls = Mulls;
				MullValueQuestion.MullValues = commonMullValues;
				MullValueQuestion.MullValueEditType = MullValueEditTypes.DropList;
				MullValueQuestion.AllowCustomMullValue = allowCustomValue;
				MullValueQuestion.CurrentMullValue = commonMullValue;
				if (commonMullsCustom)
				{
					MullValueQuestion.CurrentCustomMullValue = commonMullCustomValue;
				}
				MullValueQuestion.IsLocked = allMullsLocked;
				MullValueQuestion.UniqueIdentifier = uniqMullValueID;
				MullValueQuestion.QuestionClass = QuestionClass.MullValue;
				MullValueQuestion.IsDiffersBreakoutQuestion = ForDiffersBreakouts;
				MullValueQuestion.DisplayAnswersDiffer = !ForDiffersBreakouts && Mulls.Count > 1 && (!MullValueQuestion.IsLocked || MullValueQuestion.AnswerText == BusinessLogicMulls.ANSWERS_DIFFER);
				MullValueQuestion.StopType = Mulls.MullValueStopType;

				//Custom Mull Value
				if (commonMullsCustom || differentCustomMulls)
				{
					MullValueCustomQuestion = new QuestionInformation();
					MullValueCustomQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
					generalQuestionName = mcvQuestionName;
					if (ForDiffersBreakouts)
					{
						MullValueCustomQuestion.DiffersVisualIndicator = VisualIndicator;
						generalQuestionName = MullValueCustomQuestion.DiffersVisualIndicator + " " + generalQuestionName;
					}
					MullValueCustomQuestion.QuestionText = PrependMullOrientation + generalQuestionName;
					MullValueCustomQuestion.AnswerText = answerTextMCV;
					MullValueCustomQuestion.AnswerOverrideDisplayText = GetMullAlternateAttribute(answerTextMCV, null, Mulls, generateDECParams.ConfiguratorConfig, generateDECParams.WindowGroup);
					// Unlike the other questions, which carry the full list, this one is bound
					// only to the custom or blank mulls gathered above.
					MullValueCustomQuestion.SourceMulls = customOrBlankMulls;
					MullValueCustomQuestion.CurrentCustomMullValue = commonMullCustomValue;
					MullValueCustomQuestion.IsLocked = allMullsLocked;
					MullValueCustomQuestion.UniqueIdentifier = uniqMullCustomValueID;
					MullValueCustomQuestion.QuestionClass = QuestionClass.MullCustomValue;
					MullValueCustomQuestion.IsDiffersBreakoutQuestion = ForDiffersBreakouts;
					MullValueCustomQuestion.DisplayAnswersDiffer = !ForDiffersBreakouts && Mulls.Count > 1 && (!MullValueCustomQuestion.IsLocked || MullValueCustomQuestion.AnswerText == BusinessLogicMulls.ANSWERS_DIFFER);
					MullValueCustomQuestion.StopType = Mulls.CustomMullValueStopType;
				}
			}
			else
			{
				//legacy mull structure - Values are stored as Custom or Standard
				string legacyMullValueAnswerText = commonMullsCustom ? answerTextMCV : answerTextMV;
				MullValueEditTypes metType;
				// Edit type: no custom values allowed gives a drop list; custom allowed plus at
				// least one standard-capable mull gives a drop-down; custom allowed with no
				// standard-capable mull gives free text entry.
				if (!allowCustomValue)
				{
					metType = MullValueEditTypes.DropList;
				}
				else if (atLeastOneMullAllowsNonCustom)
				{
					metType = MullValueEditTypes.DropDown;
				}
				else
				{
					metType = MullValueEditTypes.EditText;
				}
				MullValueQuestion = new QuestionInformation();
				MullValueQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
				generalQuestionName = mvQuestionName;
				if (ForDiffersBreakouts)
				{
					MullValueQuestion.DiffersVisualIndicator = VisualIndicator;
					generalQuestionName = MullValueQuestion.DiffersVisualIndicator + " " + generalQuestionName;
				}
				MullValueQuestion.QuestionText = PrependMullOrientation + generalQuestionName;
				MullValueQuestion.AnswerText = legacyMullValueAnswerText;
				MullValueQuestion.AnswerOverrideDisplayText = GetMullAlternateAttribute(legacyMullValueAnswerText, null, Mulls, generateDECParams.ConfiguratorConfig, generateDECParams.WindowGroup);
				MullValueQuestion.SourceMulls = Mulls;
				MullValueQuestion.MullValues = commonMullValues;
				MullValueQuestion.MullValueEditType = metType;
				MullValueQuestion.CurrentMullValue = commonMullValue;
				if (commonMullsCustom)
				{
					MullValueQuestion.CurrentCustomMullValue = commonMullCustomValue;
				}
				MullValueQuestion.IsLocked = allMullsLocked;
				MullValueQuestion.UniqueIdentifier = uniqMullValueID;
				MullValueQuestion.QuestionClass = QuestionClass.MullValue;
				MullValueQuestion.IsDiffersBreakoutQuestion = ForDiffersBreakouts;
				MullValueQuestion.DisplayAnswersDiffer = !ForDiffersBreakouts && Mulls.Count > 1 && (!MullValueQuestion.IsLocked || MullValueQuestion.AnswerText == BusinessLogicMulls.ANSWERS_DIFFER);
				MullValueQuestion.StopType = Mulls.MullValueStopType;
			}



			//Mull Mirror Question 
			bool forceLock = true;
			CommonMirrorAnswer mirrorAnswer = CommonMirrorAnswer.NotSet;
			// The mirror question is built only when AddMirrorMullQuestion returns true. Its
			// forceLock output locks the question even when the mulls themselves are unlocked.
			if (BusinessLogicMulls.AddMirrorMullQuestion(out mirrorAnswer, out forceLock, arHelper))
			{
				string mirrormullQuestionName;
				string mirrormullQuestionValue;
				BusinessLogicMulls.GetMirrorQuestionValues(mirrorAnswer, out mirrormullQuestionName, out mirrormullQuestionValue, generateDECParams.ConfiguratorConfig);

				MullMirrorQuestion = new QuestionInformation();
				MullMirrorQuestion.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
				generalQuestionName = mirrormullQuestionName;
				if (ForDiffersBreakouts)
				{
					MullMirrorQuestion.DiffersVisualIndicator = VisualIndicator;
					generalQuestionName = MullMirrorQuestion.DiffersVisualIndicator + " " + generalQuestionName;
				}
				MullMirrorQuestion.QuestionText = PrependMullOrientation + generalQuestionName;
				MullMirrorQuestion.AnswerText = mirrormullQuestionValue;
				MullMirrorQuestion.SourceMulls = Mulls;
				MullMirrorQuestion.CurrentMullMirror = mirrorAnswer;
				MullMirrorQuestion.IsLocked = forceLock || allMullsLocked;
				MullMirrorQuestion.UniqueIdentifier = uniqMirrorID;
				MullMirrorQuestion.QuestionClass = QuestionClass.MullMirror;
				MullMirrorQuestion.IsDiffersBreakoutQuestion = ForDiffersBreakouts;
				MullMirrorQuestion.DisplayAnswersDiffer = !ForDiffersBreakouts && Mulls.Count > 1 && (!MullMirrorQuestion.IsLocked || mirrorAnswer == CommonMirrorAnswer.AnswersDiffer);
				// The mirror question always gets StopType None, unlike the others, which take
				// their stop type from the mull list.
				MullMirrorQuestion.StopType = StopTypeEnum.None;
			}


			//Extensible Mulls
			Dictionary<ExtensibleMullQuestion, AffectedMullQuestionList> distinctQuestionToMullDict = null;
			if (generateDECParams.ConfiguratorConfig.UseExtendedMullDatabaseStructure)
			{
				// A single mull lists its own visible extensible questions directly. Several mulls
				// use only the questions common to them, each bound to just the mulls it affects.
				if (Mulls.Count == 1)
				{
					foreach (ExtensibleMullQuestion theCurrentMullQuestion in Mulls[0].QuestionsForSelectedOption.VisibleQuestions)
					{
						QuestionInformation tempExtensibleQuestion = AddExtensibleMullQuestion(theCurrentMullQuestion, allInWS, false, Mulls, allMullsLocked, isHMull, false, extensibleMullQuestionCache, generateDECParams, PrependMullOrientation);
						if (tempExtensibleQuestion != null)
						{
							ExtensibleMullQuestions.Add(tempExtensibleQuestion);
						}
					}
				}
				else
				{
					distinctQuestionToMullDict = new Dictionary<ExtensibleMullQuestion, AffectedMullQuestionList>();
					// Fills distinctQuestionToMullDict with, for each common question, the mulls
					// and per-mull question instances it affects. The lookup below relies on every
					// returned question being a key in that dictionary.
					ExtensibleMullQuestionList distinctCommonMullQuestions = BusinessLogicMulls.GetCommonQuestionsForExtensibleMulls(Mulls, true, distinctQuestionToMullDict, generateDECParams.WindowGroup);
					foreach (ExtensibleMullQuestion theCurrentMullQuestion in distinctCommonMullQuestions)
					{
						MullList mullListForDictionaryQuestion = new MullList();
						AffectedMullQuestionList questionMulls = distinctQuestionToMullDict[theCurrentMullQuestion];
						foreach (AffectedMullQuestion questionMull in questionMulls)
						{
							mullListForDictionaryQuestion.Add(questionMull.Mull);
						}
						QuestionInformation tempExtensibleQuestion = AddExtensibleMullQuestion(theCurrentMullQuestion, allInWS, true, mullListForDictionaryQuestion, allMullsLocked, isHMull, false, extensibleMullQuestionCache, generateDECParams, PrependMullOrientation);
						if (tempExtensibleQuestion != null)
						{
							ExtensibleMullQuestions.Add(tempExtensibleQuestion);
							bool displayAnswersDiffer = false;
							bool mullQuestionAnswerDiffer = tempExtensibleQuestion.AnswerText == BusinessLogicMulls.ANSWERS_DIFFER;
							if (mullQuestionAnswerDiffer)
							{
								displayAnswersDiffer = true;
							}
							else if (questionMulls.Count > 1)//do not need to check anything about being different if there is only one question corresponding to the selected Mull
							{
								// Without a differing answer, differs is shown only if at least
								// one affected mull question is unlocked and visible while the
								// mulls are not all locked. A question that requires its whole
								// windowset to be selected only counts when that is the case.
								foreach (AffectedMullQuestion questionMull in questionMulls)
								{
									if (!(questionMull.MullQuestion.Locked || allMullsLocked || !questionMull.MullQuestion.Visible))
									{
										if (questionMull.MullQuestion.RequireAllUnitsInWindowSetSelected)
										{
											if (!BusinessLogicMulls.AllMullsInWindowsetSelected(new MullList() { questionMull.Mull }, generateDECParams.WindowGroup))
											{
												continue;
											}
										}
										displayAnswersDiffer = true;
										break;
									}
								}
							}
							tempExtensibleQuestion.DisplayAnswersDiffer = displayAnswersDiffer;
							// When breakouts are due, each affected mull gets its own
							// sub-question. Each one is built from that mull's question instance,
							// with its own windowset-selected and lock state, and flagged as a
							// breakout.
							bool showDiffersLevel = ShouldShowDiffersBreakoutQuestions(tempExtensibleQuestion, mullQuestionAnswerDiffer, generateDECParams);
							if (showDiffersLevel)
							{
								foreach (AffectedMullQuestion questionMull in questionMulls)
								{
									MullList individualMullList = new MullList(){questionMull.Mull};
									
									tempExtensibleQuestion.AddSubQuestion(AddExtensibleMullQuestion(questionMull.MullQuestion, BusinessLogicMulls.AllMullsInWindowsetSelected(individualMullList, generateDECParams.WindowGroup),
										false, individualMullList, BusinessLogicMulls.CalculateAllLock(individualMullList, generateDECParams.WindowGroup, false), isHMull, true, extensibleMullQuestionCache, generateDECParams, PrependMullOrientation));
								}
							}
						}
					}
				}
			}


		}

		/// <summary>
		/// Returns a stable identifier for a (mull group, question) pair. The first request creates
		/// a new Guid and stores it in the two-level cache, and later requests with the same pair
		/// return that stored Guid. For example, asking twice for group A and question Q yields the
		/// same Guid, while group B with question Q yields a different one. The caller's cache is
		/// changed in place.
		/// </summary>
		private static Guid GetWrappingPropID(Guid mullGroupID, Guid questionID, Dictionary<Guid, Dictionary<Guid, Guid>> WrappingQuestionCache)
		{
			Dictionary<Guid, Guid> dictGuids;
			if (WrappingQuestionCache.ContainsKey(mullGroupID))
			{
				dictGuids = WrappingQuestionCache[mullGroupID];
				if (dictGuids.ContainsKey(questionID))
				{
					return dictGuids[questionID];
				}
				Guid newWrappingQuestionID = Guid.NewGuid();
				dictGuids.Add(questionID, newWrappingQuestionID);
				return newWrappingQuestionID;
			}
			else
			{
				Guid newWrappingQuestionID = Guid.NewGuid();
				dictGuids = new Dictionary<Guid, Guid>();
				dictGuids.Add(questionID, newWrappingQuestionID);
				WrappingQuestionCache.Add(mullGroupID, dictGuids);
				return newWrappingQuestionID;
			}
		}

		/// <summary>
		/// Same two-level caching as GetWrappingPropID, but keyed by question group instead of
		/// question. Each (mull group, question group) pair keeps one Guid for as long as the cache
		/// dictionary is kept.
		/// </summary>
		private static Guid GetWrappingCatID(Guid mullGroupID, Guid questionGroupID, Dictionary<Guid, Dictionary<Guid, Guid>> WrappingCategoryCache)
		{
			Dictionary<Guid, Guid> dictGuids;
			if (WrappingCategoryCache.ContainsKey(mullGroupID))
			{
				dictGuids = WrappingCategoryCache[mullGroupID];
				if (dictGuids.ContainsKey(questionGroupID))
				{
					return dictGuids[questionGroupID];
				}
				Guid newWrappingQuestionID = Guid.NewGuid();
				dictGuids.Add(questionGroupID, newWrappingQuestionID);
				return newWrappingQuestionID;
			}
			else
			{
				Guid newWrappingQuestionID = Guid.NewGuid();
				dictGuids = new Dictionary<Guid, Guid>();
				dictGuids.Add(questionGroupID, newWrappingQuestionID);
				WrappingCategoryCache.Add(mullGroupID, dictGuids);
				return newWrappingQuestionID;
			}
		}

		/// <summary>
		/// Returns null when the chosen orientation has no selected mulls; otherwise returns a
		/// section holding the mull questions in a fixed order: type, option, value, custom value,
		/// mirror, then the extensible questions.
		/// </summary>
		private static QuestionSectionInformation AddMullSection(GenerateDecModeQandAParams generateDECParams, bool forHorizontalMulls)
		{
			QuestionSectionInformation mullQuestionsSection = null;
			MullList selectedMulls = null;


			if (forHorizontalMulls)
			{
				selectedMulls = generateDECParams.SelectedHorizontalMulls;
			}
			else
			{
				selectedMulls = generateDECParams.SelectedVerticalMulls;
			}

			if (selectedMulls.Count > 0)
			{
				string prependOrientationPreface;
				// When enabled, the orientation label plus a trailing space is put before every
				// mull question's text, including breakout questions, because the same preface is
				// passed to each ComputeMullQuestions call.
				if (generateDECParams.PrependMullOrientationToMullQuestion)
				{
					if (forHorizontalMulls)
					{
						prependOrientationPreface = Strings.MullQuestionTextPrefixForWebCenterpointHorizontalMull;
					}
					else
					{
						prependOrientationPreface = Strings.MullQuestionTextPrefixForWebCenterpointVerticalMull;
					}
					prependOrientationPreface = prependOrientationPreface + ' ';
				}
				else
				{
					prependOrientationPreface = string.Empty;
				}

				bool groupPlural = (selectedMulls.Count > 1);

				string sectionTitle;
				QuestionSectionType sectionType;
				MullOrientations orientation;

				if (forHorizontalMulls)
				{
					sectionTitle = groupPlural ? Strings.HorizontalMullSectionPlural : Strings.HorizontalMullSectionSingular;
					sectionType = QuestionSectionType.HorizontalMull;

					orientation = MullOrientations.Horizontal;
				}
				else
				{
					sectionTitle = groupPlural ? Strings.VerticalMullSectionPlural : Strings.VerticalMullSectionSingular;
					sectionType = QuestionSectionType.VerticalMull;
					orientation = MullOrientations.Vertical;
				}

				mullQuestionsSection = new QuestionSectionInformation();
				mullQuestionsSection.SectionName = sectionTitle;
				mullQuestionsSection.SectionType = sectionType;
				// The section is given the largest possible group order.
				mullQuestionsSection.GroupOrder = int.MaxValue;
				mullQuestionsSection.ExpandedByDefault = true;

				QuestionInformation MullTypeQuestion;
				QuestionInformation MullOptionQuestion;
				QuestionInformation MullValueQuestion;
				QuestionInformation MullValueCustomQuestion;
				QuestionInformation MullMirrorQuestion;
				List<QuestionInformation> ExtensibleMullQuestions;

				ComputeMullQuestions(orientation, selectedMulls, out MullTypeQuestion, out MullOptionQuestion, out MullValueQuestion,
					out MullValueCustomQuestion, out MullMirrorQuestion, out ExtensibleMullQuestions, false, null, generateDECParams, prependOrientationPreface);


				//For Differs Breakout questions
				if (selectedMulls.Count > 1)
				{
					bool showMullTypeDiffers = MullTypeQuestion != null && ShouldShowDiffersBreakoutQuestions(MullTypeQuestion, null, generateDECParams);
					bool showMullOptionDiffers = MullOptionQuestion != null && ShouldShowDiffersBreakoutQuestions(MullOptionQuestion, null, generateDECParams);
					bool showMullValueDiffers = MullValueQuestion != null && ShouldShowDiffersBreakoutQuestions(MullValueQuestion, null, generateDECParams);
					bool showCustomMullValueDiffers = MullValueCustomQuestion != null && ShouldShowDiffersBreakoutQuestions(MullValueCustomQuestion, null, generateDECParams);
					bool showMullMirrorDiffers = MullMirrorQuestion != null && ShouldShowDiffersBreakoutQuestions(MullMirrorQuestion, null, generateDECParams);
					if (showMullTypeDiffers || showMullOptionDiffers || showMullValueDiffers || showCustomMullValueDiffers || showMullMirrorDiffers)
					{
						foreach (Mull theCurrentMull in selectedMulls)
						{
							MullList currentMull = new MullList();
							currentMull.Add(theCurrentMull);
							QuestionInformation MullTypeQuestionIndividual;
							QuestionInformation MullOptionQuestionIndividual;
							QuestionInformation MullValueQuestionIndividual;
							QuestionInformation MullValueCustomQuestionIndividual;
							QuestionInformation MullMirrorQuestionIndividual;
							List<QuestionInformation> ExtensibleMullQuestionsIndividual;

							ComputeMullQuestions(orientation, currentMull, out MullTypeQuestionIndividual, out MullOptionQuestionIndividual, out MullValueQuestionIndividual,
							out MullValueCustomQuestionIndividual, out MullMirrorQuestionIndividual, out ExtensibleMullQuestionsIndividual, true,
							generateDECParams.MullVisualIndicators[theCurrentMull.MullID].Indicator, generateDECParams, prependOrientationPreface);
							if (showMullTypeDiffers && MullTypeQuestionIndividual != null)
							{
								MullTypeQuestion.AddSubQuestion(MullTypeQuestionIndividual);
							}
							if (showMullOptionDiffers && MullOptionQuestionIndividual != null)
							{
								MullOptionQuestion.AddSubQuestion(MullOptionQuestionIndividual);
							}
							if (showMullValueDiffers && MullValueQuestionIndividual != null)
							{
								MullValueQuestion.AddSubQuestion(MullValueQuestionIndividual);
							}
							if (showCustomMullValueDiffers && MullValueCustomQuestionIndividual != null)
							{
								MullValueCustomQuestion.AddSubQuestion(MullValueCustomQuestionIndividual);
							}
							if (showMullMirrorDiffers && MullMirrorQuestionIndividual != null)
							{
								MullMirrorQuestion.AddSubQuestion(MullMirrorQuestionIndividual);
							}
						}
					}
				}



				if (MullTypeQuestion != null)
				{
					mullQuestionsSection.AddSubQuestion(MullTypeQuestion);
				}
				if (MullOptionQuestion != null)
				{
					mullQuestionsSection.AddSubQuestion(MullOptionQuestion);
				}
				if (MullValueQuestion != null)
				{
					mullQuestionsSection.AddSubQuestion(MullValueQuestion);
				}
				if (MullValueCustomQuestion != null)
				{
					mullQuestionsSection.AddSubQuestion(MullValueCustomQuestion);
				}
				if (MullMirrorQuestion != null)
				{
					mullQuestionsSection.AddSubQuestion(MullMirrorQuestion);
				}
				// Extensible questions are added after the fixed questions, in the order
				// ComputeMullQuestions produced them.
				if (ExtensibleMullQuestions != null)
				{
					foreach (QuestionInformation theMullQuestion in ExtensibleMullQuestions)
					{
						mullQuestionsSection.AddSubQuestion(theMullQuestion);
					}
				}
			}
			return mullQuestionsSection;
		}
		#endregion

		#region Wrapping and Misc Methods


		/// <summary>
		/// Returns null for any question type other than the four handled in the switch, so callers
		/// must skip a null result. The answer text is formatted per type before the question entry
		/// is filled in.
		/// </summary>
		private static QuestionInformation AddWrapQuestion(AMullWindowGroup Wrapping, Question oQ, QuestionGroup oQG,
			int WrappingIndex, GenerateDecModeQandAParams generateDECParams)
		{
			string AnswerText;
			switch (oQ.QuestionType)
			{
				case QuestionTypes.SetList:
					if (oQ.CurrentAnswer == null)
					{
						AnswerText = string.Empty;
					}
					else
					{
						AnswerText = GeneralMath.DoFrontEndConversion(generateDECParams.NumericDisplayParameters.ConvertMeasurementValues,
							generateDECParams.NumericDisplayParameters.BackendMeasurementType,
							generateDECParams.NumericDisplayParameters.DisplayMeasurementType,
							oQ.UOMConversion, generateDECParams.NumericDisplayParameters.FractionTolerance, oQ.CurrentAnswer.DisplayName);
					}
					break;
				case QuestionTypes.FloatValue:
					// A float value of -1.0 is shown as a blank answer instead of being converted.
					if (oQ.CurrentFloatValue == -1.0f)
					{
						AnswerText = string.Empty;
					}
					else
					{
						AnswerText = GeneralMath.DoFrontEndConversion(generateDECParams.NumericDisplayParameters.ConvertMeasurementValues,
							generateDECParams.NumericDisplayParameters.BackendMeasurementType,
							generateDECParams.NumericDisplayParameters.DisplayMeasurementType,
							oQ.UOMConversion, generateDECParams.NumericDisplayParameters.FractionTolerance, oQ.CurrentFloatValue);
					}
					break;
				case QuestionTypes.BooleanValue:
					if (oQ.CurrentAnswer == null)
					{
						AnswerText = string.Empty;
					}
					else
					{
						AnswerText = oQ.CurrentAnswer.DisplayName;
					}
					break;
				case QuestionTypes.StringValue:
					AnswerText = oQ.CurrentStringValue;
					break;
				default:
					return null;
			}


			string QuestionText = oQ.DisplayName;
			QuestionInformation NewQ = new QuestionInformation();
			NewQ.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
			NewQ.Question = oQ;
			NewQ.QuestionGroup = oQG;
			NewQ.QuestionText = QuestionText;
			NewQ.AnswerText = AnswerText;
			// Alternate display text is looked up only when alternate values are enabled;
			// otherwise the override is an empty string.
			NewQ.AnswerOverrideDisplayText = (generateDECParams.ConfiguratorConfig.AlternateValuesEnabled) ? generateDECParams.WindowGroup.LibraryObject.GetWrappingQuestionAttributeValue(AnswerText, WrappingIndex, oQ) : string.Empty;
			NewQ.IsLocked = oQ.Locked;
			NewQ.WrappingIndex = WrappingIndex;



			clsPreferences thePreference;
			// The preference key is the trimmed upper-case question text, a "|" separator, and the
			// upper-case group name. The lookup is skipped entirely when CommonDLL is null.
			string upperCaseGroupName = Wrapping.CommonDLL?.GroupName;
			if (upperCaseGroupName != null)
			{
				upperCaseGroupName = upperCaseGroupName.ToUpper();
			}
			if (Wrapping.CommonDLL != null && generateDECParams.NonDimensionPreferences.TryGetValue(QuestionText.Trim().ToUpper() + "|" + upperCaseGroupName, out thePreference))
			{
				// MatchesPreference is three-way: true sets the match flag, false sets the
				// mismatch flag, and no value leaves both flags unset.
				Nullable<bool> matches = oQ.MatchesPreference(thePreference);
				if (matches.HasValue)
				{
					if (matches.Value)
					{
						NewQ.MatchesPreference = true;
					}
					else
					{
						NewQ.DoesNotMatchPreference = true;
					}
				}
			}



			// The question's own ID is used directly when requested. Otherwise the ID comes from
			// the cache, keyed by this wrapping's ID, so the same question gets the same generated
			// ID on later calls that share the cache.
			if (generateDECParams.UseIDNotRandom)
			{
				NewQ.UniqueIdentifier = oQ.QuestionID;
			}
			else
			{
				NewQ.UniqueIdentifier = GetWrappingPropID(Wrapping.ID, oQ.QuestionID, generateDECParams.WrappingQuestionCache);
			}
			NewQ.QuestionClass = QuestionClass.WrappingQuestion;
			NewQ.StopType = oQ.StopType;


			return NewQ;
		}


		/// <summary>
		/// Rebuilds all three output dictionaries from scratch on each call. Windows and mulls take
		/// the indicator of their selectable unit, and a later unit with the same key overwrites an
		/// earlier one.
		/// </summary>
		public static void DetermineVisualIndicators(out Dictionary<Guid, VisualIndicator> oMullVisualIndicators,
			out Dictionary<AWindow, VisualIndicator> oWindowVisualIndicators,
			out Dictionary<AWindowset, VisualIndicator> oWindowsetVisualIndicators,
			List<SelectableUnitInformation> SelectableUnits)
		{
			//Ensure that the user can see the visual indicators that they need to see on the unit manager
			int WSDefaultVIIndex = 0;
			oMullVisualIndicators = new Dictionary<Guid, VisualIndicator>();
			oWindowVisualIndicators = new Dictionary<AWindow, VisualIndicator>();
			oWindowsetVisualIndicators = new Dictionary<AWindowset, VisualIndicator>();

			foreach (SelectableUnitInformation SelectableUnit in SelectableUnits)
			{
				VisualIndicator CurrentVisualIndicator = SelectableUnit.VisualIndicator;

				if (SelectableUnit.IsWindow)
				{
					//Window
					AWindow CurrentWindow = SelectableUnit.Window;
					oWindowVisualIndicators[CurrentWindow] = CurrentVisualIndicator;
					AWindowset CurrentWindowset = CurrentWindow.ParentWindowset;
					// A windowset is labeled only the first time one of its windows is seen. A
					// windowset with no indicator of its own gets a numbered default, and the
					// counter advances only for those windowsets. For example, two such windowsets
					// become the default format filled with "1" and "2".
					if (CurrentWindowset != null && !oWindowsetVisualIndicators.ContainsKey(CurrentWindowset))
					{
						string windowsetVI = CurrentWindowset.VisualIndicator;
						bool isDefault = string.IsNullOrEmpty(windowsetVI);
						if (isDefault)
						{
							WSDefaultVIIndex++;
							windowsetVI = string.Format(Strings.DefaultVisualIndicatorWindowset, WSDefaultVIIndex.ToString());
						}
						oWindowsetVisualIndicators[CurrentWindowset] = new VisualIndicator(windowsetVI, isDefault);
					}
				}
				else if (SelectableUnit.IsMull)
				{
					//Mull
					oMullVisualIndicators[SelectableUnit.Mull.MullID] = CurrentVisualIndicator;
				}
			}
		}
		#endregion
	}
}
