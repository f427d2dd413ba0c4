/*
 * A WPF Button that carries one multiple-choice answer's display state as dependency properties
 * for its control template and triggers to bind to: text, image, selection flag, highlight brush
 * and a limit on text height. SetStyles takes three styles from one resource dictionary under the
 * same "MultiChoiceAnswer" key: one for the button, one for its image and one for its text. Every
 * property is registered without metadata, so unset values read back as false, 0.0 or null.
 * Changes reach the UI only through bindings and triggers, not through code here.
 */
using System.Windows.Controls;
using System.Windows;
using WeltaRia.BusinessLogic;
using System.Windows.Media;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DECGraphic
{
    internal class AssessmentConfiguratorMultiChoiceAnswer : Button
    {
        /// <summary>
        /// Each registered name must match its CLR wrapper's name for XAML bindings to find it.
        /// With no metadata, Selected defaults to false and TextMaxHeight defaults to 0.0.
        /// </summary>
        public static DependencyProperty SelectedProperty = DependencyProperty.Register("Selected", typeof(bool), typeof(AssessmentConfiguratorMultiChoiceAnswer));
        public static DependencyProperty TextMaxHeightProperty = DependencyProperty.Register("TextMaxHeight", typeof(double), typeof(AssessmentConfiguratorMultiChoiceAnswer));
        /// <summary>
        /// This is a plain field, not a dependency property, so it can't be bound or styled and
        /// raises no change notice. It only carries the answer's business object for code that
        /// holds the button.
        /// </summary>
        public AnswerTag AnswerTag;

        public static DependencyProperty ImageSourceProperty = DependencyProperty.Register("ImageSource", typeof(ImageSource), typeof(AssessmentConfiguratorMultiChoiceAnswer));
        public static DependencyProperty ImageStyleProperty = DependencyProperty.Register("ImageStyle", typeof(Style), typeof(AssessmentConfiguratorMultiChoiceAnswer));
        public static DependencyProperty TextStyleProperty = DependencyProperty.Register("TextStyle", typeof(Style), typeof(AssessmentConfiguratorMultiChoiceAnswer));
        public static DependencyProperty TextProperty = DependencyProperty.Register("Text", typeof(string), typeof(AssessmentConfiguratorMultiChoiceAnswer));
        public static DependencyProperty HighlightBrushProperty = DependencyProperty.Register("HighlightBrush", typeof(Brush), typeof(AssessmentConfiguratorMultiChoiceAnswer));

        /// <summary>
        /// Replaces the button's own Style as well as ImageStyle and TextStyle. The lookup is by
        /// style target plus key, so all three parts share the "MultiChoiceAnswer" key and differ
        /// only in target.
        /// </summary>
        public void SetStyles(ResourceDictionary Styles)
        {
            Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(StyleTarget.RightReference, "MultiChoiceAnswer", Styles);
            ImageStyle = ZALDETIA.CommonLibrary.UIHelper.GetStyle(StyleTarget.ImageControl, "MultiChoiceAnswer", Styles);
            TextStyle = ZALDETIA.CommonLibrary.UIHelper.GetStyle(StyleTarget.TextBlock, "MultiChoiceAnswer", Styles);
        }

        /// <summary>
        /// Bindings set dependency properties through SetValue directly and bypass these wrappers,
        /// so logic added to a setter would not run for bound values.
        /// </summary>
        public bool Selected
        {
            get
            {
                return (bool)GetValue(SelectedProperty);
            }
            set
            {
                SetValue(SelectedProperty, value);
            }
        }

        public double TextMaxHeight
        {
            get
            {
                return (double)GetValue(TextMaxHeightProperty);
            }
            set
            {
                SetValue(TextMaxHeightProperty, value);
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

        public ImageSource ImageSource
        {
            get
            {
                return (ImageSource)GetValue(ImageSourceProperty);
            }
            set
            {
                SetValue(ImageSourceProperty, value);
            }
        }

        public string Text
        {
            get
            {
                return (string)GetValue(TextProperty);
            }
            set
            {
                SetValue(TextProperty, value);
            }
        }

        public Brush HighlightBrush
        {
            get
            {
                return (Brush)GetValue(HighlightBrushProperty);
            }
            set
            {
                SetValue(HighlightBrushProperty, value);
            }
        }


    }
}
