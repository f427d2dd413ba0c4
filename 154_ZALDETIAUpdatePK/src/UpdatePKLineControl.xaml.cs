/*
 * A WPF row control shows one line's number and message and, once it gets a result with changes, a
 * LineInfoControl detail panel that the user can expand or collapse. The constructor applies
 * styles from the shared dictionary and calls SetDetail with no result, so the toggle starts
 * hidden and no panel exists. Later SetDetail calls and the toggle handler both end in
 * SetExpandCollapse, which shows or hides the panel and adds or strips the ExpandToSeeDetails hint
 * on the message. Scrolling into view waits for the next LayoutUpdated, and the edit button hands
 * this control to the host.
 */
namespace ZALDETIA.UpdatePK
{
    /// <summary>
    /// Interaction logic for UpdatePKLineControl.xaml
    /// </summary>
    public partial class UpdatePKLineControl : System.Windows.Controls.UserControl
    {
        #region Member Variables

        /// <summary>
        /// Receives edit requests through DoEditLine.
        /// </summary>
        private UpdatePKWPF m_oHost;
        /// <summary>
        /// Stays null until SetDetail gets a result with changes, and SetExpandCollapse does
        /// nothing while it is null.
        /// </summary>
        private LineInfoControl m_oLineInfo;
        private bool m_bIsExpanded;
        /// <summary>
        /// Is true while the constructor runs, so the toggle handler ignores Checked or Unchecked
        /// events raised during setup.
        /// </summary>
        private bool m_bLoading;
        private UpdatePKStyleDictionary m_dicStyles;
        /// <summary>
        /// Is passed to every LineInfoControl this row creates.
        /// </summary>
        private bool m_bShowExtraPriceFields;

        #endregion

        #region Dependency Properties

        /// <summary>
        /// Is registered without metadata, so it defaults to false, and this class never sets it
        /// itself.
        /// </summary>
        public static readonly System.Windows.DependencyProperty IsFirstLineProperty =
            System.Windows.DependencyProperty.Register(
            "IsFirstLine",
            typeof(bool),
            typeof(UpdatePKLineControl));

        public static readonly System.Windows.DependencyProperty IsLastLineProperty =
            System.Windows.DependencyProperty.Register(
            "IsLastLine",
            typeof(bool),
            typeof(UpdatePKLineControl));

        public static readonly System.Windows.DependencyProperty IsEvenRowProperty =
            System.Windows.DependencyProperty.Register(
            "IsEvenRow",
            typeof(bool),
            typeof(UpdatePKLineControl));

        #endregion
        #region Properties

        public bool IsFirstLine
        {
            get { return (bool)GetValue(IsFirstLineProperty); }
            set { SetValue(IsFirstLineProperty, value); }
        }

        public bool IsLastLine
        {
            get { return (bool)GetValue(IsLastLineProperty); }
            set { SetValue(IsLastLineProperty, value); }
        }

        public bool IsEvenRow
        {
            get { return (bool)GetValue(IsEvenRowProperty); }
            set { SetValue(IsEvenRowProperty, value); }
        }

        #endregion

        #region Constructor(s)

        /// <summary>
        /// Builds a numbered (non-quote) line by passing false for isQuoteLine.
        /// </summary>
        public UpdatePKLineControl(string lineNumber, string message, UpdatePKWPF host, UpdatePKStyleDictionary styles, bool EditButtonVisible, bool ShowExtraPriceFields)
            : this(lineNumber, message, host, styles, EditButtonVisible, ShowExtraPriceFields, false)
        {
        }

        private bool m_bEditButtonVisible = true;
        public UpdatePKLineControl(string lineNumber, string message, UpdatePKWPF host, UpdatePKStyleDictionary styles, bool EditButtonVisible, bool ShowExtraPriceFields, bool isQuoteLine)
        {
            m_bLoading = true;
            this.InitializeComponent();

            this.m_dicStyles = styles;
            this.Style = this.m_dicStyles["LineControl"];
            this.tbLineNumber.Style = this.m_dicStyles["LineNumberData"];
            this.tbMessage.Style = this.m_dicStyles["DetailText"];
            this.m_oHost = host;
            // Quote lines hide the number, and the converter turns "0" into a uniform zero border
            // on the detail area.
            if (isQuoteLine)
            {
                this.tbLineNumber.Visibility = System.Windows.Visibility.Collapsed;
                System.Windows.ThicknessConverter tc = new System.Windows.ThicknessConverter();

                System.Windows.Thickness t = (System.Windows.Thickness)tc.ConvertFromString("0");
                brdDetail.BorderThickness = t;
            }
            else
            {
                this.tbLineNumber.Text = lineNumber;
            }

            this.tbMessage.Text = message;
            // With a null result this only hides the toggle and clears m_bIsExpanded, and it
            // leaves the edit button alone.
            this.SetDetail(message, null, false);
            this.m_bLoading = false;
            // Is assigned after SetDetail, which is safe because the null-result call never reads
            // this flag.
            this.m_bEditButtonVisible = EditButtonVisible;
            this.m_bShowExtraPriceFields = ShowExtraPriceFields;
        }

        #endregion

        #region Method: EnableEditButton

        public void EnableEditButton(bool enabled)
        {
            this.butEdit.IsEnabled = enabled;
        }

        #endregion

        #region Method: SetDetail

        /// <summary>
        /// A null result only updates the message and hides the toggle. A result without changes
        /// still shows the edit button if allowed, but disabled. A result with changes builds a
        /// fresh panel that starts expanded.
        /// </summary>
        public void SetDetail(string message, ZALDETIA.UpdatePKBusinessLogic.UpdatePKResult result, bool zoomToLine)
        {
            this.tbMessage.Text = message;

            if (result != null && result.HasChanges)
            {
                this.butExpandCollapse.Visibility = System.Windows.Visibility.Visible;
                // Each call with changes replaces any earlier LineInfoControl in the grid, and the
                // current one is kept in m_oLineInfo.
                if (this.m_oLineInfo != null)
                    this.grdLineRightSide.Children.Remove(this.m_oLineInfo);
                this.m_oLineInfo = new LineInfoControl(result, this.m_dicStyles, this.m_bShowExtraPriceFields);

                // Puts the panel in row 1 under the message, spanning both columns.
                System.Windows.Controls.Grid.SetRow(this.m_oLineInfo, 1);
                System.Windows.Controls.Grid.SetColumn(this.m_oLineInfo, 0);
                System.Windows.Controls.Grid.SetColumnSpan(this.m_oLineInfo, 2);
                this.grdLineRightSide.Children.Add(this.m_oLineInfo);
                this.m_bIsExpanded = true;
                // Scrolling waits for the next layout pass so the new panel's size counts.
                if (zoomToLine)
                    this.LayoutUpdated += new System.EventHandler(this.Control_LayoutUpdated);
            }
            else
            {
                // Hidden, unlike Collapsed, keeps the button's space in the layout.
                this.butExpandCollapse.Visibility = System.Windows.Visibility.Hidden;
                // A panel from an earlier call stays in the grid, and SetExpandCollapse below
                // collapses it.
                this.m_bIsExpanded = false;
            }

            if (result != null)
            {
                if (m_bEditButtonVisible)
                {
                    this.butEdit.Visibility = System.Windows.Visibility.Visible;
                }
                // Every incoming result disables editing until EnableEditButton turns it back on.
                this.butEdit.IsEnabled = false;
            }

            this.SetExpandCollapse();
        }

        #endregion
        #region Method: SetExpandCollapse

        private void SetExpandCollapse()
        {
            if (this.m_oLineInfo != null)
            {
                if (this.m_bIsExpanded)
                {
                    this.m_oLineInfo.Visibility = System.Windows.Visibility.Visible;
                    // Cuts from the first occurrence of the hint to the end, so "Saved" plus the
                    // hint becomes "Saved".
                    if (this.tbMessage.Text.EndsWith(resources.Strings.ExpandToSeeDetails))
                        this.tbMessage.Text = this.tbMessage.Text.Remove(this.tbMessage.Text.IndexOf(resources.Strings.ExpandToSeeDetails));
                }
                else
                {
                    this.m_oLineInfo.Visibility = System.Windows.Visibility.Collapsed;
                    // The hint is added only when the toggle is usable and the hint is not already
                    // there, so repeated calls never stack it.
                    if (this.butExpandCollapse.Visibility == System.Windows.Visibility.Visible && this.butExpandCollapse.IsEnabled &&
                        !this.tbMessage.Text.EndsWith(resources.Strings.ExpandToSeeDetails))
                        this.tbMessage.Text += resources.Strings.ExpandToSeeDetails;
                }
            }
        }

        #endregion

        #region Event Handlers

        private void butExpandCollapse_CheckedOrUnchecked(object sender, System.Windows.RoutedEventArgs e)
        {
            if (!this.m_bLoading)
            {
                // Reads the state before the change, so collapsing an expanded row scrolls it into
                // view after it shrinks.
                if (this.m_bIsExpanded)
                    this.LayoutUpdated += new System.EventHandler(this.Control_LayoutUpdated);
                this.m_bIsExpanded = this.butExpandCollapse.IsChecked.Value;
                this.SetExpandCollapse();
            }
        }

        private void Control_LayoutUpdated(object sender, System.EventArgs e)
        {
            // Unsubscribes first so it runs once per subscription; an equal delegate (same target
            // and method) is removed.
            this.LayoutUpdated -= new System.EventHandler(this.Control_LayoutUpdated);
            this.BringIntoView();
        }

        private void butEdit_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // Passes this row so the host knows which line to edit.
            this.m_oHost.DoEditLine(this);
        }

        #endregion
    }
}
