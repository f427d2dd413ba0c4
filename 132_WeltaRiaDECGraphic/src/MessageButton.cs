/*
 * A WPF button that shows one configurator message. The constructor copies the message's text and
 * its level, as an int, into dependency properties. It then applies the "LimitationMessage" style
 * from the given dictionary, so the template can choose its look from the level.
 */
using System.Windows.Controls;
using System.Windows;
using System.Windows.Controls.Primitives;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    internal class MessageButton : Button
    {
        public static DependencyProperty MessageTextProperty = DependencyProperty.Register("MessageText", typeof(string), typeof(MessageButton));
        /// <summary>
        /// Stored as an int rather than the enum, so templates and triggers compare against the
        /// enum's underlying numbers.
        /// </summary>
        public static DependencyProperty LimitationLevelProperty = DependencyProperty.Register("LimitationLevel", typeof(int), typeof(MessageButton));
        public static DependencyProperty ImageStyleProperty = DependencyProperty.Register("ImageStyle", typeof(Style), typeof(MessageButton));
        public static DependencyProperty TextStyleProperty = DependencyProperty.Register("TextStyle", typeof(Style), typeof(MessageButton));

        /// <summary>
        /// MessageInfo must not be null. ImageStyle and TextStyle are not set here and stay null
        /// unless the applied Style or a caller sets them. The level comes through
        /// MessageInfo.LimitationLevel, so it is already the enum's underlying number.
        /// </summary>
        public MessageButton(AssessmentConfiguratorMessage MessageInfo, ResourceDictionary Styles)
        {
            this.MessageText = MessageInfo.MessageText;
            this.LimitationLevel = MessageInfo.LimitationLevel;
            this.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(StyleTarget.RightReference, "LimitationMessage", Styles);
        }

        public string MessageText
        {
            get
            {
                return (string)this.GetValue(MessageTextProperty);
            }
            set
            {
                this.SetValue(MessageTextProperty, value);
            }
        }
        public int LimitationLevel
        {
            get
            {
                return (int)this.GetValue(LimitationLevelProperty);
            }
            set
            {
                this.SetValue(LimitationLevelProperty, value);
            }
        }
        public Style ImageStyle
        {
            get
            {
                return (Style)GetValue(ImageStyleProperty);
            }
            set
            {
                SetValue(ImageStyleProperty, value);
            }
        }
        public Style TextStyle
        {
            get
            {
                return (Style)GetValue(TextStyleProperty);
            }
            set
            {
                SetValue(TextStyleProperty, value);
            }
        }
    }
}
