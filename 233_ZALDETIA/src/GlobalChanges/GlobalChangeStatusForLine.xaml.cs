using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media.Animation;


using ZALDETIA.CommonLibrary;
using WeltaRia;



namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Interaction logic for GlobalChangeStatusForLine.xaml
    /// </summary>
    public partial class GlobalChangeStatusForLine : UserControl
    {
        public static readonly DependencyProperty IsFirstLineProperty =
            DependencyProperty.Register("IsFirstLine", typeof(bool), typeof(GlobalChangeStatusForLine));

        public static readonly DependencyProperty IsLastLineProperty =
            DependencyProperty.Register("IsLastLine", typeof(bool), typeof(GlobalChangeStatusForLine));

        public static readonly DependencyProperty IsEvenRowProperty =
            DependencyProperty.Register("IsEvenRow", typeof(bool), typeof(GlobalChangeStatusForLine));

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


        /// <summary>
        /// Parent host control
        /// </summary>
        GlobalChangeStatusWPF Host
        {
            get;

            set;
        }


        /// <summary>
        /// Detail control
        /// </summary>
        public GlobalChangeStatusDetail DetailControl
        {
            get;
            set;
        }


        /// <summary>
        /// Collection of results
        /// </summary>
        public GlobalChangesResultInfoList Results
        {
            get;

            set;
        }


        #region styles

        /// <summary>
        /// Bullet (on detail lines) style
        /// </summary>
        public Style BulletStyle
        {
            get;
            set;
        }

        /// <summary>
        /// Detail text style
        /// </summary>
        public Style DetailTextStyle
        {
            get;
            set;
        }

        /// <summary>
        /// List view item style
        /// </summary>
        public Style DetailListViewItemStyle
        {
            get;
            set;
        }

        /// <summary>
        /// Detail column header style
        /// </summary>
        public Style ColumnHeaderStyle
        {
            get;
            set;
        }


        /// <summary>
        /// Header text style
        /// </summary>
        public Style DetailHeaderTextStyle
        {
            get;
            set;
        }

        /// <summary>
        /// Data text style
        /// </summary>
        public Style DetailDataTextStyle
        {
            get;
            set;
        }

        /// <summary>
        /// Style for the detail control
        /// </summary>
        public Style DetailControlStyle
        {
            get;
            set;
        }

        /// <summary>
        /// Soft limitation style
        /// </summary>
        public Style SoftLimitationStyle
        {
            get;
            set;
        }
        /// <summary>
        /// Hard limitation style
        /// </summary>
        public Style HardLimitationStyle
        {
            get;
            set;
        }

        #endregion


        /// <summary>
        /// Contructor
        /// </summary>
        /// <param name="LineNumber">String for line number</param>
        /// <param name="Detail">Detail text</param>
        /// <param name="Host">Host UI</param>
        /// <param name="ControlStyle">Style for the per-line user control</param>
        /// <param name="BulletStyle">Bullet (on detail lines) style</param>
        /// <param name="DetailTextStyle">Detail text style</param>
        /// <param name="DetailListViewItemStyle">List view item style</param>
        /// <param name="DetailHeaderTextStyle">Header text style</param>
        /// <param name="DetailDataTextStyle">Data text style</param>
        /// <param name="DetailControlStyle">Style for the detail control</param>
        /// <param name="LineNumberPerLineStyle">Style for the line number text</param>
        /// <param name="SoftLimitationStyle">Soft limitation style</param>
        /// <param name="HardLimitationStyle">Hard limitation style</param>
        /// <param name="ColumnHeaderStyle">Detail column header style</param>
        public GlobalChangeStatusForLine(string LineNumber,
                                         List<string> Detail,
                                         GlobalChangeStatusWPF Host,
                                         Style ControlStyle,
                                         Style BulletStyle,
                                         Style DetailTextStyle,
                                         Style DetailListViewItemStyle,
                                         Style DetailHeaderTextStyle,
                                         Style DetailDataTextStyle,
                                         Style DetailControlStyle,
                                         Style LineNumberPerLineStyle,
                                         Style SoftLimitationStyle,
                                         Style HardLimitationStyle,
                                         Style ColumnHeaderStyle)
        {
            InitializeComponent();

            this.Style = ControlStyle;

            // set up styles
            this.BulletStyle = BulletStyle;
            this.DetailTextStyle = DetailTextStyle;
            this.DetailListViewItemStyle = DetailListViewItemStyle;
            this.DetailHeaderTextStyle = DetailHeaderTextStyle;
            this.DetailDataTextStyle = DetailDataTextStyle;
            this.DetailControlStyle = DetailControlStyle;
            this.tbLineNumber.Style = LineNumberPerLineStyle;
            this.SoftLimitationStyle = SoftLimitationStyle;
            this.HardLimitationStyle = HardLimitationStyle;
            this.ColumnHeaderStyle = ColumnHeaderStyle;

            // sore host
            this.Host = Host;

            // set to collapsed
            this.butExpandCollapse.IsChecked = false;

            // set up line items
            tbLineNumber.Text = LineNumber;
            // The styles must be stored before SetDetail runs, because new detail lines take
            // BulletStyle and DetailTextStyle from the properties at the moment they are created.
            SetDetail(Detail);
        }


        /// <summary>
        /// Populate detail text
        /// </summary>
        public void SetDetail(List<String> DetailText)
        {
            // Reuses existing child lines and only adds new ones, so repeated calls don't rebuild
            // the panel. Lines beyond the new count are collapsed rather than removed. A null or
            // empty list collapses every line, and the collapsed lines are reused by later calls.
            int Count = 0;

            if (DetailText != null)
            {
                for (int i = 0; i < DetailText.Count; i++)
                {
                    GlobalChangeStatusDetailTextLine DetailLine;
                    // Every child of stackPanelDetailText is assumed to be a
                    // GlobalChangeStatusDetailTextLine. Adding any other element here breaks these
                    // casts.
                    if (stackPanelDetailText.Children.Count > i)
                        DetailLine = (GlobalChangeStatusDetailTextLine)stackPanelDetailText.Children[i];
                    else
                    {
                        DetailLine = new GlobalChangeStatusDetailTextLine(this.BulletStyle, this.DetailTextStyle);
                        stackPanelDetailText.Children.Add(DetailLine);
                    }
                    DetailLine.DetailText = DetailText[i];
                    DetailLine.Visibility = Visibility.Visible;
                }

                Count = DetailText.Count;
            }

            for (int i = Count; i < stackPanelDetailText.Children.Count; i++)
                ((GlobalChangeStatusDetailTextLine)stackPanelDetailText.Children[i]).Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// Set expand/collapse based on availability of detail
        /// </summary>
        /// <param name="ExpandCollapseAvailable">True if expand/collapse button should be visible</param>
        public void SetExpandCollapseAvailable(bool ExpandCollapseAvailable)
        {
            butExpandCollapse.Visibility = ExpandCollapseAvailable ? Visibility.Visible : Visibility.Collapsed;
        }

        /// <summary>
        /// Show or hide the Results button
        /// </summary>
        public void RefreshMessagesButton()
        {
            // Tag must hold a GlobalChangesTag before this is called. A null or different Tag
            // throws.
            butMessages.Visibility = ((GlobalChangesTag)this.Tag).HasMessageInfo() ? Visibility.Visible : Visibility.Collapsed;
        }


        /// <summary>
        /// Update the limitations icon
        /// </summary>
        public void UpdateLimitationsIcon(bool HasSoftLimitation, bool HasHardLimitation)
        {
            Visibility Visibility;
            Style Style;

            // A hard limitation takes precedence over a soft one when both are set. With neither
            // set, the icon is collapsed and its style is cleared.
            if (HasHardLimitation)
            {
                Style = HardLimitationStyle;
                Visibility = Visibility.Visible;
            }
            else if (HasSoftLimitation)
            {
                Style = SoftLimitationStyle;
                Visibility = Visibility.Visible;
            }
            else
            {
                Style = null;
                Visibility = Visibility.Collapsed;
            }

            imgLimitation.Style = Style;
            imgLimitation.Visibility = Visibility;
        }

        /// <summary>
        /// When the form is reopened after an edit, we need to clear the expanded results and prepare to refresh it later if needed
        /// </summary>
        public void AfterEdit()
        {
            // The detail control is only hidden, not discarded. It is also left bound to the old
            // Results, so re-expanding shows that same grid unless DetailControl or Results are
            // replaced elsewhere.
            SetExpandCollapseAvailable(false);
            if (DetailControl != null)
                DetailControl.Visibility = Visibility.Collapsed;

            ((GlobalChangesTag)this.Tag).LimitationsXML = null;
            ((GlobalChangesTag)this.Tag).PKUpdateMessages = null;
            ((GlobalChangesTag)this.Tag).ErrorMessage = null;
            // Runs after the three message fields are nulled, so the Results button is hidden when
            // no other message information remains.
            this.RefreshMessagesButton();

            List<string> Detail = new List<string>();
            Detail.Add(PrefsGlobalChangesResources.Strings.LineHasBeenEditedSinceGlobalChangesWereApplied);
            SetDetail(Detail);
            // Only the style is cleared here. The visibility is left as it was, unlike in
            // UpdateLimitationsIcon.
            imgLimitation.Style = null;
        }


        /// <summary>
        /// Enable edit button
        /// </summary>
        public void EnableEditButton()
        {
            this.butEdit.Visibility = Visibility.Visible;
        }


        /// <summary>
        /// Show/hide detail control
        /// </summary>
        private void butExpandCollapse_CheckedOrUnchecked(object sender, RoutedEventArgs e)
        {
            Visibility NewVisibility;

            if (butExpandCollapse.IsChecked.Value)
            {
                // The detail grid is built lazily on first expand. Its column widths are copied
                // from the host's first detail control, so a newly opened grid lines up with the
                // ones already shown.
                if (DetailControl == null)
                {
                    DetailControl = new GlobalChangeStatusDetail(Results,
                                                                 Host.GetFirstDetailControl(this),
                                                                 DetailListViewItemStyle,
                                                                 DetailHeaderTextStyle,
                                                                 DetailDataTextStyle,
                                                                 ColumnHeaderStyle,
                                                                 DetailControlStyle);
                    DetailControl.ColumnResized += new EventHandler(DetailControl_ColumnResized);

                    Grid.SetRow(DetailControl, 1);
                    Grid.SetColumn(DetailControl, 0);
                    // Placed in row 1 of the right-hand grid and spanning its three columns, so
                    // the detail grid sits under the detail text, Results button and Edit button.
                    Grid.SetColumnSpan(DetailControl, 3);

                    grdLineRightSide.Children.Add(DetailControl);
                }

                NewVisibility = Visibility.Visible;
                // BringIntoView is deferred until layout has run, because the new grid has no size
                // yet at this point. The handler unsubscribes itself, so it fires once per expand.
                this.LayoutUpdated += new EventHandler(Control_LayoutUpdated);
            }
            else
                NewVisibility = Visibility.Collapsed;

            // On collapse DetailControl is non-null only if the control was expanded earlier.
            // Unchecking without a prior expand would throw.
            DetailControl.Visibility = NewVisibility;
        }

        /// <summary>
        /// Bring this control into view - called when expanding detail
        /// </summary>
        private void Control_LayoutUpdated(object sender, EventArgs e)
        {
            // Removing with a new delegate works because delegates compare equal by target and
            // method.
            this.LayoutUpdated -= new EventHandler(Control_LayoutUpdated);
            this.BringIntoView();
        }

        /// <summary>
        /// Handle synchronization when user re-sizes a column
        /// </summary>
        private void DetailControl_ColumnResized(object sender, EventArgs e)
        {
            // Forwards the resize to the host, so that it can apply the new widths to the other
            // lines' detail grids.
            this.Host.SynchronizeColumnSizes(this, DetailControl);
        }

        /// <summary>
        /// Message results button clicked
        /// </summary>
        private void butMessages_Click(object sender, RoutedEventArgs e)
        {
            GlobalChangesTag Tag = (GlobalChangesTag)this.Tag;
            if (Tag.HasMessageInfo())
            {
                ViewGlobalChangeMessages Form = new ViewGlobalChangeMessages(Tag.LimitationsXML,
                                                                             Tag.PKUpdateMessages,
                                                                             Tag.ErrorMessage,
                                                                             PrefsGlobalChangesResources.Strings.GlobalChange,
                                                                             Host.FormIcon);
                // The dialog is a Windows Forms form shown modally over the host's window handle,
                // and it is disposed as soon as it closes.
                Form.ShowDialog(Host.GetWindowHandle());
                Form.Dispose();
            }
        }


        /// <summary>
        /// Edit button pressed
        /// </summary>
        private void butEdit_Click(object sender, RoutedEventArgs e)
        {
            this.Host.DoEditLine(this);
        }


    }
}
