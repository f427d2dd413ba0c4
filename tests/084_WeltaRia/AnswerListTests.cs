/*
 * Sets a question's current answer by name and checks who answered it. "white" must find the
 * answer built with "White" and "WHITE", ignoring case. A name that matches no answer must return
 * false and leave the current answer in place.
 */
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class AnswerListTests
    {
        [Fact]
        public void AQuestionIsAnsweredByItsAnswersBackendNameIgnoringCase()
        {
            Question q = new Question("Color", QuestionTypes.MultiChoiceText);
            Answer white = new Answer("White", true, "W", "WHITE");
            q.Answers.Add(new Answer("Tan", true, "T", "TAN"));
            q.Answers.Add(white);

            Assert.True(q.SetCurrentAnswerByAnswerNameAndAnsweredBy("white", AnsweredBy.User));
            Assert.Same(white, q.CurrentAnswer);
            Assert.Equal(AnsweredBy.User, q.AnsweredBy);
            // an unknown name leaves the answer as it was
            Assert.False(q.SetCurrentAnswerByAnswerNameAndAnsweredBy("Grey", AnsweredBy.Code));
            Assert.Same(white, q.CurrentAnswer);
        }
    }
}
