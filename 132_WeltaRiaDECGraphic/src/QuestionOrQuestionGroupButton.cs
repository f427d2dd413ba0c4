/*
 * A WPF button that stands for either a single question or a question group in a list. It exposes
 * question text, answer text, image, part styles and state flags as dependency properties for its
 * control template. It has no logic of its own: every member is a thin wrapper over GetValue and
 * SetValue. All properties are registered without metadata, so unset flags read false and unset
 * texts, styles and images read null. Any reaction to selection, grouping, missing configuration
 * or a mismatch lives in the template, its triggers or the code that fills the button.
 */
using System.Windows.Controls;
using System.Windows;
using System.Windows.Media;

namespace WeltaRia.DECGraphic
{
    internal class QuestionOrQuestionGroupButton : Button
    {
        /// <summary>
        /// Each registered name must equal its CLR wrapper's name, or XAML bindings and style
        /// setters that use the name will not find the property.
        /// </summary>
        public static DependencyProperty ImageStyleProperty = DependencyProperty.Register("ImageStyle", typeof(Style), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty ImageSourceProperty = DependencyProperty.Register("ImageSource", typeof(ImageSource), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty QuestionTextProperty = DependencyProperty.Register("QuestionText", typeof(string), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty AnswerTextProperty = DependencyProperty.Register("AnswerText", typeof(string), typeof(QuestionOrQuestionGroupButton));
        /// <summary>
        /// Three question text styles are kept side by side. Nothing in this class copies the
        /// Selected or NotSelected style into QuestionTextStyle when IsSelected changes, so any
        /// switch has to be done by triggers or by the caller.
        /// </summary>
        public static DependencyProperty QuestionTextStyleProperty = DependencyProperty.Register("QuestionTextStyle", typeof(Style), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty QuestionTextStyleSelectedProperty = DependencyProperty.Register("QuestionTextStyleSelected", typeof(Style), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty QuestionTextStyleNotSelectedProperty = DependencyProperty.Register("QuestionTextStyleNotSelected", typeof(Style), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty SpacingRowStyleProperty = DependencyProperty.Register("SpacingRowStyle", typeof(Style), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty AnswerTextStyleProperty = DependencyProperty.Register("AnswerTextStyle", typeof(Style), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty AnswerRowStyleProperty = DependencyProperty.Register("AnswerRowStyle", typeof(Style), typeof(QuestionOrQuestionGroupButton));
        /// <summary>
        /// Four independent flags with no change callbacks. Setting one never changes another, and
        /// the template can see any mix, for example IsSelected and HasMismatch both true.
        /// </summary>
        public static DependencyProperty IsQuestionGroupProperty = DependencyProperty.Register("IsQuestionGroup", typeof(bool), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty IsSelectedProperty = DependencyProperty.Register("IsSelected", typeof(bool), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty MissingConfigurationProperty = DependencyProperty.Register("MissingConfiguration", typeof(bool), typeof(QuestionOrQuestionGroupButton));
        public static DependencyProperty HasMismatchProperty = DependencyProperty.Register("HasMismatch", typeof(bool), typeof(QuestionOrQuestionGroupButton));

        /// <summary>
        /// With no metadata, the image is null until set. Bindings write through SetValue directly
        /// and skip this wrapper, so code added to any setter here would not run for bound values.
        /// </summary>
        public ImageSource ImageSource
        {
            get
            {
                return (ImageSource)this.GetValue(ImageSourceProperty);
            }
            set
            {
                this.SetValue(ImageSourceProperty, value);
            }
        }
        public string QuestionText
        {
            get
            {
                return (string)this.GetValue(QuestionTextProperty);
            }
            set
            {
                this.SetValue(QuestionTextProperty, value);
            }
        }
        /// <summary>
        /// Like QuestionText, this stays null unless a caller sets it, and the class neither
        /// formats nor checks the string.
        /// </summary>
        public string AnswerText
        {
            get
            {
                return (string)this.GetValue(AnswerTextProperty);
            }
            set
            {
                this.SetValue(AnswerTextProperty, value);
            }
        }
        public Style QuestionTextStyle
        {
            get
            {
                return (Style)this.GetValue(QuestionTextStyleProperty);
            }
            set
            {
                this.SetValue(QuestionTextStyleProperty, value);
            }
        }
        public Style QuestionTextStyleSelected
        {
            get
            {
                return (Style)this.GetValue(QuestionTextStyleSelectedProperty);
            }
            set
            {
                this.SetValue(QuestionTextStyleSelectedProperty, value);
            }
        }
        public Style QuestionTextStyleNotSelected
        {
            get
            {
                return (Style)this.GetValue(QuestionTextStyleNotSelectedProperty);
            }
            set
            {
                this.SetValue(QuestionTextStyleNotSelectedProperty, value);
            }
        }
        /// <summary>
        /// The row styles are kept apart from the text styles, so each can be assigned on its own
        /// without touching the others.
        /// </summary>
        public Style SpacingRowStyle
        {
            get
            {
                return (Style)this.GetValue(SpacingRowStyleProperty);
            }
            set
            {
                this.SetValue(SpacingRowStyleProperty, value);
            }
        }
        public Style AnswerTextStyle
        {
            get
            {
                return (Style)this.GetValue(AnswerTextStyleProperty);
            }
            set
            {
                this.SetValue(AnswerTextStyleProperty, value);
            }
        }
        public Style AnswerRowStyle
        {
            get
            {
                return (Style)this.GetValue(AnswerRowStyleProperty);
            }
            set
            {
                this.SetValue(AnswerRowStyleProperty, value);
            }
        }
        public Style ImageStyle
        {
            get
            {
                return (Style)this.GetValue(ImageStyleProperty);
            }
            set
            {
                this.SetValue(ImageStyleProperty, value);
            }
        }
        /// <summary>
        /// Within this class, IsQuestionGroup is the only marker that separates a group from a
        /// single question. Both cases share every other property.
        /// </summary>
        public bool IsQuestionGroup
        {
            get
            {
                return (bool)this.GetValue(IsQuestionGroupProperty);
            }
            set
            {
                this.SetValue(IsQuestionGroupProperty, value);
            }
        }
        public bool IsSelected
        {
            get
            {
                return (bool)this.GetValue(IsSelectedProperty);
            }
            set
            {
                this.SetValue(IsSelectedProperty, value);
            }
        }
        /// <summary>
        /// MissingConfiguration and HasMismatch default to false, so a newly built button reports
        /// neither condition until the caller sets them.
        /// </summary>
        public bool MissingConfiguration
        {
            get
            {
                return (bool)this.GetValue(MissingConfigurationProperty);
            }
            set
            {
                this.SetValue(MissingConfigurationProperty, value);
            }
        }
        public bool HasMismatch
        {
            get
            {
                return (bool)this.GetValue(HasMismatchProperty);
            }
            set
            {
                this.SetValue(HasMismatchProperty, value);
            }
        }
    }
}
