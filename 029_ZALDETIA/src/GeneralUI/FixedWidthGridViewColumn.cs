/*
 * Provides a GridView column whose Width is pinned to its FixedWidth property, plus a helper that
 * reads any column's effective width. Width is given a coercion callback that replaces whatever
 * value is set with FixedWidth, and changing FixedWidth re-runs that coercion, so the two stay in
 * step. GetColumnWidth returns an explicit Width, or, when Width is NaN (auto), the column's
 * non-public DesiredWidth read through reflection.
 */
using System.Reflection;
using System.Windows;
using System.Windows.Controls;

namespace ZALDETIA.GeneralUI
{
    static class GridViewColumnHelper
    {
        private static PropertyInfo DesiredWidthProperty = typeof(GridViewColumn).GetProperty("DesiredWidth", BindingFlags.Instance | BindingFlags.NonPublic);

        public static double GetColumnWidth(this GridViewColumn column)
        {
            if (!double.IsNaN(column.Width))
                return column.Width;

            return (double)DesiredWidthProperty.GetValue(column, null);
        }
    }

    public class FixedWidthGridViewColumn : GridViewColumn
    {
        static FixedWidthGridViewColumn()
        {
            FixedWidthProperty = DependencyProperty.Register("FixedWidth", typeof(double), typeof(FixedWidthGridViewColumn), new FrameworkPropertyMetadata(double.NaN, OnFixedWidthChanged));

            // Coercion ignores baseValue, so assigning Width directly has no lasting effect; with
            // FixedWidth at its NaN default, Width coerces to NaN and the column stays auto-sized.
            WidthProperty.OverrideMetadata(typeof(FixedWidthGridViewColumn), new FrameworkPropertyMetadata(null, OnCoerceWidth));
        }

        private static object OnCoerceWidth(DependencyObject dependencyObject, object baseValue)
        {
            FixedWidthGridViewColumn column = dependencyObject as FixedWidthGridViewColumn;

            if (column != null)
                return column.FixedWidth;

            return 0.0d;
        }

        public static readonly DependencyProperty FixedWidthProperty;
        public double FixedWidth
        {
            get { return (double)GetValue(FixedWidthProperty); }
            set { SetValue(FixedWidthProperty, value); }
        }

        private static void OnFixedWidthChanged(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs e)
        {
            FixedWidthGridViewColumn column = dependencyObject as FixedWidthGridViewColumn;

            if (column != null)
                column.CoerceValue(GridViewColumn.WidthProperty);
        }
    }
}
