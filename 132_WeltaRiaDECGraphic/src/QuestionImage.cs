using System;
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Image subclass that holds the current status code plus one icon path per status; nothing
    /// here selects or swaps Source, so choosing the icon from ImageType is left to bindings,
    /// styles or triggers that use these properties.
    /// </summary>
    public class QuestionImage : Image 
    {
        /// <summary>
        /// image type used for determining image to display
        /// </summary>
        public int ImageType
        {
            // GetValue returns the effective value, so a style setter, binding or animation can
            // change what this returns without the setter ever being called.
            get { return (int)GetValue(ImageTypeProperty); }
            set { SetValue(ImageTypeProperty, value); }
        }

        /// <summary>
        /// property for strongly typed access
        /// </summary>
        public ImageTypes ImageTypeEnum
        {
            // The cast does no range check, so a stored number with no matching ImageTypes member
            // comes back as an unnamed enum value rather than throwing; callers comparing against
            // members should expect that.
            get { return (ImageTypes)ImageType; }
            // Writes through ImageType so the int dependency property stays the only storage and
            // bindings or triggers on ImageType see changes made through either property.
            set { ImageType = Convert.ToInt32(value); }
        }
        /// <summary>
        /// Registered as int with no metadata, so the default is 0 and no change callback runs;
        /// anything reacting to a new type must watch the property itself.
        /// </summary>
        public static readonly DependencyProperty ImageTypeProperty =
            DependencyProperty.Register("ImageType", typeof(int), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the Locked image type
        /// </summary>
        public string LockedSource
        {
            get { return (string)GetValue(LockedSourceProperty); }
            set { SetValue(LockedSourceProperty, value); }
        }
        /// <summary>
        /// Each source path below is a plain string with a null default and no validation; an unset
        /// or unresolvable path only fails where it is turned into an image.
        /// </summary>
        public static readonly DependencyProperty LockedSourceProperty =
            DependencyProperty.Register("LockedSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the Stop (Hard) image type
        /// </summary>
        public string HardStopSource
        {
            // Like the other sources, assigning a local value here takes precedence over style
            // setters, so setting it in code stops a style from supplying this icon.
            get { return (string)GetValue(HardStopSourceProperty); }
            set { SetValue(HardStopSourceProperty, value); }
        }
        public static readonly DependencyProperty HardStopSourceProperty =
            DependencyProperty.Register("HardStopSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the Stop (Soft) image type
        /// </summary>
        public string SoftStopSource
        {
            get { return (string)GetValue(SoftStopSourceProperty); }
            set { SetValue(SoftStopSourceProperty, value); }
        }
        public static readonly DependencyProperty SoftStopSourceProperty =
            DependencyProperty.Register("SoftStopSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the CannotOrder image type
        /// </summary>
        public string CannotOrderSource
        {
            get { return (string)GetValue(CannotOrderSourceProperty); }
            set { SetValue(CannotOrderSourceProperty, value); }
        }
        public static readonly DependencyProperty CannotOrderSourceProperty =
            DependencyProperty.Register("CannotOrderSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the CannotCertify image type
        /// </summary>
        public string CannotCertifySource
        {
            get { return (string)GetValue(CannotCertifySourceProperty); }
            set { SetValue(CannotCertifySourceProperty, value); }
        }
        public static readonly DependencyProperty CannotCertifySourceProperty =
            DependencyProperty.Register("CannotCertifySource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the InfoLink image type
        /// </summary>
        public string InfoLinkSource
        {
            get { return (string)GetValue(InfoLinkSourceProperty); }
            set { SetValue(InfoLinkSourceProperty, value); }
        }
        public static readonly DependencyProperty InfoLinkSourceProperty =
            DependencyProperty.Register("InfoLinkSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the MatchesPreference image type
        /// </summary>
        public string MatchesPreferenceSource
        {
            get { return (string)GetValue(MatchesPreferenceSourceProperty); }
            set { SetValue(MatchesPreferenceSourceProperty, value); }
        }
        public static readonly DependencyProperty MatchesPreferenceSourceProperty =
            DependencyProperty.Register("MatchesPreferenceSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the DoesNotMatchPreference image type
        /// </summary>
        public string DoesNotMatchPreferenceSource
        {
            get { return (string)GetValue(DoesNotMatchPreferenceSourceProperty); }
            set { SetValue(DoesNotMatchPreferenceSourceProperty, value); }
        }
        public static readonly DependencyProperty DoesNotMatchPreferenceSourceProperty =
            DependencyProperty.Register("DoesNotMatchPreferenceSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the MatchesAssessment image type
        /// </summary>
        public string MatchesAssessmentSource
        {
            get { return (string)GetValue(MatchesAssessmentSourceProperty); }
            set { SetValue(MatchesAssessmentSourceProperty, value); }
        }
        public static readonly DependencyProperty MatchesAssessmentSourceProperty =
            DependencyProperty.Register("MatchesAssessmentSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the Warning image typ
        /// </summary>
        public string WarningSource
        {
            get { return (string)GetValue(WarningSourceProperty); }
            set { SetValue(WarningSourceProperty, value); }
        }
        public static readonly DependencyProperty WarningSourceProperty =
            DependencyProperty.Register("WarningSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the AddsPromotion image type
        /// </summary>
        public string AddsPromotionSource
        {
            get { return (string)GetValue(AddsPromotionSourceProperty); }
            set { SetValue(AddsPromotionSourceProperty, value); }
        }
        public static readonly DependencyProperty AddsPromotionSourceProperty =
            DependencyProperty.Register("AddsPromotionSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the RemovesPromotion image type
        /// </summary>
        public string RemovesPromotionSource
        {
            get { return (string)GetValue(RemovesPromotionSourceProperty); }
            set { SetValue(RemovesPromotionSourceProperty, value); }
        }
        public static readonly DependencyProperty RemovesPromotionSourceProperty =
            DependencyProperty.Register("RemovesPromotionSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// set or get the image associated with the QuestionHasDefaultedAnswer image type
        /// </summary>
        public string QuestionHasDefaultedAnswerSource
        {
            get { return (string)GetValue(QuestionHasDefaultedAnswerSourceProperty); }
            set { SetValue(QuestionHasDefaultedAnswerSourceProperty, value); }
        }
        public static readonly DependencyProperty QuestionHasDefaultedAnswerSourceProperty =
            DependencyProperty.Register("QuestionHasDefaultedAnswerSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// value to show next to the answers on hover
        /// </summary>
        public string AnswerHoverIconSource
        {
            // Separate from the status icons: used beside answers while hovering, independent of
            // ImageType.
            get { return (string)GetValue(AnswerHoverIconSourceProperty); }
            set { SetValue(AnswerHoverIconSourceProperty, value); }
        }
        /// <summary>
        /// The registered name must match the CLR property name exactly, since XAML and bindings
        /// resolve the property by this string; the same applies to every registration here.
        /// </summary>
        public static readonly DependencyProperty AnswerHoverIconSourceProperty =
            DependencyProperty.Register("AnswerHoverIconSource", typeof(string), typeof(QuestionImage));

        /// <summary>
        /// value to show next to the selected answers
        /// </summary>
        public string SelectedAnswerSource
        {
            // Also independent of ImageType; used beside answers that are selected.
            get { return (string)GetValue(SelectedAnswerSourceProperty); }
            set { SetValue(SelectedAnswerSourceProperty, value); }
        }
        public static readonly DependencyProperty SelectedAnswerSourceProperty =
            DependencyProperty.Register("SelectedAnswerSource", typeof(string), typeof(QuestionImage));

    }
}
