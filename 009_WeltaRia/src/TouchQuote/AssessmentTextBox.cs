/*
 * Gives a text box the extra dependency properties its control template binds to: display name,
 * required and first flags, field-name brush, border and image styles, and search timings. The
 * constructor sets defaults and applies a template taken from a resource dictionary that is loaded
 * once and shared by every instance. SetSearchStyles later swaps in styles looked up in a
 * dictionary the caller supplies. IsAnswered reports whether any text has been entered.
 */
using Windows = System.Windows;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using WinMedia = System.Windows.Media;
using System;
using System.Windows.Media.Effects;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.TouchQuote
{
    public class AssessmentTextBox : System.Windows.Controls.TextBox, IProjectInformationField
    {
        #region Constructors

        /// <summary>
        /// Values set here are local values, so they take precedence over setters in any Style
        /// applied later; the Template chosen here stays even after SetSearchStyles replaces the
        /// Style.
        /// </summary>
        public AssessmentTextBox()
        {
            FieldNameForeground = new SolidColorBrush(Color.FromRgb(229, 229, 229));
            SearchWaitTimeMS = 1000;
            SearchPollingIntervalMS = 500;
            // The first construction in the process triggers loading of the shared dictionary; the
            // cast throws if the entry under this key is not a ControlTemplate.
            Template = (ControlTemplate)SharedTextBoxResources["ctAssessmentTextField"];
        }

        #endregion

        #region Dependency Properties

        /// <summary>
        /// Registered without metadata, so the string, brush and style properties start as null,
        /// the flags as false and the timings as 0; the constructor overrides the brush and both
        /// timings.
        /// </summary>
        public static Windows.DependencyProperty FieldDisplayNameProperty = Windows.DependencyProperty.Register("FieldDisplayName", typeof(string), typeof(AssessmentTextBox));
        public static Windows.DependencyProperty IsRequiredProperty = Windows.DependencyProperty.Register("IsRequired", typeof(bool), typeof(AssessmentTextBox));
        public static Windows.DependencyProperty IsFirstProperty = Windows.DependencyProperty.Register("IsFirst", typeof(bool), typeof(AssessmentTextBox));
        public static Windows.DependencyProperty FieldNameForegroundProperty = Windows.DependencyProperty.Register("FieldNameForeground", typeof(Brush), typeof(AssessmentTextBox));
        public static Windows.DependencyProperty BorderStyleProperty = Windows.DependencyProperty.Register("BorderStyle", typeof(Windows.Style), typeof(AssessmentTextBox));
        public static Windows.DependencyProperty BorderStyleNoContentProperty = Windows.DependencyProperty.Register("BorderStyleNoContent", typeof(Windows.Style), typeof(AssessmentTextBox));
        public static Windows.DependencyProperty ImageStyleProperty = Windows.DependencyProperty.Register("ImageStyle", typeof(Windows.Style), typeof(AssessmentTextBox));
        public static Windows.DependencyProperty SearchWaitTimeMSProperty = Windows.DependencyProperty.Register("SearchWaitTimeMS", typeof(int), typeof(AssessmentTextBox));
        public static Windows.DependencyProperty SearchPollingIntervalMSProperty = Windows.DependencyProperty.Register("SearchPollingIntervalMS", typeof(int), typeof(AssessmentTextBox));

        #endregion

        #region IProjectInformationField

        /// <summary>
        /// A plain CLR property rather than a dependency property, so setting it raises no change
        /// notification for bindings.
        /// </summary>
        public string FieldDisplayNameSaved { get; set; }

        public string FieldDisplayName
        {
            get { return (string)GetValue(FieldDisplayNameProperty); }
            set { SetValue(FieldDisplayNameProperty, value); }
        }

        public bool IsAnswered
        {
            // Any non-empty text counts, so text of only spaces is answered while null or empty
            // text is not.
            get { return !string.IsNullOrEmpty(this.Text); }
        }

        public bool IsRequired
        {
            get { return (bool)GetValue(IsRequiredProperty); }
            set { SetValue(IsRequiredProperty, value); }
        }

        public bool IsFirst
        {
            get { return (bool)GetValue(IsFirstProperty); }
            set { SetValue(IsFirstProperty, value); }
        }

        #endregion

        #region Colors

        public Brush FieldNameForeground
        {
            get { return (Brush)GetValue(FieldNameForegroundProperty); }
            set { SetValue(FieldNameForegroundProperty, value); }
        }        

        #endregion

        #region Border

        public Style BorderStyle
        {
            get { return (Style)GetValue(BorderStyleProperty); }
            set { SetValue(BorderStyleProperty, value); }
        }

        public Style BorderStyleNoContent
        {
            get { return (Style)GetValue(BorderStyleNoContentProperty); }
            set { SetValue(BorderStyleNoContentProperty, value); }
        }

        #endregion

        #region Image

        public Style ImageStyle
        {
            get { return (Style)GetValue(ImageStyleProperty); }
            set { SetValue(ImageStyleProperty, value); }
        }

        #endregion

        #region Searching

        public int SearchWaitTimeMS
        {
            get { return (int)GetValue(SearchWaitTimeMSProperty); }
            set { SetValue(SearchWaitTimeMSProperty, value); }
        }

        public int SearchPollingIntervalMS
        {
            get { return (int)GetValue(SearchPollingIntervalMSProperty); }
            set { SetValue(SearchPollingIntervalMSProperty, value); }
        }

        /// <summary>
        /// Replaces the text box style and the three styles the template uses, each found by target
        /// kind and key in the given dictionary; the border has separate styles for the
        /// with-content and no-content states.
        /// </summary>
        internal void SetSearchStyles(ResourceDictionary Styles)
        {
            this.Style = UIHelper.GetStyle(StyleTarget.TextBox, "Search", Styles);
            this.BorderStyle = UIHelper.GetStyle(StyleTarget.Border, "Search", Styles);
            this.BorderStyleNoContent = UIHelper.GetStyle(StyleTarget.Border, "SearchNoContent", Styles);
            this.ImageStyle = UIHelper.GetStyle(StyleTarget.Image, "Search", Styles);
        }

        #endregion

        #region Shared Resources 

        private static ResourceDictionary m_oSharedTextBoxResources;

        /// <summary>
        /// This loads style information for the Assessment box at one time.
        /// </summary>
        /// <remarks>
        /// Since the control is specific to this one view, no big deal to make this static and shared across one instance of this control.
        /// </remarks>
        public static ResourceDictionary SharedTextBoxResources
        {
            get 
            {
                // The first get creates the dictionary and every later get returns that same
                // object, so all controls share its resources.
                if (m_oSharedTextBoxResources == null)
                {
                    m_oSharedTextBoxResources = new ResourceDictionary();

                    // Setting Source loads the XAML immediately from a component path in another
                    // assembly; if loading throws, the field already holds the new empty
                    // dictionary, so later gets return it without loading again.
                    m_oSharedTextBoxResources.Source = new Uri("/CenterpointForm;component/TouchQuoteForWindowsOS/Controls/AssessmentTextBoxResources.xaml", UriKind.RelativeOrAbsolute);
                }

                return m_oSharedTextBoxResources; 
            }
        }

        #endregion
    }
}
