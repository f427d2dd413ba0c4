using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.CommonQAManagement;
using System.ComponentModel.Design.Serialization;

namespace WeltaRia.BusinessLogic {
    /// <summary>
    /// Builds the question and answer information shown while configuring a window group.
    /// </summary>
    public partial class BusinessLogicQandA {

        #region	Windowset Level Questions Methods
        /// <summary>
        /// Adds Tip To Tip Measurement Type Question for a Windowset to a parent question node.
        /// </summary>
        /// <param name="oWS">Windowset to generate question for.</param>
        /// <param name="WindowSetSection">Section to add questions too.</param>
        /// <param name="generateDECParams">The required parameters to generate dealer entry configurator window set layout.</param>
        /// <paramref name="appendWindowSetName"></paramref>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        private static void AddWindowSetTipToTipMeasurementType(AWindowset oWS, QuestionSectionInformation WindowSetSection, GenerateDecModeQandAParams generateDECParams, string appendWindowSetName) {
            // The measurement type question is only offered for a single, visible window set that
            // is not aligned with mulls. In every other case the type is reset to None. That reset
            // stops AddWindowSetTipToTipDimensions from adding tip-to-tip dimensions, and keeps
            // the read-only rule in AddWindowSetDimension from locking dimensions by tip-to-tip
            // type.
            if (generateDECParams.ConfiguratorConfig.TipToTip && generateDECParams.WindowGroup.WindowSets.Count == 1 && oWS.TipToTipVisible && !oWS.HasAlignedWithMulls()) {
                QuestionInformation qi = new QuestionInformation();
                qi.BrandID = oWS.DataAccess.CurrentBrandID;
                qi.QuestionClass = QuestionClass.WindowSetTipToTipMeasurementEntryType;
                qi.Windowset = oWS;
                qi.QuestionText = Resources.Strings.MeasurementType + appendWindowSetName;
                qi.AnswerText = generateDECParams.ConfiguratorConfig.TipToTipTypesWrapper.GetName(oWS.TipToTipType);
                // The id comes from the static per-window-set map, keyed by the question class.
                // The same window set therefore gets the same identifier each time the questions
                // are rebuilt.
                qi.UniqueIdentifier = GetStaticWSPropID(oWS.ID, (int) QuestionClass.WindowSetTipToTipMeasurementEntryType, generateDECParams.WindowSetStaticPropIDs);
                WindowSetSection.AddSubQuestion(qi);
            } else {
                oWS.TipToTipType = TipToTipTypes.None;
            }
        }
        /// <summary>
        /// Adds Sizing Question for a Windowset to a parent question node.
        /// </summary>
        /// <param name="oWS">Windowset to generate question for.</param>
        /// <param name="oWindowsetHeaderControl">Control to add questions too.</param>
        /// <param name="ConfiguratorConfig">Instance which contains info about pp's configuration file.</param>
        /// <param name="WindowSetStaticPropIDs">Contains the unique dimension ids per window set per sizing class values.</param>
        /// <paramref name="appendWindowSetName"></paramref>
        private static void AddWindowSetSizingQuestion(AWindowset oWS, QuestionSectionInformation oWindowsetHeaderControl, ParadigmPlusAppConfig ConfiguratorConfig, Dictionary<Guid, Dictionary<int, Guid>> WindowSetStaticPropIDs, string appendWindowSetName) {
            QuestionInformation qi = new QuestionInformation();
            qi.BrandID = oWS.DataAccess.CurrentBrandID;
            // A configured question name or answer name overrides the resource text. An empty or
            // null setting falls back to the resource string.
            qi.QuestionText = (string.IsNullOrEmpty(ConfiguratorConfig.SizingQuestionName) ? Resources.Strings.Sizing : ConfiguratorConfig.SizingQuestionName) + appendWindowSetName;
            qi.UniqueIdentifier = GetStaticWSPropID(oWS.ID, (int) QuestionClass.WindowSetSizing, WindowSetStaticPropIDs);
            // GrowSize picks between the "grow as needed" answer and the "keep size" answer.
            qi.AnswerText = (oWS.GrowSize ? (string.IsNullOrEmpty(ConfiguratorConfig.SizingGrowAsNeededAnswerName) ? Resources.Strings.GrowAsNeeded : ConfiguratorConfig.SizingGrowAsNeededAnswerName): (string.IsNullOrEmpty(ConfiguratorConfig.SizingKeepSizeAnswerName) ? Resources.Strings.KeepSize : ConfiguratorConfig.SizingKeepSizeAnswerName));
            qi.QuestionClass = QuestionClass.WindowSetSizing;
            qi.Windowset = oWS;
            oWindowsetHeaderControl.AddSubQuestion(qi);
        }
        /// <summary>
        /// Saves the WS id, if it has never been generated and returns it, otherwise returns the cached value. 
        /// </summary>
        /// <param name="windowsetID">The WS id to cache.</param>
        /// <param name="dimensionID">The dimension whose id should be cached.</param>
        /// <param name="WindowSetDimensionCache">The dictionary of WS Dimension maps.</param>
        /// <returns></returns>
        private static Guid CacheWSID(Guid windowsetID, Guid dimensionID, Dictionary<Guid, Dictionary<Guid, Guid>> WindowSetDimensionCache) {
            // The inner map is created the first time a window set is seen. The first call for a
            // (window set, dimension) pair makes a new random Guid, and later calls return that
            // same Guid. Ids therefore stay stable across rebuilds only while the same cache
            // dictionary is passed in.
            Dictionary<Guid, Guid> dimensions;
            if (!WindowSetDimensionCache.TryGetValue(windowsetID, out dimensions)) {
                dimensions = new Dictionary<Guid, Guid>();
                WindowSetDimensionCache.Add(windowsetID, dimensions);
            }
            Guid ID;
            if (!dimensions.TryGetValue(dimensionID, out ID)) {
                ID = Guid.NewGuid();
                dimensions.Add(dimensionID, ID);
            }
            return ID;
        }

        /// <summary>
        /// Adds a single Windowset Dimension or Real Opening Question to a parent question node.
        /// </summary>
        /// <param name="WindowSet">Windowset to generate question for.</param>
        /// <param name="Dimension">Dimension to generate a question for.</param>
        /// <param name="QuestionClass">QuestionClass type for this question.</param>
        /// <param name="ParentHeaderControl">Section to add questions too.</param>
        /// <param name="generateDECParams">The required parameters to generate dealer entry configurator window set layout.</param>
        /// <paramref name="appendWindowSetName"></paramref>
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        internal static void AddWindowSetDimension(AWindowset WindowSet, Dimension Dimension, QuestionClass QuestionClass, QuestionSectionInformation ParentHeaderControl, GenerateDecModeQandAParams generateDECParams, string appendWindowSetName) {
            string strAnswer = string.Empty;
            string strQuestion = Dimension.DisplayName;

            // Build the answer text from the dimension's current selection or value
            switch (Dimension.QuestionType) {
                case QuestionTypes.List:
                    if (Dimension.CurrentAnswer == null) {
                        strAnswer = string.Empty;
                    } else {
                        strAnswer = GeneralMath.DoFrontEndConversion(generateDECParams.NumericDisplayParameters.ConvertMeasurementValues,
                                                                        generateDECParams.NumericDisplayParameters.BackendMeasurementType,
                                                                        generateDECParams.NumericDisplayParameters.DisplayMeasurementType,
                                                                        Dimension.ConvertUOM, generateDECParams.NumericDisplayParameters.FractionTolerance,
                                                                        Dimension.CurrentAnswer.DisplayName);
                    }
                    break;
                case QuestionTypes.FreeNumeric:
                    // A value of -1 or NaN means no value has been entered, so the answer is shown
                    // blank instead of being converted.
                    if (Dimension.Value == -1 || float.IsNaN(Dimension.Value)) {
                        strAnswer = string.Empty;
                    } else {
                        strAnswer = GeneralMath.DoFrontEndConversion(generateDECParams.NumericDisplayParameters.ConvertMeasurementValues,
                                                                        generateDECParams.NumericDisplayParameters.BackendMeasurementType,
                                                                        generateDECParams.NumericDisplayParameters.DisplayMeasurementType,
                                                                        Dimension.ConvertUOM,
                                                                        generateDECParams.NumericDisplayParameters.FractionTolerance,
                                                                        Dimension.Value);
                    }
                    break;

                // Free-form and boolean dimensions get no question at all. The method returns
                // before anything is added to the section.
                case QuestionTypes.FreeForm:
                case QuestionTypes.Boolean:
                    return;
            }

            // Only the window set's own dimensions are locked by tip-to-tip type. ALLCalc, ROCalc,
            // SDForm and SROForm lock every such dimension. NexCalc locks only numeric ones. A
            // dimension that is itself Locked is always read only.
            bool ReadOnly = QuestionClass == QuestionClass.WindowSetDimension && (WindowSet.TipToTipType == TipToTipTypes.ALLCalc || WindowSet.TipToTipType == TipToTipTypes.ROCalc || ((Dimension.QuestionType == QuestionTypes.FreeNumeric) && WindowSet.TipToTipType == TipToTipTypes.NexCalc) || (WindowSet.TipToTipType == TipToTipTypes.SDForm || WindowSet.TipToTipType == TipToTipTypes.SROForm)) || Dimension.Locked;

            // if this is more than one window set and we dont allow resizing of stacked units
            // and the dimension fills in the ot's Euro open herraje
            // and we are not center stacked,then all window set dimensions are read only 
            if (QuestionClass == QuestionClass.WindowSetDimension && generateDECParams.WindowGroup.WindowSets.Count > 1 && !WindowSet.CustomMulling) {
                if (Dimension.MeasurementKind == MeasurementTypes.GlideHerraje ||
                    Dimension.MeasurementKind == MeasurementTypes.EuroOpenHerraje) {
                    if (!generateDECParams.ConfiguratorConfig.AllowResizingOfStackedUnits &&
                        !WindowSet.CenterStacked) {
                        ReadOnly = true;
                    }
                }
            }



            QuestionInformation qi = new QuestionInformation();
            qi.BrandID = WindowSet.DataAccess.CurrentBrandID;
            qi.QuestionClass = QuestionClass;
            qi.Windowset = WindowSet;
            qi.Dimension = Dimension;
            qi.IsLocked = ReadOnly;
            // Window set dimensions get a cached random id per (window set, dimension) unless
            // UseIDNotRandom is set. Every other class, including tip-to-tip copies, uses the
            // DimensionID directly. For display-only copies that DimensionID is Guid.Empty.
            if (QuestionClass == QuestionClass.WindowSetDimension
                && !generateDECParams.UseIDNotRandom) {
                qi.UniqueIdentifier = CacheWSID(WindowSet.ID, Dimension.DimensionID, generateDECParams.WindowSetDimensionCache);
            } else {
                qi.UniqueIdentifier = Dimension.DimensionID;
            }
            qi.QuestionText = strQuestion + appendWindowSetName;
            qi.AnswerText = strAnswer;
            // The alternate display text is looked up from the converted answer string, so it has
            // to be built after strAnswer.
            qi.AnswerOverrideDisplayText = generateDECParams.ConfiguratorConfig.AlternateValuesEnabled
                                              ? generateDECParams.WindowGroup.LibraryObject.
                                                                  GetWindowsetDimensionAttributeValue(strAnswer, WindowSet,
                                                                                                      Dimension)
                                              : string.Empty;

            clsPreferences pref;
            // Preferences are keyed by the trimmed, upper-cased display name without the appended
            // window set name. For example, "Width " is looked up as "WIDTH". A null result from
            // MatchesPreference leaves both flags unset.
            if ( generateDECParams.DimensionPreferences != null && generateDECParams.DimensionPreferences.TryGetValue(strQuestion.Trim().ToUpper(), out pref)) {
                bool? preferenceMatches = Dimension.MatchesPreference(pref);
                if (preferenceMatches != null) {
                    if (preferenceMatches.Value) {
                        qi.MatchesPreference = true;
                    } else {
                        qi.DoesNotMatchPreference = true;
                    }
                }
            }

            qi.StopType = Dimension.StopType;

            ParentHeaderControl.AddSubQuestion(qi);
        }

        /// <summary>
        /// Adds Tip to Tip Dimensions (Rough, Net, etc.) for a Windowset to a parent question node.
        /// </summary>
        /// <param name="oWS">Windowset to generate question for.</param>
        /// <param name="TipToTipType">Tip to tip type to generate dimensions for.</param>
        /// <param name="DisplayOnly">Whether dimensions' values are display only.</param>
        /// <param name="ParentSection">Section to add questions too.</param>
        /// <param name="generateDECParams">The required parameters to generate dealer entry configurator window set layout.</param>
        /// <paramref name="appendWindowSetName"></paramref>
        private static void AddWindowSetTipToTipDimension(AWindowset oWS, TipToTipTypes TipToTipType, bool DisplayOnly, QuestionSectionInformation ParentSection, GenerateDecModeQandAParams generateDECParams, string appendWindowSetName) {
            //Work on copies of the dimensions so they can be transformed to the tip to tip values.
            DimensionList original = new DimensionList();
            // Only visible numeric dimensions are copied. The original and runtime lists are built
            // in the same order, so they stay index-aligned for GetTipToTipFromFrame.
            foreach (Dimension dim in oWS.Dimensions) {
                if (dim.Visible && dim.QuestionType == QuestionTypes.FreeNumeric) { //Also only numeric dimensions need to be processed.
                    original.Add(dim);
                }
            }
            DimensionList runtime = new DimensionList();
            // The static-id key counts down from int.MaxValue, so the first copy uses 2147483647
            // and the second uses 2147483646. Which key a dimension gets depends on its position
            // in oWS.Dimensions.
            int x = int.MaxValue;
            foreach (Dimension d in original) {
                Dimension d2 = (Dimension) d.Clone();
                d2.DimensionID = GetStaticWSPropID(oWS.ID, x, generateDECParams.WindowSetStaticPropIDs);
                d2.QuestionType = QuestionTypes.FreeNumeric;
                // The copies are cleared of answers and forced numeric, because they only carry
                // the calculated tip-to-tip value.
                d2.Answers.Clear();
                d2.DisplayName = generateDECParams.ConfiguratorConfig.TipToTipTypesWrapper.GetName(TipToTipType) + " " + d2.DisplayName;
                if (DisplayOnly) {
                    // Display-only copies are locked and use Guid.Empty as their id, so all
                    // read-only opening questions share that identifier.
                    d2.DimensionID = Guid.Empty;
                    d2.Locked = true;
                }
                runtime.Add(d2);
                x--;
            }
            // The runtime copies are filled in from the original frame dimensions. The window
            // set's own dimensions are not passed as the target list.
            generateDECParams.WindowGroup.mullWindowGroups[0].CommonDLL.GetTipToTipFromFrame(original, runtime, TipToTipType, oWS);

            foreach (Dimension d in runtime) {
                AddWindowSetDimension(oWS, d, (DisplayOnly ? QuestionClass.WindowSetRODimension : QuestionClass.WindowSetTipToTipDimension), ParentSection, generateDECParams, appendWindowSetName);
            }
        }
        /// <summary>
        /// Adds Tip to Tip Readonly dimensions of Windowset for a parent question node.
        /// </summary>
        /// <param name="WindowSet">Windowset to generate question for.</param>
        /// <param name="ParentSection">Section to add questions too.</param>
        /// <param name="generateDECParams">The required parameters to generate dealer entry configurator window set layout.</param>
        /// <paramref name="appendWindowSetName"></paramref>
        private static void AddWindowSetTipToTipDimensions(AWindowset WindowSet, QuestionSectionInformation ParentSection, GenerateDecModeQandAParams generateDECParams, string appendWindowSetName) {
            // This uses the same conditions as the measurement type question, plus a type other
            // than None.
            if (WindowSet.TipToTipType != TipToTipTypes.None && generateDECParams.WindowGroup.WindowSets.Count == 1 && WindowSet.TipToTipVisible && !WindowSet.HasAlignedWithMulls()) {
                AddWindowSetTipToTipDimension(WindowSet, WindowSet.TipToTipType, false, ParentSection, generateDECParams, appendWindowSetName);
            }

            // Read-only opening sizes are added as an extra set only when the chosen type is not
            // already ROCalc. This keeps the same values from appearing twice.
            if (WindowSet.TipToTipType != TipToTipTypes.ROCalc && generateDECParams.ConfiguratorConfig.AlwaysShowRODimensions) {
                AddWindowSetTipToTipDimension(WindowSet, TipToTipTypes.ROCalc, true, ParentSection, generateDECParams, appendWindowSetName);
            }
        }
        /// <summary>
        /// Adds a question with the give values to a parent question node.
        /// </summary>
        /// <param name="WS">Windowset to generate question for.</param>
        /// <param name="ParentSection">Section to add questions too.</param>
        /// <param name="QuestionText">Question Text</param>
        /// <param name="AnswerText">Answer Text</param>
        /// <param name="Locked">Is the question locked</param>
        /// <param name="QuestionClass">Enum for this type of question.</param>
        /// <param name="WindowSetStaticPropIDs">Contains the unique dimension ids per window set per sizing class values.</param>
        /// <paramref name="appendWindowSetName"></paramref>
        private static void AddDrawingCoordinateQuestion(AWindowset WS, QuestionSectionInformation ParentSection, string QuestionText, string AnswerText, bool Locked, QuestionClass QuestionClass, Dictionary<Guid, Dictionary<int, Guid>> WindowSetStaticPropIDs, string appendWindowSetName) {
            QuestionInformation qi = new QuestionInformation();
            qi.BrandID = WS.DataAccess.CurrentBrandID;
            qi.QuestionText = QuestionText + appendWindowSetName;
            qi.AnswerText = AnswerText;
            qi.QuestionClass = QuestionClass;
            qi.Windowset = WS;
            qi.IsLocked = Locked;
            qi.UniqueIdentifier = GetStaticWSPropID(WS.ID, (int) QuestionClass, WindowSetStaticPropIDs);
            qi.StopType = StopTypeEnum.None;
            ParentSection.AddSubQuestion(qi);
        }
        [SuppressMessage("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity")]
        private static void AddWindowSetDimensions(AWindowset oWS, QuestionSectionInformation oWindowsetHeaderControl, GenerateDecModeQandAParams generateDECParams) {
            string appendWindowSetName = string.Empty;
            // The window set name is appended only when the group has more than one window set, so
            // the questions from different sets can be told apart.
            if (generateDECParams.AppendWindowsetNameToDimension && generateDECParams.WindowGroup != null && generateDECParams.WindowGroup.WindowSets != null && generateDECParams.WindowGroup.WindowSets.Count > 1) {
                appendWindowSetName = " " + oWindowsetHeaderControl.SectionName;
            }

            // The measurement type question goes either before all dimensions or after the
            // tip-to-tip dimensions. Only one of the two calls runs.
            if (generateDECParams.ConfiguratorConfig.MeasurementTypeMovedUp) {
                AddWindowSetTipToTipMeasurementType(oWS, oWindowsetHeaderControl, generateDECParams, appendWindowSetName);
            }
            //Dimension Questions
            bool KeepGrowVisible = oWS.KeepGrowVisible;
            bool AddedSizingQuestion = false;
            //Sizing and Dimension questions are intermixed in the WS object
            //Old code use to add all sizing questions before the dimension question
            //Which in return would be sorted at the point by the binding souce
            //In the BS control.
            //
            //Now that we are using an always sorted List<T> data structure,
            //we need to preserve the order in which the sizing question are to be
            //added, so we check for the order of the dimension and if the sizing
            //order is less than/equal too, we will add in the sizing question.
            //If the current dim is infact the sizing question, that doesn't matter
            //because it will be added as a question first.
            int SizingOrder = int.MaxValue;
            if (KeepGrowVisible) {
                SizingOrder = oWS.LibraryObject.GetSizingDimensionOrder(oWS);
            }
            foreach (Dimension oD in oWS.Dimensions) {
                int dimOrder = oD.Order;
                // The comparison is strict. When the sizing order equals a dimension's Order, that
                // dimension is added before the sizing question.
                if (KeepGrowVisible && !AddedSizingQuestion && (SizingOrder < dimOrder)) {
                    AddWindowSetSizingQuestion(oWS, oWindowsetHeaderControl, generateDECParams.ConfiguratorConfig, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
                    //Let the dimensions loop continue to add the dimensions after the sizing question is added.
                    AddedSizingQuestion = true;
                }

                if (oD.Visible) {
                    AddWindowSetDimension(oWS, oD, QuestionClass.WindowSetDimension, oWindowsetHeaderControl, generateDECParams, appendWindowSetName);
                }
            }

            //Append Tip to Tip
            AddWindowSetTipToTipDimensions(oWS, oWindowsetHeaderControl, generateDECParams, appendWindowSetName);

            if (!generateDECParams.ConfiguratorConfig.MeasurementTypeMovedUp) {
                AddWindowSetTipToTipMeasurementType(oWS, oWindowsetHeaderControl, generateDECParams, appendWindowSetName);
            }

            if (oWS.Facing != FacingTypes.DoesNotFace && oWS.HardCodeFacingVisible) {
                QuestionInformation qi = new QuestionInformation();
                qi.BrandID = oWS.DataAccess.CurrentBrandID;
                qi.QuestionText = Resources.Strings.Facing + appendWindowSetName;
                qi.UniqueIdentifier = GetStaticWSPropID(oWS.ID, (int) QuestionClass.WindowSetFacing, generateDECParams.WindowSetStaticPropIDs);
                qi.FacingType = oWS.Facing;
                qi.AnswerText = oWS.Facing.ToString();
                qi.QuestionClass = QuestionClass.WindowSetFacing;
                qi.Windowset = oWS;
                oWindowsetHeaderControl.AddSubQuestion(qi);
            }

            // The sizing question is added here when no dimension had a higher order than it,
            // including when there are no dimensions. In that case it comes after the facing
            // question.
            if (KeepGrowVisible && !AddedSizingQuestion) {
                AddWindowSetSizingQuestion(oWS, oWindowsetHeaderControl, generateDECParams.ConfiguratorConfig, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
            }

            if (ShowDrawingCoords(generateDECParams.WindowGroup)) {
                string StartXAnswerText, EndXAnswerText, StartYAnswerText, EndYAnswerText;
                bool StartLocked, EndXLocked, EndYLocked;

                // StartX and StartY share one lock flag, while EndX and EndY each have their own.
                GetDrawingCoordinateValues(generateDECParams.WindowGroup, oWS, out StartXAnswerText, out EndXAnswerText, out StartYAnswerText, out EndYAnswerText, out StartLocked, out EndXLocked, out EndYLocked, generateDECParams.NumericDisplayParameters);
                AddDrawingCoordinateQuestion(oWS, oWindowsetHeaderControl, Resources.Strings.DrawingCoordinatesStartXQuestionName, StartXAnswerText, StartLocked, QuestionClass.WindowSetStartX, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
                AddDrawingCoordinateQuestion(oWS, oWindowsetHeaderControl, Resources.Strings.DrawingCoordinatesEndXQuestionName, EndXAnswerText, EndXLocked, QuestionClass.WindowSetEndX, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
                AddDrawingCoordinateQuestion(oWS, oWindowsetHeaderControl, Resources.Strings.DrawingCoordinatesStartYQuestionName, StartYAnswerText, StartLocked, QuestionClass.WindowSetStartY, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
                AddDrawingCoordinateQuestion(oWS, oWindowsetHeaderControl, Resources.Strings.DrawingCoordinatesEndYQuestionName, EndYAnswerText, EndYLocked, QuestionClass.WindowSetEndY, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
            } else {
                if (oWS.ShowStartXInDec) {
                    // The start coordinate stays locked until its override flag is set. The
                    // override question itself is never locked.
                    AddDrawingCoordinateQuestion(oWS, oWindowsetHeaderControl, Resources.Strings.StartX, oWS.StartX.ToString(), !oWS.XOffSetOverRide, QuestionClass.WindowSetStartX, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
                    AddDrawingCoordinateQuestion(oWS, oWindowsetHeaderControl, Resources.Strings.StartXOverride, oWS.XOffSetOverRide.ToString(), false, QuestionClass.WindowSetStartXOverride, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
                }
                if (oWS.ShowStartYInDec) {
                    AddDrawingCoordinateQuestion(oWS, oWindowsetHeaderControl, Resources.Strings.StartY, oWS.StartY.ToString(), !oWS.YOffSetOverRide, QuestionClass.WindowSetStartY, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
                    AddDrawingCoordinateQuestion(oWS, oWindowsetHeaderControl, Resources.Strings.StartYOverride, oWS.YOffSetOverRide.ToString(), false, QuestionClass.WindowSetStartYOverride, generateDECParams.WindowSetStaticPropIDs, appendWindowSetName);
                }
            }
        }
        #endregion

        #region Common & Windows Level Questions Methods
        /// <summary>
        /// Determine if the question should be shown with the differs sub questions
        /// </summary>
        /// <param name="commonQuestion"></param>
        /// <param name="commonAnswersDiffer"></param>
        /// <param name="generateDECParams"></param>
        /// <returns></returns>
        private static bool ShouldShowDiffersBreakoutQuestions(QuestionInformation commonQuestion, bool? commonAnswersDiffer, GenerateDecModeQandAParams generateDECParams) {
            // The checks run in order. Forcing differs on all questions wins even over the
            // force-common list.
            if (generateDECParams.ForceDiffersOnAllQuestions) {
                return true;
            }

            if ((generateDECParams.ForceCommonQuestions != null) && (generateDECParams.ForceCommonQuestions.Contains(commonQuestion.UniqueIdentifier))) {
                return false;
            }

            // When the caller does not say whether the answers differ, this is inferred from the
            // answer text matching the "answers differ" string.
            if (commonAnswersDiffer == null) {
                commonAnswersDiffer = (commonQuestion.AnswerText == Resources.Strings.AnswersDiffer);
            }
            if (commonAnswersDiffer.Value) {
                return true;
            }

            //if this is a question where our answers were AnswersDiffer
            //and this question is locked by an app or by something common
            //then the question had no answers
            if (commonQuestion.DisplayAnswersDiffer && commonQuestion.IsLocked) {
                return true;
            }

            if (generateDECParams.ConfiguratorConfig.ForceDiffersForTouchQuote && commonQuestion.DisplayAnswersDiffer) {
                if (generateDECParams.WebContext == WebConfiguratorContext.TouchQuote
                    || generateDECParams.WebContext == WebConfiguratorContext.TouchQuoteDev
                    || generateDECParams.WebContext == WebConfiguratorContext.QuoteEditor) {
                    return true;
                }
            }

            // For list and boolean questions, a break-out is also forced when there is nothing to
            // choose in common. That means no options, or a single blank option, for the question,
            // dimension, mull values, extensible mull question, grille types or grille patterns.
            // Mull options and mull types count only when empty.
            if (commonQuestion.QuestionType == QuestionTypes.Boolean || commonQuestion.QuestionType == QuestionTypes.List) {
                // if this is a List then check to see if the count of answers is zero or contains only
                // one and its a blank answer
                if (commonQuestion.Question != null && commonQuestion.Question.Answers != null) {
                    if (commonQuestion.Question.Answers.Count == 0 || (commonQuestion.Question.Answers.Count == 1 && commonQuestion.Question.Answers[0].IsBlankAnswer())) {
                        return true;
                    }
                }
                if (commonQuestion.Dimension != null && commonQuestion.Dimension.Answers != null) {
                    if (commonQuestion.Dimension.Answers.Count == 0 || (commonQuestion.Dimension.Answers.Count == 1 && commonQuestion.Dimension.Answers[0].IsBlankAnswer())) {
                        return true;
                    }
                }

                if (commonQuestion.QuestionClass == QuestionClass.MullExtensibleQuestion) {
                    if (commonQuestion.ExtensibleMullQuestion != null && commonQuestion.ExtensibleMullQuestion.Answers != null) {
                        // we dont have to check memo as memo question class would be common.
                        if (commonQuestion.ExtensibleMullQuestion.Answers.Count == 0
                            || (commonQuestion.ExtensibleMullQuestion.Answers.Count == 1 && commonQuestion.ExtensibleMullQuestion.Answers[0].IsBlankAnswer())) {
                            return true;
                        }
                    }
                }

                if (commonQuestion.QuestionClass == QuestionClass.MullOption && commonQuestion.MullOptions != null && commonQuestion.MullOptions.Count == 0) {
                    return true;
                }
                if (commonQuestion.QuestionClass == QuestionClass.MullType && commonQuestion.MullTypes != null && commonQuestion.MullTypes.Count == 0) {
                    return true;
                }
                if (commonQuestion.QuestionClass == QuestionClass.MullValue && commonQuestion.MullValues != null) {
                    if (commonQuestion.MullValues.Count == 0 || (commonQuestion.MullValues.Count == 1 && commonQuestion.MullValues[0].IsBlankAnswer())) {
                        return true;
                    }
                }

                if (commonQuestion.QuestionClass == QuestionClass.CommonGrilleType && commonQuestion.GrilleApps != null) {
                    if (commonQuestion.GrilleApps.Count == 0 || (commonQuestion.GrilleApps.Count == 1 && string.IsNullOrWhiteSpace(commonQuestion.GrilleApps[0].DisplayName))) {
                        return true;
                    }
                }
                if (commonQuestion.QuestionClass == QuestionClass.CommonGrillePattern && commonQuestion.GrillePatterns != null) {
                    if (commonQuestion.GrillePatterns.Count == 0 || (commonQuestion.GrillePatterns.Count == 1 && string.IsNullOrWhiteSpace(commonQuestion.GrillePatterns[0].DisplayName))) {
                        return true;
                    }
                }
            }

            // This is the last resort: a per-question list of identifiers that always get
            // break-outs.
            return generateDECParams.ForceDiffersBreakoutsForQuestions.Contains(commonQuestion.UniqueIdentifier);
        }

        /// <summary>
        /// Textual Representation of a single window level dimension question (List of Answers).
        /// </summary>
        /// <param name="oW">Window to generate the question for.</param>
        /// <param name="WindowGuidInList">The list of window guids which this window question will affect.</param>
        /// <param name="WindowInList">The windows which are affected by this question.</param>
        /// <param name="oD">Dimension to generate a question for.</param>
        /// <param name="QuestionClass">QuestionClass type for this question.</param>
        /// <param name="SubUnitsForCommon">Sub units of the current unit for common unit configurations.</param>
        /// <param name="ForDiffersBreakouts">This dimension is for a differs breakout.</param>
        /// <param name="VisualIndicator">Include this visual indicator on the front of the question.</param>
        /// <param name="WindowGroup">AWindow group where the question resides.</param>
        /// <returns>Question information for this item.</returns>
        private static QuestionInformation AddWindowDimension(AWindow oW, List<Guid> WindowGuidInList, WindowList WindowInList, Dimension oD, QuestionClass QuestionClass, WindowList SubUnitsForCommon, bool ForDiffersBreakouts, string VisualIndicator, NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig ConfiguratorConfig, AWindowGroup WindowGroup, Hashtable UsedDimensionIDs) {
            QuestionInformation qi = null;

            String strAnswer;
            bool AnswersDiffer = false;

            // When the windows' answers differ, no question is built and null is returned. Callers
            // must handle null.
            strAnswer = GetDimensionAnswerString(oD, Resources.Strings.AnswersDiffer, false, ref AnswersDiffer, NumericDisplayParameters);
            if (AnswersDiffer == false) {
                bool ReadOnly = false;
                String strQuestion = oD.DisplayName;

                //MSDs force the attach all units window sets, so such a dimension is read only
                //unless it is the only one of its kind in the window set.

                if (oD.RequireAllUnitsInWindowSetSelected && oW.ParentWindowset.WindowDimensionCount(oD.BackendName, false) > 1) {
                    ReadOnly = true;
                    strQuestion += " " + Resources.Strings.SelectAllUnits;
                } else if (QuestionClass != QuestionClass.WindowCommonDimension && oD.Locked && oD.CommonLocked == CommonLock.OnCommon) {
                    //Locked only for Manning Case, which might lock a dim because
                    //it is a common dimension.
                    strQuestion += " " + Resources.Strings.ChangeOnCommon;
                }
                // A locked dimension stays read only even after the note text checks above.
                ReadOnly = ReadOnly || oD.Locked;

                // if this is more than one window set and we dont allow resizing of stacked units
                // and the dimension fills in the ot's Euro open herraje
                // and we are not center stacked,then all window set dimensions are read only 
                if (WindowGroup.WindowSets.Count > 1 && !oW.ParentWindowset.CustomMulling) {
                    if (oD.MeasurementKind == MeasurementTypes.GlideHerraje || 
                        oD.MeasurementKind == MeasurementTypes.EuroOpenHerraje) {
                        if (!ConfiguratorConfig.AllowResizingOfStackedUnits &&
                            !oW.ParentWindowset.CenterStacked) {
                            ReadOnly = true;
                        }
                    }
                }

                qi = new QuestionInformation();

                // The first use of a dimension id keeps the source id. A repeat gets a derived
                // Guid only when the web context needs it. Otherwise UniqueIdentifier is left
                // unassigned.
                if (!UsedDimensionIDs.ContainsKey(oD.DimensionID)) {
                    qi.UniqueIdentifier = oD.DimensionID;
                    UsedDimensionIDs.Add(oD.DimensionID, null);
                } else if (NeedToGenerateUniqueGuidFromSource(WindowGroup.WebContext)) {
                    qi.UniqueIdentifier = CreateNewGuidFromSource(oD.DimensionID, UsedDimensionIDs);
                    UsedDimensionIDs.Add(qi.UniqueIdentifier, null);
                }

                // The visual indicator is prefixed to the question text after any "select all
                // units" or "change on common" suffix has been added.
                if (ForDiffersBreakouts) {
                    qi.DiffersVisualIndicator = VisualIndicator;
                    strQuestion = qi.DiffersVisualIndicator + " " + strQuestion;
                }

                qi.BrandID = WindowGroup.DataAccess.CurrentBrandID;
                qi.QuestionText = strQuestion;
                qi.AnswerText = strAnswer;
                qi.AnswerOverrideDisplayText = ConfiguratorConfig.AlternateValuesEnabled
                                                   ? WindowGroup.LibraryObject.
                                                                 GetWindowDimensionAttributeValue(strAnswer, oW, oD)
                                                   : string.Empty;
                qi.Dimension = oD;
                qi.IsLocked = ReadOnly;
                qi.SourceWindowGuids = WindowGuidInList;
                qi.TargetWindows = WindowInList;
                qi.QuestionClass = QuestionClass;
                qi.SubUnitsForCommon = SubUnitsForCommon;
                qi.IsDiffersBreakoutQuestion = ForDiffersBreakouts;
                qi.StopType = oD.StopType;
            }

            return qi;
        }
        /// <summary>
        /// Textual Representation of a single common or window level question (List of Answers) 
        /// where the Windowset id is already known.
        /// </summary>
        /// <param name="QuestionClass"></param>
        /// <param name="oQ">Question to generate the question for.</param>
        /// <param name="QuestionGroup">Question group for where the question is located.</param>
        /// <param name="WindowsAndQuestionsForThisQuestion">The commonQA question and its sibling window questions.</param>
        /// <param name="UsedQuestionIDs">The set of ids already used in the dec</param>
        /// <param name="generateDECParams">Additional generate dec parameters.</param>
        /// <returns>Question information for this item.</returns>
        private static QuestionInformation AddCommonQuestion(QuestionClass QuestionClass, Question oQ, QuestionGroup QuestionGroup, AffectedWindowQuestionList WindowsAndQuestionsForThisQuestion, Hashtable UsedQuestionIDs, GenerateDecModeQandAParams generateDECParams) {
            String strAnswer;
            bool AnswersDiffer = false;

            strAnswer = GetQuestionAnswerString(oQ, Resources.Strings.AnswersDiffer, true, ref AnswersDiffer, generateDECParams.NumericDisplayParameters);

            QuestionInformation qi = null;
            // As with window dimensions, null is returned when the answers differ.
            if (AnswersDiffer == false) {
                qi = new QuestionInformation();
                String strQuestion = oQ.DisplayName;

                bool matchesPref = false;
                bool doesNotMatchPref = false;
                List<Guid> AssocWindowIDs = new List<Guid>();
                WindowList AssocWindows = new WindowList();
                bool ReadOnly;
                foreach (var w in WindowsAndQuestionsForThisQuestion) {
                    var window = (AWindow) w.Window;
                    AssocWindows.Add(window);
                    AssocWindowIDs.Add(window.ID);

                    // Preferences are looked up per window with the key "NAME|GROUPNAME", both
                    // upper-cased. For example, "Color" in group "m1" becomes "COLOR|M1". A null
                    // group name gives "COLOR|". One window can set matchesPref and another
                    // doesNotMatchPref, so both flags may be true.
                    if (strAnswer != Resources.Strings.AnswersDiffer && window.ParentWindowset != null) {
                        clsPreferences pref;
                        string mullId = window.ParentWindowset.GroupName;
                        if (mullId != null) mullId = mullId.ToUpper();
                        if (generateDECParams.NonDimensionPreferences.TryGetValue(strQuestion.Trim().ToUpper() + "|" + mullId, out pref)) {
                            bool? preferenceMatches = w.WindowQuestion.MatchesPreference(pref);
                            if (preferenceMatches != null) {
                                if (preferenceMatches.Value) {
                                    matchesPref = true;
                                } else {
                                    doesNotMatchPref = true;
                                }
                            }
                        }
                    }
                }
                qi.MatchesPreference = matchesPref;
                qi.DoesNotMatchPreference = doesNotMatchPref;

                ReadOnly = oQ.Locked;
                // A question that requires every unit in the window set is locked, and marked,
                // until all of them are among the associated windows.
                if (oQ.RequireAllUnitsInWindowSetSelected && !AllUnitsSelected(generateDECParams.WindowGroup, AssocWindowIDs, oQ, QuestionGroup, true)) {
                    ReadOnly = true;
                    strQuestion += " " + Resources.Strings.SelectAllUnits;
                }

                // Ids are made unique the same way as for window dimensions: the first use keeps
                // the question id, and later ones are derived only when the web context needs it.
                if (!UsedQuestionIDs.ContainsKey(oQ.QuestionID)) {
                    qi.UniqueIdentifier = oQ.QuestionID;
                    UsedQuestionIDs.Add(oQ.QuestionID, null);
                } else if (NeedToGenerateUniqueGuidFromSource(generateDECParams.WindowGroup.WebContext)) {
                    qi.UniqueIdentifier = CreateNewGuidFromSource(oQ.QuestionID, UsedQuestionIDs);
                    UsedQuestionIDs.Add(qi.UniqueIdentifier, null);
                }


                qi.BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID;
                qi.QuestionText = strQuestion;
                qi.AnswerText = strAnswer;
                qi.AnswerOverrideDisplayText = generateDECParams.ConfiguratorConfig.AlternateValuesEnabled
                                                   ? generateDECParams.WindowGroup.LibraryObject.
                                                                       GetWindowCommonQuestionAttributeValue(strAnswer,
                                                                                                             AssocWindows,
                                                                                                             oQ)
                                                   : string.Empty;
                qi.Question = oQ;
                qi.QuestionGroup = QuestionGroup;
                qi.IsLocked = ReadOnly;
                qi.SourceWindowGuids = AssocWindowIDs;
                qi.TargetWindows = AssocWindows;
                qi.QuestionClass = QuestionClass;
                qi.StopType = oQ.StopType;
            }

            return qi;
        }

        /// <summary>
        /// Textual Representation of a Common Grille Type Question (List of Answers) 
        /// </summary>
        private static QuestionInformation AddCommonGrilleTypeQuestion(GenerateDecModeQandAParams generateDECParams, GrilleQuestionGroup grilleQuestionGroup, AGrilleApp commonGrilleApp, GrilleAppList commonGrilleApps) {
            // A null common grille app means the selected windows differ, so the answer shows
            // "answers differ". The identifier is the fixed GRILLE_TYPE_ID, whatever windows are
            // selected.
            return new QuestionInformation {
                BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID,
                QuestionText = (grilleQuestionGroup == null) ? WeltaRia.BusinessLogic.Resources.Strings.GrilleType : grilleQuestionGroup.GrilleTypeQuestion.DisplayName,
                AnswerText = (commonGrilleApp == null) ? WeltaRia.BusinessLogic.Resources.Strings.AnswersDiffer : commonGrilleApp.DisplayName,
                GrilleApps = commonGrilleApps,
                GrilleQuestion = (grilleQuestionGroup == null) ? null : grilleQuestionGroup.GrilleTypeQuestion,
                UniqueIdentifier = GRILLE_TYPE_ID,
                SelectedGrilleApp = commonGrilleApp,
                SourceWindowGuids = generateDECParams.SelectedWindowIDs,
                TargetWindows = generateDECParams.SelectedWindows,
                QuestionClass = QuestionClass.CommonGrilleType
            };
        }

        /// <summary>
        /// Textual Representation of a Common Grille Pattern Question (List of Answers) 
        /// </summary>
        private static QuestionInformation AddCommonGrillePatternQuestion(GenerateDecModeQandAParams generateDECParams, GrilleQuestionGroup grilleQuestionGroup, AGrillePattern commonGrillePattern, GrillePatternList commonGrillePatterns) {
            // A null common pattern shows "answers differ". The identifier is the fixed
            // GRILLE_PATTERN_ID.
            return new QuestionInformation {
                BrandID = generateDECParams.WindowGroup.DataAccess.CurrentBrandID,
                QuestionText = (grilleQuestionGroup == null) ? WeltaRia.BusinessLogic.Resources.Strings.GrillePattern : grilleQuestionGroup.GrillePatternQuestion.DisplayName,
                AnswerText = (commonGrillePattern == null) ? WeltaRia.BusinessLogic.Resources.Strings.AnswersDiffer : commonGrillePattern.DisplayName,
                GrillePatterns = commonGrillePatterns,
                GrilleQuestion = (grilleQuestionGroup == null) ? null : grilleQuestionGroup.GrillePatternQuestion,
                SelectedGrillePattern = commonGrillePattern,
                SourceWindowGuids = generateDECParams.SelectedWindowIDs,
                TargetWindows = generateDECParams.SelectedWindows,
                UniqueIdentifier = GRILLE_PATTERN_ID,
                QuestionClass = QuestionClass.CommonGrillePattern
            };
        }

        #endregion
    }
}
