/*
 * Shows the presentation files a user may open as a grid of buttons, filters them by search text
 * and opens the chosen file. The constructor reads the user's presentation records and adds a
 * button only for those whose file exists in the TouchQuotePresentations folder next to the
 * running assembly. Each button's width is bound to PresentationWidth, which SizeChanged
 * recomputes. Typing stamps the time and enables a timer whose tick filters the buttons once the
 * user has stopped typing. Loaded then builds the thumbnails one at a time on a worker thread.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.WCF;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using Media = System.Windows.Media;
using Wpf = ZALDETIA.CommonLibrary.UI;
using System.Windows.Media.Imaging;
using ZALDETIA.GeneralUI;
using WeltaRia.CenterpointResources;
using Strings = WeltaRia.CenterpointResources.Strings;
using Task = System.Threading.Tasks.Task;

namespace WeltaRia.TouchQuote
{
    partial class ucTouchQuoteAssessmentPresentations : UserControl, ITouchQuoteForWindowsViewControl
    {
        #region DependencyProperties

        /// <summary>
        /// Registered without metadata, so until a style or XAML sets it the value is the type
        /// default of 0.
        /// </summary>
        public static DependencyProperty NumberOfPresentationsPerLineProperty = DependencyProperty.Register("NumberOfPresentationsPerLine", typeof(int), typeof(ucTouchQuoteAssessmentPresentations));
        public static DependencyProperty DistanceBetweenPresentationsProperty = DependencyProperty.Register("DistanceBetweenPresentations", typeof(double), typeof(ucTouchQuoteAssessmentPresentations));
        public static DependencyProperty PresentationWidthProperty = DependencyProperty.Register("PresentationWidth", typeof(double), typeof(ucTouchQuoteAssessmentPresentations));

        #endregion DependencyProperties

        #region Fields

        /// <summary>
        /// Shared application clock; search timestamps are its ElapsedMilliseconds readings, so
        /// every comparison uses this one source.
        /// </summary>
        private Stopwatch m_oApplicationStopwatch;
        /// <summary>
        /// Clock reading at the last user edit of the search box; 0 means no edit yet, and the
        /// timer tick then does nothing.
        /// </summary>
        internal long m_lLastTouchedSearchField;
        internal GeneralUI.ITouchQuoteForWindowHost HostForm;
        /// <summary>
        /// Starts disabled and is enabled only by a user edit, so it polls only while a search is
        /// pending.
        /// </summary>
        internal System.Windows.Threading.DispatcherTimer m_oTimer = new System.Windows.Threading.DispatcherTimer();

        #endregion Fields

        #region Properties

        /// <summary>
        /// Lower-cased search text that was last applied; it starts empty, so an empty search does
        /// not re-filter the list.
        /// </summary>
        internal string CurrentSearchText { get; set; }
        /// <summary>
        /// While true, text changes stop the timer instead of scheduling a filter, so text set by
        /// code does not trigger a search.
        /// </summary>
        internal bool ProgrammaticallySettingUI { get; set; }

        public bool IsDisplaying { get; set; }
        public bool IsModal { get { return true; } }
        public int NumberOfPresentationsPerLine
        {
            get { return (int)GetValue(NumberOfPresentationsPerLineProperty); }
            set { SetValue(NumberOfPresentationsPerLineProperty, value); }
        }
        public double DistanceBetweenPresentations
        {
            get { return (double)GetValue(DistanceBetweenPresentationsProperty); }
            set { SetValue(DistanceBetweenPresentationsProperty, value); }
        }
        public double PresentationWidth
        {
            get { return (double)GetValue(PresentationWidthProperty); }
            set { SetValue(PresentationWidthProperty, value); }
        }

        #endregion Properties

        #region Constructors

        public ucTouchQuoteAssessmentPresentations(ResourceDictionary Styles, bool InTouchMode, GeneralUI.ITouchQuoteForWindowHost HostForm, ApplicationObject.clsApplicationObject AppObject, Stopwatch ApplicationStopwatch)
        {
            InitializeComponent();

            //Move presentations panel to visual scroll viewer content
            this.grdMain.Children.Remove(this.panelPresentations);
            this.scrollViewerPresentations.SetScrollViewerContent(this.panelPresentations);

            this.HostForm = HostForm;
            this.m_oApplicationStopwatch = ApplicationStopwatch;

            this.Style = UIHelper.GetStyle(StyleTarget.UserControl, "PresentationList", Styles);
            this.scrollViewerPresentations.Initialize(UIHelper.GetStyle(StyleTarget.UserControl, "TouchScrollViewerPresentationList", Styles), InTouchMode);
            this.panelPresentations.Style = UIHelper.GetStyle(StyleTarget.Panel, "PresentationList", Styles);

            this.txtSearch.SetSearchStyles(Styles);

            ControlTemplate oPresentationControlTemplate = (ControlTemplate)this.Resources["ctPresentation"];
            Style oPresentationStyle = UIHelper.GetStyle(StyleTarget.Button, "Presentation", Styles);
            Style oPresentationImageBorderStyle = UIHelper.GetStyle(StyleTarget.Border, "PresentationImage", Styles);
            Style oPresentationImageStyle = UIHelper.GetStyle(StyleTarget.Image, "Presentation", Styles);
            Style oPresentationTextStyle = UIHelper.GetStyle(StyleTarget.TextBlock, "Presentation", Styles);

            string sDirectory = Path.Combine(new FileInfo(Assembly.GetExecutingAssembly().Location).Directory.FullName, "TouchQuotePresentations");

            // Records whose file is missing are skipped without notice, so the list can be shorter
            // than the data.
            foreach (WBCPresentation oPresentation in AppObject.LocalDataAccess.GetTouchQuotePresentations(AppObject.User.UserID))
            {
                FileInfo oFile = new FileInfo(Path.Combine(sDirectory, oPresentation.ActualFileName));

                if (oFile.Exists)
                {
                    PresentationButton oPresentationButton = new PresentationButton();
                    // The full file name, extension included, is shown as the label.
                    oPresentationButton.ButtonText = oFile.Name;
                    oPresentationButton.PresentationFile = oFile;
                    oPresentationButton.Template = oPresentationControlTemplate;
                    // Only the left and top edges get a gap, and DistanceBetweenPresentations is
                    // read once here, so later changes to it do not move existing buttons.
                    oPresentationButton.Margin = new Thickness(DistanceBetweenPresentations, DistanceBetweenPresentations, 0, 0);
                    oPresentationButton.Click += btnPresentation_Click;
                    oPresentationButton.Style = oPresentationStyle;
                    oPresentationButton.ImageBorderStyle = oPresentationImageBorderStyle;
                    oPresentationButton.ImageStyle = oPresentationImageStyle;
                    oPresentationButton.TextStyle = oPresentationTextStyle;

                    // A one-way binding to this control lets a single PresentationWidth change
                    // from SizeChanged resize every button.
                    Binding bindPresentationWidth = new Binding("PresentationWidth");
                    bindPresentationWidth.Source = this;
                    bindPresentationWidth.Mode = BindingMode.OneWay;
                    BindingOperations.SetBinding(oPresentationButton, Button.WidthProperty, bindPresentationWidth);

                    this.panelPresentations.Children.Add(oPresentationButton);
                }
            }

            this.CurrentSearchText = string.Empty;
            this.m_oTimer.IsEnabled = false;
            this.m_oTimer.Tick += new EventHandler(m_oTimer_Tick);
            // A filter runs once the wait time has passed since the last keystroke, and at most
            // one polling interval after that.
            this.m_oTimer.Interval = new TimeSpan(0, 0, 0, 0, this.txtSearch.SearchPollingIntervalMS);
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Opens the clicked button's file, or shows a not-found message if it has gone.
        /// </summary>
        private async void btnPresentation_Click(object sender, RoutedEventArgs e)
        {
            FileInfo oFile = ((PresentationButton)sender).PresentationFile;
            // FileInfo caches Exists from when it was built, so Refresh is needed to see a file
            // deleted after the list was made.
            oFile.Refresh();

            if (oFile.Exists)
            {
                // Passes the full path to Process.Start so the system opens the file.
                Process.Start(oFile.FullName);
            }
            else
            {
                await this.HostForm.ShowMessageBoxAsync(Strings.TQ4WinPresentationFileNotFound, System.Windows.Forms.MessageBoxButtons.OK);
            }
        }

        private void txtSearch_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (this.ProgrammaticallySettingUI)
            {
                m_oTimer.IsEnabled = false;
            }
            else
            {
                m_lLastTouchedSearchField = m_oApplicationStopwatch.ElapsedMilliseconds;
                m_oTimer.IsEnabled = true;
            }
        }

        private void m_oTimer_Tick(object sender, EventArgs e)
        {
            // Runs only while visible, after an edit, and once the wait time has strictly passed.
            // Example: with a 500 ms wait and an edit at 10,000, a tick at 10,400 does nothing and
            // a tick at 10,600 filters. While hidden, the timer keeps ticking.
            if (this.Visibility == Visibility.Visible && m_lLastTouchedSearchField > 0 && (m_lLastTouchedSearchField + this.txtSearch.SearchWaitTimeMS) < m_oApplicationStopwatch.ElapsedMilliseconds)
            {
                String sPreviousSearch = this.CurrentSearchText;
                String sCurrentSearch = (this.txtSearch.Text ?? String.Empty).ToLowerInvariant();

                // Buttons are left alone when the text is unchanged, but the text is still stored
                // and the timer still stops below.
                if (sCurrentSearch != sPreviousSearch)
                {
                    // The cast holds because the constructor adds only PresentationButton children
                    // to this panel.
                    foreach (PresentationButton oButton in this.panelPresentations.Children)
                    {
                        // Empty text shows everything; otherwise the match is a case-insensitive
                        // substring test on the file name, e.g. "Deck" matches "SalesDeck.pptx".
                        bool bMatchSearch = String.IsNullOrEmpty(sCurrentSearch) || oButton.PresentationFile.Name.ToLowerInvariant().Contains(sCurrentSearch.ToLowerInvariant());
                        oButton.Visibility = bMatchSearch ? Visibility.Visible : Visibility.Collapsed;
                    }
                }

                this.CurrentSearchText = sCurrentSearch;
                // Stopping here means the next filter needs a new edit to restart the timer.
                this.m_oTimer.IsEnabled = false;
            }
        }

        private void txtSearch_GotFocus(object sender, RoutedEventArgs e)
        {
            // Focusing the search box brings up the on-screen keyboard.
            UIHelper.DisplayTouchKeyboard(UIHelper.TouchKeyboardLayout.Default);
        }

        private void UserControl_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Reserves the scroll bar width and N+1 gaps before splitting the rest. Example: width
            // 1000, scroll bar 20, 3 per line, gap 10 gives 1000-20-40 = 940, and 940/3 = 313.33
            // floors to 313.
            double dPresentationsPanelWidth = ActualWidth - this.scrollViewerPresentations.PotentialVerticalScrollBarWidth - (this.NumberOfPresentationsPerLine + 1) * this.DistanceBetweenPresentations;
            // Flooring keeps the row total at or below the space reserved, so rounding cannot push
            // the last button onto the next line.
            PresentationWidth = Math.Floor(dPresentationsPanelWidth / this.NumberOfPresentationsPerLine);
        }

        private async void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // Each thumbnail is awaited before the next starts, so images appear one by one while
            // the UI stays responsive.
            foreach (PresentationButton oNextPresentation in this.panelPresentations.Children)
            {
                // Looks up the template's named image part, because the thumbnail is set on it
                // directly and not through the ImageSource property.
                Image oImg = (Image)oNextPresentation.Template.FindName("imgImage", oNextPresentation);

                BitmapSource oBitmapSource = null;

                // The lambda writes the captured variable on a worker thread; it is read only
                // after the await, back on the UI thread.
                await Task.Run(() =>
                {
                    try
                    {
                        // Asks for a 1024 by 1024 image of the file.
                        oBitmapSource = ZALDETIA.CommonLibrary.UI.ImageHelpers.GetImageForFile(oNextPresentation.PresentationFile.FullName, new System.Drawing.Size(Convert.ToInt32(1024), Convert.ToInt32(1024)), false);
                        // Freezing makes the bitmap made on the worker thread usable from the UI
                        // thread.
                        oBitmapSource.Freeze();
                    }
                    catch { oBitmapSource = null; }
                });

                oImg.Source = oBitmapSource;
            }
        }

        #endregion Methods
    }

    /// <summary>
    /// A Button that carries its file and the text, styles and image values its control template
    /// uses.
    /// </summary>
    internal class PresentationButton : Button
    {
        #region DependencyProperties

        /// <summary>
        /// Plain registrations without metadata: each value is null or 0 until assigned.
        /// </summary>
        public static DependencyProperty HeightToWidthRatioProperty = DependencyProperty.Register("HeightToWidthRatio", typeof(double), typeof(PresentationButton));
        public static DependencyProperty ButtonTextProperty = DependencyProperty.Register("ButtonText", typeof(string), typeof(PresentationButton));
        public static DependencyProperty ImageBorderStyleProperty = DependencyProperty.Register("ImageBorderStyle", typeof(Style), typeof(PresentationButton));
        public static DependencyProperty ImageSourceProperty = DependencyProperty.Register("ImageSource", typeof(Media.ImageSource), typeof(PresentationButton));
        public static DependencyProperty ImageStyleProperty = DependencyProperty.Register("ImageStyle", typeof(Style), typeof(PresentationButton));
        public static DependencyProperty TextStyleProperty = DependencyProperty.Register("TextStyle", typeof(Style), typeof(PresentationButton));

        #endregion DependencyProperties

        #region Fields

        /// <summary>
        /// A plain field, not a dependency property, so it cannot be bound. It is set once in the
        /// list constructor and refreshed on click.
        /// </summary>
        public FileInfo PresentationFile;

        #endregion Fields

        #region Properties

        public double HeightToWidthRatio
        {
            get { return (double)GetValue(HeightToWidthRatioProperty); }
            set { SetValue(HeightToWidthRatioProperty, value); }
        }
        public string ButtonText
        {
            get { return (string)GetValue(ButtonTextProperty); }
            set { SetValue(ButtonTextProperty, value); }
        }
        public Style ImageBorderStyle
        {
            get { return (Style)GetValue(ImageBorderStyleProperty); }
            set { SetValue(ImageBorderStyleProperty, value); }
        }
        public Style ImageStyle
        {
            get { return (Style)GetValue(ImageStyleProperty); }
            set { SetValue(ImageStyleProperty, value); }
        }
        public Media.ImageSource ImageSource
        {
            get { return (Media.ImageSource)GetValue(ImageSourceProperty); }
            set { SetValue(ImageSourceProperty, value); }
        }
        public Style TextStyle
        {
            get { return (Style)GetValue(TextStyleProperty); }
            set { SetValue(TextStyleProperty, value); }
        }

        #endregion Properties
    }
}
