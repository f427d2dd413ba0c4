/*
 * Shows a results collection in a grid-view list, styled by whatever styles the owner passes to
 * the constructor. Column widths can be copied from another instance, either at construction or
 * later. Whenever the user finishes dragging a column divider, ColumnResized is raised so the
 * owner can spread the new widths to sibling instances. Clicking a column header sorts by that
 * header's Tag, one column at a time. The fields _CurSortCol and _CurAdorner remember the active
 * sort column and its triangle indicator between clicks.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia;

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Geometry = System.Windows.Media.Geometry;


namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// Interaction logic for GlobalChangeStatusDetail.xaml
    /// </summary>
    public partial class GlobalChangeStatusDetail : UserControl
    {

        /// <summary>
        /// Event that is called when the user is done re-sizing columns
        /// </summary>
        public event EventHandler ColumnResized;

        /// <summary>
        /// Header and data text styles are held as dependency properties, so they can be set
        /// through WPF styles or bindings as well as by the constructor.
        /// </summary>
        public static readonly DependencyProperty DataTextStyleProperty =
            DependencyProperty.Register("DataTextStyle", typeof(Style), typeof(GlobalChangeStatusDetail));

        public Style DataTextStyle
        {
            get { return (Style)GetValue(DataTextStyleProperty); }
            set { SetValue(DataTextStyleProperty, value); }
        }

        public static readonly DependencyProperty HeaderTextStyleProperty =
            DependencyProperty.Register("HeaderTextStyle", typeof(Style), typeof(GlobalChangeStatusDetail));

        public Style HeaderTextStyle
        {
            get { return (Style)GetValue(HeaderTextStyleProperty); }
            set { SetValue(HeaderTextStyleProperty, value); }
        }


        /// <summary>
        /// Always set together on a header click, so when _CurSortCol is non-null _CurAdorner
        /// belongs to it.
        /// </summary>
        GridViewColumnHeader _CurSortCol = null;
        SortAdorner _CurAdorner = null;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="Results">Collection of results details</param>
        /// <param name="SynchronizeColumnSizesFromDetail">If not null, after population is finished, synchronize column widths from this detail control</param>
        /// <param name="ListViewItemStyle">List view item style</param>
        /// <param name="HeaderTextStyle">Header text style</param>
        /// <param name="DataTextStyle">Data text style</param>
        /// <param name="ColumnHeaderStyle">Column header style</param>
        /// <param name="ControlStyle">Style for the user control</param>
        public GlobalChangeStatusDetail(GlobalChangesResultInfoList Results,
                                        GlobalChangeStatusDetail SynchronizeColumnSizesFromDetail,
                                        Style ListViewItemStyle,
                                        Style HeaderTextStyle,
                                        Style DataTextStyle,
                                        Style ColumnHeaderStyle,
                                        Style ControlStyle)
        {
            InitializeComponent();

            // The owner's styles are applied before ItemsSource is set, so the rows are built with
            // them in place.
            this.Style = ControlStyle;

            this.HeaderTextStyle = HeaderTextStyle;
            this.DataTextStyle = DataTextStyle;
            lvDetail.ItemContainerStyle = ListViewItemStyle;
            gvDetail.ColumnHeaderContainerStyle = ColumnHeaderStyle;

            // syncronize column widths
            if (SynchronizeColumnSizesFromDetail != null)
                SynchronizeColumnWidths(SynchronizeColumnSizesFromDetail);

            // listen for re-sizing
            this.lvDetail.AddHandler(Thumb.DragCompletedEvent, new RoutedEventHandler(OnListColumnResize), true);

            // set up bound results
            this.lvDetail.ItemsSource = Results;
        }


        /// <summary>
        /// Handle column re-sizing
        /// </summary>
        private void OnListColumnResize(Object sender, RoutedEventArgs e)
        {
            // Runs for every Thumb drag completion inside the list, including events already
            // marked handled, because the handler was added with handledEventsToo set to true.
            ColumnResized(this, new EventArgs());
        }

        /// <summary>
        /// Synchronize this detail control's column widths with those in another instance
        /// </summary>
        /// <param name="ControlToSynchronizeFrom"></param>
        public void SynchronizeColumnWidths(GlobalChangeStatusDetail ControlToSynchronizeFrom)
        {
            // Both views are cast to GridView, so each list must be using a GridView.
            GridView ThisGridView = (GridView)lvDetail.View;
            GridView ControlToSynchronizeFromGridView = (GridView)ControlToSynchronizeFrom.lvDetail.View;

            // Indexes this grid's columns by the source's count, so this grid needs at least that
            // many columns. ActualWidth is copied so the rendered width carries over even when the
            // source column has no explicit Width.
            for (int i = 0; i < ControlToSynchronizeFromGridView.Columns.Count; i++)
                ThisGridView.Columns[i].Width = ControlToSynchronizeFromGridView.Columns[i].ActualWidth;
        }

        // for toggling column sort direction
    
        /// <summary>
        /// Adorner class that renders little triangles indicating sort option
        /// </summary>
        public class SortAdorner : Adorner
        {
            /// <summary>
            /// Both triangles are 10 wide and 5 high: ascending points down (apex at the bottom),
            /// descending points up.
            /// </summary>
            private static readonly Geometry _AscGeometry =
                Geometry.Parse("M 0,0 L 10,0 L 5,5 Z");

            private static readonly Geometry _DescGeometry =
                Geometry.Parse("M 0,5 L 10,5 L 5,0 Z");

            public ListSortDirection Direction { get; private set; }

            public SortAdorner(UIElement element, ListSortDirection dir)
                : base(element)
            {
                this.Direction = dir;
            }

            protected override void OnRender(DrawingContext drawingContext)
            {
                base.OnRender(drawingContext);

                // don't try to render if we don't have room for the render icons
                if (AdornedElement.RenderSize.Width < 20)
                    return;

                // Shifts the drawing so the 10-wide triangle sits 15 from the right edge, leaving
                // 5 of margin, and centers it vertically. For example, a 100x25 header draws the
                // triangle at (85, 10).
                drawingContext.PushTransform(
                  new TranslateTransform(
                      AdornedElement.RenderSize.Width - 15,
                      (AdornedElement.RenderSize.Height - 5) / 2));

                drawingContext.DrawGeometry(Brushes.Black, null,
                  (this.Direction == ListSortDirection.Ascending ? _AscGeometry : _DescGeometry));

                // Pops the transform pushed above so it does not affect later drawing on this
                // context.
                drawingContext.Pop();
            }
        }

        private void GridViewColumnHeader_Click(object sender, RoutedEventArgs e)
        {
            GridViewColumnHeader column = (sender as GridViewColumnHeader);
            // The header's Tag is used as the property name for the sort.
            string SortBy = column.Tag as string;

            if (_CurSortCol != null)
            {
                // Removes the old indicator and clears the old sort, so only one column is ever
                // sorted.
                AdornerLayer.GetAdornerLayer(_CurSortCol).Remove(_CurAdorner);
                lvDetail.Items.SortDescriptions.Clear();
            }

            // A click on a new column always starts ascending. A second click on the same column
            // flips ascending to descending, and a third click returns to ascending because the
            // stored direction is then descending.
            ListSortDirection newDir = ListSortDirection.Ascending;
            if (_CurSortCol == column && _CurAdorner.Direction == newDir)
                newDir = ListSortDirection.Descending;

            _CurSortCol = column;
            _CurAdorner = new SortAdorner(_CurSortCol, newDir);
            AdornerLayer.GetAdornerLayer(_CurSortCol).Add(_CurAdorner);
            // Sorting goes through the list's item collection view, leaving the underlying Results
            // collection in its original order.
            lvDetail.Items.SortDescriptions.Add(new SortDescription(SortBy, newDir));
        }

        private void lvDetailText_ToolTipOpening(object sender, ToolTipEventArgs e)
        {
            // Tooltip handling is handed to the shared helper, passing the data TextBlock that
            // raised the event.
            UIHelper.TextBlock_ToolTipOpening((TextBlock)sender, e);
        }
    }
}
