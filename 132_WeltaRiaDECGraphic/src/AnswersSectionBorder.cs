using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// An extension class for border controls. This contains an additional property to indicate whether a question is locked or not.
    /// </summary>
    public class AnswersSectionBorder : Border
    {
        /// <summary>
        /// Identifies the dependency property.
        /// </summary>
        public static readonly DependencyProperty IsQuestionLockedProperty =
            DependencyProperty.Register("IsQuestionLocked", typeof(bool), typeof(AnswersSectionBorder));

        /// <summary>
        /// Gets or sets a value indicating whether the question is locked or not.
        /// </summary>
        /// <value><c>true</c> if the question is locked; otherwise, <c>false</c> .</value>
        public bool IsQuestionLocked
        {
            get { return (bool)GetValue(IsQuestionLockedProperty); }
            set { SetValue(IsQuestionLockedProperty, value); }
        }
    }
}
