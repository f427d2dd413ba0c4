/*
 * Applies a list of configuration attributes to a window group and afterwards checks which of them
 * still hold. MapAttributes sends each attribute through MapAttribute. MapAttribute locates the
 * attribute's windowset, window or sub units, finds the named question, dimension, grille or
 * wrapping, and hands a full match to an Apply method that records the change as answered by XML.
 * After all attributes, grilles are set up and applied between two redraws of the group.
 * GetAttributesNotMapped takes the results of that pass, reads the model's current values back
 * through the Check methods, and returns only the attributes whose value no longer agrees.
 * AttributeMappingResult carries each attribute's outcome and the model objects it matched, and
 * turns a failed outcome into a readable message.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;

namespace WeltaRia.BusinessLogic
{
  /// <summary>
  /// Holds only static methods and no state of its own; every change lands on the AWindowGroup
  /// passed in and the objects reachable from it, so successive calls on the same group see each
  /// other's effects.
  /// </summary>
  public class ConfigurationAttributeMapper
  {
    #region Public Methods

    /// <summary>
    /// Second pass over the results of MapAttributes: re-locates each fully matched attribute in
    /// the current model and compares the value it was given with what the model now holds. Returns
    /// only checks that ended below NameAndValueMapped. Results that were never fully matched,
    /// types without a case below, and attributes whose windowset, window or sub unit cannot be
    /// found again are left out rather than reported.
    /// </summary>
    public static List<AttributeMappingResult> GetAttributesNotMapped(List<AttributeMappingResult> results, AWindowGroup windowGroup)
    {
      List<AttributeMappingResult> localResults = new List<AttributeMappingResult>();

      foreach (AttributeMappingResult result in results)
      {
        // Only check attributes that were mapped properly by name.
        if (result.MappingResult == MappingResults.NameAndValueMapped)
        {
          AWindowset localWindowSet = null;
          AWindow localWindow = null;

          // Find the windowset.
          if (windowGroup.WindowSets.Count > 0 && result.Attribute.WindowsetId != -1 && windowGroup.WindowSets[0].WSID == result.Attribute.WindowsetId)
          {
            localWindowSet = windowGroup.WindowSets[0];
          }

          if (localWindowSet != null)
          {
            WindowList localSubUnitList = null;

            // Find the window or sub unit.
            if (result.Attribute.UnitType == UnitTypes.Window || result.Attribute.UnitType == UnitTypes.SubUnit)
            {
              // Same lookup as in MapAttribute, but a location that cannot be resolved skips the
              // attribute with continue instead of throwing.
              if (result.Attribute.WindowIndex <= localWindowSet.Windows.Count)
              {
                localWindow = localWindowSet.Windows[result.Attribute.WindowIndex];

                if (localWindow != null && result.Attribute.UnitType == UnitTypes.SubUnit && result.Attribute.SubUnitType != SubUnitTypes.NotSpecified)
                {
                  if (!string.IsNullOrEmpty(result.Attribute.SubUnitName))
                  {
                    localWindow = localWindow.SubUnits.BreadthFirstSearch(result.Attribute.SubUnitType, result.Attribute.SubUnitName) as AWindow;
                    // A named sub unit that can no longer be found drops this attribute from the
                    // check instead of reporting it.
                    if (localWindow == null) continue;
                  }
                  else
                  {
                    // Without a sub unit name the check runs against every sub unit of that type,
                    // matching how MapAttribute applied the attribute to each of them.
                    localSubUnitList = localWindow.SubUnits.GetByType(result.Attribute.SubUnitType);
                  }
                }
              }
              else
              {
                // localWindow is still null on this branch, so an index above the window count
                // always skips the attribute.
                if (localWindow == null) continue;
              }
            }

            AttributeMappingResult localResult = null;
            // Types with no case here, such as WindowProperty and GrilleQuestion, leave
            // localResult null and are never reported.
            switch (result.Attribute.Type)
            {
              case AttributeTypes.WindowsetLayoutQuestion:
                // A layout question that no longer exists under its backend name comes back as
                // NotMapped rather than null, so it is reported.
                localResult = CheckAttributeInQuestionList(result, localWindowSet.LayoutQuestions);
                break;

              case AttributeTypes.WindowsetDimension:
                localResult = CheckAttributeInDimensionList(result, localWindowSet.Dimensions);
                break;

              case AttributeTypes.WindowDimension:
                localResult = CheckAttributeInDimensionList(result, localWindow.Dimensions);
                break;

              case AttributeTypes.WindowQuestion:
                // Sub units are checked in list order and the loop stops at the first one that
                // holds the question group but disagrees, so that mismatch is what gets reported;
                // otherwise the last sub unit's result is kept, which is null if that sub unit
                // lacks the group.
                if (localSubUnitList != null)
                {
                  foreach (AWindow subUnit in localSubUnitList)
                  {
                    // CheckAttributeInQuestionGroupList returns null when no group has the
                    // recorded backend name; such a sub unit is skipped.
                    localResult = CheckAttributeInQuestionGroupList(result, subUnit.QuestionGroups);
                    if (localResult != null && localResult.MappingResult != MappingResults.NameAndValueMapped)
                    {
                      break;
                    }
                  }
                }
                else
                {
                  localResult = CheckAttributeInQuestionGroupList(result, localWindow.QuestionGroups);
                }
                break;

              case AttributeTypes.GrilleApp:
              case AttributeTypes.GrillePattern:
                // Compares the window's current grille app or grille pattern number with the
                // attribute value.
                localResult = CheckAttributeInGrilles(result, localWindow);
                break;

              case AttributeTypes.GrilleAppQuestion:
                if (localWindow.Grilleapp != null)
                {
                  localResult = CheckAttributeInQuestionList(result, localWindow.Grilleapp.Questions);
                }
                else
                {
                  // Only full matches reach this point, and MapAttribute gives a full
                  // GrilleAppQuestion match only when the window had a grille app, so a window
                  // without one now is reported as NotMapped with no actual value.
                  localResult = new AttributeMappingResult(result.Attribute);
                  localResult.MappingResult = MappingResults.NotMapped;
                }
                break;

              case AttributeTypes.GrillePatternQuestion:
                if (localWindow.Grillepattern != null)
                {
                  localResult = CheckAttributeInQuestionList(result, localWindow.Grillepattern.Questions);
                }
                else
                {
                  localResult = new AttributeMappingResult(result.Attribute);
                  localResult.MappingResult = MappingResults.NotMapped;
                }
                break;

              case AttributeTypes.WrappingQuestion:
                localResult = CheckAttributeInWrappingList(result, localWindowSet.ParentWrapping);
                break;
            }

            // Only disagreements are collected; a check that confirms the value adds nothing to
            // the list.
            if (localResult != null && localResult.MappingResult != MappingResults.NameAndValueMapped)
            {
              localResults.Add(localResult);
            }
          }
        }
      }
      return localResults;
    }

    /// <summary>
    /// Returns one result per input attribute, in input order. An exception thrown by MapAttribute
    /// for a missing windowset, window or sub unit ends the whole call before the redraw and grille
    /// steps run.
    /// </summary>
    public static List<AttributeMappingResult> MapAttributes(List<ConfigurationAttribute> attributes, AWindowGroup windowGroup)
    {
      List<AttributeMappingResult> results = new List<AttributeMappingResult>();

      foreach (ConfigurationAttribute attribute in attributes)
      {
        results.Add(MapAttribute(attribute, windowGroup));
      }

      // Grille steps are set up and applied only after every attribute, including grille app and
      // pattern choices, has been written, and the group is drawn both before and after them.
      windowGroup.DrawMe();

      windowGroup.GrilleEngine.SetupSteps();
      windowGroup.GrilleEngine.ApplyGrilles();

      windowGroup.DrawMe();

      return results;
    }

    /// <summary>
    /// Maps one attribute and applies it at once, so later attributes in the same MapAttributes
    /// call work on a model that already contains the earlier ones. A location that cannot be found
    /// throws; a name or value that cannot be matched does not, and comes back as NotMapped or
    /// NameMapped in the result.
    /// </summary>
    public static AttributeMappingResult MapAttribute(ConfigurationAttribute attribute, AWindowGroup windowGroup)
    {
      AttributeMappingResult result = new AttributeMappingResult(attribute);
      
      // Find the windowset.
      AWindowset windowset = null;
      // The first windowset with a matching WSID is used; a WindowsetId of -1 skips the search and
      // therefore ends in the exception below.
      if (attribute.WindowsetId != -1)
      {
        foreach (AWindowset ws in windowGroup.WindowSets)
        {
          if (ws.WSID == attribute.WindowsetId)
          {
            windowset = ws;
            break;
          }
        }
      }

      if (windowset == null)
      {
        throw new Exception(string.Format("Windowset with id {0} not found in the configuration.", attribute.WindowsetId));
      }

      // Find the window or sub unit.
      AWindow window = null;
      WindowList subUnitList = null;
      if (attribute.UnitType == UnitTypes.Window || attribute.UnitType == UnitTypes.SubUnit)
      {
        // An index greater than the window count throws the exception in the else branch.
        if (attribute.WindowIndex <= windowset.Windows.Count)
        {
          window = windowset.Windows[attribute.WindowIndex];

          // A sub unit is used only when UnitType is SubUnit and a sub unit type is given;
          // otherwise the attribute stays on the window itself.
          if (window != null && attribute.UnitType == UnitTypes.SubUnit && attribute.SubUnitType != SubUnitTypes.NotSpecified)
          {
            if (!string.IsNullOrEmpty(attribute.SubUnitName))
            {
              // The search result replaces the window, so every case below operates on that sub
              // unit.
              window = window.SubUnits.BreadthFirstSearch(attribute.SubUnitType, attribute.SubUnitName) as AWindow;
              if (window == null)
              {
                throw new Exception(string.Format("Sub unit {0} of type {1} was not found on window with index {2}.", attribute.SubUnitName, attribute.SubUnitType, attribute.WindowIndex));
              }
            }
            else
            {
              // Without a name, every sub unit of the given type is collected, and for
              // WindowQuestion each one is mapped and applied separately.
              subUnitList = window.SubUnits.GetByType(attribute.SubUnitType);
            }
          }
        }
        else
        {
          throw new Exception(string.Format("Window with index {0} was not found on windowset with id {1}.", attribute.WindowIndex, attribute.WindowsetId));
        }
      }

      // Apply the attribute.
      switch (attribute.Type)
      {
        // Each case finds a match first and calls its Apply method only for a full
        // NameAndValueMapped match; a partial match is returned without any Track call on the
        // model.
        case AttributeTypes.WindowsetLayoutQuestion:
          result = MapAttributeInQuestionList(attribute, windowset.LayoutQuestions);
          if (result.MappingResult == MappingResults.NameAndValueMapped)
          {
            ApplyWindowSetLayoutQuestion(result, windowset);
          }
          break;

        case AttributeTypes.WindowsetDimension:
          result = MapAttributeInDimensionList(attribute, windowset.Dimensions);
          if (result.MappingResult == MappingResults.NameAndValueMapped)
          {
            ApplyWindowSetDimension(result, windowset, windowGroup);
          }
          break;

        case AttributeTypes.WindowDimension:
          result = MapAttributeInDimensionList(attribute, window.Dimensions);
          if (result.MappingResult == MappingResults.NameAndValueMapped)
          {
            ApplyWindowDimension(result, window);
          }
          break;

        case AttributeTypes.WindowQuestion:
          if (subUnitList != null)
          {
            // Each sub unit is mapped and applied on its own and result is overwritten every time,
            // so the returned result describes only the last sub unit; with an empty list the
            // initial NotMapped result is returned.
            foreach (AWindow subUnit in subUnitList)
            {
              result = MapAttributeInQuestionGroupList(attribute, subUnit.QuestionGroups);
              if (result.MappingResult == MappingResults.NameAndValueMapped)
              {
                ApplyWindowQuestion(result, subUnit);
              }
            }
          }
          else
          {
            result = MapAttributeInQuestionGroupList(attribute, window.QuestionGroups);
            if (result.MappingResult == MappingResults.NameAndValueMapped)
            {
              ApplyWindowQuestion(result, window);
            }
          }
          break;

        case AttributeTypes.WindowProperty:
          // WindowProperty attributes are accepted as fully mapped without looking anything up or
          // changing the model.
          result.MappingResult = MappingResults.NameAndValueMapped;
          break;

        case AttributeTypes.GrilleApp:
        case AttributeTypes.GrillePattern:
          // Grille app and pattern attributes are applied inside MapAttributeInGrilles itself, so
          // there is no separate Apply step.
          result = MapAttributeInGrilles(attribute, window);
          break;

        case AttributeTypes.GrilleQuestion:
          // Grille questions are likewise applied while matching, inside
          // MapAttributeInGrilleQuestionList.
          result = MapAttributeInGrilleQuestionList(attribute, window.GrilleQuestionGroup.GrilleQuestions, window);
          break;

        case AttributeTypes.GrilleAppQuestion:
          // A window without a grille app leaves the initial NotMapped result; the same holds for
          // a missing grille pattern below.
          if (window.Grilleapp != null)
          {
            result = MapAttributeInQuestionList(attribute, window.Grilleapp.Questions);
            if (result.MappingResult == MappingResults.NameAndValueMapped)
            {
              ApplyGrilleAppQuestion(result, window);
            }
          }
          break;

        case AttributeTypes.GrillePatternQuestion:
          if (window.Grillepattern != null)
          {
            result = MapAttributeInQuestionList(attribute, window.Grillepattern.Questions);
            if (result.MappingResult == MappingResults.NameAndValueMapped)
            {
              ApplyGrillePatternQuestion(result, window);
            }
          }
          break;

        case AttributeTypes.WrappingQuestion:
          // The matched wrapping is stored on the result and is what ApplyWrappingQuestion later
          // writes to.
          result = MapAttributeInWrappingList(attribute, windowset.ParentWrapping);
          if (result.MappingResult == MappingResults.NameAndValueMapped)
          {
            ApplyWrappingQuestion(result);
          }
          break;
      }

      // Attribute types with no case return the NotMapped result created at the start.
      return result;
    }

    /// <summary>
    /// Collects the distinct windowset ids used by the attributes, with duplicates removed; -1 is
    /// included if any attribute carries it. The list order follows HashSet enumeration and is not
    /// tied to the order of the attributes.
    /// </summary>
    public static List<int> GetWindowsetIdsFromAttributes(List<ConfigurationAttribute> attributes)
    {
      HashSet<int> windowsetIds = new HashSet<int>();

      foreach (ConfigurationAttribute attribute in attributes)
      {
        if (!windowsetIds.Contains(attribute.WindowsetId))
        {
          windowsetIds.Add(attribute.WindowsetId);
        }
      }

      return windowsetIds.ToList(); // Return a list, since dataset won't table from a HashSet.
    }

    #endregion

    #region Apply Changes

    /// <summary>
    /// Records the matched layout question's value as answered by XML and then runs
    /// ApplyLayoutChangesWrap for every question type, including types with no case. Discrete and
    /// integer questions pass result.Answer, which is null when the attribute value was empty;
    /// continuous ones pass Convert.ToSingle of the raw text; string ones pass the raw text.
    /// </summary>
    protected static void ApplyWindowSetLayoutQuestion(AttributeMappingResult result, AWindowset windowSet)
    {
      switch (result.Question.QuestionType)
      {
        case QuestionTypes.Discrete:
        case QuestionTypes.Integer:
          windowSet.TrackLayoutQuestionChange(result.Question, result.Answer, AnsweredBy.XML);
          break;
        case QuestionTypes.Continuous:
          windowSet.TrackLayoutQuestionChange(result.Question, Convert.ToSingle(result.Attribute.Value), AnsweredBy.XML);
          break;
        case QuestionTypes.String:
          windowSet.TrackLayoutQuestionChange(result.Question, result.Attribute.Value, AnsweredBy.XML);
          break;
      }

      windowSet.ApplyLayoutChangesWrap();
    }

    /// <summary>
    /// Only discrete, integer and continuous dimensions are tracked; a string dimension, which
    /// MapAttributeInDimensionList accepts as fully mapped, records no change here but still
    /// triggers FillWindowsWrap, DrawMe and CalcMullWindowGroups(false), which run on every call in
    /// that order.
    /// </summary>
    protected static void ApplyWindowSetDimension(AttributeMappingResult result, AWindowset windowSet, AWindowGroup windowGroup)
    {
      switch (result.Dimension.QuestionType)
      {
        case QuestionTypes.Discrete:
        case QuestionTypes.Integer:
          windowSet.TrackDimensionChange(result.Dimension, result.Answer, AnsweredBy.XML);
          break;
        case QuestionTypes.Continuous:
          // MapAttributeInDimensionList does not parse continuous values, so a non-numeric value
          // first fails here, where Convert.ToSingle throws a FormatException.
          windowSet.TrackDimensionChange(result.Dimension, Convert.ToSingle(result.Attribute.Value), AnsweredBy.XML);
          break;
      }

      windowSet.FillWindowsWrap();
      windowGroup.DrawMe();
      windowGroup.CalcMullWindowGroups(false);
    }

    /// <summary>
    /// Unlike the windowset version, string dimensions are tracked with the raw text, and nothing
    /// is filled, redrawn or recalculated afterwards.
    /// </summary>
    protected static void ApplyWindowDimension(AttributeMappingResult result, AWindow window)
    {
      switch (result.Dimension.QuestionType)
      {
        case QuestionTypes.Discrete:
        case QuestionTypes.Integer:
          window.TrackDimensionChange(result.Dimension, result.Answer, AnsweredBy.XML);
          break;
        case QuestionTypes.Continuous:
          window.TrackDimensionChange(result.Dimension, Convert.ToSingle(result.Attribute.Value), AnsweredBy.XML);
          break;
        case QuestionTypes.String:
          window.TrackDimensionChange(result.Dimension, result.Attribute.Value, AnsweredBy.XML);
          break;
      }
    }

    /// <summary>
    /// Tracks the change on the given window or sub unit, picking the value by question type as the
    /// other Apply methods do; the question's current value has already been set by
    /// MapAttributeInQuestionList.
    /// </summary>
    protected static void ApplyWindowQuestion(AttributeMappingResult result, AWindow window)
    {
      switch (result.Question.QuestionType)
      {
        case QuestionTypes.Discrete:
        case QuestionTypes.Integer:
          window.TrackQuestionChange(result.Question, result.Answer, AnsweredBy.XML);
          break;
        case QuestionTypes.Continuous:
          window.TrackQuestionChange(result.Question, Convert.ToSingle(result.Attribute.Value), AnsweredBy.XML);
          break;
        case QuestionTypes.String:
          window.TrackQuestionChange(result.Question, result.Attribute.Value, AnsweredBy.XML);
          break;
      }
    }

    /// <summary>
    /// Same value selection as ApplyWindowQuestion, but the change is tracked on the window's
    /// grille app rather than on the window.
    /// </summary>
    protected static void ApplyGrilleAppQuestion(AttributeMappingResult result, AWindow window)
    {
      switch (result.Question.QuestionType)
      {
        case QuestionTypes.Discrete:
        case QuestionTypes.Integer:
          window.Grilleapp.TrackQuestionChange(result.Question, result.Answer, AnsweredBy.XML);
          break;
        case QuestionTypes.Continuous:
          window.Grilleapp.TrackQuestionChange(result.Question, Convert.ToSingle(result.Attribute.Value), AnsweredBy.XML);
          break;
        case QuestionTypes.String:
          window.Grilleapp.TrackQuestionChange(result.Question, result.Attribute.Value, AnsweredBy.XML);
          break;
      }
    }

    /// <summary>
    /// After tracking on the grille pattern, the same attribute is also matched against the
    /// questions of the glass at GrillePatternGlassIndex when that index is below the glass count.
    /// That match's result is discarded; only the answer it writes into the glass question matters.
    /// ApplyLayout on the grille pattern runs last, once both the pattern question and the glass
    /// question hold the new value.
    /// </summary>
    protected static void ApplyGrillePatternQuestion(AttributeMappingResult result, AWindow window)
    {
      switch (result.Question.QuestionType)
      {
        case QuestionTypes.Discrete:
        case QuestionTypes.Integer:
          window.Grillepattern.TrackQuestionChange(result.Question, result.Answer, AnsweredBy.XML);
          break;
        case QuestionTypes.Continuous:
          window.Grillepattern.TrackQuestionChange(result.Question, Convert.ToSingle(result.Attribute.Value), AnsweredBy.XML);
          break;
        case QuestionTypes.String:
          window.Grillepattern.TrackQuestionChange(result.Question, result.Attribute.Value, AnsweredBy.XML);
          break;
      }

      int glassIndex = result.Attribute.GrillePatternGlassIndex;
      if (glassIndex < window.glass.Count)
      {
        MapAttributeInQuestionList(result.Attribute, window.glass[glassIndex].Questions);
      }
      window.Grillepattern.ApplyLayout();
    }

    /// <summary>
    /// Writes to result.Wrapping, which MapAttributeInWrappingList sets for every name or full
    /// match, so the change lands on the wrapping where the question was found.
    /// </summary>
    protected static void ApplyWrappingQuestion(AttributeMappingResult result)
    {
      switch (result.Question.QuestionType)
      {
        case QuestionTypes.Discrete:
        case QuestionTypes.Integer:
          result.Wrapping.TrackQuestionChange(result.Question, result.Answer, AnsweredBy.XML);
          break;
        case QuestionTypes.Continuous:
          result.Wrapping.TrackQuestionChange(result.Question, Convert.ToSingle(result.Attribute.Value), AnsweredBy.XML);
          break;
        case QuestionTypes.String:
          result.Wrapping.TrackQuestionChange(result.Question, result.Attribute.Value, AnsweredBy.XML);
          break;
      }
    }

    #endregion

    #region Map Question/Dimension

    /// <summary>
    /// Maps the wrapping attribute, including checking all wrappings at the current level of an MIREVELWrapping tree.
    /// </summary>
    /// <param name="attribute"></param>
    /// <param name="wrappingList"></param>
    /// <returns></returns>
    protected static AttributeMappingResult MapAttributeInWrappingList(ConfigurationAttribute attribute, WrappingList wrappingList)
    {
      // Wrappings are tried in order: a NameMapped match replaces any earlier one, a NotMapped one
      // is ignored, and the first NameAndValueMapped match ends the search. For wrappings A
      // (NameMapped), B (NotMapped) and C (NameAndValueMapped) the result is C's; for A and B
      // alone it is A's; with no wrappings the fresh NotMapped result is returned.
      AttributeMappingResult result = new AttributeMappingResult(attribute);
      bool continueCheck = true;
      foreach (MIREVELWrapping wrapping in wrappingList)
      {
        AttributeMappingResult localResult = MapAttributeInQuestionGroupList(attribute, wrapping.QuestionGroups);
        switch (localResult.MappingResult)
        {
          case MappingResults.NameMapped:
            result = localResult;
            result.Wrapping = wrapping;
            break;

          case MappingResults.NameAndValueMapped:
            result = localResult;
            result.Wrapping = wrapping;
            continueCheck = false; // Stop iterating.
            break;
        }

        if (!continueCheck)
        {
          break;
        }
      }

      return result;
    }

    protected static AttributeMappingResult MapAttributeInQuestionGroupList(ConfigurationAttribute attribute, QuestionGroupList questionGroupList)
    {
      // Groups are tried in order under the same rule as MapAttributeInWrappingList: the last
      // NameMapped match is kept until a NameAndValueMapped match ends the loop, and with no
      // groups or no name match the fresh NotMapped result is returned.
      AttributeMappingResult result = new AttributeMappingResult(attribute);
      bool continueCheck = true;
      foreach (QuestionGroup questionGroup in questionGroupList)
      {
        AttributeMappingResult localResult = MapAttributeInQuestionGroup(attribute, questionGroup);
        switch (localResult.MappingResult)
        {
          case MappingResults.NameMapped:
            result = localResult;
            break;

          case MappingResults.NameAndValueMapped:
            result = localResult;
            continueCheck = false;
            break;
        }

        if (!continueCheck)
        {
          break;
        }
      }

      return result;
    }

    protected static AttributeMappingResult MapAttributeInQuestionGroup(ConfigurationAttribute attribute, QuestionGroup questionGroup)
    {
      // QuestionGroup is recorded only on a full match; CheckAttributeInQuestionGroupList later
      // reads its BackendName to find the group again.
      AttributeMappingResult result = MapAttributeInQuestionList(attribute, questionGroup.Questions);
      if (result.MappingResult == MappingResults.NameAndValueMapped)
      {
        result.QuestionGroup = questionGroup;
      }

      return result;
    }

    protected static AttributeMappingResult MapAttributeInQuestionList(ConfigurationAttribute attribute, QuestionList questionList)
    {
      // Finds a question whose BackendName equals the attribute name and, on a full match, writes
      // the value into that question at once as answered by XML, so matching itself changes the
      // model. If a same-named question matches only by name, the search moves on to later
      // questions; the last partial match is kept when none matches fully. Question types without
      // a case stay NameMapped.
      AttributeMappingResult result = new AttributeMappingResult(attribute);

      foreach (Question question in questionList)
      {
        if (question.BackendName == attribute.Name)
        {
          result.Question = question;
          result.MappingResult = MappingResults.NameMapped;

          switch (question.QuestionType)
          {
            case QuestionTypes.Discrete:
            case QuestionTypes.Integer:

              foreach (Answer answer in question.Answers)
              {
                // An answer matches on either its backend name or its string value, and the first
                // matching answer in the list wins.
                if (answer.BackendName == attribute.Value || answer.StringValue == attribute.Value)
                {
                  result.Answer = answer;
                  question.SetCurrentAnswerAndAnsweredBy(answer, AnsweredBy.XML);
                  result.MappingResult = MappingResults.NameAndValueMapped;
                  break;
                }
              }

              // Answer value in the floorplan is empty/unanswered.
              if (attribute.Value == string.Empty && result.MappingResult != MappingResults.NameAndValueMapped)
              {
                result.MappingResult = MappingResults.NameAndValueMapped;
              }
              break;
            case QuestionTypes.String:
              // String questions accept any text, including an empty one, so a name match here is
              // always a full match.
              result.Question.SetCurrentStringValueAndAnsweredBy(attribute.Value, AnsweredBy.XML);
              result.MappingResult = MappingResults.NameAndValueMapped;
              break;
            case QuestionTypes.Continuous:
              float result_value;
              // A value that float.TryParse rejects, such as text containing letters, leaves the
              // result at NameMapped and the question unchanged.
              if (float.TryParse(attribute.Value, out result_value))
              {
                result.Question.SetCurrentFloatValueAndAnsweredBy(result_value, AnsweredBy.XML);
                result.MappingResult = MappingResults.NameAndValueMapped;
              }
              break;
          }

          if (result.MappingResult == MappingResults.NameAndValueMapped)
          {
            break;
          }
        }
      }

      return result;
    }

    protected static AttributeMappingResult CheckAttributeInQuestionGroupList(AttributeMappingResult result, QuestionGroupList questionGroupList)
    {
      // Only the first group whose BackendName equals the group recorded during mapping is
      // checked. When no group has that name, null is returned rather than a NotMapped result.
      // result.QuestionGroup is set only for full question matches, which are the only results
      // that reach this method.
      AttributeMappingResult foundResult = null;

      foreach (QuestionGroup questionGroup in questionGroupList)
      {
        if (questionGroup.BackendName == result.QuestionGroup.BackendName)
        {
          foundResult = CheckAttributeInQuestionList(result, questionGroup.Questions);
          break;
        }
      }

      return foundResult;
    }

    protected static AttributeMappingResult CheckAttributeInQuestionList(AttributeMappingResult result, QuestionList questionList)
    {
      // Looks up the question by the backend name of the question matched during mapping and
      // compares its current value with the mapped one. The first name match decides the outcome:
      // a mismatch stays NameMapped with MappingValueActual holding what the model now has, and no
      // name match returns NotMapped.
      AttributeMappingResult localResult = new AttributeMappingResult(result.Attribute);

      foreach (Question question in questionList)
      {
        if (question.BackendName == result.Question.BackendName)
        {
          // The result keeps the question object found during mapping, not the one found in this
          // list.
          localResult.Question = result.Question;
          localResult.MappingResult = MappingResults.NameMapped;

          switch (question.QuestionType)
          {
            case QuestionTypes.Discrete:
            case QuestionTypes.Integer:
              if (question.CurrentAnswer == null)
              {
                // An unanswered question is reported with the literal text Unanswered as its
                // actual value.
                localResult.MappingValueActual = "Unanswered";
              }
              else if (result.Answer != null && question.CurrentAnswer.BackendName == result.Answer.BackendName)
              {
                localResult.MappingResult = MappingResults.NameAndValueMapped;
              }
              else
              {
                // Also reached when result.Answer is null because the attribute value was empty,
                // so any answer the question now has is reported as a mismatch.
                localResult.MappingValueActual = question.CurrentAnswer.BackendName;
              }
              break;

            case QuestionTypes.String:
              // Both sides are current values; when the list holds the same question object that
              // was matched during mapping, they read the same string.
              if (question.CurrentStringValue == result.Question.CurrentStringValue)
              {
                localResult.MappingResult = MappingResults.NameAndValueMapped;
              }
              else
              {
                localResult.MappingValueActual = question.CurrentStringValue;
              }
              break;

            case QuestionTypes.Continuous:
              // Both values are rounded to four decimals before comparing, so 2.50004 and 2.50001
              // both become 2.5 and count as equal.
              if (Math.Round(question.CurrentFloatValue, 4) == Math.Round(result.Question.CurrentFloatValue, 4))
              {
                localResult.MappingResult = MappingResults.NameAndValueMapped;
              }
              else
              {
                localResult.MappingValueActual = Math.Round(question.CurrentFloatValue, 4).ToString();
              }
              break;
          }

          break;
        }
      }

      return localResult;
    }

    protected static AttributeMappingResult CheckAttributeInDimensionList(AttributeMappingResult result, DimensionList dimensionList)
    {
      // Same comparison as CheckAttributeInQuestionList, with two differences. The dimension found
      // here is stored on the result. The loop keeps scanning same-named dimensions until one
      // matches fully, so with several mismatches the last one's actual value is reported.
      AttributeMappingResult localResult = new AttributeMappingResult(result.Attribute);

      foreach (Dimension dimension in dimensionList)
      {
        if (dimension.BackendName == result.Dimension.BackendName)
        {
          localResult.Dimension = dimension;
          localResult.MappingResult = MappingResults.NameMapped;

          switch (dimension.QuestionType)
          {
            case QuestionTypes.Discrete:
            case QuestionTypes.Integer:
              // result.Answer is set for every fully mapped discrete or integer dimension, since
              // MapAttributeInDimensionList accepts those only through a matching answer.
              if (dimension.CurrentAnswer == null)
              {
                localResult.MappingValueActual = "Unanswered";
              }
              else if (dimension.CurrentAnswer.BackendName == result.Answer.BackendName)
              {
                localResult.MappingResult = MappingResults.NameAndValueMapped;
              }
              else
              {
                localResult.MappingValueActual = dimension.CurrentAnswer.BackendName;
              }
              break;

            case QuestionTypes.Continuous:
            case QuestionTypes.String:
              // String dimensions are compared like continuous ones, by their numeric Value
              // rounded to four decimals.
              if (Math.Round(dimension.Value, 4) == Math.Round(result.Dimension.Value, 4))
              {
                localResult.MappingResult = MappingResults.NameAndValueMapped;
              }
              else
              {
                localResult.MappingValueActual = Math.Round(dimension.Value, 4).ToString();
              }
              break;
          }

          if (localResult.MappingResult == MappingResults.NameAndValueMapped)
          {
            break;
          }
        }
      }

      return localResult;
    }

    #endregion

    #region Map/Check Grilles

    protected static AttributeMappingResult CheckAttributeInGrilles(AttributeMappingResult result, AWindow window)
    {
      // Starts at NameMapped, since grille app and pattern attributes carry no name to match. It
      // then compares the window's current grille app GAI or grille pattern GPI with the attribute
      // value converted by Convert.ToInt32. A mismatch records the current number as the actual
      // value; for a value of 3 and a GAI of 5 the actual value is 5.
      AttributeMappingResult localResult = new AttributeMappingResult(result.Attribute);
      localResult.MappingResult = MappingResults.NameMapped;
      switch (result.Attribute.Type)
      {
        case AttributeTypes.GrilleApp:
          if (window.Grilleapp.GAI == Convert.ToInt32(result.Attribute.Value))
          {
            localResult.MappingResult = MappingResults.NameAndValueMapped;
          }
          else
          {
            localResult.MappingValueActual = window.Grilleapp.GAI.ToString();
          }
          break;
        case AttributeTypes.GrillePattern:
          if (window.Grillepattern.GPI == Convert.ToInt32(result.Attribute.Value))
          {
            localResult.MappingResult = MappingResults.NameAndValueMapped;
          }
          else
          {
            localResult.MappingValueActual = window.Grillepattern.GPI.ToString();
          }
          break;
      }
      return localResult;
    }

    protected static AttributeMappingResult CheckAttributeInWrappingList(AttributeMappingResult result, WrappingList wrappingList)
    {
      // Tries the wrappings in order like MapAttributeInWrappingList, remembering the wrapping
      // behind each kept result, and stops at the first confirmed value. Returns null when no
      // wrapping holds the question group, and GetAttributesNotMapped then reports nothing for the
      // attribute.
      AttributeMappingResult foundResult = null;

      foreach (MIREVELWrapping wrapping in wrappingList)
      {
        AttributeMappingResult localResult = CheckAttributeInQuestionGroupList(result, wrapping.QuestionGroups);
        // A null from CheckAttributeInQuestionGroupList means this wrapping lacks the group, so it
        // is skipped.
        if (localResult == null)
        {
          continue;
        }
        switch (localResult.MappingResult)
        {
          case MappingResults.NameMapped:
            foundResult = localResult;
            foundResult.Wrapping = wrapping;
            break;

          case MappingResults.NameAndValueMapped:
            foundResult = localResult;
            foundResult.Wrapping = wrapping;
            break;
        }

        if (foundResult != null && foundResult.MappingResult == MappingResults.NameAndValueMapped)
        {
          break;
        }
      }

      return foundResult;
    }

    protected static AttributeMappingResult MapAttributeInGrilles(ConfigurationAttribute attribute, AWindow window)
    {
      // The result starts at NameMapped because grille app and pattern attributes are identified
      // by type alone. The first app or pattern available to the window whose GAI or GPI equals
      // the integer value is applied through the window's GrilleEngine and marked as answered by
      // XML. When no number matches, the result stays NameMapped and nothing changes.
      // Convert.ToInt32 runs once per candidate, so a non-numeric value throws only when the
      // window has at least one candidate.
      AttributeMappingResult result = new AttributeMappingResult(attribute);
      result.MappingResult = MappingResults.NameMapped;
      switch (attribute.Type)
      {
        case AttributeTypes.GrilleApp:
          foreach (AGrilleApp ga in window.AllGrilleApps)
          {
            if (ga.GAI == Convert.ToInt32(attribute.Value))
            {
              result.MappingResult = MappingResults.NameAndValueMapped;
              window.GrilleEngine.ApplyGrilleAppToWindow(window, ga);
              window.GrilleAppAnsweredBy = AnsweredBy.XML;
              break;
            }
          }
          break;

        case AttributeTypes.GrillePattern:
          foreach (AGrillePattern gp in window.AllGrillePatterns)
          {
            if (gp.GPI == Convert.ToInt32(attribute.Value))
            {
              result.MappingResult = MappingResults.NameAndValueMapped;
              window.GrilleEngine.ApplyGrillePatternToWindow(window, gp);
              window.GrillePatternAnsweredBy = AnsweredBy.XML;
              break;
            }
          }
          break;
      }
      return result;
    }

    protected static AttributeMappingResult MapAttributeInGrilleQuestionList(ConfigurationAttribute attribute, List<GrilleQuestion> questionList, AWindow window)
    {
      // Finds the grille question by backend name and, depending on whether it offers apps or
      // patterns, applies the first grille app or pattern whose number equals the value, in the
      // same way as MapAttributeInGrilles.
      AttributeMappingResult result = new AttributeMappingResult(attribute);

      // To support backwards compatibility, the name might not have any value in the attribute
      // In that case, assume it is mapped. Although it is possible that a name is not setup in 
      // the MARSGrille.s3db AND isn't set by the attribute, the config would probably not care.
      if (string.IsNullOrEmpty(attribute.Name))
      {
        result.MappingResult = MappingResults.NameMapped;
      }

      // When Name is empty and no grille question has an empty BackendName, the loop matches
      // nothing, so the result stays NameMapped and nothing is applied. Grille question types
      // other than Apps and Patterns also stay NameMapped, and the search then goes on to later
      // same-named questions.
      foreach (GrilleQuestion question in questionList)
      {
        if (question.BackendName == attribute.Name)
        {
          result.GrilleQuestion = question;
          result.MappingResult = MappingResults.NameMapped;

          switch (question.GrilleQuestionType)
          {
            case GrilleQuestionType.Apps:
              foreach (AGrilleApp ga in window.AllGrilleApps)
              {
                if (ga.GAI == Convert.ToInt32(attribute.Value))
                {
                  result.MappingResult = MappingResults.NameAndValueMapped;
                  window.GrilleEngine.ApplyGrilleAppToWindow(window, ga);
                  window.GrilleAppAnsweredBy = AnsweredBy.XML;
                  break;
                }
              }
              break;

            case GrilleQuestionType.Patterns:
              foreach (AGrillePattern gp in window.AllGrillePatterns)
              {
                if (gp.GPI == Convert.ToInt32(attribute.Value))
                {
                  result.MappingResult = MappingResults.NameAndValueMapped;
                  window.GrilleEngine.ApplyGrillePatternToWindow(window, gp);
                  window.GrillePatternAnsweredBy = AnsweredBy.XML;
                  break;
                }
              }
              break;
          }

          if (result.MappingResult == MappingResults.NameAndValueMapped)
          {
            break;
          }
        }
      }

      return result;
    }

    protected static AttributeMappingResult MapAttributeInDimensionList(ConfigurationAttribute attribute, DimensionList dimensionList)
    {
      // Unlike question matching, this only selects the dimension and its answer; the model is
      // changed afterwards by ApplyWindowSetDimension or ApplyWindowDimension. Discrete and
      // integer answers match on BackendName only, not on StringValue, and the first matching
      // answer wins. Continuous and string dimensions are accepted without checking the value,
      // which is converted only when applied.
      AttributeMappingResult result = new AttributeMappingResult(attribute);

      foreach (Dimension dimension in dimensionList)
      {
        if (dimension.BackendName == attribute.Name)
        {
          result.Dimension = dimension;
          result.MappingResult = MappingResults.NameMapped;

          switch (dimension.QuestionType)
          {
            case QuestionTypes.Discrete:
            case QuestionTypes.Integer:

              foreach (Answer answer in dimension.Answers)
              {
                if (answer.BackendName == attribute.Value)
                {
                  result.Answer = answer;
                  result.MappingResult = MappingResults.NameAndValueMapped;
                  break;
                }
              }
              break;

            case QuestionTypes.Continuous:
            case QuestionTypes.String:
              result.MappingResult = MappingResults.NameAndValueMapped;
              break;
          }

          if (result.MappingResult == MappingResults.NameAndValueMapped)
          {
            break;
          }
        }
      }

      return result;
    }

    #endregion
  }

  /// <summary>
  /// Outcome of mapping or checking one attribute. Which references are filled depends on the
  /// attribute type: Question and Answer for questions, Dimension and Answer for dimensions,
  /// QuestionGroup only on a full question match inside a group, Wrapping for wrapping questions,
  /// and GrilleQuestion for grille questions.
  /// </summary>
  public class AttributeMappingResult
  {
    /// <summary>
    /// Every result starts as NotMapped with no references, so any path that finds nothing returns
    /// this state unchanged.
    /// </summary>
    public AttributeMappingResult(ConfigurationAttribute attribute)
    {
      this.Attribute = attribute;
      this.MappingResult = MappingResults.NotMapped;
      this.Question = null;
      this.Answer = null;
      this.Dimension = null;
      this.GrilleQuestion = null;
      this.Wrapping = null;
      this.ExtensibleMullQuestion = null;
      this.ExtensibleMullAnswer = null;
      this.MullOption = null;
      this.QuestionGroup = null;
      this.MappingValueActual = null;
    }

    /// <summary>
    /// Fixed at construction; the Check methods build their results with the same attribute as the
    /// mapped result, so messages point at the same source attribute.
    /// </summary>
    public ConfigurationAttribute Attribute { get; private set; }
    public MappingResults MappingResult { get; set; }
    /// <summary>
    /// Set only by the Check methods; its presence switches GetErrorMessage and GetMappingSource to
    /// expected-versus-actual wording.
    /// </summary>
    public string MappingValueActual { get; set; }      // The value the attribute in the configuration was actually set to.

    public Question Question { get; set; }
    public QuestionGroup QuestionGroup { get; set; }
    public Dimension Dimension { get; set; }
    public Answer Answer { get; set; }
    public GrilleQuestion GrilleQuestion { get; set; }
    public MIREVELWrapping Wrapping { get; set; }

    public MullAttributeTypes MullQuestionTypes { get; set; }
    public ExtensibleMullQuestion ExtensibleMullQuestion { get; set; }
    public ExtensibleMullAnswer ExtensibleMullAnswer { get; set; }
    public MullOption MullOption { get; set; }

    /// <summary>
    /// Picks one message by precedence: a recorded actual value without a full match gives the
    /// different-answer message, then NotMapped gives the name message, then NameMapped gives the
    /// value message. A full match with no actual value returns an empty string.
    /// </summary>
    public string GetErrorMessage()
    {
      string errorMessage = string.Empty;
      if (MappingValueActual != null && MappingResult != MappingResults.NameAndValueMapped)
      {
        errorMessage = "The final configuration contains a different answer than what was assigned via the XML." + Environment.NewLine
                        + "Attribute type: " + Attribute.Type.ToString() + GetMappingSource();
      }
      else if (MappingResult == MappingResults.NotMapped)
      {
        errorMessage = "The " + Attribute.Type.ToString() + " attribute name could not be mapped." + GetMappingSource();
      }
      else if (MappingResult == MappingResults.NameMapped)
      {
        errorMessage = "The " + Attribute.Type.ToString() + " attribute value could not be mapped." + GetMappingSource();
      }

      return errorMessage;
    }

    private string GetMappingSource()
    {
      // Builds the message tail from optional parts: the sub unit type only when one is specified,
      // the name only when it is not empty, then the attribute value, and finally the actual value
      // if one exists. The attribute value is labelled Expected answer when an actual value exists
      // and Answer otherwise. For name Width, value 30 and actual 28 the tail reads Name: Width,
      // Expected answer: 30, Actual answer: 28 on separate lines.
      return (Attribute.SubUnitType == SubUnitTypes.NotSpecified ? string.Empty : Environment.NewLine + " (Sub unit type: " + Attribute.SubUnitType.ToString())
        + (string.IsNullOrEmpty(Attribute.Name) ? string.Empty : Environment.NewLine + "Name: " + Attribute.Name) + Environment.NewLine
        + (MappingValueActual == null ? "Answer: " : "Expected answer: ") + Attribute.Value + Environment.NewLine
        + (MappingValueActual == null ? string.Empty : "Actual answer: " + MappingValueActual);
    }
  }
}
