using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// A wrapper class for <see cref="TextBlock"/> for DEC answers.
    /// </summary>
    public class AnswerTextBlock : TextBlock
    {
        /// <summary>
        /// Dependency property, answer is pressed.
        /// </summary>
        public static readonly DependencyProperty IsAnswerPressedProperty =
            DependencyProperty.Register("IsAnswerPressed", typeof(bool), typeof(AnswerTextBlock));

        /// <summary>
        /// Dependency property, answer is focused.
        /// </summary>
        public static readonly DependencyProperty IsAnswerFocusedProperty =
            DependencyProperty.Register("IsAnswerFocused", typeof(bool), typeof(AnswerTextBlock));

        /// <summary>
        /// Gets or sets a value indicating whether this answer is pressed.
        /// </summary>
        public bool IsAnswerPressed
        {
            get { return (bool)GetValue(IsAnswerPressedProperty); }
            set { SetValue(IsAnswerPressedProperty, value); }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this answer is focused.
        /// </summary>
        public bool IsAnswerFocused
        {
            get
            {
                return (bool)GetValue(IsAnswerFocusedProperty);
            }
            set
            {
                SetValue(IsAnswerFocusedProperty, value);
            }
        }
    }
}
