/*
 * Holds one build-more line: room comment, quantity and question answers.
 */
using System.Collections.Generic;

namespace WeltaRia.BusinessLogic
{
    public class BuildMoreLine
    {
        public BuildMoreLine()
        {
            // Starts the list empty, so callers can add answers without a null check.
            QuestionAnswers = new List<BuildMoreLineQuestionAnswer>();
        }
        public string RoomComment { get; set; }
        public float Quantity { get; set; }
        public List<BuildMoreLineQuestionAnswer> QuestionAnswers { get; private set; }
    }
}
