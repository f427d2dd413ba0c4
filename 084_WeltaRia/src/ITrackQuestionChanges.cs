/*
 * Contracts for recording a question's new value as a float, a string or an Answer. The first
 * interface's overloads are marked obsolete with error set to false, so callers only get a
 * compiler warning. ITrackQuestionChanges2 inherits them and adds the same three overloads with an
 * AnsweredBy parameter. An implementer of ITrackQuestionChanges2 must therefore still supply all
 * six methods.
 */
using System;

namespace WeltaRia
{
    public interface ITrackQuestionChanges
    {
        [Obsolete("You\u00A0may\u00A0use\u00A0the\u00A0overloaded\u00A0method\u00A0in ITrackQuestionChanges2 which\u00A0requires\u00A0to\u00A0pass\u00A0in\u00A0AnsweredBy\u00A0parameter", false)]
        void TrackQuestionChange(Question Question, float FloatValue);

        [Obsolete("You\u00A0may\u00A0use\u00A0the\u00A0overloaded\u00A0method\u00A0in ITrackQuestionChanges2 which\u00A0requires\u00A0to\u00A0pass\u00A0in\u00A0AnsweredBy\u00A0parameter", false)]
        void TrackQuestionChange(Question Question, string StringValue);

        [Obsolete("You\u00A0may\u00A0use\u00A0the\u00A0overloaded\u00A0method\u00A0in ITrackQuestionChanges2 which\u00A0requires\u00A0to\u00A0pass\u00A0in\u00A0AnsweredBy\u00A0parameter", false)]
        void TrackQuestionChange(Question Question, Answer AnswerValue);
    }

    public interface ITrackQuestionChanges2 : ITrackQuestionChanges
    {
        void TrackQuestionChange(Question question, float floatValue, AnsweredBy answeredBy);
        void TrackQuestionChange(Question question, string stringValue, AnsweredBy answeredBy);
        void TrackQuestionChange(Question question, Answer answerValue, AnsweredBy answeredBy);
    }
}
