using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// This class extends <see cref="TextBlock"/> with "selected" properties.
    /// </summary>
    public class QuestionTextBlock : TextBlock
    {
        /// <summary>
        /// Dependency property, indicat whether the question is selected
        /// </summary>
        public static readonly DependencyProperty IsQuestionSelectedProperty =
        DependencyProperty.Register("IsQuestionSelected", typeof(bool), typeof(QuestionTextBlock));

        /// <summary>
        /// Dependency property, indicat whether the question is locked
        /// </summary>
        public static readonly DependencyProperty IsQuestionLockedProperty =
        DependencyProperty.Register("IsQuestionLocked", typeof(bool), typeof(QuestionTextBlock));
        /// <summary>
        /// Gets or sets a value indicating whether the question is selected.
        /// </summary>
        public bool IsQuestionSelected
        {
            get
            {
                return (bool)GetValue(IsQuestionSelectedProperty);
            }
            set
            {
                SetValue(IsQuestionSelectedProperty, value);
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the question is locked.
        /// </summary>
        public bool IsQuestionLocked
        {
            get
            {
                return (bool)GetValue(IsQuestionLockedProperty);
            }
            set
            {
                SetValue(IsQuestionLockedProperty, value);
            }
        }
    }
}
