/*
 * Base WPF button that registers two dependency properties, ButtonText and ButtonPadding, and
 * wraps them in GetValue/SetValue properties so they can be bound and styled. It sets no template
 * itself; subclasses assign one, and ucPromptNumber's keypad handler reads ButtonText as the text
 * to insert.
 */
using System.Windows;
using System.Windows.Controls;

namespace ZALDETIA.GeneralUI
{
    public class GenericWPFButton : Button
    {
        /// <summary>
        /// Both properties are registered without metadata, so an unset ButtonText reads null and
        /// an unset ButtonPadding reads a zero Thickness.
        /// </summary>
        public static DependencyProperty ButtonTextProperty = DependencyProperty.Register("ButtonText", typeof(string), typeof(GenericWPFButton));
        public static DependencyProperty ButtonPaddingProperty = DependencyProperty.Register("ButtonPadding", typeof(Thickness), typeof(GenericWPFButton));

        public GenericWPFButton()
            : base()
        {
        }

        /// <summary>
        /// Sets the ButtonText for the button.
        /// </summary>
        public string ButtonText
        {
            get
            {
                return (string)GetValue(ButtonTextProperty);
            }
            set
            {
                SetValue(ButtonTextProperty, value);
            }
        }

        /// <summary>
        /// Padding applied to the button's content.
        /// </summary>
        public Thickness ButtonPadding
        {
            get
            {
                return (Thickness)GetValue(ButtonPaddingProperty);
            }
            set
            {
                SetValue(ButtonPaddingProperty, value);
            }
        }
    }
}
