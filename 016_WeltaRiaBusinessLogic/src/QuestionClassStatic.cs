/*
 * Pure lookup functions over QuestionClass that keep no state and can be called in any order. The
 * four Is…Type predicates sort a class into window, common-window, windowset or window-group
 * questions. The Translate… methods turn the same class into the enum that each consumer uses.
 * Every translator ends in a default branch, so an unlisted class always yields a fallback value
 * rather than an error. The last two translators call the windowset and window-group predicates in
 * their default branches, so adding a class to one of those predicates also changes what those
 * translators return.
 */
namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// What a QuestionClass stands for: which level of the configuration it asks about (window,
    /// common window, windowset or window group dimension) and the matching question kind that the
    /// property-changed handlers, the answer-difference tracking and the extra fields use.
    /// </summary>
    public static class QuestionClassStatic
    {
        /// <summary>
        /// True for the five window-group classes. WindowGroupDimension itself is one of them, even
        /// though TranslateQuestionClassToWindowGroupDimensionType reaches it only through its
        /// default branch. The answer-change and extra-field translators use this test as a
        /// fallback, so any class added here is reported as a window-group change unless those
        /// translators list it explicitly.
        /// </summary>
        public static bool IsWindowGroupDimensionType(QuestionClass questionClass)
        {
            switch (questionClass)
            {
                case QuestionClass.WindowGroupDimension:
                case QuestionClass.WindowGroupSizing:
                case QuestionClass.WindowGroupTipToTipMeasurementEntryType:
                case QuestionClass.WindowGroupTipToTipDisplayOnly:
                case QuestionClass.WindowGroupTipToTipDimension:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Besides true dimensions, the twelve windowset classes include facing, sizing, tip-to-tip
        /// and the start/end X and Y positions. Only the start coordinates have override classes. A
        /// change to WindowSetStartXOverride is therefore treated as a windowset dimension change.
        /// </summary>
        public static bool IsWindowSetDimensionType(QuestionClass questionClass)
        {
            switch (questionClass)
            {
                case QuestionClass.WindowSetDimension:
                case QuestionClass.WindowSetFacing:
                case QuestionClass.WindowSetSizing:
                case QuestionClass.WindowSetTipToTipMeasurementEntryType:
                case QuestionClass.WindowSetTipToTipDimension:
                case QuestionClass.WindowSetTipToTipDimensionDisplayOnly:
                case QuestionClass.WindowSetStartX:
                case QuestionClass.WindowSetStartXOverride:
                case QuestionClass.WindowSetStartY:
                case QuestionClass.WindowSetStartYOverride:
                case QuestionClass.WindowSetEndX:
                case QuestionClass.WindowSetEndY:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>Questions of one window (or of several windows shown one by one).</summary>
        public static bool IsWindowQandAType(QuestionClass questionClass)
        {
            // Only "Window…" classes are listed. WindowCommonQuestion and WindowCommonDimension
            // belong to the common set instead, so no class is true for both this test and
            // IsCommonWindowQandAType.
            switch (questionClass)
            {
                case QuestionClass.WindowQuestion:
                case QuestionClass.WindowDimension:
                case QuestionClass.WindowGrilleType:
                case QuestionClass.WindowGrillePattern:
                case QuestionClass.WindowGrilleTypeQuestion:
                case QuestionClass.WindowGrillePatternQuestion:
                case QuestionClass.WindowFacing:
                case QuestionClass.WindowGrilleConnectionPoints:
                case QuestionClass.WindowStartX:
                case QuestionClass.WindowAppliedImage:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>Questions asked once for all the selected windows.</summary>
        public static bool IsCommonWindowQandAType(QuestionClass questionClass)
        {
            // Facing, grille connection points, start X and applied image have no common form
            // here, so those classes are window-only.
            switch (questionClass)
            {
                case QuestionClass.WindowCommonQuestion:
                case QuestionClass.WindowCommonDimension:
                case QuestionClass.CommonQuestion:
                case QuestionClass.CommonDimension:
                case QuestionClass.CommonGrilleType:
                case QuestionClass.CommonGrilleTypeQuestion:
                case QuestionClass.CommonGrillePattern:
                case QuestionClass.CommonGrillePatternQuestion:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Window and common forms of each grille class collapse into one value. For example,
        /// CommonGrillePattern and WindowGrillePattern both give GrillePattern. Dimensions and
        /// plain questions stay split into Dimension versus CommonDimension and Question versus
        /// CommonQuestion. Any class not listed, such as WrappingQuestion or a mull class, falls to
        /// Question.
        /// </summary>
        public static WindowQuestionType TranslateQuestionClassToWindowQuestionType(QuestionClass questionClass)
        {
            switch (questionClass)
            {
                // Only the per-window dimension maps to Dimension; both common dimension classes
                // go to CommonDimension on the next case.
                case QuestionClass.WindowDimension:
                    return WindowQuestionType.Dimension;
                case QuestionClass.WindowCommonDimension:
                case QuestionClass.CommonDimension:
                    return WindowQuestionType.CommonDimension;
                case QuestionClass.WindowCommonQuestion:
                case QuestionClass.CommonQuestion:
                    return WindowQuestionType.CommonQuestion;
                case QuestionClass.WindowGrilleType:
                case QuestionClass.CommonGrilleType:
                    return WindowQuestionType.GrilleApp;
                case QuestionClass.WindowGrilleTypeQuestion:
                case QuestionClass.CommonGrilleTypeQuestion:
                    return WindowQuestionType.GrilleAppQuestion;
                case QuestionClass.WindowGrillePattern:
                case QuestionClass.CommonGrillePattern:
                    return WindowQuestionType.GrillePattern;
                case QuestionClass.WindowGrillePatternQuestion:
                case QuestionClass.CommonGrillePatternQuestion:
                    return WindowQuestionType.GrillePatternQuestion;
                case QuestionClass.WindowFacing:
                    return WindowQuestionType.Facing;
                case QuestionClass.WindowGrilleConnectionPoints:
                    return WindowQuestionType.GrilleConnectionPoints;
                case QuestionClass.WindowStartX:
                    return WindowQuestionType.StartX;
                case QuestionClass.WindowAppliedImage:
                    return WindowQuestionType.ApplyImage;
                default:
                    return WindowQuestionType.Question;
            }
        }

        /// <summary>
        /// Unlike the window translator, WindowDimension joins the common dimension classes here
        /// and gives Dimension. WindowFacing and WindowStartX have no case, so they fall to
        /// Question. For example, WindowFacing gives WindowCommonEnum.Question.
        /// </summary>
        public static WindowCommonEnum TranslateQuestionClassToCommonWindowQuestionType(QuestionClass questionClass)
        {
            switch (questionClass)
            {
                case QuestionClass.WindowCommonDimension:
                case QuestionClass.CommonDimension:
                case QuestionClass.WindowDimension:
                    return WindowCommonEnum.Dimension;
                case QuestionClass.WindowGrilleType:
                case QuestionClass.CommonGrilleType:
                    return WindowCommonEnum.GrilleApp;
                case QuestionClass.WindowGrilleTypeQuestion:
                case QuestionClass.CommonGrilleTypeQuestion:
                    return WindowCommonEnum.GrilleAppQuestion;
                case QuestionClass.WindowGrillePattern:
                case QuestionClass.CommonGrillePattern:
                    return WindowCommonEnum.GrillePattern;
                case QuestionClass.WindowGrillePatternQuestion:
                case QuestionClass.CommonGrillePatternQuestion:
                    return WindowCommonEnum.GrillePatternQuestion;
                case QuestionClass.WindowGrilleConnectionPoints:
                    return WindowCommonEnum.GrilleConnectionPoints;
                case QuestionClass.WindowAppliedImage:
                    return WindowCommonEnum.ApplyImage;
                default:
                    return WindowCommonEnum.Question;
            }
        }

        /// <summary>
        /// WindowSetDimension has no case of its own and arrives at Dimension through the default.
        /// Because every non-windowset class does the same, a result of Dimension cannot tell a
        /// windowset dimension apart from an unrelated class; IsWindowSetDimensionType makes that
        /// distinction.
        /// </summary>
        public static WindowSetQuestionEnum TranslateQuestionClassToWindowSetDimensionType(QuestionClass questionClass)
        {
            switch (questionClass)
            {
                case QuestionClass.WindowSetFacing:
                    return WindowSetQuestionEnum.Facing;
                case QuestionClass.WindowSetSizing:
                    return WindowSetQuestionEnum.Sizing;
                case QuestionClass.WindowSetTipToTipMeasurementEntryType:
                    return WindowSetQuestionEnum.TipToTip;
                case QuestionClass.WindowSetTipToTipDimension:
                    return WindowSetQuestionEnum.TipToTipDimension;
                case QuestionClass.WindowSetTipToTipDimensionDisplayOnly:
                    return WindowSetQuestionEnum.TipToTipDisplayOnly;
                case QuestionClass.WindowSetStartX:
                    return WindowSetQuestionEnum.StartX;
                case QuestionClass.WindowSetStartXOverride:
                    return WindowSetQuestionEnum.StartXOverRide;
                case QuestionClass.WindowSetStartY:
                    return WindowSetQuestionEnum.StartY;
                case QuestionClass.WindowSetStartYOverride:
                    return WindowSetQuestionEnum.StartYOverRide;
                case QuestionClass.WindowSetEndX:
                    return WindowSetQuestionEnum.EndX;
                case QuestionClass.WindowSetEndY:
                    return WindowSetQuestionEnum.EndY;
                default:
                    return WindowSetQuestionEnum.Dimension;
            }
        }

        /// <summary>
        /// As with the windowset translator, WindowGroupDimension and any unrelated class both
        /// reach Dimension through the default branch.
        /// </summary>
        public static WindowGroupQuestionEnum TranslateQuestionClassToWindowGroupDimensionType(QuestionClass questionClass)
        {
            switch (questionClass)
            {
                case QuestionClass.WindowGroupSizing:
                    return WindowGroupQuestionEnum.Sizing;
                case QuestionClass.WindowGroupTipToTipMeasurementEntryType:
                    return WindowGroupQuestionEnum.TipToTip;
                case QuestionClass.WindowGroupTipToTipDisplayOnly:
                    return WindowGroupQuestionEnum.TipToTipDisplayOnly;
                case QuestionClass.WindowGroupTipToTipDimension:
                    return WindowGroupQuestionEnum.TipToTipDimension;
                default:
                    return WindowGroupQuestionEnum.Dimension;
            }
        }

        /// <summary>The kind of answer change a question of this class makes, as the change tracking records it.</summary>
        public static QADifferenceType TranslateQuestionClassToQAEffectType(QuestionClass questionClass)
        {
            // The explicit cases are checked before the predicate fallbacks in the default branch.
            // MullValue and MullCustomValue share one change kind. MullMirror and LayoutQuestion
            // are neither listed nor in either predicate set, so they give None. Window facing,
            // start X, connection points and applied image also give None.
            switch (questionClass)
            {
                case QuestionClass.WindowDimension:
                case QuestionClass.WindowCommonDimension:
                case QuestionClass.CommonDimension:
                    return QADifferenceType.WindowDimensionAnswerChanged;
                case QuestionClass.WrappingQuestion:
                    return QADifferenceType.WrappingQuestionAnswerChanged;
                case QuestionClass.WindowGrilleType:
                case QuestionClass.CommonGrilleType:
                    return QADifferenceType.GrilleTypeChanged;
                case QuestionClass.WindowGrilleTypeQuestion:
                case QuestionClass.CommonGrilleTypeQuestion:
                    return QADifferenceType.GrilleTypeQuestionAnswerChanged;
                case QuestionClass.WindowGrillePattern:
                case QuestionClass.CommonGrillePattern:
                    return QADifferenceType.GrillePatternChanged;
                case QuestionClass.WindowGrillePatternQuestion:
                case QuestionClass.CommonGrillePatternQuestion:
                    return QADifferenceType.GrillePatternQuestionAnswerChanged;
                case QuestionClass.MullType:
                    return QADifferenceType.MullTypeChanged;
                case QuestionClass.MullOption:
                    return QADifferenceType.MullOptionChanged;
                case QuestionClass.MullValue:
                case QuestionClass.MullCustomValue:
                    return QADifferenceType.MullValueChanged;
                case QuestionClass.MullExtensibleQuestion:
                    return QADifferenceType.MullQuestionAnswerChanged;
                case QuestionClass.WindowQuestion:
                case QuestionClass.WindowCommonQuestion:
                case QuestionClass.CommonQuestion:
                    return QADifferenceType.WindowQuestionAnswerChanged;
                default:
                    // Trace for WindowSetStartXOverride: no explicit case matches, the windowset
                    // predicate is true, and the result is WindowsetDimensionAnswerChanged.
                    if (IsWindowSetDimensionType(questionClass)) return QADifferenceType.WindowsetDimensionAnswerChanged;
                    if (IsWindowGroupDimensionType(questionClass)) return QADifferenceType.WindowgroupDimensionAnswerChanged;
                    return QADifferenceType.None;
            }
        }

        /// <summary>The extra-field kind (question level) of a question of this class.</summary>
        public static QuestionExtraFieldType TranslateQuestionClassToQuestionExtraFieldType(QuestionClass questionClass)
        {
            // Each QuestionClass that TranslateQuestionClassToQAEffectType maps is also mapped
            // here, but this method splits MullCustomValue from MullValue and maps MullMirror and
            // LayoutQuestion as well. Window facing, start X, connection points and applied image
            // still give None.
            switch (questionClass)
            {
                case QuestionClass.WindowQuestion:
                case QuestionClass.WindowCommonQuestion:
                case QuestionClass.CommonQuestion:
                    return QuestionExtraFieldType.Window;
                case QuestionClass.WrappingQuestion:
                    return QuestionExtraFieldType.Wrapping;
                case QuestionClass.WindowDimension:
                case QuestionClass.WindowCommonDimension:
                case QuestionClass.CommonDimension:
                    return QuestionExtraFieldType.WindowDimension;
                case QuestionClass.WindowGrilleType:
                case QuestionClass.CommonGrilleType:
                    return QuestionExtraFieldType.GrilleApp;
                case QuestionClass.WindowGrilleTypeQuestion:
                case QuestionClass.CommonGrilleTypeQuestion:
                    return QuestionExtraFieldType.GrilleAppQuestion;
                case QuestionClass.WindowGrillePattern:
                case QuestionClass.CommonGrillePattern:
                    return QuestionExtraFieldType.GrillePattern;
                case QuestionClass.WindowGrillePatternQuestion:
                case QuestionClass.CommonGrillePatternQuestion:
                    return QuestionExtraFieldType.GrillePatternQuestion;
                case QuestionClass.MullType:
                    return QuestionExtraFieldType.MullType;
                case QuestionClass.MullOption:
                    return QuestionExtraFieldType.MullOption;
                case QuestionClass.MullValue:
                    return QuestionExtraFieldType.MullValue;
                case QuestionClass.MullCustomValue:
                    return QuestionExtraFieldType.MullCustomValue;
                case QuestionClass.MullExtensibleQuestion:
                    return QuestionExtraFieldType.MullExtensibleQuestion;
                case QuestionClass.MullMirror:
                    return QuestionExtraFieldType.MullMirror;
                case QuestionClass.LayoutQuestion:
                    return QuestionExtraFieldType.WindowsetLayout;
                default:
                    // Trace for WindowGroupSizing: no explicit case matches, the windowset test is
                    // false, the window-group test is true, and the result is
                    // WindowGroupDimension.
                    if (IsWindowSetDimensionType(questionClass)) return QuestionExtraFieldType.WindowsetDimension;
                    if (IsWindowGroupDimensionType(questionClass)) return QuestionExtraFieldType.WindowGroupDimension;
                    return QuestionExtraFieldType.None;
            }
        }
    }
}
