/*
 * Computes the hash values a window uses to find which stored standard its current answers match,
 * and switches dimensions between free numeric entry and pick-from-list answers. The group hash
 * adds up value hashes of the dimensions, questions, sub-units, grille questions and wrapping
 * questions that one standard group names. The parameterless form tries each group in turn and
 * keeps the first hash that equals some standard's HashCode. Question edits go through
 * TrackQuestionChange, which clones the old question, applies the new value and runs library hooks
 * around QuestionChangeLogic while inTrackChangeQuestion and trackChangeOrigQuestions are set. The
 * other members expose the first mull on each side and pass best-fit pricing and attribute lookups
 * to odataaccess.
 */
using WeltaRia.Data;
using ZALDETIA.PKError;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.Windows;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Linq;

#region WeltaRia
namespace WeltaRia
{
    #region Window
    public partial class Window : AWindow
    {
        #region CalculateWindowStandardHashCode(Guid GroupID)


        /// <summary>
        /// Builds one hash for this window as seen by a single standard group: only items whose IDs
        /// the group lists add to it. Parts are combined with plain int addition, so the order of
        /// visiting does not change the result. For example, two listed dimensions hashing to 5 and
        /// 7 plus one listed question hashing to 3 give 15. A custom-mulled window always returns
        /// 0.
        /// </summary>
        public override int CalculateWindowStandardHashCode(Guid GroupID)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window CalculateWindowStandardHashCode");
            // Stays 0 when bCustomMulling is set, and also when no listed item has a value that
            // hashes to non-zero.
            int hashcode = 0;
            if (!bCustomMulling)
            {
                // The explicit cast throws if the group object is of another type. If the lookup
                // gives null, the first Contains call below throws as soon as a loop body runs.
                StandardGroupQuestions standardgroup = (StandardGroupQuestions)odataaccess.GetStandardGroup(GroupID);
                int subunitHashCode;

                // Dimensions count only when the group's Dimensions list holds their DimensionID.
                // Text-typed dimensions add 0 (see CalculateDimensionHashCode).
                foreach(Dimension dim in dimensions)
                {
                    if (standardgroup.Dimensions.Contains(dim.DimensionID))
                        hashcode += CalculateDimensionHashCode(dim);
                }

                // Every question in every question group is checked against the group's Questions
                // list by QuestionID.
                foreach (QuestionGroup oQG in questionGroups)
                {
                    foreach (Question oQ in oQG.Questions)
                    {
                        if (standardgroup.Questions.Contains(oQ.QuestionID))
                            hashcode += CalculateQuestionHashCode(oQ);
                    }
                }

                // Each sub-unit is hashed against the same standard group, and its result is added
                // to the running total.
                if (SubUnits != null && SubUnits.Count > 0)
                {
                    foreach (AWindow subUnit in SubUnits)
                    {
                        subunitHashCode = CalculateSubUnitHashCode(standardgroup, subUnit);
                        hashcode += subunitHashCode;
                    }
                }
                // Grille-app questions are matched by QuestionID against the entry in
                // GrilleAppQuestions whose ID equals grilleapp.GAI.
                if (grilleapp != null)
                {
                    foreach (Question questn in grilleapp.Questions)
                    {
                        foreach (StandardGrilleQuestion gridQ in standardgroup.GrilleAppQuestions)
                        {
                            // The inner loop stops at the first entry with the matching ID,
                            // whether or not that entry lists the question, so later entries with
                            // the same ID are never consulted.
                            if (gridQ.ID == grilleapp.GAI)
                            {
                                if (gridQ.Questions.Contains(questn.QuestionID))
                                {
                                    hashcode += CalculateQuestionHashCode(questn);
                                }
                                break;
                            }
                        }
                    }
                }

                // Glass questions are checked against the GrillePatternQuestions entry whose ID
                // equals Grillepattern.GPI. Their IDs are not compared directly; each one is first
                // mapped through grillepattern.Questions.
                if (Grillepattern != null)
                {
                    foreach (Glass oG in glass)
                    {
                        foreach (Question questn in oG.Questions)
                        {
                            foreach (StandardGrilleQuestion gridQ in standardgroup.GrillePatternQuestions)
                            {
                                if (gridQ.ID == Grillepattern.GPI)
                                {
                                    // Stays Guid.Empty when no pattern question has the same
                                    // BackendName. That glass question then adds nothing.
                                    Guid questionID = Guid.Empty;
                                    // get the questionID based on backendname between the 2 grillepattern

                                    foreach (Question gridQuestions in grillepattern.Questions)
                                    {
                                        // The first pattern question with an equal BackendName
                                        // gives the ID to look up in the standard entry. The hash
                                        // itself is still taken from the glass question's own
                                        // value.
                                        if (gridQuestions.BackendName == questn.BackendName)
                                        {
                                            questionID = gridQuestions.QuestionID;
                                            break;
                                        }
                                    }
                                    if (questionID != Guid.Empty)
                                    {
                                        if (gridQ.Questions.Contains(questionID))
                                        {
                                            hashcode += CalculateQuestionHashCode(questn);
                                        }
                                    }
                                    // As in the grille-app loop, only the first entry whose ID
                                    // matches is examined.
                                    break;
                                }
                            }
                        }
                    }
                }

                // Questions of the parent wrapping count when their IDs appear in the group's
                // WrapQuestions list.
                if (ParentWrapping != null)
                {
                    foreach (QuestionGroup oQG in ParentWrapping.QuestionGroups)
                    {
                        foreach (Question oQ in oQG.Questions)
                        {
                            if (standardgroup.WrapQuestions.Contains(oQ.QuestionID))
                                hashcode += CalculateQuestionHashCode(oQ);
                        }
                    }
                }
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
            return hashcode;
        }
        #endregion


        #region CalculateWindowStandardHashCode()
        /// <summary>
        /// Picks the group hash that matches a known standard. Each group ID from standards is
        /// hashed with the overload above and compared against the HashCode of every standard in
        /// the list, not only that group's own. The first match ends both loops and is returned. If
        /// nothing matches, or the window is custom-mulled, or standards is null, the result is 0.
        /// </summary>
        public override int CalculateWindowStandardHashCode()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window CalculateWindowStandardHashCode");
            int hashcode = 0;
            if (!bCustomMulling && standards != null)
            {
                List<Guid> groupIds = standards.GetGroupIDs();
                // Lets the outer loop stop once the inner loop over standards has found a match.
                bool found = false;
                foreach (Guid guid in groupIds)
                {
                    // A full recalculation over dimensions, questions, sub-units and grilles is
                    // done for each group until one matches, so the cost grows with the number of
                    // groups tried.
                    int groupHash = CalculateWindowStandardHashCode(guid);

                    foreach (Standard standard in standards)
                    {
                        if (standard.HashCode == groupHash)
                        {
                            hashcode = groupHash;
                            found = true;
                            break;
                        }
                    }

                    if (found)
                        break;
                }
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
            return hashcode;
        }
        #endregion

        #region CalculateHashCode(GrilleBar gb)
        /// <summary>
        /// Adds the string-form hashes of a grille bar's length, radius and draw start and end
        /// coordinates. Each value is turned to text first, so values that print the same hash the
        /// same.
        /// </summary>
        private int CalculateHashCode(GrilleBar gb)
        {
            int hashcode = 0;
            hashcode += gb.Length.ToString().GetHashCode();
            hashcode += gb.Radius.ToString().GetHashCode();
            hashcode += gb.DrawEndX.ToString().GetHashCode();
            hashcode += gb.DrawEndY.ToString().GetHashCode();
            hashcode += gb.DrawStartX.ToString().GetHashCode();
            hashcode += gb.DrawStartY.ToString().GetHashCode();

            return hashcode;
        }
        #endregion

        #region CalculateQuestionHashCode(Question oQ)
        /// <summary>
        /// Hashes the value that belongs to the question's type: the selected answer's FloatValue
        /// or StringValue for multi-choice questions, CurrentFloatValue or CurrentStringValue for
        /// free entry. A missing answer or null text gives 0, and so does any other question type.
        /// </summary>
        private int CalculateQuestionHashCode(Question oQ)
        {
            int hashcode = 0;
            switch (oQ.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    if (oQ.CurrentAnswer != null)
                    {
                        hashcode = oQ.CurrentAnswer.FloatValue.GetHashCode();
                    }
                    break;
                case QuestionTypes.MultiChoiceText:
                    if (oQ.CurrentAnswer != null && oQ.CurrentAnswer.StringValue != null)
                    {
                        hashcode = oQ.CurrentAnswer.StringValue.GetHashCode();
                    }
                    break;
                case QuestionTypes.FreeNumeric:
                    // FreeNumeric has no null check because CurrentFloatValue is read as a float.
                    // A value of 0 gives float 0's hash, which is 0.
                    hashcode = oQ.CurrentFloatValue.GetHashCode();
                    break;
                case QuestionTypes.FreeText:
                    if (oQ.CurrentStringValue != null)
                    {
                        hashcode = oQ.CurrentStringValue.GetHashCode();
                    }
                    break;
            }
            return hashcode;
        }
        /// <summary>
        /// Appends the question's value text to the passed name string and hashes the whole
        /// concatenation, so the same answer under different parents gives a different hash. For
        /// example, names "A" and a FreeNumeric value 24.5 hash the string "A24.5". Float text
        /// comes from ToString, which follows the current culture's decimal separator. When nothing
        /// is appended, the hash of the names alone is returned.
        /// </summary>
        private int CalculateQuestionHashCode(Question oQ, string ParentSubUnitNames)
        {
            switch (oQ.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                    if (oQ.CurrentAnswer != null)
                    {
                        ParentSubUnitNames += oQ.CurrentAnswer.FloatValue.ToString();
                    }
                    break;
                case QuestionTypes.MultiChoiceText:
                    if (oQ.CurrentAnswer != null && oQ.CurrentAnswer.StringValue != null)
                    {
                        ParentSubUnitNames += oQ.CurrentAnswer.StringValue;
                    }
                    break;
                case QuestionTypes.FreeNumeric:
                    ParentSubUnitNames += oQ.CurrentFloatValue.ToString();
                    break;
                case QuestionTypes.FreeText:
                    if (oQ.CurrentStringValue != null)
                    {
                        ParentSubUnitNames += oQ.CurrentStringValue;
                    }
                    break;
            }
            return ParentSubUnitNames.GetHashCode();
        }
        #endregion

        #region CalculateDimensionHashCode(Dimension oD)

        /// <summary>
        /// Only numeric dimensions contribute: the selected answer's FloatValue for
        /// MultiChoiceNumeric, and Value for FreeNumeric. Text types, a null dimension or a missing
        /// answer give 0.
        /// </summary>
        private int CalculateDimensionHashCode(Dimension oD)
        {
            int hashcode = 0;
            if (oD != null)
            {
                switch (oD.QuestionType)
                {
                    case QuestionTypes.MultiChoiceText:
                    case QuestionTypes.FreeText:
                        break;
                    case QuestionTypes.MultiChoiceNumeric:
                        if (oD.CurrentAnswer != null)
                        {
                            hashcode = oD.CurrentAnswer.FloatValue.GetHashCode();
                        }
                        break;
                    case QuestionTypes.FreeNumeric:
                        hashcode = oD.Value.GetHashCode();
                        break;
                }                
            }
            return hashcode;
        }

        /// <summary>
        /// Same type rules as the overload above, but the value text is appended to the names and
        /// the concatenation is hashed. A null dimension or a text type therefore returns the hash
        /// of the names alone, not 0.
        /// </summary>
        private int CalculateDimensionHashCode(Dimension oD, string ParentSubnUnitNames)
        {
            if (oD != null)
            {
                switch (oD.QuestionType)
                {
                    case QuestionTypes.MultiChoiceText:
                    case QuestionTypes.FreeText:
                        break;
                    case QuestionTypes.MultiChoiceNumeric:
                        if (oD.CurrentAnswer != null)
                        {
                            ParentSubnUnitNames += oD.CurrentAnswer.FloatValue.ToString();
                        }
                        break;
                    case QuestionTypes.FreeNumeric:
                        ParentSubnUnitNames += oD.Value.ToString();
                        break;
                }                
            }
            return ParentSubnUnitNames.GetHashCode();
        }

        #endregion

        /// <summary>
        /// Replays the current value of the first question in the first group through the typed
        /// TrackQuestionChange overloads, so change logic runs without the value being changed.
        /// Nothing happens when either list is empty.
        /// </summary>
        public sealed override void TrackQuestionChange()
        {
            if (questionGroups.Count > 0 && questionGroups[0].Questions.Count > 0)
            {
                Question question = questionGroups[0].Questions[0];
                if (question != null)
                {
                    // The overloads set question.AnsweredBy, and the hooks they call may change
                    // it. It is saved here and written back after the switch so this replay leaves
                    // it as it was.
                    AnsweredBy origansweredBy = question.AnsweredBy;
                    switch (question.QuestionType)
                    {
                        case QuestionTypes.FreeNumeric:
                            TrackQuestionChange(question, question.CurrentFloatValue, question.AnsweredBy);
                            break;
                        case QuestionTypes.FreeText:
                            TrackQuestionChange(question, question.CurrentStringValue, question.AnsweredBy);
                            break;
                        case QuestionTypes.MultiChoiceNumeric:
                        case QuestionTypes.MultiChoiceText:
                            {
                                // A multi-choice question without a selection is tracked with its
                                // first answer. If it has no answers, nothing is tracked.
                                if (question.CurrentAnswer == null)
                                {
                                    if (question.Answers.Count > 0)
                                        TrackQuestionChange(question, question.Answers[0], question.AnsweredBy);
                                }
                                else
                                {
                                    TrackQuestionChange(question, question.CurrentAnswer, question.AnsweredBy);
                                }
                            }
                            break;
                    }
                    question.AnsweredBy = origansweredBy;
                }
            }
        }

        /// <summary>
        /// Applies a new text value and runs the change pipeline: an optional performance counter,
        /// a clone of the question taken before the change, the library's before-hook,
        /// QuestionChangeLogic, then the after-hook. Both hooks and QuestionChangeLogic receive the
        /// changed question together with its clone, so they can compare old and new state.
        /// </summary>
        public sealed override void TrackQuestionChange(Question question, string stringvalue, AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window TrackQuestionChange");
            #region PPL Performance settings

            ZALDETIA.CommonLibrary.ParadigmPerformance pp = null;
            if (ppl != null)
            {
                pp = ppl.AddCounter("Window Question Change", "Window Question Change");
                pp.Start();
            }
            #endregion

            // The list is created on first use and holds the pre-change clones while change logic
            // runs.
            if (trackChangeOrigQuestions == null)
                trackChangeOrigQuestions = new ArrayList();

            // The clone must be taken before the two assignments below; otherwise origQuestion
            // would already hold the new value.
            Question origQuestion = (Question)question.Clone();
            question.AnsweredBy = answeredBy;
            question.CurrentStringValue = stringvalue;

            trackChangeOrigQuestions.Add(origQuestion);
            // Stays true while the hooks and QuestionChangeLogic run, and is cleared again after
            // the try block.
            inTrackChangeQuestion = true;

            #region Library Logic
            try
            {
                if (libraryobject != null)
                {
                    libraryobject.BeforeWindowQuestionChangeLogic(question, origQuestion, this);
                }

                QuestionChangeLogic(question, origQuestion);

                if (libraryobject != null)
                {
                    libraryobject.AfterWindowQuestionChangeLogic(question, origQuestion, this);
                }
            }
            catch (Exception Ex)
            {
                // When HandleError returns true, the exception is absorbed and the reset below
                // still runs. When it returns false, the exception is rethrown, and the reset is
                // skipped because it is not in a finally block.
                if (!clsPKError.HandleError(Ex)) 
                { 
                    throw; // rethrow to prevent setting of HandleError.
                }
            }
            #endregion

            // A nested TrackQuestionChange started from inside the hooks sets this field to null
            // on its way out, so the null check is needed before Clear in the outer call.
            if (trackChangeOrigQuestions != null)
                trackChangeOrigQuestions.Clear();
            trackChangeOrigQuestions = null;
            inTrackChangeQuestion = false;

            #region PPL Performance settings
            if (pp != null)
            {
                pp.Stop();
            }
            #endregion
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// Exposes the first entry of leftmulls. The getter returns null when the list is null or
        /// empty. Assigning null removes the first entry. Assigning a mull replaces the first
        /// entry, or adds it when the list is empty. Assigning null to an empty list changes
        /// nothing.
        /// </summary>
        public override Mull LeftMull
        {
            get
            {
                if (leftmulls != null && leftmulls.Count > 0)
                {
                    return leftmulls[0];
                }
                return null;
            }
            set
            {
                if (leftmulls.Count > 0)
                {
                    if (value == null)
                    {
                        leftmulls.RemoveAt(0);
                    }
                    else
                    {
                        // Removing and then inserting at index 0 leaves the other entries in
                        // place, with the same net effect as the index assignment used by the
                        // other sides.
                        leftmulls.RemoveAt(0);
                        leftmulls.Insert(0, value);
                    }
                }
                else
                {
                    if (value != null)
                    {
                        int index = leftmulls.Add(value);
                        Mull oMull = leftmulls[index];
                    }
                }
            }
        }

        /// <summary>
        /// Same first-entry rules as LeftMull, applied to rightmulls.
        /// </summary>
        public override Mull RightMull
        {
            get
            {
                if (rightmulls != null && rightmulls.Count > 0)
                {
                    return rightmulls[0];
                }
                return null;
            }
            set
            {
                if (rightmulls.Count > 0)
                {
                    if (value == null)
                    {
                        rightmulls.RemoveAt(0);
                    }
                    else
                    {
                        rightmulls[0] = value;
                    }
                }
                else
                {
                    if (value != null)
                    {
                        rightmulls.Add(value);
                    }
                }
            }
        }

        /// <summary>
        /// Same first-entry rules as LeftMull, applied to topmulls.
        /// </summary>
        public override Mull TopMull
        {
            get
            {
                if (topmulls != null && topmulls.Count > 0)
                {
                    return topmulls[0];
                }
                return null;
            }
            set
            {
                if (topmulls.Count > 0)
                {
                    if (value == null)
                    {
                        topmulls.RemoveAt(0);
                    }
                    else
                    {
                        topmulls[0] = value;
                    }
                }
                else
                {
                    if (value != null)
                    {
                        topmulls.Add(value);
                    }
                }
            }
        }

        /// <summary>
        /// Same first-entry rules as LeftMull, applied to bottommulls.
        /// </summary>
        public override Mull BottomMull
        {
            get
            {
                if (bottommulls != null && bottommulls.Count > 0)
                {
                    return bottommulls[0];
                }
                return null;
            }
            set
            {
                if (bottommulls.Count > 0)
                {
                    if (value == null)
                    {
                        bottommulls.RemoveAt(0);
                    }
                    else
                    {
                        bottommulls[0] = value;
                    }
                }
                else
                {
                    if (value != null)
                    {
                        bottommulls.Add(value);
                    }
                }
            }
        }

        /// <summary>
        /// Turns visible dimensions that have an answer list into MultiChoiceNumeric questions and
        /// selects the answer whose FloatValue exactly equals the typed Value. For example, Value
        /// 36 with answers 24, 36 and 48 selects 36 as answered by the user. A value of 37 matches
        /// none, so Value is reset to 0 and AnsweredBy to Unknown. Hidden dimensions and dimensions
        /// without answers are left as they are.
        /// </summary>
        public override void CustomToStandard()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window CustomToStandard");
            #region PPL Performance settings

            ZALDETIA.CommonLibrary.ParadigmPerformance pp = null;
            if (ppl != null)
            {
                pp = ppl.AddCounter("Window Custom To Standard", "Window Custom To Standard");
                pp.Start();
            }
            #endregion

            bool matchedDimensions = false;
            foreach(Dimension dim in dimensions)
            {
                if (dim.Visible)
                {
                    if (dim.Answers.Count > 0)
                    {
                        dim.QuestionType = QuestionTypes.MultiChoiceNumeric;
                        // Reset for each dimension, so a match on an earlier dimension cannot stop
                        // a later one from being cleared.
                        matchedDimensions = false;
                        foreach (Answer oA in dim.Answers)
                        {
                            // Exact float equality: 36.0001 does not match an answer of 36.
                            if (dim.Value == oA.FloatValue)
                            {
                                dim.SetCurrentAnswerAndAnsweredBy(oA, AnsweredBy.User);
                                matchedDimensions = true;
                                break;
                            }
                        }
                        if (!matchedDimensions)
                        {
                            dim.Value = 0;
                            dim.AnsweredBy = AnsweredBy.Unknown;
                        }
                    }
                }
            }
            #region PPL Performance settings
            if (pp != null)
            {
                pp.Stop();
            }
            #endregion
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        /// <summary>
        /// The reverse of CustomToStandard for visible dimensions: each becomes FreeNumeric, Value
        /// takes the selected answer's FloatValue if there is one, and the selection is cleared
        /// with AnsweredBy set to Unknown. A dimension without a selection keeps its previous
        /// Value. A round trip of 36 through CustomToStandard and back returns 36.
        /// </summary>
        public override void StandardToCustom()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window StandardToCustom");
            #region PPL Performance settings

            ZALDETIA.CommonLibrary.ParadigmPerformance pp = null;
            if (ppl != null)
            {
                pp = ppl.AddCounter("Standard To Custom", "Standard To Custom");
                pp.Start();
            }
            #endregion

            foreach(Dimension dim in Dimensions)
            {
                if (dim.Visible)
                {
                    dim.QuestionType = QuestionTypes.FreeNumeric;
                    if (dim.CurrentAnswer != null)
                    {
                        dim.Value = dim.CurrentAnswer.FloatValue;
                    }
                    dim.SetCurrentAnswerAndAnsweredBy(null, AnsweredBy.Unknown);
                }
            }
            #region PPL Performance settings
            if (pp != null)
            {
                pp.Stop();
            }
            #endregion
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }
        /// <summary>
        /// Float counterpart of the string overload above: it clones the question, sets
        /// CurrentFloatValue and AnsweredBy, then runs the before-hook, QuestionChangeLogic and the
        /// after-hook. It has the same handling of the list, the flag and errors.
        /// </summary>
        public sealed override void TrackQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "Window StandardToCustom");
            #region PPL Performance settings

            ZALDETIA.CommonLibrary.ParadigmPerformance pp = null;
            if (ppl != null)
            {
                pp = ppl.AddCounter("Window Question Change", "Window Question Change");
                pp.Start();
            }
            #endregion

            if (trackChangeOrigQuestions == null)
                trackChangeOrigQuestions = new ArrayList();

            // Taken before the new float is stored, so the hooks see the old value in
            // origQuestion.
            Question origQuestion = (Question)question.Clone();
            question.AnsweredBy = answeredBy;
            question.CurrentFloatValue = floatvalue;
            trackChangeOrigQuestions.Add(origQuestion);
            inTrackChangeQuestion = true;


            #region Library Logic
            try
            {
                if (libraryobject != null)
                {
                    libraryobject.BeforeWindowQuestionChangeLogic(question, origQuestion, this);
                }

                QuestionChangeLogic(question, origQuestion);

                if (libraryobject != null)
                {
                    libraryobject.AfterWindowQuestionChangeLogic(question, origQuestion, this);
                }
            }
            catch (Exception Ex)
            {
                if (!clsPKError.HandleError(Ex)) 
                { 
                    throw; // rethrow to prevent setting of HandleError.
                }
            }
            #endregion

            if (trackChangeOrigQuestions != null)
                trackChangeOrigQuestions.Clear();
            trackChangeOrigQuestions = null;
            inTrackChangeQuestion = false;
            #region PPL Performance settings
            if (pp != null)
            {
                pp.Stop();
            }
            #endregion
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        public override void AfterStandardApplied(Standard standard)
        {
        }

        /// <summary>
        /// Reads a global setting by name straight from the data-access object.
        /// </summary>
        public sealed override float GetGlobalSystemSetting(string Name)
        {
            return odataaccess.GetGlobalSystemSetting(Name);
        }

        #region LookupDimBestFit
        /// <summary>
        /// The best-fit price lookups below all call odataaccess. Overloads without a price book
        /// pass 0. Overloads with a business segment call the seven-argument form. Integer codes
        /// are turned into their decimal text, so code 12 and group 3 are looked up as "12" and
        /// "3".
        /// </summary>
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
        }
        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
        }






        /// <summary>
        /// This group takes a RoundFirst argument and makes the same data-access calls as the float
        /// overloads above.
        /// </summary>
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
        }
        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
        }




        /// <summary>
        /// Width and height given as text are passed on unparsed to the string form of the lookup.
        /// </summary>
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
        }
        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
        }




        /// <summary>
        /// Text-dimension overloads without a RoundFirst argument, with the same price-book and
        /// segment forwarding rules.
        /// </summary>
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
        }
        public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);
        }

        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, 0);
        }
        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
        }
        public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
        {
            return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
        }
        #endregion LookupDimBestFit


        #region LookupAttrDimBestFit
        /// <summary>
        /// The attribute lookups call LookupDimAttrBestFit with no price book. Only the
        /// business-segment variants add a sixth argument, and integer code and group are turned
        /// into text as in the pricing overloads.
        /// </summary>
        public override String LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode);
        }
        public override String LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, bizSegment);
        }
        public override String LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);
        }
        public override String LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, bizSegment);
        }


        /// <summary>
        /// Float-dimension attribute lookups without a RoundFirst argument.
        /// </summary>
        public override String LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode);
        }
        public override String LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, bizSegment);
        }
        public override String LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);
        }
        public override String LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, bizSegment);
        }
        /// <summary>
        /// Text-dimension attribute lookups; width and height are passed through as strings.
        /// </summary>
        public override String LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode);
        }
        public override String LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, bizSegment);
        }
        public override String LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);
        }
        public override String LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, bizSegment);
        }


        /// <summary>
        /// Text-dimension attribute lookups without a RoundFirst argument.
        /// </summary>
        public override String LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode);
        }
        public override String LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, bizSegment);
        }
        public override String LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);
        }
        public override String LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {
            return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, bizSegment);
        }
        #endregion LookupAttrDimBestFit

        /// <summary>
        /// Orders question groups and dimensions by backend name, then asks the sub-unit list to
        /// sort itself. The sub-unit field is cast to WindowList, so any other list type throws
        /// InvalidCastException at that point.
        /// </summary>
        public sealed override void SortMe()
        {
            QuestionGroups.Sort(new QuestionGroupComparerByBackendName());
            Dimensions.Sort(new DimensionComparerByBackendName());
            ((WindowList)m_SubUnits).SortMe();
        }


        /// <summary>
        /// Wraps m_bApplyImageQuestionVisible. The setter writes the field only when the value
        /// differs and has no other effect.
        /// </summary>
        public sealed override bool ApplyImageQuestionVisible
        {
            get => m_bApplyImageQuestionVisible;

            set
            {
                if (m_bApplyImageQuestionVisible != value)
                {
                    m_bApplyImageQuestionVisible = value;
                }
            }
        }
    }
    #endregion
}
#endregion
