// The intersection, on-arc, extension, gap-closing and closed-area helpers of PrimeHelper that its other pieces call.
// Arc angles are raw degrees, counter-clockwise from +X.
// IntersectPoint: OnOne = only p1 is a crossing, OnTwo = only p2, OnBoth = p1 and p2, None = no crossing.
using System;
using System.Collections;
using System.Drawing;

namespace DorroTo.RenderControl.Primes
{
    public partial class PrimeHelper
    {
        public static void Swap<T>(ref T a, ref T b)
        {
            T t = a;
            a = b;
            b = t;
        }

        /// <summary>Where the two lines, taken as endless, cross; false when they are parallel.</summary>
        public static bool GetIntersectPoints(DrawLine oPrime1, DrawLine oPrime2, ref PointF p1, ref PointF p2, float fTolerance)
        {
            double dx1 = oPrime1.X2 - oPrime1.X1, dy1 = oPrime1.Y2 - oPrime1.Y1;
            double dx2 = oPrime2.X2 - oPrime2.X1, dy2 = oPrime2.Y2 - oPrime2.Y1;
            double det = dx1 * dy2 - dy1 * dx2;
            if (Math.Abs(det) < 1e-12)
                return false;
            double t = ((oPrime2.X1 - oPrime1.X1) * dy2 - (oPrime2.Y1 - oPrime1.Y1) * dx2) / det;
            p1 = new PointF((float)(oPrime1.X1 + t * dx1), (float)(oPrime1.Y1 + t * dy1));
            p2 = p1;
            return true;
        }

        /// <summary>Where the endless line crosses the arc's whole circle; false when it misses it.</summary>
        public static bool GetIntersectPoints(DrawLine oLine, DrawArc oArc, ref PointF p1, ref PointF p2)
        {
            double dx = oLine.X2 - oLine.X1, dy = oLine.Y2 - oLine.Y1;
            double fx = oLine.X1 - oArc.CenterX, fy = oLine.Y1 - oArc.CenterY;
            double a = dx * dx + dy * dy, b = 2 * (fx * dx + fy * dy), c = fx * fx + fy * fy - (double)oArc.Radius * oArc.Radius;
            double disc = b * b - 4 * a * c;
            if (a == 0 || disc < 0)
                return false;
            double root = Math.Sqrt(disc);
            double t1 = (-b - root) / (2 * a), t2 = (-b + root) / (2 * a);
            p1 = new PointF((float)(oLine.X1 + t1 * dx), (float)(oLine.Y1 + t1 * dy));
            p2 = new PointF((float)(oLine.X1 + t2 * dx), (float)(oLine.Y1 + t2 * dy));
            return true;
        }

        /// <summary>Where the two arcs' whole circles cross; false when they do not.</summary>
        public static bool GetIntersectPoints(DrawArc oArc1, DrawArc oArc2, ref PointF p1, ref PointF p2)
        {
            double dx = oArc2.CenterX - oArc1.CenterX, dy = oArc2.CenterY - oArc1.CenterY;
            double d = Math.Sqrt(dx * dx + dy * dy);
            double r1 = oArc1.Radius, r2 = oArc2.Radius;
            if (d == 0 || d > r1 + r2 || d < Math.Abs(r1 - r2))
                return false;
            double a = (r1 * r1 - r2 * r2 + d * d) / (2 * d);
            double h = Math.Sqrt(Math.Max(0, r1 * r1 - a * a));
            double mx = oArc1.CenterX + a * dx / d, my = oArc1.CenterY + a * dy / d;
            p1 = new PointF((float)(mx + h * dy / d), (float)(my - h * dx / d));
            p2 = new PointF((float)(mx - h * dy / d), (float)(my + h * dx / d));
            return true;
        }

        public static IntersectPoint DoTheyIntersect(DrawLine oLine1, DrawLine oLine2, ref PointF p1, ref PointF p2)
        {
            return DoTheyIntersect(oLine1, oLine2, ref p1, ref p2, 0.004f);
        }

        public static IntersectPoint DoTheyIntersect(DrawLine oLine1, DrawLine oLine2, ref PointF p1, ref PointF p2, float fTolerance)
        {
            if (oLine1.Length == 0 || oLine2.Length == 0)
                return IntersectPoint.Fail;
            if (!GetIntersectPoints(oLine1, oLine2, ref p1, ref p2, fTolerance))
                return IntersectPoint.None;
            return IsPointOnLine(oLine1, p1, fTolerance) && IsPointOnLine(oLine2, p1, fTolerance) ? IntersectPoint.OnOne : IntersectPoint.None;
        }

        public static IntersectPoint DoTheyIntersect(DrawLine oLine, DrawArc oArc, ref PointF p1, ref PointF p2, ref float angle)
        {
            return DoTheyIntersect(oLine, oArc, ref p1, ref p2, ref angle, 0.004f);
        }

        /// <summary>angle: the raw angle on the arc of the first crossing.</summary>
        public static IntersectPoint DoTheyIntersect(DrawLine oLine, DrawArc oArc, ref PointF p1, ref PointF p2, ref float angle, float fTolerance)
        {
            if (oLine.Length == 0)
                return IntersectPoint.Fail;
            if (!GetIntersectPoints(oLine, oArc, ref p1, ref p2))
                return IntersectPoint.None;
            float a1 = 0, a2 = 0;
            bool on1 = IsPointOnLine(oLine, p1, fTolerance) && IsPointOnArc(oArc, p1, ref a1, fTolerance);
            bool on2 = IsPointOnLine(oLine, p2, fTolerance) && IsPointOnArc(oArc, p2, ref a2, fTolerance);
            return Result(on1, on2, a1, a2, ref angle);
        }

        public static IntersectPoint DoTheyIntersect(DrawArc oArc1, DrawArc oArc2, ref PointF p1, ref PointF p2, ref float angle, float fTolerance)
        {
            if (!GetIntersectPoints(oArc1, oArc2, ref p1, ref p2))
                return IntersectPoint.None;
            float a1 = 0, a2 = 0, b = 0;
            bool on1 = IsPointOnArc(oArc1, p1, ref a1, fTolerance) && IsPointOnArc(oArc2, p1, ref b, fTolerance);
            bool on2 = IsPointOnArc(oArc1, p2, ref a2, fTolerance) && IsPointOnArc(oArc2, p2, ref b, fTolerance);
            return Result(on1, on2, a1, a2, ref angle);
        }

        private static IntersectPoint Result(bool on1, bool on2, float a1, float a2, ref float angle)
        {
            if (on1)
                angle = a1;
            else if (on2)
                angle = a2;
            return on1 ? (on2 ? IntersectPoint.OnBoth : IntersectPoint.OnOne) : (on2 ? IntersectPoint.OnTwo : IntersectPoint.None);
        }

        /// <summary>Whether p lies within fTolerance of the line, between (within fTolerance of) its ends.</summary>
        public static bool IsPointOnLine(DrawLine oLine, PointF p, float fTolerance)
        {
            double dx = oLine.X2 - oLine.X1, dy = oLine.Y2 - oLine.Y1;
            double len2 = dx * dx + dy * dy;
            double t = ((p.X - oLine.X1) * dx + (p.Y - oLine.Y1) * dy) / len2;
            double tol = fTolerance / Math.Sqrt(len2);
            return t >= -tol && t <= 1 + tol && Math.Abs((p.X - oLine.X1) * dy - (p.Y - oLine.Y1) * dx) / Math.Sqrt(len2) <= fTolerance;
        }

        public static bool IsPointOnArc(DrawArc oArc, PointF p, out float angle)
        {
            angle = 0;
            return IsPointOnArc(oArc, p, ref angle, 0.004f);
        }

        /// <summary>
        /// Whether p lies on the arc, within fTolerance of its circle and between its end angles; angle is p's raw
        /// angle taken into the arc's range (start to start + 360).
        /// </summary>
        public static bool IsPointOnArc(DrawArc oArc, PointF p, ref float angle, float fTolerance)
        {
            double dist = GetDistanceBetweenPoints(oArc.CenterX, oArc.CenterY, p.X, p.Y);
            angle = oArc.StartAngleRaw + GetAbsoluteAngleInDegrees(GetAngleInDegrees(oArc.CenterX, oArc.CenterY, p.X, p.Y) - oArc.StartAngleRaw);
            if (Math.Abs(dist - oArc.Radius) > fTolerance)
                return false;
            double tolDegrees = oArc.Radius > 0 ? ConvertRadiansToDegrees(fTolerance / oArc.Radius) : 0;
            if (angle <= oArc.EndAngleRaw + tolDegrees)
                return true;
            if (angle >= oArc.StartAngleRaw + 360 - tolDegrees)
            {
                angle -= 360;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Lengthens a line by Distance along its own direction: at its second end (WhichEnd 2), its first end
        /// (1), or both (any other value).
        /// </summary>
        public static void ExtendPrimeBy(ref object Prime, int WhichEnd, float Distance)
        {
            DrawLine oLine = Prime as DrawLine;
            if (oLine == null || oLine.Length == 0)
                return;
            double ux = (oLine.X2 - oLine.X1) / oLine.CalculateLength(), uy = (oLine.Y2 - oLine.Y1) / oLine.CalculateLength();
            if (WhichEnd != 1)
            {
                oLine.X2 = (float)(oLine.X2 + ux * Distance);
                oLine.Y2 = (float)(oLine.Y2 + uy * Distance);
            }
            if (WhichEnd != 2)
            {
                oLine.X1 = (float)(oLine.X1 - ux * Distance);
                oLine.Y1 = (float)(oLine.Y1 - uy * Distance);
            }
            oLine.Length = oLine.CalculateLength();
        }

        /// <summary>Lengthens every line of the list by Distance at both its ends.</summary>
        public static void ExtendPrimes(ref ArrayList alPrimes, float Distance)
        {
            for (int i = 0; i < alPrimes.Count; i++)
            {
                object oPrime = alPrimes[i];
                ExtendPrimeBy(ref oPrime, 0, Distance);
            }
        }

        /// <summary>
        /// Closes the gaps between the primes' ends: a line's end that lies inside Limits and within Tolerance of
        /// another line's or arc's end is moved onto that end (arcs keep theirs).
        /// </summary>
        public static void CloseGapOnPrimes2(ref ArrayList alPrimes, RectangleF Limits, float Tolerance)
        {
            for (int i = 0; i < alPrimes.Count; i++)
            {
                DrawLine oLine = alPrimes[i] as DrawLine;
                if (oLine == null)
                    continue;
                for (int end = 1; end <= 2; end++)
                {
                    PointF p = end == 1 ? new PointF(oLine.X1, oLine.Y1) : new PointF(oLine.X2, oLine.Y2);
                    if (!LimitsContains(p, true, Limits, Tolerance))
                        continue;
                    PointF? pNearest = null;
                    double dBest = Tolerance;
                    for (int j = 0; j < alPrimes.Count; j++)
                    {
                        IDrawItems oOther = alPrimes[j] as IDrawItems;
                        if (j == i || !(oOther is DrawLine || oOther is DrawArc))
                            continue;
                        foreach (PointF q in new[] { new PointF(oOther.X1, oOther.Y1), new PointF(oOther.X2, oOther.Y2) })
                        {
                            double d = GetDistanceBetweenPoints(p.X, p.Y, q.X, q.Y);
                            if (d > 0 && d <= dBest)
                            {
                                dBest = d;
                                pNearest = q;
                            }
                        }
                    }
                    if (pNearest == null)
                        continue;
                    if (end == 1)
                    {
                        oLine.X1 = pNearest.Value.X;
                        oLine.Y1 = pNearest.Value.Y;
                    }
                    else
                    {
                        oLine.X2 = pNearest.Value.X;
                        oLine.Y2 = pNearest.Value.Y;
                    }
                }
                oLine.Length = oLine.CalculateLength();
            }
        }

        /// <summary>
        /// Whether the primes close up: every end of every line and arc meets an end of another within Tolerance.
        /// BadIndex is the first prime with a loose end, -1 when closed.
        /// </summary>
        public static bool IsClosedArea(ArrayList alPrimes, double Tolerance, out int BadIndex)
        {
            for (BadIndex = 0; BadIndex < alPrimes.Count; BadIndex++)
            {
                IDrawItems oPrime = alPrimes[BadIndex] as IDrawItems;
                if (!(oPrime is DrawLine || oPrime is DrawArc))
                    continue;
                if (!EndMeetsAnother(alPrimes, BadIndex, oPrime.X1, oPrime.Y1, Tolerance) ||
                    !EndMeetsAnother(alPrimes, BadIndex, oPrime.X2, oPrime.Y2, Tolerance))
                    return false;
            }
            BadIndex = -1;
            return true;
        }

        private static bool EndMeetsAnother(ArrayList alPrimes, int iSelf, float x, float y, double Tolerance)
        {
            for (int i = 0; i < alPrimes.Count; i++)
            {
                IDrawItems oOther = alPrimes[i] as IDrawItems;
                if (i == iSelf || !(oOther is DrawLine || oOther is DrawArc))
                    continue;
                if (GetDistanceBetweenPoints(x, y, oOther.X1, oOther.Y1) <= Tolerance ||
                    GetDistanceBetweenPoints(x, y, oOther.X2, oOther.Y2) <= Tolerance)
                    return true;
            }
            return false;
        }
    }
}
