/*
 * A WPF user control that shows one question and its answer, with an optional image, binding to
 * its own dependency properties. A caller applies styles afterwards through InitializeStyles from
 * a resource dictionary it supplies. Assigning QAImagePath loads QAImage in one of three ways: it
 * clears the image for an empty path, loads the file when it exists, or loads a packaged
 * missing-image picture otherwise. It then raises PropertyChanged for ImageIsVisible so bindings
 * re-read it.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Interaction logic for GCQandAControl.xaml
    /// </summary>
    public partial class GCQandAControl : UserControl, INotifyPropertyChanged
    {

        public GCQandAControl()
        {
            // Making the control its own DataContext lets the XAML bind directly to QuestionText,
            // AnswerText, QAImage and the other properties below.
            this.DataContext = this;
            InitializeComponent();
        }

        /// <summary>
        /// Each style is looked up by target kind and key in the given dictionary. Call this after
        /// construction, since the named elements exist only once InitializeComponent has run.
        /// </summary>
        public void InitializeStyles(ResourceDictionary stylesFromStylesheet)
        {
            this.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.UserControl, "QuestionAndAnswerControl", stylesFromStylesheet);
            this.textBlockQuestion.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.TextLabel, "QuestionText", stylesFromStylesheet);
            this.textBlockAnswer.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.TextLabel, "AnswerText", stylesFromStylesheet);
            this.image1.Style = ZALDETIA.CommonLibrary.UIHelper.GetStyle(ZALDETIA.CommonLibrary.StyleTarget.Image, "AnswerImage", stylesFromStylesheet);
        }

        public static DependencyProperty QuestionTextProperty = DependencyProperty.Register("QuestionText", typeof(String), typeof(GCQandAControl));
        public string QuestionText
        {
            get { return (string)GetValue(QuestionTextProperty); }
            set { SetValue(QuestionTextProperty, value); }
        }


        /// <summary>
        /// The default brush has alpha 0, so it is fully transparent and no color shows unless a
        /// caller sets one.
        /// </summary>
        public static DependencyProperty GCQAControlColorProperty = DependencyProperty.Register("GCQAControlColor", typeof(Brush), typeof(GCQandAControl), new PropertyMetadata(new SolidColorBrush(Color.FromArgb(0, 0, 0, 0))));
        public System.Windows.Media.Brush GCQAControlColor
        {
            get { return (System.Windows.Media.Brush)GetValue(GCQAControlColorProperty); }
            set { SetValue(GCQAControlColorProperty, value); }
        }

        public static DependencyProperty AnswerTextProperty = DependencyProperty.Register("AnswerText", typeof(String), typeof(GCQandAControl));
        public string AnswerText
        {
            get { return (string)GetValue(AnswerTextProperty); }
            set { SetValue(AnswerTextProperty, value); }
        }

        public static DependencyProperty QAImagePathProperty = DependencyProperty.Register("QAImagePath", typeof(String), typeof(GCQandAControl));
        public string QAImagePath
        {
            get { return (string)GetValue(QAImagePathProperty); }
            // WPF bindings and SetValue calls write the dependency property directly and skip this
            // setter, so the image is only loaded when this CLR property is assigned.
            set
            {
                // If building the Uri or the bitmap throws, the path is already stored but QAImage
                // keeps its previous value and no ImageIsVisible notification is raised.
                try
                {
                    SetValue(QAImagePathProperty, value);
                    if (String.IsNullOrEmpty(value))
                    {
                        QAImage = null;
                    }
                    else if (System.IO.File.Exists(value))
                    {
                        Uri uri = new Uri(QAImagePath);
                        QAImage = new System.Windows.Media.Imaging.BitmapImage(uri);
                    }
                    else
                    {
                        Uri uri = new Uri("pack://application:,,,/PrefsGlobalChanges;Component/resources/XPMissingImage.png");
                        QAImage = new System.Windows.Media.Imaging.BitmapImage(uri);
                    }

                    // ImageIsVisible is computed from QAImagePath rather than stored, so this
                    // event is how bindings learn that it changed.
                    OnPropertyChangedEvent("ImageIsVisible");
                }
                catch
                {
                }
                
            }
        }

        public static DependencyProperty QAImageProperty = DependencyProperty.Register("QAImage", typeof(System.Windows.Media.ImageSource), typeof(GCQandAControl), new PropertyMetadata(null));
        public System.Windows.Media.ImageSource QAImage
        {
            get { return (System.Windows.Media.ImageSource)GetValue(QAImageProperty); }
            set { SetValue(QAImageProperty, value); }
        }
        
        /// <summary>
        /// Collapsed rather than Hidden releases the image's layout space. Any non-empty path
        /// counts as visible, even when the missing-image picture was loaded instead.
        /// </summary>
        public Visibility ImageIsVisible
        {
            get { return String.IsNullOrEmpty(QAImagePath) ? Visibility.Collapsed : Visibility.Visible; }
        }


        public event PropertyChangedEventHandler PropertyChanged;
        protected void OnPropertyChangedEvent(String propName)
        {
            if (this.PropertyChanged != null)
                this.PropertyChanged(this, new PropertyChangedEventArgs(propName));
        }
    }
}
