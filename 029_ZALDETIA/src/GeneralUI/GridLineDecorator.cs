// GridLineDecorator, used in ctlInstallationChargesControl.xaml, where it wraps the charges ListView. It draws the
// grid's lines over the list: a line at the right edge of each GridView column (widths from
// GridViewColumnHelper.GetColumnWidth, as the fixed-width columns report them) and one under each visible row, so the
// list reads as a grid. The lines sit in the list's adorner layer (over its opaque background).
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;

namespace ZALDETIA.GeneralUI
{
    public class GridLineDecorator : Decorator
    {
        private GridLineAdorner m_oAdorner;

        public GridLineDecorator()
        {
            Loaded += delegate { AttachAdorner(); };
            // Rows scroll and columns resize without this decorator's own layout changing: redraw on every layout pass.
            LayoutUpdated += delegate { if (m_oAdorner != null) m_oAdorner.InvalidateVisual(); };
        }

        private void AttachAdorner()
        {
            ListView listView = Child as ListView;
            if (m_oAdorner != null || listView == null)
                return;
            AdornerLayer layer = AdornerLayer.GetAdornerLayer(listView);
            if (layer == null)
                return;
            m_oAdorner = new GridLineAdorner(listView);
            layer.Add(m_oAdorner);
        }

        private class GridLineAdorner : Adorner
        {
            private static readonly Pen s_oLinePen = CreatePen();
            private readonly ListView m_oListView;

            public GridLineAdorner(ListView listView)
                : base(listView)
            {
                m_oListView = listView;
                IsHitTestVisible = false;
            }

            private static Pen CreatePen()
            {
                Pen pen = new Pen(Brushes.LightGray, 1.0);
                pen.Freeze();
                return pen;
            }

            protected override void OnRender(DrawingContext dc)
            {
                GridView gridView = m_oListView.View as GridView;
                if (gridView == null || m_oListView.ActualHeight <= 0)
                    return;

                double bottom = m_oListView.ActualHeight;
                double right = m_oListView.ActualWidth;

                // Column lines start under the header: at the first visible row's top.
                double top = -1;
                double rowsBottom = 0;
                for (int i = 0; i < m_oListView.Items.Count; i++)
                {
                    ListViewItem item = m_oListView.ItemContainerGenerator.ContainerFromIndex(i) as ListViewItem;
                    if (item == null || !item.IsVisible)
                        continue;
                    Point itemTop = item.TranslatePoint(new Point(0, 0), m_oListView);
                    if (top < 0)
                        top = Math.Max(0, itemTop.Y);
                    rowsBottom = Math.Min(bottom, itemTop.Y + item.ActualHeight);
                    if (rowsBottom > 0)
                        dc.DrawLine(s_oLinePen, new Point(0, rowsBottom - 0.5), new Point(right, rowsBottom - 0.5));
                }
                if (top < 0)
                    return;

                double x = 0;
                foreach (GridViewColumn column in gridView.Columns)
                {
                    x += column.GetColumnWidth();
                    if (x >= right)
                        break;
                    dc.DrawLine(s_oLinePen, new Point(x - 0.5, top), new Point(x - 0.5, rowsBottom));
                }
            }
        }
    }
}
