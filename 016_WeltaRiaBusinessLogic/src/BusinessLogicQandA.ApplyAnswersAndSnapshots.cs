/*
 * Applies a user's answer to one configuration question and builds Q&A snapshot lists for a window
 * group. The two Apply methods take a text or multiple-choice answer, dispatch on the question's
 * QuestionClass and hand the work to the matching handler: windowset, window group, common,
 * per-window, wrapping, mull, special-order or room-comment. Results go back through ref
 * parameters such as the change flag, timed operation and target dimension. Each Apply method then
 * drops the question from the caller's forced-differs and forced-common lists. The snapshot
 * builders either walk prepared steps or generate DEC-mode question sections for the group's
 * selected objects, and each appends into one shared list.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.CommonQAManagement;
using WeltaRia.Data;
using System;
using System.Collections;
using System.Collections.Generic;

namespace WeltaRia.BusinessLogic
{
	public partial class BusinessLogicQandA
	{
		#region Public Methods
		/// <summary>
		/// Only MyFavoritesFolder counts as an icon. Every other listed image type returns false,
		/// None throws ArgumentException, and any enum value not listed throws
		/// NotImplementedException, so a new image type must be added here before it is passed in.
		/// </summary>
		public static bool IsIcon(HardcodedImageType imageType)
		{
			bool retVal = false;
			switch (imageType)
			{
				case HardcodedImageType.MissingImage:
				case HardcodedImageType.NoImageProduct:
				case HardcodedImageType.NoImageFolder:
				case HardcodedImageType.AlignedWith:
				case HardcodedImageType.CommonFrame:
				case HardcodedImageType.FactoryMull:
				case HardcodedImageType.FieldMull:
				case HardcodedImageType.Yes:
				case HardcodedImageType.No:
				case HardcodedImageType.LeftFacing:
				case HardcodedImageType.RightFacing:
                case HardcodedImageType.GrowAsNeeded:
                case HardcodedImageType.KeepSize:
                    retVal = false;
					break;
				case HardcodedImageType.MyFavoritesFolder:
					retVal = true;
					break;
				case HardcodedImageType.None:
					throw new ArgumentException("Image type cannot be None.");
				default:
					throw new NotImplementedException(String.Format("Have not implemented image type {0}.",imageType.ToString()));
			}
			return retVal;
		}
		#endregion

		#region Internal Methods
		/// <summary>
		/// Picks the first non-null source in the order Question, then TreeNode, then
		/// GrilleQuestion. When a question has both a Question and a TreeNode, the Question's name
		/// wins. Returns an empty string when all three are null.
		/// </summary>
		public static string GetQuestionDisplayName(QuestionInformation QuestionInfo)
		{
			string returnValue = String.Empty;
			if (QuestionInfo.Question != null)
			{
				returnValue = QuestionInfo.Question.DisplayName;
			}
			else if (QuestionInfo.TreeNode != null)
			{
				returnValue = QuestionInfo.TreeNode.DisplayName;
			}
			else if ( QuestionInfo.GrilleQuestion != null)
			{
				returnValue = QuestionInfo.GrilleQuestion.DisplayName;
			}
			return returnValue;
		}

		/// <summary>
		/// Returns the TriggerChange flag set by WindowsetPropChanged. TargetDimension stays null
		/// unless that flag is true. bAutoAdvance is only written for a non-null dimension answered
		/// with text; for any other answer it keeps the caller's value.
		/// </summary>
		private static bool HandleWindowsetDimensionChange(QuestionInformation QuestionInfo, Dimension Dimension, PropChangedAnswer NewAnswer, QuestionClass QuestionClass, out TimedInfoOperation TimedInfoOperation,
			out String TargetDimension, DimensionList TipToTipDimensionList, AWindowGroup WindowGroup, NumericDisplayParameters NumericDisplayParameters,
            ref bool bAutoAdvance, AnsweredBy answeredBy)
		{
			WindowsetPropChangedParams WindowsetPropChangedParms;
			bool TriggerChange;
			TargetDimension = null;
			// The substitute list is local to this call, so anything WindowsetPropChanged adds to
			// it is not seen by the caller.
			if (TipToTipDimensionList == null)
			{
				TipToTipDimensionList = new DimensionList();
			}
			WindowsetPropChangedParms =
				new WindowsetPropChangedParams(Dimension, NewAnswer, QuestionClassStatic.TranslateQuestionClassToWindowSetDimensionType(QuestionClass), QuestionInfo.Windowset, WindowGroup, ShowDrawingCoords(WindowGroup), TipToTipDimensionList);
			WindowsetPropChanged(WindowsetPropChangedParms, NumericDisplayParameters, answeredBy);
			TriggerChange = WindowsetPropChangedParms.TriggerChange;
            // Reads Dimension.Value after WindowsetPropChanged has run and compares it with the
            // typed text parsed to a float. Auto-advance is true only when the two are exactly
            // equal. The UOM-conversion flag comes from the Question when there is one and
            // otherwise from the Dimension.
            if (Dimension != null && NewAnswer.AnswerType == PropChangedAnswer.AnswerTypes.Text)
            {
                float value = 0f;
                bool convertUom = (QuestionInfo.Question == null ? Dimension.ConvertUOM : QuestionInfo.Question.UOMConversion);
                CommonFunctions.TryParseFreeNumeric(out value, NewAnswer.Text, convertUom,
                    NumericDisplayParameters.ConvertMeasurementValues,
                    NumericDisplayParameters.DisplayMeasurementType,
                    NumericDisplayParameters.BackendMeasurementType);
                bAutoAdvance = Dimension.Value == value;
            }
			TimedInfoOperation = WindowsetPropChangedParms.Operation;
			if (TriggerChange)
			{
				// The windows are refilled before center stacking is reapplied, so the stack is
				// laid out against the updated sizes. TargetDimension is taken only when a change
				// was triggered.
				QuestionInfo.Windowset.FillWindowsWrap();
				if (QuestionInfo.Windowset.CenterStacked)
				{
					Applicator pp = new CommonQAManagement.Applicator(WindowGroup);
					pp.ApplyCenterStack(QuestionInfo.Windowset, true);
				}
				TargetDimension = WindowsetPropChangedParms.TargetDimension;
			}
			return TriggerChange;
		}

		/// <summary>
		/// Window-group counterpart of the windowset handler. It does not touch auto-advance and
		/// does not refill or center-stack windows. TargetDimension is always overwritten with the
		/// value from WindowGroupPropChanged, whether or not a change was triggered.
		/// </summary>
		private static bool HandleWindowGroupDimensionChange(Dimension Dimension, PropChangedAnswer NewAnswer, QuestionClass QuestionClass, 
			out TimedInfoOperation TimedInfoOperation, out String TargetDimension, DimensionList TipToTipDimensionList, AWindowGroup WindowGroup, 
			NumericDisplayParameters NumericDisplayParameters, AnsweredBy answeredBy)
		{
			WindowGroupPropChangedParams WindowGroupPropChangedParms;
			TargetDimension = String.Empty;
			if (TipToTipDimensionList == null)
			{
				TipToTipDimensionList = new DimensionList();
			}
			WindowGroupPropChangedParms =
				new WindowGroupPropChangedParams(Dimension, NewAnswer, QuestionClassStatic.TranslateQuestionClassToWindowGroupDimensionType(QuestionClass), WindowGroup, TipToTipDimensionList);
			WindowGroupPropChanged(WindowGroupPropChangedParms, NumericDisplayParameters, answeredBy);
			TimedInfoOperation = WindowGroupPropChangedParms.Operation;
			TargetDimension = WindowGroupPropChangedParms.TargetDimension;
			return WindowGroupPropChangedParms.TriggerChange;
		}

        /// <summary>
        /// Routes a free-text answer to the handler for the question's class and reports the
        /// outcome through the ref parameters. Only the outputs a branch assigns are changed; the
        /// rest keep the caller's values. For example, the mull branch writes only triggerChange,
        /// and the window-group branch leaves autoAdvance alone. An unlisted class throws before
        /// the forced-differs and forced-common lists are touched.
        /// </summary>
        public static void ApplyTextNonProductSelectionAnswer(QuestionInformation targetQuestion, string newAnswer, ref bool triggerChange, 
            ref bool resetGrilleTruncation, ref TimedInfoOperation timedInfoOperation, ref string targetDimension, DimensionList tipToTipDimensionList, 
			AWindowGroup windowGroup, NumericDisplayParameters numericDisplayParameters, 
			List<Guid> forceDiffersBreakoutsForQuestions, BusinessLogicWrapping businessLogicWrapping, int wrappingIndex, ref bool autoAdvance,
            AnsweredBy answeredBy, List<Guid> forceCommonQuestions)
		{
			CommonPropChangedParams CommonPropChangedParms;
			PropChangedParams PropChangedParms;
			QuestionClass QuestionClass;
			MullHelper[] mullHelpers;
			HandleQuestionChangeResult result;

			QuestionClass = targetQuestion.QuestionClass;
			switch (QuestionClass)
			{
				case QuestionClass.WindowSetDimension:
				case QuestionClass.WindowSetTipToTipDimension:
				case QuestionClass.WindowSetStartX:
				case QuestionClass.WindowSetStartY:
				case QuestionClass.WindowSetEndX:
				case QuestionClass.WindowSetEndY:

					// Windowset size and start/end coordinate answers all go through the windowset
					// handler. That handler may refill and re-center-stack the windowset when a
					// change is triggered.
					triggerChange = HandleWindowsetDimensionChange(targetQuestion, targetQuestion.Dimension, new PropChangedAnswer(newAnswer),
						QuestionClass, out timedInfoOperation, out targetDimension, tipToTipDimensionList, windowGroup, numericDisplayParameters, ref autoAdvance, answeredBy);
					break;
				case QuestionClass.WindowGroupDimension:
				case QuestionClass.WindowGroupTipToTipDimension:
					triggerChange = HandleWindowGroupDimensionChange(targetQuestion.Dimension, new PropChangedAnswer(newAnswer), QuestionClass, out timedInfoOperation, out targetDimension, tipToTipDimensionList, windowGroup, numericDisplayParameters, answeredBy);
					break;
				case QuestionClass.CommonQuestion:
				case QuestionClass.CommonDimension:
				case QuestionClass.CommonGrilleTypeQuestion:
				case QuestionClass.CommonGrillePatternQuestion:
					// The null sixth argument, -1 and false are fixed for every common-question
					// text answer. The source window GUIDs, target windows, grille applications
					// and grille patterns of the question are passed through unchanged.
					CommonPropChangedParms = new CommonPropChangedParams(
						targetQuestion.QuestionGroup,
						targetQuestion.Question,
						targetQuestion.Dimension,
                        QuestionClassStatic.TranslateQuestionClassToCommonWindowQuestionType(QuestionClass),
						null,
						windowGroup,
						-1,
						false,
						new PropChangedAnswer(newAnswer),
						targetQuestion.SourceWindowGuids,
						targetQuestion.TargetWindows,
						targetQuestion.GrilleApps,
						targetQuestion.GrillePatterns);
					CommonPropChanged(CommonPropChangedParms, numericDisplayParameters, ref autoAdvance, answeredBy);
					resetGrilleTruncation = CommonPropChangedParms.ResetGrilleTruncation;
					triggerChange = CommonPropChangedParms.TriggerChange;
					targetDimension = CommonPropChangedParms.TargetDimension;
					timedInfoOperation = CommonPropChangedParms.Operation;
					break;
				case QuestionClass.WindowQuestion:
				case QuestionClass.WindowDimension:
				case QuestionClass.WindowCommonQuestion:
				case QuestionClass.WindowCommonDimension:
				case QuestionClass.WindowGrilleTypeQuestion:
				case QuestionClass.WindowGrillePatternQuestion:
                case QuestionClass.WindowStartX:


					// Per-window questions act on TargetWindows[0] and its parent windowset, so
					// the question must carry at least one target window. SubUnitsForCommon is
					// passed along so the handler can reach the sub-units sharing the answer.
					PropChangedParms =
						new PropChangedParams(
							targetQuestion.Question,
							targetQuestion.QuestionGroup,
							targetQuestion.Dimension,
							targetQuestion.TargetWindows[0],
							targetQuestion.TargetWindows[0].ParentWindowset,
							windowGroup,
							new PropChangedAnswer(newAnswer),
							targetQuestion.SubUnitsForCommon,
							QuestionClassStatic.TranslateQuestionClassToWindowQuestionType(QuestionClass),
							false);
					
					PropChanged(PropChangedParms, numericDisplayParameters, ref autoAdvance, answeredBy);
					resetGrilleTruncation = PropChangedParms.ResetGrilleTruncation;
					triggerChange = PropChangedParms.TriggerChange;
					timedInfoOperation = PropChangedParms.Operation;
					targetDimension = PropChangedParms.TargetDimension;
					break;
				case QuestionClass.WrappingQuestion:
                    // SetAnswer's return value alone decides triggerChange for wrapping questions.
                    // The timed operation is then always Wrapping.
                    triggerChange = businessLogicWrapping.SetAnswer(windowGroup, wrappingIndex, targetQuestion.Question, newAnswer, 
                        numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType, numericDisplayParameters.DisplayMeasurementType, answeredBy);
                    // Auto-advance for wrapping: a multichoicemenu always advances. An
                    // editablemenu advances only when the text parses and equals the question's
                    // CurrentFloatValue. For example, "36" against a current value of 36.0
                    // advances and "abc" does not. Any other question type leaves autoAdvance as
                    // the caller set it.
                    if (targetQuestion.Question != null)
                    {
                        if (targetQuestion.Question.QuestionType == QuestionTypes.multichoicemenu)
                        {
                            autoAdvance = true;
                        }
                        else if (targetQuestion.Question.QuestionType == QuestionTypes.editablemenu)
                        {
                            float value = 0f;
                            autoAdvance = CommonFunctions.TryParseFreeNumeric(out value, newAnswer, targetQuestion.Question.UOMConversion,
                                numericDisplayParameters.ConvertMeasurementValues,
                                numericDisplayParameters.DisplayMeasurementType,
                                numericDisplayParameters.BackendMeasurementType) && value == targetQuestion.Question.CurrentFloatValue;
                        }
                        
                    }
					timedInfoOperation =TimedInfoOperation.Wrapping;
					break;
				case QuestionClass.MullValue:
				case QuestionClass.MullCustomValue:
                case QuestionClass.MullExtensibleQuestion:
					// Mull helpers are built for the question's source mulls and validated before
					// the answer is handled, so each handler sees a validated helper set.
					mullHelpers = BusinessLogicMulls.CreateMullHelpers( targetQuestion.SourceMulls, null, windowGroup);
                    BusinessLogicMulls.ValidateMulls(true,windowGroup, mullHelpers, answeredBy);

					// Starts as rejected, so a class with no matching inner case cannot report a
					// change.
					result = HandleQuestionChangeResult.AnswerRejected;

                    switch (QuestionClass)
					{
                        case QuestionClass.MullExtensibleQuestion:
							result = BusinessLogicMulls.HandleQuestionChange(targetQuestion.ExtensibleMullQuestion, newAnswer, 0, false, true, mullHelpers, 
								numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType, numericDisplayParameters.DisplayMeasurementType, answeredBy);
							break;
						case QuestionClass.MullValue:
							// Guid.Empty is passed as the value ID because a typed mull value
							// arrives as text in newAnswer, not as a chosen answer.
							result = BusinessLogicMulls.HandleStandardValueChange(Guid.Empty, newAnswer, null, false, targetQuestion.SourceMulls, true, mullHelpers, 
								numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType, numericDisplayParameters.DisplayMeasurementType, answeredBy);
							break;
						case QuestionClass.MullCustomValue:
							result = BusinessLogicMulls.HandleCustomValueChange(newAnswer, targetQuestion.SourceMulls, null, false, true, mullHelpers, 
								numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType, numericDisplayParameters.DisplayMeasurementType, answeredBy);
							break;
					}
					// Only an applied answer triggers a change; any other result leaves the window
					// group as it was from the caller's point of view.
					triggerChange = (result == HandleQuestionChangeResult.AnswerApplied);
					break;
				case QuestionClass.IsSpecialOrderNotes:
					// A differs-breakout question or an explicit wrappingIndex targets one mull
					// window group. A wrappingIndex of 0 or more takes precedence over the
					// question's own WrappingIndex. That nullable value must have a value when
					// used, or the cast throws.
					if (targetQuestion.IsDiffersBreakoutQuestion || wrappingIndex >= 0)
					{
						int indexToUse;
						if (wrappingIndex >= 0)
						{
							indexToUse = wrappingIndex;
						}
						else
						{
							indexToUse = (int)targetQuestion.WrappingIndex;
						}
						BusinessLogicDEC.SetCustomProcessComment(windowGroup, indexToUse, newAnswer);
						triggerChange = true;
					}
					else
					{
						// Otherwise the note is written to every entry of mullWindowGroups. With
						// an empty list nothing is written and triggerChange keeps the caller's
						// value.
						for (int i = 0; i < ((ArrayList)windowGroup.mullWindowGroups).Count; i++)
						{
							BusinessLogicDEC.SetCustomProcessComment(windowGroup, i, newAnswer);
							triggerChange = true;
						}
					}
					break;
                case QuestionClass.RoomComment:
					string lineItemMarking;
                    
                    // Same single-index versus all-entries rule as special-order notes, applied to
                    // line item comments. The lineItemMarking output is not used afterwards.
                    if (targetQuestion.IsDiffersBreakoutQuestion || wrappingIndex >= 0)
                    {
                        int indexToUse;
						if (wrappingIndex >= 0)
						{
							indexToUse = wrappingIndex;
						}
						else
						{
							indexToUse =  targetQuestion.WrappingIndex.Value;
						}
                        businessLogicWrapping.SetLineItemComment(windowGroup, indexToUse, newAnswer,out lineItemMarking);
                        triggerChange = true;
                    }
                    else
                    {
                        for (int i = 0; i < ((ArrayList)windowGroup.mullWindowGroups).Count; i++)
                        {
                            businessLogicWrapping.SetLineItemComment(windowGroup, i, newAnswer, out lineItemMarking);
                            triggerChange = true;
                        }
                    }
					break;

				default:
					throw new Exception("Invalid question class for text question");
			}
			//Need to remove the diffrence breakout questions from our list of diffrence breakout questions
			//because the user has manually forced differences
			if (null != forceDiffersBreakoutsForQuestions && !targetQuestion.IsDiffersBreakoutQuestion)
			{
				if (forceDiffersBreakoutsForQuestions.Contains(targetQuestion.UniqueIdentifier))
				{
					forceDiffersBreakoutsForQuestions.Remove(targetQuestion.UniqueIdentifier);
				}
			}
            //Need to remove the common questions from our list of common questions
            //because the user has manually making them diferent
            if (null != forceCommonQuestions)
            {
                if (forceCommonQuestions.Contains(targetQuestion.UniqueIdentifier))
                {
                    forceCommonQuestions.Remove(targetQuestion.UniqueIdentifier);
                }
            }
        }

        /// <summary>
        /// Multiple-choice counterpart of the text method. updateTheWorld is set for every listed
        /// class and tells the caller whether to refresh. Most branches force it to true even when
        /// the underlying handler reports no change. timedInfoOperation and targetDimension are
        /// left untouched by the special-order and mull branches.
        /// </summary>
        public static void ApplyMultiChoiceNonProductSelectionAnswer(QuestionInformation targetQuestion, AnswerTag targetAnswer, 
            ref bool updateTheWorld, ref bool autoAdvance, ref bool resetGrilleTruncation, ref TimedInfoOperation timedInfoOperation, ref string targetDimension, DimensionList tipToTipDimensionList,
            AWindowGroup windowGroup, NumericDisplayParameters numericDisplayParameters, List<Guid> forceDiffersBreakoutsForQuestions
            , BusinessLogicWrapping businessLogicWrapping, int wrappingIndex,  AnsweredBy answeredBy, List<Guid> forceCommonQuestions)
		{
			QuestionClass qc = targetQuestion.QuestionClass;

			switch (qc)
			{
				case QuestionClass.WindowGroupSizing:
				case QuestionClass.WindowSetSizing:
					// GrowSize must have a value here. The choice is turned into the localized
					// GrowAsNeeded or KeepSize text and handled like a typed answer with no
					// dimension and no tip-to-tip list.
					string sizeText = targetAnswer.GrowSize.Value ? Strings.GrowAsNeeded : Strings.KeepSize;
					if (qc == QuestionClass.WindowSetSizing)
					{
						updateTheWorld = HandleWindowsetDimensionChange(targetQuestion, null, new PropChangedAnswer(sizeText), QuestionClass.WindowSetSizing, out timedInfoOperation, out targetDimension, null, windowGroup, numericDisplayParameters, ref autoAdvance, answeredBy);
					}
					else
					{
                        updateTheWorld = HandleWindowGroupDimensionChange(null, new PropChangedAnswer(sizeText), QuestionClass.WindowGroupSizing, out timedInfoOperation, out targetDimension, null, windowGroup, numericDisplayParameters, answeredBy);
					}
                    // Forced to true after the handler, so sizing answers always advance.
                    autoAdvance = true;
                    resetGrilleTruncation = true;
					break;
                case QuestionClass.WindowSetDimension:
				case QuestionClass.WindowSetFacing:
				case QuestionClass.WindowSetTipToTipMeasurementEntryType:
				case QuestionClass.WindowSetTipToTipDimension:
                case QuestionClass.WindowSetStartXOverride:
				case QuestionClass.WindowSetStartYOverride:
					PropChangedAnswer answer = new PropChangedAnswer(targetAnswer);
						// Any auto-advance computed inside the handler is overwritten just below,
						// so these windowset choices always advance and always reset grille
						// truncation.
						updateTheWorld = HandleWindowsetDimensionChange(targetQuestion, targetQuestion.Dimension, answer, qc, out timedInfoOperation, out targetDimension, tipToTipDimensionList, windowGroup, numericDisplayParameters, ref autoAdvance, answeredBy);
                        resetGrilleTruncation = true; 
                        autoAdvance = true;
					break;
				case QuestionClass.WindowGroupDimension:
				case QuestionClass.WindowGroupTipToTipMeasurementEntryType:
				case QuestionClass.WindowGroupTipToTipDimension:
					answer = new PropChangedAnswer(targetAnswer);
					updateTheWorld = HandleWindowGroupDimensionChange(targetQuestion.Dimension, answer, qc, out timedInfoOperation, out targetDimension, tipToTipDimensionList, windowGroup, numericDisplayParameters, answeredBy);
                    resetGrilleTruncation = true;
                    autoAdvance = true;
					break;
				case QuestionClass.WindowQuestion:
				case QuestionClass.WindowDimension:
				case QuestionClass.WindowCommonQuestion:
				case QuestionClass.WindowCommonDimension:
				case QuestionClass.WindowGrilleType:
				case QuestionClass.WindowGrillePattern:
				case QuestionClass.WindowGrilleTypeQuestion:
				case QuestionClass.WindowGrillePatternQuestion:
				case QuestionClass.WindowFacing:
					{
						answer = new PropChangedAnswer(targetAnswer);
                        // Same construction as in the text path: TargetWindows[0] must exist.
                        // updateTheWorld is true whatever TriggerChange the handler sets.
                        PropChangedParams param = new PropChangedParams(
                        targetQuestion.Question,
                        targetQuestion.QuestionGroup,
                        targetQuestion.Dimension,
                        targetQuestion.TargetWindows[0],
                        targetQuestion.TargetWindows[0].ParentWindowset,
                        windowGroup,
                        answer,
                        targetQuestion.SubUnitsForCommon,
                        QuestionClassStatic.TranslateQuestionClassToWindowQuestionType(targetQuestion.QuestionClass),
                        false);

                        PropChanged(param, numericDisplayParameters,ref autoAdvance, answeredBy);
                        resetGrilleTruncation = param.ResetGrilleTruncation;
                        timedInfoOperation = param.Operation;
                        targetDimension = param.TargetDimension; 
						updateTheWorld = true;
					}
					break;
				case QuestionClass.CommonQuestion:
				case QuestionClass.CommonDimension:
                case QuestionClass.CommonGrilleType:
				case QuestionClass.CommonGrilleTypeQuestion:
				case QuestionClass.CommonGrillePattern:
				case QuestionClass.CommonGrillePatternQuestion:
					{
						answer = new PropChangedAnswer(targetAnswer);
						CommonPropChangedParams commonPropChangedParms = new CommonPropChangedParams(
							targetQuestion.QuestionGroup,
							targetQuestion.Question, targetQuestion.Dimension,
                            QuestionClassStatic.TranslateQuestionClassToCommonWindowQuestionType(qc),
							null,
							windowGroup, -1, false, answer, targetQuestion.SourceWindowGuids,
							targetQuestion.TargetWindows, targetQuestion.GrilleApps, targetQuestion.GrillePatterns);
						CommonPropChanged(commonPropChangedParms, numericDisplayParameters, ref autoAdvance, answeredBy);
						timedInfoOperation = commonPropChangedParms.Operation;
						resetGrilleTruncation = commonPropChangedParms.ResetGrilleTruncation;
						targetDimension = commonPropChangedParms.TargetDimension;
						updateTheWorld = true;
					}
					break;
                case QuestionClass.WrappingQuestion:
					Guid answerID;
					// With no Answer object, Guid.Empty is sent to SetAnswer, which clears or
					// defaults the wrapping selection as that method decides.
					if (targetAnswer.Answer != null)
					{
						answerID = targetAnswer.Answer.ID;
					}
					else
					{
						answerID = Guid.Empty;
					}
                    // The return value of SetAnswer is not used; a wrapping choice always requests
                    // a refresh.
                    businessLogicWrapping.SetAnswer(windowGroup, wrappingIndex, targetQuestion.Question, answerID, answeredBy);
					timedInfoOperation = TimedInfoOperation.Wrapping;
					resetGrilleTruncation = false;
					updateTheWorld = true;
					break;
				case QuestionClass.IsSpecialOrder:
                    // HardcodedTrueFalseAnswer must have a value; the cast throws on a null
                    // nullable bool.
                    BusinessLogicDEC.SetCustomProcess(windowGroup, (bool)targetAnswer.HardcodedTrueFalseAnswer);
                    resetGrilleTruncation = false;
                    updateTheWorld = true; 
					break;
				case QuestionClass.MullType:
				case QuestionClass.MullOption:
				case QuestionClass.MullValue:
				case QuestionClass.MullMirror:
                case QuestionClass.MullExtensibleQuestion:
					MullHelper[] mullHelpers = BusinessLogicMulls.CreateMullHelpers(targetQuestion.SourceMulls, null, windowGroup);
                    BusinessLogicMulls.ValidateMulls(true, windowGroup, mullHelpers, answeredBy);

					// Mull choices request a refresh by default. Only a custom value that is not
					// applied turns this back off below.
					resetGrilleTruncation = false;
					updateTheWorld = true;
					switch (qc)
					{
                        case QuestionClass.MullExtensibleQuestion:
                            // Extensible mull answers are passed by their integer ID with a null
                            // text answer, unlike the text path, which passes the text and 0.
                            BusinessLogicMulls.HandleQuestionChange(targetQuestion.ExtensibleMullQuestion, null, targetAnswer.ExtensibleMullAnswer.IntID, false, true, mullHelpers, 
								numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType, numericDisplayParameters.DisplayMeasurementType, answeredBy);
							break;
                        case QuestionClass.MullType:
							BusinessLogicMulls.HandleTypeChange(targetAnswer.MullType.Value, null, false, true, mullHelpers, answeredBy);
							break;
						case QuestionClass.MullOption:
							BusinessLogicMulls.HandleOptionChange(targetAnswer.MullOption.MullID, null, false, true, mullHelpers, answeredBy);
							break;
						case QuestionClass.MullValue:
							bool customMullValue = targetAnswer.IsCustomMullValue;
							Guid mullValueGuid;
							// A custom mull value is sent as the CUSTOMMULLVALUE_ANSWER_ID marker
							// instead of a real mull value ID. Its result is checked because the
							// custom value may still need entry and so not be applied.
							if (customMullValue)
							{
								mullValueGuid = BusinessLogicMulls.CUSTOMMULLVALUE_ANSWER_ID;
							}
							else
							{
								mullValueGuid = targetAnswer.MullValue.ID;
							}
							HandleQuestionChangeResult valueResult = BusinessLogicMulls.HandleStandardValueChange(mullValueGuid, null, null, false, targetQuestion.SourceMulls, true, mullHelpers, 
								numericDisplayParameters.ConvertMeasurementValues, numericDisplayParameters.BackendMeasurementType, numericDisplayParameters.DisplayMeasurementType, answeredBy);
							if (customMullValue && (valueResult != HandleQuestionChangeResult.AnswerApplied))
							{
								updateTheWorld = false;
							}
							break;
						case QuestionClass.MullMirror:
							// The mirror answer's Value is converted to an int before it is handed
							// to HandleMirrorChange.
							BusinessLogicMulls.HandleMirrorChange(Convert.ToInt32(targetAnswer.MullMirror.Value), null, false, true, mullHelpers, answeredBy);
							break;
					}
					break;
				default:
					throw new Exception("Invalid question class for multichoice question");
			}
            //Need to remove the diffrence breakout questions from our list of diffrence breakout questions
            //because the user has manually forced differences
            if (null != forceDiffersBreakoutsForQuestions && !targetQuestion.IsDiffersBreakoutQuestion)
            {
                if (forceDiffersBreakoutsForQuestions.Contains(targetQuestion.UniqueIdentifier))
                {
                    forceDiffersBreakoutsForQuestions.Remove(targetQuestion.UniqueIdentifier);
                }
            }
            //Need to remove the common questions from our list of common questions
            //because the user has manually making them diferent
            if (null != forceCommonQuestions)
            {
                if (forceCommonQuestions.Contains(targetQuestion.UniqueIdentifier))
                {
                    forceCommonQuestions.Remove(targetQuestion.UniqueIdentifier);
                }
            }
        }
		/// <summary>
		/// Returns only whether the text parses as a free numeric entry; the parsed value is
		/// discarded. The display measurement type and fraction tolerance come from the caller. The
		/// backend measurement type comes from the brand's data access entry keyed by the
		/// question's BrandID, so that brand must be present in allDataAccess.All.
		/// </summary>
		public static bool ValidateFreeNumericTextEntry(QuestionInformation question, string text, NumericDisplayParameters numericDisplayParams, MultiBrandDataAccess allDataAccess)
		{
			NumericDisplayParameters numericDisplayParameters = new NumericDisplayParameters(numericDisplayParams.DisplayMeasurementType, allDataAccess.All[question.BrandID].BackendMeasurementType, numericDisplayParams.FractionTolerance);
			bool uomConversion = false;
			// The UOM-conversion flag comes from the first source present: Dimension, then
			// Question, then ExtensibleMullQuestion. Only when all three are null does the
			// question class decide. For example, a bare WindowSetStartX question converts units,
			// while an unlisted class stays at false.
			if (question.Dimension != null)
			{
				uomConversion = question.Dimension.ConvertUOM;
			}
			else if (question.Question != null)
			{
				uomConversion = question.Question.UOMConversion;
			}
			else if (question.ExtensibleMullQuestion != null)
			{
				
				uomConversion = question.ExtensibleMullQuestion.UOMConversion;
			}
			else
			{
				switch (question.QuestionClass)
				{
					case QuestionClass.WindowSetStartX:
					case QuestionClass.WindowSetStartY:
					case QuestionClass.WindowSetEndX:
					case QuestionClass.WindowSetEndY:
					case QuestionClass.WindowStartX:
					case QuestionClass.WindowGroupTipToTipMeasurementValue:
					case QuestionClass.WindowSetTipToTipMeasurementValue:
						uomConversion = true;
						break;
				}
			}
			float value;
			return CommonFunctions.TryParseFreeNumeric(out value, text, uomConversion, numericDisplayParameters.ConvertMeasurementValues,
				numericDisplayParameters.DisplayMeasurementType, numericDisplayParameters.BackendMeasurementType);
		}

		/// <summary>
		/// Adds one answer per available measurement entry type, in the order they are returned.
		/// The selected answer is matched by exact, case-sensitive text against the question's
		/// current AnswerText. If nothing matches, SelectedAnswer keeps the value passed in. If two
		/// names match, the later one wins. AnswerText must not be null.
		/// </summary>
		private static void AddApplicationTipToTipMeasurementEntryTypeAnswers(AWindowGroup WG, AWindowset WS,
			QuestionInformation QuestionInformation, ref AnswerTag SelectedAnswer, AnswerTagList Answers, ParadigmPlusAppConfig ConfiguratorConfig)
		{
			AnswerTag NewAnswer;
			String InternalSelectedAnswer;
			InternalSelectedAnswer = QuestionInformation.AnswerText;
			List<String> displayNames = System.Linq.Enumerable.ToList(GetAvailableMeasurementEntryTypesDisplayNames(WG, WS, ConfiguratorConfig.TipToTipTypesWrapper));
			foreach (String displayName in displayNames)
			{
				NewAnswer = new AnswerTag();
				NewAnswer.CanDisplayHover = true;
				NewAnswer.AnswerText = displayName;
				if (InternalSelectedAnswer.Equals(displayName))
				{
					SelectedAnswer = NewAnswer;
				}
				Answers.Add(NewAnswer);
			}
		}

		/// <summary>
		/// Joins the help description and the info-link tooltip, with a newline only when both are
		/// present. A description made only of whitespace is treated as absent but is never trimmed
		/// when used. The info part appears only when InfoLink is set, and it falls back to the
		/// configured default message when InfoLinkTooltip is empty. Example: "Width" with a link
		/// and no tooltip gives "Width", a newline and then the default message.
		/// </summary>
		public static string ComputeToolTip(String HelpDescription, String InfoLink, string InfoLinkIcon, String InfoLinkTooltip, ParadigmPlusAppConfig ConfiguratorConfig)
		{
			string returnValue = string.Empty;

			if (HelpDescription != null && HelpDescription.Trim().Length > 0)
			{
				returnValue = HelpDescription;
			}

			if (!String.IsNullOrEmpty(InfoLink))
			{
                string infoTooltip = string.IsNullOrEmpty(InfoLinkTooltip) ? ConfiguratorConfig.InfoLinkDefaultToolTipMessage : InfoLinkTooltip;
				if (!String.IsNullOrEmpty(infoTooltip))
				{
					if (!String.IsNullOrEmpty(returnValue))
					{
						returnValue += Environment.NewLine;
					}
					returnValue += infoTooltip;
				}
			}

			return returnValue;
		}

		/// <summary>
		/// Visits steps in order and each step's questions in order. Each question appends its
		/// snapshots to the shared stepSnapshots list through ref, tagged with the step's display
		/// name. The result order therefore follows step and question order.
		/// </summary>
		public static  List<QASnapshot> BuildSnapshotsForSteps(StepSetInformation stepsSummary, AWindowGroup windowGroup, List<QASnapshot> 
            userSnapshots, NumericDisplayParameters numericDisplayParameters, bool includeGrillePatternQuestion)
		{
			List<QASnapshot> stepSnapshots = new List<QASnapshot>();
			foreach (StepInformation stepInfo in stepsSummary.Steps)
			{
				foreach (QuestionInformation questionInfo in stepInfo.Questions)
				{
                    questionInfo.BuildQASnapshotList(windowGroup, userSnapshots, stepInfo.DisplayName, ref stepSnapshots,
                        false, numericDisplayParameters , includeGrillePatternQuestion);
				}
			}
			return stepSnapshots;
		}

        /// <summary>
        /// Convenience overload that calls the full version with all six option flags set to false:
        /// no available answers, no grille pattern question, no forced differs, and no subunit,
        /// windowset or mull-orientation name additions.
        /// </summary>
        public static List<QASnapshot> BuildSnapshots(AWindowGroup windowGroup, List<QASnapshot>
            userSnapshots, System.Collections.Generic.Dictionary<int, Guid> windowGroupTipToTipDimensionIDs,
            Dictionary<Guid, System.Collections.Generic.Dictionary<int, Guid>> windowSetStaticPropIDs,
            NumericDisplayParameters numericDisplayParameters, Dictionary<Guid,Dictionary<Guid,Guid>> windowSetDimensionCache,
			List<Guid> forceDiffersBreakoutsForQuestions,
			Dictionary<int, Guid> horizontalMullExtensibleQuestionsCache,
			Dictionary<int, Guid> verticalMullExtensibleQuestionsCache,
            Dictionary<Guid, Dictionary<Guid, Guid>> wrappingQuestionCache,
            Dictionary<Guid, Dictionary<Guid, Guid>> wrappingCategoryCache)
        {
            return BuildSnapshots(windowGroup, userSnapshots, windowGroupTipToTipDimensionIDs, windowSetStaticPropIDs, numericDisplayParameters, 
                windowSetDimensionCache, forceDiffersBreakoutsForQuestions, horizontalMullExtensibleQuestionsCache, verticalMullExtensibleQuestionsCache, wrappingQuestionCache,
                wrappingCategoryCache, false, false, false, false, false, false);
        }

		/// <summary>
		/// Regenerates the DEC-mode questions for the window group and turns them into snapshots.
		/// The selected objects are found first, and the visual indicators are derived from them.
		/// The question sections are generated from both and the caller's caches. The sections are
		/// then converted, with userSnapshots passed along to each section's BuildQASnapshots.
		/// </summary>
		public static List<QASnapshot> BuildSnapshots(AWindowGroup windowGroup, List<QASnapshot> 
            userSnapshots, System.Collections.Generic.Dictionary<int, Guid> windowGroupTipToTipDimensionIDs,
			Dictionary<Guid, System.Collections.Generic.Dictionary<int, Guid>> windowSetStaticPropIDs,
			NumericDisplayParameters numericDisplayParameters, Dictionary<Guid,Dictionary<Guid,Guid>> windowSetDimensionCache, 
			List<Guid> forceDiffersBreakoutsForQuestions, Dictionary<int, Guid> horizontalMullExtensibleQuestionsCache,
			Dictionary<int, Guid> verticalMullExtensibleQuestionsCache, Dictionary<Guid, Dictionary<Guid, Guid>> wrappingQuestionCache,
			Dictionary<Guid, Dictionary<Guid, Guid>> wrappingCategoryCache, bool includeAvailableAnswers, bool includeGrillePatternQuestion, bool forceDiffersOnAllQuestions, bool includeSubunitNameInQuestionName, bool appendWindowsetNameToDimension,
            bool prependMullOrientationToMullQuestion)
		{
			List<Guid> selectedMulls;
			List<Guid> hardcodedMulls, vgIDs, selectedGrilles;
			WindowList selectedWindows;
			MullList standardMulls, selectedMullList;
            // Left null, so no extra window groups are pulled into the selection.
            List<Guid> additionalWindowGroupIDsToInclude = null;
            DetermineSelectedObjects(false, windowGroup, additionalWindowGroupIDsToInclude, out hardcodedMulls, out selectedGrilles,
				out selectedWindows, out selectedMulls, out standardMulls, out vgIDs, out selectedMullList);
			Dictionary<Guid, VisualIndicator> windowsetIndicators;
			Dictionary<AWindow, VisualIndicator> windowIndicators;
			Dictionary<AWindowset, VisualIndicator> mullSubunitIndicators;
			DetermineVisualIndicators(out windowsetIndicators, out windowIndicators, out mullSubunitIndicators, selectedWindows, standardMulls, selectedMullList);
			// Empty measurement and floating-point precision preference maps are passed, so
			// section generation runs without per-preference overrides from this path.
			Dictionary<String, clsPreferences> measurementPreferences = new Dictionary<string, clsPreferences>(0);
			Dictionary<String, clsPreferences> floatingPointPrecisionPreferences = new Dictionary<string, clsPreferences>(0);

			List<QuestionSectionInformation> decQuestionSections = BusinessLogicQandA.GenerateDECModeQandA(
				new GenerateDecModeQandAParams(hardcodedMulls, selectedWindows, windowGroup, measurementPreferences, 
				floatingPointPrecisionPreferences, windowGroupTipToTipDimensionIDs,
                false, selectedGrilles, windowSetStaticPropIDs,
				numericDisplayParameters, windowSetDimensionCache, forceDiffersBreakoutsForQuestions,
				windowIndicators, windowsetIndicators, standardMulls, selectedMullList, horizontalMullExtensibleQuestionsCache, 
				verticalMullExtensibleQuestionsCache, -1, wrappingQuestionCache, wrappingCategoryCache, null, false, true, forceDiffersOnAllQuestions, includeSubunitNameInQuestionName, appendWindowsetNameToDimension, prependMullOrientationToMullQuestion) );

			List<QASnapshot> decSnapshots = BusinessLogicQandA.BuildSnapshotForSections(windowGroup, decQuestionSections, userSnapshots, includeAvailableAnswers, 
				numericDisplayParameters, includeGrillePatternQuestion);

			return decSnapshots;
		}

		/// <summary>
		/// Each section appends its snapshots into the one shared list through ref. The output
		/// follows section order, and an empty section list yields an empty list.
		/// </summary>
		public static List<QASnapshot> BuildSnapshotForSections(AWindowGroup windowGroup, List<QuestionSectionInformation> newQuestionSections, 
			List<QASnapshot> userSnapshots, bool includeAvailableAnswers, NumericDisplayParameters numericDisplayParameters, bool includeGrillePatternQuestion)
		{
			List<QASnapshot> decSnapshots = new List<QASnapshot>();
			foreach (QuestionSectionInformation currentSection in newQuestionSections)
			{
                currentSection.BuildQASnapshots(windowGroup, userSnapshots, ref decSnapshots, includeAvailableAnswers, numericDisplayParameters, includeGrillePatternQuestion);
			}
			return decSnapshots;
		}
		#endregion
	}
}
