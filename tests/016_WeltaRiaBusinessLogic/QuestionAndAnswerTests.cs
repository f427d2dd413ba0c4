/*
 * Checks the question-and-answer model through objects built directly, with no data access. The
 * tests cover differs breakout questions and their stop types, answer overrides, the translation
 * of question classes, mull question names that depend on orientation, and the XML round trip of
 * broken-out descriptions. The app config is built from a null string.
 */
using System;
using System.Collections.Generic;
using WeltaRia;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using Xunit;

namespace Suite.Tests
{
    public class QuestionAndAnswerTests
    {
        [Fact]
        public void DiffersBreakoutsAreNumberedAndStopAutoAdvanceWhenUnanswered()
        {
            // A common question whose two units differ: each unit gets its own breakout question.
            // The strictest stop type of the breakouts counts for the whole (Alert ranks above SoftStop).
            var common = new QuestionInformation { QuestionText = "Color", AnswerText = "White", StopType = StopTypeEnum.None };
            // This unit is answered and carries the milder stop type.
            var first = new QuestionInformation { QuestionText = "A Color", AnswerText = "White", DiffersVisualIndicator = "A", IsDiffersBreakoutQuestion = true, StopType = StopTypeEnum.SoftStop };
            // This unit is unanswered and carries Alert, the strictest stop type here.
            var second = new QuestionInformation { QuestionText = "B Color", AnswerText = "", DiffersVisualIndicator = "B", IsDiffersBreakoutQuestion = true, StopType = StopTypeEnum.Alert };
            common.AddSubQuestion(first);
            common.AddSubQuestion(second);

            Assert.True(common.HasDiffersBreakoutQuestions);
            // Breakout indexes start at 0, in the order the sub-questions were added.
            Assert.Equal(new[] { 0, 1 }, new[] { first.DiffersBreakoutIndex, second.DiffersBreakoutIndex });
            Assert.Equal(StopTypeEnum.Alert, common.StopTypeIncludingSubQuestions);

            // Auto-advance, stopping only at questions needing attention, skips the answered unit
            // and stops at the unanswered one.
            Assert.False(BusinessLogicQandA.StopAtQuestionForAutoAdvance(first, true, false));
            // With the same arguments, only the unanswered breakout stops auto-advance.
            Assert.True(BusinessLogicQandA.StopAtQuestionForAutoAdvance(second, true, false));

            // Global changes know a breakout by its name without the unit indicator.
            string orderName;
            // "B Color" with indicator "B" is known as "Color", the common question's text.
            Assert.Equal("Color", second.GetQuestionNameForGlobalChanges(null, true, true, out orderName));
        }

        [Fact]
        public void AnswerOverridesWinOverTheAnswersOwnHelpAndIdentifyTheAnswer()
        {
            // These are the answer's own help and link, which the tag can override one at a time.
            var answer = new Answer("White") { HelpDescription = "Painted white", InfoLinkURL = "http://help/white" };
            var tag = new AnswerTag { AnswerText = "White", Answer = answer };
            // Only the help is overridden, so the info link still comes from the answer.
            tag.OverriddenProperties.HelpDescription = "Factory white finish";
            tag.OverriddenProperties.MarketingText = new List<string> { "Best seller" };

            Assert.Equal("Factory white finish", tag.HelpDescriptionRespectingOverrides);
            Assert.Equal("http://help/white", tag.InfoLinkURLRespectingOverrides);
            // Marketing text set only in the overrides still counts for the list.
            Assert.True(new AnswerTagList(new[] { tag }).HasMarketingText());
            // The identifier is the linked answer's ID, both as a Guid and as its string.
            Assert.Equal(answer.ID, tag.GetWebGuidIdentifier());
            Assert.Equal(answer.ID.ToString(), BusinessLogicQandA.GetAnswerIdentifier(tag));
        }

        [Fact]
        public void QuestionClassesTranslateToTheChangeTheyMake()
        {
            // StartX of a window set is a window-set dimension and not a window-group one.
            Assert.True(QuestionClassStatic.IsWindowSetDimensionType(QuestionClass.WindowSetStartX));
            Assert.False(QuestionClassStatic.IsWindowGroupDimensionType(QuestionClass.WindowSetStartX));
            Assert.Equal(WindowSetQuestionEnum.StartXOverRide, QuestionClassStatic.TranslateQuestionClassToWindowSetDimensionType(QuestionClass.WindowSetStartXOverride));
            Assert.Equal(QADifferenceType.MullValueChanged, QuestionClassStatic.TranslateQuestionClassToQAEffectType(QuestionClass.MullCustomValue));
            Assert.Equal(WindowQuestionType.GrillePatternQuestion, QuestionClassStatic.TranslateQuestionClassToWindowQuestionType(QuestionClass.CommonGrillePatternQuestion));
        }

        [Fact]
        public void MullQuestionNamesFollowTheMullsOrientation()
        {
            var config = new ParadigmPlusAppConfig((string)null);
            string valueName, customName, mirrorName, mirrorAnswer;

            // A horizontal mull is sized by its height, so its question is "Mull Height", and a
            // vertical one is sized by "Mull Width".
            BusinessLogicMulls.GetQuestionNames(MullOrientations.Horizontal, out valueName, out customName, config);
            Assert.Equal("Mull Height", valueName);
            BusinessLogicMulls.GetQuestionNames(MullOrientations.Vertical, out valueName, out customName, config);
            Assert.Equal("Mull Width", valueName);
            // The custom-value question name begins with the value question's name.
            Assert.StartsWith("Mull Width", customName);

            // A Yes mirror answer is shown under the MIRROR_YES_DISPLAYNAME text.
            BusinessLogicMulls.GetMirrorQuestionValues(CommonMirrorAnswer.Yes, out mirrorName, out mirrorAnswer, config);
            Assert.Equal(BusinessLogicMulls.MIRROR_YES_DISPLAYNAME, mirrorAnswer);
        }

        [Fact]
        public void BrokenOutDescriptionsSurviveTheLineItemXml()
        {
            var description = new clsBrokenOutDescription { Header = "Unit A", Title = "Casement", Tag = "A" };
            // The ampersand must survive XML escaping and come back unchanged.
            description.NameValueList.Add(new clsNameValue("Color", "White & Tan"));

            string xml = clsBrokenOutDescriptionHelper.GetSerialization(new List<clsBrokenOutDescription> { description }, true);
            List<clsBrokenOutDescription> loaded = clsBrokenOutDescriptionHelper.LoadSerialization(xml);

            Assert.Single(loaded);
            Assert.Equal("Casement", loaded[0].Title);
            Assert.Equal("White & Tan", loaded[0].NameValueList[0].Value);
            // A null serialization loads as an empty list rather than throwing.
            Assert.Empty(clsBrokenOutDescriptionHelper.LoadSerialization(null));
        }
    }
}
