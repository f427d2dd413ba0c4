using WeltaRia.BusinessLogic;
using System.Linq;
using System.Windows.Controls;
using System.Windows;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// This defines the behavior and base members of an AnswerButtonWPF. 
    /// You can derive answer buttons in this project from this class.
    /// </summary>
    public class BaseAnswerButtonWPF : System.Windows.Controls.Primitives.ToggleButton, ISelectedAnswerWPF
    {
        #region Methods

        /// <summary>
        /// Checks to see if the mouse is over the info link image and returns true if so, false otherwise.
        /// </summary>
        public bool IsMouseOverInfoLinkImage()
        {
            // As of now, we have no InfoLinkImage in AnswerButtonWPF.
            return false;
        }

        /// <summary>
        /// Displays the AnswerButtonWPF as pressed.
        /// </summary>
        public void DisplayAsPressed()
        {
            this.IsChecked = true;
        }

        /// <summary>
        /// Displays the AnswerButtonWPF as unpressed.
        /// </summary>
        public void DisplayAsUnpressed()
        {
            this.IsChecked = false;
        }

        /// <summary>
        /// Gives the AnswerButtonWPF focus.
        /// </summary>
        public void SetFocus()
        {
            this.Focus();
        }

        /// <summary>
        /// This sets styles in the ResourceDictionary pulled from the UI.xml.
        /// </summary>
        public void SetStyles(ResourceDictionary Styles)
        {
            this.Style = UIHelper.GetStyle(StyleTarget.Button, "Answer", Styles);
        }

        #endregion

        #region Properties

        /// <summary>
        /// Get or set the AnswerButtonWPF's AnswerTag.
        /// </summary>
        public AnswerTag AnswerTag { get; set; }

        /// <summary>
        /// Get or set whether the AnswerButtonWPF is selected or not.
        /// </summary>
        public bool Selected { get; set; }

        /// <summary>
        /// Get or set the AnswerButtonWPF's alternate QuestionInformation.
        /// </summary>
        public QuestionInformation AlternateQuestionSource { get; set; }

        #endregion
    }
}
