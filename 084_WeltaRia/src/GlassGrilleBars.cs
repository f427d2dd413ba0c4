using System;
using System.Collections.Generic;
using System.Drawing;

namespace WeltaRia
{
    /// <summary>
    /// The grille bars a glass lays out for the grille patterns: a bar is cut where it meets the
    /// glass outline (GlassSegments, else the glass rectangle) or a bar it touches, and its
    /// segments are its two long sides at half the bar's thickness from its centre line.
    /// </summary>
    public partial class Glass
    {
        /// <summary>The way a gothic bar leaves its point.</summary>
        public enum Direction { Left, Right, Horizontal_Away, Vertical_Away, ReverseConsistent }

        /// <summary>The arcs of a gothic bar: both (Regular, Lower) or one side.</summary>
        public enum Gothic { Regular, Lower, Left, LeftCircle }

        public GrilleBar GetLineGrilleBar(float x, float y, float angle, float barThickness)
        {
            return GetLineGrilleBar(x, y, angle, barThickness, null, null, 0);
        }

        public GrilleBar GetLineGrilleBar(float x, float y, float angle, float barThickness, float internalThickness)
        {
            return GetLineGrilleBar(x, y, angle, barThickness, null, null, internalThickness);
        }

        public GrilleBar GetLineGrilleBar(float x, float y, float angle, float barThickness, object startTouch, object endTouch)
        {
            return GetLineGrilleBar(x, y, angle, barThickness, startTouch, endTouch, 0);
        }

        /// <summary>
        /// A straight bar through (x, y) at angle (radians), from edge to edge of the glass. A
        /// touch that is a grille bar stops the bar at that bar's centre line; a Boolean touch
        /// says whether the object after it is the start (True) or the end (False) touch.
        /// </summary>
        public GrilleBar GetLineGrilleBar(float x, float y, float angle, float barThickness, object startTouch, object endTouch, float internalThickness)
        {
            if (startTouch is bool)
            {
                bool isStart = (bool)startTouch;
                startTouch = isStart ? endTouch : null;
                endTouch = isStart ? null : endTouch;
            }
            double dx = Math.Cos(angle), dy = Math.Sin(angle);
            List<double> ts = LineCrossings(x, y, dx, dy);
            double t0 = -1e6, t1 = 1e6;
            if (ts.Count >= 2)
            {
                // the crossings on either side of the point given, else the outermost two
                t0 = double.NegativeInfinity; t1 = double.PositiveInfinity;
                foreach (double t in ts)
                {
                    if (t <= 1e-4 && t > t0) t0 = t;
                    if (t >= -1e-4 && t < t1) t1 = t;
                }
                if (double.IsInfinity(t0) || double.IsInfinity(t1) || t1 - t0 < 1e-4) { t0 = ts[0]; t1 = ts[ts.Count - 1]; }
            }
            double ts0, ts1;
            if (TouchParameter(startTouch as GrilleBar, x, y, dx, dy, out ts0)) t0 = ts0;
            if (TouchParameter(endTouch as GrilleBar, x, y, dx, dy, out ts1)) t1 = ts1;
            if (t1 < t0) { double t = t0; t0 = t1; t1 = t; }

            GrilleBar bar = new GrilleBar(Math.Abs(dx) < 1e-6 ? GrilleBarTypes.Vertical : Math.Abs(dy) < 1e-6 ? GrilleBarTypes.Horizontal : GrilleBarTypes.Other);
            bar.DrawStartX = (float)(x + dx * t0);
            bar.DrawStartY = (float)(y + dy * t0);
            bar.DrawEndX = (float)(x + dx * t1);
            bar.DrawEndY = (float)(y + dy * t1);
            bar.Length = (float)(t1 - t0);
            bar.StartTouch = startTouch is GrilleBar;
            bar.EndTouch = endTouch is GrilleBar;
            AddLineSides(bar.GrilleBarSegments, bar, barThickness);
            if (internalThickness > 0) AddLineSides(bar.GrilleBarSegmentsInternal, bar, internalThickness);
            return bar;
        }

        public GrilleBar GetGenericLineGrilleBar(float startX, float startY, float endX, float endY, float barThickness)
        {
            return GetGenericLineGrilleBar(startX, startY, endX, endY, barThickness, 0);
        }

        /// <summary>A straight bar between the two points given.</summary>
        public GrilleBar GetGenericLineGrilleBar(float startX, float startY, float endX, float endY, float barThickness, float internalThickness)
        {
            GrilleBar bar = new GrilleBar(startX == endX ? GrilleBarTypes.Vertical : startY == endY ? GrilleBarTypes.Horizontal : GrilleBarTypes.Other);
            bar.DrawStartX = startX; bar.DrawStartY = startY; bar.DrawEndX = endX; bar.DrawEndY = endY;
            bar.Length = (float)Math.Sqrt((endX - startX) * (endX - startX) + (endY - startY) * (endY - startY));
            AddLineSides(bar.GrilleBarSegments, bar, barThickness);
            if (internalThickness > 0) AddLineSides(bar.GrilleBarSegmentsInternal, bar, internalThickness);
            return bar;
        }

        public GrilleBar GetRadiusGrilleBar(float centerX, float centerY, float radius, float startAngle, float barThickness)
        {
            return GetRadiusGrilleBar(centerX, centerY, radius, startAngle, barThickness, null, null, 0);
        }

        public GrilleBar GetRadiusGrilleBar(float centerX, float centerY, float radius, float startAngle, float barThickness, float internalThickness)
        {
            return GetRadiusGrilleBar(centerX, centerY, radius, startAngle, barThickness, null, null, internalThickness);
        }

        public GrilleBar GetRadiusGrilleBar(float centerX, float centerY, float radius, float startAngle, float barThickness, object startTouch, object endTouch)
        {
            return GetRadiusGrilleBar(centerX, centerY, radius, startAngle, barThickness, startTouch, endTouch, 0);
        }

        /// <summary>
        /// An arc of the radius given about the centre, from startAngle (radians) on while it
        /// stays in the glass (a whole turn at most). Touches are kept on the bar as flags.
        /// </summary>
        public GrilleBar GetRadiusGrilleBar(float centerX, float centerY, float radius, float startAngle, float barThickness, object startTouch, object endTouch, float internalThickness)
        {
            const double step = Math.PI / 360;
            double a0 = startAngle, a1 = startAngle;
            while (a0 - startAngle > -2 * Math.PI && Inside(centerX + radius * Math.Cos(a0 - step), centerY + radius * Math.Sin(a0 - step))) a0 -= step;
            while (a1 - a0 < 2 * Math.PI && Inside(centerX + radius * Math.Cos(a1 + step), centerY + radius * Math.Sin(a1 + step))) a1 += step;
            GrilleBar bar = RadiusBar(centerX, centerY, radius, (float)a0, (float)a1, barThickness, internalThickness);
            bar.StartTouch = startTouch is GrilleBar || (startTouch is bool && (bool)startTouch);
            bar.EndTouch = endTouch is GrilleBar;
            return bar;
        }

        public GrilleBar GetFullCircleGrilleBar(float centerX, float centerY, float radius, float barThickness)
        {
            return GetFullCircleGrilleBar(centerX, centerY, radius, barThickness, 0);
        }

        public GrilleBar GetFullCircleGrilleBar(float centerX, float centerY, float radius, float barThickness, float internalThickness)
        {
            return RadiusBar(centerX, centerY, radius, 0, (float)(2 * Math.PI), barThickness, internalThickness);
        }

        /// <summary>A scallop: the arc of the radius given from the start to the end point, bowed to the left of that way.</summary>
        public GrilleBar GetScallopGrilleBar(float startX, float startY, float endX, float endY, float radius, float barThickness)
        {
            double mx = (startX + endX) / 2.0, my = (startY + endY) / 2.0;
            double dx = endX - startX, dy = endY - startY, chord = Math.Sqrt(dx * dx + dy * dy);
            double r = Math.Max(radius, chord / 2);
            double h = Math.Sqrt(Math.Max(0, r * r - chord * chord / 4));
            double cx = mx + h * dy / chord, cy = my - h * dx / chord;
            double a0 = Math.Atan2(startY - cy, startX - cx), a1 = Math.Atan2(endY - cy, endX - cx);
            if (a1 < a0) a1 += 2 * Math.PI;
            return RadiusBar((float)cx, (float)cy, (float)r, (float)a0, (float)a1, barThickness, 0);
        }

        public GrilleBarList GetGothicGrilleBar(float pointX, float pointY, float centerX, float centerY, float barThickness, Direction direction, Gothic gothic)
        {
            return GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, direction, gothic, null);
        }

        /// <summary>
        /// A gothic point: the arc about the centre through the point, and for a Regular or Lower
        /// gothic its mirror about the point's vertical, both from the point on within the glass.
        /// ReverseConsistent and Right start the first arc on the other side.
        /// </summary>
        public GrilleBarList GetGothicGrilleBar(float pointX, float pointY, float centerX, float centerY, float barThickness, Direction direction, Gothic gothic, LineSegment springLine)
        {
            GrilleBarList bars = new GrilleBarList();
            float radius = (float)Math.Sqrt((pointX - centerX) * (pointX - centerX) + (pointY - centerY) * (pointY - centerY));
            float mirrorX = 2 * pointX - centerX;
            bool right = direction == Direction.Right || direction == Direction.ReverseConsistent;
            float firstX = right ? mirrorX : centerX;
            float otherX = right ? centerX : mirrorX;
            bars.Add(GetRadiusGrilleBar(firstX, centerY, radius, (float)Math.Atan2(pointY - centerY, pointX - firstX), barThickness));
            if (gothic == Gothic.Regular || gothic == Gothic.Lower)
                bars.Add(GetRadiusGrilleBar(otherX, centerY, radius, (float)Math.Atan2(pointY - centerY, pointX - otherX), barThickness));
            return bars;
        }

        /// <summary>The glass's true divided lite panes (they replace the ones it had), each pane set in from the glass edge and from the bars' centre lines.</summary>
        public TDLGlassList GenerateTDLGlass(GrilleBarList bars, float offsetFromGlass, float offsetFromCLGrille)
        {
            TDLGlassList panes = GenerateTDLGlass(bars, float.MaxValue, 0, true);
            foreach (WeltaRia.TDLGlass pane in panes)
            {
                bool left = pane.StartX <= StartX, bottom = pane.StartY <= StartY;
                bool right = pane.StartX + pane.Width >= StartX + Width, top = pane.StartY + pane.Height >= StartY + Height;
                float l = left ? offsetFromGlass : offsetFromCLGrille, r = right ? offsetFromGlass : offsetFromCLGrille;
                float b = bottom ? offsetFromGlass : offsetFromCLGrille, t = top ? offsetFromGlass : offsetFromCLGrille;
                pane.StartX += l; pane.Width -= l + r; pane.StartY += b; pane.Height -= b + t;
                pane.DOStartX = pane.StartX; pane.DOStartY = pane.StartY; pane.DOWidth = pane.Width; pane.DOHeight = pane.Height;
            }
            return panes;
        }

        /// <summary>
        /// The true divided lite panes: the glass cut by its vertical and horizontal bars' centre
        /// lines into a grid, keeping the panes whose area lies between the two limits; they
        /// become the glass's own panes when keep is set.
        /// </summary>
        public TDLGlassList GenerateTDLGlass(GrilleBarList bars, float maxArea, float minArea, bool keep)
        {
            TDLGlassList panes = new TDLGlassList();
            List<float> xs = new List<float> { StartX, StartX + Width }, ys = new List<float> { StartY, StartY + Height };
            foreach (GrilleBar gb in bars)
            {
                if (gb.GrilleBarType == GrilleBarTypes.Vertical) xs.Add(gb.DrawStartX);
                else if (gb.GrilleBarType == GrilleBarTypes.Horizontal) ys.Add(gb.DrawStartY);
            }
            xs.Sort(); ys.Sort();
            for (int i = 0; i + 1 < xs.Count; i++)
                for (int j = 0; j + 1 < ys.Count; j++)
                {
                    float w = xs[i + 1] - xs[i], h = ys[j + 1] - ys[j];
                    if (w <= 0 || h <= 0 || w * h > maxArea || w * h < minArea) continue;
                    WeltaRia.TDLGlass pane = new WeltaRia.TDLGlass();
                    pane.Row = j; pane.Column = i;
                    pane.StartX = pane.DOStartX = xs[i]; pane.StartY = pane.DOStartY = ys[j];
                    pane.Width = pane.DOWidth = w; pane.Height = pane.DOHeight = h;
                    pane.GlassShape = WindowTypes.Rectangle;
                    panes.Add(pane);
                }
            if (keep) TDLGlass = panes;
            return panes;
        }

        private GrilleBar RadiusBar(float cx, float cy, float radius, float a0, float a1, float thickness, float internalThickness)
        {
            GrilleBar bar = new GrilleBar(GrilleBarTypes.Radius);
            bar.CenterX = cx; bar.CenterY = cy; bar.Radius = radius; bar.StartRad = a0; bar.EndRad = a1;
            bar.DrawStartX = (float)(cx + radius * Math.Cos(a0)); bar.DrawStartY = (float)(cy + radius * Math.Sin(a0));
            bar.DrawEndX = (float)(cx + radius * Math.Cos(a1)); bar.DrawEndY = (float)(cy + radius * Math.Sin(a1));
            bar.Length = radius * (a1 - a0);
            bar.GrilleBarSegments.AddRadiusSegment(radius + thickness / 2, cx, cy, a0, a1);
            bar.GrilleBarSegments.AddRadiusSegment(radius - thickness / 2, cx, cy, a0, a1);
            if (internalThickness > 0)
            {
                bar.GrilleBarSegmentsInternal.AddRadiusSegment(radius + internalThickness / 2, cx, cy, a0, a1);
                bar.GrilleBarSegmentsInternal.AddRadiusSegment(radius - internalThickness / 2, cx, cy, a0, a1);
            }
            return bar;
        }

        private static void AddLineSides(SegmentList list, GrilleBar bar, float thickness)
        {
            double len = Math.Sqrt(Math.Pow(bar.DrawEndX - bar.DrawStartX, 2) + Math.Pow(bar.DrawEndY - bar.DrawStartY, 2));
            if (len <= 0) return;
            float nx = (float)(-(bar.DrawEndY - bar.DrawStartY) / len * thickness / 2), ny = (float)((bar.DrawEndX - bar.DrawStartX) / len * thickness / 2);
            list.AddLineSegment(bar.DrawStartX + nx, bar.DrawStartY + ny, bar.DrawEndX + nx, bar.DrawEndY + ny);
            list.AddLineSegment(bar.DrawStartX - nx, bar.DrawStartY - ny, bar.DrawEndX - nx, bar.DrawEndY - ny);
        }

        /// <summary>The outline as straight edges: the glass segments (arcs in short chords), else the rectangle.</summary>
        private List<PointF[]> OutlineEdges()
        {
            List<PointF[]> edges = new List<PointF[]>();
            foreach (ISegment s in GlassSegments)
            {
                LineSegment line = s as LineSegment;
                RadiusSegment arc = s as RadiusSegment;
                if (line != null) edges.Add(new[] { line.GetStartPoint(), line.GetEndPoint() });
                else if (arc != null)
                {
                    int n = 64;
                    for (int i = 0; i < n; i++)
                    {
                        double b0 = arc.StartAngle + (arc.EndAngle - arc.StartAngle) * i / n, b1 = arc.StartAngle + (arc.EndAngle - arc.StartAngle) * (i + 1) / n;
                        edges.Add(new[] { new PointF((float)(arc.CenterX + arc.Radius * Math.Cos(b0)), (float)(arc.CenterY + arc.Radius * Math.Sin(b0))),
                                          new PointF((float)(arc.CenterX + arc.Radius * Math.Cos(b1)), (float)(arc.CenterY + arc.Radius * Math.Sin(b1))) });
                    }
                }
            }
            if (edges.Count == 0)
            {
                PointF a = new PointF(StartX, StartY), b = new PointF(StartX + Width, StartY), c = new PointF(StartX + Width, StartY + Height), d = new PointF(StartX, StartY + Height);
                edges.Add(new[] { a, b }); edges.Add(new[] { b, c }); edges.Add(new[] { c, d }); edges.Add(new[] { d, a });
            }
            return edges;
        }

        /// <summary>Where the line (x, y) + t (dx, dy) crosses the outline: the values of t, in order.</summary>
        private List<double> LineCrossings(double x, double y, double dx, double dy)
        {
            List<double> ts = new List<double>();
            foreach (PointF[] e in OutlineEdges())
            {
                double ex = e[1].X - e[0].X, ey = e[1].Y - e[0].Y;
                double den = dx * ey - dy * ex;
                if (Math.Abs(den) < 1e-12) continue;
                double t = ((e[0].X - x) * ey - (e[0].Y - y) * ex) / den;
                double u = ((e[0].X - x) * dy - (e[0].Y - y) * dx) / den;
                if (u >= -1e-6 && u <= 1 + 1e-6 && !ts.Exists(v => Math.Abs(v - t) < 1e-5)) ts.Add(t);
            }
            ts.Sort();
            return ts;
        }

        private static bool TouchParameter(GrilleBar touch, double x, double y, double dx, double dy, out double t)
        {
            t = 0;
            if (touch == null) return false;
            double ex = touch.DrawEndX - touch.DrawStartX, ey = touch.DrawEndY - touch.DrawStartY;
            double den = dx * ey - dy * ex;
            if (Math.Abs(den) < 1e-12) return false;
            t = ((touch.DrawStartX - x) * ey - (touch.DrawStartY - y) * ex) / den;
            return true;
        }

        /// <summary>Whether a point lies in the outline (a ray to the right crosses it an odd number of times).</summary>
        private bool Inside(double px, double py)
        {
            bool inside = false;
            foreach (PointF[] e in OutlineEdges())
            {
                if ((e[0].Y > py) != (e[1].Y > py) && px < e[0].X + (py - e[0].Y) * (e[1].X - e[0].X) / (e[1].Y - e[0].Y))
                    inside = !inside;
            }
            return inside;
        }
    }
}
