using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// This class extends <see cref="Border"/> with dependency properties
    /// </summary>
    public class QuestionControlBorder : Border
    {
        /// <summary>
        /// Dependency property, indicat whether the question is selected
        /// </summary>
        public static readonly DependencyProperty IsQuestionSelectedProperty =
        DependencyProperty.Register("IsQuestionSelected", typeof(bool), typeof(QuestionControlBorder));

        /// <summary>
        /// Dependency property, indicat whether the question is locked
        /// </summary>
        public static readonly DependencyProperty IsQuestionLockedProperty =
        DependencyProperty.Register("IsQuestionLocked", typeof(bool), typeof(QuestionControlBorder));

        /// <summary>
        /// Dependency property, indicat whether question is a grille pattern question
        /// </summary>
        public static readonly DependencyProperty IsGrillePatternProperty =
        DependencyProperty.Register("IsGrillePattern", typeof(bool), typeof(QuestionControlBorder));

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

        /// <summary>
        /// Gets or sets a value indicating whether the question is a grille pattern question.
        /// </summary>
        public bool IsGrillePattern
        {
            get { return (bool)GetValue(IsGrillePatternProperty); }
            set { SetValue(IsGrillePatternProperty, value); }
        }
    }
}
