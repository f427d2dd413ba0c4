/*
 * Predicts how answering a question would change the customer price, by working on a copy of the
 * window group. The answer is applied to the copy through the matching business logic handler for
 * its question class, followed by an update-the-world pass. The copy is then converted to a line
 * item master in a scratch quote and priced through the customer pricing programming point. The
 * result is compared with the current pricing output. CalculatePredictivePricing is the entry that
 * prepares the copy, convertor and quote. A BackgroundWorker, when given, is polled between the
 * expensive steps so a cancelled prediction returns zero early.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.User;

namespace WeltaRia.BusinessLogic
{
    public class CustomerPricingBusinessLogic
    {
        #region Fields

        /// <summary>
        /// Set only by the constructor. The static methods below take the configurator application
        /// object as a parameter instead of reading this field.
        /// </summary>
        private ConfiguratorAppObject _configuratorAppObject;

        #endregion

        #region Constructors

        /// <summary>
        /// Default constructor.
        /// </summary>
        /// <param name="configApp">The configurator application object.</param>
        public CustomerPricingBusinessLogic(ConfiguratorAppObject configApp)
        {
            this._configuratorAppObject = configApp;
        }
        #endregion

        #region Static Customer Pricing Methods
        
        /// <summary>
        /// Returns the predicted price difference for one answer, and fills answerPricing with it.
        /// answerPricing is always a new object, even on early return, with its question and answer
        /// recorded first. A cancelled run sets cancelled and returns 0. An answer that cannot be
        /// applied, or any exception, marks the pricing invalid and returns 0.
        /// </summary>
        public static double GetAdditionalPriceForAnswer(BackgroundWorker loadCustomerPricingBW,
                                                  AnswerTag answerControl,
                                                  AWindowGroup windowGroup,
                                                  bool alreadyClonedWG,
                                                  IDataAccess dataAccess,
                                                  Convertor convertor,
                                                  CustomerPricingOutput output,
                                                  clsQuotation quote,
                                                  QuestionSectionInformation parentSectionInformation,
                                                  QuestionInformation questionInformation,
                                                  DimensionList tipToTipDimensions,
                                                  NumericDisplayParameters NumericDisplayParameters,
                                                  BusinessLogicWrapping businessLogicWrapping,
                                                  BusinessLogicLayoutQuestions businessLogicLayoutQuestions,
                                                  ParadigmPlusAppConfig configuratorConfiguration,
                                                  clsApplicationObject centerpointAppObject,
                                                  AProgrammingPoints programmingPoints,
                                                  ConfiguratorAppObject configuratorAppObject,
                                                  clsUser user, 
                                                  ref bool cancelled, 
                                                  out AnswerPricing answerPricing)
        {
            AWindowGroup clonedWindowGroup = null;
            double diff = 0.0d;
            answerPricing = new AnswerPricing();

            try
            {
                answerPricing.QuestionInformation = questionInformation;
                answerPricing.AnswerInformation = answerControl;

                // Unless the caller already supplied a copy, the answer is applied to a clone so
                // that the caller's window group is not changed by the trial answer.
                clonedWindowGroup = alreadyClonedWG ? windowGroup : Convertor.CreateWindowGroupClone(windowGroup, dataAccess, false, false);

                if (loadCustomerPricingBW != null && loadCustomerPricingBW.CancellationPending)
                {
                    cancelled = true;
                    return 0.0d;
                }
                
                // Predictive answers are flagged as such through AnsweredBy.PredictiveAnswer, so
                // handlers can tell them apart from user answers.
                if (ApplyAnswer(answerControl, clonedWindowGroup, parentSectionInformation, questionInformation, tipToTipDimensions, NumericDisplayParameters, AnsweredBy.PredictiveAnswer))
                {
                    if (loadCustomerPricingBW != null && loadCustomerPricingBW.CancellationPending)
                    {
                        cancelled = true; 
                        return 0.0d;
                    }
                
                    // answerPricing is passed by ref, so its difference, validity and promotion
                    // counts are filled inside GetCustomerPricingDifference.
                    diff = GetCustomerPricingDifference(loadCustomerPricingBW, clonedWindowGroup,
                                                 quote,
                                                 convertor,
                                                 output, configuratorConfiguration, centerpointAppObject, programmingPoints, configuratorAppObject, user, ref answerPricing, ref cancelled);
                    
                    if (cancelled)
                    {
                        return 0.0d;
                    }
                }
                else
                {
                    answerPricing.PricingValid = false;
                }
            }
            catch
            {
                // Any failure in cloning, applying or pricing is turned into an invalid result
                // rather than propagated. diff is returned as it stood, which is 0 unless the
                // pricing call had already returned.
                answerPricing.PricingValid = false;
            }


            return diff;
        }
        
        /// <summary>
        /// Applies one answer to windowGroup in place and reports whether it took effect. It first
        /// locates the target windowset and window, then chooses a handler by QuestionClass. An
        /// applied answer is followed by RunUpdateTheWorld on the group. A null
        /// questionInformation, or a class matched by none of the branches, returns false.
        /// </summary>
        public static bool ApplyAnswer(AnswerTag answer, AWindowGroup windowGroup, QuestionSectionInformation parentSectionInformation, QuestionInformation questionInformation, DimensionList tipToTipDimensions, NumericDisplayParameters NumericDisplayParameters, AnsweredBy answeredBy)
        {
            AWindow window = null;
            AWindowset windowSet = null;
            bool applied = false;
            
            MullHelper[] carryMulls = null;

            // Window-targeted questions are handled here. The windowset is the one whose ID equals
            // the parent windowset of the first target window, and the window is then searched
            // from that windowset outward.
            if (windowGroup.WindowSets != null
                 && ((ArrayList)windowGroup.WindowSets).Count > 0
                 && questionInformation != null
                 && questionInformation.TargetWindows != null
                 && ((ArrayList)questionInformation.TargetWindows).Count > 0
                 && questionInformation.TargetWindows[0].ParentWindowset != null)
            {
                foreach (AWindowset possibleNewWindowset in (ArrayList)windowGroup.WindowSets)
                {
                    Guid setID = possibleNewWindowset.ID;

                    if (setID.Equals(questionInformation.TargetWindows[0].ParentWindowset.ID))
                    {
                        windowSet = possibleNewWindowset;
                        break;
                    }
                }

                FindWindow(windowGroup, windowSet, questionInformation.TargetWindows[0].ID, ref window);
            }
            else if (questionInformation.Windowset != null)
            {
                // this is for wizard types that are windowsets not tied to a window
                foreach (AWindowset possibleNewWindowset in (ArrayList)windowGroup.WindowSets)
                {
                    Guid setID = possibleNewWindowset.ID;

                    if (setID.Equals(questionInformation.Windowset.ID))
                    {
                        windowSet = possibleNewWindowset;
                        break;
                    }
                }
            }

            if (questionInformation != null)
            {
                // Window questions match windows by SubUnitsForCommon, while common-window
                // questions below match them by SourceWindowGuids.
                if (QuestionClassStatic.IsWindowQandAType(questionInformation.QuestionClass))
                {
                    PropChangedAnswer propChangedAnswer = new PropChangedAnswer(answer);
                    WindowList matchingWindows = GetMatchingWindows(windowGroup, windowSet, questionInformation.SubUnitsForCommon);
                    bool forceQuestUpdate = false;

                    BusinessLogicQandA.PropChanged(new PropChangedParams(questionInformation.Question, questionInformation.QuestionGroup, questionInformation.Dimension, window,
                                                                            windowSet, windowGroup, propChangedAnswer, matchingWindows, QuestionClassStatic.TranslateQuestionClassToWindowQuestionType(questionInformation.QuestionClass), false),
                                                            NumericDisplayParameters,
                                                            ref forceQuestUpdate,
                                                            answeredBy);

                    applied = true;
                }
                else if (QuestionClassStatic.IsCommonWindowQandAType(questionInformation.QuestionClass))
                {
                    PropChangedAnswer propChangedAnswer = new PropChangedAnswer(answer);
                    WindowList matchingWindows = GetMatchingWindows(windowGroup, windowSet, questionInformation.SourceWindowGuids);
                    // No single window is passed here (null, index -1), since a common question
                    // applies to all of the matched windows.
                    CommonPropChangedParams commonParams = new CommonPropChangedParams(questionInformation.QuestionGroup, questionInformation.Question, questionInformation.Dimension,
                                                                 QuestionClassStatic.TranslateQuestionClassToCommonWindowQuestionType(questionInformation.QuestionClass),
                                                                 null, windowGroup, -1, false, propChangedAnswer,
                                                                 questionInformation.SourceWindowGuids,
                                                                 matchingWindows, questionInformation.GrilleApps, questionInformation.GrillePatterns);
                    bool forceQuestUpdate = false;

                    BusinessLogicQandA.CommonPropChanged(commonParams, NumericDisplayParameters, ref forceQuestUpdate, answeredBy);

                    applied = true;
                }
                else if (questionInformation.QuestionClass == QuestionClass.WindowSetDimension ||
                        questionInformation.QuestionClass == QuestionClass.WindowSetTipToTipDimension ||
                        questionInformation.QuestionClass == QuestionClass.WindowSetFacing ||
                        questionInformation.QuestionClass == QuestionClass.WindowSetStartXOverride ||
                        questionInformation.QuestionClass == QuestionClass.WindowSetStartYOverride ||
                        questionInformation.QuestionClass == QuestionClass.WindowSetTipToTipMeasurementEntryType)
                {
                    PropChangedAnswer propChangedAnswer = new PropChangedAnswer(answer);
                    // This branch is counted as applied whatever HandleWindowsetDimensionChange
                    // reports.
                    HandleWindowsetDimensionChange(questionInformation, propChangedAnswer, NumericDisplayParameters, windowSet, windowGroup, tipToTipDimensions);
                    applied = true;
                }
                else if (questionInformation.QuestionClass == QuestionClass.WrappingQuestion)
                {
                    Guid ansID;

                    // The object cast makes this a reference null test that bypasses any
                    // overloaded equality operator. With no answer object, Guid.Empty is passed as
                    // the answer ID.
                    if ((object)answer.Answer != null)
                    {
                        ansID = answer.Answer.ID;
                    }
                    else
                    {
                        ansID = Guid.Empty;
                    }

                    // The wrapping question is resolved against the copy's own mull window group,
                    // found by the section's wrapping ID. That way the answer is applied to
                    // questions belonging to windowGroup, not to the ones held in
                    // questionInformation.
                    int mullIndex = windowGroup.mullWindowGroups.GetMullGroupIndex(parentSectionInformation.Wrapping.ID);
                    Question matchingWrappingQuestion = GetMatchingQuestion(questionInformation.QuestionGroup, questionInformation.Question, windowGroup.mullWindowGroups[mullIndex].WrappingDLL.QuestionGroups);
                    BusinessLogicWrapping logic = new BusinessLogicWrapping(null, true);
                    
                    // A chosen answer is applied by ID. Text typed into a box is applied as text,
                    // converted between display and backend measurement types.
                    if (!questionInformation.EnteredViaTextBox)
                    {
                        logic.SetAnswer(windowGroup, mullIndex, matchingWrappingQuestion, ansID, answeredBy);
                    }
                    else
                    {
                        logic.SetAnswer(windowGroup, mullIndex, matchingWrappingQuestion, answer.AnswerText, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.BackendMeasurementType, NumericDisplayParameters.DisplayMeasurementType, answeredBy);
                    }

                    applied = true;
                }
                else if (questionInformation.QuestionClass == QuestionClass.MullExtensibleQuestion)
                {
                    // Each mull branch follows the same steps: pick the group's mulls that match
                    // the question's source mulls, wrap them in helpers, validate, apply the
                    // change, then drop the helpers.
                    carryMulls = BusinessLogicMulls.CreateMullHelpers(GetMatchingMulls(questionInformation.SourceMulls, windowGroup), null, windowGroup);
                    BusinessLogicMulls.ValidateMulls(true, windowGroup, carryMulls, answeredBy);
                    // A missing extensible mull answer is passed as ID -1, leaving only the answer
                    // text to apply.
                    int ansID = (answer.ExtensibleMullAnswer == null) ? -1 : answer.ExtensibleMullAnswer.IntID;
                    BusinessLogicMulls.HandleQuestionChange(questionInformation.ExtensibleMullQuestion, answer.AnswerText, ansID, false, false, carryMulls, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.BackendMeasurementType, NumericDisplayParameters.DisplayMeasurementType, answeredBy);
                    carryMulls = null;

                    applied = true;
                }
                else if (questionInformation.QuestionClass == QuestionClass.MullType)
                {
                    carryMulls = BusinessLogicMulls.CreateMullHelpers(GetMatchingMulls(questionInformation.SourceMulls, windowGroup), null, windowGroup);
                    BusinessLogicMulls.ValidateMulls(true, windowGroup, carryMulls, answeredBy);
                    BusinessLogicMulls.HandleTypeChange(answer.MullType.Value, null, false, true, carryMulls, answeredBy);
                    carryMulls = null;

                    applied = true;
                }
                else if (questionInformation.QuestionClass == QuestionClass.MullOption)
                {
                    carryMulls = BusinessLogicMulls.CreateMullHelpers(GetMatchingMulls(questionInformation.SourceMulls, windowGroup), null, windowGroup);
                    BusinessLogicMulls.ValidateMulls(true, windowGroup, carryMulls, answeredBy);
                    BusinessLogicMulls.HandleOptionChange(answer.MullOption.MullID, null, false, true, carryMulls, answeredBy);
                    carryMulls = null;

                    applied = true;
                }
                else if (questionInformation.QuestionClass == QuestionClass.MullValue)
                {
                    MullList sourceMulls = GetMatchingMulls(questionInformation.SourceMulls, windowGroup);
                    carryMulls = BusinessLogicMulls.CreateMullHelpers(sourceMulls, null, windowGroup);
                    BusinessLogicMulls.ValidateMulls(true, windowGroup, carryMulls, answeredBy);
                    
                    Guid storeID;
                    
                    if (!questionInformation.EnteredViaTextBox)
                    {
                        // A custom mull value is stored under the fixed CUSTOMMULLVALUE_ANSWER_ID.
                        // A standard one is stored under its own ID. Typed text is passed with
                        // Guid.Empty as the ID.
                        if (answer.IsCustomMullValue)
                        {
                            storeID = BusinessLogicMulls.CUSTOMMULLVALUE_ANSWER_ID;
                        }
                        else
                        {
                            storeID = answer.MullValue.ID;
                        }
                        
                        BusinessLogicMulls.HandleStandardValueChange(storeID, null, null, false, sourceMulls, true, carryMulls, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.BackendMeasurementType, NumericDisplayParameters.DisplayMeasurementType, answeredBy);
                    }
                    else
                    {
                        BusinessLogicMulls.HandleStandardValueChange(Guid.Empty, answer.AnswerText, null, false, sourceMulls, true, carryMulls, NumericDisplayParameters.ConvertMeasurementValues, NumericDisplayParameters.BackendMeasurementType, NumericDisplayParameters.DisplayMeasurementType, answeredBy);
                    }

                    carryMulls = null;
                    applied = true;
                }
                else if (questionInformation.QuestionClass == QuestionClass.MullMirror)
                {
                    carryMulls = BusinessLogicMulls.CreateMullHelpers(GetMatchingMulls(questionInformation.SourceMulls, windowGroup), null, windowGroup);
                    BusinessLogicMulls.ValidateMulls(true, windowGroup, carryMulls, answeredBy);
                    BusinessLogicMulls.HandleMirrorChange(Convert.ToInt32(answer.MullMirror.Value), null, false, true, carryMulls, answeredBy);
                    carryMulls = null;

                    applied = true;
                }
                else if (questionInformation.QuestionClass == QuestionClass.MullCustomValue)
                {
                    MullList matchingMulls = GetMatchingMulls(questionInformation.SourceMulls, windowGroup);
                    MullHelper[] matchingMullHelpers = BusinessLogicMulls.CreateMullHelpers(matchingMulls, null, windowGroup);
                    BusinessLogicMulls.ValidateMulls(true, windowGroup, matchingMullHelpers, answeredBy);
                    
                    // Unlike the other mull branches, this one counts as applied only when the
                    // handler reports AnswerApplied.
                    applied = BusinessLogicMulls.HandleCustomValueChange(answer.AnswerText,
                                                     matchingMulls,
                                                     null, 
                                                     false, 
                                                     true, 
                                                     matchingMullHelpers,
                                                     NumericDisplayParameters.ConvertMeasurementValues,
                                                     NumericDisplayParameters.BackendMeasurementType,
                                                     NumericDisplayParameters.DisplayMeasurementType,
                                                     answeredBy) == HandleQuestionChangeResult.AnswerApplied;
                }
                else if (questionInformation.QuestionClass == QuestionClass.WindowGroupDimension || questionInformation.QuestionClass == QuestionClass.WindowGroupTipToTipDimension)
                {
                    PropChangedAnswer propChangedAnswer = new PropChangedAnswer(answer);

                    if(questionInformation.QuestionClass == QuestionClass.WindowGroupTipToTipDimension && tipToTipDimensions != null && ((ZALDETIAArrayList3)tipToTipDimensions).Count>0)
                    {
                        tipToTipDimensions = (DimensionList)((ZALDETIAArrayList3)tipToTipDimensions).Clone();//before sending to the appropriate method, just clone it so the bl does not change the original
                    }
                    
                    WindowGroupPropChangedParams wgParams = new WindowGroupPropChangedParams(questionInformation.Dimension,
                                                                propChangedAnswer,
                                                                QuestionClassStatic.TranslateQuestionClassToWindowGroupDimensionType(questionInformation.QuestionClass),
                                                                windowGroup, tipToTipDimensions);
                    
                    BusinessLogicQandA.WindowGroupPropChanged(wgParams, NumericDisplayParameters, answeredBy);
                    // Window group dimension changes count as applied only if the handler set
                    // TriggerChange.
                    applied = wgParams.TriggerChange;
                }

                if (applied)
                {
                    // The update-the-world pass runs once here, after whichever branch applied the
                    // answer, so every question class shares it.
                    BusinessLogicQandA.RunUpdateTheWorld(windowGroup, false, true, false, false);
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Prices windowGroup as the only line item master of quote and returns its total minus
        /// actualOutput's total. Example: an answer total of 1250 against a current total of 1000
        /// returns 250. The result is 0 on cancellation, and when conversion yields no master. It
        /// is also 0 when there is no center point application object or when pricing is invalid.
        /// In the first three of these cases answerPricing is left untouched.
        /// </summary>
        public static double GetCustomerPricingDifference(BackgroundWorker loadCustomerPricingBW, AWindowGroup windowGroup,
            clsQuotation quote,
            Convertor convertor,
            CustomerPricingOutput actualOutput, ParadigmPlusAppConfig configuratorConfiguration, clsApplicationObject centerpointAppObject, AProgrammingPoints programmingPoints, ConfiguratorAppObject configuratorAppObject, clsUser user, ref AnswerPricing answerPricing, ref bool cancelled)
        {
            CustomerPricingOutput answerOutput;
            double difference = 0.0d;
            // The quote is emptied first so the pricing run sees only the converted answer master,
            // and the totals compare one configuration with another.
            quote.LineItemMasters.Clear();

            clsLineItemMaster answerLIM = convertor.ConvertWGToLIMForPrice(windowGroup, loadCustomerPricingBW);

            if (loadCustomerPricingBW != null && loadCustomerPricingBW.CancellationPending)
            {
                cancelled = true;
                return 0.0d;
            }

            if (answerLIM != null)
            {
                quote.AddLineItemMaster(answerLIM);
                
                if (centerpointAppObject != null)
                {
                    UpdateCustomerPriceForConfiguratorParameters parameters = new UpdateCustomerPriceForConfiguratorParameters(quote, centerpointAppObject);
                    if (configuratorAppObject != null)
                    {
                        // The configurator's customer pricing cache is handed to the programming
                        // point and stored back afterwards. This lets successive predictions in
                        // one configurator session reuse what earlier runs cached.
                        parameters.CacheForConfiguratorSession = configuratorAppObject.CustomerPricingPPTCache;
                    }
                    programmingPoints.UpdateCustomerPriceForConfigurator(parameters);

                    if (configuratorAppObject != null)
                    {
                        configuratorAppObject.CustomerPricingPPTCache = parameters.CacheForConfiguratorSession;
                    }
                    
                    if (loadCustomerPricingBW != null && loadCustomerPricingBW.CancellationPending)
                    {
                        cancelled = true;
                        return 0.0d;
                    }
                      
                    answerOutput = BusinessLogicDEC.CreatePricingOutputFromLIM(quote, answerLIM, configuratorConfiguration, true);

                    if (loadCustomerPricingBW != null && loadCustomerPricingBW.CancellationPending)
                    {
                        cancelled = true;
                        return 0.0d;
                    }  
                    
                    if (answerOutput != null)
                    {
                        // Invalid pricing leaves the difference at 0, but PricingValid below still
                        // records the failure.
                        if (answerOutput.PricingValid)
                        {
                            difference = answerOutput.TotalPrice - actualOutput.TotalPrice;
                        }

                        answerPricing.PriceDifference = difference;
                        answerPricing.PricingValid = answerOutput.PricingValid;

                        if (configuratorConfiguration.ShowPromotionalCustomerPricing)
                        {
                            // Added counts promotions present with the answer but not currently.
                            // Removed swaps the lists to count current promotions the answer would
                            // drop.
                            answerPricing.AddedPromotions = GetAddedPromotions(answerOutput.Promotions, actualOutput.Promotions);
                            answerPricing.RemovedPromotions = GetAddedPromotions(actualOutput.Promotions, answerOutput.Promotions);
                        }
                    }
                }
            }

            return difference;
        }

        /// <summary>
        /// Counts the promotions in promotionsToCheck whose DefaultDescription matches none in
        /// listToCheckAgainst. Example: {A, B} checked against {B} gives 1. A null first list gives
        /// 0, and a null second list counts every entry of the first. Duplicate entries in the
        /// first list are each counted.
        /// </summary>
        private static int GetAddedPromotions(AppliedCustomerPromotionList promotionsToCheck, AppliedCustomerPromotionList listToCheckAgainst)
        {
            AppliedCustomerPromotionList additionalPromotions = new AppliedCustomerPromotionList();

            if (promotionsToCheck != null)
            {
                bool foundMatchingPromo;

                foreach (AppliedCustomerPromotion promoInfo in promotionsToCheck)
                {
                    foundMatchingPromo = false;

                    if (listToCheckAgainst != null)
                    {
                        foreach (AppliedCustomerPromotion prePromo in listToCheckAgainst)
                        {
                            if (prePromo.DefaultDescription.Equals(promoInfo.DefaultDescription))
                            {
                                foundMatchingPromo = true;
                                break;
                            }
                        }

                         if (!foundMatchingPromo)
                         {
                            additionalPromotions.Add(promoInfo);
                         }
                    }
                    else
                    {
                        additionalPromotions.Add(promoInfo);
                    }
                }
            }

            return additionalPromotions.Count;
        }

        /// <summary>
        /// Reduces the source windows to their distinct IDs and matches those IDs against the
        /// windows of windowGroup.
        /// </summary>
        private static WindowList GetMatchingWindows(AWindowGroup windowGroup, AWindowset windowSet, WindowList sourceWindowList)
        {
            List<Guid> sourceWindowGuids = new List<Guid>();

            if (sourceWindowList != null)
            {
                foreach (AWindow window in (ArrayList)sourceWindowList)
                {
                    if (!sourceWindowGuids.Contains(window.ID))
                    {
                        sourceWindowGuids.Add(window.ID);
                    }
                }
            }

            return GetMatchingWindows(windowGroup, windowSet, sourceWindowGuids);
        }

        /// <summary>
        /// Returns null when there are no IDs or nothing matches. The search covers the windowset's
        /// windows, the group's sub-units and the windowset's sub-units, in that order. windowSet
        /// is dereferenced whenever IDs are given, so it must then be non-null.
        /// </summary>
        private static WindowList GetMatchingWindows(AWindowGroup windowGroup, AWindowset windowSet, List<Guid> sourceWindowGuids)
        {
            WindowList newList = null;

            if (sourceWindowGuids != null && sourceWindowGuids.Count > 0)
            {
                GetMatchingWindowsInList(windowSet.Windows, sourceWindowGuids, ref newList);
                GetMatchingWindowsInList(windowGroup.SubUnits, sourceWindowGuids, ref newList);
                GetMatchingWindowsInList(windowSet.SubUnits, sourceWindowGuids, ref newList);
            }

            return newList;
        }

        /// <summary>
        /// Depth-first search that appends every window whose ID is in the list, at any nesting
        /// level. The result list is created only on the first match, so callers can tell "no
        /// match" by null.
        /// </summary>
        private static void GetMatchingWindowsInList(WindowList allWindows, List<Guid> sourceWindowGuids, ref WindowList newList)
        {
            if (allWindows != null)
            {
                foreach (AWindow window in (ArrayList)allWindows)
                {
                    if (sourceWindowGuids.Contains(window.ID))
                    {
                        if (newList == null)
                        {
                            newList = new WindowList();
                        }

                        ((ArrayList)newList).Add(window);
                    }

                    // also get subunits
                    GetMatchingWindowsInList(window.SubUnits, sourceWindowGuids, ref newList);
                }
            }
        }

        /// <summary>
        /// Search order is the windowset's windows, then its sub-units, then the group's sub-units,
        /// stopping at the first hit. A null windowSet searches only the group's sub-units.
        /// </summary>
        private static bool FindWindow(AWindowGroup windowGroup, AWindowset windowSet, Guid targetWindowID, ref AWindow window)
        {
            bool found = false;

            if (windowSet != null)
            {
                found = FindWindowWithinList(windowSet.Windows, targetWindowID, ref window);

                if (!found)
                {
                    found = FindWindowWithinList(windowSet.SubUnits, targetWindowID, ref window);
                }
            }

            if (!found)
            {
                found = FindWindowWithinList(windowGroup.SubUnits, targetWindowID, ref window);
            }

            return found;
        }

        /// <summary>
        /// Depth-first. Each window is checked before its sub-units, and the first match wins.
        /// window is left unchanged when nothing is found.
        /// </summary>
        private static bool FindWindowWithinList(WindowList list, Guid targetWindowID, ref AWindow window)
        {
            bool found = false;

            if (list != null)
            {
                foreach (AWindow possibleWindow in (ArrayList)list)
                {
                    if (possibleWindow.ID.Equals(targetWindowID))
                    {
                        window = possibleWindow;
                        found = true;
                        break;
                    }
                    else
                    {
                        found = FindWindowWithinList(possibleWindow.SubUnits, targetWindowID, ref window);

                        if (found)
                        {
                            break;
                        }
                    }
                }
            }

            return found;
        }

        /// <summary>
        /// Collects the group's own mulls whose MullID appears in sourceMulls. Unless
        /// WSMullsInWindowGroup is set, the mulls of every windowset are collected too. The result
        /// follows the group's mull order, not the source order.
        /// </summary>
        private static MullList GetMatchingMulls(MullList sourceMulls, AWindowGroup windowGroup)
        {
            MullList newList = new MullList();

            AddToMullList(sourceMulls, windowGroup.mulls, newList);

            if (!windowGroup.WSMullsInWindowGroup)
            {
                foreach (AWindowset windowSet in (ArrayList)windowGroup.WindowSets)
                {
                    AddToMullList(sourceMulls, windowSet.mulls, newList);
                }
            }

            return newList;
        }

        private static void AddToMullList(MullList sourceMulls, MullList objectsMulls, MullList newList)
        {
            // The inner break adds each candidate mull at most once, even if several source mulls
            // share its MullID.
            foreach (Mull possibleMatch in (ArrayList)objectsMulls)
            {
                foreach (Mull match in (ArrayList)sourceMulls)
                {
                    Guid mullID = possibleMatch.MullID;

                    if (mullID.Equals(match.MullID))
                    {
                        ((ArrayList)newList).Add(possibleMatch);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Finds the question with the same backend names in another question group list. The
        /// result is null when no group with that name is found.
        /// </summary>
        private static Question GetMatchingQuestion(QuestionGroup originalQGroup, Question originalQuestion, QuestionGroupList questionGroups)
        {
            Question question = null;
            QuestionGroup questionGroup = questionGroups[originalQGroup.BackendName];

            if (questionGroup != null)
            {
                question = questionGroup.Questions[originalQuestion.BackendName];
            }

            return question;
        }

        /// <summary>
        /// Applies a windowset dimension, tip-to-tip, facing, start override or measurement entry
        /// answer to windowSet. It returns whether the change was triggered. Nothing is done when
        /// the question has no dimension.
        /// </summary>
        private static bool HandleWindowsetDimensionChange(QuestionInformation questionInformation, PropChangedAnswer newAnswer, NumericDisplayParameters NumericDisplayParameters, AWindowset windowSet, AWindowGroup windowGroup, DimensionList tipToTipDimensions)
        {
            bool applied = false;

            if (questionInformation.Dimension != null)
            {
                // Unless this is a tip-to-tip question with supplied dimensions, an empty list is
                // passed.
                DimensionList tipToTipDims = new DimensionList();
                // The dimension is looked up on the target windowset by backend name, so the
                // change lands on the copy's dimension.
                Dimension dimension = windowSet.Dimensions[questionInformation.Dimension.BackendName];

                if (questionInformation.QuestionClass == QuestionClass.WindowSetTipToTipDimension && tipToTipDimensions!=null && ((ZALDETIAArrayList3)tipToTipDimensions).Count > 0)
                {
                    tipToTipDims = (DimensionList)((ZALDETIAArrayList3)tipToTipDimensions).Clone();//before sending to the appropriate method, just clone it so the bl does not change the original
                }

                WindowsetPropChangedParams wsParams = new WindowsetPropChangedParams(dimension,
                                                                newAnswer,
                                                                QuestionClassStatic.TranslateQuestionClassToWindowSetDimensionType(questionInformation.QuestionClass),
                                                                windowSet,
                                                                windowGroup,
                                                                BusinessLogicQandA.ShowDrawingCoords(windowGroup),
                                                                tipToTipDims);

                // This call always uses AnsweredBy.Default rather than the caller's answeredBy
                // value.
                BusinessLogicQandA.WindowsetPropChanged(wsParams, NumericDisplayParameters, AnsweredBy.Default);
                applied = wsParams.TriggerChange;

                if (applied)
                {
                    // After a triggered change the windowset's wrapping is refilled, and center
                    // stacking is reapplied for center-stacked windowsets, so the copy's layout
                    // reflects the new dimension.
                    windowSet.FillWindowsWrap();

                    if (windowSet.CenterStacked)
                    {
                        CommonQAManagement.Applicator applicator = new CommonQAManagement.Applicator(windowGroup);
                        applicator.ApplyCenterStack(windowSet, true);
                    }
                }
            }

            return applied;
        }

        /// <summary>
        /// Predictive pricing requires a user and a configuration that enables price differences on
        /// answers. It is also turned off when the user passes the
        /// HideCustomerPriceDifferenceOnAnswers security check.
        /// </summary>
        public static bool IsPredictivePricingEnabled(clsUser user, ParadigmPlusAppConfig configuratorAppConfig)
        {
            return user != null
                && configuratorAppConfig != null
                && configuratorAppConfig.ShowCustomerPriceDifferenceOnAnswers
                && !user.ValidateSecurity("HideCustomerPriceDifferenceOnAnswers");
        }

        /// <summary>
        /// Runs one prediction from a snapshot and returns the same AnswerPricing that is assigned
        /// to priceDiff. Without a snapshot or data access, or after any exception, the result is a
        /// new AnswerPricing with PricingValid false.
        /// </summary>
        public static AnswerPricing CalculatePredictivePricing(BackgroundWorker worker, AnswerPredictionParameters answerPredictionParams, ConfigurationSessionParameters configInfo, NumericDisplayParameters numericDisplayParameters, ref clsQuotation answerPredictionWorkerQuote, out AnswerPricing priceDiff)
        {
            priceDiff = null;
            
            clsQuotation quote = null;

            bool wasCancelled = false;
            try
            {
                if(answerPredictionParams.WindowGroupSnapShot != null && answerPredictionParams.DataAccess != null)//need them
                {
                    // The snapshot is cloned here and passed on with alreadyClonedWG true, so it
                    // is cloned only once and the snapshot itself is never modified.
                    AWindowGroup clonedWindowGroup = Convertor.CreateWindowGroupClone(answerPredictionParams.WindowGroupSnapShot, answerPredictionParams.DataAccess, false);
                    Convertor convertor = new Convertor(configInfo.NoClientStockUnits, configInfo.ConfiguratorAppObject,true);
                    if (quote == null)
                    {
                        if (configInfo.Quote == null)
                        {
                            quote = new clsQuotation();
                        }
                        else
                        {
                            // A SmartClone of the session quote is used rather than the quote
                            // itself, because GetCustomerPricingDifference clears and refills the
                            // quote's line item masters.
                            quote = configInfo.Quote.SmartClone(false, false);
                        }
                    }

                    GetAdditionalPriceForAnswer(
                        worker, answerPredictionParams.AnswerTag, clonedWindowGroup, true, answerPredictionParams.DataAccess, convertor,
                        answerPredictionParams.CurrentAnswerPricing, quote, answerPredictionParams.QuestionSection,
                        answerPredictionParams.Question, answerPredictionParams.TipToTipDimensions,
                        numericDisplayParameters,
                        null, null, clonedWindowGroup.ParadigmPlusAppConfig, configInfo.CenterpointApplicationObject, configInfo.ProgrammingPoints, configInfo.ConfiguratorAppObject, configInfo.User, ref wasCancelled, out priceDiff);
                }
            }
            catch
            {
            }
            
            // If the call below threw before priceDiff was set, priceDiff is still null at this
            // point and an invalid result is returned instead.
            if (priceDiff == null)
            {
                priceDiff = new AnswerPricing() { PricingValid = false };
            }

            return priceDiff;
        }
        #endregion
    }
}
