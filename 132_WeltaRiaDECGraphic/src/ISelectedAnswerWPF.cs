using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Implemented by answer visuals that can be selected, pressed and focused.
    /// </summary>
    public interface ISelectedAnswerWPF
    {
        /// <summary>
        /// Identifies the answer this visual represents.
        /// </summary>
        AnswerTag AnswerTag { get; set; }

        bool Selected { get; set; }

        /// <summary>
        /// When set, this question is used as the source in place of the answer's own question.
        /// </summary>
        QuestionInformation AlternateQuestionSource { get; set; }

        /// <summary>
        /// Allows a viewer to determine if the mouse is hovering over info link image
        /// </summary>
        /// <returns>true if the mouse is over the info link image, else returns false</returns>
        bool IsMouseOverInfoLinkImage();

        /// <summary>
        /// Puts the answer into the "pressed" state.
        /// </summary>
        void DisplayAsPressed();

        /// <summary>
        /// Puts the answer into the "unpressed" state.
        /// </summary>
        void DisplayAsUnpressed();

        /// <summary>
        /// Sets the focus on the answer.
        /// </summary>
        void SetFocus();
    }
}
