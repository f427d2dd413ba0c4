/*
 * WPF control wrapping a ScrollViewer named sv. In touch mode it hides the native vertical scroll
 * bar and draws an indicator made of two rectangles in a side column instead. Listeners on the
 * viewer's extent, offset, viewport and actual height call RefreshScrollBarUI, which places the
 * foreground rectangle from the scroll position. These listeners are attached at construction and
 * on Loaded, and removed on Unloaded. Initialize applies the mode and style and sets the column
 * layout, and the two width properties tell callers how much room a vertical bar takes.
 */
namespace ZALDETIA.GeneralUI
{
    using System;
    using System.ComponentModel;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;

    public partial class ucScrollViewerTouch : UserControl
    {
        /// <summary>
        /// Registered without metadata, so unset values read as 0.0, false or null.
        /// </summary>
        public static DependencyProperty ScrollerMarginProperty = DependencyProperty.Register("ScrollerMargin", typeof(double), typeof(ucScrollViewerTouch));
        public static DependencyProperty ScrollerBackgroundWidthProperty = DependencyProperty.Register("ScrollerBackgroundWidth", typeof(double), typeof(ucScrollViewerTouch));
        public static DependencyProperty ScrollerForegroundWidthProperty = DependencyProperty.Register("ScrollerForegroundWidth", typeof(double), typeof(ucScrollViewerTouch));
        public static DependencyProperty ScrollerBackgroundBrushProperty = DependencyProperty.Register("ScrollerBackgroundBrush", typeof(Brush), typeof(ucScrollViewerTouch));
        public static DependencyProperty ScrollerForegroundBrushProperty = DependencyProperty.Register("ScrollerForegroundBrush", typeof(Brush), typeof(ucScrollViewerTouch));
        public static DependencyProperty InTouchModeProperty = DependencyProperty.Register("InTouchMode", typeof(bool), typeof(ucScrollViewerTouch));
        public static DependencyProperty ScrollOverlaysContentProperty = DependencyProperty.Register("ScrollOverlaysContent", typeof(bool), typeof(ucScrollViewerTouch));

        public ucScrollViewerTouch()
        {
            InitializeComponent();

            // Attaching here as well as on Loaded does no double work, since SetScrollBarHandlers
            // returns early when the state is unchanged.
            this.SetScrollBarHandlers(true);
            this.Loaded += (s, e) => this.SetScrollBarHandlers(true);
            this.Unloaded += (s, e) => this.SetScrollBarHandlers(false);
        }

        /// <summary>
        /// Tracks whether listeners are attached, so each attach or detach happens only once per
        /// change of state.
        /// </summary>
        private bool bScrollBarHandlersAttached;

        private void SetScrollBarHandlers(bool bAttach)
        {
            if (bAttach == this.bScrollBarHandlersAttached)
                return;
            this.bScrollBarHandlersAttached = bAttach;
            // ActualHeight is watched along with the scroll values because the indicator's track
            // length depends on it.
            DependencyProperty[] aProperties = { ScrollViewer.ExtentHeightProperty, ScrollViewer.VerticalOffsetProperty, ScrollViewer.ViewportHeightProperty, FrameworkElement.ActualHeightProperty };
            foreach (DependencyProperty oProperty in aProperties)
            {
                // The descriptor is taken for the ScrollViewer type so value changes on sv reach
                // RefreshScrollBarUI.
                DependencyPropertyDescriptor oDescriptor = DependencyPropertyDescriptor.FromProperty(oProperty, typeof(ScrollViewer));
                if (bAttach)
                    oDescriptor.AddValueChanged(this.sv, new EventHandler(this.RefreshScrollBarUI));
                else
                    oDescriptor.RemoveValueChanged(this.sv, new EventHandler(this.RefreshScrollBarUI));
            }
            // Attaching refreshes once, so the indicator matches the current state without waiting
            // for a change.
            if (bAttach)
                this.RefreshScrollBarUI(this, EventArgs.Empty);
        }

        public double AdditionalVerticalScrollBarWidth
        {
            get
            {
                // Room a vertical bar takes right now: none when it overlays the content or the
                // content fits the viewport.
                if (ScrollOverlaysContent || sv.ExtentHeight <= sv.ViewportHeight)
                    return 0;
                else if (InTouchMode)
                    return ScrollerBackgroundWidth;
                else
                    return SystemParameters.VerticalScrollBarWidth;
            }
        }

        public double PotentialVerticalScrollBarWidth
        {
            get
            {
                // Room a vertical bar would take if scrolling were needed, whatever the current
                // content size.
                if (ScrollOverlaysContent)
                    return 0;
                else if (InTouchMode)
                    return ScrollerBackgroundWidth;
                else
                    return SystemParameters.VerticalScrollBarWidth;
            }
        }

        public void Initialize(Style MyStyle, bool InTouchMode)
        {
            this.InTouchMode = InTouchMode;

            // The style is applied before ScrollOverlaysContent and ScrollerBackgroundWidth are
            // read, so values set by the style take effect.
            this.Style = MyStyle;
            // When overlaying, the viewer spans both columns and the indicator draws over its
            // content.
            Grid.SetColumnSpan(sv, ScrollOverlaysContent ? 2 : 1);
            // Outside touch mode, the indicator column has zero width.
            this.colTouchScrollIndicator.Width = new GridLength(this.InTouchMode ? this.ScrollerBackgroundWidth : 0);
        }

        public void SetScrollViewerContent(object oContent)
        {
            this.sv.Content = oContent;
        }

        private void RefreshScrollBarUI(object sender, EventArgs e)
        {
            // In touch mode the native bar is hidden and the rectangles take its place; otherwise
            // the native bar appears only when needed.
            this.sv.VerticalScrollBarVisibility = this.InTouchMode ? ScrollBarVisibility.Hidden : ScrollBarVisibility.Auto;

            double dVerticalOffset = this.sv.VerticalOffset;
            double dExtentHeight = this.sv.ExtentHeight;
            double dViewportHeight = this.sv.ViewportHeight;
            double dActualHeight = this.sv.ActualHeight;
            // Requiring extent greater than viewport also keeps the divisions below from dividing
            // by zero.
            bool bShowScroller = this.InTouchMode && dExtentHeight > dViewportHeight;

            if (bShowScroller)
            {
                // TotalMotion is the track length inside the top and bottom margins; a control too
                // short to have a track shows no indicator.
                double TotalMotion = dActualHeight - ScrollerMargin - ScrollerMargin;
                if (TotalMotion <= 0)
                {
                    bShowScroller = false;
                }
                else
                {
                    // Example: ActualHeight 220, margin 10, extent 1000, viewport 250 and offset
                    // 500 give TotalMotion 200, top 100 and bottom 150. The margins are then 110
                    // and 60, leaving a thumb 50 high, the viewport's share of the track.
                    double dTop = dVerticalOffset / dExtentHeight * TotalMotion;
                    double dBottom = (dVerticalOffset + dViewportHeight) / dExtentHeight * TotalMotion;
                    this.rectVerticalScrollerForeground.Margin = new Thickness(0, dTop + ScrollerMargin, 0, TotalMotion - dBottom + ScrollerMargin);
                }
            }

            // Both rectangles are shown or collapsed together.
            Visibility eVizibility = bShowScroller ? Visibility.Visible : Visibility.Collapsed;
            this.rectVerticalScrollerBackground.Visibility = eVizibility;
            this.rectVerticalScrollerForeground.Visibility = eVizibility;
        }

        public ScrollViewer ScrollViewer
        {
            get { return this.sv; }
        }

        public double ScrollerMargin
        {
            get { return (double)GetValue(ScrollerMarginProperty); }
            set { SetValue(ScrollerMarginProperty, value); }
        }

        public double ScrollerBackgroundWidth
        {
            get { return (double)GetValue(ScrollerBackgroundWidthProperty); }
            set { SetValue(ScrollerBackgroundWidthProperty, value); }
        }

        public double ScrollerForegroundWidth
        {
            get { return (double)GetValue(ScrollerForegroundWidthProperty); }
            set { SetValue(ScrollerForegroundWidthProperty, value); }
        }

        public Brush ScrollerBackgroundBrush
        {
            get { return (Brush)GetValue(ScrollerBackgroundBrushProperty); }
            set { SetValue(ScrollerBackgroundBrushProperty, value); }
        }

        public Brush ScrollerForegroundBrush
        {
            get { return (Brush)GetValue(ScrollerForegroundBrushProperty); }
            set { SetValue(ScrollerForegroundBrushProperty, value); }
        }

        public bool ScrollOverlaysContent
        {
            get { return (bool)GetValue(ScrollOverlaysContentProperty); }
            set { SetValue(ScrollOverlaysContentProperty, value); }
        }

        public bool InTouchMode
        {
            get { return (bool)GetValue(InTouchModeProperty); }
            set { SetValue(InTouchModeProperty, value); }
        }
    }
}
