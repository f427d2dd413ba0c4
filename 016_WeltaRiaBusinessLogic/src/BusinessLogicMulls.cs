using System;
using System.Collections;
using System.Collections.Generic;
using WeltaRia.BusinessLogic.Resources;
using ZALDETIA.CommonLibrary;
using WeltaRia.CommonQAManagement;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// The mull questions of the configurator for a selection of mulls: what the selected mulls have
    /// in common (type, option, value, mirroring, extensible questions) and how an answer is applied
    /// to all of them. The per-mull rules (allowed types, options and values, validation, tracking,
    /// mirroring) are MullHelper's; this class works over the helpers of the selected mulls.
    /// </summary>
    public static class BusinessLogicMulls
    {
        /// <summary>The value GetCommonMullAnswers gives for the custom value when the mulls' custom values differ.</summary>
        public const float CUSTOM_VALUES_DIFFER = -666.666f;

        /// <summary>The answer ID that stands for "custom value" among the mull value answers (the same ID the data uses).</summary>
        public static readonly Guid CUSTOMMULLVALUE_ANSWER_ID = BusinessLogicQandA.IS_CUSTOM_MULL_VALUE_ANSWER;

        public static string ANSWERS_DIFFER { get { return Strings.AnswersDiffer; } }
        public static string CUSTOMMULLVALUE_ANSWER_DISPNAME { get { return Strings.CustomMullValueAnswerDispName; } }
        public static string MIRROR_YES_DISPLAYNAME { get { return Strings.Yes; } }
        public static string MIRROR_NO_DISPLAYNAME { get { return Strings.No; } }

        /// <summary>The question text of the mirror question.</summary>
        public const string MIRROR_QUESTION_DISPLAYNAME = "Mirror Mull";

        /// <summary>The IDs of the fixed mull questions' rows in the mull panel (165's MullControlB tells them apart by these).</summary>
        public static readonly Guid MULLTYPE_QUESTION_ID = new Guid("0B9E4C61-2A47-4E0B-9C1D-6F1B0E3A7101");
        public static readonly Guid MULLOPTION_QUESTION_ID = new Guid("0B9E4C61-2A47-4E0B-9C1D-6F1B0E3A7102");
        public static readonly Guid MULLVALUE_QUESTION_ID = new Guid("0B9E4C61-2A47-4E0B-9C1D-6F1B0E3A7103");
        public static readonly Guid CUSTOMMULLVALUE_QUESTION_ID = new Guid("0B9E4C61-2A47-4E0B-9C1D-6F1B0E3A7104");
        public static readonly Guid MULLMIRROR_QUESTION_ID = new Guid("0B9E4C61-2A47-4E0B-9C1D-6F1B0E3A7105");

        /// <summary>
        /// The library's alternate value and additional attributes of a mull question over the mulls (of their
        /// mull value when question is null), as BusinessLogicWrapping gives them for wrapping; empty when the
        /// configuration turns alternate values off (as BusinessLogicQandA's mull alternate attribute), so the
        /// property list shows the attribute itself.
        /// </summary>
        public static string GetAlternateAttributes(ExtensibleMullQuestion question, string attribute, MullList mulls, out AdditionalAttribute[] attributes, AWindowGroup windowGroup, ParadigmPlusAppConfig config)
        {
            attributes = null;
            if (!config.AlternateValuesEnabled) return string.Empty;
            if (question == null) return windowGroup.LibraryObject.GetMullCommonValueAttributeValue(attribute, mulls);
            attributes = windowGroup.LibraryObject.GetMullCommonQuestionAdditionalAttributes(mulls, question);
            return windowGroup.LibraryObject.GetMullCommonQuestionAttributeValue(attribute, mulls, question);
        }

        #region Helpers and validation

        public static MullHelper[] CreateMullHelpers(MullList mulls, AWindowset newWindowset, AWindowGroup windowGroup)
        {
            if (mulls == null) return new MullHelper[0];
            MullHelper[] helpers = new MullHelper[mulls.Count];
            for (int i = 0; i < mulls.Count; i++)
            {
                helpers[i] = new MullHelper(mulls[i], windowGroup, newWindowset);
            }
            return helpers;
        }

        /// <summary>
        /// Brings every mull's type, option and value back within what it allows. Returns true when
        /// all were valid already. With fireLibraryEvents the library's change hooks run for each repair.
        /// </summary>
        public static bool ValidateMulls(bool fireLibraryEvents, AWindowGroup windowGroup, MullHelper[] helpers, AnsweredBy answeredBy)
        {
            bool allValid = true;
            foreach (MullHelper helper in helpers)
            {
                allValid &= helper.EnsureValid(!fireLibraryEvents, answeredBy);
            }
            return allValid;
        }

        /// <summary>True when every mull is locked (an empty selection counts as locked).</summary>
        public static bool CalculateAllLock(MullList mulls, bool ignoreStacking, MullHelper[] helpers)
        {
            foreach (MullHelper helper in helpers)
            {
                if (!helper.IsMullLocked(ignoreStacking)) return false;
            }
            return true;
        }

        public static bool CalculateAllLock(MullList mulls, AWindowGroup windowGroup, bool ignoreStacking)
        {
            foreach (Mull mull in mulls)
            {
                if (!MullHelper.IsMullLocked(mull, windowGroup, ignoreStacking)) return false;
            }
            return true;
        }

        /// <summary>
        /// True when, for every windowset holding one of the mulls, all of that windowset's mulls
        /// are among them.
        /// </summary>
        public static bool AllMullsInWindowsetSelected(MullList mulls, AWindowGroup windowGroup)
        {
            List<AWindowset> windowsets = new List<AWindowset>();
            foreach (Mull mull in mulls)
            {
                foreach (AWindowset windowset in windowGroup.GetWindowsetsContainingMull(mull))
                {
                    if (!windowsets.Contains(windowset)) windowsets.Add(windowset);
                }
            }
            if (windowGroup.mulls == null) return true;
            foreach (Mull other in windowGroup.mulls)
            {
                if (mulls[other.MullID] != null) continue;
                foreach (AWindowset windowset in windowGroup.GetWindowsetsContainingMull(other))
                {
                    if (windowsets.Contains(windowset)) return false;
                }
            }
            return true;
        }

        #endregion

        #region What the mulls have in common

        /// <summary>
        /// The mull types every mull allows (in the first mull's order), and the type they all have;
        /// (MullTypes)(-1) when their types differ or there are no mulls.
        /// </summary>
        public static MullTypes GetMullType(out MullTypeList types, MullHelper[] helpers)
        {
            types = new MullTypeList();
            if (helpers.Length == 0) return (MullTypes)(-1);
            types.AddRange(helpers[0].GetAllowedMullTypes());
            MullTypes common = helpers[0].Mull.MullType;
            for (int i = 1; i < helpers.Length; i++)
            {
                MullTypeList allowed = helpers[i].GetAllowedMullTypes();
                types.RemoveAll(t => !allowed.Contains(t));
                if (helpers[i].Mull.MullType != common) common = (MullTypes)(-1);
            }
            return common;
        }

        /// <summary>
        /// The mull options every mull allows (instances of the first mull's list, matched by ID)
        /// and the one they all have selected (null when they differ). Options are asked only under
        /// the extended mull structure, for a shared type other than AlignedWith, and when there is
        /// at least one option; the result says whether the question is asked.
        /// </summary>
        public static bool AddMullOptions(out MullOption commonOption, out List<MullOption> options, MullTypes commonType, MullHelper[] helpers, ParadigmPlusAppConfig config)
        {
            commonOption = null;
            options = new List<MullOption>();
            if (!config.UseExtendedMullDatabaseStructure || helpers.Length == 0 || commonType < 0 || commonType == MullTypes.AlignedWith)
            {
                return false;
            }

            options.AddRange(helpers[0].GetAllowedMullOptions());
            for (int i = 1; i < helpers.Length; i++)
            {
                List<MullOption> allowed = helpers[i].GetAllowedMullOptions();
                options.RemoveAll(o => !allowed.Exists(a => a.MullID == o.MullID));
            }

            MullOption first = helpers[0].Mull.SelectedMullOption;
            bool same = first != null;
            for (int i = 1; same && i < helpers.Length; i++)
            {
                MullOption other = helpers[i].Mull.SelectedMullOption;
                same = other != null && other.MullID == first.MullID;
            }
            if (same)
            {
                commonOption = options.Find(o => o.MullID == first.MullID);
            }
            return options.Count > 0;
        }

        /// <summary>
        /// The standard values every mull allows (the first mull's answers that each other mull
        /// also offers, by backend name), the value they all have (null when they differ or any is
        /// custom), whether all are custom, and their common custom value (CUSTOM_VALUES_DIFFER when
        /// those differ).
        /// </summary>
        public static AnswerList GetCommonMullAnswers(MullList mulls, out bool allCustom, out MullAnswer commonAnswer, out float commonCustomValue, MullHelper[] helpers)
        {
            AnswerList answers = new AnswerList();
            allCustom = false;
            commonAnswer = null;
            commonCustomValue = CUSTOM_VALUES_DIFFER;
            if (helpers.Length == 0) return answers;

            foreach (Answer answer in helpers[0].GetAllowedValueAnswers())
            {
                bool inAll = true;
                for (int i = 1; inAll && i < helpers.Length; i++)
                {
                    inAll = FindSameAnswer(helpers[i].GetAllowedValueAnswers(), answer) != null;
                }
                if (inAll) answers.Add(answer);
            }

            allCustom = true;
            foreach (MullHelper helper in helpers)
            {
                allCustom &= helper.Mull.IsCustom || helper.Mull.CurrentAnswer == null;
            }

            if (allCustom)
            {
                commonCustomValue = helpers[0].Mull.Value;
                for (int i = 1; i < helpers.Length; i++)
                {
                    if (helpers[i].Mull.Value != commonCustomValue)
                    {
                        commonCustomValue = CUSTOM_VALUES_DIFFER;
                        break;
                    }
                }
            }
            else
            {
                Answer firstAnswer = helpers[0].Mull.IsCustom ? null : helpers[0].Mull.CurrentAnswer;
                bool same = firstAnswer != null;
                for (int i = 1; same && i < helpers.Length; i++)
                {
                    Answer other = helpers[i].Mull.IsCustom ? null : helpers[i].Mull.CurrentAnswer;
                    same = other != null && (other.ID == firstAnswer.ID || other.BackendName == firstAnswer.BackendName);
                }
                if (same)
                {
                    commonAnswer = FindSameAnswer(answers, firstAnswer) as MullAnswer;
                }
            }
            return answers;
        }

        private static Answer FindSameAnswer(AnswerList answers, Answer answer)
        {
            foreach (Answer candidate in answers)
            {
                if (candidate.ID == answer.ID || candidate.BackendName == answer.BackendName)
                {
                    return candidate;
                }
            }
            return null;
        }

        /// <summary>
        /// Whether the mirror question is asked (some mull has a mirrored partner whose windowset
        /// shows the question), the mulls' common mirror answer (AnswersDiffer when they differ), and
        /// whether it is locked because a windowset always mirrors.
        /// </summary>
        public static bool AddMirrorMullQuestion(out CommonMirrorAnswer answer, out bool forceLock, MullHelper[] helpers)
        {
            answer = CommonMirrorAnswer.NotSet;
            forceLock = false;
            bool visible = false;
            foreach (MullHelper helper in helpers)
            {
                bool alwaysMirror;
                bool mirrorVisible;
                bool mirrored = helper.GetMirrorSettings(out alwaysMirror, out mirrorVisible);
                visible |= mirrorVisible;
                forceLock |= alwaysMirror;
                CommonMirrorAnswer mullAnswer = mirrored ? CommonMirrorAnswer.Yes : CommonMirrorAnswer.No;
                if (answer == CommonMirrorAnswer.NotSet)
                {
                    answer = mullAnswer;
                }
                else if (answer != mullAnswer)
                {
                    answer = CommonMirrorAnswer.AnswersDiffer;
                }
            }
            return visible;
        }

        /// <summary>
        /// The extensible questions (of the selected options) that every mull has, matched by
        /// backend name, as the first mull's questions; visibleOnly leaves out questions hidden on
        /// any mull. When questionToMulls is given it receives, for each common question, every
        /// mull with its own question of that name.
        /// </summary>
        public static ExtensibleMullQuestionList GetCommonQuestionsForExtensibleMulls(MullList mulls, bool visibleOnly,
            Dictionary<ExtensibleMullQuestion, AffectedMullQuestionList> questionToMulls, AWindowGroup windowGroup)
        {
            ExtensibleMullQuestionList common = new ExtensibleMullQuestionList();
            if (mulls == null || mulls.Count == 0) return common;

            foreach (ExtensibleMullQuestion question in mulls[0].QuestionsForSelectedOption)
            {
                if (visibleOnly && !question.Visible) continue;
                AffectedMullQuestionList affected = new AffectedMullQuestionList();
                affected.Add(new AffectedMullQuestion(mulls[0], question));
                bool inAll = true;
                for (int i = 1; inAll && i < mulls.Count; i++)
                {
                    ExtensibleMullQuestion other = FindQuestionByBackendName(mulls[i].QuestionsForSelectedOption, question.BackendName);
                    inAll = other != null && (!visibleOnly || other.Visible);
                    if (inAll) affected.Add(new AffectedMullQuestion(mulls[i], other));
                }
                if (inAll)
                {
                    common.Add(question);
                    if (questionToMulls != null) questionToMulls[question] = affected;
                }
            }
            return common;
        }

        private static ExtensibleMullQuestion FindQuestionByBackendName(ExtensibleMullQuestionList questions, string backendName)
        {
            foreach (ExtensibleMullQuestion question in questions)
            {
                if (question.BackendName == backendName) return question;
            }
            return null;
        }

        #endregion

        #region Display names

        /// <summary>The name a mull type is shown by; "answers differ" for no common type.</summary>
        public static string GetDisplayName(MullTypes mullType, ParadigmPlusAppConfig config)
        {
            switch (mullType)
            {
                case MullTypes.FactoryMull:
                    return "Factory Mull";
                case MullTypes.FieldMull:
                    return "Field Mull";
                case MullTypes.CommonFrame:
                    return "Common Frame";
                case MullTypes.AlignedWith:
                    return "Aligned With";
                default:
                    return mullType < 0 ? ANSWERS_DIFFER : mullType.ToString();
            }
        }

        /// <summary>
        /// The names of the mull value question and of its custom value question: a vertical mull
        /// is sized by its width, a horizontal one by its height.
        /// </summary>
        public static void GetQuestionNames(MullOrientations orientation, out string valueQuestionName, out string customValueQuestionName, ParadigmPlusAppConfig config)
        {
            valueQuestionName = orientation == MullOrientations.Horizontal ? config.MullHeightQuestionName : config.MullWidthQuestionName;
            customValueQuestionName = valueQuestionName + " " + CUSTOMMULLVALUE_ANSWER_DISPNAME;
        }

        public static void GetMirrorQuestionValues(CommonMirrorAnswer answer, out string questionName, out string answerText, ParadigmPlusAppConfig config)
        {
            questionName = MIRROR_QUESTION_DISPLAYNAME;
            switch (answer)
            {
                case CommonMirrorAnswer.Yes:
                    answerText = MIRROR_YES_DISPLAYNAME;
                    break;
                case CommonMirrorAnswer.No:
                    answerText = MIRROR_NO_DISPLAYNAME;
                    break;
                case CommonMirrorAnswer.AnswersDiffer:
                    answerText = ANSWERS_DIFFER;
                    break;
                default:
                    answerText = string.Empty;
                    break;
            }
        }

        #endregion

        #region Applying answers

        public static void HandleTypeChange(MullTypes newType, AWindowset newlyStackedWindowset, bool ignoreStackingLock, bool doMirroring, MullHelper[] helpers, AnsweredBy answeredBy)
        {
            foreach (MullHelper helper in helpers)
            {
                if (helper.IsMullLocked(ignoreStackingLock)) continue;
                helper.TrackMullTypeChange(newType, doMirroring, false, answeredBy);
                helper.EnsureValidAfterTypeChange();
            }
            FillNewlyStacked(newlyStackedWindowset);
        }

        public static void HandleOptionChange(int newOptionID, AWindowset newlyStackedWindowset, bool ignoreStackingLock, bool doMirroring, MullHelper[] helpers, AnsweredBy answeredBy)
        {
            foreach (MullHelper helper in helpers)
            {
                if (helper.IsMullLocked(ignoreStackingLock)) continue;
                helper.TrackMullOptionChange(newOptionID, doMirroring, false, answeredBy);
                helper.EnsureValidAfterOptionChange();
            }
            FillNewlyStacked(newlyStackedWindowset);
        }

        /// <summary>The answer is a CommonMirrorAnswer as an integer: Yes mirrors the mulls, No does not.</summary>
        public static void HandleMirrorChange(int mirrorAnswer, AWindowset newlyStackedWindowset, bool ignoreStackingLock, bool doMirroring, MullHelper[] helpers, AnsweredBy answeredBy)
        {
            MirrorMullTypes choice = (CommonMirrorAnswer)mirrorAnswer == CommonMirrorAnswer.Yes ? MirrorMullTypes.Yes : MirrorMullTypes.No;
            foreach (MullHelper helper in helpers)
            {
                if (helper.IsMullLocked(ignoreStackingLock)) continue;
                if (helper.ApplyMirrorUserAnswer(choice, answeredBy) && doMirroring)
                {
                    helper.ApplyMirroring(false);
                }
            }
            FillNewlyStacked(newlyStackedWindowset);
        }

        /// <summary>
        /// Applies a standard mull value: by its answer ID (CUSTOMMULLVALUE_ANSWER_ID switches the
        /// mulls to their custom value), or, without an ID, by the value typed (converted from the
        /// display unit), which becomes custom when no standard value matches. Rejected when the text
        /// is no number, or no mull could take the value.
        /// </summary>
        public static HandleQuestionChangeResult HandleStandardValueChange(Guid answerID, string answerText, AWindowset newlyStackedWindowset, bool ignoreStackingLock, MullList mulls,
            bool doMirroring, MullHelper[] helpers, bool convertMeasurementValues, ManufacturerMeasurementTypes backendMeasurementType, ManufacturerMeasurementTypes displayMeasurementType, AnsweredBy answeredBy)
        {
            bool applied = false;
            if (answerID == Guid.Empty)
            {
                return HandleCustomValueChange(answerText, mulls, newlyStackedWindowset, ignoreStackingLock, doMirroring, helpers,
                    convertMeasurementValues, backendMeasurementType, displayMeasurementType, answeredBy);
            }

            foreach (MullHelper helper in helpers)
            {
                if (helper.IsMullLocked(ignoreStackingLock)) continue;
                if (answerID == CUSTOMMULLVALUE_ANSWER_ID)
                {
                    if (!helper.Mull.AllowsCustomValue) continue;
                    helper.TrackMullValueChange(helper.Mull.Value, doMirroring, false, answeredBy);
                    applied = true;
                }
                else
                {
                    MullAnswer answer = helper.Mull.Answers[answerID] as MullAnswer;
                    if (answer == null) continue;
                    helper.TrackMullValueChange(answer, doMirroring, false, answeredBy);
                    applied = true;
                }
            }
            FillNewlyStacked(newlyStackedWindowset);
            return applied ? HandleQuestionChangeResult.AnswerApplied : HandleQuestionChangeResult.AnswerRejected;
        }

        /// <summary>
        /// Applies a typed mull value (converted from the display unit) to every unlocked mull that
        /// allows it: a standard value within tolerance is stored as that answer, else as a custom
        /// value within the mull's bounds. Rejected when the text is no number or no mull took it.
        /// </summary>
        public static HandleQuestionChangeResult HandleCustomValueChange(string answerText, MullList mulls, AWindowset newlyStackedWindowset, bool ignoreStackingLock,
            bool doMirroring, MullHelper[] helpers, bool convertMeasurementValues, ManufacturerMeasurementTypes backendMeasurementType, ManufacturerMeasurementTypes displayMeasurementType, AnsweredBy answeredBy)
        {
            bool applied = false;
            foreach (MullHelper helper in helpers)
            {
                if (helper.IsMullLocked(ignoreStackingLock)) continue;
                float value;
                if (!CommonFunctions.TryParseFreeNumeric(out value, answerText, helper.Mull.ConvertUOM, convertMeasurementValues, displayMeasurementType, backendMeasurementType))
                {
                    return HandleQuestionChangeResult.AnswerRejected;
                }
                if (!helper.Mull.AllowsCustomValue && helper.GetAllowedValueAnswers().FindByFloatValue(value, helper.Mull.CompareValueTolerance) == null)
                {
                    continue;
                }
                if (helper.Mull.AllowsCustomValue && helper.Mull.MullType != MullTypes.AlignedWith &&
                    (value < helper.Mull.MinValue - helper.Mull.CompareValueTolerance || value > helper.Mull.MaxValue + helper.Mull.CompareValueTolerance))
                {
                    continue;
                }
                helper.TrackMullValueChange(value, doMirroring, false, answeredBy);
                applied = true;
            }
            FillNewlyStacked(newlyStackedWindowset);
            return applied ? HandleQuestionChangeResult.AnswerApplied : HandleQuestionChangeResult.AnswerRejected;
        }

        /// <summary>
        /// Answers an extensible mull question on every unlocked mull that has it (matched by
        /// backend name): by the answer's integer ID when given (above 0), else by the text, as a
        /// number for numeric questions (converted from the display unit when the question converts).
        /// </summary>
        public static HandleQuestionChangeResult HandleQuestionChange(ExtensibleMullQuestion question, string answerText, int answerID, bool ignoreStackingLock, bool doMirroring,
            MullHelper[] helpers, bool convertMeasurementValues, ManufacturerMeasurementTypes backendMeasurementType, ManufacturerMeasurementTypes displayMeasurementType, AnsweredBy answeredBy)
        {
            bool applied = false;
            foreach (MullHelper helper in helpers)
            {
                if (helper.IsMullLocked(ignoreStackingLock)) continue;
                ExtensibleMullQuestion mullQuestion = FindQuestionByBackendName(helper.Mull.Questions, question.BackendName);
                if (mullQuestion == null || mullQuestion.Locked) continue;

                if (answerID > 0)
                {
                    ExtensibleMullAnswer answer = mullQuestion.Answers.AnswerWithID(answerID);
                    if (answer == null) continue;
                    helper.TrackMullQuestionChange(mullQuestion, answer, answeredBy);
                }
                else if (mullQuestion.QuestionType == QuestionTypes.FreeNumeric)
                {
                    float value;
                    if (!CommonFunctions.TryParseFreeNumeric(out value, answerText, mullQuestion.UOMConversion, convertMeasurementValues, displayMeasurementType, backendMeasurementType))
                    {
                        return HandleQuestionChangeResult.AnswerRejected;
                    }
                    helper.TrackMullQuestionChange(mullQuestion, value, answeredBy);
                }
                else
                {
                    helper.TrackMullQuestionChange(mullQuestion, answerText, answeredBy);
                }
                applied = true;
                if (doMirroring) helper.ApplyMirroring(false);
            }
            return applied ? HandleQuestionChangeResult.AnswerApplied : HandleQuestionChangeResult.AnswerRejected;
        }

        private static void FillNewlyStacked(AWindowset newlyStackedWindowset)
        {
            if (newlyStackedWindowset != null)
            {
                newlyStackedWindowset.FillWindowsWrap();
            }
        }

        #endregion
    }
}
