using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Implements a generic button that is highly configurable, ranging from no colors, to outline only, to content fill, to background fill, each with hover or highlight states.
    /// Contains logic to support rounding appropriately when color fills are being used.
    /// </summary>
    public class AssessmentButton : GenericWPFButton
    {
        /// <summary>
        /// Registered without metadata, so defaults are the type defaults: 0 for the image limits,
        /// false for IsHighlighted, and null for the brushes, image and geometry.
        /// </summary>
        public static DependencyProperty MaxImageWidthProperty = DependencyProperty.Register("MaxImageWidth", typeof(int), typeof(AssessmentButton));
        public static DependencyProperty MaxImageHeightProperty = DependencyProperty.Register("MaxImageHeight", typeof(int), typeof(AssessmentButton));
        public static DependencyProperty IsHighlightedProperty = DependencyProperty.Register("IsHighlighted", typeof(bool), typeof(AssessmentButton));
        public static DependencyProperty HighlightBrushProperty = DependencyProperty.Register("HighlightBrush", typeof(Brush), typeof(AssessmentButton));
        public static DependencyProperty PressedBrushProperty = DependencyProperty.Register("PressedBrush", typeof(Brush), typeof(AssessmentButton));
        public static DependencyProperty DisabledBrushProperty = DependencyProperty.Register("DisabledBrush", typeof(Brush), typeof(AssessmentButton));

        public static DependencyProperty ImageSourceProperty = DependencyProperty.Register("ImageSource", typeof(ImageSource), typeof(AssessmentButton));
        public static DependencyProperty GeometryProperty = DependencyProperty.Register("Geometry", typeof(Geometry), typeof(AssessmentButton));
        private static ResourceDictionary m_oSharedButtonResources;

        public AssessmentButton()
            : base()
        {
            // The template is a local value, so it outranks a Template setter in any Style
            // assigned to the button, including the Styles set in ucPromptNumber.
            Template = (ControlTemplate)SharedButtonResources["templateAssessmentButton"];
        }

        /// <summary>
        /// In the event an image is set for a template, buttons should constrain the display of the image to be this size or less. This value is ignored if an image isn't set in some way.
        /// </summary>
        public int MaxImageWidth
        {
            get
            {
                return (int)GetValue(MaxImageWidthProperty);
            }
            set
            {
                SetValue(MaxImageWidthProperty, value);
            }
        }

        /// <summary>
        /// In the event an image is set for a template, buttons should constrain the display of the image to be this size or less. This value is ignored if an image isn't set in some way.
        /// </summary>
        public int MaxImageHeight
        {
            get
            {
                return (int)GetValue(MaxImageHeightProperty);
            }
            set
            {
                SetValue(MaxImageHeightProperty, value);
            }
        }

        /// <summary>
        /// If TRUE, the button is displayed in its highlighted state. This property can be used for toggle buttons.
        /// </summary>
        public bool IsHighlighted
        {
            get
            {
                return (bool)GetValue(IsHighlightedProperty);
            }
            set
            {
                SetValue(IsHighlightedProperty, value);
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

        public Brush PressedBrush
        {
            get
            {
                return (Brush)GetValue(PressedBrushProperty);
            }
            set
            {
                SetValue(PressedBrushProperty, value);
            }
        }

        public Brush DisabledBrush
        {
            get
            {
                return (Brush)GetValue(DisabledBrushProperty);
            }
            set
            {
                SetValue(DisabledBrushProperty, value);
            }
        }

        /// <summary>
        /// Sets the button's ImageSource property, which if set displays an entire image within the button respecting the MaxImageWidth and MaxImageHeight properties to size.
        /// </summary>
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

        public Geometry Geometry
        {
            get
            {
                return (Geometry)GetValue(GeometryProperty);
            }
            set
            {
                SetValue(GeometryProperty, value);
            }
        }

        /// <summary>
        /// This dictionary is loaded once and then used to control the appearance and behavior of AssessmentButtons.
        /// </summary>
        public static ResourceDictionary SharedButtonResources
        {
            get
            {
                // Loaded on first access and then kept for the process.
                // SolidColorRectangularWPFButton reads its template from here too, so the first
                // button of either type pays for the load.
                if (m_oSharedButtonResources == null)
                {
                    m_oSharedButtonResources = new ResourceDictionary();
                    // Component path into the GeneralUI assembly's compiled resources; renaming or
                    // moving that XAML breaks every button constructor.
                    m_oSharedButtonResources.Source = new Uri("/GeneralUI;component/resourcesAssessmentButton.xaml", UriKind.RelativeOrAbsolute);
                }

                return m_oSharedButtonResources;
            }
        }
    }
}
