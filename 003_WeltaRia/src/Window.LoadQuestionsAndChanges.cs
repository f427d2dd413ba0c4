/*
 * Restores saved question state onto a window's existing questions from an XML questions node.
 * Each entry is matched by id or backend name, and its stored attribute values are copied onto the
 * matched question. When checkPKUpdate is set, it also collects PKConversionErrors for removed
 * questions, removed answers, unanswered questions, and questions or groups that are new. The
 * change-tracking methods share the trackChangeOrigQuestions and trackChangeOrigDimensions lists
 * and the inTrackChange flags. TrackQuestionChange and TrackDimensionChange clone the item, apply
 * the new value, set the flag, and run the library's Before hook, the change logic and the After
 * hook before clearing the list and flag; QuestionChange and DimensionChange record originals only
 * while that flag is set. GenerateBOM and PricingWrap wrap CalculateBOM and Pricing with library
 * hooks, tracing and an optional performance counter.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Xml;

using WeltaRia;
using ZALDETIA.PKError;
using ZALDETIA.CommonLibrary;

using ZALDETIA.CommonLibrary.Preferences;
using System.Drawing.Imaging;

namespace WeltaRia
{
    /// <summary>
    /// Window class
    /// </summary>

    public partial class Window : AWindow
    {
        /// <summary>
        /// Treats each child of questionsNode as one stored question. Its element children are
        /// gathered by name first, so their order inside the entry does not matter, and a repeated
        /// child name keeps the last one. Values are applied only to a question already in
        /// questions; nothing is created. questionNameValues collects the id and backend name of
        /// every matched question, and CheckForNewQuestions receives it at the end unless
        /// skipNewQuestionCheck is set.
        /// </summary>
        internal static void LoadQuestions(XmlNode questionsNode, QuestionList questions,
            ITrackQuestionChanges2 changeTracker, MIREVELLibrary libraryobject,
            PKConversionErrorList errors, bool checkPKUpdate, clsPreferencesList prefs, IFormatProvider format,
            List<KeyValuePair<Guid, string>> questionNameValues = null, bool trackChangeForEdiValue = false, bool skipNewQuestionCheck = false)
        {
            // A caller-supplied list keeps its existing pairs and receives the new ones, so its
            // earlier pairs also count as present in the final new-question check.
            if (questionNameValues == null)
            {
                questionNameValues = new List<KeyValuePair<Guid, string>>();
            }
            // A null node adds no pairs, but the check at the end still runs. With checkPKUpdate
            // and an empty pair list, every question in questions is then reported as added.
            if (questionsNode != null)
            {
                foreach (XmlNode itemQuestionNode in questionsNode.ChildNodes)
                {
                    // These are the values used when an entry lacks the child. questionid stays
                    // Guid.Empty, so lookup then depends on backendname, and displayname stays
                    // "Unknown" in any error text built from it.
                    Guid questionid = Guid.Empty;
                    string displayname = "Unknown";
                    string backendname = string.Empty;
                    XmlNode answeredbyItem = null;
                    XmlNode commonlockedItem = null;
                    XmlNode commonlogicvalueItem = null;
                    XmlNode syncwhenstackingItem = null;
                    XmlNode lockedItem = null;
                    XmlNode visibleItem = null;
                    XmlNode stoptypeItem = null;
                    XmlNode currentfloatvalueItem = null;
                    XmlNode currentstringvalueItem = null;
                    XmlNode currentansweridItem = null;
                    XmlNode deleteglassItem = null;
                    XmlNode answernameItem = null;
                    XmlNode edivalueItem = null;
                    XmlNode compareValueTolerance = null;
                    XmlNode showInDECItem = null;

                    // Every child's value is read by GetAttrValue from its first attribute,
                    // whatever that attribute is named.
                    foreach (XmlNode itemNode in itemQuestionNode.ChildNodes)
                    {
                        // Comments, whitespace and other non-element nodes are skipped, and
                        // element names not listed in the switch are ignored.
                        if (itemNode.NodeType == XmlNodeType.Element)
                        {
                            switch (itemNode.Name)
                            {
                                case "id":
                                    // The text must be in a form the Guid constructor accepts;
                                    // otherwise a FormatException ends the whole load, including
                                    // the remaining entries.
                                    questionid = new System.Guid(GetAttrValue(itemNode, 0));
                                    break;
                                case "displayname":
                                    displayname = GetAttrValue(itemNode, 0);
                                    break;
                                case "backendname":
                                    backendname = GetAttrValue(itemNode, 0);
                                    break;
                                case "answeredby":
                                    answeredbyItem = itemNode;
                                    break;
                                case "commonlocked":
                                    commonlockedItem = itemNode;
                                    break;
                                case "commonlogicvalue":
                                    commonlogicvalueItem = itemNode;
                                    break;
                                case "syncwhenstacking":
                                    syncwhenstackingItem = itemNode;
                                    break;
                                case "locked":
                                    lockedItem = itemNode;
                                    break;
                                case "visible":
                                    visibleItem = itemNode;
                                    break;
                                case "stoptype":
                                    stoptypeItem = itemNode;
                                    break;
                                case "currentfloatvalue":
                                    currentfloatvalueItem = itemNode;
                                    break;
                                case "currentstringvalue":
                                    currentstringvalueItem = itemNode;
                                    break;
                                case "currentanswerid":
                                    currentansweridItem = itemNode;
                                    break;
                                case "deleteglass":
                                    deleteglassItem = itemNode;
                                    break;
                                case "answername":
                                    answernameItem = itemNode;
                                    break;
                                case "edivalue":
                                    edivalueItem = itemNode;
                                    break;
                                // Tag names are compared case-sensitively, so this tag must be
                                // written exactly in this mixed case while the others are
                                // lowercase.
                                case "CompareValueTolerance":
                                    compareValueTolerance = itemNode;
                                    break;
                                case "showindec":
                                    showInDECItem = itemNode;
                                    break;
                            }
                        }
                    }

                    // The id is looked up first. Only if that finds nothing and a backend name was
                    // stored does the backend name get a turn, so an entry whose id is not in the
                    // list can still match a question with the same backend name.
                    Question question = questions[questionid];
                    if (question == null && !string.IsNullOrEmpty(backendname))
                        question = questions[backendname];

                    bool isQuestionFound = question != null;

                    if (isQuestionFound)
                    {
                        // The recorded pair holds the matched question's own id and backend name,
                        // not the stored ones. A question found by backend name is therefore still
                        // seen as present by its id in CheckForNewQuestions.
                        questionNameValues.Add(new KeyValuePair<Guid, string>(question.QuestionID, question.BackendName));
                        if (answeredbyItem != null)
                        {
                            // Enum settings are stored as integers and cast directly.
                            // Convert.ToInt32 throws on non-numeric text, and the cast accepts any
                            // integer, including ones with no named member.
                            question.AnsweredBy = (AnsweredBy)Convert.ToInt32(GetAttrValue(answeredbyItem, 0));
                        }
                        if (commonlockedItem != null)
                        {
                            question.CommonLocked = (CommonLock)Convert.ToInt32(GetAttrValue(commonlockedItem, 0));
                        }
                        if (commonlogicvalueItem != null)
                        {
                            question.CommonLogicValue = (CommonLogicValues)Convert.ToInt32(GetAttrValue(commonlogicvalueItem, 0));
                        }
                        if (syncwhenstackingItem != null)
                        {
                            // Boolean.Parse is used here and Convert.ToBoolean elsewhere; for text
                            // input both accept True or False in any letter case and throw on
                            // other words.
                            question.SyncWhenStacking = Boolean.Parse(GetAttrValue(syncwhenstackingItem, 0));
                        }
                        if (lockedItem != null)
                        {
                            question.Locked = Convert.ToBoolean(GetAttrValue(lockedItem, 0));
                        }
                        if (visibleItem != null)
                        {
                            question.Visible = Convert.ToBoolean(GetAttrValue(visibleItem, 0));
                        }
                        if (stoptypeItem != null)
                        {
                            question.StopType = (ZALDETIA.CommonLibrary.StopTypeEnum)Convert.ToInt32(GetAttrValue(stoptypeItem, 0));
                        }

                        if (currentfloatvalueItem != null)
                        {
                            // Parsed as double with the caller's format provider and then narrowed
                            // to float, so "2.5" becomes 2.5f. Text written with a different
                            // decimal separator than the provider expects throws or misreads.
                            question.CurrentFloatValue = (float)Convert.ToDouble(GetAttrValue(currentfloatvalueItem, 0), format);
                        }
                        if (currentstringvalueItem != null)
                        {
                            question.CurrentStringValue = GetAttrValue(currentstringvalueItem, 0);
                        }

                        // The stored answer id is kept aside rather than applied at once.
                        // Guid.Empty means no id was stored, and the error branches below use that
                        // to decide whether a removed-answer error applies.
                        Guid currentansws;
                        if (currentansweridItem != null)
                        {
                            currentansws = new System.Guid(GetAttrValue(currentansweridItem, 0));
                        }
                        else
                        {
                            currentansws = System.Guid.Empty;
                        }

                        if (deleteglassItem != null)
                        {
                            question.DeletesGlass = Convert.ToBoolean(GetAttrValue(deleteglassItem, 0));
                        }

                        if (compareValueTolerance != null)
                        {
                            question.CompareValueTolerance = (float)Convert.ToDouble(GetAttrValue(compareValueTolerance, 0), format);
                        }

                        if (showInDECItem != null)
                        {
                            question.ShowInDEC = Convert.ToBoolean(GetAttrValue(showInDECItem, 0));
                        }

                        // The stored answer is applied only if Answers still holds that id, and
                        // gotanswer records whether it did. The stored answer name is used only in
                        // error text and falls back to "Unknown".
                        string currentanswername = string.Empty;
                        bool gotanswer = false;
                        if (currentansws != System.Guid.Empty)
                        {
                            if (answernameItem != null)
                            {
                                currentanswername = GetAttrValue(answernameItem, 0);
                            }
                            else
                            {
                                currentanswername = "Unknown";
                            }
                            gotanswer = false;
                            if (question.Answers[currentansws] != null)
                            {
                                question.CurrentAnswer = question.Answers[currentansws];
                                gotanswer = true;
                            }
                        }
                        // edivalue is handled after the stored answer id, so for a multi-choice
                        // question a matching edivalue answer replaces it. With
                        // trackChangeForEdiValue the value goes through changeTracker, which runs
                        // its change handling; otherwise it is written straight onto the question.
                        if (edivalueItem != null)
                        {
                            string edivalueStr = GetAttrValue(edivalueItem, 0);

                            switch (question.QuestionType)
                            {
                                case QuestionTypes.MultiChoiceNumeric:
                                case QuestionTypes.MultiChoiceText:
                                    // Multi-choice edivalue text is looked up in Answers by string
                                    // key, not by id.
                                    Answer a = question.Answers[edivalueStr];
                                    if (a != null)
                                    {
                                        if (trackChangeForEdiValue)
                                        {
                                            changeTracker.TrackQuestionChange(question, a, question.AnsweredBy);
                                        }
                                        else
                                        {
                                            // Writing the answer directly also copies its string
                                            // and float values, so the question's current values
                                            // agree with the chosen answer.
                                            question.CurrentAnswer = a;
                                            question.CurrentStringValue = a.StringValue;
                                            question.CurrentFloatValue = a.FloatValue;
                                        }
                                        gotanswer = true;
                                    }
                                    else
                                    {
                                        // With bool operands, & evaluates both sides but gives the
                                        // same result as &&.
                                        if (libraryobject.ParadigmPlusAppConfigTyped.DisplayPKUpdateUnansweredErrors & checkPKUpdate)
                                        {
                                            // If the question has neither an answer from the
                                            // stored id nor a default, a
                                            // NoDefaultAnswerForQuestion error is added. The break
                                            // then leaves the switch, so the AnswerHasBeenRemoved
                                            // error below is not also added for this value.
                                            if (!gotanswer && !question.HasDefaultAnswer())
                                            {
                                                PKConversionErrors pkerror = new PKConversionErrors();
                                                pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.NoDefaultAnswerForQuestion, backendname);
                                                pkerror.ObjectName = edivalueStr;
                                                pkerror.PKConversionError = PKConversionErrorsType.QuestionAnswer;
                                                pkerror.PKConversionErrorLevel = PKConversionErrorLevels.RequiresInput;
                                                errors.Add(pkerror);
                                                break;
                                            }
                                        }

                                        // Otherwise an unmatched edivalue yields an
                                        // AnswerHasBeenRemoved error naming the edivalue and
                                        // backend name. This error is added whether or not
                                        // checkPKUpdate is set, and even when the stored answer id
                                        // matched.
                                        PKConversionErrors pkerror2 = new PKConversionErrors();
                                        pkerror2.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, edivalueStr, backendname);
                                        pkerror2.ObjectName = edivalueStr;
                                        pkerror2.PKConversionError = PKConversionErrorsType.QuestionAnswer;
                                        pkerror2.PKConversionErrorLevel = PKConversionErrorLevels.RequiresInput;
                                        errors.Add(pkerror2);
                                    }
                                    break;
                                // Free numeric text is parsed with the caller's format provider
                                // and narrowed to float; text that is not a number throws
                                // FormatException.
                                case QuestionTypes.FreeNumeric:
                                    if (trackChangeForEdiValue)
                                    {
                                        changeTracker.TrackQuestionChange(question, (float)Convert.ToDouble(edivalueStr, format), question.AnsweredBy);
                                    }
                                    else
                                    {
                                        question.CurrentFloatValue = (float)Convert.ToDouble(edivalueStr, format);
                                    }
                                    gotanswer = true;
                                    break;
                                case QuestionTypes.FreeText:
                                    if (trackChangeForEdiValue)
                                    {
                                        changeTracker.TrackQuestionChange(question, edivalueStr, question.AnsweredBy);
                                    }
                                    else
                                    {
                                        question.CurrentStringValue = edivalueStr;
                                    }
                                    gotanswer = true;
                                    break;
                            }
                        }

                        // Free text and free numeric questions count as answered whether or not
                        // any stored value was found. The preference lookup and the error checks
                        // below can therefore only act on the other question types, such as the
                        // multi-choice ones.
                        switch (question.QuestionType)
                        {
                            case QuestionTypes.FreeText:
                            case QuestionTypes.FreeNumeric:
                                gotanswer = true;
                                break;
                        }

                        // An unanswered question is first offered to the preferences and then gets
                        // at most one error from the chain below. Example: a preference supplies
                        // an answer and an answer id had been stored, so the stored answer is
                        // reported removed.
                        if (checkPKUpdate && !gotanswer)
                        {

                            // A preference matches when its Name equals the question's DisplayName
                            // after both are trimmed and upper-cased, so " frame color " matches
                            // "Frame Color". Only the first preference with a matching name is
                            // used.
                            bool hasPrefMatch = false;
                            if (prefs.Count > 0)
                            {
                                foreach (clsPreferences pr in prefs)
                                {
                                    if (pr.Name.Trim().ToUpper() == question.DisplayName.Trim().ToUpper())
                                    {
                                        hasPrefMatch = true;

                                        // An answer matches when its trimmed, upper-cased
                                        // DisplayName equals the preference's AnswerName or
                                        // AnswerValue compared the same way; null or blank display
                                        // names are skipped. The first matching answer is applied
                                        // through changeTracker as answered by Preferences.
                                        foreach (Answer a in question.Answers)
                                        {
                                            if (a.DisplayName != null)
                                            {
                                                string adisplay = a.DisplayName.Trim().ToUpper();
                                                if (adisplay != String.Empty)
                                                {
                                                    if ((adisplay == pr.AnswerName.Trim().ToUpper()) || (adisplay == pr.AnswerValue.Trim().ToUpper()))
                                                    {
                                                        changeTracker.TrackQuestionChange(question, a, AnsweredBy.Preferences);
                                                        gotanswer = true;
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                        // The scan stops at the first preference with a matching
                                        // name, even if none of its answers matched.
                                        break;
                                    }
                                }

                                // The branches are tried in order, and each adds one error.
                                // Example: stored id X is gone and a preference answered, so
                                // RequiresInput removed-answer. With no answer, the unanswered
                                // setting on and no default, it is a NoDefaultAnswerForQuestion
                                // warning.
                                if (hasPrefMatch && gotanswer && currentansws != System.Guid.Empty)
                                {
                                    PKConversionErrors pkerror = new PKConversionErrors();
                                    pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, currentanswername, displayname);
                                    pkerror.ObjectName = currentanswername;
                                    pkerror.PKConversionError = PKConversionErrorsType.QuestionAnswer;
                                    pkerror.PKConversionErrorLevel = PKConversionErrorLevels.RequiresInput;
                                    errors.Add(pkerror);
                                }
                                else if (libraryobject.ParadigmPlusAppConfigTyped.DisplayPKUpdateUnansweredErrors && !gotanswer && !question.HasDefaultAnswer())
                                {
                                    PKConversionErrors pkerror = new PKConversionErrors();
                                    pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.NoDefaultAnswerForQuestion, displayname);
                                    pkerror.ObjectName = currentanswername;
                                    pkerror.PKConversionError = PKConversionErrorsType.QuestionAnswer;
                                    pkerror.PKConversionErrorLevel = PKConversionErrorLevels.Warning;
                                    errors.Add(pkerror);
                                }
                                else if (!question.IsNotAnswered() && currentansws != System.Guid.Empty)
                                {
                                    PKConversionErrors pkerror = new PKConversionErrors();
                                    pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, currentanswername, displayname);
                                    pkerror.ObjectName = currentanswername;
                                    pkerror.PKConversionError = PKConversionErrorsType.QuestionAnswer;
                                    pkerror.PKConversionErrorLevel = PKConversionErrorLevels.RequiresInput;
                                    errors.Add(pkerror);
                                }
                                else if (currentansws != System.Guid.Empty)
                                {
                                    PKConversionErrors pkerror = new PKConversionErrors();
                                    pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, currentanswername, displayname);
                                    pkerror.ObjectName = currentanswername;
                                    pkerror.PKConversionError = PKConversionErrorsType.QuestionAnswer;
                                    pkerror.PKConversionErrorLevel = PKConversionErrorLevels.Warning;
                                    errors.Add(pkerror);
                                }
                            }
                            else if (currentansws != System.Guid.Empty)
                            {
                                if (libraryobject.ParadigmPlusAppConfigTyped.DisplayPKUpdateUnansweredErrors && !question.HasDefaultAnswer())
                                {
                                    PKConversionErrors pkerror = new PKConversionErrors();
                                    pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.NoDefaultAnswerForQuestion, displayname);
                                    pkerror.ObjectName = currentanswername;
                                    pkerror.PKConversionError = PKConversionErrorsType.QuestionAnswer;
                                    pkerror.PKConversionErrorLevel = PKConversionErrorLevels.Warning;
                                    errors.Add(pkerror);
                                }
                                else
                                {
                                    PKConversionErrors pkerror = new PKConversionErrors();
                                    pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.AnswerHasBeenRemoved, currentanswername, displayname);
                                    pkerror.ObjectName = currentanswername;
                                    pkerror.PKConversionError = PKConversionErrorsType.QuestionAnswer;
                                    pkerror.PKConversionErrorLevel = PKConversionErrorLevels.Warning;
                                    errors.Add(pkerror);
                                }
                            }
                        }
                    }
                    // An entry that matched no question is reported as removed only with
                    // checkPKUpdate; otherwise it is skipped. displayname may still be "Unknown"
                    // here.
                    if (checkPKUpdate && !isQuestionFound)
                    {
                        PKConversionErrors pkerror = new PKConversionErrors();
                        pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.QuestionHasBeenRemoved, displayname);
                        pkerror.ObjectName = displayname;
                        pkerror.PKConversionError = PKConversionErrorsType.Question;
                        pkerror.PKConversionErrorLevel = PKConversionErrorLevels.RequiresInput;
                        errors.Add(pkerror);
                    }
                }
            }
            // Runs once, after all entries, so it sees every matched pair.
            if (checkPKUpdate && !skipNewQuestionCheck)
                CheckForNewQuestions(questions, questionNameValues, errors);
        }

        /// <summary>
        /// Reports each question that has no pair with an equal id and no pair whose string equals
        /// its DisplayName, adding one RequiresInput error per question. When LoadQuestions fills
        /// the pairs, the strings are backend names, so a match usually comes from the id. The
        /// nested loop compares every question with every pair.
        /// </summary>
        internal static void CheckForNewQuestions(QuestionList questions, List<KeyValuePair<Guid, string>> questionNameValues, PKConversionErrorList errors)
        {
            foreach (Question question in questions)
            {
                bool foundMatch = false;
                foreach (KeyValuePair<Guid, string> qPair in questionNameValues)
                {
                    if (question.DisplayName == qPair.Value || question.QuestionID == qPair.Key)
                    {
                        foundMatch = true;
                        break;
                    }
                }
                if (!foundMatch)
                {
                    PKConversionErrors pkerror = new PKConversionErrors();
                    pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.QuestionHasBeenAdded, question.DisplayName);
                    pkerror.ObjectName = question.DisplayName;
                    pkerror.PKConversionError = PKConversionErrorsType.Question;
                    pkerror.PKConversionErrorLevel = PKConversionErrorLevels.RequiresInput;
                    errors.Add(pkerror);
                }
            }
        }

        /// <summary>
        /// Groups are matched by name or id against groupNameValues. A matched group's questions go
        /// through CheckForNewQuestions. An unmatched group gets one error for itself and one for
        /// each of its questions, without consulting questionNameValues, so a new group with three
        /// questions adds four errors. Group errors use the Question error type.
        /// </summary>
        internal static void CheckForNewQuestionsAndGroups(QuestionGroupList questionGroups, List<KeyValuePair<Guid, string>> groupNameValues,
            List<KeyValuePair<Guid, string>> questionNameValues, PKConversionErrorList errors)
        {
            foreach (QuestionGroup qg in questionGroups)
            {
                bool foundMatch = false;
                foreach (KeyValuePair<Guid, string> qPair in groupNameValues)
                {
                    if (qg.Name == qPair.Value || qg.ID == qPair.Key)
                    {
                        foundMatch = true;
                        CheckForNewQuestions(qg.Questions, questionNameValues, errors);
                        break;
                    }
                }
                if (!foundMatch)
                {
                    PKConversionErrors pkerror = new PKConversionErrors();
                    pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.QuestionGroupHasBeenAdded, qg.Name);
                    pkerror.ObjectName = qg.Name;
                    pkerror.PKConversionError = PKConversionErrorsType.Question;
                    pkerror.PKConversionErrorLevel = PKConversionErrorLevels.RequiresInput;
                    errors.Add(pkerror);
                    foreach (Question question in qg.Questions)
                    {
                        pkerror = new PKConversionErrors();
                        pkerror.ErrorMessage = string.Format(WindowClassLibraryResources.Strings.QuestionHasBeenAdded, question.DisplayName);
                        pkerror.ObjectName = question.DisplayName;
                        pkerror.PKConversionError = PKConversionErrorsType.Question;
                        pkerror.PKConversionErrorLevel = PKConversionErrorLevels.RequiresInput;
                        errors.Add(pkerror);
                    }
                }
            }
        }

        /// <summary>
        /// Indicates whether a window has glass grille information
        /// </summary>
        public sealed override bool HaveGlassGrilleData()
        {
            // Returns true at the first glass in glglass that has any grille entry; an empty
            // glglass gives false.
            bool rVal = false;

            foreach (Glass gl in glglass)
            {
                if (gl.GrilleData.Count > 0)
                {
                    rVal = true;
                    break;
                }
            }
            return rVal;
        }

        /// <summary>
        /// Returns the string representation of specified attribute of specified node
        /// </summary>
        /// <param name="node">XmlNode from where the specified attribute is to be taken</param>
        /// <param name="Count">Attribute count</param>
        /// <returns>Parameter value</returns>
        private static string GetAttrValue(XmlNode node, int Count = 0)
        {
            // Reads by position, not by name. When the node has no attribute at that index, Item
            // returns null and reading Value throws NullReferenceException.
            return node.Attributes.Item(Count).Value;
        }

        /// <summary>
        /// Calculates the BOM of a window
        /// </summary>
        public override void CalculateBOM()
        {


        }

        /// <summary>
        /// Generate BOM of a window on demand basis. 
        /// </summary>
        public sealed override void GenerateBOM()
        {
            // Nothing is calculated unless the owning window group allows BOM generation, and the
            // trace is ended either way.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window GenerateBOM");
            if (ParentWindowset.ParentWindowGroup.CanGenerateBOM)
            {
                // The library's Before hook, CalculateBOM and the After hook run in order inside
                // one try. If HandleError returns false, throw; rethrows the exception unchanged.
                // If it returns true, the steps after the failing one are skipped and the grille
                // step still runs.
                try
                {
                    if (libraryobject != null)
                    {
                        libraryobject.BeforeWindowCalculateBOM(this);
                    }
                    this.CalculateBOM();
                    if (libraryobject != null)
                    {
                        libraryobject.AfterWindowCalculateBOM(this);
                    }
                }
                catch (Exception ex)
                {
                    if (!clsPKError.HandleError(ex))
                    {
                        throw;
                    }
                }

                // The grille pattern's BOM is calculated separately, and its BOM groups and
                // multi-level BOMs are then appended to this window's lists. The merge also runs
                // after a handled grille failure, using whatever the grille lists hold at that
                // point.
                if (this.Grillepattern != null)
                {
                    try
                    {
                        this.Grillepattern.CalculateBOM();
                    }
                    catch (Exception ex)
                    {
                        if (!clsPKError.HandleError(ex))
                        {
                            throw;
                        }
                    }
                    //merge grille BOM
                    foreach (BOMGroup bg in grillepattern.BOM)
                    {
                        this.BOM.Add(bg);
                    }

                    //merge grille MultiLevelBOMs
                    foreach (MultilevelBom mbom in grillepattern.MultiLevelBOM)
                    {
                        this.MultiLevelBOM.Add(mbom);
                    }
                }
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Runs stained glass configuration
        /// </summary>
        /// <param name="UserCanceled">Indicates whether user cancelled the SG config</param>
        public sealed override void RunStainedGlassConfigurator(ref AStainedGlass stainedglass, ref bool UserCanceled)
        {
            // Delegates to the owning window group with this window's ID. Without a parent
            // windowset nothing runs, and both ref arguments keep the caller's values.
            if (this.ParentWindowset != null)
            {
                this.ParentWindowset.ParentWindowGroup.OnRunStainedGlass(ref stainedglass, ref UserCanceled, this.ID);
            }
        }

        /// <summary>
        /// Empty here; derived classes may override it, and PricingWrap adds the hooks and timing
        /// around it.
        /// </summary>
        public override void Pricing()
        {
        }

        /// <summary>
        /// Steps run as trace, optional counter start, Before hook, Pricing, After hook, counter
        /// stop and trace end. There is no try block, so an exception from Pricing or a hook skips
        /// the later steps.
        /// </summary>
        public sealed override void PricingWrap()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window PricingWrap");
            ParadigmPerformance pp = null;
            // The counter exists only when ppl is set; otherwise pp stays null and the stop step
            // is skipped.
            if (ppl != null)
            {
                pp = ppl.AddCounter("Window Pricing", "Window Pricing");
                pp.Start();
            }
            if (libraryobject != null)
            {
                libraryobject.BeforeWindowPricing(this);
            }

            Pricing();
            if (libraryobject != null)
            {
                libraryobject.AfterWindowPricing(this);
            }
            if (pp != null)
            {
                pp.Stop();
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }


        /// <summary>
        /// Track Change of the supplied dimension
        /// </summary>
        /// <param name="dimension">Dimension</param>
        /// <param name="sValue">Value in string format</param>
        public override void TrackDimensionChange(Dimension dimension, string sValue)
        {
        }

        /// <summary>
        /// Track Change of the supplied dimension
        /// </summary>
        /// <param name="dimension">Dimension</param>
        /// <param name="sValue">Value in string format</param>
        /// <param name="answeredBy">AnsweredBy</param>
        public override void TrackDimensionChange(Dimension dimension, string sValue, AnsweredBy answeredBy)
        {
        }

        #region Dimension changes
        /// <summary>
        /// Track change of the supplied dimensions
        /// </summary>
        /// <param name="dimension">The changed dimension</param>
        /// <param name="answer">Selected Answer</param>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
        public sealed override void TrackDimensionChange(Dimension dimension, float answer)
        {
            // The obsolete overloads supply AnsweredBy.Custom and forward to the three-argument
            // versions.
            TrackDimensionChange(dimension, answer, AnsweredBy.Custom);
        }

        /// <summary>
        /// Track change of the supplied dimensions
        /// </summary>
        /// <param name="dimension">The changed dimension</param>
        /// <param name="answer">Selected Answer</param>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
        public sealed override void TrackDimensionChange(Dimension dimension, Answer answer)
        {
            this.TrackDimensionChange(dimension, answer, AnsweredBy.Custom);
        }

        /// <summary>
        /// Track change of the supplied dimensions
        /// </summary>
        /// <param name="dimension">The changed dimension</param>
        /// <param name="answer">Selected Answer</param>
        /// <param name="answeredBy">AnsweredBy</param>
        public sealed override void TrackDimensionChange(Dimension dimension, Answer answer, AnsweredBy answeredBy)
        {
            // Gives the hooks and DimensionChangeLogic both the changed dimension and its earlier
            // state as orig.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window TrackDimensionChange");
            ParadigmPerformance pp = null;
            if (ppl != null)
            {
                pp = ppl.AddCounter("Window Dimension Change", "Window Dimension Change");
                pp.Start();
            }
            if (trackChangeOrigDimensions == null)
            {
                trackChangeOrigDimensions = new ArrayList();
            }

            // The clone must be taken before AnsweredBy and CurrentAnswer are set; otherwise orig
            // would already hold the new answer.
            Dimension orig = (Dimension)dimension.Clone();
            dimension.AnsweredBy = answeredBy;
            dimension.CurrentAnswer = answer;
            // The changed dimension itself is recorded, and DimensionChange may add more originals
            // to the same list while the flag is set.
            trackChangeOrigDimensions.Add(dimension);

            // While this flag is true, DimensionChange calls made during the change logic record
            // originals and mark the new dimension as Custom.
            this.inTrackChangeDimension = true;
            try
            {
                if (libraryobject != null)
                {
                    libraryobject.BeforeWindowDimensionChangeLogic(dimension, orig, this);
                }

                DimensionChangeLogic(dimension, orig);

                if (libraryobject != null)
                {
                    libraryobject.AfterWindowDimensionChangeLogic(dimension, orig, this);
                }
            }
            catch (Exception ex)
            {
                // If HandleError returns false, throw; rethrows and the cleanup below is skipped,
                // so the list and flag stay set.
                if (!clsPKError.HandleError(ex))
                {
                    throw;
                }
            }
            // After a completed or handled change, the list is emptied and dropped and the flag
            // reset. A nested tracked change made from inside DimensionChangeLogic also reaches
            // this point and resets both before the outer call does.
            if (trackChangeOrigDimensions != null)
            {
                trackChangeOrigDimensions.Clear();
            }
            trackChangeOrigDimensions = null;
            this.inTrackChangeDimension = false;
            if (pp != null)
            {
                pp.Stop();
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Track change of the supplied dimension
        /// </summary>
        /// <param name="dimension">Dimension</param>
        /// <param name="fvalue">Value</param>
        /// <param name="answeredBy">AnsweredBy property</param>
        public sealed override void TrackDimensionChange(Dimension dimension, float fvalue, AnsweredBy answeredBy)
        {
            // Follows the same sequence as the Answer overload, but sets Value instead of
            // CurrentAnswer.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window TrackDimensionChange");
            ParadigmPerformance pp = null;
            if (ppl != null)
            {
                pp = ppl.AddCounter("Window Dimension Change", "Window Dimension Change");
                pp.Start();
            }
            if (trackChangeOrigDimensions == null)
            {
                trackChangeOrigDimensions = new ArrayList();
            }

            // The clone is taken before Value is assigned, so orig keeps the old measurement.
            Dimension orig = (Dimension)dimension.Clone();
            dimension.AnsweredBy = answeredBy;
            dimension.Value = fvalue;
            trackChangeOrigDimensions.Add(dimension);

            this.inTrackChangeDimension = true;
            try
            {
                if (libraryobject != null)
                {
                    libraryobject.BeforeWindowDimensionChangeLogic(dimension, orig, this);
                }

                DimensionChangeLogic(dimension, orig);

                if (libraryobject != null)
                {
                    libraryobject.AfterWindowDimensionChangeLogic(dimension, orig, this);
                }
            }
            catch (Exception ex)
            {
                if (!clsPKError.HandleError(ex))
                {
                    throw;
                }
            }
            if (trackChangeOrigDimensions != null)
            {
                trackChangeOrigDimensions.Clear();
            }
            trackChangeOrigDimensions = null;
            this.inTrackChangeDimension = false;
            if (pp != null)
            {
                pp.Stop();
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);

        }

        /// <summary>
        /// Records anything only while a tracked dimension change is running. The original goes
        /// into the shared list, and the new dimension is marked Custom whatever its earlier
        /// AnsweredBy. Outside a tracked change it only writes trace entries.
        /// </summary>
        public sealed override void DimensionChange(Dimension orig, Dimension newdimension)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window DimensionChange");
            if (this.inTrackChangeDimension)
            {
                if (trackChangeOrigDimensions == null)
                {
                    trackChangeOrigDimensions = new ArrayList();
                }

                newdimension.AnsweredBy = AnsweredBy.Custom;
                trackChangeOrigDimensions.Add(orig);
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// An empty hook that receives the changed dimension and its pre-change clone; derived
        /// classes may override it. It runs between the library's Before and After hooks in
        /// TrackDimensionChange.
        /// </summary>
        public override void DimensionChangeLogic(Dimension dimension, Dimension tempdimension)
        {
        }


        #endregion


        #region Question changes

        /// <summary>
        /// A change whose original has DeletesGlass set deletes the glass, even outside a tracked
        /// change. Inside a tracked change, the new question takes the original's AnsweredBy,
        /// unlike DimensionChange, which forces Custom, and the original is recorded.
        /// </summary>
        public sealed override void QuestionChange(Question orig, Question newquestion)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window QuestionChange");
            if (orig.DeletesGlass)
            {
                DeleteGlass();
            }

            if (this.inTrackChangeQuestion)
            {
                if (trackChangeOrigQuestions == null)
                {
                    trackChangeOrigQuestions = new ArrayList();
                }

                newquestion.AnsweredBy = orig.AnsweredBy;
                trackChangeOrigQuestions.Add(orig);
            }

            WindowClassLibTraceHelper.EndDebugTrace(this);

        }

        /// <summary>
        /// Track change of the supplied question
        /// </summary>
        /// <param name="question">Question</param>
        /// <param name="answerValue">Multiple Choice Answer</param>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
        public sealed override void TrackQuestionChange(Question question, Answer answerValue)
        {
            // These overloads supply AnsweredBy.Custom and forward to the three-argument versions.
            this.TrackQuestionChange(question, answerValue, AnsweredBy.Custom);
        }

        /// <summary>
        /// Track change of the supplied question
        /// </summary>
        /// <param name="question">Question</param>
        /// <param name="floatValue">Floating Point value</param>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
        public sealed override void TrackQuestionChange(Question question, float floatValue)
        {
            this.TrackQuestionChange(question, floatValue, AnsweredBy.Custom);
        }

        /// <summary>
        /// Track change of the supplied question
        /// </summary>
        /// <param name="question">Question</param>
        /// <param name="stringValue">Alphanumeric Value</param>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter")]
        public sealed override void TrackQuestionChange(Question question, string stringValue)
        {
            this.TrackQuestionChange(question, stringValue, AnsweredBy.Custom);
        }

        /// <summary>
        /// Track change of the supplied question
        /// </summary>
        /// <param name="question">Question</param>
        /// <param name="answer">Selected Answer</param>
        /// <param name="answeredBy">AnsweredBy property</param>
        public sealed override void TrackQuestionChange(Question question, Answer answer, AnsweredBy answeredBy)
        {
            // Mirrors the dimension version: clone, set AnsweredBy and CurrentAnswer, record, set
            // inTrackChangeQuestion, then run the Before hook, QuestionChangeLogic and the After
            // hook. Here the clone, not the changed question, goes into the list.
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window TrackQuestionChange");
            ParadigmPerformance pp = null;
            if (ppl != null)
            {
                pp = ppl.AddCounter("Window Question Change", "Window Question Change");
                pp.Start();
            }
            if (trackChangeOrigQuestions == null)
            {
                trackChangeOrigQuestions = new System.Collections.ArrayList();
            }
            // Cloning before the assignments keeps the previous answer on orig for
            // QuestionChangeLogic and the hooks to compare against.
            Question orig = (Question)question.Clone();
            question.AnsweredBy = answeredBy;
            question.CurrentAnswer = answer;

            trackChangeOrigQuestions.Add(orig);
            // While set, QuestionChange calls raised during the logic copy AnsweredBy from the
            // original and record it.
            this.inTrackChangeQuestion = true;
            try
            {
                if (libraryobject != null)
                {
                    libraryobject.BeforeWindowQuestionChangeLogic(question, orig, this);
                }

                QuestionChangeLogic(question, orig);
                if (libraryobject != null)
                {
                    libraryobject.AfterWindowQuestionChangeLogic(question, orig, this);
                }
            }
            catch (Exception ex)
            {
                // If HandleError returns false, throw; rethrows and the cleanup below is skipped,
                // so inTrackChangeQuestion stays true.
                if (!clsPKError.HandleError(ex))
                {
                    throw;
                }
            }
            // The list and flag are reset after each completed or handled change, so originals do
            // not carry over to the next tracked change.
            if (trackChangeOrigQuestions != null)
            {
                trackChangeOrigQuestions.Clear();
            }
            trackChangeOrigQuestions = null;
            this.inTrackChangeQuestion = false;
            if (pp != null)
            {
                pp.Stop();
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        #endregion
    }
}
