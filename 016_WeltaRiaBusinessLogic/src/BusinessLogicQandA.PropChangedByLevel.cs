/*
 * Turns a user's answer to a common, window-group or window-set question into changes on the
 * window model. Each public entry point switches on the question kind, parses or matches the
 * answer, applies it through helper methods or the model objects, and reports the outcome by
 * setting flags on the params object it was given. The caller reads those flags afterwards:
 * TriggerChange, Operation, TargetDimension, ResetGrilleTruncation, MajorChanged and FacingChange.
 * CommonPropChanged also refreshes the affected window sets before it returns, unless a grille
 * answer already matches every window. The two private identity checks serve its grille cases, and
 * AreGrillesVisible and ShowDrawingCoords are independent predicates on a window or window group.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.CommonQAManagement;

namespace WeltaRia.BusinessLogic
{
  public partial class BusinessLogicQandA
  {

    /// <summary>
    /// Handles an answer to a question shared across several windows. The WindowsetIndex field
    /// picks the scope: a value of -1 or less means the WindowList and WindowGuidList are used
    /// instead of one window set. autoAdvance is only written in some branches, so in any other
    /// branch the caller's value passes through unchanged.
    /// </summary>
    public static void CommonPropChanged(CommonPropChangedParams propChangedParams,
      NumericDisplayParameters NumericDisplayParameters,
      ref bool autoAdvance,
      AnsweredBy answeredBy)
    {
      // A null answer text becomes an empty string, so the text comparisons and free-numeric
      // applies below never receive null.
      string str1 = propChangedParams.Answer.Text ?? string.Empty;
      switch (propChangedParams.CommonQuestionType)
      {
        case WindowCommonEnum.ApplyToAll:
          // The match is exact and case-sensitive, so only "Yes" turns the flag on and any other
          // text turns it off. The grille cases below read this flag to choose between applying to
          // every window set and applying to one.
          propChangedParams.ApplyToAll = str1 == "Yes";
          break;
        case WindowCommonEnum.Question:
          // Operation labels the kind of change for the caller. Every case except ApplyToAll sets
          // it before doing any work.
          propChangedParams.Operation = TimedInfoOperation.UserChangeCommonQuestionValue;
          if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumeric || propChangedParams.Question.QuestionType == QuestionTypes.FreeNumericOrNull)
          {
            if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumeric)
            {
              // autoAdvance becomes true only when the text parses and the converted value equals
              // CurrentFloatValue exactly. For example, "36" against a current value of 36 gives
              // true, while "36.5" or "abc" gives false.
              float result = 0.0f;
              if (propChangedParams.Question != null)
                autoAdvance = CommonFunctions.TryParseFreeNumeric(out result,
                  propChangedParams.Answer.Text,
                  propChangedParams.Question.UOMConversion,
                  NumericDisplayParameters.ConvertMeasurementValues,
                  NumericDisplayParameters.DisplayMeasurementType,
                  NumericDisplayParameters.BackendMeasurementType) && (double) result == (double) propChangedParams.Question.CurrentFloatValue;
            }
            else if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumericOrNull)
              autoAdvance = true;
            // The text is applied for both numeric question types, and the helper's result decides
            // whether a change is signalled.
            propChangedParams.TriggerChange = ApplyQuestionToWS(propChangedParams.WindowGroup,
              propChangedParams.QuestionGroup,
              propChangedParams.Question,
              propChangedParams.WindowList,
              propChangedParams.WindowsetIndex,
              str1,
              NumericDisplayParameters: NumericDisplayParameters,
              answeredBy: answeredBy);
            // The numeric path ends here, so the list handling below only ever sees non-numeric
            // questions.
            break;
          }
          // List answers are applied only when they carry a NameID. Any other answer shape leaves
          // TriggerChange unchanged.
          if (propChangedParams.Question.QuestionType != QuestionTypes.MultiChoiceNumeric && propChangedParams.Question.QuestionType != QuestionTypes.MultiChoiceText || propChangedParams.Answer == null || propChangedParams.Answer.AnswerType != PropChangedAnswer.AnswerTypes.NameID)
            break;
          // List answers are applied by the answer's ID, not by its text, so the displayed wording
          // does not affect the match.
          propChangedParams.TriggerChange = ApplyQuestionToWS(propChangedParams.WindowGroup,
            propChangedParams.QuestionGroup,
            propChangedParams.Question,
            propChangedParams.WindowList,
            propChangedParams.WindowsetIndex,
            propChangedParams.Answer.ID,
            answeredBy: answeredBy);
          break;
        case WindowCommonEnum.Dimension:
          propChangedParams.Operation = TimedInfoOperation.UserChangeCommonDimensionValue;
          // A free-numeric dimension is applied from the text first, and only afterwards is the
          // text parsed again to decide autoAdvance.
          if (propChangedParams.Dimension.QuestionType == QuestionTypes.FreeNumeric)
          {
            propChangedParams.TriggerChange = ApplyDimensionToWS(propChangedParams.WindowGroup,
              propChangedParams.Dimension,
              propChangedParams.WindowList,
              propChangedParams.WindowGuidList,
              propChangedParams.WindowsetIndex,
              str1,
              NumericDisplayParameters: NumericDisplayParameters,
              answeredBy: answeredBy);
            // This value is overwritten by each parse below, and the && short-circuit means
            // TryParseFreeNumeric only runs when the first comparison has already succeeded.
            float num = 0.0f;
            try
            {
              // ParseFreeNumeric throws on unparsable input. When it throws, the catch forces
              // TriggerChange to true and autoAdvance keeps whatever value the caller passed in.
              num = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.ToString(),
                propChangedParams.Dimension.ConvertUOM,
                NumericDisplayParameters.ConvertMeasurementValues,
                NumericDisplayParameters.DisplayMeasurementType,
                NumericDisplayParameters.BackendMeasurementType);
              // If a Question is present, the comparison uses the question's current value and
              // UOMConversion. Otherwise it uses the dimension's own Value and ConvertUOM.
              if (propChangedParams.Question != null)
                autoAdvance = (double) num == (double) propChangedParams.Question.CurrentFloatValue && CommonFunctions.TryParseFreeNumeric(out num,
                    propChangedParams.Answer.Text,
                    propChangedParams.Question.UOMConversion,
                    NumericDisplayParameters.ConvertMeasurementValues,
                    NumericDisplayParameters.DisplayMeasurementType,
                    NumericDisplayParameters.BackendMeasurementType);
              else if (propChangedParams.Dimension != null)
                autoAdvance = (double) num == (double) propChangedParams.Dimension.Value && CommonFunctions.TryParseFreeNumeric(out num,
                    propChangedParams.Answer.Text,
                    propChangedParams.Dimension.ConvertUOM,
                    NumericDisplayParameters.ConvertMeasurementValues,
                    NumericDisplayParameters.DisplayMeasurementType,
                    NumericDisplayParameters.BackendMeasurementType);
            }
            catch
            {
              // This overrides the result of the apply above, so a parse failure always signals a
              // change.
              propChangedParams.TriggerChange = true;
            }
          }
          else if (propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.CallSize)
          {
            // A call-size answer carries a width part and a height part, and each is applied to
            // the matching call-width or call-height dimension.
            WindowCallSizeAnswer callSize = propChangedParams.Answer.CallSize;
            bool flag = false;
            // These two variables are not reset between windows. As a result, the width can come
            // from one window and the height from a later one, and a later window can replace an
            // earlier match until both have been found.
            Dimension dimension1 = (Dimension) null;
            Dimension dimension2 = (Dimension) null;
            bool flag2 = false;
            #region LOOP: dimension1,dimension2
            foreach (AWindow window in (System.Collections.ArrayList) propChangedParams.WindowList)
            {
              foreach (Dimension dimension3 in (ZALDETIAArrayList3) window.Dimensions)
              {
                if (dimension3.MeasurementKind == MeasurementTypes.CallWidth)
                  dimension1 = dimension3;
                else if (dimension3.MeasurementKind == MeasurementTypes.CallHeight)
                  dimension2 = dimension3;
                // Once both are found, flag2 breaks the outer loop too. For example, if window A
                // has only a CallWidth and window B has a CallHeight, the search stops inside B
                // with A's width and B's height.
                if (dimension1 != null && dimension2 != null)
                {
                  flag2 = true;
                  break;
                }
              }
              if (flag2)
                break;
            }
            #endregion
            // A missing dimension is skipped. If neither is found, flag stays false and no change
            // is signalled.
            if (dimension1 != null)
              flag |= ApplyDimensionToWS(propChangedParams.WindowGroup,
                dimension1,
                propChangedParams.WindowList,
                propChangedParams.WindowGuidList,
                propChangedParams.WindowsetIndex,
                callSize.WidthAnswer.ID,
                answeredBy: answeredBy);
            if (dimension2 != null)
              flag |= ApplyDimensionToWS(propChangedParams.WindowGroup,
                dimension2,
                propChangedParams.WindowList,
                propChangedParams.WindowGuidList,
                propChangedParams.WindowsetIndex,
                callSize.HeightAnswer.ID,
                answeredBy: answeredBy);
            // This is the OR of both applies, so a change to either the width or the height counts
            // as a change.
            propChangedParams.TriggerChange = flag;
          }
          else
          {
            // Any other answer shape is ignored, and TriggerChange keeps its earlier value.
            if (propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.NameID)
              propChangedParams.TriggerChange = ApplyDimensionToWS(propChangedParams.WindowGroup,
                propChangedParams.Dimension,
                propChangedParams.WindowList,
                propChangedParams.WindowGuidList,
                propChangedParams.WindowsetIndex,
                propChangedParams.Answer.ID,
                answeredBy: answeredBy);
          }
          // TargetDimension is handed over once: it is copied to the params object and then
          // cleared on the dimension, so a later call does not report it again.
          if (!string.IsNullOrEmpty(propChangedParams.Dimension.TargetDimension))
          {
            propChangedParams.TargetDimension = propChangedParams.Dimension.TargetDimension;
            propChangedParams.Dimension.TargetDimension = (string) null;
          }
          // Every dimension answer, changed or not, asks the caller to reset grille truncation.
          propChangedParams.ResetGrilleTruncation = true;
          break;
        case WindowCommonEnum.GrilleApp:
          propChangedParams.Operation = TimedInfoOperation.UserGrilleAppChange;
          // The window set is looked up only for a valid index, so with -1 the Windowset field
          // keeps whatever it held before.
          if (propChangedParams.WindowsetIndex > -1)
            propChangedParams.Windowset = propChangedParams.WindowGroup.WindowSets[propChangedParams.WindowsetIndex];
          #region LOOP: propChangedParams.CommonGrilleApps
          // Every common grille app whose display name matches the answer and which is visible is
          // processed in turn. If several match, each of them is applied.
          foreach (AGrilleApp appGrilleApp in (System.Collections.ArrayList) propChangedParams.CommonGrilleApps)
          {
            if (appGrilleApp.DisplayName == str1 && appGrilleApp.Visible)
            {
              // If every window already has this grille app, the method returns at once. That
              // skips TriggerChange, ResetGrilleTruncation and the window refresh at the end of
              // the method.
              if (IsGrilleAppAnswerIdentical(propChangedParams, appGrilleApp))
                return;
              if (propChangedParams.ApplyToAll)
              {
                // When applying to all, the grille engine updates every window set, and every
                // window it holds is marked with who answered.
                propChangedParams.WindowGroup.GrilleEngine.ApplyCommonGrilleAppToAllWindowSets(appGrilleApp);
                #region LOOP: propChangedParams.WindowGroup.GrilleEngine.Windows
                foreach (AWindow window in (System.Collections.ArrayList) propChangedParams.WindowGroup.GrilleEngine.Windows)
                  window.GrilleAppAnsweredBy = answeredBy;
                #endregion
              }
              else if (propChangedParams.Windowset != null)
              {
                // With a resolved window set, only that set's windows are updated and marked.
                propChangedParams.WindowGroup.GrilleEngine.ApplyCommonGrilleAppToWindowSet(appGrilleApp, propChangedParams.Windowset);
                #region LOOP: propChangedParams.Windowset.Windows
                foreach (AWindow window in (System.Collections.ArrayList) propChangedParams.Windowset.Windows)
                  window.GrilleAppAnsweredBy = answeredBy;
                #endregion
              }
              else
              {
                #region LOOP: propChangedParams.WindowList
                // With no window set, each window in WindowList is updated on its own, but only if
                // it has a matching grille app by GAI.
                foreach (AWindow window in (System.Collections.ArrayList) propChangedParams.WindowList)
                {
                  #region LOOP: window.AllGrilleApps
                  foreach (AGrilleApp allGrilleApp in (System.Collections.ArrayList) window.AllGrilleApps)
                  {
                    if (allGrilleApp.GAI == appGrilleApp.GAI)
                    {
                      // If the window's matching app is hidden, that window is skipped and keeps
                      // its current grille app.
                      if (!allGrilleApp.Visible)
                        break;
                      propChangedParams.WindowGroup.GrilleEngine.ApplyGrilleAppToWindow(window, appGrilleApp);
                      window.GrilleAppAnsweredBy = answeredBy;
                      break;
                    }
                  }
                  #endregion
                }
                #endregion
              }
            }
          }
          #endregion
          // These flags are set even when no app matched the answer, so the caller always
          // refreshes after a grille app answer.
          propChangedParams.TriggerChange = true;
          propChangedParams.ResetGrilleTruncation = true;
          break;
        case WindowCommonEnum.GrillePattern:
          propChangedParams.Operation = TimedInfoOperation.UserGrillePatternChange;
          if (propChangedParams.WindowsetIndex > -1)
            propChangedParams.Windowset = propChangedParams.WindowGroup.WindowSets[propChangedParams.WindowsetIndex];
          #region LOOP: propChangedParams.CommonGrillePatterns
          // This mirrors the grille app case, with patterns matched by GPI and the pattern
          // answered-by marker set on each window.
          foreach (AGrillePattern grillePattern in (System.Collections.ArrayList) propChangedParams.CommonGrillePatterns)
          {
            if (grillePattern.DisplayName == str1 && grillePattern.Visible)
            {
              // As with grille apps, an answer that every window already has returns early and
              // skips the final refresh.
              if (IsGrillePatternAnswerIdentical(propChangedParams, grillePattern))
                return;
              if (propChangedParams.ApplyToAll)
              {
                propChangedParams.WindowGroup.GrilleEngine.ApplyCommonGrillePatternToAllWindowSets(grillePattern);
                #region LOOP: propChangedParams.WindowGroup.GrilleEngine.Windows
                foreach (AWindow window in (System.Collections.ArrayList) propChangedParams.WindowGroup.GrilleEngine.Windows)
                  window.GrillePatternAnsweredBy = answeredBy;
                #endregion
              }
              else if (propChangedParams.Windowset != null)
              {
                propChangedParams.WindowGroup.GrilleEngine.ApplyCommonGrillePatternToWindowSet(grillePattern, propChangedParams.Windowset);
                #region LOOP: propChangedParams.Windowset.Windows
                foreach (AWindow window in (System.Collections.ArrayList) propChangedParams.Windowset.Windows)
                  window.GrillePatternAnsweredBy = answeredBy;
                #endregion
              }
              else
              {
                #region LOOP: propChangedParams.WindowList
                foreach (AWindow window in (System.Collections.ArrayList) propChangedParams.WindowList)
                {
                  #region LOOP: window.AllGrillePatterns
                  foreach (AGrillePattern allGrillePattern in (System.Collections.ArrayList) window.AllGrillePatterns)
                  {
                    // Windows without a visible pattern matching this GPI are left unchanged.
                    if (allGrillePattern.GPI == grillePattern.GPI)
                    {
                      if (!allGrillePattern.Visible)
                        break;
                      propChangedParams.WindowGroup.GrilleEngine.ApplyGrillePatternToWindow(window, grillePattern);
                      window.GrillePatternAnsweredBy = answeredBy;
                      break;
                    }
                  }
                  #endregion
                }
                #endregion
              }
            }
          }
          #endregion
          // These flags are set whether or not any pattern matched the answer.
          propChangedParams.TriggerChange = true;
          propChangedParams.ResetGrilleTruncation = true;
          break;
        case WindowCommonEnum.GrilleAppQuestion:
          propChangedParams.Operation = TimedInfoOperation.UserGrilleAppQuestionChange;
          // Grille app questions honour ApplyToAll for both the numeric and the list answer forms.
          if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumeric || propChangedParams.Question.QuestionType == QuestionTypes.FreeNumericOrNull)
          {
            if (propChangedParams.ApplyToAll)
            {
              // Each window set is applied by its index and the results are ORed into
              // TriggerChange. Because the OR starts from the field's existing value, a true left
              // over from earlier stays true.
              for (int index = 0; index < propChangedParams.WindowGroup.WindowSets.Count; ++index)
                propChangedParams.TriggerChange |= ApplyGrilleAppQuestionToWS(propChangedParams.WindowGroup,
                  propChangedParams.Question,
                  propChangedParams.WindowList,
                  propChangedParams.WindowGuidList,
                  index,
                  str1,
                  NumericDisplayParameters: NumericDisplayParameters,
                  answeredby: answeredBy);
            }
            else
              propChangedParams.TriggerChange = ApplyGrilleAppQuestionToWS(propChangedParams.WindowGroup,
                propChangedParams.Question,
                propChangedParams.WindowList,
                propChangedParams.WindowGuidList,
                propChangedParams.WindowsetIndex,
                str1,
                NumericDisplayParameters: NumericDisplayParameters,
                answeredby: answeredBy);
            // autoAdvance is worked out after the apply, with the same exact-equality rule as for
            // common numeric questions.
            if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumeric)
            {
              try
              {
                float result = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.Text,
                  propChangedParams.Question.UOMConversion,
                  NumericDisplayParameters.ConvertMeasurementValues,
                  NumericDisplayParameters.DisplayMeasurementType,
                  NumericDisplayParameters.BackendMeasurementType);
                if (propChangedParams.Question != null)
                  autoAdvance = (double) result == (double) propChangedParams.Question.CurrentFloatValue && CommonFunctions.TryParseFreeNumeric(out result,
                      propChangedParams.Answer.Text,
                      propChangedParams.Question.UOMConversion,
                      NumericDisplayParameters.ConvertMeasurementValues,
                      NumericDisplayParameters.DisplayMeasurementType,
                      NumericDisplayParameters.BackendMeasurementType);
              }
              catch
              {
                // An unparsable number forces a change signal and leaves autoAdvance as the caller
                // passed it.
                propChangedParams.TriggerChange = true;
              }
            }
            else if (propChangedParams.Question.QuestionType == QuestionTypes.FreeNumericOrNull)
              autoAdvance = true;
          }
          else if ((propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceNumeric || propChangedParams.Question.QuestionType == QuestionTypes.MultiChoiceText) && propChangedParams.Answer != null && propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.NameID)
          {
            // The list form passes the answer's ID to each window set. Other answer shapes apply
            // nothing.
            if (propChangedParams.ApplyToAll)
            {
              for (int index = 0; index < propChangedParams.WindowGroup.WindowSets.Count; ++index)
                propChangedParams.TriggerChange |= ApplyGrilleAppQuestionToWS(propChangedParams.WindowGroup,
                  propChangedParams.Question,
                  propChangedParams.WindowList,
                  propChangedParams.WindowGuidList,
                  index,
                  propChangedParams.Answer.ID,
                  answeredby: answeredBy);
            }
            else
              propChangedParams.TriggerChange = ApplyGrilleAppQuestionToWS(propChangedParams.WindowGroup,
                propChangedParams.Question,
                propChangedParams.WindowList,
                propChangedParams.WindowGuidList,
                propChangedParams.WindowsetIndex,
                propChangedParams.Answer.ID,
                answeredby: answeredBy);
          }
          // This flag is set for every grille app question answer, including ones that applied
          // nothing.
          propChangedParams.ResetGrilleTruncation = true;
          break;
        case WindowCommonEnum.GrillePatternQuestion:
          propChangedParams.Operation = TimedInfoOperation.UserGrillePatternQuestionChange;
          switch (propChangedParams.Question.QuestionType)
          {
            case QuestionTypes.FreeNumeric:
              // Here autoAdvance is worked out before the apply, from the question's value as it
              // stands before this answer.
              float result1 = 0.0f;
              if (propChangedParams.Question != null)
                autoAdvance = CommonFunctions.TryParseFreeNumeric(out result1,
                  propChangedParams.Answer.Text,
                  propChangedParams.Question.UOMConversion,
                  NumericDisplayParameters.ConvertMeasurementValues,
                  NumericDisplayParameters.DisplayMeasurementType,
                  NumericDisplayParameters.BackendMeasurementType) && (double) result1 == (double) propChangedParams.Question.CurrentFloatValue;
              propChangedParams.TriggerChange = ApplyGrillePatternQuestionToWS(propChangedParams.WindowGroup,
                propChangedParams.Question,
                propChangedParams.WindowList,
                propChangedParams.WindowGuidList,
                propChangedParams.WindowsetIndex,
                str1,
                NumericDisplayParameters: NumericDisplayParameters,
                answeredBy: answeredBy);
              // In this case the FreeNumeric branch applies only to WindowsetIndex and ignores
              // ApplyToAll, unlike the FreeNumericOrNull and list branches.
              break;
            // For a nullable numeric answer, the text (empty if it was null) is applied, and
            // autoAdvance is always set to true.
            case QuestionTypes.FreeNumericOrNull:
              string str2 = propChangedParams.Answer.Text;
              if (propChangedParams.ApplyToAll)
              {
                for (int index = 0; index < propChangedParams.WindowGroup.WindowSets.Count; ++index)
                  propChangedParams.TriggerChange |= ApplyGrillePatternQuestionToWS(propChangedParams.WindowGroup,
                    propChangedParams.Question,
                    propChangedParams.WindowList,
                    propChangedParams.WindowGuidList,
                    index,
                    str1,
                    NumericDisplayParameters: NumericDisplayParameters,
                    answeredBy: answeredBy);
              }
              else
                propChangedParams.TriggerChange = ApplyGrillePatternQuestionToWS(propChangedParams.WindowGroup,
                  propChangedParams.Question,
                  propChangedParams.WindowList,
                  propChangedParams.WindowGuidList,
                  propChangedParams.WindowsetIndex,
                  str1,
                  NumericDisplayParameters: NumericDisplayParameters,
                  answeredBy: answeredBy);
              autoAdvance = true;
              break;
            case QuestionTypes.MultiChoiceNumeric:
            case QuestionTypes.MultiChoiceText:
              // List answers for pattern questions are passed by DisplayName. The grille app
              // question path passes the ID instead.
              if (propChangedParams.Answer != null && propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.NameID)
              {
                // The loop covers every window set by index and ORs the results into
                // TriggerChange. Otherwise only WindowsetIndex is applied.
                if (propChangedParams.ApplyToAll)
                {
                  for (int index = 0; index < propChangedParams.WindowGroup.WindowSets.Count; ++index)
                    propChangedParams.TriggerChange |= ApplyGrillePatternQuestionToWS(propChangedParams.WindowGroup,
                      propChangedParams.Question,
                      propChangedParams.WindowList,
                      propChangedParams.WindowGuidList,
                      index,
                      propChangedParams.Answer.DisplayName,
                      NumericDisplayParameters: NumericDisplayParameters,
                      answeredBy: answeredBy);
                }
                else
                  propChangedParams.TriggerChange = ApplyGrillePatternQuestionToWS(propChangedParams.WindowGroup,
                    propChangedParams.Question,
                    propChangedParams.WindowList,
                    propChangedParams.WindowGuidList,
                    propChangedParams.WindowsetIndex,
                    propChangedParams.Answer.DisplayName,
                    NumericDisplayParameters: NumericDisplayParameters,
                    answeredBy: answeredBy);
              }
              break;
          }
          break;
      }
      // Refreshes the windows after every case that reaches this point. A valid index refreshes
      // only that window set; otherwise the windows named in WindowGuidList are refreshed through
      // CallWidowsetFillWindows.
      if (propChangedParams.WindowsetIndex > -1)
      {
        propChangedParams.Windowset = propChangedParams.WindowGroup.WindowSets[propChangedParams.WindowsetIndex];
        propChangedParams.Windowset.FillWindowsWrap();
      }
      else
        CallWidowsetFillWindows(propChangedParams.WindowGroup, propChangedParams.WindowGuidList);
    }

    /// <summary>
    /// Returns true when every window in the grille engine that has a grille app holds one equal to
    /// the candidate. Windows with no grille app are ignored, and an empty window list gives true.
    /// For example, apps A, null, A checked against A give true, while A, B give false.
    /// </summary>
    private static bool IsGrilleAppAnswerIdentical(CommonPropChangedParams propChangedParams, AGrilleApp grilleAppToCheck)
    {
      #region LOOP: propChangedParams.WindowGroup.GrilleEngine.Windows
      foreach (AWindow window in (System.Collections.ArrayList) propChangedParams.WindowGroup.GrilleEngine.Windows)
      {
        // Equality is decided by the grille app's own Equals override, so it may compare content
        // rather than reference.
        if (window.Grilleapp != null && !window.Grilleapp.Equals((object) grilleAppToCheck))
          return false;
      }
      #endregion
      return true;
    }

    /// <summary>
    /// Works like the grille app check but compares each window's grille pattern. Windows with no
    /// pattern are ignored, and an empty list gives true.
    /// </summary>
    private static bool IsGrillePatternAnswerIdentical(CommonPropChangedParams propChangedParams, AGrillePattern grillePatternToCheck)
    {
      #region LOOP: propChangedParams.WindowGroup.GrilleEngine.Windows
      foreach (AWindow window in (System.Collections.ArrayList) propChangedParams.WindowGroup.GrilleEngine.Windows)
      {
        if (window.Grillepattern != null && !window.Grillepattern.Equals((object) grillePatternToCheck))
          return false;
      }
      #endregion
      return true;
    }

    /// <summary>
    /// Handles an answer to a question about a whole window group. It sets TriggerChange and, for
    /// dimensions, Operation and TargetDimension. It does not refresh any windows.
    /// </summary>
    public static void WindowGroupPropChanged(WindowGroupPropChangedParams propChangedParams,
      NumericDisplayParameters NumericDisplayParameters,
      AnsweredBy answeredBy)
    {
      switch (propChangedParams.QuestionType)
      {
        // Display-only questions cannot be edited, so their answers change nothing.
        case WindowGroupQuestionEnum.TipToTipDisplayOnly:
          break;
        case WindowGroupQuestionEnum.TipToTip:
          string answer = propChangedParams.Answer.Text;

          double tipToTipType = (int)propChangedParams.WindowGroup.TipToTipType;
          // The answer text is turned into a tip-to-tip type by the app configuration's wrapper. A
          // change is signalled every time, even when the type stays the same.
          propChangedParams.WindowGroup.TipToTipType = propChangedParams.WindowGroup.ParadigmPlusAppConfig.TipToTipTypesWrapper.GetTipToTipType(answer);
          propChangedParams.TriggerChange = true;
          break;

        case WindowGroupQuestionEnum.TipToTipDimension:
          // The tip-to-tip dimension answer is handled entirely by the group-level overload, whose
          // result becomes TriggerChange.
          propChangedParams.TriggerChange = OnTipToTipDimensionChange(propChangedParams.Answer.Text,
            propChangedParams.Dimension,
            propChangedParams.WindowGroup,
            propChangedParams.TipToTipDimensions,
            NumericDisplayParameters,
            answeredby: answeredBy);
          break;
        case WindowGroupQuestionEnum.Dimension:
          propChangedParams.Operation = TimedInfoOperation.UserChangeWindowGroupDimensionValue;
          // The Applicator is built over this window group, and both the numeric and the list
          // branch apply through it.
          Applicator applicator = new Applicator(propChangedParams.WindowGroup);
          if (propChangedParams.Dimension.QuestionType == QuestionTypes.FreeNumeric)
          {
            try
            {
              // The text is converted from the display unit to the backend unit according to the
              // dimension's ConvertUOM setting and the display parameters.
              float newValue = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.Text,
                propChangedParams.Dimension.ConvertUOM,
                NumericDisplayParameters.ConvertMeasurementValues,
                NumericDisplayParameters.DisplayMeasurementType,
                NumericDisplayParameters.BackendMeasurementType);
              propChangedParams.TriggerChange = applicator.ApplyDimensionToWindowGroup(propChangedParams.Dimension,
                newValue,
                propChangedParams.WindowGroup,
                answeredBy: answeredBy);
            }
            catch
            {
              // If parsing fails, the dimension's current Value is applied again, so the group
              // stays consistent, and a change is still signalled.
              propChangedParams.TriggerChange = true;
              applicator.ApplyDimensionToWindowGroup(propChangedParams.Dimension,
                propChangedParams.Dimension != null ? propChangedParams.Dimension.Value : -1f,
                propChangedParams.WindowGroup,
                answeredBy: answeredBy);
            }
          }
          else if (propChangedParams.Dimension.QuestionType == QuestionTypes.MultiChoiceNumeric)
            propChangedParams.TriggerChange = applicator.ApplyDimensionToWindowGroup(propChangedParams.Dimension,
              propChangedParams.Answer.ID,
              propChangedParams.WindowGroup,
              answeredBy: answeredBy);
          // The target dimension is handed over once, as in the common dimension case. Only
          // FreeNumeric and MultiChoiceNumeric dimensions change anything before this handover.
          if (propChangedParams.Dimension == null)
            break;
          propChangedParams.TargetDimension = propChangedParams.Dimension.TargetDimension;
          propChangedParams.Dimension.TargetDimension = (string) null;
          break;
        case WindowGroupQuestionEnum.Sizing:
          string str = propChangedParams.Answer.Text;
          bool growSize = propChangedParams.WindowGroup.GrowSize;
          // Growth is turned on only when the text equals the GrowAsNeeded resource string. Any
          // other text turns it off.
          propChangedParams.WindowGroup.GrowSize = str == Strings.GrowAsNeeded;
          propChangedParams.TriggerChange = true;
          break;
      }
    }

    /// <summary>
    /// Handles an answer to a question about one window set. Most cases signal TriggerChange, while
    /// applying a standard signals MajorChanged instead. FacingChange is reported when the facing
    /// is actually flipped.
    /// </summary>
    public static void WindowsetPropChanged(WindowsetPropChangedParams propChangedParams,
      NumericDisplayParameters NumericDisplayParameters,
      AnsweredBy answeredBy)
    {
      switch (propChangedParams.QuestionType)
      {
        case WindowSetQuestionEnum.ApplyStandard:
          // The answer carries a whole Standard object, and its standardType chooses which
          // ApplyStandard overload is used.
          Standard answer = propChangedParams.Answer.Standard;
          if (answer.standardType == StandardTypes.WindowGroupStandard)
          {
            // Mulled window groups are recalculated before the standard is applied, and again only
            // if applying it succeeds.
            propChangedParams.WindowGroup.CalcMullWindowGroups(false);
            // For a window-group standard, the window-set standard data is fetched by the
            // standard's ID and applied as a string.
            string windowSetStandard = propChangedParams.WindowGroup.DataAccess.GetWindowSetStandard(answer.ID);
            if (!new ApplyStandard().ApplyStandardToWindowSet(propChangedParams.Windowset,
                windowSetStandard,
                propChangedParams.WindowGroup.DataAccess,
                false,
                false,
                answer))
              break;
            propChangedParams.WindowGroup.CalcMullWindowGroups(false);
            propChangedParams.MajorChanged = true;
            break;
          }
          // Any other standard type is applied directly from the Standard object and records who
          // answered it.
          propChangedParams.WindowGroup.CalcMullWindowGroups(false);
          if (!new ApplyStandard().ApplyStandardToWindowSet(propChangedParams.Windowset,
              propChangedParams.WindowGroup.DataAccess,
              answer,
              answeredBy))
            break;
          propChangedParams.WindowGroup.CalcMullWindowGroups(false);
          propChangedParams.MajorChanged = true;
          break;
        case WindowSetQuestionEnum.TipToTipDimension:
          // The window-set tip-to-tip dimension is handled by the overload that also takes the
          // window set.
          propChangedParams.TriggerChange = OnTipToTipDimensionChange(propChangedParams.Answer.Text,
            propChangedParams.Dimension,
            propChangedParams.WindowGroup,
            propChangedParams.Windowset,
            propChangedParams.TipToTipDimensions,
            NumericDisplayParameters,
            answeredBy);
          break;
        case WindowSetQuestionEnum.Dimension:
          propChangedParams.Operation = TimedInfoOperation.UserChangeWindowsetDimensionValue;
          if (propChangedParams.Dimension.QuestionType == QuestionTypes.FreeNumeric)
          {
            try
            {
              float num = CommonFunctions.ParseFreeNumeric(propChangedParams.Answer.Text,
                propChangedParams.Dimension.ConvertUOM,
                NumericDisplayParameters.ConvertMeasurementValues,
                NumericDisplayParameters.DisplayMeasurementType,
                NumericDisplayParameters.BackendMeasurementType);
              // A change is tracked only when the parsed value differs from the dimension's
              // current Value. For example, entering 48 over a current 48 records nothing and
              // leaves TriggerChange false.
              propChangedParams.TriggerChange = (double) num != (double) propChangedParams.Dimension.Value;
              if (propChangedParams.TriggerChange)
                propChangedParams.Windowset.TrackDimensionChange(propChangedParams.Dimension,
                  num,
                  answeredBy);
            }
            catch
            {
              // An unparsable number re-tracks the current value, which records who answered it,
              // and still signals a change.
              propChangedParams.TriggerChange = true;
              propChangedParams.Windowset.TrackDimensionChange(propChangedParams.Dimension,
                propChangedParams.Dimension.Value,
                answeredBy);
            }
          }
          else if (propChangedParams.Dimension.QuestionType != QuestionTypes.FreeNumericOrNull && propChangedParams.Answer.AnswerType == PropChangedAnswer.AnswerTypes.CallSize)
          {
            // Unlike the common case, this call-size search only looks at the window set's own
            // dimensions, and it passes the answer objects rather than IDs.
            WindowCallSizeAnswer callSize = propChangedParams.Answer.CallSize;
            Dimension firstDimension = (Dimension) null,
                      secondDimension = (Dimension) null;
            AWindowset windowset = propChangedParams.Windowset;
            #region LOOP: windowset.Dimensions
            foreach (Dimension dimension in (ZALDETIAArrayList3)windowset.Dimensions)
            {
							if (dimension.MeasurementKind == MeasurementTypes.CallWidth)
								firstDimension = dimension;
							else if (dimension.MeasurementKind == MeasurementTypes.CallHeight)
								secondDimension = dimension;
							// The search stops as soon as both kinds are found. If a kind occurs
							// more than once before that, the later one wins.
							if (firstDimension != null && secondDimension != null)
								break;
						} //foreach
            #endregion
            // A change is signalled only when both a width and a height dimension exist, so a
            // half-found pair applies nothing. The null checks inside are then both already
            // satisfied.
            propChangedParams.TriggerChange = firstDimension != null && secondDimension != null;
            if (propChangedParams.TriggerChange)
            {
              if (firstDimension != null)
                windowset.TrackDimensionChange(firstDimension, callSize.WidthAnswer, answeredBy);
              if (secondDimension != null)
                windowset.TrackDimensionChange(secondDimension, callSize.HeightAnswer, answeredBy);
            }
          }
          else if (propChangedParams.Dimension.QuestionType == QuestionTypes.MultiChoiceNumeric)
          {
            #region LOOP: propChangedParams.Dimension.Answers
            // Only a visible answer with a matching ID is used. If there is no such answer,
            // TriggerChange keeps its earlier value.
            foreach (Answer dimensionAnswer in (ZALDETIAArrayList3) propChangedParams.Dimension.Answers)
            {
              if (dimensionAnswer.ID == propChangedParams.Answer.ID && dimensionAnswer.Visible)
              {
                // This compares by reference, so picking the answer that is already current tracks
                // nothing and signals no change.
                propChangedParams.TriggerChange = dimensionAnswer != propChangedParams.Dimension.CurrentAnswer;
                if (propChangedParams.TriggerChange)
                {
                  propChangedParams.Windowset.TrackDimensionChange(propChangedParams.Dimension,
                    dimensionAnswer,
                    answeredBy);
                  break;
                }
                break;
              }
            }
            #endregion
          }
          // The target dimension handover runs after every dimension answer form, including forms
          // that changed nothing.
          if (propChangedParams.Dimension == null)
            break;
          propChangedParams.TargetDimension = propChangedParams.Dimension.TargetDimension;
          propChangedParams.Dimension.TargetDimension = (string) null;
          break;
        case WindowSetQuestionEnum.StartX:
        case WindowSetQuestionEnum.EndX:
          float newValue1;
          // The X and Y cases store only StartX and StartY. An End value is turned into a start by
          // subtracting the set's size.
          if (TryParseFreeNumeric(propChangedParams.Answer.Text, true, out newValue1, NumericDisplayParameters))
          {
            // For example, an EndX of 100 with a width of 36 gives a StartX of 64.
            if (propChangedParams.QuestionType == WindowSetQuestionEnum.EndX)
              newValue1 -= propChangedParams.Windowset.Width;
            // The comparison uses the value from before any bounds check. If the value is new, it
            // is clamped when drawing coordinates are shown, then stored, and the X offset is
            // marked as overridden.
            if ((double) propChangedParams.Windowset.StartX != (double) newValue1)
            {
              if (propChangedParams.ShowDrawingCoordinates)
                newValue1 = BoundsCheckStartX(propChangedParams.Windowset, newValue1);
              propChangedParams.Windowset.StartX = newValue1;
              propChangedParams.Windowset.XOffSetOverRide = true;
            }
          }
          // A change is signalled even when parsing fails or the position did not move.
          propChangedParams.TriggerChange = true;
          break;
        case WindowSetQuestionEnum.StartXOverRide:
          string s1 = propChangedParams.Answer.Text;
          try
          {
            // bool.Parse accepts "True" or "False" in any case, with surrounding spaces. Any other
            // text throws, and the catch leaves XOffSetOverRide as it was.
            bool flag = bool.Parse(s1);
            propChangedParams.Windowset.XOffSetOverRide = flag;
            propChangedParams.TriggerChange = true;
            break;
          }
          catch
          {
            propChangedParams.TriggerChange = true;
            break;
          }
        case WindowSetQuestionEnum.StartY:
        case WindowSetQuestionEnum.EndY:
          float newValue2;
          if (TryParseFreeNumeric(propChangedParams.Answer.Text, true, out newValue2, NumericDisplayParameters))
          {
            // This mirrors the X case using the set's Height, so an EndY of 80 with a height of 30
            // gives a StartY of 50.
            if (propChangedParams.QuestionType == WindowSetQuestionEnum.EndY)
              newValue2 -= propChangedParams.Windowset.Height;
            if ((double) propChangedParams.Windowset.StartY != (double) newValue2)
            {
              if (propChangedParams.ShowDrawingCoordinates)
                newValue2 = BoundsCheckStartY(propChangedParams.Windowset, newValue2);
              propChangedParams.Windowset.StartY = newValue2;
              propChangedParams.Windowset.YOffSetOverRide = true;
            }
          }
          propChangedParams.TriggerChange = true;
          break;
        case WindowSetQuestionEnum.StartYOverRide:
          string s2 = propChangedParams.Answer.Text;
          try
          {
            // As with the X override, any text that is not a boolean leaves YOffSetOverRide
            // unchanged but still signals a change.
            bool flag = bool.Parse(s2);
            propChangedParams.Windowset.YOffSetOverRide = flag;
            propChangedParams.TriggerChange = true;
            break;
          }
          catch
          {
            propChangedParams.TriggerChange = true;
            break;
          }
        case WindowSetQuestionEnum.Facing:
          string answer1 = propChangedParams.Answer.Text;
          FacingTypes facing = propChangedParams.Windowset.Facing;
          // Only text equal to the enum name Inside selects Inside, and any other text, including
          // an empty one, selects Outside.
          propChangedParams.Windowset.SetFacingAndFacingAnsweredBy(!(answer1 == FacingTypes.Inside.ToString()) ? FacingTypes.Outside : FacingTypes.Inside,
            answeredBy);
          propChangedParams.TriggerChange = true;
          // The facing from before the call is compared with the result, so the window group is
          // told about the window set's ID only when the facing actually flipped.
          propChangedParams.FacingChange = facing != propChangedParams.Windowset.Facing;
          if (!propChangedParams.FacingChange)
            break;
          propChangedParams.WindowGroup.FacingChanged(propChangedParams.Windowset.ID);
          break;
        case WindowSetQuestionEnum.Sizing:
          string str1 = propChangedParams.Answer.Text;
          bool growSize1 = propChangedParams.Windowset.GrowSize;
          // The rule is the same as for window group sizing: growth is on only for the
          // GrowAsNeeded string.
          propChangedParams.Windowset.GrowSize = str1 == Strings.GrowAsNeeded;
          propChangedParams.TriggerChange = true;
          break;
        case WindowSetQuestionEnum.TipToTip:
          string answer2 = propChangedParams.Answer.Text;
          int tipToTipType = (int)propChangedParams.Windowset.TipToTipType;
          // The window set's own configuration wrapper maps the answer text to a tip-to-tip type,
          // and a change is signalled every time.
          propChangedParams.Windowset.TipToTipType = propChangedParams.Windowset.ParadigmPlusAppConfig.TipToTipTypesWrapper.GetTipToTipType(answer2);
          propChangedParams.TriggerChange = true;
          break;
        // These questions are not editable here, so their answers are ignored.
        case WindowSetQuestionEnum.StatusStandard:
        case WindowSetQuestionEnum.TipToTipDisplayOnly:
          break;
      }
    }

    /// <summary>
    /// Reports whether a window should show grille questions. The window's grille question group
    /// must exist and be visible, and at least one grille app must be visible.
    /// </summary>
    public static bool AreGrillesVisible(AWindow window)
    {
      if (window.GrilleQuestionGroup == null || !window.GrilleQuestionGroup.Visible)
        return false;
      bool flag = false;
      // An empty or missing app list, or a missing pattern list, gives false. The visibility of
      // the patterns is not examined.
      if (window.AllGrilleApps != null && window.AllGrilleApps.Count > 0 && window.AllGrillePatterns != null && window.AllGrilleApps.Count > 0)
      {
        #region FOREACH: window.AllGrilleApps)
        // The loop stops at the first visible grille app. For example, apps that are hidden,
        // visible, hidden give true.
        foreach (AGrilleApp allGrilleApp in window.AllGrilleApps)
        {
          if (allGrilleApp.Visible)
          {
            flag = true;
            break;
          }
        }
        #endregion
      }
      return flag;
    }

    /// <summary>
    /// True only when start Y positions are calculated with V2 and the mulling workflow designs
    /// either windows or a window set. Every other combination gives false.
    /// </summary>
    public static bool ShowDrawingCoords(AWindowGroup windowGroup)
    {
      return windowGroup.CalculateStartYsVersion == CalculateStartYsVersions.V2 && (windowGroup.MullingWorkflow == MullingWorkflows.DesignWindows || windowGroup.MullingWorkflow == MullingWorkflows.DesignWindowset);
    }
  }
}
