using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// An extended border class for DEC answers.
    /// </summary>
    public class AnswerBorder : Border
    {
        /// <summary>
        /// Dependency property, answer is selected
        /// </summary>
        public static readonly DependencyProperty IsAnswerSelectedProperty =
        DependencyProperty.Register("IsAnswerSelected", typeof(bool), typeof(AnswerBorder));

        /// <summary>
        /// Dependency property, answer is pressed
        /// </summary>
        public static readonly DependencyProperty IsAnswerPressedProperty =
        DependencyProperty.Register("IsAnswerPressed", typeof(bool), typeof(AnswerBorder));

        /// <summary>
        /// Dependency property, answer is focused.
        /// </summary>
        public static readonly DependencyProperty IsAnswerFocusedProperty =
            DependencyProperty.Register("IsAnswerFocused", typeof(bool), typeof(AnswerBorder));

        /// <summary>
        /// Gets or sets a value indicating whether this answer is pressed.
        /// </summary>
        public bool IsAnswerPressed
        {
            get { return (bool)GetValue(IsAnswerPressedProperty); }
            set { SetValue(IsAnswerPressedProperty, value); }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this answer is selected.
        /// </summary>
        /// <value><c>true</c> if answer is selected; otherwise, <c>false</c>.</value>
        public bool IsAnswerSelected
        {
            get { return (bool)GetValue(IsAnswerSelectedProperty); }
            set { SetValue(IsAnswerSelectedProperty, value); }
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
