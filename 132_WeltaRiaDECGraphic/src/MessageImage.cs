using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// An extension class for image controls. This contains an additional property to indicate limitation level.
    /// </summary>
    public class MessageImage : Image
    {
        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty LimitationLevelProperty =
            DependencyProperty.Register("LimitationLevel", typeof(int), typeof(MessageImage));

        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty HardStopSourceProperty =
            DependencyProperty.Register("HardStopSource", typeof(string), typeof(MessageImage));

        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty SoftStopSourceProperty =
            DependencyProperty.Register("SoftStopSource", typeof(string), typeof(MessageImage));

        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty UnitIsCompleteSourceProperty =
            DependencyProperty.Register("UnitIsCompleteSource", typeof(string), typeof(MessageImage));

        /// <summary>
        /// Dependency property.
        /// </summary>
        public static readonly DependencyProperty MullAssessmentSourceProperty =
            DependencyProperty.Register("MullAssessmentSource", typeof(string), typeof(MessageImage));

        /// <summary>
        /// Gets or sets limitation level.
        /// </summary>
        public int LimitationLevel
        {
            get { return (int)GetValue(LimitationLevelProperty); }
            set { SetValue(LimitationLevelProperty, value); }
        }

        /// <summary>
        /// Gets or sets the path of image to use for hard stop.
        /// </summary>
        public string HardStopSource
        {
            // The default is null, so reading before
            // assignment returns null.
            get { return (string)GetValue(HardStopSourceProperty); }
            set { SetValue(HardStopSourceProperty, value); }
        }

        /// <summary>
        /// Gets or sets the path of image to use for soft stop.
        /// </summary>
        public string SoftStopSource
        {
            get { return (string)GetValue(SoftStopSourceProperty); }
            set { SetValue(SoftStopSourceProperty, value); }
        }

        /// <summary>
        /// Gets or sets the path of image to use for unitIsCompleteMessage.
        /// </summary>
        public string UnitIsCompleteSource
        {
            get { return (string)GetValue(UnitIsCompleteSourceProperty); }
            set { SetValue(UnitIsCompleteSourceProperty, value); }
        }
    }
}
