/*
 * Edits and measures lists of drawing primes, mostly lines and arcs, changing the lists in place.
 * CloseGapOnPrimes trims each line or arc and its nearest neighbour to their intersection.
 * GetGraphicsPath chains primes whose ends meet within a tolerance into a GraphicsPath, and the
 * IsPointOnPrimes overloads hit-test points against that path. The start-point methods walk
 * containers, visible layers and their primes to find the smallest X and smallest Y, sharing a
 * first flag and the running minima by ref; SetStartPointTo uses that result to shift everything
 * so this corner lands on a target. Type dispatch mostly compares GetType().ToString() with full
 * type names, so only those exact types are handled.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorroTo.RenderControl.Primes
{
    /// <summary>
    /// Summary description for Helper.
    /// </summary>
    public partial class PrimeHelper
    {
        #region Update Prime Geometrys

        /// <summary>
        /// Close the gaps between prime ends and beginnings (only for PolyLines)
        /// </summary>
        public static bool CloseGapOnPrimes(ref ArrayList alPrimes)
        {
            // ret is never set to true below, so this method returns false on every path; its real
            // output is the in-place replacement of list items.
            bool ret = false;
            // rIndex1/2 and rDMin1/2 hold the nearest neighbour found for prime i. They are
            // declared outside the outer loop, so stale indices survive between iterations; they
            // are only used when rDMin is positive, and rDMin is reset to -1 before each search.
            int rIndex1 = 0;
            int rIndex2 = 0;
            double rDMin1 = 0.0;
            double rDMin2 = 0.0;
            // Intersection results written by GetIntersectPoints; they are shared across
            // iterations and read right after each call.
            PointF pIntersect1 = new PointF(0.0f, 0.0f);
            PointF pIntersect2 = new PointF(0.0f, 0.0f);

            // Primes are trimmed and replaced in the list while this loop runs, so later
            // iterations see the already-trimmed geometry of earlier ones, and the result depends
            // on list order.
            for (int i = 0; i < alPrimes.Count; i++)
            {
                float x1 = 0.0f;
                float y1 = 0.0f;
                float x2 = 0.0f;
                float y2 = 0.0f;

                #region x1 y1 x2 y2
                // Lines and arcs expose their end points as X1, Y1 and X2, Y2. Text is skipped.
                // Any other type keeps the zeros above, so it is still searched from (0,0), but
                // the switch below never trims it.
                if (alPrimes[i] is DrawLine)
                {
                    DrawLine oL = (DrawLine)alPrimes[i];

                    x1 = oL.X1;
                    y1 = oL.Y1;
                    x2 = oL.X2;
                    y2 = oL.Y2;
                }
                else if (alPrimes[i] is DrawArc)
                {
                    DrawArc oA = (DrawArc)alPrimes[i];

                    x1 = oA.X1;
                    y1 = oA.Y1;
                    x2 = oA.X2;
                    y2 = oA.Y2;
                }
                else if (alPrimes[i] is DrawText) continue;
                #endregion x1 y1 x2 y2

                // The current prime's ends are copied to mx/my because x1..y2 are reused for each
                // candidate in the inner loop.
                float mx1 = x1;
                float my1 = y1;
                float mx2 = x2;
                float my2 = y2;
                double dist1 = 0.0;
                double dist2 = 0.0;

                // -1 marks "no candidate yet". It stays negative when the list has one prime or
                // every other prime is text, and the d loop below then skips trimming.
                rDMin1 = -1.0; rDMin2 = -1.0;
                for (int j = 0; j < alPrimes.Count; j++)
                {
                    if (i == j) continue;

                    #region x1 y1 x2 y2
                    if (alPrimes[j] is DrawLine)
                    {
                        DrawLine oL = (DrawLine)alPrimes[j];

                        x1 = oL.X1;
                        y1 = oL.Y1;
                        x2 = oL.X2;
                        y2 = oL.Y2;
                    }
                    else if (alPrimes[j] is DrawArc)
                    {
                        DrawArc oA = (DrawArc)alPrimes[j];

                        x1 = oA.X1;
                        y1 = oA.Y1;
                        x2 = oA.X2;
                        y2 = oA.Y2;
                    }
                    else if (alPrimes[j] is DrawText) continue;
                    #endregion x1 y1 x2 y2

                    // Only the candidate's start point (x1, y1) is measured: dist1 from prime i's
                    // start, dist2 from prime i's end. Example: prime i from (0,0) to (10,0) and a
                    // candidate starting at (10,3) give dist1 ≈ 10.44 and dist2 = 3.
                    dist1 = Math.Sqrt(Math.Pow((double)(mx1 - x1), 2.0) + Math.Pow((double)(my1 - y1), 2.0));
                    dist2 = Math.Sqrt(Math.Pow((double)(mx2 - x1), 2.0) + Math.Pow((double)(my2 - y1), 2.0));

                    // The first candidate seeds both minima with dist1, and the four comparisons
                    // below lower either one to dist1 or dist2. Both slots therefore end at the
                    // smallest start-point distance and its index; with the example above both
                    // become 3.
                    if (rDMin1 < 0) { rDMin1 = dist1; rIndex1 = j; }
                    if (rDMin2 < 0) { rDMin2 = dist1; rIndex2 = j; }

                    if (rDMin1 > dist1) { rDMin1 = dist1; rIndex1 = j; }
                    if (rDMin1 > dist2) { rDMin1 = dist2; rIndex1 = j; }
                    if (rDMin2 > dist1) { rDMin2 = dist1; rIndex2 = j; }
                    if (rDMin2 > dist2) { rDMin2 = dist2; rIndex2 = j; }
                }

                // Packed into arrays so the same trimming code runs once per slot d.
                double[] rDMin = { rDMin1, rDMin2 };
                int[] rIndex = { rIndex1, rIndex2 };

                for (int d = 0; d < 2; d++)
                {
                    // A zero distance means the ends already touch, so nothing is trimmed; a
                    // negative one means no candidate was found. Because both slots hold the same
                    // neighbour, the second pass trims again, re-reading the primes that the first
                    // pass put into the list.
                    if (rDMin[d] > 0)
                    {
                        // Dispatch is on the full type name string, so subclasses or types in
                        // another namespace fall through the switch and are left untouched.
                        string type = alPrimes[i].GetType().ToString();
                        switch (type)
                        {
                            case "DorroTo.RenderControl.Primes.DrawLine":
                                DrawLine oDL = (DrawLine)alPrimes[i];
                                DrawLine oDLNew;

                                #region new Num
                                // If the neighbour is neither a line nor an arc,
                                // GetIntersectPoints is not called, and pIntersect1 still holds
                                // its value from an earlier trim when the current line is cut
                                // below.
                                switch (alPrimes[rIndex[d]].GetType().ToString())
                                {
                                    case "DorroTo.RenderControl.Primes.DrawLine":
                                        DrawLine oDL2 = (DrawLine)alPrimes[rIndex[d]];
                                        DrawLine oDLNew2;

                                        // GetIntersectPoints fills pIntersect1 and pIntersect2.
                                        // For two lines only pIntersect1 is used, both for the
                                        // neighbour here and for the current line after this
                                        // switch.
                                        GetIntersectPoints(oDL, oDL2, ref pIntersect1, ref pIntersect2);

                                        // The end of the neighbour nearer the intersection is
                                        // moved onto it. If the point is farther from (X1, Y1)
                                        // than from (X2, Y2), the new line runs from (X1, Y1) to
                                        // the point; otherwise it runs from the point to (X2, Y2).
                                        // Example: neighbour (0,0)-(10,0) and intersection (12,0)
                                        // give distances 12 and 2, so the line becomes
                                        // (0,0)-(12,0).
                                        if (Math.Sqrt(Math.Pow((double)(pIntersect1.X - oDL2.X1), 2.0) + Math.Pow((double)(pIntersect1.Y - oDL2.Y1), 2.0)) >
                                            Math.Sqrt(Math.Pow((double)(pIntersect1.X - oDL2.X2), 2.0) + Math.Pow((double)(pIntersect1.Y - oDL2.Y2), 2.0)))
                                        {   //Right End
                                            oDLNew2 = new DrawLine(oDL2.X1, oDL2.Y1, pIntersect1.X, pIntersect1.Y, oDL2.LineWidth, oDL2.LineColor, oDL2.LineStyle);
                                        }
                                        else
                                        {   //Left End
                                            oDLNew2 = new DrawLine(pIntersect1.X, pIntersect1.Y, oDL2.X2, oDL2.Y2, oDL2.LineWidth, oDL2.LineColor, oDL2.LineStyle);
                                        }
                                        // The constructor call carries only geometry, width,
                                        // colour and style, so Group and PolyGroup are copied by
                                        // hand to keep the new prime in the same groups.
                                        oDLNew2.Group = oDL2.Group;
                                        oDLNew2.PolyGroup = oDL2.PolyGroup;
                                        alPrimes[rIndex[d]] = oDLNew2;

                                        break;
                                    case "DorroTo.RenderControl.Primes.DrawArc":
                                        DrawArc oDA2 = (DrawArc)alPrimes[rIndex[d]];
                                        DrawArc oDANew2;
                                        float rAngl0;
                                        float rAngl1;

                                        // For a line with an arc neighbour, both intersection
                                        // points are turned into angles on the arc, but only
                                        // rAngl0, from pIntersect1, decides the trim.
                                        GetIntersectPoints(oDL, oDA2, ref pIntersect1, ref pIntersect2);
                                        IsPointOnArc(oDA2, pIntersect1, out rAngl0);
                                        IsPointOnArc(oDA2, pIntersect2, out rAngl1);

                                        // The arc keeps the raw angle farther from the
                                        // intersection. If the start angle is nearer rAngl0, the
                                        // arc becomes rAngl0 to EndAngleRaw; otherwise it becomes
                                        // StartAngleRaw to rAngl0. Example: start 0, end 90 and
                                        // rAngl0 80 give 80 against 10, so the arc becomes 0 to
                                        // 80. The radius is rebuilt as Height / 2 around the same
                                        // centre.
                                        if (Math.Abs(oDA2.StartAngleRaw - rAngl0) < Math.Abs(oDA2.EndAngleRaw - rAngl0))
                                        {   //Right End
                                            oDANew2 = new DrawArc(oDA2.CenterX, oDA2.CenterY, oDA2.Height / 2.0f, rAngl0, oDA2.EndAngleRaw, oDA2.LineWidth, oDA2.LineColor, oDA2.LineStyle);
                                        }
                                        else
                                        {   //Left End
                                            oDANew2 = new DrawArc(oDA2.CenterX, oDA2.CenterY, oDA2.Height / 2.0f, oDA2.StartAngleRaw, rAngl0, oDA2.LineWidth, oDA2.LineColor, oDA2.LineStyle);
                                        }
                                        oDANew2.Group = oDA2.Group;
                                        oDANew2.PolyGroup = oDA2.PolyGroup;
                                        alPrimes[rIndex[d]] = oDANew2;

                                        break;
                                }
                                #endregion new Num

                                #region new Org
                                // The current line is trimmed by the same farther-end rule, using
                                // the current line's own end points.
                                if (Math.Sqrt(Math.Pow((double)(pIntersect1.X - oDL.X1), 2.0) + Math.Pow((double)(pIntersect1.Y - oDL.Y1), 2.0)) >
                                    Math.Sqrt(Math.Pow((double)(pIntersect1.X - oDL.X2), 2.0) + Math.Pow((double)(pIntersect1.Y - oDL.Y2), 2.0)))
                                {   //Right End
                                    oDLNew = new DrawLine(oDL.X1, oDL.Y1, pIntersect1.X, pIntersect1.Y, oDL.LineWidth, oDL.LineColor, oDL.LineStyle);
                                }
                                else
                                {   //Left End
                                    oDLNew = new DrawLine(pIntersect1.X, pIntersect1.Y, oDL.X2, oDL.Y2, oDL.LineWidth, oDL.LineColor, oDL.LineStyle);
                                }
                                oDLNew.Group = oDL.Group;
                                oDLNew.PolyGroup = oDL.PolyGroup;
                                alPrimes[i] = oDLNew;
                                #endregion new Org

                                break;
                            case "DorroTo.RenderControl.Primes.DrawArc":
                                DrawArc oDA = (DrawArc)alPrimes[i];
                                DrawArc oDANew;
                                float AR0;
                                float AR1;

                                #region new Num
                                switch (alPrimes[rIndex[d]].GetType().ToString())
                                {
                                    case "DorroTo.RenderControl.Primes.DrawLine":
                                        DrawLine oDL2 = (DrawLine)alPrimes[rIndex[d]];
                                        DrawLine oDLNew2;

                                        // The line is passed first here, while for two arcs below
                                        // the current arc is passed first.
                                        GetIntersectPoints(oDL2, oDA, ref pIntersect1, ref pIntersect2);

                                        if (Math.Sqrt(Math.Pow((double)(pIntersect1.X - oDL2.X1), 2.0) + Math.Pow((double)(pIntersect1.Y - oDL2.Y1), 2.0)) >
                                            Math.Sqrt(Math.Pow((double)(pIntersect1.X - oDL2.X2), 2.0) + Math.Pow((double)(pIntersect1.Y - oDL2.Y2), 2.0)))
                                        {   //Right End
                                            oDLNew2 = new DrawLine(oDL2.X1, oDL2.Y1, pIntersect1.X, pIntersect1.Y, oDL2.LineWidth, oDL2.LineColor, oDL2.LineStyle);
                                        }
                                        else
                                        {   //Left End
                                            oDLNew2 = new DrawLine(pIntersect1.X, pIntersect1.Y, oDL2.X2, oDL2.Y2, oDL2.LineWidth, oDL2.LineColor, oDL2.LineStyle);
                                        }
                                        oDLNew2.Group = oDL2.Group;
                                        oDLNew2.PolyGroup = oDL2.PolyGroup;
                                        alPrimes[rIndex[d]] = oDLNew2;

                                        break;
                                    case "DorroTo.RenderControl.Primes.DrawArc":
                                        DrawArc oDA2 = (DrawArc)alPrimes[rIndex[d]];
                                        DrawArc oDANew2;
                                        float rAngl0;
                                        float rAngl1;

                                        GetIntersectPoints(oDA, oDA2, ref pIntersect1, ref pIntersect2);
                                        IsPointOnArc(oDA2, pIntersect1, out rAngl0);
                                        IsPointOnArc(oDA2, pIntersect2, out rAngl1);

                                        // For two arcs the neighbour is trimmed with rAngl1, which
                                        // comes from pIntersect2, while the current arc below is
                                        // trimmed with pIntersect1.
                                        if (Math.Abs(oDA2.StartAngleRaw - rAngl1) < Math.Abs(oDA2.EndAngleRaw - rAngl1))
                                        {   //Right End
                                            oDANew2 = new DrawArc(oDA2.CenterX, oDA2.CenterY, oDA2.Height / 2.0f, rAngl1, oDA2.EndAngleRaw, oDA2.LineWidth, oDA2.LineColor, oDA2.LineStyle);
                                        }
                                        else
                                        {   //Left End
                                            oDANew2 = new DrawArc(oDA2.CenterX, oDA2.CenterY, oDA2.Height / 2.0f, oDA2.StartAngleRaw, rAngl1, oDA2.LineWidth, oDA2.LineColor, oDA2.LineStyle);
                                        }
                                        oDANew2.Group = oDA2.Group;
                                        oDANew2.PolyGroup = oDA2.PolyGroup;
                                        alPrimes[rIndex[d]] = oDANew2;

                                        break;
                                }
                                #endregion new Num

                                #region new Org
                                // AR0 and AR1 both come from pIntersect1. Only AR0 is compared, by
                                // the same nearer-raw-angle rule used for the neighbour arcs
                                // above.
                                IsPointOnArc(oDA, pIntersect1, out AR0);
                                IsPointOnArc(oDA, pIntersect1, out AR1);

                                if (Math.Abs(oDA.StartAngleRaw - AR0) < Math.Abs(oDA.EndAngleRaw - AR0))
                                {   //Right End
                                    oDANew = new DrawArc(oDA.CenterX, oDA.CenterY, oDA.Height / 2.0f, AR0, oDA.EndAngleRaw, oDA.LineWidth, oDA.LineColor, oDA.LineStyle);
                                }
                                else
                                {   //Left End
                                    oDANew = new DrawArc(oDA.CenterX, oDA.CenterY, oDA.Height / 2.0f, oDA.StartAngleRaw, AR0, oDA.LineWidth, oDA.LineColor, oDA.LineStyle);
                                }
                                oDANew.Group = oDA.Group;
                                oDANew.PolyGroup = oDA.PolyGroup;
                                alPrimes[i] = oDANew;
                                #endregion new Org

                                break;
                        }
                    }
                }
            }
            return ret;
        }

        #endregion

        #region Hit Testing

        /// <summary>
        /// Builds a closed path by chaining the primes whose ends meet within the tolerance,
        /// starting at the highest end point.
        /// </summary>
        private static GraphicsPath GetGraphicsPath(ArrayList oPrimes, RenderParams oRP, float Tolerance)
        {
            GraphicsPath path = new GraphicsPath();
            // An empty list gives an empty path, which contains no point.
            if (oPrimes.Count <= 0) return path;

            PointF pCurrent = new PointF(0.0f, 0.0f);
            int startIndex = 0;

            // The first prime's start seeds the search, so a start prime is still chosen when
            // every Y is equal. If the first prime is text, the seed stays (0,0), and prime 0
            // remains the start unless some end has a Y above 0.
            if (oPrimes[0] is DrawLine)
                pCurrent = new PointF(((DrawLine)oPrimes[0]).X1, ((DrawLine)oPrimes[0]).Y1);
            else if (oPrimes[0] is DrawArc)
                pCurrent = new PointF(((DrawArc)oPrimes[0]).X1, ((DrawArc)oPrimes[0]).Y1);

            // Picks the end point with the largest Y. Comparisons are strict, so on ties the
            // earlier prime and its first end win. Only lines and arcs take part.
            for (int i = 0; i < oPrimes.Count; i++)
            {
                if (oPrimes[i] is DrawLine)
                {
                    DrawLine oL = (DrawLine)oPrimes[i];
                    if (pCurrent.Y < oL.Y1) { pCurrent = new PointF(oL.X1, oL.Y1); startIndex = i; }
                    if (pCurrent.Y < oL.Y2) { pCurrent = new PointF(oL.X2, oL.Y2); startIndex = i; }
                }
                else if (oPrimes[i] is DrawArc)
                {
                    DrawArc oA = (DrawArc)oPrimes[i];
                    if (pCurrent.Y < oA.Y1) { pCurrent = new PointF(oA.X1, oA.Y1); startIndex = i; }
                    if (pCurrent.Y < oA.Y2) { pCurrent = new PointF(oA.X2, oA.Y2); startIndex = i; }
                }
            }

            // Within the chosen prime, moves to an end with a larger X than the one found, even if
            // that end is lower. Example: ends (0,5) and (3,2) give a start of (3,2).
            if (oPrimes[startIndex] is DrawLine)
            {
                DrawLine oL = (DrawLine)oPrimes[startIndex];
                if (pCurrent.X < oL.X1) pCurrent = new PointF(oL.X1, oL.Y1);
                if (pCurrent.X < oL.X2) pCurrent = new PointF(oL.X2, oL.Y2);
            }
            else if (oPrimes[startIndex] is DrawArc)
            {
                DrawArc oA = (DrawArc)oPrimes[startIndex];
                if (pCurrent.X < oA.X1) pCurrent = new PointF(oA.X1, oA.Y1);
                if (pCurrent.X < oA.X2) pCurrent = new PointF(oA.X2, oA.Y2);
            }

            // pPrevious holds the point the last line segment started from; pCurrent advances from
            // end to end as the outline is walked.
            PointF pPrevious = new PointF(pCurrent.X, pCurrent.Y);
            bool found = false;
            // alUsed holds the indices of primes already placed, so no prime is added twice.
            ArrayList alUsed = new ArrayList();

            // Each pass scans every unused prime, and pCurrent advances during the scan, so
            // several connected primes can be placed in one pass. At most Count passes run, which
            // ends the loop when some primes never connect or are of types that are never marked
            // as used.
            for (int pass = 0; pass < oPrimes.Count; pass++)
            {
                if (alUsed.Count == oPrimes.Count) break;

                for (int k = 0; k < oPrimes.Count; k++)
                {
                    if (alUsed.Contains(k)) continue;

                    switch (oPrimes[k].GetType().ToString())
                    {
                        // Text adds no outline; it is marked as used only so it cannot block the
                        // early exit once every other prime is placed.
                        case "DorroTo.RenderControl.Primes.DrawText":
                            alUsed.Add(k);
                            break;
                        case "DorroTo.RenderControl.Primes.DrawLine":
                            #region DrawLine
                            DrawLine oDL = (DrawLine)oPrimes[k];
                            pPrevious = new PointF(pCurrent.X, pCurrent.Y);
                            found = false;

                            // A line joins when either end lies strictly within Tolerance of
                            // pCurrent, and the walk continues from its other end. A Tolerance of
                            // zero or less never matches, so the path stays empty.
                            if (Math.Sqrt(Math.Pow((double)(pCurrent.X - oDL.X1), 2.0) + Math.Pow((double)(pCurrent.Y - oDL.Y1), 2.0)) < Tolerance)
                            {
                                pCurrent = new PointF(oDL.X2, oDL.Y2);
                                found = true;
                            }
                            else if (Math.Sqrt(Math.Pow((double)(pCurrent.X - oDL.X2), 2.0) + Math.Pow((double)(pCurrent.Y - oDL.Y2), 2.0)) < Tolerance)
                            {
                                pCurrent = new PointF(oDL.X1, oDL.Y1);
                                found = true;
                            }

                            if (found)
                            {
                                alUsed.Add(k);
                                if (oRP != null)
                                {
                                    // With render parameters the segment is converted to canvas
                                    // pixels. X is scaled by PixelsPerUnitOfMeasurment and shifted
                                    // by the side margin; Y is scaled, passed through
                                    // ReturnCorrectYPos with the canvas height, and lifted by the
                                    // top margin. Example: X = 2 at 10 pixels per unit with a side
                                    // margin of 5 gives 25 before the origin shift.
                                    float lx1 = pPrevious.X * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
                                    float ly1 = new PrimeHelper().ReturnCorrectYPos(pPrevious.Y * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - oRP.MarginPixelsTop;
                                    float lx2 = pCurrent.X * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
                                    float ly2 = new PrimeHelper().ReturnCorrectYPos(pCurrent.Y * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - oRP.MarginPixelsTop;
                                    // The scaled origin is subtracted from X and added to Y, so
                                    // hit points must be given in these same pixel coordinates.
                                    float originX = oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment;
                                    float originY = oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment;
                                    path.AddLine(lx1 - originX, ly1 + originY, lx2 - originX, ly2 + originY);
                                }
                                else
                                {
                                    // Without render parameters the path stays in drawing units.
                                    // GDI+ joins each new line in a figure to the previous end
                                    // point, which bridges gaps smaller than Tolerance.
                                    path.AddLine(pPrevious.X, pPrevious.Y, pCurrent.X, pCurrent.Y);
                                }
                            }
                            #endregion DrawLine
                            break;
                        case "DorroTo.RenderControl.Primes.DrawArc":
                            #region DrawArc
                            DrawArc oDA = (DrawArc)oPrimes[k];
                            // Unlike the line case, pPrevious is not updated here; the arc is
                            // added from its own bounding box and angles, not from the walked
                            // points.
                            found = false;

                            if (Math.Sqrt(Math.Pow((double)(pCurrent.X - oDA.X1), 2.0) + Math.Pow((double)(pCurrent.Y - oDA.Y1), 2.0)) < Tolerance)
                            {
                                pCurrent = new PointF(oDA.X2, oDA.Y2);
                                found = true;
                            }
                            else if (Math.Sqrt(Math.Pow((double)(pCurrent.X - oDA.X2), 2.0) + Math.Pow((double)(pCurrent.Y - oDA.Y2), 2.0)) < Tolerance)
                            {
                                pCurrent = new PointF(oDA.X1, oDA.Y1);
                                found = true;
                            }

                            if (found)
                            {
                                alUsed.Add(k);
                                if (oRP != null)
                                {
                                    // Absolute values keep the box size positive. The top edge
                                    // subtracts arcHeight, so the flipped CornerY is treated as
                                    // the box's lower edge in pixel space.
                                    float arcWidth = Math.Abs(oDA.Width * oRP.PixelsPerUnitOfMeasurment);
                                    float arcHeight = Math.Abs(oDA.Height * oRP.PixelsPerUnitOfMeasurment);
                                    float left = oDA.CornerX * oRP.PixelsPerUnitOfMeasurment + oRP.MarginPixelsSide;
                                    float top = new PrimeHelper().ReturnCorrectYPos(oDA.CornerY * oRP.PixelsPerUnitOfMeasurment, oRP.TotalCanvasHeight) - arcHeight - oRP.MarginPixelsTop;
                                    float originX = oRP.Origin.X * oRP.PixelsPerUnitOfMeasurment;
                                    float originY = oRP.Origin.Y * oRP.PixelsPerUnitOfMeasurment;
                                    // arcHeight is passed in the width position and arcWidth in
                                    // the height position, which makes a difference only when the
                                    // two differ.
                                    AddArcIfValid(path, left - originX, top + originY, arcHeight, arcWidth, (float)oDA.StartAngle, (float)oDA.EndAngle);
                                }
                                else
                                {
                                    // In drawing units the start angle passed is 360 minus both
                                    // stored angles, and EndAngle is the sweep. Example:
                                    // StartAngle 30 and EndAngle 60 give a start of 270 and a
                                    // sweep of 60. Height and Width are again passed in that
                                    // order.
                                    AddArcIfValid(path, oDA.CornerX, oDA.CornerY, oDA.Height, oDA.Width, (float)(360.0 - oDA.StartAngle - oDA.EndAngle), (float)oDA.EndAngle);
                                }
                            }
                            #endregion DrawArc
                            break;
                    }
                }
            }

            return path;
        }

        /// <summary>
        /// Adds an arc to the path only if all of its values are finite and its size is positive.
        /// </summary>
        internal static void AddArcIfValid(GraphicsPath path, float x, float y, float width, float height, float startAngle, float sweepAngle)
        {
            // Skips the arc when any coordinate or angle is NaN or infinite, or when the width or
            // height is zero or negative. One bad prime then drops out of the path instead of
            // reaching GraphicsPath.AddArc.
            if (!float.IsInfinity(x) && !float.IsNaN(x) &&
                !float.IsInfinity(y) && !float.IsNaN(y) &&
                !float.IsInfinity(width) && !float.IsNaN(width) && width > 0.0f &&
                !float.IsInfinity(height) && !float.IsNaN(height) && height > 0.0f &&
                !float.IsInfinity(startAngle) && !float.IsNaN(startAngle) &&
                !float.IsInfinity(sweepAngle) && !float.IsNaN(sweepAngle))
            {
                path.AddArc(x, y, width, height, startAngle, sweepAngle);
            }
        }

        /// <summary>
        /// Overload for callers holding a rectangle; it unpacks the rectangle and applies the same
        /// checks.
        /// </summary>
        internal static void AddArcIfValid(GraphicsPath path, RectangleF rect, float startAngle, float sweepAngle)
        {
            AddArcIfValid(path, rect.X, rect.Y, rect.Width, rect.Height, startAngle, sweepAngle);
        }

        /// <summary>
        /// Draws an arc only if all of its values are finite and its size is positive.
        /// </summary>
        internal static void DrawArcIfValid(Graphics graphics, Pen pen, RectangleF rect, float startAngle, float sweepAngle)
        {
            // Same checks as AddArcIfValid; an arc that fails them is silently not drawn.
            if (!float.IsInfinity(rect.X) && !float.IsNaN(rect.X) &&
                !float.IsInfinity(rect.Y) && !float.IsNaN(rect.Y) &&
                !float.IsInfinity(rect.Width) && !float.IsNaN(rect.Width) && rect.Width > 0.0f &&
                !float.IsInfinity(rect.Height) && !float.IsNaN(rect.Height) && rect.Height > 0.0f &&
                !float.IsInfinity(startAngle) && !float.IsNaN(startAngle) &&
                !float.IsInfinity(sweepAngle) && !float.IsNaN(sweepAngle))
            {
                graphics.DrawArc(pen, rect, startAngle, sweepAngle);
            }
        }

        /// <summary>
        /// Returns true when every point lies inside the outline made by the primes.
        /// </summary>
        public static bool IsPointOnPrimes(ArrayList alPoints, ArrayList alPrimes, RenderParams oRP, float Tolerance)
        {
            // Fewer than two points always gives false, even for a single point inside the
            // outline. The points must be in the path's coordinate space: pixels when oRP is
            // given, drawing units otherwise.
            if (alPoints.Count <= 1) return false;

            // GetGraphicsPath runs outside the try, so exceptions while building the path reach
            // the caller; only the visibility tests are caught.
            GraphicsPath path = GetGraphicsPath(alPrimes, oRP, Tolerance);
            try
            {
                bool allVisible = true;
                // &= keeps testing after a miss, and the result is true only when each point is
                // inside the filled path. An item that is not a PointF throws on the cast, and the
                // catch reports false.
                foreach (PointF pt in alPoints)
                {
                    allVisible &= path.IsVisible(pt.X, pt.Y);
                }
                return allVisible;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Returns true when the hit point lies inside the outline made by the primes.
        /// </summary>
        public static bool IsPointOnPrimes(PointF oHitPoint, ArrayList alPrimes, RenderParams oRP, float Tolerance)
        {
            // Needs at least two primes. An empty outline, or a visibility test that throws, also
            // yields false.
            if (alPrimes.Count <= 1) return false;

            GraphicsPath path = GetGraphicsPath(alPrimes, oRP, Tolerance);
            try
            {
                if (path.IsVisible(oHitPoint.X, oHitPoint.Y)) return true;
                return false;
            }
            catch
            {
                return false;
            }
        }

        #endregion Hit Testing

        #region Support Functions

        /// <summary>
        /// Returns the closest end to the reference.
        /// </summary>
        public static double FindClosestEnd(object oPrime, PointF opRef, out PointF opEnd, out int whichPoint)
        {
            // For a prime that is neither a line nor an arc, both distances stay 0, so the result
            // is 0 with opEnd (0,0) and whichPoint 0.
            double distance = 0;
            opEnd = new PointF(0, 0);
            PointF pStart = new PointF(0, 0);                                               
            PointF pEnd = new PointF(0, 0);                                            
            whichPoint = 0;
            double eDist = 0; double sDist = 0;                                          

            if (oPrime is DrawLine)
            {
                DrawLine dline = ((DrawLine)oPrime);
                sDist = Math.Sqrt(Math.Pow((double)(dline.X1 - opRef.X), 2.0) + Math.Pow((double)(dline.Y1 - opRef.Y), 2.0));
                eDist = Math.Sqrt(Math.Pow((double)(dline.X2 - opRef.X), 2.0) + Math.Pow((double)(dline.Y2 - opRef.Y), 2.0));
                pStart = new PointF(dline.X1, dline.Y1);
                pEnd = new PointF(dline.X2, dline.Y2);
            }
            else if (oPrime is DrawArc)
            {
                DrawArc dArc = ((DrawArc)oPrime);
                sDist = Math.Sqrt(Math.Pow((double)(dArc.X1 - opRef.X), 2.0) + Math.Pow((double)(dArc.Y1 - opRef.Y), 2.0));
                eDist = Math.Sqrt(Math.Pow((double)(dArc.X2 - opRef.X), 2.0) + Math.Pow((double)(dArc.Y2 - opRef.Y), 2.0));
                pStart = new PointF(dArc.X1, dArc.Y1);
                pEnd = new PointF(dArc.X2, dArc.Y2);
            }

            // Ties go to the start point (whichPoint 0); whichPoint 1 means the end. Example: line
            // (0,0)-(4,0) and reference (3,0) give sDist 3 and eDist 1, so the method returns 1
            // with opEnd (4,0).
            if (sDist <= eDist) 
            {                                               
                distance = sDist;
                opEnd = pStart;
                whichPoint = 0;
            }
            else 
            {                                                                              
                distance = eDist;
                opEnd = pEnd;
                whichPoint = 1;
            }

            return distance;
        }

        /// <summary>
        /// Offsets the segment p1-p2 sideways by distance in both directions. p1 and p2 come back
        /// moved to one side, and p3 and p4 hold the matching points on the other side, so the two
        /// segments lie 2 × distance apart.
        /// </summary>
        public static void GetThicknessLinePoints(ref PointF p1, ref PointF p2, ref PointF p3, ref PointF p4, float distance)
        {
            // angle is the direction from p2 to p1, and (distY, distX) = (d·sin, −d·cos) is
            // perpendicular to it with length d. Example: p1 (0,0), p2 (10,0), d 1 give angle π
            // and an offset of about (0,1), so p1 and p2 become (0,1) and (10,1) while p3 and p4
            // are (0,-1) and (10,-1). Equal points give angle 0 and a vertical offset.
            double angle = Math.Atan2((double)(p1.Y - p2.Y), (double)(p1.X - p2.X));
            float distY = distance * Convert.ToSingle(Math.Sin(angle));
            float distX = -distance * Convert.ToSingle(Math.Cos(angle));

            p3 = new PointF(p1.X - distY, p1.Y - distX);
            p4 = new PointF(p2.X - distY, p2.Y - distX);
            p1 = new PointF(p1.X + distY, p1.Y + distX);
            p2 = new PointF(p2.X + distY, p2.Y + distX);
        }

        /// <summary>
        /// Make two primes that are one half below the center the other
        /// half above the center.
        /// </summary>
        public static void GetThicknessPairFromCenter(object oP, float thickness, ref ArrayList ResultPairs)
        {
            // A successful call appends two primes to ResultPairs. Any exception inside a branch
            // is swallowed without being reported. Types other than line and arc add nothing.
            if (oP is DrawLine)
            {
                try
                {
                    DrawLine dL = (DrawLine)oP;

                    PointF rP1_1 = new PointF(dL.X1, dL.Y1);
                    PointF rP2_1 = new PointF(dL.X2, dL.Y2);
                    PointF rP1_2 = new PointF(0, 0);
                    PointF rP2_2 = new PointF(0, 0);

                    GetThicknessLinePoints(ref rP1_1, ref rP2_1, ref rP1_2, ref rP2_2, thickness);

                    // The offset lines keep width, colour and style but not Group or PolyGroup.
                    DrawLine dL1 = new DrawLine(rP1_1.X, rP1_1.Y, rP2_1.X, rP2_1.Y, dL.LineWidth, dL.LineColor, dL.LineStyle);
                    DrawLine dL2 = new DrawLine(rP1_2.X, rP1_2.Y, rP2_2.X, rP2_2.Y, dL.LineWidth, dL.LineColor, dL.LineStyle);

                    ResultPairs.Add(dL1);
                    ResultPairs.Add(dL2);
                }
                catch { }
            }
            else if (oP is DrawArc)
            {
                try
                {
                    DrawArc dA = (DrawArc)oP;
                    // The arc pair shares the centre and raw angles, with radii Height / 2 minus
                    // and plus thickness. Both get line width 0 and style 0 instead of the source
                    // values. Example: Height 10 and thickness 1 give radii 4 and 6.
                    DrawArc dA1 = new DrawArc(dA.CenterX, dA.CenterY, dA.Height / 2.0f - thickness, dA.StartAngleRaw, dA.EndAngleRaw, 0.0f, dA.LineColor, 0);
                    DrawArc dA2 = new DrawArc(dA.CenterX, dA.CenterY, dA.Height / 2.0f + thickness, dA.StartAngleRaw, dA.EndAngleRaw, 0.0f, dA.LineColor, 0);

                    ResultPairs.Add(dA1);
                    ResultPairs.Add(dA2);
                }
                catch { }
            }
        }

        #endregion Support Functions

        #region Calculate Point

        /// <summary>
        /// Gets the start point.
        /// </summary>
        /// <param name="alPrimeContainers">The al prime containers.</param>
        /// <param name="x">The x.</param>
        /// <param name="y">The y.</param>
        public static bool GetStartPoint(ref ArrayList alPrimeContainers, out float x, out float y)
        {
            // Measures with dimension lines and text included.
            return GetStartPoint(ref alPrimeContainers, out x, out y, false);
        }

        /// <summary>
        /// Gets the start point.
        /// </summary>
        /// <param name="primeContainers">The prime containers.</param>
        /// <param name="x">The x.</param>
        /// <param name="y">The y.</param>
        /// <param name="hideDimensionLinesAndText">if set to <c>true</c> [hide dimension lines and text].</param>
        public static bool GetStartPoint(ref ArrayList primeContainers, out float x, out float y, bool hideDimensionLinesAndText)
        {
            // A single flag controls both dimension lines and text.
            return GetStartPoint(primeContainers, out x, out y, hideDimensionLinesAndText, hideDimensionLinesAndText);
        }

        /// <summary>
        /// Internal method that allows for independent control of dimension lines and text.
        /// </summary>
        internal static bool GetStartPoint(ArrayList primeContainers, out float x, out float y, bool hideDimensionLines, bool hideText)
        {
            // If no container holds a measurable prime, the result stays (0,0); the method returns
            // true in every case.
            x = 0.0f;
            y = 0.0f;
            bool bFirst = true;

            // bFirst is shared across all containers and layers, so the first measured prime
            // anywhere seeds x and y and the rest only lower them. The result is the smallest X
            // and the smallest Y seen, which need not be a point of any prime.
            foreach (PrimeContainer pc in primeContainers)
            {
                GetPrimesStartPoint(ref bFirst, pc.oPrimes, ref x, ref y, hideDimensionLines, hideText);

                // Layer primes count only for layers not marked Invisible.
                if (pc.oLayers != null && pc.oLayers.Count > 0)
                    foreach (LayerContainer lc in pc.oLayers)
                        if (!lc.Invisible)
                        {
                            System.Collections.ArrayList oLayerPrimes = lc.oPrimes;
                            GetPrimesStartPoint(ref bFirst, oLayerPrimes, ref x, ref y, hideDimensionLines, hideText);
                        }
            }

            return true;
        }

        /// <summary>
        /// Measures with dimension lines and text included.
        /// </summary>
        public static void GetPrimesStartPoint(ref bool first, ref ArrayList alDrawPrimes, ref float dX, ref float dY)
        {
            GetPrimesStartPoint(ref first, ref alDrawPrimes, ref dX, ref dY, false);
        }

        /// <summary>
        /// Public wrapper that covers the most commondly used parameters.
        /// </summary>
        /// <param name="first">Indicates whether or not a point has been recorded yet.</param>
        /// <param name="drawPrimes">The collection of ArrayLists where start point is determined.</param>
        /// <param name="dX">The X Start.</param>
        /// <param name="dY">The Y Start.</param>
        /// <param name="hideDimensionLinesAndText">If set to <b>true</b> then ignore all DrawDimensionLine and DrawText classes.</param>
        public static void GetPrimesStartPoint(ref bool first, ref ArrayList drawPrimes, ref float dX, ref float dY, bool hideDimensionLinesAndText)
        {
            GetPrimesStartPoint(ref first, drawPrimes, ref dX, ref dY, hideDimensionLinesAndText, hideDimensionLinesAndText);
        }

        /// <summary>
        /// Internal  method that allows for independent control of dimension lines and text.
        /// </summary>
        internal static void GetPrimesStartPoint(ref bool first, ArrayList drawPrimes, ref float dX, ref float dY, bool hideDimensionLines, bool hideText)
        {
            // Updates dX and dY as running minima. The caller sets first to true before the first
            // list and passes the same flag on, so the minima carry across lists.
            for (int i = 0; i < drawPrimes.Count; i++)
            {
                // Matching is by exact type name; other types, including subclasses, are ignored.
                switch (drawPrimes[i].GetType().ToString())
                {
                    case "DorroTo.RenderControl.Primes.DrawLine":
                        #region DrawLine
                        if (first)
                        {
                            dX = ((DrawLine)drawPrimes[i]).X1;
                            dY = ((DrawLine)drawPrimes[i]).Y1;
                            first = false;
                        }
                        // Both ends count: the X and Y minima are taken separately over X1, X2 and
                        // Y1, Y2.
                        if (((DrawLine)drawPrimes[i]).X1 < dX) dX = ((DrawLine)drawPrimes[i]).X1;
                        if (((DrawLine)drawPrimes[i]).X2 < dX) dX = ((DrawLine)drawPrimes[i]).X2;
                        if (((DrawLine)drawPrimes[i]).Y1 < dY) dY = ((DrawLine)drawPrimes[i]).Y1;
                        if (((DrawLine)drawPrimes[i]).Y2 < dY) dY = ((DrawLine)drawPrimes[i]).Y2;
                        #endregion DrawLine
                        break;
                    case "DorroTo.RenderControl.Primes.DrawArc":
                        #region ArrayList contains DrawArc
                        // Arcs contribute their bounding rectangle rather than their end points,
                        // so an arc that bulges past its ends can set the start.
                        RectangleF rect = ((DrawArc)drawPrimes[i]).RectF;

                        if (first)
                        {
                            dX = rect.X;
                            dY = rect.Y;
                            first = false;
                        }
                        // For RectangleF, Left equals X and Top equals Y, and Bottom is below Top
                        // only when the height is negative, so in practice the rectangle's X and Y
                        // are what count.
                        if (rect.X < dX) dX = rect.X;
                        if (rect.Left < dX) dX = rect.Left;
                        if (rect.Top < dY) dY = rect.Top;
                        if (rect.Bottom < dY) dY = rect.Bottom;
                        #endregion
                        break;
                    case "DorroTo.RenderControl.Primes.DrawDimensionLine":
                        // Dimension lines are skipped entirely when hidden, including for seeding
                        // the first values.
                        if (hideDimensionLines) break;
                        #region DrawDimensionLine
                        DrawDimensionLine dDim = (DrawDimensionLine)drawPrimes[i];
                        RectangleF rect2 = dDim.GetThisPrimeRect();

                        if (first)
                        {
                            dX = rect2.X;
                            dY = rect2.Y;
                            first = false;
                        }
                        if (rect2.X < dX) dX = rect2.X;
                        if (rect2.Left < dX) dX = rect2.Left;
                        if (rect2.Top < dY) dY = rect2.Top;
                        if (rect2.Bottom < dY) dY = rect2.Bottom;
                        #endregion
                        break;
                    case "DorroTo.RenderControl.Primes.DrawText":
                        if (hideText) break;
                        #region DrawText
                        // Text counts only by its anchor X1, Y1, converted to float before
                        // storing.
                        if (first)
                        {
                            dX = Convert.ToSingle(((DrawText)drawPrimes[i]).X1);
                            dY = Convert.ToSingle(((DrawText)drawPrimes[i]).Y1);
                            first = false;
                            break;
                        }
                        else
                        {
                            if (((DrawText)drawPrimes[i]).X1 < dX) dX = Convert.ToSingle(((DrawText)drawPrimes[i]).X1);
                            if (((DrawText)drawPrimes[i]).Y1 < dY) dY = Convert.ToSingle(((DrawText)drawPrimes[i]).Y1);
                        }
                        #endregion
                        break;
                    case "DorroTo.RenderControl.Primes.DrawRegion":
                        #region DrawRegion
                        // Regions are measured item by item: lines by both ends, arcs by the
                        // corner of their rectangle. Other item types are ignored.
                        ArrayList al = ((DrawRegion)drawPrimes[i]).RegionItems;
                        for (int ri = 0; ri < al.Count; ri++)
                        {
                            DrawRegion.RegionItem ri2 = (DrawRegion.RegionItem)al[ri];
                            switch (ri2.Type)
                            {
                                case DrawRegion.RegionType.Line:
                                    DrawRegion.RegionLine line = (DrawRegion.RegionLine)ri2.Item;
                                    // When a region line seeds the values, its start end seeds
                                    // them and its second end is compared as well.
                                    if (first)
                                    {
                                        dX = line.X1;
                                        dY = line.Y1;
                                        first = false;
                                        if (line.X2 < dX) dX = line.X2;
                                        if (line.Y2 < dY) dY = line.Y2;
                                    }
                                    else
                                    {
                                        if (line.X1 < dX) dX = line.X1;
                                        if (line.X2 < dX) dX = line.X2;
                                        if (line.Y1 < dY) dY = line.Y1;
                                        if (line.Y2 < dY) dY = line.Y2;
                                    }
                                    break;
                                case DrawRegion.RegionType.Arc:
                                    DrawRegion.RegionArc arc = (DrawRegion.RegionArc)ri2.Item;
                                    if (first)
                                    {
                                        dX = arc.rect.X;
                                        dY = arc.rect.Y;
                                        first = false;
                                    }
                                    else
                                    {
                                        if (arc.rect.X < dX) dX = arc.rect.X;
                                        if (arc.rect.Y < dY) dY = arc.rect.Y;
                                    }
                                    break;
                            }
                        }
                        #endregion
                        break;
                    case "DorroTo.RenderControl.Primes.Draw3DMesh":
                        #region Draw3DMesh
                        // The as cast yields null when the item does not implement IDrawItems;
                        // continue then moves to the next prime, with the same effect as break
                        // here.
                        IDrawItems primes = (drawPrimes[i] as IDrawItems);
                        if (primes == null) continue;

                        RectangleF rect3 = primes.GetThisPrimeRect();
                        if (first)
                        {
                            dX = rect3.X;
                            dY = rect3.Y;
                            first = false;
                        }
                        if (rect3.X < dX) dX = rect3.X;
                        // Only the rectangle's X and Y are used.
                        if (rect3.Y < dY) dY = rect3.Y;

                        #endregion
                        break;
                }
            }
            return;
        }

        #endregion Calculate Point

        #region Move Points

        /// <summary>
        /// Sets the start point to.
        /// </summary>
        /// <param name="primeContainers">The al prime containers.</param>
        /// <param name="dX">The d X.</param>
        /// <param name="dY">The d Y.</param>
        /// <param name="hideDimensionLinesAndText">Indicates whether the dimensio lines and text are included as primes.</param>
        public static void SetStartPointTo(ref ArrayList primeContainers, float dX, float dY, bool hideDimensionLinesAndText)
        {
            // Measures the current start over all containers and visible layers, then shifts
            // everything by the difference. Example: a current start of (2,3) and a target of
            // (0,0) give a shift of (−2,−3). The hide flag affects only the measurement;
            // SetStartPointBy always receives false.
            float nextX, nextY;
            GetStartPoint(ref primeContainers, out nextX, out nextY, hideDimensionLinesAndText);
            SetStartPointBy(ref primeContainers, dX - nextX, dY - nextY, false);
        }

        /// <summary>
        /// Moves only this layer's primes so that their smallest X and Y land on (dX, dY). Unlike
        /// the container overload, it ignores the layer's Invisible flag.
        /// </summary>
        public static void SetStartPointTo(LayerContainer LC, float dX, float dY, bool hideDimensionLinesAndText)
        {

            float X = 0.0f;
            float Y = 0.0f;
            bool bFirst = true;

            // Works on a new ArrayList holding the same prime references. Whatever
            // SetPrimesStartPointBy leaves in it, including any replaced items, is copied back
            // below.
            ArrayList alPrimes = new ArrayList(LC.oPrimes.ToArray());

            // bFirst starts true here, so only this layer's primes seed and set the minima.
            GetPrimesStartPoint(ref bFirst, ref alPrimes, ref X, ref Y, hideDimensionLinesAndText);
            SetPrimesStartPointBy(ref alPrimes, dX - X, dY - Y);

            // Clear followed by AddRange replaces the layer's contents with the shifted list while
            // keeping the same list object.
            LC.oPrimes.Clear();
            LC.oPrimes.AddRange(alPrimes.ToArray());

            // Runs after the primes are moved and copied back, so it sees their new positions.
            RecalculateLimits(LC);
        }

        /// <summary>
        /// Public wrapper function that assumes that hideDimensionLinesAndText is false.
        /// </summary>
        /// <param name="alPrimeContainers">The prime containers.</param>
        /// <param name="dX">The d X.</param>
        /// <param name="dY">The d Y.</param>
        public static void SetStartPointTo(ref ArrayList alPrimeContainers, float dX, float dY)
        {
            // Dimension lines and text are included when measuring.
            SetStartPointTo(ref alPrimeContainers, dX, dY, false);
        }

        public static void SetStartPointTo(LayerContainer LC, float dX, float dY)
        {
            // Dimension lines and text are included when measuring.
            SetStartPointTo(LC, dX, dY, false);
        }

        #endregion Move Points
    }
}
