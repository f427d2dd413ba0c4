/*
 * Holds one selectable answer as an ID, an answer text and a backend answer text; QASnapshot keeps
 * a list of these as AvailableAnswers.
 */
using System;

namespace WeltaRia
{
    public class QAAnswer
    {
        public QAAnswer()
        {

        }

        public QAAnswer(Guid answerID, string answerText, string backendAnswerText)
        {
            this.AnswerID = answerID;
            this.AnswerText = answerText;
            this.BackendAnswerText = backendAnswerText;
        }

        public Guid AnswerID { get; set; }

        public string AnswerText { get; set; }

        public string BackendAnswerText { get; set; }
    }
}
