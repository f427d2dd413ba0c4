using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.Data;
using WeltaRia.BusinessLogic.Resources;

namespace WeltaRia.BusinessLogic
{
	/// <summary>
	/// Contains the business logic associated with reconstructing an existing configuration from the PK database.
	/// </summary>
	public static class BusinessLogicReconstruction
	{
		#region Public methods
		/// <summary>
		/// Performs all business logic associated with reconstructing an existing configuration from the PK database
		/// </summary>
		/// <param name="reconstructParam">ReconstructWindowGroupParam object containing all parameters needed for reconstruction</param>
		/// <returns>ReconstructOutput output</returns>
		public static ReconstructOutput ReconstructWindowGroup(ReconstructWindowGroupParam reconstructParam)
		{
			ReconstructOutput reconstructOutput = new ReconstructOutput();
			PKTestingReconstructConfigurationOutput reconstructResults = new PKTestingReconstructConfigurationOutput();
			ReconstructWindowGroupInfo reconstructInfo = new ReconstructWindowGroupInfo();
			bool rebuildForNomenclatureChange = false;
			bool bypassProductSelectionQuestions = true;
			Dictionary<int, Guid> windowGroupTipToTipDimensionIds = new Dictionary<int,Guid>();
			Dictionary<Guid, Dictionary<int, Guid>> windowSetStaticPropIds = new Dictionary<Guid, Dictionary<int, Guid>>();
			Dictionary<Guid, Dictionary<Guid, Guid>> windowSetDimensionIDs = new Dictionary<Guid, Dictionary<Guid, Guid>>();
			List<Guid> forceDiffersQuestionCache = new List<Guid>();
			Dictionary<int, Guid> horizontalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
			Dictionary<int, Guid> verticalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
			Dictionary<Guid, Dictionary<Guid, Guid>> wrappingQuestionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
			Dictionary<Guid, Dictionary<Guid, Guid>> wrappingCategoryCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();

			// Retrieve question sections from original master data
			// Don't need to pass any cache objects since we need to retrieve all the question information trying to match
			List<QuestionSectionInformation> questionSectionsToMatch = BusinessLogicQandA.GetQuestionSectionsForWindowGroup(
				reconstructParam.WindowGroupToReconstruct,
				reconstructParam.NumericDisplayParams,
				bypassProductSelectionQuestions,
				rebuildForNomenclatureChange,
				windowGroupTipToTipDimensionIds,
				windowSetStaticPropIds,
				windowSetDimensionIDs,
				forceDiffersQuestionCache,
				horizontalMullExtensibleQuestionsCache,
				verticalMullExtensibleQuestionsCache,
				wrappingQuestionCache,
				wrappingCategoryCache);
			// Populate rest of business logic objects we need and clone AWindowGroup (WARNING: From this moment on any operation that results in PopulateLayout being called is suspect as not being able to clone the parameters correctly)
			PopulateBusinessLogicObjects(reconstructParam, reconstructInfo);

			// Start replicating product selection user actions
			bool rebuildForNomenclatureProductSelection = false;
			bool bypassProductSelection = true;
			bool keepInactive = false;
			Dictionary<int, HashSet<int>> invalidProductTreeNodes = null;

			TreeNodeList productTree = reconstructInfo.ItemBusLogicToReconstruct.GetProductTree(
					reconstructParam.Token,
					rebuildForNomenclatureProductSelection,
					bypassProductSelection,
					keepInactive,
					invalidProductTreeNodes,
					false,
					false,
					0);
			// The initial tree is kept for answer lookup in ReconstructProductSelectionQuestion;
			// the new selection section is built from the same tree.
			ProductTreeInfo initialProductTree = ProductTreeInfo.CreateForInitialProductSelection(productTree, invalidProductTreeNodes);
			// Retrieve initial product selection section - not answered question yet
			bool forceDisplayMultiChoice = true;
			int productSelectionSectionIndex = 0;
			bool getUXMetricInfo = false;
			int questionIndexToAnswer = 0;
			QuestionSectionInformation currentInitialProductSelectionSection = BusinessLogicQandA.RefreshProductSelectionQuestions(
				null,
				productTree,
				forceDisplayMultiChoice,
				rebuildForNomenclatureChange,
				reconstructParam.WindowGroupToReconstruct.WindowSets[productSelectionSectionIndex],
				productSelectionSectionIndex,
				reconstructParam.WindowGroupToReconstruct,
				reconstructInfo.AllDataAccessToReconstruct,
				getUXMetricInfo,
				questionIndexToAnswer,
				0);

			// Answer product selection questions
			IAppDataAccess dataAccessForReconstructedWindowGroup = reconstructInfo.AllDataAccessReconstructed.All[reconstructParam.WindowGroupToReconstruct.DataAccess.CurrentBrandID];
			// The reconstructed group starts as a blank standard object from the cloned data
			// access of the original's current brand, and is filled by product selection.
			reconstructInfo.ReconstructedWindowGroup = (AWindowGroup)dataAccessForReconstructedWindowGroup.GetWindowGroupStandardObject();
			QuestionSectionInformation newProductSelectionSection = BusinessLogicQandA.GetProductSelectionSection(productTree, reconstructInfo.AllDataAccessReconstructed, reconstructParam.WindowGroupToReconstruct.ParadigmPlusAppConfig);
			reconstructInfo.NewProductSelectionSection = newProductSelectionSection;
			reconstructInfo.InitialProductTree = initialProductTree;
			ReconstructProductSelection(currentInitialProductSelectionSection, reconstructParam, reconstructInfo, reconstructResults);

			// Start replicating DEC question answering (which replicates the rest of the configuration)
			ReconstructDECQandA(questionSectionsToMatch, reconstructParam, reconstructInfo, reconstructResults, AnsweredBy.ReconstructWindowGroup);
			
			// Empty new sections mean the DEC step already logged NoConfiguration, so unit
			// information, comparison and the reconstructed group are left unset in the output.
			if (reconstructInfo.NewQuestionSections != null && reconstructInfo.NewQuestionSections.Count > 0)
			{
				// Calculate locked metric since we know that there's at least 1 answered question that got changed
				// and all 3 D&Es are most likely available.
				UpdateLockedMetrics(reconstructInfo.NewQuestionSections, reconstructResults);

				// Prepare unit information section
				reconstructResults.UnitInformation.Series = reconstructInfo.ReconstructedWindowGroup.WindowSets[0].SeriesName;
				reconstructResults.UnitInformation.ProductType = reconstructInfo.ReconstructedWindowGroup.WindowSets[0].ProductType.ToString();
				reconstructResults.UnitInformation.BaseProductType = reconstructInfo.ReconstructedWindowGroup.WindowSets[0].BaseProductType.ToString();
				reconstructResults.UnitInformation.ProductConfiguration = reconstructInfo.ReconstructedWindowGroup.WindowSets[0].ProductConfiguration.ToString();
				reconstructResults.UnitInformation.Shape = reconstructInfo.ReconstructedWindowGroup.WindowSets[0].Shape.ToString();
				reconstructResults.UnitInformation.WindowsetID = reconstructInfo.ReconstructedWindowGroup.WindowSets[0].WSID;
				reconstructResults.UnitInformation.ClientID = reconstructParam.Quote.ClientID;
				reconstructResults.UnitInformation.BrandID = dataAccessForReconstructedWindowGroup.CurrentBrandID;
				
				// Compare reconstructed questions and answers - this is a bonus feature - if strings don't match that's fine since we currently don't have
				// a give way to actually reconstruct question text and answer text. However, this will at least let us know if answers don't match.
				string errorMessage = CompareReconstructedQandA(reconstructInfo, questionSectionsToMatch);
				if (!string.IsNullOrEmpty(errorMessage))
				{
					reconstructResults.Errors.Add(new PKTestingReconstructError(PKTestingReconstructErrorType.Full, errorMessage)); 
				}
				reconstructOutput.ReconstructedWindowGroup = reconstructInfo.ReconstructedWindowGroup;				
			}

			reconstructOutput.ReturnReconstructOutput = reconstructResults;
			return reconstructOutput;
		}
		#endregion

		#region Private methods
		/// <summary>
		/// Iterates through originally configured product selection section to determine which products/values to choose. This logic exists because we need to replicate user
		/// actions in case the nomenclature changed between the time the line was originally configured and reconstructed. We can't simply rely on copying answers directly since
		/// product selection questions don't contain cascading questions anymore.
		/// </summary>
		/// <param name="configuredSection">QuestionSectionInformation representing the original product selection section that was configured.</param>
		/// <param name="reconstructParam">ReconstructWindowGroupParam containing parameters needed to perform reconstruction.</param>
		/// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		/// <param name="outputResults">PKTestingReconstructConfigurationOutput to keep track of reconstructed answers for metric purposes.</param>
		private static void ReconstructProductSelection(
			QuestionSectionInformation configuredSection,
			ReconstructWindowGroupParam reconstructParam,
			ReconstructWindowGroupInfo reconstructInfo,
			PKTestingReconstructConfigurationOutput outputResults)
		{
			// The loop ends when ReconstructProductSelectionQuestion returns true or when the
			// configured section has no question left at the next index.
			for (int i = 0; i < configuredSection.SubQuestions.Count; i++)
			{
				// Index i is used both to read the configured question and, inside
				// AnswerProductSelectionQuestion, to address the new product selection section, so
				// the two sections are assumed to line up question for question.
				if (ReconstructProductSelectionQuestion(configuredSection.SubQuestions[i], reconstructParam, reconstructInfo, i, outputResults))
				{
					// At this point all available questions are answered, this means that all the D&Es are available for the unit, time to
					// attempt to reconstruct other non-product selection questions
					break;
				}
			}
		}

		/// <summary>
		/// Iterates through DEC questions in new configuration, checking to see if configured answer is valid and applying it to the new configuration. Continues until there are no more questions available.
		/// </summary>
		/// <param name="configuredSections">List of QuestionSectionInformation objects representing the questions and answers that were used to equip the unit when it was originally ordered/configured.</param>
		/// <param name="reconstructParam">ReconstructWindowGroupParam containing parameters needed to perform reconstruction.</param>
		/// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		/// <param name="outputResults">PKTestingReconstructConfigurationOutput to keep track of reconstructed answers for metric purposes.</param>
		/// <param name="answeredBy">Enum determining whether to use the From Template or Reconstruct Window Group answer tags on questions</param>
		private static void ReconstructDECQandA(
			List<QuestionSectionInformation> configuredSections, 
			ReconstructWindowGroupParam reconstructParam, 
			ReconstructWindowGroupInfo reconstructInfo,
			PKTestingReconstructConfigurationOutput outputResults,
			AnsweredBy answeredBy)
		{
			if (reconstructInfo.NewQuestionSections != null && reconstructInfo.NewQuestionSections.Count > 0)
			{
				bool mullionPositionGlobalChange = true;
				string productMullionPosition = null;
				bool wasCutlistSubstituted = false;
				bool cutlistSubSettings = true;
				QuestionSectionInformation.QuestionInformationWithParents questionToAnswer = 
					BusinessLogicQandA.SelectAppropriateQuestion(null, reconstructInfo.NewQuestionSections, 
					mullionPositionGlobalChange, productMullionPosition,
					wasCutlistSubstituted, cutlistSubSettings);
				int categoryBreakCount = 0;
				int maxCategoryBreakCount = 2;
				int breakCounter = 0;
				bool switchingCategories = false;
				bool changingBackFromDimension = false;

				// Three stops guard this loop: no question left, two passes where selection ran
				// dry (categoryBreakCount reaching 2), or 1001 iterations; the last is the safety
				// net that yields the InfiniteLoop error below.
				while (questionToAnswer != null && categoryBreakCount < maxCategoryBreakCount && breakCounter <= 1000)
				{
					// Each question is counted toward the total metric once, keyed by its mismatch
					// details, even though the loop may visit it again after a rebuild or a
					// category switch.
					if (!reconstructInfo.TotalQuestionsIncluded.Contains(questionToAnswer.GetMismatchDetails()))
					{
						UpdateTotalQuestionMetric(questionToAnswer.Question.QuestionClass, outputResults);
						reconstructInfo.TotalQuestionsIncluded.Add(questionToAnswer.GetMismatchDetails());
					}

					// Locate question information in the totally reconstructed question section
					QuestionSectionInformation.QuestionInformationWithParents reconstructedQuestionToAnswer = 
						BusinessLogicQandA.FindQuestionInSections(configuredSections, questionToAnswer);
					if (reconstructedQuestionToAnswer != null)
					{
						// Locate answer
						AnswerTag selectedAnswer = null;
						string answerText = null;
						GetAnswerFromQuestion(reconstructedQuestionToAnswer.Question, reconstructParam, reconstructInfo, out selectedAnswer, out answerText);
						// Answer question
						AnswerNonProductSelectionQuestion(
							reconstructedQuestionToAnswer, 
							questionToAnswer, 
							reconstructParam, 
							reconstructInfo, 
							outputResults, 
							selectedAnswer, 
							answerText, 
							out productMullionPosition, answeredBy);
						questionToAnswer = BusinessLogicQandA.SelectAppropriateQuestion(questionToAnswer, reconstructInfo.NewQuestionSections, 
							mullionPositionGlobalChange, productMullionPosition,
							wasCutlistSubstituted, cutlistSubSettings);
						if (questionToAnswer != null)
						{
							if (questionToAnswer.ParentSection.SectionType == QuestionSectionType.Dimensions)
							{
								changingBackFromDimension = true;
							}
							// This branch fires only once: switchingCategories stays true
							// afterwards, so the jump back to the first question happens a single
							// time per reconstruction.
							if (changingBackFromDimension && questionToAnswer.ParentSection.SectionType != QuestionSectionType.Dimensions && !switchingCategories)
							{
								// We advanced past the end of the dimesions part, but we avoided displaying one or more of the dimension questions in the active sections...
								// go back and catch the ones we missed in the inactive (or hidden) sections
								questionToAnswer = BusinessLogicQandA.SelectAppropriateQuestion(null, reconstructInfo.NewQuestionSections,
									mullionPositionGlobalChange, productMullionPosition,
									 wasCutlistSubstituted, cutlistSubSettings);
								switchingCategories = true;
							}
						}
					}
					else
					{
						outputResults.Errors.Add(new PKTestingReconstructError(PKTestingReconstructErrorType.Minor, 
							"Question: " + questionToAnswer.Question.QuestionText + " not found in answered sections."));
						questionToAnswer = BusinessLogicQandA.SelectAppropriateQuestion(questionToAnswer, reconstructInfo.NewQuestionSections, 
							mullionPositionGlobalChange, string.Empty, wasCutlistSubstituted, cutlistSubSettings);
					}
					// Detect when no question exists and switch category sections and if there are no more category sections to switch to break out as we are done
					if (questionToAnswer == null)
					{
						questionToAnswer = BusinessLogicQandA.SelectAppropriateQuestion(questionToAnswer, reconstructInfo.NewQuestionSections, 
							mullionPositionGlobalChange, productMullionPosition,
							 wasCutlistSubstituted, cutlistSubSettings);
						categoryBreakCount++;
					}
					breakCounter++;
				}

				// The loop condition allows breakCounter to reach 1001, so this check sees the
				// limit as soon as 1000 iterations have run, even if the last one ended normally.
				if (breakCounter >= 1000)
				{
					outputResults.Errors.Add(new PKTestingReconstructError(PKTestingReconstructErrorType.InfiniteLoop, "Configuration loop counter hit, possible infinite loop."));
				}
			}
			else
			{
				outputResults.Errors.Add(new PKTestingReconstructError(PKTestingReconstructErrorType.NoConfiguration, "New DEC sections are empty."));
			}
		}
		/// <summary>
		/// Updates metrics total number of questions for category (product selection or configuration) where question was found based on type
		/// </summary>
		/// <param name="questionClass">The QuestionClass of the question to operate on.</param>
		/// <param name="outputResults">The PKTestingReconstructConfigurationOutput object to update.</param>
		private static void UpdateTotalQuestionMetric(
			QuestionClass questionClass,
			PKTestingReconstructConfigurationOutput outputResults)
		{
			if (IsProductSelectionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.ProductSelectionUXMetrics.TotalNumberOfQuestions++;
			}
			else if (IsDimensionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.DimensionUXMetrics.TotalNumberOfQuestions++;
			}
			else if (IsGrilleQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.GrilleUXMetrics.TotalNumberOfQuestions++;
			}
			else
			{
				outputResults.UXMetrics.WindowAndOtherUXMetrics.TotalNumberOfQuestions++;
			}
		}

		/// <summary>
		/// Updates metrics for default mismatch count for category (product selection or configuration) where question was found based on type
		/// </summary>
		/// <param name="questionClass">The QuestionClass of the question to operate on.</param>
		/// <param name="outputResults">The PKTestingReconstructConfigurationOutput object to update.</param>
		private static void UpdateDefaultMismatchMetric(
			QuestionClass questionClass,
			PKTestingReconstructConfigurationOutput outputResults)
		{
			if (IsProductSelectionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.ProductSelectionUXMetrics.NumberOfMismatchDefaults++;
			}
			else if (IsDimensionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.DimensionUXMetrics.NumberOfMismatchDefaults++;
			}
			else if (IsGrilleQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.GrilleUXMetrics.NumberOfMismatchDefaults++;
			}
			else
			{
				outputResults.UXMetrics.WindowAndOtherUXMetrics.NumberOfMismatchDefaults++;
			}
		}

		/// <summary>
		/// Updates metrics for default match count for category (product selection or configuration) where question was found based on type
		/// </summary>
		/// <param name="questionClass">The QuestionClass of the question to operate on.</param>
		/// <param name="outputResults">The PKTestingReconstructConfigurationOutput object to update.</param>
		private static void UpdateDefaultMatchMetric(
			QuestionClass questionClass,
			PKTestingReconstructConfigurationOutput outputResults)
		{
			if (IsProductSelectionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.ProductSelectionUXMetrics.NumberOfMatchDefaults++;
			}
			else if (IsDimensionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.DimensionUXMetrics.NumberOfMatchDefaults++;
			}
			else if (IsGrilleQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.GrilleUXMetrics.NumberOfMatchDefaults++;
			}
			else
			{
				outputResults.UXMetrics.WindowAndOtherUXMetrics.NumberOfMatchDefaults++;
			}
		}

		/// <summary>
		/// Updates metrics for question answer time for category (product selection or configuration) where question was found based on type
		/// Note that we don't handle product selection at all because there is no concept of question answering happening for that section so there is no
		/// time to capture. All we do there is have Dimension, Grille, and Window or Other (which is everything not dims and grilles) to capture column time
		/// and other general stuff.
		/// </summary>
		/// <param name="questionClass">The QuestionClass of the question to operate on.</param>
		/// <param name="outputResults">The PKTestingReconstructConfigurationOutput object to update.</param>
		/// <param name="questionDetails">The question's mismatch details.</param>
		private static void UpdateQuestionChangeTimeMetric(
			QuestionClass questionClass,
			PKTestingReconstructConfigurationOutput outputResults,
			PKTestingMismatchQuestionDetails questionDetails)
		{
			if (IsDimensionQuestion(questionClass) == true)
			{
				outputResults.PerformanceMetrics.DimensionQuestionTimings.Add(questionDetails);
			}
			else if (IsGrilleQuestion(questionClass) == true)
			{
				outputResults.PerformanceMetrics.GrilleQuestionTimings.Add(questionDetails);
			}
			else
			{
				outputResults.PerformanceMetrics.WindowAndOtherQuestionTimings.Add(questionDetails);
			}
		}

		/// <summary>
		/// Updates metrics for unansered question count for category (product selection or configuration) where question was found based on type
		/// </summary>
		/// <param name="questionClass">The QuestionClass of the question to operate on.</param>
		/// <param name="outputResults">The PKTestingReconstructConfigurationOutput object to update.</param>
		private static void UpdateUnansweredMetric(
			QuestionClass questionClass,
			PKTestingReconstructConfigurationOutput outputResults)
		{
			if (IsProductSelectionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.ProductSelectionUXMetrics.NumberOfUnansweredQuestions++;
			}
			else if (IsDimensionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.DimensionUXMetrics.NumberOfUnansweredQuestions++;
			}
			else if (IsGrilleQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.GrilleUXMetrics.NumberOfUnansweredQuestions++;
			}
			else
			{
				outputResults.UXMetrics.WindowAndOtherUXMetrics.NumberOfUnansweredQuestions++;
			}
		}

		/// <summary>
		/// Updates metrics for locked question count for category (product selection or configuration) where question was found based on type
		/// </summary>
		/// <param name="questionClass">The QuestionClass of the question to operate on.</param>
		/// <param name="outputResults">The PKTestingReconstructConfigurationOutput object to update.</param>
		private static void UpdateLockedMetric(
			QuestionClass questionClass,
			PKTestingReconstructConfigurationOutput outputResults)
		{
			if (IsProductSelectionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.ProductSelectionUXMetrics.NumberOfLockedQuestions++;
			}
			else if (IsDimensionQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.DimensionUXMetrics.NumberOfLockedQuestions++;
			}
			else if (IsGrilleQuestion(questionClass) == true)
			{
				outputResults.UXMetrics.GrilleUXMetrics.NumberOfLockedQuestions++;
			}
			else
			{
				outputResults.UXMetrics.WindowAndOtherUXMetrics.NumberOfLockedQuestions++;
			}
		}

		/// <summary>
		/// Updates metrics for locked question count for all possible questions in the question sections where question was found based on type
		/// </summary>
		/// <param name="questionSections">List of QuestionSectionInformation objects containing questions to update metrics for locked count</param>
		/// <param name="outputResults">The PKTestingReconstructConfigurationOutput object to update.</param>
		private static void UpdateLockedMetrics(
			List<QuestionSectionInformation> questionSections,
			PKTestingReconstructConfigurationOutput outputResults)
		{
			foreach (QuestionInformation question in QuestionSectionInformation.EnumerateQuestions(questionSections))
			{
				if (question.IsLocked)
				{
					UpdateLockedMetric(question.QuestionClass, outputResults);
				}
			}
		}

		/// <summary>
		/// Determines if a quesiton is a product selection or not based on Question Class.
		/// </summary>
		/// <param name="questionClass">The Question Class to examine.</param>
		/// <returns>True if question is a product selection, false otherwise.</returns>
		public static bool IsProductSelectionQuestion(QuestionClass questionClass)
		{
			switch (questionClass)
			{
				case QuestionClass.LayoutQuestion:
				case QuestionClass.MyFavorite:
				case QuestionClass.ApplyLineDefaults:
				case QuestionClass.NomenclatureOrBrands:
				case QuestionClass.ProductNomenclature:
				case QuestionClass.ProductNomenclatureBrand:
					return true;
			}
			return IsProductTreeQuestion(questionClass);
		}

		/// <summary>
		/// Determines if a quesiton is a basic product selection/nomenclature selection tree not including the nomenclature roles, so it excludes
		/// configuration type question and unit customization type question.
		/// </summary>
		/// <param name="questionClass">The Question Class to examine.</param>
		/// <returns>True if question is a product selection, false otherwise.</returns>
		public static bool IsProductTreeQuestion(QuestionClass questionClass)
		{
			switch (questionClass)
			{
				case QuestionClass.HorizontalProduct:
				case QuestionClass.VerticalProduct:
				case QuestionClass.BaseProduct:
				case QuestionClass.NomenclatureOrBrands:
					return true;
			}
			return false;
		}

		/// <summary>
		/// Determines if a quesiton is a dimension type question or not based on Question Class.
		/// </summary>
		/// <param name="questionClass">The Question Class to examine.</param>
		/// <returns>True if question is a dimension type question, false otherwise.</returns>
		private static bool IsDimensionQuestion(QuestionClass questionClass)
		{
			switch (questionClass)
			{
				case QuestionClass.CommonDimension:
				case QuestionClass.WindowCommonDimension:
				case QuestionClass.WindowDimension:
				case QuestionClass.WindowFacing:
				case QuestionClass.WindowGroupDimension:
				case QuestionClass.WindowGroupSizing:
				case QuestionClass.WindowGroupTipToTipDimension:
				case QuestionClass.WindowGroupTipToTipDisplayOnly:
				case QuestionClass.WindowGroupTipToTipMeasurementEntryType:
				case QuestionClass.WindowSetDimension:
				case QuestionClass.WindowSetEndX:
				case QuestionClass.WindowSetEndY:
				case QuestionClass.WindowSetFacing:
				case QuestionClass.WindowSetSizing:
				case QuestionClass.WindowSetStartX:
				case QuestionClass.WindowSetStartXOverride:
				case QuestionClass.WindowSetStartY:
				case QuestionClass.WindowSetStartYOverride:
				case QuestionClass.WindowSetTipToTipDimension:
				case QuestionClass.WindowSetTipToTipDimensionDisplayOnly:
				case QuestionClass.WindowSetTipToTipMeasurementEntryType:
				case QuestionClass.WindowStartX:
					return true;
			}
			return false;
		}

		/// <summary>
		/// Determines if a quesiton is a grille type question or not based on Question Class.
		/// </summary>
		/// <param name="questionClass">The Question Class to examine.</param>
		/// <returns>True if question is a grille type question, false otherwise.</returns>
		internal static bool IsGrilleQuestion(QuestionClass questionClass)
		{
			switch (questionClass)
			{
				case QuestionClass.CommonGrillePattern:
				case QuestionClass.CommonGrillePatternQuestion:
				case QuestionClass.CommonGrilleType:
				case QuestionClass.CommonGrilleTypeQuestion:
				case QuestionClass.WindowGrilleConnectionPoints:
				case QuestionClass.WindowGrillePattern:
				case QuestionClass.WindowGrillePatternQuestion:
				case QuestionClass.WindowGrilleType:
				case QuestionClass.WindowGrilleTypeQuestion:
					return true;
			}
			return false;
		}

		/// <summary>
		/// Retrieve AnswerTag or answerText from questionToReconstruct (which is question in reconstructInfo.ReconstructedWindowGroup)
		/// </summary>
		/// <param name="questionToReconstruct">The question to locate the answer for.</param>
		/// <param name="reconstructParam">ReconstructWindowGroupParam containing parameters needed to perform reconstruction.</param>
		/// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		/// <param name="selectedAnswer">The out AnswerTag to be populated if question is answerable (not entered via text box)</param>
		/// <param name="answerText">The out answerText to be populated if question is entered via textbox</param>
		private static void GetAnswerFromQuestion(
			QuestionInformation questionToReconstruct,
			ReconstructWindowGroupParam reconstructParam,
			ReconstructWindowGroupInfo reconstructInfo,
			out AnswerTag selectedAnswer,
			out string answerText)
		{
			selectedAnswer = null;
			answerText = null;
			if (questionToReconstruct.EnteredViaTextBox)
			{
				answerText = questionToReconstruct.AnswerText;
			}
			else
			{
				// The enumeration is only driven to fill selectedAnswer through the out parameter;
				// it stops at the first point where that is set, and may end with it still null.
				foreach (AnswerTag answerToEvaluate in BusinessLogicQandA.GetAnswersForQuestion(questionToReconstruct, out selectedAnswer, reconstructParam.WindowGroupToReconstruct.ParadigmPlusAppConfig.DisplayUnansweredAnswer, reconstructParam.NumericDisplayParams, reconstructParam.WindowGroupToReconstruct, false, reconstructInfo.AllDataAccessToReconstruct))
				{
					if (selectedAnswer != null)
					{
						break;
					}
				}
			}
		}

		/// <summary>
		/// Answer a DEC question based on reconstructed question information
		/// </summary>
		/// <param name="questionToReconstruct">QuestionInformationWithParents representing question that contains reconstructed answer information.</param>
		/// <param name="questionToAnswer">QuestionInformationWithParents representing question to MODIFY</param>
		/// <param name="reconstructParam">ReconstructWindowGroupParam containing parameters needed to perform reconstruction.</param>
		/// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		/// <param name="outputResults">PKTestingReconstructConfigurationOutput to keep track of reconstructed answers for metric purposes.</param>        
		/// <param name="selectedAnswer">The AnswerTag to use if question is multi-choice in nature.</param>
		/// <param name="answerText">The answer text to use if question is text based.</param>
		/// <param name="targetDimension">The string to use with targeting a specific dimension.</param>
		/// <param name="answeredBy">Enum determining whether to use the From Template or Reconstruct Window Group answer tags on questions</param>
		private static void AnswerNonProductSelectionQuestion(
			QuestionSectionInformation.QuestionInformationWithParents questionToReconstruct,
			QuestionSectionInformation.QuestionInformationWithParents questionToAnswer,
			ReconstructWindowGroupParam reconstructParam, 
			ReconstructWindowGroupInfo reconstructInfo,
			PKTestingReconstructConfigurationOutput outputResults,
			AnswerTag selectedAnswer,
			string answerText,
			out string targetDimension,
			AnsweredBy answeredBy)
		{
			targetDimension = string.Empty;
			// Locked questions are skipped entirely: no answer is applied and no match, mismatch
			// or timing metric is recorded.
			if (!questionToAnswer.Question.IsLocked)
			{
				// reconstructed question might not be final, so we need to fill in the result from the actual question - its what we want to see
				// in mismatch reconstruct reports
				PKTestingMismatchQuestionDetails details = questionToAnswer.GetMismatchDetails();
				// Details are filled from the live question in the new configuration, not the
				// configured one, so reports show the value the rebuild actually produced.
				details.DefaultedAnswer = questionToAnswer.Question.AnswerText;

				if (selectedAnswer != null)
				{
					details.ChosenAnswer = selectedAnswer.AnswerText;
				}
				else
				{
					details.ChosenAnswer = answerText;
				}

				// Answers are compared case-insensitively; only a real difference leads to
				// applying an answer, otherwise the question is counted as a default match below.
				if (string.Compare(questionToReconstruct.Question.AnswerText, questionToAnswer.Question.AnswerText, StringComparison.InvariantCultureIgnoreCase) != 0)
				{
					// A configured answer equal to Strings.AnswersDiffer is not applied directly;
					// instead the question is added to the forced differs list and the sections
					// are rebuilt so its breakout questions appear.
					if (questionToReconstruct.Question.AnswerText != Strings.AnswersDiffer)
					{
						// Time the question change in this scope
						Stopwatch questionChangeTimer = new Stopwatch();
						questionChangeTimer.Start();

						bool rebuild = false;
						bool isLinearspecialMeasure = false;
						bool bypassGarageMethods = false;
						TimedInfoOperation timedInfoOperation = TimedInfoOperation.None;
						int currentWrapping = 0;
						
						// Get wrapping
						if (questionToAnswer.Question.WrappingIndex != null)
						{
							// A wrapping index on the question itself takes precedence over the
							// one on its parent section.
							currentWrapping = questionToAnswer.Question.WrappingIndex.Value;
						}
						else
						{
							currentWrapping = questionToAnswer.ParentSection.WrappingIndex;
						}

						if (selectedAnswer != null)
						{
							// An empty or whitespace current answer counts as unanswered; any
							// other current answer counts as a default mismatch, because the
							// configured answer differs from it.
							if (questionToAnswer.Question.AnswerText == null || questionToAnswer.Question.AnswerText.Trim().Length == 0)
							{
								if (!outputResults.UXMetrics.UnansweredQuestions.Contains(details))
								{
									outputResults.UXMetrics.UnansweredQuestions.Add(details);
								}
								UpdateUnansweredMetric(questionToAnswer.Question.QuestionClass, outputResults);
							}
							else
							{
								if (!outputResults.UXMetrics.DefaultMismatchQuestions.Contains(details))
								{
									outputResults.UXMetrics.DefaultMismatchQuestions.Add(details);
								}
								UpdateDefaultMismatchMetric(questionToAnswer.Question.QuestionClass, outputResults);
							}
							AddReconstructQuestionInfo(selectedAnswer, null, questionToAnswer.Question, outputResults, false);
							BusinessLogicQandA.ApplyMultiChoiceNonProductSelectionAnswer(questionToAnswer.Question, selectedAnswer,
								ref rebuild, ref isLinearspecialMeasure, ref bypassGarageMethods, ref timedInfoOperation,
								ref targetDimension, BusinessLogicQandA.GetTipToTipDimensionListForCurrentQuestion(reconstructInfo.NewQuestionSections, questionToAnswer.Question),
								reconstructInfo.ReconstructedWindowGroup, reconstructParam.NumericDisplayParams, reconstructInfo.ForceDiffersBreakoutsForQuestions,
								reconstructInfo.BusLogicWrapping, currentWrapping, answeredBy, null);
						}
						else
						{
							// On the text path an empty answer is counted as unanswered only for
							// Information stop types; an empty answer of another stop type is
							// counted in neither list.
							if (string.IsNullOrEmpty(questionToAnswer.Question.AnswerText) && questionToAnswer.Question.StopType == StopTypeEnum.Information)
							{
								if (!outputResults.UXMetrics.UnansweredQuestions.Contains(details))
								{
									outputResults.UXMetrics.UnansweredQuestions.Add(details);
								}
								UpdateUnansweredMetric(questionToAnswer.Question.QuestionClass, outputResults);
							}
							else if(!string.IsNullOrEmpty(questionToAnswer.Question.AnswerText))
							{
								if (!outputResults.UXMetrics.DefaultMismatchQuestions.Contains(details))
								{
									outputResults.UXMetrics.DefaultMismatchQuestions.Add(details);
								}
								UpdateDefaultMismatchMetric(questionToAnswer.Question.QuestionClass, outputResults);
							}
							AddReconstructQuestionInfo(null, answerText, questionToAnswer.Question, outputResults, false);
							bool skipSettingAnswer = false;
							BusinessLogicQandA.ApplyTextNonProductSelectionAnswer(questionToAnswer.Question, answerText, ref skipSettingAnswer,
								ref bypassGarageMethods, ref timedInfoOperation,
								ref targetDimension, BusinessLogicQandA.GetTipToTipDimensionListForCurrentQuestion(reconstructInfo.NewQuestionSections, questionToAnswer.Question),
								reconstructInfo.ReconstructedWindowGroup, reconstructParam.NumericDisplayParams, reconstructInfo.ForceDiffersBreakoutsForQuestions,
								reconstructInfo.BusLogicWrapping, currentWrapping, ref isLinearspecialMeasure, answeredBy, null);
							// Text answers always trigger a rebuild; multi-choice answers rebuild
							// only when ApplyMultiChoiceNonProductSelectionAnswer sets rebuild.
							rebuild = true;
						}
						// The flag set by the apply call is stored here because RunUpdateTheWorld
						// reads ResetGrilleTruncation from reconstructInfo; if it is set after the
						// rebuild, the rebuild uses a stale value.
						reconstructInfo.ResetGrilleTruncation = bypassGarageMethods;

						if (rebuild)
						{
							RunUpdateTheWorld(reconstructParam, reconstructInfo);
						}

						// Capture Question change metrics
						questionChangeTimer.Stop();

						// The timing covers applying the answer and any rebuild, so rebuild cost
						// is part of each question's change time.
						details.QuestionChangeTime = questionChangeTimer.Elapsed.TotalMilliseconds;
						UpdateQuestionChangeTimeMetric(questionToAnswer.Question.QuestionClass, outputResults, details);
					}
					else
					{
						// need to add all DiffersAvailable
						reconstructInfo.ForceDiffersBreakoutsForQuestions.Add(questionToAnswer.Question.UniqueIdentifier);
						// The section caches are passed in and reused here, unlike the fresh
						// caches AddWindowsetAndQA creates before its first rebuild.
						reconstructInfo.NewQuestionSections =
							BusinessLogicQandA.GetQuestionSectionsForWindowGroup(
								reconstructInfo.ReconstructedWindowGroup,
								reconstructParam.NumericDisplayParams,
								false,
								false,
								reconstructInfo.WindowGroupTipToTipDimensionIDs,
								reconstructInfo.WindowSetStaticPropIDs,
								reconstructInfo.WindowSetDimensionCache,
								reconstructInfo.ForceDiffersBreakoutsForQuestions,
								reconstructInfo.HorizontalMullExtensibleQuestionsCache,
								reconstructInfo.VerticalMullExtensibleQuestionsCache,
								reconstructInfo.WrappingQuestionCache,
								reconstructInfo.WrappingCategoryCache);
					}
				}
				else
				{
					// A question already counted as a mismatch or unanswered on an earlier pass is
					// not counted again as a match, even if its answers now agree.
					if (!outputResults.UXMetrics.DefaultMatchQuestions.Contains(details)
						&& !outputResults.UXMetrics.DefaultMismatchQuestions.Contains(details)
						&& !outputResults.UXMetrics.UnansweredQuestions.Contains(details))
					{
						outputResults.UXMetrics.DefaultMatchQuestions.Add(details);
						UpdateDefaultMatchMetric(questionToAnswer.Question.QuestionClass, outputResults);
					}
				}
			}
		}

		/// <summary>
		/// Answer a product selection question based on reconstructed question information
		/// </summary>
		/// <param name="reconstructParam">ReconstructWindowGroupParam containing parameters needed to perform reconstruction.</param>
		/// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		/// <param name="questionToReconstruct">QuestionInformation representing question that contains reconstructed answer information.</param>
		/// <param name="questionIndex">Integer representing question index in new configuration.</param>
		/// <param name="reconstructOutput">PKTestingReconstructConfigurationOutput to keep track of reconstructed answers for metric purposes.</param>        
		/// <returns>True if all product selection questions were answered (through SelectProductSelectionAnswerReturn.NewQuestion being null) and DEC load logic was called, false otherwise.</returns>
		private static bool ReconstructProductSelectionQuestion(
			QuestionInformation questionToReconstruct, 
			ReconstructWindowGroupParam reconstructParam, 
			ReconstructWindowGroupInfo reconstructInfo,
			int questionIndex,
			PKTestingReconstructConfigurationOutput reconstructOutput)
		{
			AnswerTag answerToEvaluate = null;
			string answerText = null;
			if (questionToReconstruct.EnteredViaTextBox)
			{
				answerText = questionToReconstruct.AnswerText;
			}
			else if (questionToReconstruct.QuestionClass == QuestionClass.LayoutQuestion)
			{
				foreach (AnswerTag decAnswerToEvaluate in BusinessLogicQandA.GetAnswersForQuestion(questionToReconstruct, out answerToEvaluate, reconstructParam.WindowGroupToReconstruct.ParadigmPlusAppConfig.DisplayUnansweredAnswer, reconstructParam.NumericDisplayParams, reconstructParam.WindowGroupToReconstruct, false, reconstructInfo.AllDataAccessToReconstruct))
				{
					if (answerToEvaluate != null)
					{
						break;
					}
				}
			}
			else
			{
				foreach (AnswerTag nomenclatureAnswerToEvaluate in ItemBusinessLogic.GetAnswersForProductSelectionQuestion(questionToReconstruct, out answerToEvaluate, reconstructInfo.InitialProductTree, new List<QuickCode>(), reconstructInfo.AllDataAccessToReconstruct, reconstructInfo.NewProductSelectionSection))
				{
					if (answerToEvaluate != null)
					{
						break;
					}
				}				
			}

			// Either all questions are valid or configuration code will attempt to load the invalid nomenclature - either way replicate behavior and
			// try to answer product selection - at least we will have max data when we log the reconstruction output to table for analysis later
			if ((answerToEvaluate == null && string.IsNullOrEmpty(answerText)) 
				|| AnswerProductSelectionQuestion(
					reconstructParam,
					reconstructInfo,
					answerToEvaluate,
					answerText,
					questionIndex,
					reconstructOutput))
			{
				return true;
			}
			return false;             
		}

		/// <summary>
		/// Adds information for current question to ReconstructAnsweredQuestionInformation in reconstructOutput.
		/// </summary>
		/// <param name="selectedAnswer">The current AnswerTag selected by actual question of reconstructed window group.</param>
		/// <param name="answerText">The current answerText selected by actual question of reconstructed window group.</param>
		/// <param name="questionInfo">The QuestionInformation for the current question we are answering.</param>
		/// <param name="reconstructOutput">The PKTestingReconstructConfigurationOutput object to update.</param>
		/// <param name="isDecLoadQuestion">Whether the question is a DEC load question, which will prevent utilizing answer tags since goal is to equip unit by default.</param>		
		private static void AddReconstructQuestionInfo(
			AnswerTag selectedAnswer,
			string answerText,
			QuestionInformation questionInfo,
			PKTestingReconstructConfigurationOutput reconstructOutput,
			bool isDecLoadQuestion)
		{
			int questionType = 0;
			int? questionAnswerId = null;
			string questionAnswer = null;
			if (questionInfo.QuestionType != null)
			{
				// A missing question type is stored as 0.
				questionType = Convert.ToInt32(questionInfo.QuestionType.Value);
			}			
			if (selectedAnswer != null)
			{
				// With an answer tag the stored value is its identifier; otherwise it falls back
				// to the raw text, which may be null.
				questionAnswer = BusinessLogicQandA.GetAnswerIdentifier(selectedAnswer);
			}
			else
			{
				// Fallback to answertext since we don't know what key to go on here - if it fails it fails
				questionAnswer = answerText;
			}

			ReconstructAnsweredQuestionInformation answeredQuestion = new ReconstructAnsweredQuestionInformation(questionInfo.UniqueIdentifier, 
				questionType, questionAnswer, 
				questionInfo.IsDiffersBreakoutQuestion, questionAnswerId, questionInfo.QuestionClass.ToString(), isDecLoadQuestion,
				questionInfo.QuestionText, questionInfo.AnswerText);
			reconstructOutput.QuestionsAnswered.Add(answeredQuestion);
		}

		/// <summary>
		/// Answer the provided product selection question if it's valid via business logic
		/// </summary>
		/// <param name="reconstructParam">ReconstructWindowGroupParam containing parameters needed to perform reconstruction.</param>
		/// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		/// <param name="selectedAnswer">Selected answer to apply to current question based on AnswerTag from actual question.</param>
		/// <param name="answerText">Selected answer text to apply based on AnswerText from actual question.</param>
		/// <param name="questionIndex">Question index of currently selected question.</param>
		/// <param name="outputResults">PKTestingReconstructConfigurationOutput to keep track of reconstructed answers for metric purposes.</param>        
		/// <returns>True if question is last one available (remaining available producs selection questions have no answers and attempting to displa dimensions/grilles), false if there are more questions left</returns>
		private static bool AnswerProductSelectionQuestion(
			ReconstructWindowGroupParam reconstructParam, 
			ReconstructWindowGroupInfo reconstructInfo,
			AnswerTag selectedAnswer,
			string answerText, 
			int questionIndex, 
			PKTestingReconstructConfigurationOutput outputResults)
		{
			bool foundEnoughProductSelectionAnswers = false;
			
			// Product selection questions are counted here rather than through
			// UpdateTotalQuestionMetric, once per call, so repeated calls for the same index each
			// add to the total.
			outputResults.UXMetrics.ProductSelectionUXMetrics.TotalNumberOfQuestions++;
			bool isDefaultProduct = false;
			bool performingTableUpdateCommand = false;
			bool rebuild = false;
			AWindowset currentWindowset = null;
			// Retain existing window set for reconstructed window set
			SelectProductSelectionAnswerReturn answerReturn = ItemBusinessLogic.SelectProductSelectionAnswer(
				new SelectProductSelectionAnswerParams(
					reconstructInfo.AddFormBusLogicReconstructed,
					reconstructInfo.AllDataAccessReconstructed,
					isDefaultProduct,
					CurrentConfiguratorState.ProductSelectionForNewLine,
					reconstructInfo.InitialProductTree,
					questionIndex,
					reconstructInfo.NewProductSelectionSection.SubQuestions[questionIndex],
					reconstructInfo.BusLogicLayoutQuestions,
					reconstructParam.NumericDisplayParams,
					performingTableUpdateCommand,
					reconstructInfo.NewProductSelectionSection,
					reconstructInfo.ProductSelectionWindowset,
					rebuild,
					selectedAnswer,
					answerText,
					currentWindowset,
					reconstructInfo.ReconstructedWindowGroup), AnsweredBy.ReconstructWindowGroup);
			// The window set returned here has to be fed back in on the next call, which keeps the
			// product selection choices building on one window set.
			reconstructInfo.ProductSelectionWindowset = answerReturn.ProductSelectionWindowset;

			// Track layout which is the only pre-populated product selection question to prevent endless loop by just setting answer every time
			if (reconstructInfo.NewProductSelectionSection.SubQuestions[questionIndex].QuestionClass 
				== QuestionClass.LayoutQuestion)
			{
				AddReconstructQuestionInfo(selectedAnswer, answerText, reconstructInfo.NewProductSelectionSection.SubQuestions[questionIndex], outputResults, answerReturn.NewQuestion == null);				
			}

			// A null NewQuestion means product selection is finished; the window set is then added
			// and the first set of DEC sections is built, with that time recorded as LoadDECTime.
			if (answerReturn.NewQuestion == null)
			{
				// Question has no more questions to answer (rest of window group is displayed (garages etc)
				Stopwatch timer = new Stopwatch();
				timer.Start();
				AddWindowsetAndQA(reconstructParam, reconstructInfo);
				timer.Stop();
				outputResults.PerformanceMetrics.LoadDECTime = timer.Elapsed.TotalMilliseconds;
				foundEnoughProductSelectionAnswers = true;
			}      
			return foundEnoughProductSelectionAnswers;
		}

		/// <summary>
		/// Compares reconstructed question and answer strings just to see if they are the same - this is a bonus feature - if strings don't match
		/// that's fine since we currently don't have
		/// a give way to actually reconstruct question text and answer text. However, this will at least let us know if answers don't match.
		/// </summary>
		/// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		/// <param name="originalQuestionSections">List of QuestionSectionInformation objects representing the questions and answers that were used to equip the unit when it was originally ordered/configured.</param>
		/// <returns>String representing error message or String.Empty if no error occurs</returns>
		private static string CompareReconstructedQandA(ReconstructWindowGroupInfo reconstructInfo, List<QuestionSectionInformation> originalQuestionSections)
		{
			string errorString = string.Empty;			
			for (int i = 0; i < originalQuestionSections.Count; i++)
			{
				// Sections are compared by position; a new list with fewer sections than the
				// original is reported as a mismatch.
				if (i >= reconstructInfo.NewQuestionSections.Count)
				{
					errorString = "Section counts don't match. Original section count: " + originalQuestionSections.Count + " new count: " + reconstructInfo.NewQuestionSections.Count;
					break;
				}
				errorString = CompareSections(originalQuestionSections[i], reconstructInfo.NewQuestionSections[i]);
				
				// If we have error, get out of loop
				if (!string.IsNullOrEmpty(errorString))
				{
					break;
				}
			}

			return errorString;
		}

		/// <summary>
		/// Compares QuestionSectionInformation named originalSection with QuestionInformation named newSection for equality. Equality is determined by
		/// subsection count being the same, subquetion count being the same, question text being the same, answer text being the same, answer counts
		/// being the same (for TextSelect or MultiChoice), etc.
		/// </summary>
		/// <param name="originalSection">QuestionSectionInformation representing section to compare possibly containing nested sections that need to be compared too.</param>
		/// <param name="newSection">QuestionSectionInformation representing section to compare possibly containing nested sections that need to be compared too.</param>
		/// <returns>String representing error for mismatch or String.Empty of successful equality check.</returns>
		private static string CompareSections(QuestionSectionInformation originalSection, QuestionSectionInformation newSection)
		{
			string errorString = string.Empty;			
			
			// Only the first difference found is reported; all later comparisons stop when a
			// non-empty error string comes back.
			if (string.Compare(originalSection.SectionName, newSection.SectionName, StringComparison.InvariantCultureIgnoreCase) != 0)
			{
				errorString = "Section names don't match. Original section: " + originalSection.SectionName + " New section: " + newSection.SectionName;					
			}
			else if ((originalSection.SubSections != null && newSection.SubSections == null) 
				|| (originalSection.SubSections != null && newSection.SubSections != null && originalSection.SubSections.Count != newSection.SubSections.Count))
			{
				string originalSubSectionCount = "null";
				if (originalSection.SubSections != null)
				{
					originalSubSectionCount = originalSection.SubSections.Count.ToString();
				}
				string newSubSectionCount = "null";
				if (newSection.SubSections != null)
				{
					newSubSectionCount = newSection.SubSections.Count.ToString();
				}

				errorString = "Section subsections don't match for section " + originalSection.SectionName + " original section subsection count: " + originalSubSectionCount + " new count: " + newSubSectionCount;
			}
			else if (originalSection.SubSections != null && newSection.SubSections != null
				&& originalSection.SubSections.Count == newSection.SubSections.Count)
			{
				for (int i = 0; i < originalSection.SubSections.Count; i++)
				{
					errorString = CompareSections(originalSection.SubSections[i], newSection.SubSections[i]);
					
						// If we have error, get out of loop
					if (!string.IsNullOrEmpty(errorString))
					{
						break;
					}
				}
			}
			else if ((originalSection.SubQuestions != null && newSection.SubQuestions == null) 
				|| (originalSection.SubQuestions != null && newSection.SubQuestions != null 
				&& originalSection.SubQuestions.Count != newSection.SubQuestions.Count))
			{
				string originalSubQuestionCount = "null";
				if (originalSection.SubQuestions != null)
				{
					originalSubQuestionCount = originalSection.SubQuestions.Count.ToString();
				}
				string newSubQuestionCount = "null";
				if (newSection.SubQuestions != null)
				{
					newSubQuestionCount = newSection.SubQuestions.Count.ToString();
				}

				errorString = "Section subquestion don't match for section " + originalSection.SectionName + " original section subquestion count: " + originalSubQuestionCount + " new count: " + newSubQuestionCount;
			}
			else if (originalSection.SubQuestions != null && newSection.SubQuestions != null
				&& originalSection.SubQuestions.Count == newSection.SubQuestions.Count)
			{
				for (int i = 0; i < originalSection.SubQuestions.Count; i++)
				{
					errorString = CompareQuestions(originalSection.SubQuestions[i], newSection.SubQuestions[i]);
					
						// If we have error, get out of loop
					if (!string.IsNullOrEmpty(errorString))
					{
						break;
					}
				}
			}
			return errorString;
		}

		/// <summary>
		/// Compares QuestionInformation named originalQuestion with QuestionInformation named newQuestion for equality. Equality is determined by
		/// if it has subquestions, matching count, question text being the same, answer text being the same, answer counts
		/// being the same (for TextSelect or MultiChoice), etc.
		/// </summary>
		/// <param name="originalQuestion">QuestionInformation representing question to compare.</param>
		/// <param name="newQuestion">QuestionInformation representing question to compare.</param>
		/// <returns>String representing error for mismatch or String.Empty of successful equality check.</returns>
		private static string CompareQuestions(QuestionInformation originalQuestion, QuestionInformation newQuestion)
		{
			string errorString = string.Empty;
			if (string.Compare(originalQuestion.QuestionText, newQuestion.QuestionText, StringComparison.InvariantCultureIgnoreCase) != 0)
			{
				errorString = "Question text doesn't match. Original question: " + originalQuestion.QuestionText + " new question: " + newQuestion.QuestionText;
			}
			else if (string.Compare(originalQuestion.AnswerText, newQuestion.AnswerText, StringComparison.InvariantCultureIgnoreCase) != 0)
			{
				errorString = "Question answer doesn't match. Original question: " + originalQuestion.QuestionText + " answer: " + originalQuestion.AnswerText + " new question answer: " + newQuestion.AnswerText;
			}
			else
			{
				// Perform another check to make sure that answer counts are the same
				if (CompareQuestionAvailableAnswers(originalQuestion, newQuestion, out errorString))
				{
					if ((originalQuestion.SubQuestions != null && newQuestion.SubQuestions == null)
						|| (originalQuestion.SubQuestions != null && newQuestion.SubQuestions != null
						&& originalQuestion.SubQuestions.Count != newQuestion.SubQuestions.Count))
					{
						string originalSubQuestionCount = "null";
						if (originalQuestion.SubQuestions != null)
						{
							originalSubQuestionCount = originalQuestion.SubQuestions.Count.ToString();
						}
						string newSubQuestionCount = "null";
						if (newQuestion.SubQuestions != null)
						{
							newSubQuestionCount = newQuestion.SubQuestions.Count.ToString();
						}

						errorString = "Question subquestion don't match for question " + originalQuestion.QuestionText + " original question subquestion count: " + originalSubQuestionCount + " new count: " + newSubQuestionCount;
					}
					else if (originalQuestion.SubQuestions != null && newQuestion.SubQuestions != null
						&& originalQuestion.SubQuestions.Count == newQuestion.SubQuestions.Count)
					{
						for (int i = 0; i < originalQuestion.SubQuestions.Count; i++)
						{
							errorString = CompareQuestions(originalQuestion.SubQuestions[i], newQuestion.SubQuestions[i]);
							
								// If we have error, get out of loop
							if (!string.IsNullOrEmpty(errorString))
							{
								break;
							}
						}
					}
				}
			}
			return errorString;
		}

		/// <summary>
		/// Compares QuestionInformation named originalQuestion with QuestionInformation named newQuestion for equality.
		/// </summary>
		/// <param name="originalQuestion">QuestionInformation representing question to compare.</param>
		/// <param name="newQuestion">QuestionInformation representing question to compare.</param>
		/// <param name="errorMessage">String representing error if counts don't match or empty string if they do.</param>
		/// <returns>True if counts are the same, false otherwise</returns>
		private static bool CompareQuestionAvailableAnswers(QuestionInformation originalQuestion, QuestionInformation newQuestion, out string errorMessage)
		{
			errorMessage = string.Empty;
			bool counCheckSuccessful = true;

			if (originalQuestion.QuestionType != null )
			{
				if(originalQuestion.QuestionType.Value == QuestionTypes.MultiChoice ||
					originalQuestion.QuestionType.Value == QuestionTypes.TextSelect)
				{
					if (originalQuestion.Question != null && newQuestion.Question != null)
					{
						// Answer counts are checked only for MultiChoice and TextSelect questions,
						// based on the original's type; any other type always passes.
						if ((originalQuestion.Question.Answers != null && newQuestion.Question.Answers == null)
							|| (originalQuestion.Question.Answers != null && newQuestion.Question.Answers != null && originalQuestion.Question.Answers.Count != newQuestion.Question.Answers.Count))
						{
							counCheckSuccessful = false;

							string originalAnswerCount = "null";
							if (originalQuestion.Question.Answers != null)
							{
								originalAnswerCount = originalQuestion.Question.Answers.Count.ToString();
							}
							string newAnswerCount = "null";
							if (newQuestion.Question.Answers != null)
							{
								newAnswerCount = newQuestion.Question.Answers.Count.ToString();
							}

							errorMessage = "Question answer count doesn't match for question " + originalQuestion.QuestionText + " original question answer count: " + originalAnswerCount + " new count: " + newAnswerCount;
						}
					}
				}
			}

			return counCheckSuccessful;
		}

		/// <summary>
		/// Clones AWindowGroup and populates business logic objects needed for reconstruction.
		/// </summary>
		/// <param name="reconstructParam">ReconstructWindowGroupParam containing parameters needed to perform reconstruction.</param>
		/// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		private static void PopulateBusinessLogicObjects(ReconstructWindowGroupParam reconstructParam,
			ReconstructWindowGroupInfo reconstructInfo)
		{
			// Dummy value for final call
			bool performingUpdateTableCommand = true;

			// We don't want to change the configuration we are analyzing
			reconstructInfo.AllDataAccessToReconstruct = reconstructParam.AllDataAccess;
			// The reconstruction works on a clone so the configuration being analysed stays
			// untouched; the two business logic sets below are bound one to each copy.
			reconstructInfo.AllDataAccessReconstructed = reconstructParam.AllDataAccess.Clone();

			// Create business logic objects for both sets of datas
			reconstructInfo.AddFormBusLogicToReconstruct = new AddFormBusinessLogic(
				reconstructInfo.AllDataAccessToReconstruct, 
				reconstructParam.ConfiguratorAppObject, 
				performingUpdateTableCommand);
			reconstructInfo.ItemBusLogicToReconstruct = new ItemBusinessLogic(
				reconstructInfo.AllDataAccessToReconstruct, 
				reconstructParam.WindowGroupToReconstruct.ParadigmPlusAppConfig,
				reconstructParam.AppObject);

			reconstructInfo.AddFormBusLogicReconstructed = new AddFormBusinessLogic(
				reconstructInfo.AllDataAccessReconstructed, 
				reconstructParam.ConfiguratorAppObject, 
				performingUpdateTableCommand);
			reconstructInfo.ItemBusLogicReconstructed = new ItemBusinessLogic(
				reconstructInfo.AllDataAccessReconstructed, 
				reconstructParam.WindowGroupToReconstruct.ParadigmPlusAppConfig,
				reconstructParam.AppObject);

			reconstructInfo.BusLogicLayoutQuestions = new BusinessLogicLayoutQuestions(reconstructParam.ConfiguratorAppObject, performingUpdateTableCommand);
			
			reconstructInfo.BusLogicDEC = new BusinessLogicDEC(reconstructParam.ConfiguratorAppObject, performingUpdateTableCommand);

			reconstructInfo.BusLogicWrapping = new BusinessLogicWrapping(reconstructParam.ConfiguratorAppObject, performingUpdateTableCommand);
		}

        /// <summary>
        /// Adds Window Sets and Question and Answers to cloned window group in ItemBusinessLogic
        /// </summary>
        /// <param name="reconstructParam">ReconstructWindowGroupParam containing parameters needed to perform reconstruction.</param>
        /// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		private static void AddWindowsetAndQA(
			ReconstructWindowGroupParam reconstructParam, 
			ReconstructWindowGroupInfo reconstructInfo)
		{
			bool rulesEngineVisited = false;
			AWindowGroup windowGroupReference = reconstructInfo.ReconstructedWindowGroup;
			
			reconstructInfo.AddFormBusLogicReconstructed.RunLogicForWindowSetAdd(out rulesEngineVisited, 
				ref windowGroupReference, reconstructInfo.ProductSelectionWindowset, EUnitType.Custom, null, Guid.Empty, null);

			// Perform mull validation just like it happens in BusinessLogicLayoutQuestions.PerformLayout
			reconstructInfo.AddFormBusLogicReconstructed.PerformMullValidation(reconstructInfo.ReconstructedWindowGroup, reconstructInfo.ProductSelectionWindowset);

			// Prepare and execute between sections just like it happens in BusinessLogicLayoutQuestions.PerformLayout
			LimitationList limitations = null;
			int maxRequiredCutlistRow = 0;
			int maxRequiredCutlistColumn = 0;
			BusinessLogicDEC.BetweenInitialProductSelectionAndDEC(reconstructInfo.ReconstructedWindowGroup, null, out limitations, false, ref maxRequiredCutlistRow, ref maxRequiredCutlistColumn, NomenclatureRoles.NotApplicable, null, null, false);

			// Clear out cache objects as they should not persist across update the worlds
			reconstructInfo.WindowGroupTipToTipDimensionIDs = new Dictionary<int, Guid>();
			reconstructInfo.WindowSetStaticPropIDs = new Dictionary<Guid, Dictionary<int, Guid>>();
			reconstructInfo.WindowSetDimensionCache = new Dictionary<Guid, Dictionary<Guid, Guid>>();
			reconstructInfo.HorizontalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
			reconstructInfo.VerticalMullExtensibleQuestionsCache = new Dictionary<int, Guid>();
			reconstructInfo.WrappingCategoryCache = new Dictionary<Guid,Dictionary<Guid,Guid>>();
			reconstructInfo.WrappingQuestionCache = new Dictionary<Guid,Dictionary<Guid,Guid>>();
			// The forced differs list is cleared too; answers of AnswersDiffer add to it again
			// during the DEC pass.
			reconstructInfo.ForceDiffersBreakoutsForQuestions = new List<Guid>();

			RunUpdateTheWorld(reconstructParam, reconstructInfo);
		}

		/// <summary>
		/// Runs update of world and retrieves new question sections
		/// </summary>
		/// <param name="reconstructParam">ReconstructWindowGroupParam containing parameters needed to perform reconstruction.</param>
		/// <param name="reconstructInfo">ReconstructWindowGroupInfo containing business logic and other objects needed for reconstruction.</param>
		private static void RunUpdateTheWorld(
			ReconstructWindowGroupParam reconstructParam, 
			ReconstructWindowGroupInfo reconstructInfo)
		{
            // The world update must run before the sections are read, because the new question
            // sections are built from the updated window group.
            BusinessLogicQandA.RunUpdateTheWorld(reconstructInfo.ReconstructedWindowGroup, false, 
				reconstructInfo.ResetGrilleTruncation, false, true);

			reconstructInfo.NewQuestionSections =
				BusinessLogicQandA.GetQuestionSectionsForWindowGroup(
					reconstructInfo.ReconstructedWindowGroup,
						reconstructParam.NumericDisplayParams,
						false,
						false,
						reconstructInfo.WindowGroupTipToTipDimensionIDs,
						reconstructInfo.WindowSetStaticPropIDs,
						reconstructInfo.WindowSetDimensionCache,
						reconstructInfo.ForceDiffersBreakoutsForQuestions,
						reconstructInfo.HorizontalMullExtensibleQuestionsCache,
						reconstructInfo.VerticalMullExtensibleQuestionsCache,
					reconstructInfo.WrappingQuestionCache,
					reconstructInfo.WrappingCategoryCache);
		}

        /// <summary>
        /// Retrieves question to answer based on question indexes
        /// </summary>
        /// <param name="questionSections">List of QuestionSectionInformation objects containing the questions of interest.</param>
        /// <param name="sectionIndex">The section index to check first.</param>
        /// <param name="subSectionIndex">The sub section index to check if available.</param>
        /// <param name="questionIndex">The question index within the section or sub section to locate next.</param>
        /// <param name="subQuestionIndex">The sub question index to check if available.</param>
        /// <returns>QuestionInformation representing question to answer or null if none found.</returns>
		private static QuestionInformation GetQuestionToAnswer(List<QuestionSectionInformation> questionSections,
			int sectionIndex, int subSectionIndex, int questionIndex, int subQuestionIndex)
		{
			QuestionInformation questionToAnswer = null;
			if (sectionIndex >= 0 && questionSections != null && questionSections.Count > 0)
			{
				QuestionSectionInformation section = questionSections[sectionIndex];
				if (subSectionIndex >= 0)
				{
					// A subsection index of zero or more assumes the section has SubSections; a
					// null list will throw.
					section = section.SubSections[subSectionIndex];
				}
				if (section != null && section.SubQuestions != null && section.SubQuestions.Count > 0 && questionIndex >= 0)
				{
					QuestionInformation question = section.SubQuestions[questionIndex];
					// A negative sub-question index, or a question with no sub-questions, falls
					// back to the question itself.
					if (subQuestionIndex >= 0 && question.SubQuestions != null && question.SubQuestions.Count > 0)
					{
						questionToAnswer = question.SubQuestions[subQuestionIndex];
					}
					else
					{
						questionToAnswer = question;
					}					
				}
			}
			return questionToAnswer;
		}
		#endregion
	}
}
