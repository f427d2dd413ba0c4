/*
 * Geometry helpers for lists of drawing primes, mainly DrawLine and DrawArc, with DrawRegion also
 * handled by the transforms. They measure perimeter and scan-line area, scale or rotate a
 * LayerContainer's contents, cut primes where they cross, merge nearly parallel lines and
 * co-circular arcs that touch end to end, chain primes into an ordered outline, and build outer
 * outlines from several containers. Every method is static and works on ArrayList entries typed
 * only as object, choosing what to do by each entry's runtime type. The list-rewriting methods
 * change the list they are given: they append new pieces, remove the pieces they replace, and
 * repeat passes until nothing changes or a pass limit is reached. Methods that rebuild a
 * LayerContainer call RecalculateLimits afterwards, and crossings come from the DoTheyIntersect
 * overloads, whose IntersectPoint result selects which intersection point is used.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections;
using System.Windows;

namespace DorroTo.RenderControl.Primes
{
    public partial class PrimeHelper
    {
        public const float DEFAULT_FLOAT_COMPARING_TOLERANCE = 0.0001f;
        private const float LIMITS_CONTAINS_TOLERANCE = 0.0001f;

        /// <summary>
        /// Adds the straight-line length of each DrawLine and the Length of each DrawArc. Matching
        /// compares the exact runtime type name, so subclasses and all other entries add nothing,
        /// and an empty list gives 0.
        /// </summary>
        public static double CalcPerimeter(ArrayList alPrimes)
        {
            double dPerim = 0;
            for (int i = 0; i < alPrimes.Count; i++)
            {
                switch (alPrimes[i].GetType().ToString())
                {
                    case "DorroTo.RenderControl.Primes.DrawLine":
                        DrawLine line = (DrawLine)alPrimes[i];
                        dPerim += Math.Sqrt(Math.Pow(line.X2 - line.X1, 2) + Math.Pow(line.Y2 - line.Y1, 2));
                        break;
                    case "DorroTo.RenderControl.Primes.DrawArc":
                        DrawArc arc = (DrawArc)alPrimes[i];
                        dPerim += arc.Length;
                        break;
                }
            }
            return dPerim;
        }

        /// <summary>
        /// Forwards with a default intersection tolerance of 0.002.
        /// </summary>
        public static double CalcArea(ArrayList alPrimes)
        {
            return CalcArea(alPrimes, 0.002f);
        }

        /// <summary>
        /// Approximates enclosed area with horizontal scanlines. The bounding-box height is cut
        /// into 60 steps, and each scanline is intersected with every line and arc. The span from
        /// the leftmost to the rightmost crossing is kept, and the spans are summed and multiplied
        /// by the step. Only the outer crossings count, so holes and concave notches between them
        /// are counted as filled.
        /// </summary>
        public static double CalcArea(ArrayList alPrimes, float fTolerance)
        {
            double ret = 0;
            // An empty list has no bounds, so NaN is returned rather than 0.
            if (alPrimes.Count == 0) return double.NaN;
            RectangleF Limits = RecalculateLimitsPrimes(alPrimes);
            float top = Limits.Top;
            float bottom = Limits.Bottom;
            // Example: a box from top 2 to bottom 8 gives a step of 0.1, and scanlines run from
            // 2.1 while below 8, about 59 of them. A zero-height box gives step 0, the loop test
            // fails at once and the area is 0.
            double step = (bottom - top) / 60;
            ArrayList alRegions = new ArrayList();
            for (double dIndexY = top + step; dIndexY < bottom; dIndexY += step)
            {
                Region LineObstacles = new Region();
                // Each scanline gets its own Region record, holding its y and the running leftmost
                // and rightmost crossing x.
                LineObstacles.y = dIndexY;
                // bFirst lets the first crossing seed both ends of the span, so later crossings
                // only widen it.
                bool bFirst = true;
                for (int y = 0; y < 1; y++)
                {
                    for (int i = 0; i < alPrimes.Count; i++)
                    {
                        // The test line reaches half a width beyond each side of the bounds, so it
                        // crosses every prime at this y. Example: bounds X 10 and width 4 give a
                        // line from x 8 to x 16.
                        DrawLine TestLine = new DrawLine(Limits.X - Limits.Width / 2, (float)dIndexY, Limits.X + Limits.Width * 1.5f, (float)dIndexY, 0, Color.Beige, 0);
                        bool bIntersects = false;
                        double x1 = double.NaN;
                        double x2 = double.NaN;
                        PointF pIntersect1 = PointF.Empty, pIntersect2 = PointF.Empty;
                        IntersectPoint intersect = IntersectPoint.OnOne;
                        switch (alPrimes[i].GetType().ToString())
                        {
                            case "DorroTo.RenderControl.Primes.DrawLine":
                                DrawLine dl = (DrawLine)alPrimes[i];
                                intersect = DoTheyIntersect(TestLine, dl, ref pIntersect1, ref pIntersect2, fTolerance);
                                // For a line only an OnOne result is used, and that single
                                // crossing x fills both x1 and x2.
                                if (!intersect.Equals(IntersectPoint.OnOne)) break;
                                bIntersects = true;
                                x1 = pIntersect1.X;
                                x2 = x1;
                                break;
                            case "DorroTo.RenderControl.Primes.DrawArc":
                                DrawArc arc = (DrawArc)alPrimes[i];
                                float fTmp = 0;
                                intersect = DoTheyIntersect(TestLine, arc, ref pIntersect1, ref pIntersect2, ref fTmp, fTolerance);
                                // For an arc, OnOne and OnTwo each give one crossing and OnBoth
                                // gives two. The OnBoth check runs last and sets both x values.
                                if (intersect.Equals(IntersectPoint.OnOne))
                                {
                                    bIntersects = true;
                                    x1 = pIntersect1.X;
                                    x2 = x1;
                                }
                                if (intersect.Equals(IntersectPoint.OnTwo))
                                {
                                    bIntersects = true;
                                    x1 = pIntersect2.X;
                                    x2 = x1;
                                }
                                if (intersect.Equals(IntersectPoint.OnBoth))
                                {
                                    bIntersects = true;
                                    x1 = pIntersect1.X;
                                    x2 = pIntersect2.X;
                                }
                                break;
                        }
                        if (bIntersects)
                        {
                            if (bFirst)
                            {
                                LineObstacles.x1 = x1;
                                LineObstacles.x2 = x1;
                                bFirst = false;
                            }
                            // These four checks widen the span to take in x1 and x2, and SetLength
                            // receives the new left and right ends. Example: a span of 3..7 with
                            // crossings 2 and 9 becomes 2..7, then 2..9.
                            if (LineObstacles.x1 > x1)
                            {
                                LineObstacles.SetLength(x1, LineObstacles.x2);
                            }
                            if (LineObstacles.x2 < x1)
                            {
                                LineObstacles.SetLength(LineObstacles.x1, x1);
                            }
                            if (LineObstacles.x1 > x2)
                            {
                                LineObstacles.SetLength(x2, LineObstacles.x2);
                            }
                            if (LineObstacles.x2 < x2)
                            {
                                LineObstacles.SetLength(LineObstacles.x1, x2);
                            }
                        }
                    }
                }
                alRegions.Add(LineObstacles);
            }
            foreach (Region tReg in alRegions)
            {
                // A scanline whose span x1 or x2 is NaN is skipped.
                if (!(Double.IsNaN(tReg.x1) || Double.IsNaN(tReg.x2)))
                {
                    ret += tReg.length;
                }
            }
            // Multiplying the summed span lengths by the step turns widths into area.
            ret *= step;
            return ret;
        }

        #region Transform, Rotate

        /// <summary>
        /// Scales every prime of the layer about the origin, by Sx horizontally and Sy vertically.
        /// The primes are rebuilt from a snapshot because ClearPrimes runs first. Regions are
        /// flattened into separate lines and arcs, and entries of any other type are not put back.
        /// Limits are recomputed at the end.
        /// </summary>
        public static void Transform(LayerContainer oLC, float Sx, float Sy)
        {
            ArrayList alPrimes = new ArrayList();
            // The snapshot is taken before ClearPrimes, so the loop reads the old primes while new
            // ones are added to oLC.oPrimes.
            alPrimes.AddRange(oLC.oPrimes.ToArray());
            oLC.ClearPrimes();
            foreach (object oPrime in alPrimes)
            {
                if (oPrime is DrawLine)
                {
                    DrawLine line = (DrawLine)oPrime;
                    PointF p1 = new PointF(line.X1, line.Y1);
                    PointF p2 = new PointF(line.X2, line.Y2);
                    Transform(ref p1, Sx, Sy);
                    Transform(ref p2, Sx, Sy);
                    // The new line keeps the width, colour and style of the old one.
                    DrawLine line2 = new DrawLine(p1.X,p1.Y,p2.X,p2.Y,line.LineWidth,line.LineColor,line.LineStyle);
                    oLC.oPrimes.Add(line2);
                }
                else if (oPrime is DrawArc)
                {
                    DrawArc arc = (DrawArc)oPrime;
                    PointF p = new PointF(arc.CenterX, arc.CenterY);
                    Transform(ref p, Sx, Sy);
                    // Only Sx scales the radius, and the centre is transformed like the line end
                    // points. Unequal Sx and Sy cannot map a circle to an arc anyway.
                    DrawArc arc2 = new DrawArc(p.X, p.Y, arc.Height / 2 * Sx, arc.StartAngleRaw, arc.EndAngleRaw, arc.LineWidth, arc.LineColor, arc.LineStyle);
                    oLC.oPrimes.Add(arc2);
                }
                else if (oPrime is DrawRegion)
                {
                    // The lambda scales each region point with the same factors. Sx is passed as
                    // the arc radius scale and 0 as the angle offset.
                    AddRegionItems(oLC, (DrawRegion)oPrime, pt => { Transform(ref pt, Sx, Sy); return pt; }, Sx, 0);
                }
            }
            RecalculateLimits(oLC);
        }

        /// <summary>
        /// Scales one point about the origin with a GDI+ Matrix. TransformPoints works on an array,
        /// so the point is wrapped and then written back through ref. Example: (2,3) with Sx 2 and
        /// Sy 0.5 becomes (4,1.5).
        /// </summary>
        public static void Transform(ref PointF p, float Sx, float Sy)
        {
            PointF[] parr = { p };
            Matrix oMatrix = new Matrix();
            oMatrix.Scale(Sx, Sy, MatrixOrder.Append);
            oMatrix.TransformPoints(parr);
            p = parr[0];
        }

        /// <summary>
        /// Rotates every prime of the layer by fAngle degrees about pPivot, rebuilding from a
        /// snapshot as Transform does. An arc's centre is rotated as a point, its radius is
        /// unchanged, and fAngle is added to both raw angles so the arc turns with its centre.
        /// Regions are flattened by AddRegionItems, and other entries are not put back.
        /// </summary>
        public static void Rotate(LayerContainer oLC, float fAngle, PointF pPivot)
        {
            ArrayList alPrimes = new ArrayList(oLC.oPrimes.ToArray());
            oLC.ClearPrimes();
            foreach (object oPrime in alPrimes)
            {
                if (oPrime is DrawLine)
                {
                    DrawLine line = (DrawLine)oPrime;
                    PointF p1 = new PointF(line.X1, line.Y1);
                    PointF p2 = new PointF(line.X2, line.Y2);
                    Rotate(ref p1, fAngle, pPivot);
                    Rotate(ref p2, fAngle, pPivot);
                    DrawLine line2 = new DrawLine(p1.X, p1.Y, p2.X, p2.Y, line.LineWidth, line.LineColor, line.LineStyle);
                    oLC.oPrimes.Add(line2);
                }
                else if (oPrime is DrawArc)
                {
                    DrawArc arc = (DrawArc)oPrime;
                    PointF p = new PointF(arc.CenterX, arc.CenterY);
                    Rotate(ref p, fAngle, pPivot);
                    DrawArc arc2 = new DrawArc(p.X, p.Y, arc.Height / 2, arc.StartAngleRaw + fAngle, arc.EndAngleRaw + fAngle, arc.LineWidth, arc.LineColor, arc.LineStyle);
                    oLC.oPrimes.Add(arc2);
                }
                else if (oPrime is DrawRegion)
                {
                    // Scale 1 keeps region arc radii unchanged, while fAngle shifts their angles
                    // the same way as plain arcs.
                    AddRegionItems(oLC, (DrawRegion)oPrime, pt => { Rotate(ref pt, fAngle, pPivot); return pt; }, 1, fAngle);
                }
            }
            RecalculateLimits(oLC);
        }

        // Adds a region's lines and arcs to oLC as plain primes, each point passed through map; an arc's
        // radius is multiplied by fScale and fAngle is added to both its angles.
        private static void AddRegionItems(LayerContainer oLC, DrawRegion region, Func<PointF, PointF> map, float fScale, float fAngle)
        {
            // Each RegionItem carries a Type tag; items of any type other than Line or Arc are
            // skipped.
            ArrayList regionPrimes = region.RegionItems;
            for (int i = 0; i < regionPrimes.Count; i++)
            {
                DrawRegion.RegionItem pri = (DrawRegion.RegionItem)regionPrimes[i];
                switch (pri.Type)
                {
                    case DrawRegion.RegionType.Line:
                        DrawRegion.RegionLine regline = (DrawRegion.RegionLine)pri.Item;
                        // A default DrawLine supplies the width, colour and style, so region
                        // pieces take those defaults rather than anything from the region.
                        DrawLine lin = new DrawLine();
                        PointF p1 = map(new PointF(regline.X1, regline.Y1));
                        PointF p2 = map(new PointF(regline.X2, regline.Y2));
                        DrawLine line2 = new DrawLine(p1.X, p1.Y, p2.X, p2.Y, lin.LineWidth, lin.LineColor, lin.LineStyle);
                        // Region pieces are added through AddPrime, while Transform and Rotate add
                        // their own lines straight to oPrimes.
                        oLC.AddPrime(line2);
                        break;
                    case DrawRegion.RegionType.Arc:
                        DrawRegion.RegionArc regarc = (DrawRegion.RegionArc)pri.Item;
                        DrawArc arc = new DrawArc();
                        PointF p = map(new PointF(regarc.CenterX, regarc.CenterY));
                        // Region arcs store their angles in the other direction. Before
                        // fAngle is added, the new start is 360 - StartAngle - EndAngle
                        // and the end is 360 - StartAngle. For example, a start of 30 with
                        // a sweep of 90 gives 240 to 330.
                        DrawArc arc2 = new DrawArc(p.X, p.Y, regarc.Radius * fScale, (360 - regarc.StartAngle) - (regarc.EndAngle) + fAngle, 360 - regarc.StartAngle + fAngle, arc.LineWidth, arc.LineColor, arc.LineStyle);
                        oLC.AddPrime(arc2);
                        break;
                }
            }
        }

        /// <summary>
        /// Rotates one point by fAngle degrees around pPivot with Matrix.RotateAt, then writes it
        /// back through ref. Example: (2,0) rotated by 90 about (0,0) gives about (0,2).
        /// </summary>
        public static void Rotate(ref PointF p, float fAngle, PointF pPivot)
        {
            PointF[] parr = { p };
            Matrix oMatrix = new Matrix();
            oMatrix.RotateAt(fAngle, pPivot, MatrixOrder.Append);
            oMatrix.TransformPoints(parr);
            p = parr[0];
        }

        #endregion

        #region Segmentize

        /// <summary>
        /// Tries to cut Prime1 where it meets Prime2. It returns true, with the pieces in
        /// NewSegments, only when every piece is longer than MinSegmentLength. Prime2 is never
        /// changed. A line is cut into two pieces at one crossing or three at two. An arc is cut
        /// only at a single crossing, at the angle in ArcAngIntersect, and an OnBoth result leaves
        /// it whole. Pieces copy Group and PolyGroup from Prime1.
        /// </summary>
        public static bool Segmentize(object Prime1, object Prime2, float Tolerance, float MinSegmentLength, out ArrayList NewSegments)
        {
            bool DidSegmentize = false;
            NewSegments = new ArrayList();
            PointF Intersect1 = PointF.Empty;
            PointF Intersect2 = PointF.Empty;
            float ArcAngIntersect = 0;
            IntersectPoint Intersects = IntersectPoint.Fail;
            // This overload fills both points and the arc angle; which of them is used depends on
            // the IntersectPoint returned.
            Intersects = DoTheyIntersect(Prime1, Prime2, out Intersect1, out Intersect2, out ArcAngIntersect, Tolerance);
            bool SegmentIt = false;
            bool BothIntersect = false;
            if (Prime1 is DrawLine)
            {
                PointF Intersect = PointF.Empty;
                PointF Intersect_2 = PointF.Empty;
                switch (Intersects)
                {
                    case IntersectPoint.OnOne:
                        SegmentIt = true;
                        Intersect = Intersect1;
                        break;
                    case IntersectPoint.OnTwo:
                        SegmentIt = true;
                        Intersect = Intersect2;
                        break;
                    case IntersectPoint.OnBoth:
                        SegmentIt = true;
                        Intersect = Intersect1;
                        BothIntersect = true;
                        Intersect_2 = Intersect2;
                        break;
                }
                if (SegmentIt)
                {
                    DrawLine Line = (DrawLine)Prime1;
                    DrawLine line1;
                    DrawLine line2;
                    if (BothIntersect)
                    {
                        float X1 = Line.X1; float Y1 = Line.Y1; float X2 = Line.X2; float Y2 = Line.Y2;
                        // The endpoints are reordered so X1 is the smaller x. The three pieces
                        // then run from that end through Intersect and Intersect_2 to the larger-x
                        // end. Example: a line from (10,0) to (0,0), with Intersect at x 3 and
                        // Intersect_2 at x 7, yields 0→3, 3→7 and 7→10.
                        if (Line.X1 > Line.X2) { X1 = Line.X2; Y1 = Line.Y2; X2 = Line.X1; Y2 = Line.Y1; }
                        line1 = new DrawLine(X1, Y1, Intersect.X, Intersect.Y, Line.LineWidth, Line.LineColor, Line.LineStyle);
                        line2 = new DrawLine(Intersect.X, Intersect.Y, Intersect_2.X, Intersect_2.Y, Line.LineWidth, Line.LineColor, Line.LineStyle);
                        DrawLine line3 = new DrawLine(Intersect_2.X, Intersect_2.Y, X2, Y2, Line.LineWidth, Line.LineColor, Line.LineStyle);
                        // If any of the three pieces is not longer than MinSegmentLength, nothing
                        // is produced and false is returned. A crossing close to an endpoint
                        // therefore leaves the line whole.
                        if (line1.Length > MinSegmentLength && line2.Length > MinSegmentLength && line3.Length > MinSegmentLength)
                        {
                            line1.Group = Line.Group;
                            line2.Group = Line.Group;
                            line3.Group = Line.Group;
                            line1.PolyGroup = Line.PolyGroup;
                            line2.PolyGroup = Line.PolyGroup;
                            line3.PolyGroup = Line.PolyGroup;
                            NewSegments.Add(line1);
                            NewSegments.Add(line2);
                            NewSegments.Add(line3);
                            DidSegmentize = true;
                        }
                    }
                    else
                    {
                        // With one crossing, the two pieces keep the original direction: start to
                        // crossing, then crossing to end.
                        line1 = new DrawLine(Line.X1, Line.Y1, Intersect.X, Intersect.Y, Line.LineWidth, Line.LineColor, Line.LineStyle);
                        line2 = new DrawLine(Intersect.X, Intersect.Y, Line.X2, Line.Y2, Line.LineWidth, Line.LineColor, Line.LineStyle);
                        if (line1.Length > MinSegmentLength && line2.Length > MinSegmentLength)
                        {
                            line1.Group = Line.Group;
                            line2.Group = Line.Group;
                            line1.PolyGroup = Line.PolyGroup;
                            line2.PolyGroup = Line.PolyGroup;
                            NewSegments.Add(line1);
                            NewSegments.Add(line2);
                            DidSegmentize = true;
                        }
                    }
                }
            }
            else if (Prime1 is DrawArc)
            {
                float ArcAng = 0;
                switch (Intersects)
                {
                    case IntersectPoint.OnOne:
                    case IntersectPoint.OnTwo:
                        SegmentIt = true;
                        ArcAng = ArcAngIntersect;
                        break;
                    case IntersectPoint.OnBoth:
                        break;
                }
                if (SegmentIt)
                {
                    DrawArc Circle = (DrawArc)Prime1;
                    // Both arcs share the original centre and radius. The first runs from the raw
                    // start angle to the crossing angle, and the second from there to the raw end.
                    // Example: start 0, end 180 and a crossing at 60 give 0–60 and 60–180.
                    DrawArc arc1 = new DrawArc(Circle.CenterX, Circle.CenterY, Circle.Height / 2, Circle.StartAngleRaw, ArcAng, Circle.LineWidth, Circle.LineColor, Circle.LineStyle);
                    DrawArc arc2 = new DrawArc(Circle.CenterX, Circle.CenterY, Circle.Height / 2, ArcAng, Circle.EndAngleRaw, Circle.LineWidth, Circle.LineColor, Circle.LineStyle);
                    if (arc1.Length > MinSegmentLength && arc2.Length > MinSegmentLength)
                    {
                        arc1.Group = Circle.Group;
                        arc2.Group = Circle.Group;
                        arc1.PolyGroup = Circle.PolyGroup;
                        arc2.PolyGroup = Circle.PolyGroup;
                        NewSegments.Add(arc1);
                        NewSegments.Add(arc2);
                        DidSegmentize = true;
                    }
                }
            }
            return DidSegmentize;
        }

        /// <summary>
        /// Cuts the primes of the list against each other until no more cuts happen. Lines and arcs
        /// shorter than Tolerance are removed first, walking backwards so RemoveAt skips no entry.
        /// Each pass stops at the first cut that leaves at least two pieces of length Tolerance or
        /// more. That cut prime is replaced by its pieces at the end of the list, and a new pass
        /// starts.
        /// </summary>
        public static void Segmentize(ref ArrayList alDrawPrimes, float MinSegmentLength, float Tolerance)
        {
            for (int i = alDrawPrimes.Count - 1; i >= 0; i--)
            {
                DrawLine shortLine = alDrawPrimes[i] as DrawLine;
                if (shortLine != null && shortLine.Length < Tolerance)
                {
                    alDrawPrimes.RemoveAt(i);
                }
                else
                {
                    DrawArc shortArc = alDrawPrimes[i] as DrawArc;
                    if (shortArc != null && shortArc.Length < Tolerance)
                    {
                        alDrawPrimes.RemoveAt(i);
                    }
                }
            }
            // The pass limit is the pruned count raised to the fourth power. Example: 5 primes
            // allow 625 passes, plus one more because the loop test is <=.
            long Moves = alDrawPrimes.Count * alDrawPrimes.Count;
            Moves *= Moves;
            bool NewSegmentsAdded = false;
            // NewSegmentsAdded is set to true at the start of each pass and back to false when a
            // cut happens, so the loop goes on only while passes keep cutting.
            for (long Passage = 0; !NewSegmentsAdded && Passage <= Moves; Passage++)
            {
                NewSegmentsAdded = true;
                bool DidSegmentize = false;
                for (int i = alDrawPrimes.Count - 1; i >= 0; i--)
                {

                    for (int o = alDrawPrimes.Count - 1; o >= 0; o--)
                    {
                        ArrayList alTmp;
                        if ((i != o) && o <= alDrawPrimes.Count - 1 && Segmentize(alDrawPrimes[i], alDrawPrimes[o], Tolerance, MinSegmentLength, out alTmp))
                        {
                            // Pieces shorter than Tolerance are dropped, and u-- keeps the index
                            // on the entry that slid into the removed slot.
                            for (int u = 0; u < alTmp.Count; u++)
                            {
                                DrawArc arc = alTmp[u] as DrawArc;
                                if (arc != null && arc.Length < Tolerance)
                                {
                                    alTmp.RemoveAt(u--);
                                    continue;
                                }
                                DrawLine line = alTmp[u] as DrawLine;
                                if (line != null && line.Length < Tolerance)
                                {
                                    alTmp.RemoveAt(u--);
                                }
                            }
                            // At least two pieces must survive; if only one is left, the original
                            // prime stays in place.
                            if (alTmp.Count > 1)
                            {
                                NewSegmentsAdded = false;
                                alDrawPrimes.RemoveAt(i);
                                alDrawPrimes.AddRange(alTmp.ToArray());
                                DidSegmentize = true;
                                // After one cut, both loops are left, and the next pass starts
                                // again from the end of the list, where the new pieces were
                                // appended.
                                break;
                            }
                        }
                    }
                    if (DidSegmentize)
                    {
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Cuts the layer's oPrimes list in place, since the overload changes that list object and
        /// never replaces it, and then recomputes the layer limits.
        /// </summary>
        public static void Segmentize(ref LayerContainer LC, float MinSegmentLength, float Tolerance)
        {
            ArrayList alPrimes = LC.oPrimes;
            Segmentize(ref alPrimes, MinSegmentLength, Tolerance);
            RecalculateLimits(LC);
        }
        #endregion

        #region Split

        /// <summary>
        /// Cuts horizontal lines where vertical lines cross them; only DrawLine entries take part.
        /// A line counts as horizontal when its bounding height is at most 0.001, and as vertical
        /// when its bounding width is at most 0.001. A cut line is removed and its two halves
        /// appended. Passes repeat until one makes no cut, up to the starting count plus one.
        /// </summary>
        public static void DivideHorizontalDrawLines(ArrayList alDrawPrimes)
        {
            int MaxIterationCount = alDrawPrimes.Count;
            bool Continue = false;
            for (int it = 0; it <= MaxIterationCount; it++)
            {
                Continue = true;
                for (int i = 0; i < alDrawPrimes.Count; i++)
                {
                    if (alDrawPrimes[i] is DrawLine)
                    {
                        DrawLine line = (DrawLine)alDrawPrimes[i];
                        if (line.GetThisPrimeRect().Height <= 0.001)
                        {
                            //it is horizontal
                            for (int t = 0; t < alDrawPrimes.Count; t++)
                            {
                                if (t != i && alDrawPrimes[t] is DrawLine)
                                {
                                    DrawLine line2 = (DrawLine)alDrawPrimes[t];
                                    if (line2.GetThisPrimeRect().Width <= 0.001)
                                    {
                                        //it is vertical
                                        PointF Intersection1 = new PointF(0, 0);
                                        PointF Intersection2 = new PointF(0, 0);
                                        IntersectPoint Intersect = IntersectPoint.Fail;
                                        Intersect = DoTheyIntersect(line, line2, ref Intersection1, ref Intersection2);
                                        DrawLine line11 = null;
                                        DrawLine line12 = null;
                                        switch (Intersect)
                                        {
                                            // OnOne cuts at Intersection1 and OnTwo at
                                            // Intersection2, while OnBoth or any other result
                                            // leaves both halves null, so no cut is made. The
                                            // second half runs from the line's X2 end toward the
                                            // crossing, which reverses its direction.
                                            case IntersectPoint.OnOne:
                                                line11 = new DrawLine(line.X1, line.Y1, Intersection1.X, Intersection1.Y, line.LineWidth, line.LineColor, line.LineStyle);
                                                line12 = new DrawLine(line.X2, line.Y2, Intersection1.X, Intersection1.Y, line.LineWidth, line.LineColor, line.LineStyle);
                                                break;
                                            case IntersectPoint.OnTwo:
                                                line11 = new DrawLine(Intersection2.X, Intersection2.Y, line.X1, line.Y1, line.LineWidth, line.LineColor, line.LineStyle);
                                                line12 = new DrawLine(Intersection2.X, Intersection2.Y, line.X2, line.Y2, line.LineWidth, line.LineColor, line.LineStyle);
                                                break;
                                            case IntersectPoint.OnBoth:
                                                break;
                                        }
                                        // Both halves must be longer than 0.01, so a vertical line
                                        // that only meets an end of the horizontal one does not
                                        // cut it.
                                        if (((line11 != null) && (line12 != null)) && (line11.Length > 0.01 && line12.Length > 0.01))
                                        {
                                            alDrawPrimes.Add(line11);
                                            alDrawPrimes.Add(line12);
                                            // i-- keeps the scan on the entry that moved into slot
                                            // i, and the break ends the t loop after one cut of
                                            // this horizontal line.
                                            alDrawPrimes.RemoveAt(i--);
                                            Continue = false;
                                            break;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                if (Continue)
                {
                    break;
                }
            }
        }

        #endregion

        #region Combine
        /// <summary>
        /// Merges pairs of primes until a full pass finds nothing to merge, with at most Count
        /// passes, where Count is read again on each pass. Each merge appends the combined prime
        /// and removes both sources, so the list shrinks by one.
        /// </summary>
        public static void CombinePrimes(ref ArrayList alDrawPrimes, float distanceTolerance, float angleTolerance)
        {
            bool WasSuccessfull;
            for (int t = 0; t < alDrawPrimes.Count; t++)
            {
                WasSuccessfull = false;
                for (int i = 0; i < alDrawPrimes.Count; i++)
                {
                    for (int o = 0; o < alDrawPrimes.Count; o++)
                    {
                        if (i != o)
                        {
                            object combinedTmp = null;
                            if (CombinePrimes(alDrawPrimes[i], alDrawPrimes[o], distanceTolerance, angleTolerance, ref combinedTmp))
                            {
                                alDrawPrimes.Add(combinedTmp);
                                // i is decremented as it is removed. If o lay after the removed
                                // slot, it has shifted down by one, and the i < o test catches
                                // that because i is now one less. Example: i 2 and o 5 remove slot
                                // 2, i becomes 1, o becomes 4, and slot 4 is removed next.
                                alDrawPrimes.RemoveAt(i--);
                                if (i < o) o--;
                                alDrawPrimes.RemoveAt(o);
                                WasSuccessfull = true;
                                // The break leaves only the o loop; the i loop goes on from the
                                // decremented index over the changed list.
                                break;
                            }
                        }
                    }
                }
                if (!WasSuccessfull) break;
            }
        }

        /// <summary>
        /// Uses one value for both the distance tolerance and the angle tolerance.
        /// </summary>
        public static void CombinePrimes(ref ArrayList alDrawPrimes, float Tolerance)
        {
            CombinePrimes(ref alDrawPrimes, Tolerance, Tolerance);
        }

        /// <summary>
        /// Merges two lines, or two arcs, into one new prime returned in CombinedPrime, and returns
        /// false when they do not join. A line and an arc are never combined. The merged prime
        /// takes its width, colour and style from oPrime1.
        /// </summary>
        public static bool CombinePrimes(object oPrime1, object oPrime2, float distanceTolerance, float angleTolerance, ref object CombinedPrime)
        {
            CombinedPrime = null;
            if (oPrime1 is DrawLine && oPrime2 is DrawLine)
            {
                DrawLine line1 = (DrawLine)oPrime1;
                DrawLine line2 = (DrawLine)oPrime2;
                // Slopes come from float division. A vertical line gives an infinity, and a
                // zero-length line gives NaN, which compares unequal to everything, so it never
                // passes the parallel test.
                float M1 = (line1.Y2 - line1.Y1) / (line1.X2 - line1.X1);
                float M2 = (line2.Y2 - line2.Y1) / (line2.X2 - line2.X1);
                // Slopes count as parallel when they are equal (two horizontal lines at 0, for
                // example), when both are infinite, or when they share a sign and differ by less
                // than distanceTolerance. Example: with tolerance 0.125, slopes 1.00 and 1.05
                // pass, but 0.02 and -0.02 do not because their signs differ.
                if (M1 == M2 ||
                    ((float.IsInfinity(M1) && float.IsInfinity(M2))
                    || (
                    ((M1 > 0 && M2 > 0) || (M1 < 0 && M2 < 0))
                    && Math.Abs(M1 - M2) < distanceTolerance)))
                {
                    //lines are parallel
                    if (Math.Sqrt(Math.Pow(line1.X1 - line2.X1, 2) + Math.Pow(line1.Y1 - line2.Y1, 2)) < distanceTolerance)
                    {
                        // The four checks find which endpoints meet, and the result joins the two
                        // far ends. Here the starts meet, so the new line runs from line2's end to
                        // line1's end.
                        CombinedPrime = new DrawLine(line2.X2, line2.Y2, line1.X2, line1.Y2, line1.LineWidth, line1.LineColor, line1.LineStyle);
                    }
                    else if (Math.Sqrt(Math.Pow(line1.X1 - line2.X2, 2) + Math.Pow(line1.Y1 - line2.Y2, 2)) < distanceTolerance)
                    {
                        CombinedPrime = new DrawLine(line2.X1, line2.Y1, line1.X2, line1.Y2, line1.LineWidth, line1.LineColor, line1.LineStyle);
                    }
                    else if (Math.Sqrt(Math.Pow(line1.X2 - line2.X1, 2) + Math.Pow(line1.Y2 - line2.Y1, 2)) < distanceTolerance)
                    {
                        // Example: line1 (0,0)-(5,0) and line2 (5,0)-(9,0) meet at line1's end and
                        // line2's start, giving (0,0)-(9,0).
                        CombinedPrime = new DrawLine(line1.X1, line1.Y1, line2.X2, line2.Y2, line1.LineWidth, line1.LineColor, line1.LineStyle);
                    }
                    else if (Math.Sqrt(Math.Pow(line1.X2 - line2.X2, 2) + Math.Pow(line1.Y2 - line2.Y2, 2)) < distanceTolerance)
                    {
                        CombinedPrime = new DrawLine(line1.X1, line1.Y1, line2.X1, line2.Y1, line1.LineWidth, line1.LineColor, line1.LineStyle);
                    }
                }
            }
            else if (oPrime1 is DrawArc && oPrime2 is DrawArc)
            {
                DrawArc c1 = (DrawArc)oPrime1;
                DrawArc c2 = (DrawArc)oPrime2;
                // Arcs combine only when radius and centre agree within distanceTolerance. Angles
                // are compared as raw values with angleTolerance, so 359 and 1 do not count as
                // meeting.
                if (Math.Abs(c1.Radius - c2.Radius) < distanceTolerance && Math.Sqrt(Math.Pow(c1.CenterX - c2.CenterX, 2) + Math.Pow(c1.CenterY - c2.CenterY, 2)) < distanceTolerance)
                {
                    //arcs have the same radius and the same circle
                    if (Math.Abs(c1.StartAngleRaw - c2.EndAngleRaw) < angleTolerance)
                    {
                        // When both pairs of ends meet, the arcs close a circle and an arc from 0
                        // to 359.99 is built. Otherwise c2 comes before c1: example, c1 90–180 and
                        // c2 0–90 give 0–180.
                        if (Math.Abs(c2.StartAngleRaw - c1.EndAngleRaw) < angleTolerance)
                        {
                            CombinedPrime = new DrawArc(c1.CenterX, c1.CenterY, c1.Height / 2, 0, 359.99f, c1.LineWidth, c1.LineColor, c1.LineStyle);
                        }
                        else
                        {
                            CombinedPrime = new DrawArc(c1.CenterX, c1.CenterY, c1.Height / 2, c2.StartAngleRaw, c1.EndAngleRaw, c1.LineWidth, c1.LineColor, c1.LineStyle);
                        }
                    }
                    else if (Math.Abs(c2.StartAngleRaw - c1.EndAngleRaw) < angleTolerance)
                    {
                        // Mirror case: c1 comes before c2, so the result runs from c1's start to
                        // c2's end.
                        if (Math.Abs(c1.StartAngleRaw - c2.EndAngleRaw) < angleTolerance)
                        {
                            CombinedPrime = new DrawArc(c1.CenterX, c1.CenterY, c1.Height / 2, 0, 359.99f, c1.LineWidth, c1.LineColor, c1.LineStyle);
                        }
                        else
                        {
                            CombinedPrime = new DrawArc(c1.CenterX, c1.CenterY, c1.Height / 2, c1.StartAngleRaw, c2.EndAngleRaw, c1.LineWidth, c1.LineColor, c1.LineStyle);
                        }
                    }
                }
            }
            return CombinedPrime != null;
        }

        public static bool CombinePrimes(object oPrime1, object oPrime2, float Tolerance, ref object CombinedPrime)
        {
            return CombinePrimes(oPrime1, oPrime2, Tolerance, Tolerance, ref CombinedPrime);
        }

        #endregion
        #region Sort

        /// <summary>
        /// Reorders the list into a chain of touching primes. The start prime is the one with the
        /// endpoint of greatest y, and when y values lie within GapTolerance the smaller x wins.
        /// From the start prime, the walk leaves by its larger-x end when ClockWise is true and by
        /// its smaller-x end otherwise. It then keeps appending any unvisited prime with an
        /// endpoint near the current point and moves on to that prime's other end. Entries that are
        /// neither lines nor arcs go to the end, and lines and arcs never reached are not written
        /// back.
        /// </summary>
        public static void SortPrimesClockWise(ref ArrayList alDrawPrimes, bool ClockWise, float GapTolerance)
        {
            // A list of zero or one entries is returned unchanged.
            if (alDrawPrimes.Count <= 1) return;
            ArrayList alSortedOutPrimes = new ArrayList();
            ArrayList alNonSortable = new ArrayList();
            PointF mostExtreme = PointF.Empty;
            float mostExtremeMinLength = float.MaxValue;
            int start = 0;
            // alDrawPrimesLocal is the same list object as alDrawPrimes, so results are gathered
            // in separate lists before the clear at the end.
            ArrayList alDrawPrimesLocal = alDrawPrimes;
            if (alDrawPrimesLocal.Count > 0)
            {
                if (alDrawPrimesLocal[0] is DrawLine)
                {
                    mostExtreme = new PointF(((DrawLine)alDrawPrimesLocal[0]).X1, ((DrawLine)alDrawPrimesLocal[0]).Y1);
                    mostExtremeMinLength = (float)((DrawLine)alDrawPrimesLocal[0]).Length;
                }
                else if (alDrawPrimesLocal[0] is DrawArc)
                {
                    mostExtreme = new PointF(((DrawArc)alDrawPrimesLocal[0]).X1, ((DrawArc)alDrawPrimesLocal[0]).Y1);
                    // For an arc, the seed for the join distance is the smaller of its length and
                    // its radius.
                    mostExtremeMinLength = Math.Min((float)((DrawArc)alDrawPrimesLocal[0]).Length, ((DrawArc)alDrawPrimesLocal[0]).Radius);
                }
            }
            for (int i = 0; i < alDrawPrimesLocal.Count; i++)
            {
                if (alDrawPrimesLocal[i] is DrawLine)
                {
                    DrawLine line = (DrawLine)alDrawPrimesLocal[i];
                    if (IsBetterSortStartPoint(mostExtreme, line.X1, line.Y1, GapTolerance))
                    {
                        mostExtreme = new PointF(line.X1, line.Y1);
                        start = i;
                    }
                    if (IsBetterSortStartPoint(mostExtreme, line.X2, line.Y2, GapTolerance))
                    {
                        mostExtreme = new PointF(line.X2, line.Y2);
                        start = i;
                    }
                    // mostExtremeMinLength keeps the shortest line length, or the shortest arc
                    // length or radius, found over all primes.
                    mostExtremeMinLength = line.Length < mostExtremeMinLength ? (float)line.Length : mostExtremeMinLength;
                }
                else if (alDrawPrimesLocal[i] is DrawArc)
                {
                    DrawArc arc = (DrawArc)alDrawPrimesLocal[i];
                    if (IsBetterSortStartPoint(mostExtreme, arc.X1, arc.Y1, GapTolerance))
                    {
                        mostExtreme = new PointF(arc.X1, arc.Y1);
                        start = i;
                    }
                    if (IsBetterSortStartPoint(mostExtreme, arc.X2, arc.Y2, GapTolerance))
                    {
                        mostExtreme = new PointF(arc.X2, arc.Y2);
                        start = i;
                    }
                    mostExtremeMinLength = Math.Min(mostExtremeMinLength, Math.Min((float)arc.Length, arc.Radius));
                }
            }
            // The join distance is 75% of that shortest size, but never below GapTolerance.
            // Example: a shortest line of 4 gives 3, which stays 3 with GapTolerance 0.5. A
            // shortest line of 0.4 gives 0.3, which is raised to 0.5.
            mostExtremeMinLength *= 0.75f;
            if (mostExtremeMinLength < GapTolerance) mostExtremeMinLength = GapTolerance;
            ArrayList alProcessed = new ArrayList();
            if (alDrawPrimesLocal[start] is DrawLine)
            {
                DrawLine line = (DrawLine)alDrawPrimesLocal[start];
                if (ClockWise)
                {
                    // When the x values are equal, a line leaves from X2 in both directions; an
                    // arc leaves from X1 when clockwise and from X2 otherwise.
                    mostExtreme = line.X1 > line.X2 ? new PointF(line.X1, line.Y1) : new PointF(line.X2, line.Y2);
                }
                else
                {
                    mostExtreme = line.X1 < line.X2 ? new PointF(line.X1, line.Y1) : new PointF(line.X2, line.Y2);
                }
            }
            else if (alDrawPrimesLocal[start] is DrawArc)
            {
                DrawArc arc = (DrawArc)alDrawPrimesLocal[start];
                if (ClockWise)
                {
                    if (arc.X1 > arc.X2)
                    {
                        mostExtreme = new PointF(arc.X1, arc.Y1);
                    }
                    else if (arc.X2 > arc.X1)
                    {
                        mostExtreme = new PointF(arc.X2, arc.Y2);
                    }
                    else
                    {
                        mostExtreme = new PointF(arc.X1, arc.Y1);
                    }
                }
                else
                {
                    if (arc.X1 < arc.X2)
                    {
                        mostExtreme = new PointF(arc.X1, arc.Y1);
                    }
                    else if (arc.X2 < arc.X1)
                    {
                        mostExtreme = new PointF(arc.X2, arc.Y2);
                    }
                    else
                    {
                        mostExtreme = new PointF(arc.X2, arc.Y2);
                    }
                }
            }
            // alProcessed holds list indices, not primes; Contains checks against it keep each
            // entry from being chained twice.
            alProcessed.Add(start);
            alSortedOutPrimes.Add(alDrawPrimesLocal[start]);
            bool bFoundAnything = false;
            // At most Count passes are made, and each stops early once every entry is processed. A
            // pass scans unvisited entries in index order and may append several of them, because
            // the current point moves as soon as one joins.
            for (int h = 0; h < alDrawPrimesLocal.Count; h++)
            {
                if (alProcessed.Count == alDrawPrimesLocal.Count) break;
                for (int i = 0; i < alDrawPrimesLocal.Count; i++)
                {
                    if (!alProcessed.Contains(i))
                    {
                        if (alDrawPrimesLocal[i] is DrawLine)
                        {
                            DrawLine line = (DrawLine)alDrawPrimesLocal[i];
                            bFoundAnything = false;
                            // An entry joins when its start or end lies within the join distance
                            // of the current point. The start is tested first, and the walk goes
                            // on from the opposite end.
                            if (Math.Sqrt(Math.Pow(mostExtreme.X - line.X1, 2) + Math.Pow(mostExtreme.Y - line.Y1, 2)) < mostExtremeMinLength)
                            {
                                mostExtreme = new PointF(line.X2, line.Y2);
                                bFoundAnything = true;
                            }
                            else if (Math.Sqrt(Math.Pow(mostExtreme.X - line.X2, 2) + Math.Pow(mostExtreme.Y - line.Y2, 2)) < mostExtremeMinLength)
                            {
                                mostExtreme = new PointF(line.X1, line.Y1);
                                bFoundAnything = true;
                            }
                            if (bFoundAnything)
                            {
                                alProcessed.Add(i);
                                alSortedOutPrimes.Add(alDrawPrimesLocal[i]);
                            }
                        }
                        else if (alDrawPrimesLocal[i] is DrawArc)
                        {
                            DrawArc arc = (DrawArc)alDrawPrimesLocal[i];
                            bFoundAnything = false;
                            if (Math.Sqrt(Math.Pow(mostExtreme.X - arc.X1, 2) + Math.Pow(mostExtreme.Y - arc.Y1, 2)) < mostExtremeMinLength)
                            {
                                mostExtreme = new PointF(arc.X2, arc.Y2);
                                bFoundAnything = true;
                            }
                            else if (Math.Sqrt(Math.Pow(mostExtreme.X - arc.X2, 2) + Math.Pow(mostExtreme.Y - arc.Y2, 2)) < mostExtremeMinLength)
                            {
                                mostExtreme = new PointF(arc.X1, arc.Y1);
                                bFoundAnything = true;
                            }
                            if (bFoundAnything)
                            {
                                alProcessed.Add(i);
                                alSortedOutPrimes.Add(alDrawPrimesLocal[i]);
                            }
                        }
                        else
                        {
                            // Entries of other types are marked processed at once and kept aside
                            // for the end of the list.
                            alProcessed.Add(i);
                            alNonSortable.Add(alDrawPrimesLocal[i]);
                        }
                    }
                }
            }
            // The shared list is rebuilt, sorted chain first. Each entry must implement
            // IDrawItems, because foreach casts to it.
            alDrawPrimes.Clear();
            foreach (IDrawItems pr in alSortedOutPrimes)
            {
                alDrawPrimes.Add(pr);

            }
            foreach (IDrawItems pr in alNonSortable)
            {
                alDrawPrimes.Add(pr);
            }
        }

        /// <summary>
        /// Returns true when (x, y) should replace lastPoint as the start. A y greater by at least
        /// gapTolerance wins, and with y within gapTolerance, an x smaller by at least gapTolerance
        /// wins. Example: with tolerance 0.1 and last point (5,10), (2,10.05) wins, (2,9) loses and
        /// (5.05,10.02) loses.
        /// </summary>
        private static bool IsBetterSortStartPoint(PointF lastPoint, float x, float y, float gapTolerance)
        {
            if (Math.Abs(lastPoint.Y - y) < gapTolerance)
            {
                if (Math.Abs(lastPoint.X - x) < gapTolerance)
                {
                    return false;
                }
                else
                {
                    return x < lastPoint.X;
                }
            }
            else
            {
                return y > lastPoint.Y;
            }
        }

        #endregion
        #region Redundnant

        /// <summary>
        /// This and the next four overloads forward with a default LoopTolerance of 0.005.
        /// </summary>
        public static ArrayList GetOuterPrimes(ArrayList PrimeContainers, bool CombinePrimes, bool SortClockWise, float SortTolerance)
        {
            return GetOuterPrimes(PrimeContainers, CombinePrimes, SortClockWise, SortTolerance, 0.005f);
        }

        public static ArrayList GetOuterPrimes(ArrayList PrimeContainers, ArrayList LayerNameKeywordList, bool TryCombinePrimes, bool SortClockWise, float SortTolerance)
        {
            return GetOuterPrimes(PrimeContainers, LayerNameKeywordList, TryCombinePrimes, SortClockWise, SortTolerance, 0.005f);
        }

        public static ArrayList GetOuterPrimes(PrimeContainer PC, bool SortClockWise, float SortTolerance)
        {
            return GetOuterPrimes(PC, SortClockWise, SortTolerance, 0.005f);
        }

        public static ArrayList GetOuterPrimes(PrimeContainer PC, ArrayList LayerNameKeywordList, bool SortClockWise, float SortTolerance)
        {
            return GetOuterPrimes(PC, LayerNameKeywordList, SortClockWise, SortTolerance, 0.005f);
        }

        public static ArrayList GetOuterPrimes(LayerContainer InputLC, bool SortClockWise, float SortTolerance)
        {
            return GetOuterPrimes(InputLC, SortClockWise, SortTolerance, 0.005f);
        }

        public static ArrayList GetOuterPrimes(ArrayList PrimeContainers, bool CombinePrimes, bool SortClockWise, float SortTolerance, float LoopTolerance)
        {
            // Passes null as the layer-name keyword list.
            return GetOuterPrimes(PrimeContainers, null, CombinePrimes, SortClockWise, SortTolerance, LoopTolerance);
        }

        /// <summary>
        /// Collects outer primes from each PrimeContainer with sorting turned off. With more than
        /// one container, all results are loaded into a fresh LayerContainer, and the outer primes
        /// of that combined set replace them. Two optional steps follow in this order: combining
        /// with a fixed tolerance of 0.125, then clockwise sorting with SortTolerance.
        /// </summary>
        public static ArrayList GetOuterPrimes(ArrayList PrimeContainers, ArrayList LayerNameKeywordList, bool TryCombinePrimes, bool SortClockWise, float SortTolerance, float LoopTolerance)
        {
            ArrayList alOutPrm = new ArrayList();
            foreach (PrimeContainer pc in PrimeContainers)
            {
                alOutPrm.AddRange(GetOuterPrimes(pc, LayerNameKeywordList, false, SortTolerance, LoopTolerance));
            }
            // A single container's result is kept as it is; the merging pass runs only for two or
            // more containers.
            if (PrimeContainers.Count > 1)
            {
                LayerContainer oLC = new LayerContainer();
                foreach (IDrawItems pr in alOutPrm) oLC.AddPrime(pr);
                alOutPrm = GetOuterPrimes(oLC, false, SortTolerance, LoopTolerance);
            }
            if (TryCombinePrimes)
            {
                CombinePrimes(ref alOutPrm, 0.125f);
            }
            if (SortClockWise)
            {
                SortPrimesClockWise(ref alOutPrm, true, SortTolerance);
            }
            return alOutPrm;
        }
        #endregion
    }
}
