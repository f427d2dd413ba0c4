using System;
using System.Drawing;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Plane geometry of grille bars and truncations: angles in radians (0 along +X, counter-clockwise,
    /// in [0, 2π)), arcs given by centre, radius, start angle and signed sweep, comparisons within
    /// a small tolerance.
    /// </summary>
    public static class Geometry
    {
        public const float Tolerance = 0.001f;

        public class Line
        {
            public Line(float startX, float startY, float endX, float endY) { StartX = startX; StartY = startY; EndX = endX; EndY = endY; }
            public float StartX { get; set; }
            public float StartY { get; set; }
            public float EndX { get; set; }
            public float EndY { get; set; }
        }

        public class Vect2
        {
            public Vect2(float x, float y) { X = x; Y = y; }
            public float X { get; set; }
            public float Y { get; set; }
            public float dist(Vect2 other) { return Distance(new PointF(X, Y), new PointF(other.X, other.Y)); }
        }

        public static int CompareFloat(float a, float b) { return CompareFloat1(a, b, Tolerance); }

        /// <summary>0 when a and b are within tolerance of each other, else -1 or 1 as a is below or above b.</summary>
        public static int CompareFloat1(float a, float b, float tolerance)
        {
            return Math.Abs(a - b) <= tolerance ? 0 : (a < b ? -1 : 1);
        }

        public static int ComparePointF(PointF a, PointF b)
        {
            int c = CompareFloat(a.X, b.X);
            return c != 0 ? c : CompareFloat(a.Y, b.Y);
        }

        public static float Distance(PointF a, PointF b)
        {
            return (float)Math.Sqrt((a.X - b.X) * (a.X - b.X) + (a.Y - b.Y) * (a.Y - b.Y));
        }

        public static float GetAngle(float x1, float y1, float x2, float y2)
        {
            double a = Math.Atan2(y2 - y1, x2 - x1);
            return (float)(a < 0 ? a + 2 * Math.PI : a);
        }

        /// <summary>Whether the angle lies on the arc that starts at startAngle and sweeps by sweep (either sign).</summary>
        public static bool IsAngleInRegion(float angle, float startAngle, float sweep)
        {
            double from = sweep < 0 ? startAngle + sweep : startAngle;
            double d = ((angle - from) % (2 * Math.PI) + 2 * Math.PI) % (2 * Math.PI);
            return d <= Math.Abs(sweep) + Tolerance || d >= 2 * Math.PI - Tolerance;
        }

        /// <summary>Whether the point lies on the line through the Line's ends (only between them when withinSegment).</summary>
        public static bool IsPointOnLine(Line line, PointF point, bool withinSegment)
        {
            PointF a = new PointF(line.StartX, line.StartY), b = new PointF(line.EndX, line.EndY);
            float len = Distance(a, b);
            if (len <= Tolerance) return Distance(a, point) <= Tolerance;
            float cross = ((b.X - a.X) * (point.Y - a.Y) - (b.Y - a.Y) * (point.X - a.X)) / len;
            if (Math.Abs(cross) > Tolerance) return false;
            return !withinSegment || Math.Abs(Distance(a, point) + Distance(point, b) - len) <= 2 * Tolerance;
        }

        /// <summary>Meeting point of the two (endless) lines through the given ends; false when they are parallel.</summary>
        public static bool GetLineLineConnection(ref PointF intersection, float x1, float y1, float x2, float y2, float x3, float y3, float x4, float y4)
        {
            double d = (x2 - x1) * (y4 - y3) - (y2 - y1) * (x4 - x3);
            if (Math.Abs(d) < 1e-9) return false;
            double t = ((x3 - x1) * (y4 - y3) - (y3 - y1) * (x4 - x3)) / d;
            intersection = new PointF((float)(x1 + t * (x2 - x1)), (float)(y1 + t * (y2 - y1)));
            return true;
        }

        /// <summary>As above, the first line given by a point and its angle.</summary>
        public static bool GetLineLineConnection(ref PointF intersection, float x, float y, float angle, float x3, float y3, float x4, float y4)
        {
            return GetLineLineConnection(ref intersection, x, y, x + (float)Math.Cos(angle), y + (float)Math.Sin(angle), x3, y3, x4, y4);
        }

        /// <summary>Both meeting points of the endless line through the ends with the whole circle; false when they miss.</summary>
        public static bool GetLineRadiusConnection(ref PointF[] intersections, float x1, float y1, float x2, float y2, float centerX, float centerY, float radius)
        {
            double dx = x2 - x1, dy = y2 - y1, fx = x1 - centerX, fy = y1 - centerY;
            double a = dx * dx + dy * dy, b = 2 * (fx * dx + fy * dy), c = fx * fx + fy * fy - radius * radius;
            double disc = b * b - 4 * a * c;
            if (a < 1e-12 || disc < 0) return false;
            double s = Math.Sqrt(disc);
            if (intersections == null || intersections.Length < 2) intersections = new PointF[2];
            for (int i = 0; i < 2; i++)
            {
                double t = (-b + (i == 0 ? -s : s)) / (2 * a);
                intersections[i] = new PointF((float)(x1 + t * dx), (float)(y1 + t * dy));
            }
            return true;
        }

        /// <summary>
        /// The meeting point, nearest the line's start, of a line (through the point at the angle; when
        /// endless is false only the part from the start to the given end) with an arc.
        /// </summary>
        public static bool GetLineRadiusConnection(ref PointF intersection, float x, float y, float angle, bool endless, float endX, float endY,
            float centerX, float centerY, float radius, float startAngle, float sweep)
        {
            PointF[] pts = null;
            if (!GetLineRadiusConnection(ref pts, x, y, x + (float)Math.Cos(angle), y + (float)Math.Sin(angle), centerX, centerY, radius)) return false;
            Line segment = new Line(x, y, endX, endY);
            bool found = false;
            foreach (PointF p in pts)
            {
                if (!IsAngleInRegion(GetAngle(centerX, centerY, p.X, p.Y), startAngle, sweep)) continue;
                if (!endless && !IsPointOnLine(segment, p, true)) continue;
                if (!found || Distance(new PointF(x, y), p) < Distance(new PointF(x, y), intersection)) intersection = p;
                found = true;
            }
            return found;
        }

        /// <summary>A meeting point of two arcs; false when the circles miss or no meeting point lies on both arcs.</summary>
        public static bool GetRadiusRadiusConnection(ref PointF intersection, float cx1, float cy1, float r1, float startAngle1, float sweep1,
            float cx2, float cy2, float r2, float startAngle2, float sweep2)
        {
            double d = Distance(new PointF(cx1, cy1), new PointF(cx2, cy2));
            if (d < 1e-9 || d > r1 + r2 + Tolerance || d < Math.Abs(r1 - r2) - Tolerance) return false;
            double a = (r1 * r1 - r2 * r2 + d * d) / (2 * d), h = Math.Sqrt(Math.Max(0, r1 * r1 - a * a));
            double mx = cx1 + a * (cx2 - cx1) / d, my = cy1 + a * (cy2 - cy1) / d;
            for (int i = -1; i <= 1; i += 2)
            {
                PointF p = new PointF((float)(mx + i * h * (cy2 - cy1) / d), (float)(my - i * h * (cx2 - cx1) / d));
                if (IsAngleInRegion(GetAngle(cx1, cy1, p.X, p.Y), startAngle1, sweep1) && IsAngleInRegion(GetAngle(cx2, cy2, p.X, p.Y), startAngle2, sweep2))
                {
                    intersection = p;
                    return true;
                }
            }
            return false;
        }
    }
}
