namespace WeltaRia.DECGraphic.Steps
{
    using System.Windows;
    using System;
    using System.Windows.Media;
    using System.Globalization;
    using System.Windows.Data;

    /// <summary>
    /// Builds a bar with a notch on the left and a point on the right, both pointerWidth deep. The
    /// shape spans width + pointerWidth horizontally.
    /// </summary>
    public class ArrowGeometryConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            PathGeometry completedArrowPath = new PathGeometry();
            completedArrowPath.FillRule = FillRule.Nonzero;

            //The first converter number is going to be the width of the arrow 
            //The second converter number is going be the height of the arrow
            //The parameter given will be the width of the the arrow pointer (Default to 5)
            //Parameter is for the Width of the arrow head
            double pointerWidth = 5;

            if (parameter != null)
            {
                // A parameter that fails to parse sets pointerWidth to 0, not back to 5, which
                // flattens both ends into a rectangle. Parsing uses the current culture.
                Double.TryParse(parameter.ToString(), out pointerWidth);
            }

            // Both values must be boxed doubles. Otherwise an empty geometry is returned.
            if (values != null && values.Length > 1 && values[0] is double && values[1]  is double)
            {
                double width = (double)values[0];
                double height = (double)values[1];

                //Set up the path that the line is going to follow
                PathFigure arrowFigure = new PathFigure();
                // Left open because the last segment returns to the start point explicitly.
                // IsFilled still fills the outline.
                arrowFigure.IsClosed = false;
                arrowFigure.StartPoint = new Point(width, 0);
                arrowFigure.IsFilled = true;
                PathSegmentCollection arrowSegments = new PathSegmentCollection();

                //Setup the pieces of the path that make up the arrow
                LineSegment rightArrowSegment = new LineSegment();
                // With width 100, height 20 and pointer 5, the points run (100,0), (105,10),
                // (100,20), (0,20), (5,10), (0,0), then back to (100,0).
                rightArrowSegment.Point = new Point(width + pointerWidth, height / 2);
                arrowSegments.Add(rightArrowSegment);

                rightArrowSegment = new LineSegment();
                rightArrowSegment.Point = new Point(width, height);
                arrowSegments.Add(rightArrowSegment);

                rightArrowSegment = new LineSegment();
                rightArrowSegment.Point = new Point(0, height);
                arrowSegments.Add(rightArrowSegment);

                rightArrowSegment = new LineSegment();
                rightArrowSegment.Point = new Point(pointerWidth, height / 2);
                arrowSegments.Add(rightArrowSegment);

                rightArrowSegment = new LineSegment();
                rightArrowSegment.Point = new Point(0, 0);
                arrowSegments.Add(rightArrowSegment);

                rightArrowSegment = new LineSegment();
                rightArrowSegment.Point = new Point(width, 0);
                arrowSegments.Add(rightArrowSegment);

                //Add the segments to the path
                arrowFigure.Segments = arrowSegments;

                // Build the collection of PathFigures just to add our one.
                PathFigureCollection figureCollection = new PathFigureCollection();
                figureCollection.Add(arrowFigure);

                //Add this in.
                completedArrowPath.Figures = figureCollection;
            }

            return completedArrowPath;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            return null;
        }
    }
}
