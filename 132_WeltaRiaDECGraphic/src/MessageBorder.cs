using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// An extension class for border controls. This contains additional properties to indicate whether a message is selected or not.
    /// </summary>
    public class MessageBorder : Border
    {
        /// <summary>
        /// Identifies the dependency property.
        /// </summary>
        public static readonly DependencyProperty IsSelectedProperty =
            DependencyProperty.Register("IsSelected", typeof(bool), typeof(MessageBorder));
        /// <summary>
        /// Identifies the dependency property.
        /// </summary>
        public static readonly DependencyProperty IsTopMessageProperty =
            DependencyProperty.Register("IsTopMessage", typeof(bool), typeof(MessageBorder));

        /// <summary>
        /// Gets or sets a value indicating whether the message is selected or not.
        /// </summary>
        /// <value><c>true</c> if the message is selected; otherwise, <c>false</c> .</value>
        public bool IsSelected
        {
            get { return (bool)GetValue(IsSelectedProperty); }
            set { SetValue(IsSelectedProperty, value); }
        }
        /// <summary>
        /// Gets or sets a value indicating whether the message is the top message or not.
        /// </summary>
        /// <value><c>true</c> if the message is the top message; otherwise, <c>false</c> .</value>
        public bool IsTopMessage
        {
            get { return (bool)GetValue(IsTopMessageProperty); }
            set { SetValue(IsTopMessageProperty, value); }
        }
    }
}
