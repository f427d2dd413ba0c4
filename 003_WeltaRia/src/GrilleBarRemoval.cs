/*
 * Splits overlapping grille bars where they cross and returns the outline pieces that remain, plus
 * bar-end segments where no surround bar is drawn on the layer. CombineGrilleBars drives the work.
 * For one layer it sorts each bar into body and end segments, then intersects every body segment
 * with the other bars' bodies. The hits are sorted along the segment, paired into IntersectPairs,
 * and those spans are cut out by ChopSegments. A RadiusSegment is treated as center, radius, start
 * angle and a signed sweep held in EndAngle, with angles in radians counterclockwise from +X.
 * Points are matched with small fixed tolerances, mostly 0.001, instead of exact equality.
 */
using System;
using ZALDETIA.CommonLibrary;
using System.Drawing;
using System.Collections.Generic;


namespace WeltaRia
{
    /// <summary>
    /// Apart from the configuration, the methods shown work only on the lists passed to them and on
    /// lists they build themselves.
    /// </summary>
    public class GrilleBarRemoval
    {
        /// <summary>
        /// Supplies the exterior, interior and between-glass layer names that GetCurrentLayerSegs
        /// compares with the layer name passed to each public call.
        /// </summary>
        ParadigmPlusAppConfig m_oPPAppConfig;
        SegmentList m_oSavedSegments = new SegmentList();

        /// <summary>
        /// Stores the configuration without checking it; every layer lookup in GetCurrentLayerSegs
        /// dereferences it, so it must be set before CombineGrilleBars or SurroundOnCurrentLayer
        /// runs.
        /// </summary>
        public GrilleBarRemoval(ParadigmPlusAppConfig oPPAppConfig)
        {
            m_oPPAppConfig = oPPAppConfig;
        }

        //Does any surround bar have segments on the current drawing?
        public bool SurroundOnCurrentLayer(GrilleBarList grilleBars, string layerName) {
            SegmentList tempList = null;

            // Bars are scanned in list order and the scan stops at the first Surround bar with at
            // least one segment on this layer; bars of other types are never consulted, so an
            // empty list or one without surround bars gives false.
            bool onCurrentLayer = false;

            foreach (GrilleBar grille in grilleBars) {
                if (grille.GrilleBarType == GrilleBarTypes.Surround) {
                    // GetCurrentLayerSegs returns an empty list rather than null for an
                    // unrecognised layer name, so such a name makes every bar fail the count test
                    // and the method return false.
                    tempList = GetCurrentLayerSegs(grille, layerName);

                    if (tempList != null && tempList.Count != 0) {
                        onCurrentLayer = true;
                        break;
                    }
                }
            }

            return onCurrentLayer;
        }

        //GrilleBars - All the GrilleBars to be combined
        //layerName - Current Drawing Name
        public SegmentList CombineGrilleBars(GrilleBarList GrilleBars, string layerName)
        {
            // Worked out before any splitting because it decides, at the very end, whether end
            // segments are added: when a surround bar has segments on this layer, only the cut
            // body segments are returned.
            bool surroundOnCurrentLayer = SurroundOnCurrentLayer(GrilleBars, layerName);

            // This list will contain all the kept segments
            SegmentList keepList = new SegmentList();

            #region Grab Bar Segments
            // This list will contain all the end segments.
            SegmentList breakList = new SegmentList();
            // Outer loop picks bar A; each of its body segments is cut against every other bar B.
            // The work grows with the square of the bar count times A's segment count, since B is
            // exploded again for every segment of A.
            for (int GrilleBar1Index = 0; GrilleBar1Index < GrilleBars.Count; GrilleBar1Index++)
            {
                GrilleBar tempBar = GrilleBars[GrilleBar1Index];
                SegmentList tempSegs = new SegmentList();
                // Splits bar A's layer segments into body pieces (tempSegs, fresh for each bar)
                // and end pieces; breakList is shared across all bars, so the ends of every bar
                // accumulate in one list for the daylight step.
                ExplodeGrilleBar2(tempBar, ref tempSegs, ref breakList, layerName);

                foreach (ISegment seg in tempSegs)
                {
                    // Always true; it is passed as the Ascending flag, which the point sort
                    // ignores and the pair sort only uses to choose the ascending line order, so
                    // arcs are ordered by their sweep sign instead.
                    bool farmaxed = true;
                    // Collects the spans found against all other bars for this one segment; spans
                    // from different bars can overlap, and ChopSegments merges them before
                    // cutting.
                    List<IntersectPair> intPairsList = new List<IntersectPair>();

                    for (int GrilleBar2Index = 0; GrilleBar2Index < GrilleBars.Count; GrilleBar2Index++)
                    {
                        // A bar is never cut against itself, so the meeting corners of its own
                        // sides do not count as crossings.
                        if (GrilleBar1Index != GrilleBar2Index)
                        {
                            PointF fp1 = new PointF();

                            // fp1 is the segment's start, the origin for sorting hits. For an arc
                            // it is rebuilt with GetPoint from center, radius and start angle, the
                            // same way the other arc routines here place an arc's start.
                            if (seg.SegmentType == SegmentTypes.Line)
                            {
                                fp1.X = ((LineSegment)seg).StartX;
                                fp1.Y = ((LineSegment)seg).StartY;
                            }
                            else
                            {
                                fp1 = GetPoint(((RadiusSegment)seg).StartAngle, ((RadiusSegment)seg).CenterX, ((RadiusSegment)seg).CenterY, ((RadiusSegment)seg).Radius);
                            }

                            SegmentList tempSegs2 = new SegmentList();
                            GrilleBar cutBar = GrilleBars[GrilleBar2Index];
                            SegmentList tempBreakList = new SegmentList();
                            List<PointF> segIntersections = new List<PointF>();

                            // B is exploded with a throwaway end list so its ends are not added to
                            // breakList again; only B's body segments (tempSegs2) can cut the
                            // segment.
                            ExplodeGrilleBar2(cutBar, ref tempSegs2, ref tempBreakList, layerName);

                            // Per segment and bar: collect every crossing with B's body segments,
                            // drop hits at the segment's own ends or off the segment, order the
                            // rest from fp1 along it, then group them into IntersectPairs.
                            FindSegmentIntersections(ref segIntersections, seg, tempSegs2);
                            RemoveEndpointIntersections(seg, ref segIntersections);
                            SortIntersections(ref segIntersections, fp1, seg, farmaxed);
                            // sideSegs (B's body segments) decide whether two hits lie on the same
                            // side of B, while barSegs (all of B's segments on this layer) are
                            // stored in each pair for ChopSegments to search later.
                            PairIntersections(segIntersections, ref intPairsList, seg, fp1, tempSegs2, GetCurrentLayerSegs(cutBar, layerName));
                        }
                    }

                    // Fix Limited Radius Edges from Spanning Wrongly. 
                    if (seg.SegmentType == SegmentTypes.Radius && intPairsList.Count > 0)
                    {
                        // Entered only for an arc whose sweep rounds to 6.28 at two decimals, a
                        // closed circle drawn counterclockwise; a full circle with negative sweep
                        // rounds to -6.28 and is not entered.
                        if (Math.Round(((RadiusSegment)seg).EndAngle, 2) == Math.Round(2 * Math.PI, 2)) {
                            // The circle's center is the origin from which each hit's angle is
                            // measured.
                            PointF startSeg = new PointF(((RadiusSegment)seg).CenterX, ((RadiusSegment)seg).CenterY);
                            for (int i = 0; i < intPairsList.Count; i++) {
                                IntersectPair tempIntPair = intPairsList[i];
                                // A two-point span whose ends differ in angle by more than 3π/2
                                // (270°) is taken to straddle the circle's start. For example,
                                // hits at 0.2 and 6.0 rad differ by 5.8, which is more than 4.71.
                                // Such a span is replaced by two pairs that each hold one hit,
                                // with the second point zeroed and the circle's start as the
                                // reference point.
                                if (tempIntPair.count == 2) {
                                    float dbleAng0 = GetAnAngle(startSeg, tempIntPair.FirstPoint);
                                    float dbleAng1 = GetAnAngle(startSeg, tempIntPair.SecondPoint);
                                    if (Math.Abs(dbleAng0 - dbleAng1) > 270.0 / 360.0 * (2 * Math.PI)) {

                                        // Span the gap... add the two edges on the inside...
                                        intPairsList.Add(new IntersectPair(tempIntPair.SecondPoint.X, tempIntPair.SecondPoint.Y, 0, 0, seg.GetStartPoint().X, seg.GetStartPoint().Y, tempIntPair.BarSegs));
                                        // Both replacements are appended at the end of the list
                                        // before the straddling pair at index i is removed.
                                        intPairsList.Add(new IntersectPair(tempIntPair.FirstPoint.X, tempIntPair.FirstPoint.Y, 0, 0, seg.GetStartPoint().X, seg.GetStartPoint().Y, tempIntPair.BarSegs));
                                        intPairsList.RemoveAt(i);
                                    }
                                }
                            }
                        }

                    }


                    // Orders the spans along the segment before cutting. Lines are ordered by the
                    // distance of each span's first point from its reference start, and arcs by
                    // angle in the sweep's direction. ChopSegments relies on this order when it
                    // walks the segment from its start.
                    SortIntersectionPairs(ref intPairsList, farmaxed, seg); 

                    // Appends to keepList the parts of seg left after removing every span; a
                    // segment with no spans is appended whole if its length is positive.
                    ChopSegments(ref keepList, seg, ref intPairsList);
                } // next segment

            } // next grille bar

            // Drops slivers of length 0.000009 or less that cutting can leave behind, for example
            // where two spans end almost at the same point.
            EliminateTinySegments(ref keepList);
            #endregion

            #region Grab Daylight Segments
            // Ends are used only when no surround bar has segments on this layer; otherwise
            // breakList is ignored.
            if (!surroundOnCurrentLayer) {
                //Lastly, we need to compare the end segments to the kept segments. If the end segments are the self same segment as the kept segments, we
                //must eliminate the end segments.
                breakList = CombineEndSegments(breakList, keepList);

                // Horizontal ends lying at the same Y as a horizontal kept line are dropped here;
                // every other end is appended after the kept segments.
                keepList = AddEndsToAllSegs(breakList, keepList);

            }
            #endregion

            return keepList;

        }

        /// <summary>
        /// Filters in place: the list is cleared and refilled rather than replaced, so the caller's
        /// SegmentList instance holds the result. A segment must be longer than 0.000009 to stay,
        /// so zero-length segments are always removed.
        /// </summary>
        private void EliminateTinySegments(ref SegmentList oSegs) {
            float dbMinSeg = 0.000009f;
            SegmentList newSegs = new SegmentList();
            foreach (ISegment seg in oSegs) {
                if (seg.Length > dbMinSeg) {
                    newSegs.Add(seg);
                }
            }

            oSegs.Clear();
            foreach (ISegment seg in newSegs) {
                oSegs.Add(seg);
            }
        }

        /// <summary>
        /// Returns a new list: all of oSegs, then each end except a horizontal end line (Y change
        /// under 0.001) at the same Y, within 0.001, as any horizontal line in oSegs. Only Y is
        /// compared, so an end at y = 10.0004 is dropped if a horizontal kept line sits at y = 10
        /// anywhere along X. Arc ends and sloped ends are always added.
        /// </summary>
        private SegmentList AddEndsToAllSegs(SegmentList oEnds, SegmentList oSegs) {
            float fl = (.001f);
            SegmentList ourList = new SegmentList();
            foreach (ISegment seg in oSegs) {
                ourList.Add(seg);
            }

            foreach (ISegment seg in oEnds) {
                bool addit = true;
                if (seg.SegmentType == SegmentTypes.Line &&
                    Math.Abs(((LineSegment)seg).StartY - ((LineSegment)seg).EndY) < fl) {
                    LineSegment Horzline = ((LineSegment)seg);
                    foreach (ISegment seg2 in oSegs) {
                        if (seg2.SegmentType == SegmentTypes.Line
                            && Math.Abs(((LineSegment)seg2).StartY - ((LineSegment)seg2).EndY) < fl) {
                            // TwoFloatsEqual returns 0 for a match, so == 0 here means the two Y
                            // values agree within fl.
                            if (TwoFloatsEqual(Horzline.StartY, seg2.GetStartPoint().Y, fl) == 0) {
                                addit = false;
                                break;
                            }
                        }
                    }
                }

                if (addit) {
                    ourList.Add(seg);
                }
            }
            return ourList;
        }

        /// <summary>
        /// Reports whether two segments of the same type run the same way. Lines compare the sign
        /// of their X change, or of their Y change when the first line's slope is exactly -1e+09,
        /// the value FindIntersectionPoint also uses to mark a vertical line. For example,
        /// (0,0)→(5,1) and (2,2)→(7,9) both increase in X and give true. Arcs compare sweep signs;
        /// mixed types, or a line with no change on the tested axis, give false.
        /// </summary>
        private bool SegmentInCorrectDir(ISegment oOrigSeg, ISegment oSeg) {
            bool returnVal = false;

            if (oOrigSeg.SegmentType == SegmentTypes.Line
                && oSeg.SegmentType == SegmentTypes.Line) {
                LineSegment origSeg = (LineSegment)oOrigSeg;
                LineSegment newSeg = (LineSegment)oSeg;
                // CompareTo(...) == 0 is an exact float match, so only a slope of exactly -1e+09
                // switches to the Y comparison.
                if (origSeg.CalculateSlope().CompareTo(-1e+09f) == 0) {
                    if ((origSeg.StartY > origSeg.EndY) && (newSeg.StartY > newSeg.EndY)) {
                        returnVal = true;
                    }
                    else if ((origSeg.EndY > origSeg.StartY) && (newSeg.EndY > newSeg.StartY)) {
                        returnVal = true;
                    }
                }
                else {
                    if ((origSeg.StartX > origSeg.EndX) && (newSeg.StartX > newSeg.EndX)) {
                        returnVal = true;
                    }
                    else if ((origSeg.EndX > origSeg.StartX) && (newSeg.EndX > newSeg.StartX)) {
                        returnVal = true;
                    }
                }
            }
            else if (oOrigSeg.SegmentType == SegmentTypes.Radius
                     && oSeg.SegmentType == SegmentTypes.Radius) {
                RadiusSegment origSeg = (RadiusSegment)oOrigSeg;
                RadiusSegment newSeg = (RadiusSegment)oSeg;

                // Arcs agree when both sweeps are positive or both negative; a zero sweep matches
                // nothing.
                if ((origSeg.EndAngle > 0) && (newSeg.EndAngle > 0)) {
                    returnVal = true;
                }
                else if ((origSeg.EndAngle < 0) && (newSeg.EndAngle < 0)) {
                    returnVal = true;
                }
            }

            return returnVal;
        }

        /// <summary>
        /// Builds the sub-arc from oStart to oEnd on a parent arc, described by the parent's sweep
        /// and start angle; GetStartAndSweepAngle shifts the angles by whole turns to fit the
        /// parent's range, while center and radius come from the arguments.
        /// </summary>
        private RadiusSegment CreateRadiusSegment(float parentSweepAngle, float parentStartAngle, PointF oStart, PointF oEnd, PointF oCenter, float oRad) {
            float startAngle = 0;
            float sweepAngle = 0;
            GetStartAndSweepAngle(parentSweepAngle, parentStartAngle, ref startAngle, ref sweepAngle, oCenter, oStart, oEnd);
            return new RadiusSegment(oRad, oCenter.X, oCenter.Y, startAngle, sweepAngle);
        }


        /// <summary>
        /// Direction of the vector from startpt to endpt, in radians in [0, 2π), counterclockwise
        /// from +X with Y up. Examples: (0,0)→(1,1) gives π/4, (0,0)→(1,-1) gives 7π/4 and
        /// (0,0)→(-1,0) gives π. Only the relative position counts, not the length.
        /// </summary>
        private float GetAnAngle(PointF startpt, PointF endpt)
        {
            float angle = 0;
            
            // X values equal to five decimals count as vertical, which also keeps the division
            // below from meeting a zero X change; coincident points land here and give 3π/2.
            if (Math.Round(startpt.X, 5) == Math.Round(endpt.X, 5))
            {
                if (startpt.Y < endpt.Y)
                {
                    angle = (float)(Math.PI / 2.0);
                }
                else
                    angle = (float)((3.0 * Math.PI) / 2.0);
            }
            else
            {
                // Reference angle in [0, π/2] from the absolute slope; the branches below move it
                // into its quadrant.
                angle = (float)Math.Atan(Math.Abs((startpt.Y - endpt.Y) / (startpt.X - endpt.X)));
                if (startpt.X < endpt.X)
                {
                    // Pointing right: kept as is when the end is higher, otherwise reflected to 2π
                    // − angle. A flat rightward vector gives exactly 2π here, which the wrap below
                    // turns into 0.
                    if (startpt.Y >= endpt.Y)
                    {
                        angle = (float)((2.0f * Math.PI) - angle);
                    }
                }
                else
                {
                    // Pointing left: π − angle when the end is higher, π + angle otherwise; for
                    // example, (0,0)→(-1,-1) gives 5π/4.
                    if (startpt.Y < endpt.Y)
                    {
                        angle = (float)(Math.PI - angle);
                    }
                    else
                    {
                        angle = (float)(Math.PI + angle);
                    }
                }
            }
            // Brings 2π and above back into range, mainly the flat rightward case from the branch
            // above.
            while (angle >= (2 * Math.PI))
            {
                angle -= (float)(2.0 * Math.PI);
            }
            // Angles less than about 0.00044 rad below 2π are set to 0, so a direction a hair
            // below the +X axis compares equal to one lying on it.
            if ((angle < (2 * Math.PI)) && (angle > 6.282748974866587))
            {
                angle = 0;
            }
            return angle;
        }

        /// <summary>
        /// Merges overlapping chop spans until no pair changes. A span lying wholly on another is
        /// dropped, and two partly overlapping spans are replaced by one. After each change, the
        /// scan restarts by calling itself, so recursion depth grows with the number of merges. All
        /// chops must share one type, because chop j is cast using chop i's type.
        /// </summary>
        private void CombineChopSegments(ref SegmentList oChops, ISegment segment)
        {
            bool keepTrying = false;

            float dbDir1 = 0;
            float dbDir2 = 0;

            RadiusSegment tempRad = null;
            ISegment tempQuestionseg = null;
            
            // tempRad is the parent arc, whose sweep and start place every merged arc; it stays
            // null for a line parent, whose chops are lines and never reach the arc branches.
            if (segment.SegmentType == SegmentTypes.Radius)
            {
                tempRad = (RadiusSegment)segment;

            }
            for (int i = 0; i < oChops.Count; i++)
            {
                for (int j = 0; j < oChops.Count; j++)
                {
                    if (i != j)
                    {
                        LineSegment tempLineI = null;
                        LineSegment tempLineJ = null;

                        RadiusSegment tempRadI = null;
                        RadiusSegment tempRadJ = null;

                        PointF iStart = new PointF();
                        PointF iEnd = new PointF();

                        PointF jStart = new PointF();
                        PointF jEnd = new PointF();

                        if (oChops[i].SegmentType == SegmentTypes.Line)
                        {
                            tempLineI = (LineSegment)oChops[i];
                            tempLineJ = (LineSegment)oChops[j];

                            iStart = new PointF(tempLineI.StartX, tempLineI.StartY);
                            iEnd = new PointF(tempLineI.EndX, tempLineI.EndY);

                            jStart = new PointF(tempLineJ.StartX, tempLineJ.StartY);
                            jEnd = new PointF(tempLineJ.EndX, tempLineJ.EndY);
                        }
                        else
                        {
                            tempRadI = (RadiusSegment)oChops[i];
                            tempRadJ = (RadiusSegment)oChops[j];

                            // Arc chop ends are rebuilt from start angle and start + sweep, so
                            // each chop's own sweep sign decides which end counts as its start.
                            iStart = GetPoint(tempRadI.StartAngle, tempRadI.CenterX, tempRadI.CenterY, tempRadI.Radius);
                            iEnd = GetPoint(tempRadI.StartAngle + tempRadI.EndAngle, tempRadI.CenterX, tempRadI.CenterY, tempRadI.Radius);

                            jStart = GetPoint(tempRadJ.StartAngle, tempRadJ.CenterX, tempRadJ.CenterY, tempRadJ.Radius);
                            jEnd = GetPoint(tempRadJ.StartAngle + tempRadJ.EndAngle, tempRadJ.CenterX, tempRadJ.CenterY, tempRadJ.Radius);

                        }
                        // Containment is tested first: when both ends of j lie on i, j adds
                        // nothing and is removed, and likewise i inside j. Identical spans pass
                        // the first test, so one copy of a duplicate is dropped.
                        if (IsPointOnSegment(jStart, oChops[i]) && IsPointOnSegment(jEnd, oChops[i]))
                        {
                            oChops.RemoveAt(j);
                            keepTrying = true;
                            break;
                        }
                        else if (IsPointOnSegment(iStart, oChops[j]) && IsPointOnSegment(iEnd, oChops[j]))
                        {
                            oChops.RemoveAt(i);
                            keepTrying = true;
                            break;
                        }
                        else if (IsPointOnSegment(jStart, oChops[i]))
                        {

                            // j's start lies on i, so the two overlap. If i's start also lies on
                            // j, the union runs from i's end to j's end; otherwise it runs from
                            // i's start to j's end. For example, i (0,0)-(5,0) and j (3,0)-(8,0)
                            // merge into (0,0)-(8,0).
                            LineSegment replaceLin = null;
                            RadiusSegment replaceRad = null;
                            if (IsPointOnSegment(iStart, oChops[j]))
                            {
                                if (tempLineI != null)
                                {
                                    replaceLin = new LineSegment(tempLineI.EndX, tempLineI.EndY, tempLineJ.EndX, tempLineJ.EndY);
                                }
                                else
                                {
                                    GetStartAndSweepAngle(tempRad.EndAngle, tempRad.StartAngle, ref dbDir1, ref dbDir2, new PointF(tempRad.CenterX, tempRad.CenterY), iEnd, jEnd);
                                    replaceRad = new RadiusSegment(tempRad.Radius, tempRad.CenterX, tempRad.CenterY, dbDir1, dbDir2);
                                }
                            }
                            else
                            {
                                if (tempLineI != null)
                                {
                                    replaceLin = new LineSegment(tempLineI.StartX, tempLineI.StartY, tempLineJ.EndX, tempLineJ.EndY);
                                }
                                else
                                {
                                    GetStartAndSweepAngle(tempRad.EndAngle, tempRad.StartAngle, ref dbDir1, ref dbDir2, new PointF(tempRad.CenterX, tempRad.CenterY), iStart, jEnd);
                                    replaceRad = new RadiusSegment(tempRad.Radius, tempRad.CenterX, tempRad.CenterY, dbDir1, dbDir2);
                                }
                            }

                            if (replaceLin != null || replaceRad != null)
                            {
                                // The higher index is removed first so the lower index still names
                                // the right element; the merged span then takes the lower slot.
                                if (j > i)
                                {
                                    oChops.RemoveAt(j);
                                    oChops.RemoveAt(i);
                                }
                                else
                                {
                                    oChops.RemoveAt(i);
                                    oChops.RemoveAt(j);
                                }



                                if (replaceLin != null)
                                {
                                    tempQuestionseg = replaceLin;
                                }
                                else
                                {
                                    tempQuestionseg = replaceRad;
                                }
                                if (j > i)
                                    oChops.Insert(i, tempQuestionseg);
                                else
                                    oChops.Insert(j, tempQuestionseg);

                                // Indexes are now stale, so the inner loop is left here, the outer
                                // loop is left below, and the whole merge starts again.
                                keepTrying = true;
                                break;
                            }
                        }
                        else if (IsPointOnSegment(jEnd, oChops[i]))
                        {
                            // j's end lies on i. If i's start lies on j, the union runs from j's
                            // start to i's end; otherwise from i's start to j's start. For
                            // example, i (3,0)-(8,0) and j (0,0)-(5,0) give (0,0)-(8,0).
                            LineSegment replaceLin = null;
                            RadiusSegment replaceRad = null;
                            if (IsPointOnSegment(iStart, oChops[j]))
                            {
                                if (tempLineI != null)
                                {
                                    replaceLin = new LineSegment(tempLineJ.StartX, tempLineJ.StartY, tempLineI.EndX, tempLineI.EndY);
                                }
                                else
                                {
                                    GetStartAndSweepAngle(tempRad.EndAngle, tempRad.StartAngle, ref dbDir1, ref dbDir2, new PointF(tempRad.CenterX, tempRad.CenterY), jStart, iEnd);
                                    replaceRad = new RadiusSegment(tempRad.Radius, tempRad.CenterX, tempRad.CenterY, dbDir1, dbDir2);
                                }
                            }
                            else
                            {
                                if (tempLineI != null)
                                {
                                    replaceLin = new LineSegment(tempLineI.StartX, tempLineI.StartY, tempLineJ.StartX, tempLineJ.StartY);
                                }
                                else
                                {
                                    GetStartAndSweepAngle(tempRad.EndAngle, tempRad.StartAngle, ref dbDir1, ref dbDir2, new PointF(tempRad.CenterX, tempRad.CenterY), iStart, jStart);
                                    replaceRad = new RadiusSegment(tempRad.Radius, tempRad.CenterX, tempRad.CenterY, dbDir1, dbDir2);
                                }
                            }
                            if (replaceLin != null || replaceRad != null)
                            {
                                if (j > i)
                                {
                                    oChops.RemoveAt(j);
                                    oChops.RemoveAt(i);
                                }
                                else
                                {
                                    oChops.RemoveAt(i);
                                    oChops.RemoveAt(j);
                                }


                                if (replaceLin != null)
                                {
                                    tempQuestionseg = replaceLin;
                                }
                                else
                                {
                                    tempQuestionseg = replaceRad;
                                }
                                if (j > i)
                                    oChops.Insert(i, tempQuestionseg);
                                else
                                    oChops.Insert(j, tempQuestionseg);

                                keepTrying = true;
                                break;
                            }
                        }
                    }
                }

                // Leaves the outer loop as soon as one change has been made, since the list no
                // longer matches the loop counters.
                if (keepTrying)
                    break;
            }

            // Each call makes at most one change, so the recursion ends after the first full pass
            // that finds nothing to merge or drop.
            if (keepTrying)
                CombineChopSegments(ref oChops, segment);

        }

        /// <summary>
        /// Cuts segment at its spans and appends the pieces outside them to oFinalList. Spans with
        /// only one known point are first completed from the crossing bar's outline, and
        /// oIntersections is rewritten in place as this happens. Each two-point span then becomes a
        /// chop, overlapping chops are merged, and every chop is turned to run the same way as
        /// segment. Finally segment is walked from its start, keeping the stretch before each chop
        /// and skipping the chop itself.
        /// </summary>
        private void ChopSegments(ref SegmentList oFinalList, ISegment segment, ref List<IntersectPair> oIntersections)
        {
            SegmentList tempChops = new SegmentList();
            LineSegment tempLine = null;
            RadiusSegment tempRad = null;
            if (segment.SegmentType == SegmentTypes.Line)
            {
                tempLine = (LineSegment)segment;
            }
            else
            {
                tempRad = (RadiusSegment)segment;
            }

            for (int i = 0; i < oIntersections.Count; i++)
            {
                // A one-point span means only one edge of the crossing bar was found on this
                // segment; its partner is searched for among all of that bar's segments, not just
                // its body.
                if (oIntersections[i].count == 1)
                {
                    List<PointF> temppnts = new List<PointF>();
                    FindSegmentIntersections(ref temppnts, segment, oIntersections[i].BarSegs);
                    RemoveDuplicatePoints(ref temppnts);
                    // One or three distinct hits leave the span unclear, so a probe through the
                    // first hit is cast across the bar; its result replaces the hits only when it
                    // holds exactly two points.
                    if (temppnts.Count == 1 || temppnts.Count == 3)
                    {
                        List<PointF> twoNewInts = new List<PointF>();
                        FindSegmentIntersections_Extend(ref twoNewInts, segment, temppnts[0], oIntersections[i].BarSegs);
                        if (twoNewInts.Count == 2)
                            temppnts = twoNewInts;
                    }
                    // The probe's result can repeat the known point, so duplicates are removed
                    // again.
                    RemoveDuplicatePoints(ref temppnts);

                    PointF ip1 = new PointF();
                    if (segment.SegmentType == SegmentTypes.Line)
                    {
                        ip1 = segment.GetStartPoint();
                    }
                    else
                    {
                        // For an arc, the start point is rebuilt from the start angle so the
                        // candidates can be sorted in sweep order.
                        ip1 = GetPoint(tempRad.StartAngle, tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
                    }
                    // Sorted from the segment's start, so list order is order along the segment;
                    // the false flag has no effect on the sort.
                    SortIntersections(ref temppnts, ip1, segment, false);

                    if (temppnts.Count == 2)
                    {

                        IntersectPair tempPair = null;
                        
                        // Near-full circle: sweep within π/720 (0.25°) of a full turn in either
                        // direction. If the known point's angle falls in the first half of a
                        // positive sweep, it is joined to the circle's start. Otherwise, including
                        // every case with a negative sweep, it is joined to the circle's end.
                        if (tempRad != null && Math.Abs(Math.Abs(tempRad.EndAngle) - (Math.PI * 2.0)) < Math.PI / 720.0)
                        {
                            float tempAngle = ZALDETIA.CommonLibrary.Geometry.GetAngle(tempRad.CenterX, tempRad.CenterY, oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y);
                            if (tempAngle > tempRad.StartAngle && tempAngle < tempRad.StartAngle + tempRad.EndAngle / 2.0f)
                            {
                                PointF strtRad = GetPoint(tempRad.StartAngle,
                                                            tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
                                tempPair = new IntersectPair(strtRad.X, strtRad.Y, oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y,
                                    oIntersections[i].SegmentStartPoint.X, oIntersections[i].SegmentStartPoint.Y,
                                    oIntersections[i].BarSegs);
                            }
                            else
                            {
                                PointF ednRad = GetPoint(tempRad.StartAngle + tempRad.EndAngle,
                                                            tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
                                tempPair = new IntersectPair(oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y, ednRad.X, ednRad.Y,
                                    oIntersections[i].SegmentStartPoint.X, oIntersections[i].SegmentStartPoint.Y,
                                    oIntersections[i].BarSegs);

                            }
                            if (tempPair != null)
                                oIntersections[i] = tempPair;
                        }
                        else
                        {
                            // Otherwise the known point is paired with a neighbouring candidate.
                            // If it is not the first candidate, the first candidate comes before
                            // it. If it is the first, the second candidate follows it. For
                            // example, candidates 2 and 6 units from the start with the known
                            // point at 6 give the span 2 to 6.
                            if (ComparePointF(oIntersections[i].FirstPoint, temppnts[0]) != 0)
                            {
                                PointF replacement = temppnts[0];
                                tempPair = new IntersectPair(replacement.X, replacement.Y, oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y,
                                    oIntersections[i].SegmentStartPoint.X, oIntersections[i].SegmentStartPoint.Y,
                                    oIntersections[i].BarSegs);
                            }
                            else
                            {
                                PointF replacement = temppnts[1];
                                tempPair = new IntersectPair(oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y, replacement.X, replacement.Y,
                                    oIntersections[i].SegmentStartPoint.X, oIntersections[i].SegmentStartPoint.Y,
                                    oIntersections[i].BarSegs);
                            }
                            if (tempPair != null)
                                oIntersections[i] = tempPair;
                        }
                    }
                    else if (temppnts.Count == 4)
                    {
                        IntersectPair tempPair = null;

                        if (tempRad != null && Math.Abs(Math.Abs(tempRad.EndAngle) - (Math.PI * 2.0)) < Math.PI / 720.0)
                        {
                            float tempAngle = ZALDETIA.CommonLibrary.Geometry.GetAngle(tempRad.CenterX, tempRad.CenterY, oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y);
                            if (tempAngle > tempRad.StartAngle && tempAngle < tempRad.StartAngle + tempRad.EndAngle / 2.0f)
                            {
                                PointF strtRad = GetPoint(tempRad.StartAngle,
                                                            tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
                                tempPair = new IntersectPair(strtRad.X, strtRad.Y, oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y,
                                    oIntersections[i].SegmentStartPoint.X, oIntersections[i].SegmentStartPoint.Y,
                                    oIntersections[i].BarSegs);
                            }
                            else
                            {
                                PointF ednRad = GetPoint(tempRad.StartAngle + tempRad.EndAngle,
                                                            tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
                                tempPair = new IntersectPair(oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y, ednRad.X, ednRad.Y,
                                    oIntersections[i].SegmentStartPoint.X, oIntersections[i].SegmentStartPoint.Y,
                                    oIntersections[i].BarSegs);

                            }
                            if (tempPair != null)
                                oIntersections[i] = tempPair;
                        }
                        else
                        {
                            // Four sorted candidates form two spans, (0,1) and (2,3); the known
                            // point is matched to its candidate and paired with the other member
                            // of that span. If it matches none, the pair stays unchanged.
                            for (int ip = 0; ip < temppnts.Count; ip++)
                            {
                                if (ComparePointF(temppnts[ip], oIntersections[i].FirstPoint) == 0)
                                {
                                    if (ip == 0 || ip == 2)
                                    {
                                        tempPair = new IntersectPair(oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y, temppnts[ip + 1].X, temppnts[ip + 1].Y, oIntersections[i].SegmentStartPoint.X, oIntersections[i].SegmentStartPoint.Y,
                                            oIntersections[i].BarSegs);
                                        break;
                                    }
                                    else if (ip == 1 || ip == 3)
                                    {
                                        tempPair = new IntersectPair(temppnts[ip - 1].X, temppnts[ip - 1].Y, oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y, oIntersections[i].SegmentStartPoint.X, oIntersections[i].SegmentStartPoint.Y,
                                            oIntersections[i].BarSegs);
                                        break;
                                    }
                                }
                            }
                            if (tempPair != null)
                                oIntersections[i] = tempPair;
                        }


                    }
                    else if (temppnts.Count == 3)
                    {
                        // Three candidates: only those lying at an endpoint of one of the bar's
                        // segments are kept, and the index steps back after each removal so the
                        // point that shifted into the slot is also checked. If exactly two remain,
                        // they become the span.
                        for (int ip = 0; ip < temppnts.Count; ip++)
                        {
                            bool toBeKept = false;
                            foreach (ISegment kSeg in oIntersections[i].BarSegs)
                            {
                                if (ComparePointF(temppnts[ip], kSeg.GetStartPoint()) == 0 || ComparePointF(temppnts[ip], kSeg.GetEndPoint()) == 0)
                                {
                                    toBeKept = true;
                                    break;
                                }
                            }

                            if (!toBeKept)
                            {
                                temppnts.RemoveAt(ip);
                                if (temppnts.Count > 0)
                                    ip--;
                            }
                        }
                        if (temppnts.Count == 2)
                        {
                            IntersectPair correction = new IntersectPair(temppnts[0].X, temppnts[0].Y, temppnts[1].X, temppnts[1].Y, oIntersections[i].SegmentStartPoint.X, oIntersections[i].SegmentStartPoint.Y,
                                oIntersections[i].BarSegs);
                            oIntersections[i] = correction;
                        }
                    }
                    // For an arc with any nonzero sweep, a two-point span whose ends differ in
                    // angle by less than π/720 is replaced by a pair built entirely from zeros;
                    // the two sign branches test the same absolute difference.
                    if ((tempRad != null) && (oIntersections[i].count == 2))
                    {
                        float ang1 = GetAnAngle(new PointF(tempRad.CenterX, tempRad.CenterY), oIntersections[i].FirstPoint);
                        float ang2 = GetAnAngle(new PointF(tempRad.CenterX, tempRad.CenterY), oIntersections[i].SecondPoint);
                        float angTol = (float)(Math.PI / 720.0);
                            if ((tempRad.EndAngle > 0) && (Math.Abs(ang1 - ang2) < angTol) ||
                                ((tempRad.EndAngle < 0) && (Math.Abs(ang2 - ang1) < angTol)))
                            {
                                oIntersections[i] = new IntersectPair(0, 0, 0, 0, 0, 0, oIntersections[i].BarSegs);
                            }
                    }
                }
                // Each two-point span becomes a chop of the parent's type; a line chop runs from
                // the span's first point to its second, and its direction is checked later.
                if (oIntersections[i].count == 2)
                {
                    if (tempLine != null)
                    {
                        LineSegment tempLineSeg = new LineSegment(oIntersections[i].FirstPoint.X, oIntersections[i].FirstPoint.Y,
                        oIntersections[i].SecondPoint.X, oIntersections[i].SecondPoint.Y);
                        tempChops.Add(tempLineSeg);
                    }
                    else if (tempRad != null)
                    {
                        float tempRadStart = 0.0f, tempRadSweep = 0.0f;
                        // The parent's sweep and start are passed so the chop's angles fall in the
                        // parent's range, including arcs that run across angle 0.
                        GetStartAndSweepAngle(tempRad.EndAngle, tempRad.StartAngle, ref tempRadStart, ref tempRadSweep, new PointF(tempRad.CenterX, tempRad.CenterY),
                            oIntersections[i].FirstPoint, oIntersections[i].SecondPoint);
                        RadiusSegment tempRadSeg = new RadiusSegment(tempRad.Radius, tempRad.CenterX, tempRad.CenterY, tempRadStart, tempRadSweep);
                        tempChops.Add(tempRadSeg);
                    }
                }
            }

            // Overlapping chops, for example from two bars whose spans overlap on this segment,
            // are fused, so the walk below never meets overlapping cuts.
            CombineChopSegments(ref tempChops, segment);

            for (int j = 0; j < tempChops.Count; j++)
            {
                if (segment.SegmentType == SegmentTypes.Line)
                {

                    LineSegment chopLine = (LineSegment)tempChops[j];
                    // Geometry.GetAngle gives each line's direction. A chop whose direction
                    // differs from the parent's by 1° or more, and not by about a full turn, is
                    // reversed so it runs the same way as the parent.
                    float angChange = ZALDETIA.CommonLibrary.Geometry.GetAngle(tempLine.StartX, tempLine.StartY, tempLine.EndX, tempLine.EndY);
                    float questionChng = ZALDETIA.CommonLibrary.Geometry.GetAngle(chopLine.StartX, chopLine.StartY, chopLine.EndX, chopLine.EndY);
                    double angTol = Math.PI / 180.0;
                    double angDif = Math.Abs(angChange - questionChng);
                    if (!(angDif < angTol) && !(Math.Abs(angDif - (2 * Math.PI)) < angTol))
                    {
                        tempChops[j] = new LineSegment(chopLine.EndX, chopLine.EndY, chopLine.StartX, chopLine.StartY);
                    }
                }
                else if (segment.SegmentType == SegmentTypes.Radius)
                {
                    RadiusSegment chopRad = (RadiusSegment)tempChops[j];
                    // An arc chop whose sweep sign is not the parent's is reversed to start at its
                    // old end with the negated sweep; it covers the same points.
                    if (!((tempRad.EndAngle > 0) && (chopRad.EndAngle > 0)))
                    {
                        if (!((tempRad.EndAngle < 0) && (chopRad.EndAngle < 0)))
                        {
                            tempChops[j] = new RadiusSegment(chopRad.Radius, chopRad.CenterX, chopRad.CenterY, chopRad.StartAngle + chopRad.EndAngle, -chopRad.EndAngle);
                        }
                    }

                }

            }

            // The walk keeps a running remainder: tempLine or tempRad starts as the whole parent,
            // and after each chop it runs from that chop's end to the parent's end. Chops are
            // therefore consumed in list order from the parent's start.
            SegmentList oFinal2 = new SegmentList();
            for (int kk = 0; kk < tempChops.Count; kk++)
            {
                // For example, a line (0,0)-(10,0) with chops (2,0)-(3,0) and (6,0)-(7,0) keeps
                // (0,0)-(2,0), then (3,0)-(6,0), leaving (7,0)-(10,0) for the end. Pieces of
                // length 0.0001 or less are skipped.
                if (tempLine != null)
                {
                    LineSegment chopLine = (LineSegment)tempChops[kk];
                    if (new LineSegment(tempLine.StartX, tempLine.StartY, chopLine.StartX, chopLine.StartY).Length > .0001)
                    {
                        oFinal2.Add(new LineSegment(tempLine.StartX, tempLine.StartY, chopLine.StartX, chopLine.StartY));
                    }
                    tempLine = new LineSegment(chopLine.EndX, chopLine.EndY, tempLine.EndX, tempLine.EndY);
                }
                else if (tempRad != null)
                {
                    RadiusSegment chopRad = (RadiusSegment)tempChops[kk];
                    float chopAng1 = 0, chopAng2 = 0;
                    PointF chopStart1 = GetPoint(tempRad.StartAngle, tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
                    PointF chopEnd1 = GetPoint(tempRad.StartAngle + tempRad.EndAngle, tempRad.CenterX, tempRad.CenterY, tempRad.Radius);

                    PointF chopStart2 = GetPoint(chopRad.StartAngle, chopRad.CenterX, chopRad.CenterY, chopRad.Radius);
                    PointF chopEnd2 = GetPoint(chopRad.StartAngle + chopRad.EndAngle, chopRad.CenterX, chopRad.CenterY, chopRad.Radius);

                    GetStartAndSweepAngle(tempRad.EndAngle, tempRad.StartAngle, ref chopAng1, ref chopAng2, new PointF(tempRad.CenterX, tempRad.CenterY), chopStart1, chopStart2);
                    RadiusSegment tempRadSeg = new RadiusSegment(tempRad.Radius, tempRad.CenterX, tempRad.CenterY, chopAng1, chopAng2);
                    // An arc piece is kept when longer than 0.0001 and its sweep is under 99.8% of
                    // a full turn, that is, when (2πr − |sweep|·r)/(2πr) is at least 0.002. For r
                    // = 10, a sweep of 6.27 gives 0.0021 and is kept, while 6.275 gives 0.0013 and
                    // is dropped.
                    if (tempRadSeg.Length > .0001
                        && !(((2.0 * Math.PI * tempRadSeg.Radius) - (Math.Abs(chopAng2) * tempRadSeg.Radius)) / (2.0 * Math.PI * tempRadSeg.Radius) < .002)
                        )
                    {
                        oFinal2.Add(tempRadSeg);
                    }

                    chopAng1 = 0;
                    chopAng2 = 0;
                    // The remainder now runs from this chop's end point to the parent's end point,
                    // with its angles placed in the parent's range.
                    GetStartAndSweepAngle(tempRad.EndAngle, tempRad.StartAngle, ref chopAng1, ref chopAng2, new PointF(tempRad.CenterX, tempRad.CenterY), chopEnd2, chopEnd1);
                    tempRad = new RadiusSegment(tempRad.Radius, tempRad.CenterX, tempRad.CenterY, chopAng1, chopAng2);

                }

            }

            // The stretch after the last chop, or the whole segment when there were no chops, is
            // appended if its length is positive.
            if (tempLine != null)
            {
                if (tempLine.Length > 0)
                    oFinal2.Add(tempLine);
            }
            else if (tempRad != null && tempRad.Length > 0)
            {
                oFinal2.Add(tempRad);
            }

            

            oFinalList.AddRange(oFinal2);
        }

        /// <summary>
        /// Decides whether a segment continues into a bar at a point where it touches the bar's
        /// outline oSegs. A probe line through intPoint, along the segment's direction or an arc's
        /// tangent, is intersected with the bar's other segments. The result is true when the
        /// nearest real hit is closer to the segment's start than to intPoint. When there is no
        /// hit, the segment's endpoints decide.
        /// </summary>
        private bool PointInsideBar(ISegment segment, PointF intPoint, SegmentList oSegs)
        {
            bool isin = false;
            float theta = 0;
            float dbTol = 0.001f;
            float theApprox = 0.0005f;
            int theDude = -1;
            LineSegment pingLine = new LineSegment();
            LineSegment lSeg = null;
            RadiusSegment rSeg = null;
            PointF intpnt = new PointF();
            float dx = 0;
            float dy = 0;
            float barLength;
            float height;
            List<PointF> theRealInts = new List<PointF>();
            // The probe's half-length is half the diagonal of the bar's bounding box, so the probe
            // reaches across the whole bar from any point on it. For example, a 4 by 3 box gives
            // 2.5 on either side of intPoint.
            barLength = oSegs.GetMaxX - oSegs.GetMinX;
            height = oSegs.GetMaxY - oSegs.GetMinY;
            dy = dx = (float)Math.Sqrt(barLength * barLength + height * height) / 2;

            if (segment.SegmentType == SegmentTypes.Line)
            {
                lSeg = (LineSegment)segment;
                theta = GetAnAngle(new PointF(lSeg.StartX, lSeg.StartY), new PointF(lSeg.EndX, lSeg.EndY));
            }
            else
            {
                rSeg = (RadiusSegment)segment;
                theta = GetAnAngle(new PointF(rSeg.CenterX, rSeg.CenterY), intPoint);
                // For an arc, theta is the tangent at intPoint: the angle from the center, turned
                // by π/2 toward the sweep's direction.
                if (rSeg.EndAngle > 0)
                {
                    theta += (float)(Math.PI / 2.0);
                }
                else
                {
                    theta -= (float)(Math.PI / 2.0);
                }
            }
            // Only one correction of a full turn is applied, which keeps theta within one turn of
            // zero after the ±π/2 shift.
            if (theta > (2 * Math.PI))
            {
                theta -= (float)(2 * Math.PI);
            }
            else if (theta < (-2 * Math.PI))
            {
                theta += (float)(2 * Math.PI);
            }
            dx *= (float)Math.Cos(theta);
            dy *= (float)Math.Sin(theta);

            // The probe runs from intPoint − (dx,dy) to intPoint + (dx,dy), centered on the point
            // so it reaches both ways.
            pingLine.StartX = intPoint.X - dx;
            pingLine.StartY = intPoint.Y - dy;
            pingLine.EndX = intPoint.X + dx;
            pingLine.EndY = intPoint.Y + dy;

            // Finds the bar segment that intPoint itself lies on (theDude) so it is not counted as
            // a hit. This is the first line containing the point that is not parallel to the
            // probe, or the first arc containing it. theDude stays -1 when nothing matches.
            for (int i = 0; i < oSegs.Count; i++)
            {
                if (oSegs[i].SegmentType == SegmentTypes.Line)
                {
                    if (!(IsPointOnLine(intPoint, (LineSegment)oSegs[i])))
                    {
                        continue;
                    }
                    LineSegment lCheck = (LineSegment)oSegs[i];
                    float thedude = GetAnAngle(new PointF(lCheck.StartX, lCheck.StartY), new PointF(lCheck.EndX, lCheck.EndY));
                    // Parallel test in units of π: the angle difference over π, rounded to one
                    // decimal, is compared with its truncated whole part. A difference of 0.02π
                    // counts as parallel; 0.5π does not. A parallel line is not taken as theDude.
                    if (Math.Round((theta - thedude) / Math.PI, 1) == (int)((theta - thedude) / Math.PI))
                    {
                        continue;
                    }
                    theDude = i;
                    break;
                }
                else
                {
                    if (IsPointOnRadius(intPoint, (RadiusSegment)oSegs[i]))
                    {
                        theDude = i;
                        break;
                    }
                }
            }

            for (var i = 0; i < oSegs.Count; i++)
            {
                if (i != theDude)
                {
                    if (FindIntersectionPoint(ref intpnt, pingLine, oSegs[i]))
                    {
                        if (oSegs[i].SegmentType == SegmentTypes.Line)
                        {
                            LineSegment lSeg2 = (LineSegment)oSegs[i];
                            float thedude2 = GetAnAngle(new PointF(lSeg2.StartX, lSeg2.StartY), new PointF(lSeg2.EndX, lSeg2.EndY));
                            // Lines whose angle difference from the probe is within 0.05π of a
                            // whole multiple of π count as parallel and are ignored; for example,
                            // a ratio of 1.02 rounds to 1.0 at one decimal and to 1 overall.
                            if (Math.Round((theta - thedude2) / Math.PI, 1) != Math.Round((theta - thedude2) / Math.PI))
                            {
                                // Hits within 0.001 of intPoint are the point itself. For an arc
                                // segment, a hit less than 0.0005 rad around the circle from
                                // intPoint is also dropped.
                                if (Math.Sqrt(Math.Pow(intPoint.X - intpnt.X, 2) + Math.Pow(intPoint.Y - intpnt.Y, 2)) > dbTol)
                                {
                                    if (segment.SegmentType == SegmentTypes.Radius)
                                    {
                                        RadiusSegment tempRad = (RadiusSegment)segment;
                                        PointF cen = new PointF(tempRad.CenterX, tempRad.CenterY);
                                        float dbAngle1 = GetAnAngle(cen, intPoint);
                                        float dbAngle2 = GetAnAngle(cen, intpnt);
                                        if (Math.Abs(dbAngle1 - dbAngle2) > theApprox)
                                        {
                                            theRealInts.Add(intpnt);
                                        }
                                    }
                                    else
                                    {
                                        theRealInts.Add(intpnt);
                                    }
                                }
                            }

                        }
                        else
                        {
                            // A hit on an arc sharing exactly the center of the arc that intPoint
                            // lies on overrides all others: the list is cleared, this hit alone is
                            // kept and the scan stops.
                            if (theDude != -1 && oSegs[theDude].SegmentType == SegmentTypes.Radius && ((RadiusSegment)oSegs[theDude]).CenterX == ((RadiusSegment)oSegs[i]).CenterX && ((RadiusSegment)oSegs[theDude]).CenterY == ((RadiusSegment)oSegs[i]).CenterY)
                            {
                                theRealInts.Clear();
                                theRealInts.Add(intpnt);
                                break;
                            }
                            if (Math.Sqrt(Math.Pow(intPoint.X - intpnt.X, 2) + Math.Pow(intPoint.Y - intpnt.Y, 2)) > dbTol)
                            {
                                if (segment.SegmentType == SegmentTypes.Radius)
                                {
                                    RadiusSegment tempRad = (RadiusSegment)segment;
                                    PointF cen = new PointF(tempRad.CenterX, tempRad.CenterY);
                                    float dbAngle1 = GetAnAngle(cen, intPoint);
                                    float dbAngle2 = GetAnAngle(cen, intpnt);
                                    if (Math.Abs(dbAngle1 - dbAngle2) > theApprox)
                                    {
                                        theRealInts.Add(intpnt);
                                    }
                                }
                                else
                                {
                                    theRealInts.Add(intpnt);
                                }
                            }
                        }

                    }
                }
            }

            // No hit: the segment's own ends decide, checked against bar segments in order. The
            // first segment holding the start returns true, except that for an arc it returns
            // false when the start sits at that arc's start or end. A segment holding the end
            // returns false.
            if (theRealInts.Count == 0)
            {
                PointF val1 = new PointF();
                PointF val2 = new PointF();
                if (segment.SegmentType == SegmentTypes.Radius)
                {
                    RadiusSegment tempRad = (RadiusSegment)segment;
                    val1 = GetPoint(tempRad.StartAngle, tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
                    val2 = GetPoint(tempRad.StartAngle + tempRad.EndAngle, tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
                }
                else
                {
                    val1 = segment.GetStartPoint();
                    val2 = segment.GetEndPoint();
                }
                foreach (ISegment checkSeg in oSegs)
                {
                    if (checkSeg.SegmentType == SegmentTypes.Line)
                    {
                        if (IsPointOnLine(val1, (LineSegment)checkSeg))
                        {
                            return true;
                        }
                        else if (IsPointOnLine(val2, (LineSegment)checkSeg))
                        {
                            return false;
                        }
                    }
                    else
                    {
                        if (IsPointOnRadius(val1, (RadiusSegment)checkSeg))
                        {
                            if (ComparePointF(val1, checkSeg.GetEndPoint()) == 0 || ComparePointF(val1, checkSeg.GetStartPoint()) == 0)
                            { return false; }
                            return true;
                        }
                        else if (IsPointOnRadius(val2, (RadiusSegment)checkSeg))
                        {
                            return false;
                        }
                    }
                }
            }

            // Hits are ordered by distance from intPoint so the nearest comes first.
            if (theRealInts.Count > 1)
            {
                SortIntersections(ref theRealInts, intPoint, pingLine, true);
            }

            // True when the nearest hit is closer, at six decimals, to the segment's start than to
            // intPoint; equal distances give false. For an arc, the start is rebuilt from its
            // start angle.
            if (theRealInts.Count >= 1)
            {
                double dbDist1 = 0;
                double dbDist2 = 0;
                dx = theRealInts[0].X - intPoint.X;
                dy = theRealInts[0].Y - intPoint.Y;
                dbDist2 = (float)Math.Sqrt(dx * dx + dy * dy);
                if (rSeg != null)
                {
                    dx = (float)(theRealInts[0].X - (rSeg.CenterX + rSeg.Radius * Math.Cos(rSeg.StartAngle)));
                    dy = (float)(theRealInts[0].Y - (rSeg.CenterY + rSeg.Radius * Math.Sin(rSeg.StartAngle)));
                    dbDist1 = (float)Math.Sqrt(dx * dx + dy * dy);
                }
                else
                {
                    dx = theRealInts[0].X - segment.GetStartPoint().X;
                    dy = theRealInts[0].Y - segment.GetStartPoint().Y;
                    dbDist1 = (float)Math.Sqrt(dx * dx + dy * dy);
                }

                if (Math.Round(dbDist1, 6) < Math.Round(dbDist2, 6))
                {
                    isin = true;
                }
            }

            return isin;
        }

        // For given segment bar, collect the segments whose both ends touch other segments
        private SegmentList CleanupKeeperSegments(SegmentList oEnds, SegmentList oSegs)
        {
            // Returns the segments of oSegs whose start and end each meet an endpoint of some
            // other segment in oSegs or oEnds, within 0.01 per coordinate; a closed circle is
            // returned without a search. It also changes oSegs: two arcs with the same center and
            // radius that meet at angle 0 are replaced by one arc appended at the end.
            SegmentList tempList = new SegmentList();
            SegmentList removeList = new SegmentList();
            float tol = (float)0.01;

            #region Set lists
            foreach (ISegment seg in oSegs)
            {
                tempList.Add(seg);
            }

            foreach (ISegment seg in oEnds)
            {
                tempList.Add(seg);
            }
            #endregion

            for (int oSegCounter = 0; oSegCounter < oSegs.Count; oSegCounter++)
            {
                bool startIs = false;
                bool endIs = false;

                LineSegment tempLine = null;
                RadiusSegment tempRad = null;

                PointF thisStart = new PointF();
                PointF thisEnd = new PointF();

                #region Origional Segments
                if (oSegs[oSegCounter].SegmentType == SegmentTypes.Line)
                {
                    tempLine = (LineSegment)oSegs[oSegCounter];
                    thisStart = new PointF(tempLine.StartX, tempLine.StartY);
                    thisEnd = new PointF(tempLine.EndX, tempLine.EndY);
                }
                else
                {
                    tempRad = (RadiusSegment)oSegs[oSegCounter];
                    thisStart = new PointF(tempRad.CenterX + (float)(tempRad.Radius * Math.Cos(tempRad.StartAngle)),
                        tempRad.CenterY + (float)(tempRad.Radius * Math.Sin(tempRad.StartAngle)));
                    thisEnd = new PointF(tempRad.CenterX + (float)(tempRad.Radius * Math.Cos(tempRad.StartAngle + tempRad.EndAngle)),
                        tempRad.CenterY + (float)(tempRad.Radius * Math.Sin(tempRad.StartAngle + tempRad.EndAngle)));

                    // A sweep within 0.01 of 2π closes on itself, so the circle is recorded as
                    // having both ends met.
                    if ((TwoFloatsEqual(tempRad.EndAngle, 2.0f * (float)Math.PI, tol) == 0))
                    {
                        startIs = true;
                        endIs = true;
                        removeList.Add(oSegs[oSegCounter]);
                    }
                    else
                    {


                        // The loop condition ends the scan on reaching oSegCounter, so only
                        // segments listed before the current one are tried as partners for the
                        // join across angle 0.
                        for (int checker = 0; checker < oSegs.Count && checker != oSegCounter; checker++)
                        {
                            if (oSegs[checker].SegmentType == SegmentTypes.Radius)
                            {
                                RadiusSegment tempCheckRad = (RadiusSegment)oSegs[checker];
                                if (ComparePointF(new PointF(tempCheckRad.CenterX, tempCheckRad.CenterY), new PointF(tempRad.CenterX, tempRad.CenterY)) == 0
                                    && Math.Abs(tempCheckRad.Radius - tempRad.Radius) < tol)
                                {
                                    float tol2 = (float)(Math.PI / 360.0);
                                    float checkStart = tempCheckRad.StartAngle;
                                    float thisEn = tempRad.EndAngle + tempRad.StartAngle;
                                    // Join across angle 0: the other arc starts within π/360 of 0
                                    // or 2π, and this arc ends there. The merged arc starts where
                                    // this one starts and runs through 2π to the other's end. For
                                    // example, this arc at 5.5 with sweep 0.783 and the other at 0
                                    // with sweep 1.0 give start 5.5 and sweep 1.0 + 2π − 5.5 ≈
                                    // 1.783.
                                    if (Math.Abs(checkStart - 2 * Math.PI) < tol2 || checkStart < tol2)
                                    {
                                        if (Math.Abs(thisEn - 2 * Math.PI) < tol2 || thisEn < tol2)
                                        {
                                            RadiusSegment newRad = new RadiusSegment(tempCheckRad.Radius, tempCheckRad.CenterX, tempCheckRad.CenterY, tempRad.StartAngle, (float)(tempCheckRad.StartAngle + tempCheckRad.EndAngle + 2.0f * Math.PI - tempRad.StartAngle));
                                            oSegs.RemoveAt(oSegCounter);
                                            oSegs.RemoveAt(checker);
                                            oSegs.Add(newRad);
                                            startIs = true;
                                            // Both originals leave the list and the merged arc
                                            // goes to its end; the counters step back by the
                                            // number of removals at or before them.
                                            if (oSegCounter < checker)
                                            {
                                                oSegCounter--;
                                                checker -= 2;
                                                break;
                                            }
                                            else
                                            {
                                                checker--;
                                                oSegCounter -= 2;
                                                break;
                                            }


                                        }
                                    }

                                }
                            }
                        }
                    }


                }
                #endregion
                // A merged arc has startIs set, so the endpoint search below is skipped for it in
                // this pass.
                if (!startIs)
                {
                    for (int j = 0; j < tempList.Count; j++)
                    {

                        if (oSegCounter != j)
                        {
                            LineSegment tempLine2 = null;
                            RadiusSegment tempRad2 = null;

                            PointF check1;
                            PointF check2;

                            if (tempList[j].SegmentType == SegmentTypes.Line)
                            {
                                tempLine2 = (LineSegment)tempList[j];
                                check1 = new PointF(tempLine2.StartX, tempLine2.StartY);
                                check2 = new PointF(tempLine2.EndX, tempLine2.EndY);
                            }
                            else
                            {
                                tempRad2 = (RadiusSegment)tempList[j];
                                check1 = new PointF(tempRad2.CenterX + (float)(tempRad2.Radius * Math.Cos(tempRad2.StartAngle)),
                                    tempRad2.CenterY + (float)(tempRad2.Radius * Math.Sin(tempRad2.StartAngle)));
                                check2 = new PointF(tempRad2.CenterX + (float)(tempRad2.Radius * Math.Cos(tempRad2.StartAngle + tempRad2.EndAngle)),
                                    tempRad2.CenterY + (float)(tempRad2.Radius * Math.Sin(tempRad2.StartAngle + tempRad2.EndAngle)));
                            }


                            if (!startIs)
                            {
                                // The start may meet either end of another segment, and the same
                                // holds for the end; the two ends may be met by different
                                // segments. Once both are met, the segment is recorded and the
                                // search stops.
                                if ((TwoFloatsEqual(thisStart.X, check1.X, tol) == 0)
                                    && (TwoFloatsEqual(thisStart.Y, check1.Y, tol) == 0))
                                {
                                    startIs = true;

                                }
                                else
                                {
                                    if ((TwoFloatsEqual(thisStart.X, check2.X, tol) == 0)
                                        && (TwoFloatsEqual(thisStart.Y, check2.Y, tol) == 0))
                                    {
                                        startIs = true;

                                    }
                                }

                            }
                            if (!endIs)
                            {
                                if ((TwoFloatsEqual(thisEnd.X, check2.X, tol) == 0)
                                    && (TwoFloatsEqual(thisEnd.Y, check2.Y, tol) == 0))
                                {
                                    endIs = true;

                                }
                                else
                                {
                                    if ((TwoFloatsEqual(thisEnd.X, check1.X, tol) == 0)
                                        && (TwoFloatsEqual(thisEnd.Y, check1.Y, tol) == 0))
                                    {
                                        endIs = true;

                                    }
                                }
                            }
                            if (endIs && startIs)
                            {
                                removeList.Add(oSegs[oSegCounter]);
                                break;
                            }
                        }
                    }
                }
            }

            return removeList;
        }

        /// <summary>
        /// Returns 0 when the values are within fTol of each other, inclusive, and -1 otherwise, so
        /// callers test == 0. For example, 1.000 and 1.009 with a tolerance of 0.01 give 0.
        /// </summary>
        int TwoFloatsEqual(float fVal1, float fVal2, float fTol)
        {
            int returnVal = 0;
            if (Math.Abs(fVal1 - fVal2) > fTol)
            {
                returnVal = -1;
            }

            return returnVal;
        }

        /// <summary>
        /// Returns 0 when both coordinates differ by at most 0.001. Otherwise it returns 1 if X
        /// differs and -1 if only Y differs. It is a match test, not an ordering; every caller here
        /// only compares the result with 0.
        /// </summary>
        private int ComparePointF(System.Drawing.PointF point1, System.Drawing.PointF point2)
        {
            int result = 0;
            float tol = 0.001f;
            float xDif = Math.Abs(point1.X - point2.X);
            float yDif = Math.Abs(point1.Y - point2.Y);
            if (xDif <= tol && yDif <= tol)
                result = 0;
            else if (xDif > tol)
                result = 1;
            else
                result = -1;

            return result;
        }

        /// <summary>
        /// this routine combines segment edges that overlap (due butting gb's or due to limited radial bars bumping against each other)
        /// and takes the segment edges (line or radius) and combines them into one.
        /// </summary>
        /// <param name="oEnds"></param>
        /// <param name="oSegs"></param>
        /// <returns></returns>
        private SegmentList CombineEndSegments(SegmentList oEnds, SegmentList oSegs)
        {
            //Creating our various lists. 
            SegmentList zeroTouches = new SegmentList();
            SegmentList oneTouches = new SegmentList();
            SegmentList keptEnds = new SegmentList();
            //Here we are going through our end segment list and comparing with our keeper list.
            foreach (ISegment seg in oEnds)
            {
                // Counts the kept segments that share an endpoint with this end, within 0.001.
                // Each kept segment counts once even if both ends meet it, and counting stops at
                // two.
                int touchCount = 0;
                foreach (ISegment keptSeg in oSegs)
                {
                    PointF origStart = seg.GetStartPoint();
                    PointF origEnd = seg.GetEndPoint();
                    PointF newStart = keptSeg.GetStartPoint();
                    PointF newEnd = keptSeg.GetEndPoint();
                    //Counting how many times the end segment touches segments in our list.
                    if (ComparePointF(origStart, newStart) == 0 || ComparePointF(origStart, newEnd) == 0
                        || ComparePointF(origEnd, newStart) == 0 || ComparePointF(origEnd, newEnd) == 0)
                    {
                        touchCount++;
                        if (touchCount == 2)
                        {
                            break;
                        }
                    }
                }
                //if the end touches two segments, we put it into the kept list. If it touches one we
                //put it into the one touch list. And if it touches none, we put it into the zero touch list.
                if (touchCount == 2)
                {
                    keptEnds.Add(seg);
                }
                if (touchCount == 1)
                {
                    oneTouches.Add(seg);
                }
                if (touchCount == 0)
                {
                    zeroTouches.Add(seg);
                }
            }

            // Ends that touch nothing are merged with the zero touch ends they overlap.
            CombineZeroTouchSegments(ref zeroTouches);

            // One touch ends that touch or overlap each other go to the kept list.
            CombineOneTouchSegments(ref oneTouches, ref keptEnds);

            // Zero touch ends are merged with the one touch ends they touch or overlap.
            CombineOneTouchAndNoTouchSegments(ref zeroTouches, ref oneTouches, ref keptEnds);

            // Run a second time because CombineOneTouchAndNoTouchSegments appends its merged
            // segments to the one-touch list, and these also need pairing.
            CombineOneTouchSegments(ref oneTouches, ref keptEnds);

            // Add the remaining one touch ends to the kept list.
            foreach (ISegment seg in oneTouches)
            {
                keptEnds.Add(seg);
            }

            // Remove ends that are in the kept list twice.
            for (int i = 0; i < keptEnds.Count; i++)
            {
                int toBeRemoved = -1;
                // The loop condition stops at j == i, so each end is compared only with those
                // before it. A later copy finds the earlier one, which is removed, and i steps
                // back to match the shift. Lines and arcs match in either direction.
                for (int j = 0; j < keptEnds.Count && i != j; j++)
                {
                    if (keptEnds[i].SegmentType == keptEnds[j].SegmentType)
                    {
                        if (keptEnds[i].SegmentType == SegmentTypes.Line)
                        {
                            LineSegment oTempSeg = (LineSegment)keptEnds[i];
                            LineSegment nTempSeg = (LineSegment)keptEnds[j];
                            if ((ComparePointF(oTempSeg.GetStartPoint(), nTempSeg.GetStartPoint()) == 0 &&
                                ComparePointF(oTempSeg.GetEndPoint(), nTempSeg.GetEndPoint()) == 0) ||
                                (ComparePointF(oTempSeg.GetStartPoint(), nTempSeg.GetEndPoint()) == 0 &&
                                ComparePointF(oTempSeg.GetEndPoint(), nTempSeg.GetStartPoint()) == 0))
                            {
                                toBeRemoved = j;
                                break;
                            }
                        }
                        else
                        {
                            RadiusSegment oTemp = (RadiusSegment)keptEnds[i];
                            RadiusSegment nTemp = (RadiusSegment)keptEnds[j];
                            if ((ComparePointF(oTemp.GetStartPoint(), nTemp.GetStartPoint()) == 0 &&
                                ComparePointF(oTemp.GetEndPoint(), nTemp.GetEndPoint()) == 0) ||
                                (ComparePointF(oTemp.GetStartPoint(), nTemp.GetEndPoint()) == 0 &&
                                ComparePointF(oTemp.GetEndPoint(), nTemp.GetStartPoint()) == 0))
                            {
                                toBeRemoved = j;
                                break;
                            }
                        }
                    }
                }

                if (toBeRemoved >= 0)
                {
                    keptEnds.RemoveAt(toBeRemoved);
                    i--;
                }
            }

            return keptEnds;
        }

        /// <summary>
        /// Merges overlapping zero-touch ends in place, pairwise; for each i only earlier entries j
        /// are tried, since the loop condition ends at j == i. Two lines merge when an end of each
        /// lies on the other; arcs do the same with IsPointOnRadius. The merged segment is
        /// appended, so it is compared again later in the scan.
        /// </summary>
        private void CombineZeroTouchSegments(ref SegmentList oZeroTouches)
        {
            for (int i = 0; i < oZeroTouches.Count; i++)
            {
                for (int j = 0; j < oZeroTouches.Count && i != j; j++)
                {
                    if (oZeroTouches[i].SegmentType == SegmentTypes.Line && oZeroTouches[j].SegmentType == SegmentTypes.Line)
                    {
                        LineSegment oTemp = (LineSegment)oZeroTouches[i];
                        LineSegment nTemp = (LineSegment)oZeroTouches[j];
                        PointF start = new PointF();
                        PointF end = new PointF();

                        if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(oTemp.StartX, oTemp.StartY, oTemp.EndX, oTemp.EndY), new PointF(nTemp.StartX, nTemp.StartY), true))
                        {
                            // start becomes j's end that does not lie on i, and end becomes i's
                            // end that does not lie on j. For example, i (0,0)-(5,0) and j
                            // (3,0)-(8,0) give start (8,0) and end (0,0).
                            start = new PointF(nTemp.EndX, nTemp.EndY);
                        }
                        else if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(oTemp.StartX, oTemp.StartY, oTemp.EndX, oTemp.EndY), new PointF(nTemp.EndX, nTemp.EndY), true))
                        {
                            start = new PointF(nTemp.StartX, nTemp.StartY);
                        }
                        if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(nTemp.StartX, nTemp.StartY, nTemp.EndX, nTemp.EndY), new PointF(oTemp.StartX, oTemp.StartY), true))
                        {
                            end = new PointF(oTemp.EndX, oTemp.EndY);
                        }
                        else if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(nTemp.StartX, nTemp.StartY, nTemp.EndX, nTemp.EndY), new PointF(oTemp.EndX, oTemp.EndY), true))
                        {
                            end = new PointF(oTemp.StartX, oTemp.StartY);
                        }
                        // IsEmpty is true only for (0,0), so a far end exactly at the origin reads
                        // as not found and blocks the merge.
                        if (!start.IsEmpty && !end.IsEmpty)
                        {
                            LineSegment tempSeg = new LineSegment(start.X, start.Y, end.X, end.Y);
                            oZeroTouches.Add(tempSeg);
                            // Since j < i, i is removed first so j still names the right element.
                            // i then steps back by two because both removals sit at or before it,
                            // so after the outer i++ the scan resumes at the element that followed
                            // i.
                            if (i > j)
                            {
                                oZeroTouches.RemoveAt(i);
                                i -= 2;
                                oZeroTouches.RemoveAt(j);
                                j--;
                                break;
                            }
                            else
                            {
                                oZeroTouches.RemoveAt(j);
                                j -= 2;
                                oZeroTouches.RemoveAt(i);
                                i--;
                                break;
                            }
                        }
                    }
                    else if (oZeroTouches[i].SegmentType == SegmentTypes.Radius && oZeroTouches[j].SegmentType == SegmentTypes.Radius)
                    {
                        RadiusSegment oTemp = (RadiusSegment)oZeroTouches[i];
                        RadiusSegment nTemp = (RadiusSegment)oZeroTouches[j];
                        PointF start = new PointF();
                        PointF end = new PointF();

                        if (IsPointOnRadius(nTemp.GetStartPoint(), oTemp))
                        {
                            start = nTemp.GetEndPoint();
                        }
                        else if (IsPointOnRadius(nTemp.GetEndPoint(), oTemp))
                        {
                            start = nTemp.GetStartPoint();
                        }
                        if (IsPointOnRadius(oTemp.GetStartPoint(), nTemp))
                        {
                            end = oTemp.GetEndPoint();
                        }
                        else if (IsPointOnRadius(oTemp.GetEndPoint(), nTemp))
                        {
                            end = oTemp.GetStartPoint();
                        }
                        if (!start.IsEmpty && !end.IsEmpty)
                        {
                            float ang1;
                            float ang2;
                            float newSweep = 0;
                            // The merged arc spans the two far ends by angle. It starts at the
                            // smaller angle, compared at four decimals, and sweeps to the larger.
                            // A sweep over π is taken the other way round instead. For example,
                            // ends at 0.2 and 6.0 give start 0.2 and sweep 5.8 − 2π ≈ −0.48, the
                            // short arc across angle 0.
                            ang1 = GetAnAngle(new PointF(oTemp.CenterX, oTemp.CenterY), start);
                            ang2 = GetAnAngle(new PointF(oTemp.CenterX, oTemp.CenterY), end);
                            float newStart2;
                            if (Math.Round(ang1, 4) > Math.Round(ang2, 4))
                            {

                                newStart2 = ang2;
                                newSweep = (ang1 - ang2);

                            }
                            else
                            {

                                newStart2 = ang1;
                                newSweep = (ang2 - ang1);

                            }

                            if (newSweep > Math.PI)
                            {
                                newSweep -= (float)(2.0f * Math.PI);
                            }
                            RadiusSegment newSeg = new RadiusSegment(oTemp.Radius, oTemp.CenterX, oTemp.CenterY, newStart2, newSweep);
                            oZeroTouches.Add(newSeg);
                            if (i > j)
                            {
                                oZeroTouches.RemoveAt(i);
                                i -= 2;
                                oZeroTouches.RemoveAt(j);
                                j--;
                                break;
                            }
                            else
                            {
                                oZeroTouches.RemoveAt(j);
                                j -= 2;
                                oZeroTouches.RemoveAt(i);
                                i--;
                                break;
                            }
                        }
                    }
                }
            }
        }


        /// <summary>
        /// Pairs each zero-touch end with the one-touch ends. A shared endpoint sends both to the
        /// kept list. Overlapping lines or arcs are merged as in CombineZeroTouchSegments, but the
        /// merged piece goes back into the one-touch list. Both originals are then removed. i steps
        /// back and the inner loop ends, so the element that moved into slot i is taken next.
        /// </summary>
        private void CombineOneTouchAndNoTouchSegments(ref SegmentList oZeroTouches, ref SegmentList oOneTouches, ref SegmentList oKeptEnds)
        {
            for (int i = 0; i < oZeroTouches.Count; i++)
            {
                for (int j = 0; j < oOneTouches.Count; j++)
                {
                    PointF oldStart = oZeroTouches[i].GetStartPoint();
                    PointF oldEnd = oZeroTouches[i].GetEndPoint();
                    PointF newStart = oOneTouches[j].GetStartPoint();
                    PointF newEnd = oOneTouches[j].GetEndPoint();
                    // A shared endpoint within 0.001 ends the search for this zero-touch end, so
                    // each one is paired at most once.
                    if (ComparePointF(oldStart, newStart) == 0 || ComparePointF(oldStart, newEnd) == 0 ||
                        ComparePointF(oldEnd, newStart) == 0 || ComparePointF(oldEnd, newEnd) == 0)
                    {
                        oKeptEnds.Add(oZeroTouches[i]);
                        oKeptEnds.Add(oOneTouches[j]);
                        oZeroTouches.RemoveAt(i);
                        i--;
                        oOneTouches.RemoveAt(j);
                        j--;
                        break;
                    }

                    // The overlap merge is reached only when no endpoint is shared; mixed line and
                    // arc pairs are skipped.
                    if (oZeroTouches[i].SegmentType == SegmentTypes.Line && oOneTouches[j].SegmentType == SegmentTypes.Line)
                    {
                        LineSegment oTemp = (LineSegment)oZeroTouches[i];
                        LineSegment nTemp = (LineSegment)oOneTouches[j];
                        PointF start = new PointF();
                        PointF end = new PointF();

                        if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(oTemp.StartX, oTemp.StartY, oTemp.EndX, oTemp.EndY), new PointF(nTemp.StartX, nTemp.StartY), true))
                        {
                            start = new PointF(nTemp.EndX, nTemp.EndY);
                        }
                        else if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(oTemp.StartX, oTemp.StartY, oTemp.EndX, oTemp.EndY), new PointF(nTemp.EndX, nTemp.EndY), true))
                        {
                            start = new PointF(nTemp.StartX, nTemp.StartY);
                        }
                        if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(nTemp.StartX, nTemp.StartY, nTemp.EndX, nTemp.EndY), new PointF(oTemp.StartX, oTemp.StartY), true))
                        {
                            end = new PointF(oTemp.EndX, oTemp.EndY);
                        }
                        else if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(nTemp.StartX, nTemp.StartY, nTemp.EndX, nTemp.EndY), new PointF(oTemp.EndX, oTemp.EndY), true))
                        {
                            end = new PointF(oTemp.StartX, oTemp.StartY);
                        }
                        if (!start.IsEmpty && !end.IsEmpty)
                        {

                            LineSegment tempSeg = new LineSegment(start.X, start.Y, end.X, end.Y);
                            oOneTouches.Add(tempSeg);
                            oZeroTouches.RemoveAt(i);
                            i--;
                            oOneTouches.RemoveAt(j);
                            j--;
                            break;
                        }

                    }
                    else if (oZeroTouches[i].SegmentType == SegmentTypes.Radius && oOneTouches[j].SegmentType == SegmentTypes.Radius)
                    {
                        RadiusSegment oTemp = (RadiusSegment)oZeroTouches[i];
                        RadiusSegment nTemp = (RadiusSegment)oOneTouches[j];
                        PointF start = new PointF();
                        PointF end = new PointF();

                        if (IsPointOnRadius(nTemp.GetStartPoint(), oTemp))
                        {
                            start = nTemp.GetEndPoint();
                        }
                        else if (IsPointOnRadius(nTemp.GetEndPoint(), oTemp))
                        {
                            start = nTemp.GetStartPoint();
                        }

                        if (IsPointOnRadius(oTemp.GetStartPoint(), nTemp))
                        {
                            end = oTemp.GetEndPoint();
                        }
                        else if (IsPointOnRadius(oTemp.GetEndPoint(), nTemp))
                        {
                            end = oTemp.GetStartPoint();
                        }

                        if (!start.IsEmpty && !end.IsEmpty)
                        {
                            float ang1;
                            float ang2;
                            float newSweep = 0;
                            ang1 = GetAnAngle(new PointF(oTemp.CenterX, oTemp.CenterY), start);
                            ang2 = GetAnAngle(new PointF(oTemp.CenterX, oTemp.CenterY), end);
                            float newStart2;
                            if (Math.Round(ang1, 4) > Math.Round(ang2, 4))
                            {

                                newStart2 = ang2;
                                newSweep = (ang1 - ang2);

                            }
                            else
                            {

                                newStart2 = ang1;
                                newSweep = (ang2 - ang1);

                            }
                            if (newSweep > Math.PI)
                            {
                                newSweep -= (float)(2.0f * Math.PI);
                            }
                            RadiusSegment newSeg = new RadiusSegment(oTemp.Radius, oTemp.CenterX, oTemp.CenterY, newStart2, newSweep);
                            oOneTouches.Add(newSeg);
                            oZeroTouches.RemoveAt(i);
                            i--;
                            oOneTouches.RemoveAt(j);
                            j--;
                            break;

                        }

                    }

                }
            }

        }

        /// <summary>
        /// Pairs one-touch ends with earlier one-touch ends, since the loop condition stops at j ==
        /// i. Two that share an endpoint are both kept unchanged. Two overlapping lines or arcs are
        /// merged into one kept segment. A line and an arc that cross are both kept. Paired ends
        /// are removed, and unpaired ones stay for the caller.
        /// </summary>
        private void CombineOneTouchSegments(ref SegmentList oOneTouches, ref SegmentList oKeptEnds)
        {
            for (int i = 0; i < oOneTouches.Count; i++)
            {
                for (int j = 0; j < oOneTouches.Count && i != j; j++)
                {
                    PointF oldStart = oOneTouches[i].GetStartPoint();
                    PointF oldEnd = oOneTouches[i].GetEndPoint();
                    PointF newStart = oOneTouches[j].GetStartPoint();
                    PointF newEnd = oOneTouches[j].GetEndPoint();

                    PointF possIntersected = new PointF();
                    if (ComparePointF(oldStart, newStart) == 0 || ComparePointF(oldStart, newEnd) == 0 ||
                        ComparePointF(oldEnd, newStart) == 0 || ComparePointF(oldEnd, newEnd) == 0)
                    {

                        // Touching ends move to the kept list as they are; the counters step back
                        // in the same way as in CombineZeroTouchSegments.
                        oKeptEnds.Add(oOneTouches[i]);
                        oKeptEnds.Add(oOneTouches[j]);
                        if (i > j)
                        {
                            oOneTouches.RemoveAt(i);
                            i -= 2;
                            oOneTouches.RemoveAt(j);
                            j--;
                            break;
                        }
                        else
                        {
                            oOneTouches.RemoveAt(j);
                            j -= 2;
                            oOneTouches.RemoveAt(i);
                            i--;
                            break;
                        }


                    }

                    // Reached only when the ends share no endpoint. Same-type pairs go to the
                    // overlap merges, so the crossing test at the end of the chain applies only to
                    // a line paired with an arc.
                    if (oOneTouches[i].SegmentType == SegmentTypes.Line && oOneTouches[j].SegmentType == SegmentTypes.Line)
                    {
                        LineSegment oTemp = (LineSegment)oOneTouches[i];
                        LineSegment nTemp = (LineSegment)oOneTouches[j];
                        PointF start = new PointF();
                        PointF end = new PointF();

                        if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(oTemp.StartX, oTemp.StartY, oTemp.EndX, oTemp.EndY), new PointF(nTemp.StartX, nTemp.StartY), true))
                        {
                            start = new PointF(nTemp.EndX, nTemp.EndY);
                        }
                        else if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(oTemp.StartX, oTemp.StartY, oTemp.EndX, oTemp.EndY), new PointF(nTemp.EndX, nTemp.EndY), true))
                        {
                            start = new PointF(nTemp.StartX, nTemp.StartY);
                        }
                        if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(nTemp.StartX, nTemp.StartY, nTemp.EndX, nTemp.EndY), new PointF(oTemp.StartX, oTemp.StartY), true))
                        {
                            end = new PointF(oTemp.EndX, oTemp.EndY);
                        }
                        else if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(nTemp.StartX, nTemp.StartY, nTemp.EndX, nTemp.EndY), new PointF(oTemp.EndX, oTemp.EndY), true))
                        {
                            end = new PointF(oTemp.StartX, oTemp.StartY);
                        }
                        if (!start.IsEmpty && !end.IsEmpty)
                        {
                            LineSegment tempSeg = new LineSegment(start.X, start.Y, end.X, end.Y);
                            oKeptEnds.Add(tempSeg);
                            if (i > j)
                            {
                                oOneTouches.RemoveAt(i);
                                i -= 2;
                                oOneTouches.RemoveAt(j);
                                j--;
                                break;
                            }
                            else
                            {
                                oOneTouches.RemoveAt(j);
                                j -= 2;
                                oOneTouches.RemoveAt(i);
                                i--;
                                break;
                            }

                        }

                    }
                    else if (oOneTouches[i].SegmentType == SegmentTypes.Radius && oOneTouches[j].SegmentType == SegmentTypes.Radius)
                    {
                        RadiusSegment oTemp = (RadiusSegment)oOneTouches[i];
                        RadiusSegment nTemp = (RadiusSegment)oOneTouches[j];

                        PointF start = new PointF();
                        PointF end = new PointF();

                        if (IsPointOnRadius(nTemp.GetStartPoint(), oTemp))
                        {
                            start = nTemp.GetEndPoint();
                        }
                        else if (IsPointOnRadius(nTemp.GetEndPoint(), oTemp))
                        {
                            start = nTemp.GetStartPoint();
                        }

                        if (IsPointOnRadius(oTemp.GetStartPoint(), nTemp))
                        {
                            end = oTemp.GetEndPoint();
                        }
                        else if (IsPointOnRadius(oTemp.GetEndPoint(), nTemp))
                        {
                            end = oTemp.GetStartPoint();
                        }

                        if (!start.IsEmpty && !end.IsEmpty)
                        {
                            float ang1;
                            float ang2;
                            float newSweep = 0;
                            ang1 = GetAnAngle(new PointF(oTemp.CenterX, oTemp.CenterY), start);
                            ang2 = GetAnAngle(new PointF(oTemp.CenterX, oTemp.CenterY), end);
                            float newStart2;
                            if (Math.Round(ang1, 4) > Math.Round(ang2, 4))
                            {

                                newStart2 = ang2;
                                newSweep = (ang1 - ang2);

                            }
                            else
                            {

                                newStart2 = ang1;
                                newSweep = (ang2 - ang1);

                            }
                            if (newSweep > Math.PI)
                            {
                                newSweep -= (float)(2.0f * Math.PI);
                            }
                            RadiusSegment newSeg = new RadiusSegment(oTemp.Radius, oTemp.CenterX, oTemp.CenterY, newStart2, newSweep);
                            oKeptEnds.Add(newSeg);
                            if (i > j)
                            {
                                oOneTouches.RemoveAt(i);
                                i -= 2;
                                oOneTouches.RemoveAt(j);
                                j--;
                                break;
                            }
                            else
                            {
                                oOneTouches.RemoveAt(j);
                                j -= 2;
                                oOneTouches.RemoveAt(i);
                                i--;
                                break;
                            }

                        }

                    }
                    else if (FindIntersectionPoint(ref possIntersected, oOneTouches[j], oOneTouches[i]))
                    {
                        if (oOneTouches[i].SegmentType != oOneTouches[j].SegmentType)
                        {
                            oKeptEnds.Add(oOneTouches[i]);
                            oKeptEnds.Add(oOneTouches[j]);
                            if (i > j)
                            {
                                oOneTouches.RemoveAt(i);
                                i -= 2;
                                oOneTouches.RemoveAt(j);
                                j--;
                                break;
                            }
                            else
                            {
                                oOneTouches.RemoveAt(j);
                                j -= 2;
                                oOneTouches.RemoveAt(i);
                                i--;
                                break;
                            }
                        }
                    }

                }
            }
        }

        /*
         * Combines end segments that touch or overlap other end segments and keeps the
         * remaining ends that touch two of the kept segments.
         * */
        private SegmentList CleanupEndSegments(SegmentList oEnds, SegmentList oSegs)
        {
            // tempList collects the result. First come ends that touch, cross or overlap another
            // end, with overlapping pairs merged into one segment. Then come leftover ends that
            // share an endpoint with exactly two kept segments. oEnds is left unchanged; its copy
            // doneList is consumed.
            SegmentList tempList = new SegmentList();

            SegmentList doneList = new SegmentList();

            foreach (ISegment seg in oEnds)
            {
                doneList.Add(seg);
            }



            for (int i = 0; i < doneList.Count; i++)
            {
                for (int j = 0; j < doneList.Count; j++)
                {
                    if (i != j)
                    {
                        PointF start1 = doneList[i].GetStartPoint();
                        PointF end1 = doneList[i].GetEndPoint();
                        PointF start2 = doneList[j].GetStartPoint();
                        PointF end2 = doneList[j].GetEndPoint();
                        PointF intPoint = new PointF();



                        // Ends that touch or cross each other both move to the result unchanged;
                        // the overlap merge is tried only when neither happens.
                        if (ComparePointF(start1, start2) == 0 || ComparePointF(start1, end2) == 0 ||
                            ComparePointF(end1, start2) == 0 || ComparePointF(end1, end2) == 0 ||
                                FindIntersectionPoint(ref intPoint, doneList[j], doneList[i]))
                        {
                            tempList.Add(doneList[i]);
                            tempList.Add(doneList[j]);
                            if (i > j)
                            {
                                doneList.RemoveAt(i);
                                i -= 2;
                                doneList.RemoveAt(j);
                                j--;
                                break;
                            }
                            else
                            {
                                doneList.RemoveAt(j);
                                j -= 2;
                                doneList.RemoveAt(i);
                                i--;
                                break;
                            }

                        }
                        else
                        {
                            // Overlapping lines merge into one line running between their far
                            // ends, in the same way as CombineZeroTouchSegments.
                            if (doneList[i].SegmentType == SegmentTypes.Line && doneList[j].SegmentType == SegmentTypes.Line)
                            {
                                LineSegment oTemp = (LineSegment)doneList[i];
                                LineSegment nTemp = (LineSegment)doneList[j];

                                PointF st = new PointF();
                                PointF en = new PointF();
                                if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(oTemp.StartX, oTemp.StartY, oTemp.EndX, oTemp.EndY), new PointF(nTemp.StartX, nTemp.StartY), true))
                                {
                                    st = new PointF(nTemp.EndX, nTemp.EndY);
                                }
                                else if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(oTemp.StartX, oTemp.StartY, oTemp.EndX, oTemp.EndY), new PointF(nTemp.EndX, nTemp.EndY), true))
                                {
                                    st = new PointF(nTemp.StartX, nTemp.StartY);
                                }
                                if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(nTemp.StartX, nTemp.StartY, nTemp.EndX, nTemp.EndY), new PointF(oTemp.StartX, oTemp.StartY), true))
                                {
                                    en = new PointF(oTemp.EndX, oTemp.EndY);
                                }
                                else if (ZALDETIA.CommonLibrary.Geometry.IsPointOnLine(new ZALDETIA.CommonLibrary.Geometry.Line(nTemp.StartX, nTemp.StartY, nTemp.EndX, nTemp.EndY), new PointF(oTemp.EndX, oTemp.EndY), true))
                                {
                                    en = new PointF(oTemp.StartX, oTemp.StartY);
                                }
                                if (!st.IsEmpty && !en.IsEmpty)
                                {
                                    LineSegment addMe = new LineSegment(st.X, st.Y, en.X, en.Y);
                                    tempList.Add(addMe);
                                    if (i > j)
                                    {
                                        doneList.RemoveAt(i);
                                        i -= 2;
                                        doneList.RemoveAt(j);
                                        j--;
                                        break;
                                    }
                                    else
                                    {
                                        doneList.RemoveAt(j);
                                        j -= 2;
                                        doneList.RemoveAt(i);
                                        i--;
                                        break;
                                    }

                                }

                            }
                            else if (doneList[i].SegmentType == SegmentTypes.Radius && doneList[j].SegmentType == SegmentTypes.Radius)
                            {
                                RadiusSegment oTemp = (RadiusSegment)doneList[i];
                                RadiusSegment nTemp = (RadiusSegment)doneList[j];
                                PointF st = new PointF();
                                PointF en = new PointF();

                                if (IsPointOnRadius(nTemp.GetStartPoint(), oTemp))
                                {
                                    st = nTemp.GetEndPoint();
                                }
                                else if (IsPointOnRadius(nTemp.GetEndPoint(), oTemp))
                                {
                                    st = nTemp.GetStartPoint();
                                }
                                if (IsPointOnRadius(oTemp.GetStartPoint(), nTemp))
                                {
                                    en = oTemp.GetEndPoint();
                                }
                                else if (IsPointOnRadius(oTemp.GetEndPoint(), nTemp))
                                {
                                    en = oTemp.GetStartPoint();
                                }
                                if (!st.IsEmpty && !en.IsEmpty)
                                {
                                    float ang1;
                                    float ang2;
                                    float newSweep = 0;
                                    ang1 = GetAnAngle(new PointF(oTemp.CenterX, oTemp.CenterY), st);
                                    ang2 = GetAnAngle(new PointF(oTemp.CenterX, oTemp.CenterY), en);
                                    float newStart2;
                                    if (Math.Round(ang1, 4) > Math.Round(ang2, 4))
                                    {

                                        newStart2 = ang2;
                                        newSweep = (ang1 - ang2);

                                    }
                                    else
                                    {

                                        newStart2 = ang1;
                                        newSweep = (ang2 - ang1);

                                    }
                                    if (newSweep > Math.PI)
                                    {
                                        newSweep -= (float)(2.0f * Math.PI);
                                    }
                                    RadiusSegment newSeg = new RadiusSegment(oTemp.Radius, oTemp.CenterX, oTemp.CenterY, newStart2, newSweep);
                                    tempList.Add(newSeg);
                                    if (i > j)
                                    {
                                        doneList.RemoveAt(i);
                                        i -= 2;
                                        doneList.RemoveAt(j);
                                        j--;
                                        break;
                                    }
                                    else
                                    {
                                        doneList.RemoveAt(j);
                                        j -= 2;
                                        doneList.RemoveAt(i);
                                        i--;
                                        break;
                                    }

                                }

                            }
                        }
                    }
                }
            }

            foreach (ISegment nSeg in doneList)
            {
                int counter = 0;
                foreach (ISegment oSeg in oSegs)
                {
                    PointF oss = nSeg.GetStartPoint();
                    PointF oes = nSeg.GetEndPoint();

                    PointF nss = oSeg.GetStartPoint();
                    PointF nes = oSeg.GetEndPoint();

                    if (ComparePointF(oss, nss) == 0 || ComparePointF(oss, nes) == 0 ||
                        ComparePointF(oes, nss) == 0 || ComparePointF(oes, nes) == 0)
                    {
                        counter++;
                    }
                }
                // Exactly two: a leftover end meeting one, three or more kept segments is left
                // out. Each kept segment counts once, however many of its ends match.
                if (counter == 2)
                {
                    tempList.Add(nSeg);
                }
            }

            return tempList;
        }

        /// <summary>
        /// Sorts the points in place along seg. Lines are sorted by straight-line distance from
        /// oStart. Arcs are sorted by angle around the center, ascending for a positive sweep and
        /// descending otherwise, and oStart is not used for them. Ascending is ignored in both
        /// cases.
        /// </summary>
        private void SortIntersections(ref List<PointF> oAllInts, PointF oStart, ISegment seg, bool Ascending)
        {

            int result = 0;
            if (seg.SegmentType == SegmentTypes.Line)
            {
                oAllInts.Sort((point0, point1) => {
                    result = ZALDETIA.CommonLibrary.Geometry.CompareFloat(ZALDETIA.CommonLibrary.Geometry.Distance(oStart, point0), ZALDETIA.CommonLibrary.Geometry.Distance(oStart, point1));
                    return result;
                });
            }
            else
            {
                RadiusSegment oRS = (RadiusSegment)seg;
                float angle0, angle1;
                oAllInts.Sort((point1, point2) => {
                    angle0 = Math.Abs(GetAnAngle(new PointF(oRS.CenterX, oRS.CenterY), point1));
                    angle1 = Math.Abs(GetAnAngle(new PointF(oRS.CenterX, oRS.CenterY), point2));

                    // On an arc that is not a closed circle, two angles more than π apart are
                    // taken to straddle angle 0, and the smaller is raised by 2π. For example, an
                    // arc from 5.5 sweeping +1.5 with hits at 6.0 and 0.3: 0.3 becomes 6.58, so
                    // 6.0 sorts first.
                    if (Math.Abs(angle0 - angle1) > Math.PI && (Math.Round(oRS.EndAngle, 2) != Math.Round(2.0 * Math.PI, 2)))
                    {
                        // One angle becomes much larger then the other... Fix...
                        if (angle0 > Math.PI && angle1 < Math.PI)
                        {
                            angle1 += (float)(2.0 * Math.PI);
                        }
                        else
                        {
                            angle0 += (float)(2.0 * Math.PI);
                        }
                    }

                    if (oRS.EndAngle > 0)
                    {
                        result = angle0.CompareTo(angle1);
                    }
                    else
                    {
                        result = angle1.CompareTo(angle0);
                    }
                    return result;
                });
            }

        }

        // Sort radius edges in the direction of the radius
        private void SortRadiusIntersectionPairs(ref List<IntersectPair> oPairs, bool Ascending, RadiusSegment oRS)
        {
            int result = 0;

            float angle0, angle1;
            
            // Same angular ordering as SortIntersections, applied to each pair's first point;
            // Ascending is not used.
            oPairs.Sort((pair1, pair2) => {
                angle0 = Math.Abs(GetAnAngle(new PointF(oRS.CenterX, oRS.CenterY), pair1.FirstPoint));
                angle1 = Math.Abs(GetAnAngle(new PointF(oRS.CenterX, oRS.CenterY), pair2.FirstPoint));


                if (Math.Abs(angle0 - angle1) > Math.PI && (Math.Round(oRS.EndAngle, 2) != Math.Round(2.0 * Math.PI, 2)))
                {
                    if (angle0 > Math.PI && angle1 < Math.PI)
                    {
                        angle1 += (float)(2.0 * Math.PI);
                    }
                    else
                    {
                        angle0 += (float)(2.0 * Math.PI);

                    }

                }


                if (oRS.EndAngle > 0)
                {

                    result = angle0.CompareTo(angle1);
                }
                else
                {
                    result = angle1.CompareTo(angle0);
                }
                return result;
            });
        }

        // Sort line edges in ascending order
        private void SortLineIntersectionPairs(ref List<IntersectPair> oPairs, bool Ascending)
        {
            int result = 0;
            // Pairs are ordered by the distance from their first point to their own recorded
            // segment start; with Ascending false, the list is left as it is.
            if (Ascending)
            {
                oPairs.Sort((pair1, pair2) => {
                    result = ZALDETIA.CommonLibrary.Geometry.CompareFloat(ZALDETIA.CommonLibrary.Geometry.Distance(pair1.FirstPoint, pair1.SegmentStartPoint), ZALDETIA.CommonLibrary.Geometry.Distance(pair2.FirstPoint, pair2.SegmentStartPoint));
                    return result;
                });
            }
        }

        /// <summary>
        /// Dispatches by segment type; for lines the ascending sort is always requested, whatever
        /// Ascending holds.
        /// </summary>
        private void SortIntersectionPairs(ref List<IntersectPair> oPairs, bool Ascending, ISegment seg)
        {
            if (seg.SegmentType == SegmentTypes.Line)
            {
                SortLineIntersectionPairs(ref oPairs, true);
            }
            else
            {
                SortRadiusIntersectionPairs(ref oPairs, Ascending, (RadiusSegment)seg);
            }
        }

        /// <summary>
        /// Turns the sorted hits of one segment against one bar into IntersectPairs and appends
        /// them to oIntPairs. A pair with two points marks a stretch to cut; a pair with a zeroed
        /// second point holds one hit. Every pair records oStart and the bar's full segment list.
        /// Zero hits, or more than four, add nothing.
        /// </summary>
        private void PairIntersections(List<PointF> oSegIntersections, ref List<IntersectPair> oIntPairs, ISegment seg, PointF oStart, SegmentList sideSegs, SegmentList barSegs)
        {
            int pntIndex = 0;
            IntersectPair pair1 = null;
            IntersectPair pair2 = null;
            PointF int1 = new PointF();
            PointF int2 = new PointF();
            PointF int3 = new PointF();
            PointF int4 = new PointF();

            if (oSegIntersections != null)
            {
                if (oSegIntersections.Count == 1)
                {
                    // A single hit becomes a pair whose second point is left at zero.
                    int1.X = oSegIntersections[pntIndex].X;
                    int1.Y = oSegIntersections[pntIndex].Y;
                    pair1 = new IntersectPair(int1.X, int1.Y, 0, 0, oStart.X, oStart.Y, barSegs);
                    oIntPairs.Add(pair1);
                }
                else if (oSegIntersections.Count == 2)
                {
                    // Two hits on the same side segment of the bar are kept as two one-point
                    // pairs. Two hits on different sides form one span, as when a line enters the
                    // bar through one side and leaves through another.
                    bool twoOnSamebar = false;
                    bool oneTouchSeg = false;
                    RadiusSegment tempRad = null;
                    LineSegment tempLine = null;
                    int1.X = oSegIntersections[pntIndex].X;
                    int1.Y = oSegIntersections[pntIndex].Y;
                    pntIndex++;
                    int2.X = oSegIntersections[pntIndex].X;
                    int2.Y = oSegIntersections[pntIndex].Y;
                    foreach (ISegment fSeg in sideSegs)
                    {
                        twoOnSamebar = false;
                        oneTouchSeg = false;
                        tempRad = null;
                        tempLine = null;
                        if (fSeg.SegmentType == SegmentTypes.Radius)
                        {
                            tempRad = (RadiusSegment)fSeg;
                        }
                        else
                        {
                            tempLine = (LineSegment)fSeg;
                        }
                        if (tempLine != null)
                        {
                            if (IsPointOnLine(int1, tempLine))
                            {
                                oneTouchSeg = true;
                            }
                            if (oneTouchSeg)
                            {
                                if (IsPointOnLine(int2, tempLine))
                                {
                                    twoOnSamebar = true;
                                    break;
                                }
                            }
                        }
                        else
                        {
                            if (IsPointOnRadius(int1, tempRad))
                            {
                                oneTouchSeg = true;
                            }
                            if (oneTouchSeg)
                            {
                                if (IsPointOnRadius(int2, tempRad))
                                {
                                    twoOnSamebar = true;
                                    break;
                                }
                            }

                        }
                    }
                    // A bar with a single body segment always yields one span, even when both hits
                    // lie on that segment.
                    if (twoOnSamebar && sideSegs.Count > 1)
                    {
                        pair1 = new IntersectPair(int1.X, int1.Y, 0, 0, oStart.X, oStart.Y, barSegs);
                        pair2 = new IntersectPair(int2.X, int2.Y, 0, 0, oStart.X, oStart.Y, barSegs);
                        oIntPairs.Add(pair1);
                        oIntPairs.Add(pair2);
                    }
                    else
                    {
                        pair1 = new IntersectPair(int1.X, int1.Y, int2.X, int2.Y, oStart.X, oStart.Y, barSegs);
                        oIntPairs.Add(pair1);
                    }


                }
                else if (oSegIntersections.Count == 3)
                {
                    int1.X = oSegIntersections[pntIndex].X;
                    int1.Y = oSegIntersections[pntIndex].Y;
                    pntIndex++;
                    int2.X = oSegIntersections[pntIndex].X;
                    int2.Y = oSegIntersections[pntIndex].Y;
                    pntIndex++;
                    int3.X = oSegIntersections[pntIndex].X;
                    int3.Y = oSegIntersections[pntIndex].Y;

                    float dbDist1 = 0;
                    float dbDist2 = 0;

                    dbDist1 = ZALDETIA.CommonLibrary.Geometry.Distance(int1, int2);
                    dbDist2 = ZALDETIA.CommonLibrary.Geometry.Distance(int2, int3);

                    // Three hits: the larger gap separates a lone hit from a span. Gaps of 5 (hits
                    // 1–2) and 1 (hits 2–3) leave hit 1 alone and pair hits 2 and 3; equal gaps
                    // pair hits 1 and 2.
                    if (dbDist1 > dbDist2)
                    {
                        pair1 = new IntersectPair(int1.X, int1.Y, 0, 0, oStart.X, oStart.Y, barSegs);
                        pair2 = new IntersectPair(int2.X, int2.Y, int3.X, int3.Y, oStart.X, oStart.Y, barSegs);
                    }
                    else
                    {
                        pair1 = new IntersectPair(int1.X, int1.Y, int2.X, int2.Y, oStart.X, oStart.Y, barSegs);
                        pair2 = new IntersectPair(int3.X, int3.Y, 0, 0, oStart.X, oStart.Y, barSegs);
                    }
                    oIntPairs.Add(pair1);
                    oIntPairs.Add(pair2);

                }
                else if (oSegIntersections.Count == 4)
                {
                    int1.X = oSegIntersections[pntIndex].X;
                    int1.Y = oSegIntersections[pntIndex].Y;
                    pntIndex++;
                    int2.X = oSegIntersections[pntIndex].X;
                    int2.Y = oSegIntersections[pntIndex].Y;
                    pntIndex++;
                    int3.X = oSegIntersections[pntIndex].X;
                    int3.Y = oSegIntersections[pntIndex].Y;
                    pntIndex++;
                    int4.X = oSegIntersections[pntIndex].X;
                    int4.Y = oSegIntersections[pntIndex].Y;

                    float dbDist1 = 0;
                    float dbDist2 = 0;
                    float dbDist3 = 0;

                    dbDist1 = (float)(Math.Sqrt(Math.Pow(int1.X - int2.X, 2) + Math.Pow(int1.Y - int2.Y, 2)));
                    dbDist2 = (float)(Math.Sqrt(Math.Pow(int1.X - int3.X, 2) + Math.Pow(int1.Y - int3.Y, 2)));
                    dbDist3 = (float)(Math.Sqrt(Math.Pow(int1.X - int4.X, 2) + Math.Pow(int1.Y - int4.Y, 2)));

                    // The point nearest int1 closes the first span, and the other two make the
                    // second. On a tie the earlier pairing is taken.
                    if (dbDist1 <= dbDist2 && dbDist1 <= dbDist3)
                    {
                        pair1 = new IntersectPair(int1.X, int1.Y, int2.X, int2.Y, oStart.X, oStart.Y, barSegs);
                        pair2 = new IntersectPair(int3.X, int3.Y, int4.X, int4.Y, oStart.X, oStart.Y, barSegs);
                    }
                    else if (dbDist2 < dbDist1 && dbDist2 <= dbDist3)
                    {
                        pair1 = new IntersectPair(int1.X, int1.Y, int3.X, int3.Y, oStart.X, oStart.Y, barSegs);
                        pair2 = new IntersectPair(int2.X, int2.Y, int4.X, int4.Y, oStart.X, oStart.Y, barSegs);

                    }
                    else if (dbDist3 < dbDist2 && dbDist3 < dbDist1)
                    {
                        pair1 = new IntersectPair(int1.X, int1.Y, int4.X, int4.Y, oStart.X, oStart.Y, barSegs);
                        pair2 = new IntersectPair(int2.X, int2.Y, int3.X, int3.Y, oStart.X, oStart.Y, barSegs);

                    }

                    oIntPairs.Add(pair1);
                    oIntPairs.Add(pair2);

                }
            }
        }

        /// <summary>
        /// Appends every crossing of oSegment with each segment of oSegs; the list is not cleared
        /// first. FindIntersectionPoint returns one point per call, so when an arc is involved the
        /// call is repeated with one segment reversed to catch a second crossing.
        /// </summary>
        private void FindSegmentIntersections(ref List<PointF> oSegIntersections, ISegment oSegment,
                                                                SegmentList oSegs)
        {
            PointF intPnt = new PointF();
            int oSegCount = 0;
            
            // Two points closer than 0.0001 in both coordinates count as the same crossing.
            const float tol = (float)0.0001;

            ISegment pSegment = oSegment;
            foreach (ISegment sideSeg in oSegs)
            {
                pSegment = oSegment;
                ISegment newseg = sideSeg;

                // if the original segment is just about
                // a closed circle we should swap
                // the two segements for the 
                // intersection so we get
                // better points

                if (oSegment.SegmentType == SegmentTypes.Radius &&
                    Math.Abs(Math.Abs(((RadiusSegment)pSegment).EndAngle) - (float)(2 * Math.PI)) < Math.PI / 180.0)
                {
                    // swap
                    ISegment tempSeg = pSegment;
                    pSegment = newseg;
                    newseg = tempSeg;
                }

                if (FindIntersectionPoint(ref intPnt, pSegment, newseg))
                {
                    oSegIntersections.Add(intPnt);
                    // Index of the crossing just added, against which the reversed attempt is
                    // compared.
                    oSegCount = oSegIntersections.Count - 1;

                    if (newseg.SegmentType == SegmentTypes.Radius || pSegment.SegmentType == SegmentTypes.Radius)
                    {
                        if (pSegment.SegmentType == SegmentTypes.Line)
                        {
                            LineSegment l = ((LineSegment)pSegment);
                            // Reversing the line makes GetLineRadiusConnection, which prefers the
                            // crossing nearer the line's end, return the other crossing when there
                            // are two.
                            LineSegment l1 = new LineSegment(l.EndX, l.EndY, l.StartX, l.StartY);
                            if (FindIntersectionPoint(ref intPnt, l1, newseg))
                            {
                                // the reversed segment can give the same
                                // intersection point again - skip it then

                                if (Math.Abs(oSegIntersections[oSegCount].X - intPnt.X) < tol &&
                                    Math.Abs(oSegIntersections[oSegCount].Y - intPnt.Y) < tol)
                                    continue;
                                oSegIntersections.Add(intPnt);
                            }
                        }
                        else if (pSegment.SegmentType == SegmentTypes.Radius)
                        {
                            if (newseg.SegmentType == SegmentTypes.Line)
                            {
                                LineSegment l = (LineSegment)newseg;
                                // Here the arc is the source and the line is reversed instead, so
                                // the crossing nearer the line's old start is returned.
                                LineSegment l1 = new LineSegment(l.EndX, l.EndY, l.StartX, l.StartY);
                                if (FindIntersectionPoint(ref intPnt, pSegment, l1))
                                {
                                    // the reversed segment can give the same
                                    // intersection point again - skip it then

                                    if (Math.Abs(oSegIntersections[oSegCount].X - intPnt.X) < tol &&
                                        Math.Abs(oSegIntersections[oSegCount].Y - intPnt.Y) < tol)
                                        continue;
                                    oSegIntersections.Add(intPnt);
                                }
                            }
                            else
                            {
                                RadiusSegment recircle = (RadiusSegment)pSegment;


                                // some segments are loops from 0 to
                                // +pi(2) or from 0 to -pi(2) so we 
                                // reverse the other segment instead
                               
                                if (Math.Abs(Math.Abs(recircle.EndAngle) - (float)(2 * Math.PI)) < Math.PI / 180.0)
                                {
                                    recircle = (RadiusSegment)newseg;

                                    // The other arc is reversed (start at its old end, negated
                                    // sweep) and passed first, so GetRadiusRadiusConnection
                                    // prefers the crossing nearer that arc's old end.
                                    RadiusSegment newCircle = new RadiusSegment(recircle.Radius, recircle.CenterX, recircle.CenterY,
                                                recircle.StartAngle + recircle.EndAngle,
                                                -recircle.EndAngle);

                                    if (FindIntersectionPoint(ref intPnt, newCircle, pSegment))
                                    {
                                        // the reversed segment can give the same
                                        // intersection point again - skip it then

                                        if (Math.Abs(oSegIntersections[oSegCount].X - intPnt.X) < tol &&
                                            Math.Abs(oSegIntersections[oSegCount].Y - intPnt.Y) < tol)
                                            continue;
                                        oSegIntersections.Add(intPnt);
                                    }
                                }
                                else
                                {
                                    // For a partial arc, pSegment itself is reversed.
                                    // GetRadiusRadiusConnection then prefers the crossing nearer
                                    // the old end rather than the old start, which yields the
                                    // second crossing.
                                    RadiusSegment newCircle = new RadiusSegment(recircle.Radius, recircle.CenterX, recircle.CenterY,
                                 recircle.StartAngle + recircle.EndAngle,
                                 -recircle.EndAngle);
                                    FindIntersectionPoint(ref intPnt, recircle, newseg);
                                    if (FindIntersectionPoint(ref intPnt, newCircle, newseg))
                                    {
                                        // the reversed segment can give the same
                                        // intersection point again - skip it then

                                        if (Math.Abs(oSegIntersections[oSegCount].X - intPnt.X) < tol &&
                                            Math.Abs(oSegIntersections[oSegCount].Y - intPnt.Y) < tol)
                                            continue;
                                        oSegIntersections.Add(intPnt);
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        // Finds any second order intersection points along a segment
        private void FindSegmentIntersections_Extend(ref List<PointF> oSegIntersections, ISegment oSegment, PointF intPoint,
                                                                SegmentList oSegs) {
            // Casts a probe through intPoint along the segment's direction, or an arc's tangent
            // there, and intersects it with the bar. With exactly two distinct crossings, intPoint
            // is added first. Then, for each crossing not at intPoint, the segment's end is added
            // if that crossing lies ahead along theta, otherwise its start. ChopSegments uses the
            // result only when it holds two points.
            float theta = 0;
            LineSegment pingLine = new LineSegment();
            LineSegment tempLine = null;
            RadiusSegment tempRad = null;
            float dx = 0;
            float dy = 0;
            float barLength;
            float height;
            barLength = oSegs.GetMaxX - oSegs.GetMinX;
            height = oSegs.GetMaxY - oSegs.GetMinY;
            // Half the bounding-box diagonal on each side, so the probe spans the whole bar from
            // any point inside it.
            dy = dx = (float)Math.Sqrt(barLength * barLength + height * height) / 2;
            PointF startPoint;
            PointF endPoint;
            if (oSegment.SegmentType == SegmentTypes.Line) {
                tempLine = (LineSegment)oSegment;
                theta = GetAnAngle(new PointF(tempLine.StartX, tempLine.StartY), new PointF(tempLine.EndX, tempLine.EndY));
                startPoint = new PointF(tempLine.StartX, tempLine.StartY);
                endPoint = new PointF(tempLine.EndX, tempLine.EndY);
            }
            else {
                tempRad = (RadiusSegment)oSegment;
                // For an arc, theta is the tangent at intPoint, turned from the radial direction
                // toward the sweep.
                theta = GetAnAngle(new PointF(tempRad.CenterX, tempRad.CenterY), intPoint);
                if (tempRad.EndAngle > 0) {
                    theta += (float)(Math.PI / 2.0);
                }
                else {
                    theta -= (float)(Math.PI / 2.0);
                }
                startPoint = GetPoint(tempRad.StartAngle, tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
                endPoint = GetPoint(tempRad.StartAngle+tempRad.EndAngle, tempRad.CenterX, tempRad.CenterY, tempRad.Radius);
            }
            if (theta > (2 * Math.PI)) {
                theta -= (float)(2 * Math.PI);
            }
            else if (theta < (-2 * Math.PI)) {
                theta += (float)(2 * Math.PI);
            }
            dx *= (float)Math.Cos(theta);
            dy *= (float)Math.Sin(theta);

            pingLine.StartX = intPoint.X - dx;
            pingLine.StartY = intPoint.Y - dy;
            pingLine.EndX = intPoint.X + dx;
            pingLine.EndY = intPoint.Y + dy;

            List<PointF> checkOverlapIntersections = new List<PointF>();
            FindSegmentIntersections(ref checkOverlapIntersections, pingLine, oSegs);
            RemoveDuplicatePoints(ref checkOverlapIntersections);
            // Exactly two distinct crossings are required; any other count leaves
            // oSegIntersections unchanged.
            if (checkOverlapIntersections.Count == 2) {
                oSegIntersections.Add(intPoint);
                for (int i = 0; i < checkOverlapIntersections.Count; i++) {
                    if (ComparePointF(intPoint, checkOverlapIntersections[i]) != 0) {
                        float dbTestAngle = GetAnAngle(intPoint, checkOverlapIntersections[i]);
                        // Ahead means the direction from intPoint to the crossing matches theta
                        // within 1° or differs from it by whole turns.
                        if (AnglesAreCoterminal(theta, dbTestAngle)) {
                            oSegIntersections.Add(endPoint);
                        }
                        else {
                            oSegIntersections.Add(startPoint);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Keeps the first of any points within 0.001 of each other in both coordinates, drops NaN
        /// or infinite points, and otherwise keeps the order. The same list instance is refilled,
        /// so the caller's reference holds the result; the cost is quadratic in the point count.
        /// </summary>
        private void RemoveDuplicatePoints(ref List<PointF> newPoints) {
            List<PointF> newList = new List<PointF>();
            for (int i = 0; i < newPoints.Count; i++) {
                bool dontAdd = false;
                // points that are not a number or infinite are dropped
                if (float.IsNaN(newPoints[i].X) || float.IsNaN(newPoints[i].Y) ||
                    float.IsInfinity(newPoints[i].X) || float.IsInfinity(newPoints[i].Y)) {
                    continue;
                }
                for (int j = 0; j < newList.Count; j++) {
                    if (ComparePointF(newPoints[i], newList[j]) == 0) {
                        dontAdd = true;
                        break;
                    }
                }
                if (!dontAdd) {
                    newList.Add(newPoints[i]);
                }
            }
            newPoints.Clear();
            foreach (PointF keeper in newList) {
                newPoints.Add(keeper);
            }
        }
        /// <summary>
        /// True when two angles differ by less than 1° (π/180), or when their difference is a whole
        /// number of turns to within 0.0001 of a turn. For example, 0.1 and 0.1 + 2π give a ratio
        /// of 1.0 and match, while 0.1 and 0.1 + π give 0.5 and do not.
        /// </summary>
        private bool AnglesAreCoterminal(float Angle1, float Angle2) {
            double angTol = Math.PI / 180.0;
            double coincideTol = .0001;
            bool coin = false;
            if (Math.Abs(Angle1 - Angle2) < angTol) {
                coin = true;
            }
            else if (Math.Abs((Math.Abs(Angle1 - Angle2) / (2.0 * Math.PI)) - Math.Round(Math.Abs(Angle1 - Angle2) / (2.0 * Math.PI))) < coincideTol) {
                coin = true;
            }
            return coin;
        }

        /// <summary>
        /// Removes, in place, each point within 0.001 in both coordinates of the segment's start or
        /// end, and each point IsPointOnSegment rejects. i steps back after a removal so the point
        /// that moved into the slot is also tested.
        /// </summary>
        private void RemoveEndpointIntersections(ISegment iSeg, ref List<PointF> oInts) {
            PointF startPt = iSeg.GetStartPoint();
            PointF endPt = iSeg.GetEndPoint();
            PointF iPt;
            float odp = (.001f);
            float xStDist, yStDist, xEnDist, yEnDist;

            for (int i = 0; i < oInts.Count; i++) {
                iPt = oInts[i];
                // check to see if this is one of our end points - if so, remove!
                xEnDist = Math.Abs(endPt.X - iPt.X); yEnDist = Math.Abs(endPt.Y - iPt.Y);
                xStDist = Math.Abs(startPt.X - iPt.X); yStDist = Math.Abs(startPt.Y - iPt.Y);
                if ((xEnDist <= odp && yEnDist <= odp) || (xStDist <= odp && yStDist <= odp)) {
                    oInts.RemoveAt(i);
                    i--;
                }
                else if (!IsPointOnSegment(iPt, iSeg)) {
                    oInts.RemoveAt(i);
                    i--;
                }
            }
        }

        /// <summary>
        /// Finds the intersection point of two segments.
        /// </summary>
        /// <param name="intersectPoint">receives the intersection point</param>
        /// <param name="source">the original segment</param>
        /// <param name="segment">the segment to intersect with</param>
        /// <returns>true if an intersection point is found</returns>
        public bool FindIntersectionPoint(ref PointF intersectPoint, ISegment source, ISegment segment)
        {
            // Returns one crossing only, even where two exist; callers wanting both reverse a
            // segment and ask again. A null argument gives false. intersectPoint may be written
            // even when false is returned, for example for concentric arcs.
            bool lbIntersect = false;

            if (source == null || segment == null)
                return lbIntersect;

            // Line pairs go straight to the library routine, with no lengthening.
            if (source.SegmentType == SegmentTypes.Line && segment.SegmentType == SegmentTypes.Line)
            {
                LineSegment orig = (LineSegment)source;
                LineSegment nextOne = (LineSegment)segment;

                lbIntersect = ZALDETIA.CommonLibrary.Geometry.GetLineLineConnection(ref intersectPoint, orig.StartX, orig.StartY, orig.EndX, orig.EndY, nextOne.StartX, nextOne.StartY, nextOne.EndX, nextOne.EndY);

            }      
            else if (source.SegmentType == SegmentTypes.Line && segment.SegmentType == SegmentTypes.Radius ||
                     source.SegmentType == SegmentTypes.Radius && segment.SegmentType == SegmentTypes.Line)
            {
                bool origLine = source.SegmentType == SegmentTypes.Line;
                LineSegment zeeLine;
                RadiusSegment zeeRad;
                if (origLine)
                {
                    zeeLine = (LineSegment)source;
                    zeeRad = (RadiusSegment)segment;
                }
                else
                {
                    zeeLine = (LineSegment)segment;
                    zeeRad = (RadiusSegment)source;
                }


                // Whichever of the two is the second argument is slightly enlarged: a line by
                // 0.03125 at each end, or an arc by 0.00001 rad at each end. Fresh copies are
                // built, so the caller's segments are not changed.
                float startAngle = zeeRad.StartAngle;
                float endAngle = zeeRad.EndAngle;

                float startBarX = zeeLine.StartX;
                float startBarY = zeeLine.StartY;
                float endBarX = zeeLine.EndX;
                float endBarY = zeeLine.EndY;

                // angOrig is the line's direction in [0, 2π); it decides along which axis the
                // extension runs.
                float angOrig = GetAnAngle(new PointF(zeeLine.StartX, zeeLine.StartY), new PointF(zeeLine.EndX, zeeLine.EndY));
                float slope = zeeLine.CalculateSlope();

                // A line at a right angle is treated as vertical whatever its slope says.
                if ( !(Math.Abs( Math.Round(angOrig / Math.PI) - angOrig / Math.PI) < Math.PI / 180.0)
                        && Math.Abs( Math.Round(angOrig / (Math.PI / 2.0)) - angOrig / (Math.PI / 2.0)) < Math.PI / 180.0)
                {
                    // Near-vertical: the angle over π is at least 0.01745 away from a whole
                    // number, while the angle over π/2 is within 0.01745 of one, which is within
                    // about 1.6° of straight up or down.
                    slope = -1e+09f;
                }
                if (!origLine)
                {
                    if (slope == -1e+09f)
                    {
                        if (zeeLine.StartY > zeeLine.EndY)
                        {
                            startBarY += ((float)0.03125);
                            endBarY -= ((float)0.03125);
                        }
                        else
                        {
                            startBarY -= ((float)0.03125);
                            endBarY += ((float)0.03125);
                        }

                    }
                    else if (slope == 0 || Math.Abs(Math.Round(angOrig / Math.PI) - angOrig / Math.PI) < Math.PI / 180.0)
                    {
                        // Near-horizontal: zero slope, or an angle within about 0.055 rad
                        // (0.01745π) of 0 or π; only X is extended.
                        if (zeeLine.StartX > zeeLine.EndX)
                        {
                            startBarX += ((float)0.03125);
                            endBarX -= ((float)0.03125);
                        }
                        else
                        {
                            startBarX -= ((float)0.03125);
                            endBarX += ((float)0.03125);
                        }

                    }
                    else
                    {
                        // Move the bar slightly to get a valid
                        // intersection point with the segment
                        float dx = 0.03125f;
                        float dy = 0.03125f;
                        // The 0.03125 extension is split into X and Y parts by the line's angle,
                        // so each end moves 0.03125 along the line; at 45° each coordinate moves
                        // about 0.0221.
                        dx = Math.Abs(dx * (float)Math.Cos(angOrig));
                        dy = Math.Abs(dy * (float)Math.Sin(angOrig));

                        if (zeeLine.StartX > zeeLine.EndX)
                        {
                            startBarX += dx;
                            endBarX -= dx;
                        }
                        else
                        {
                            startBarX -= dx;
                            endBarX += dx;
                        }

                        if (zeeLine.StartY > zeeLine.EndY)
                        {
                            startBarY += dy;
                            endBarY -= dy;
                        }
                        else
                        {
                            startBarY -= dy;
                            endBarY += dy;
                        }
                    }
                }
                else 
                    // move the radius angles slightly too
                {
                    // The start moves back by 0.00001 rad and the sweep grows by 0.00002, widening
                    // both ends in the sweep's direction; a start pushed below zero is raised by
                    // 2π.
                    if (endAngle > 0)
                    {
                        startAngle = startAngle - 0.00001f;
                        endAngle = endAngle + 0.00002f;
                    }
                    else
                    {
                        startAngle = startAngle + 0.00001f;
                        endAngle = endAngle - 0.00002f;
                    }

                    if (startAngle < 0)
                    {
                        startAngle += (float)(2 * Math.PI);
                    }
                }

                // The adjusted copies go to the helper, while zeeLine and zeeRad keep their
                // values.
                LineSegment temporigs = new LineSegment(startBarX, startBarY, endBarX, endBarY);
                RadiusSegment temprads = new RadiusSegment(zeeRad.Radius, zeeRad.CenterX, zeeRad.CenterY, startAngle, endAngle);
                lbIntersect = GetLineRadiusConnection(ref intersectPoint, temporigs, temprads);

            }
            else if (source.SegmentType == SegmentTypes.Radius && segment.SegmentType == SegmentTypes.Radius)
            {
                RadiusSegment oRS = (RadiusSegment)source;
                RadiusSegment nRS = (RadiusSegment)segment;

                lbIntersect = GetRadiusRadiusConnection(ref intersectPoint, oRS, nRS);
            }

            return lbIntersect;
        }

        /// <summary>
        /// Point at the given angle on the circle: (cx + r·cos a, cy + r·sin a). For example,
        /// center (1,1), radius 2 and angle π/2 give (1,3).
        /// </summary>
        private PointF GetPoint(float angle, float fCenterX, float fCenterY, float fRadius)
        {
            PointF tempPoint = PointF.Empty;
            if (this != null)
            {
                tempPoint.X = (float)(fCenterX + fRadius * Math.Cos(angle));
                tempPoint.Y = (float)(fCenterY + fRadius * Math.Sin(angle));
            }
            return tempPoint;
        }

        /// <summary>
        /// Maps the layer name to one of the bar's three segment lists by case-sensitive string
        /// equality: exterior to GrilleBarSegmentsAirSpace, interior to GrilleBarSegments,
        /// between-glass to GrilleBarSegmentsInternal. An unknown name, or a null list, gives a new
        /// empty list, so callers never receive null.
        /// </summary>
        private SegmentList GetCurrentLayerSegs(GrilleBar oBar, string layerName)
        {
            SegmentList tempSegs = null;

            if (layerName == m_oPPAppConfig.ExteriorGrilleName)
            {
                tempSegs = oBar.GrilleBarSegmentsAirSpace;
            }
            else if (layerName == m_oPPAppConfig.InteriorGrilleName)
            {
                tempSegs = oBar.GrilleBarSegments;
            }
            else if (layerName == m_oPPAppConfig.BetweenGlassGrilleName)
            {
                tempSegs = oBar.GrilleBarSegmentsInternal;
            }

            if (tempSegs == null)
            {
                tempSegs = new SegmentList();
            }

            return tempSegs;
        }

        /// <summary>
        /// Sorts one bar's segments for this layer into body segments, appended to oSegs, and end
        /// segments, appended to oEnds; segments that meet neither rule are dropped. The rule
        /// depends on the bar type. Types other than Sticking, Single, Maximum, Modular, Radius and
        /// Surround add nothing.
        /// </summary>
        private void ExplodeGrilleBar2(GrilleBar oBar, ref SegmentList oSegs, ref SegmentList oEnds, string layerName)
        {
            LineSegment tempLine = null;
            RadiusSegment tempRad = null;

            SegmentList tempSegList = null;

            tempSegList = GetCurrentLayerSegs(oBar, layerName);

            foreach (ISegment tempSeg in tempSegList)
            {
                if (oBar.GrilleBarType == GrilleBarTypes.Sticking)
                {
                    // Sticking bar: a segment with at most one other segment at least as long is
                    // body. For a bar with sides 10, 10, 1 and 1, the two long sides qualify and
                    // the short ones do not.
                    if (NumSegmentsLonger(tempSeg, tempSegList) <= 1)
                    {
                        if (tempSeg.SegmentType == SegmentTypes.Line)
                        {
                            tempLine = (LineSegment)tempSeg;
                            oSegs.AddLineSegment(tempLine);
                        }
                        else
                        {
                            tempRad = (RadiusSegment)tempSeg;
                            oSegs.AddRadiusSegment(tempRad);
                        }
                    }
                    else if (IsEllipseSegment(tempSeg, tempSegList))
                    {
                        // An arc that joins another arc end to end is body even when shorter than
                        // the others.
                        tempRad = (RadiusSegment)tempSeg;
                        oSegs.AddRadiusSegment(tempRad);
                    }
                    else if (SegmentOnDaylight2(tempSeg, oBar))
                    {
                        // Remaining Sticking segments become ends only when they start nearer a
                        // touching end of the bar; the rest are dropped.
                        if (tempSeg.SegmentType == SegmentTypes.Line)
                        {
                            tempLine = (LineSegment)tempSeg;
                            oEnds.AddLineSegment(tempLine);
                        }
                        else
                        {
                            tempRad = (RadiusSegment)tempSeg;
                            oEnds.AddRadiusSegment(tempRad);
                        }
                    }
                }
                else if (oBar.GrilleBarType == GrilleBarTypes.Single ||
                    oBar.GrilleBarType == GrilleBarTypes.Maximum || oBar.GrilleBarType == GrilleBarTypes.Modular)
                {
                    // Single, Maximum and Modular bars: the drawn start-to-end line is the bar's
                    // direction, against which each line segment is tested for being parallel.
                    ZALDETIA.CommonLibrary.Geometry.Line barLine = new ZALDETIA.CommonLibrary.Geometry.Line(oBar.DrawStartX, oBar.DrawStartY, oBar.DrawEndX, oBar.DrawEndY);
                    if (tempSeg.SegmentType == SegmentTypes.Line)
                    {
                        tempLine = (LineSegment)tempSeg;
                        double segAngle = GetAnAngle(new PointF(tempLine.StartX, tempLine.StartY), new PointF(tempLine.EndX, tempLine.EndY));
                        double barAngle = GetAnAngle(new PointF(barLine.StartX, barLine.StartY), new PointF(barLine.EndX, barLine.EndY));

                        // qPI is the angle difference in units of π and cPI its nearest whole
                        // number. A gap under 0.0025 (about 0.45°) counts as parallel in either
                        // direction; for example, opposite directions give qPI 1.0 and cPI 1.
                        double qPI = Math.Abs(segAngle - barAngle) / Math.PI;
                        int cPI = (int)Math.Round(Math.Abs(segAngle - barAngle) / Math.PI);
                        
                        if (Math.Abs(qPI - cPI) < 0.0025)
                        {
                            float angleBar = GetAnAngle(new PointF(oBar.DrawStartX, oBar.DrawStartY), new PointF(oBar.DrawEndX, oBar.DrawEndY));
                            float angleSeg = GetAnAngle(new PointF(tempLine.StartX, tempLine.StartY), new PointF(tempLine.EndX, tempLine.EndY));
                            // Segments running the same way as the bar are flipped around.
                            if (Math.Abs(angleBar - angleSeg) > 0.008726646259971648)
                            {
                                oSegs.AddLineSegment(tempLine);
                            }
                            else
                            {
                            
                                oSegs.AddLineSegment(tempLine.EndX, tempLine.EndY, tempLine.StartX, tempLine.StartY);
                            }

                        }
                        else if (SegmentOnDaylight2(tempLine, oBar))
                        {
                            // Non-parallel lines, like all arcs below, are kept only as ends, and
                            // only when they start nearer a touching end of the bar.
                            oEnds.AddLineSegment(tempLine);
                        }
                    }
                    else if (tempSeg.SegmentType == SegmentTypes.Radius)
                    {
                        tempRad = (RadiusSegment)tempSeg;
                        if (SegmentOnDaylight2(tempRad, oBar))
                        {
                            oEnds.AddRadiusSegment(tempRad);
                        }
                    }
                }
                else if (oBar.GrilleBarType == GrilleBarTypes.Radius)
                {
                    // Radius bar: every arc is body and every line is an end, with no touching-end
                    // test.
                    if (tempSeg.SegmentType == SegmentTypes.Radius)
                    {
                        oSegs.AddRadiusSegment((RadiusSegment)tempSeg);
                    }
                    else
                    {
                        oEnds.Add(tempSeg);
                    }
                }
                else if (oBar.GrilleBarType == GrilleBarTypes.Surround)
                {
                    // Surround bar: a side is body unless exactly one of the drawn start and end
                    // points lies on it; for example, a side holding the drawn start but not the
                    // drawn end is dropped. Nothing goes to ends.
                    PointF barStart = new PointF(oBar.DrawStartX, oBar.DrawStartY);
                    PointF barEnd = new PointF(oBar.DrawEndX, oBar.DrawEndY);

                    if (tempSeg.SegmentType == SegmentTypes.Line)
                    {
                        if ((!IsPointOnLine(barStart, (LineSegment)tempSeg) && !IsPointOnLine(barEnd, (LineSegment)tempSeg)) ||
                            (IsPointOnLine(barStart, (LineSegment)tempSeg) && IsPointOnLine(barEnd, (LineSegment)tempSeg)))
                        {
                            oSegs.Add(tempSeg);
                        }
                    }
                    else
                    {

                        if ((!IsPointOnRadius(barStart, (RadiusSegment)tempSeg) && !IsPointOnRadius(barEnd, (RadiusSegment)tempSeg)) ||
                            (IsPointOnRadius(barStart, (RadiusSegment)tempSeg) && IsPointOnRadius(barEnd, (RadiusSegment)tempSeg)))
                        {
                            oSegs.Add(tempSeg);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// True for an arc that meets another arc of the bar end to start. One arc's start angle
        /// must equal the other's start + sweep within 0.01 rad, and the matching endpoints must
        /// lie within 0.01 of each other. Angles are compared without wrapping, so 0 and 2π do not
        /// match. Lines always give false.
        /// </summary>
        private bool IsEllipseSegment(ISegment segment, SegmentList barSegments)
        {
            // this function determines if the
            // current segment is a potential
            // perfect elipse - a radius segment
            // that joins another radius segment end to end
            float dbVar = 0.01f;

            if (segment.SegmentType == SegmentTypes.Radius)
            {
                RadiusSegment tempCurSeg = (RadiusSegment)segment;
                foreach (ISegment tSeg in barSegments)
                {
                    if (tSeg.SegmentType != SegmentTypes.Line)
                    {
                        RadiusSegment tempSeg = (RadiusSegment)tSeg;
                        if (
                            Math.Abs(tempCurSeg.StartAngle - (tempSeg.EndAngle + tempSeg.StartAngle)) < dbVar ||
                            Math.Abs(tempSeg.StartAngle - (tempCurSeg.EndAngle + tempCurSeg.StartAngle)) < dbVar)
                        {
                            PointF currentsegStart = new PointF((float)(tempCurSeg.CenterX + tempCurSeg.Radius * Math.Cos(tempCurSeg.StartAngle)),
                                (float)(tempCurSeg.CenterY + tempCurSeg.Radius * Math.Sin(tempCurSeg.StartAngle)));

                            PointF checkerStart = new PointF((float)(tempSeg.CenterX + tempSeg.Radius * Math.Cos(tempSeg.StartAngle)),
                                (float)(tempSeg.CenterY + tempSeg.Radius * Math.Sin(tempSeg.StartAngle)));

                            PointF currentSegEnd = new PointF((float)(tempCurSeg.CenterX + tempCurSeg.Radius * Math.Cos(tempCurSeg.StartAngle + tempCurSeg.EndAngle)),
                                (float)(tempCurSeg.CenterY + tempCurSeg.Radius * Math.Sin(tempCurSeg.StartAngle + tempCurSeg.EndAngle)));

                            PointF checkerEnd = new PointF((float)(tempSeg.CenterX + tempSeg.Radius * Math.Cos(tempSeg.StartAngle + tempSeg.EndAngle)),
                                (float)(tempSeg.CenterY + tempSeg.Radius * Math.Sin(tempSeg.StartAngle + tempSeg.EndAngle)));

                            float edgeTol = 0.01f;
                            // dbTest1 checks the current arc's end against the other's start, and
                            // dbTest2 checks the other's end against the current start; either
                            // join is enough.
                            float dbTest1 = (float)(Math.Sqrt((currentSegEnd.X - checkerStart.X) * (currentSegEnd.X - checkerStart.X) +
                                (currentSegEnd.Y - checkerStart.Y) * (currentSegEnd.Y - checkerStart.Y)));

                            float dbTest2 = (float)(Math.Sqrt((checkerEnd.X - currentsegStart.X) * (checkerEnd.X - currentsegStart.X) +
                                (checkerEnd.Y - currentsegStart.Y) * (checkerEnd.Y - currentsegStart.Y)));

                            if (dbTest1 < edgeTol || dbTest2 < edgeTol)
                            {
                                return true;
                            }
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// Counts the bar's segments at least as long as segment, skipping any with exactly the
        /// same start and end points, which skips segment itself and exact copies. With sides 10,
        /// 10, 1 and 1, a 10 side counts 1 and a 1 side counts 3.
        /// </summary>
        private int NumSegmentsLonger(ISegment segment, SegmentList barSegments)
        {
            int counter = 0;
            foreach (ISegment oSeg in barSegments)
            {
                if (segment.GetStartPoint().Equals(oSeg.GetStartPoint()) && segment.GetEndPoint().Equals(oSeg.GetEndPoint()))
                {
                    continue;
                }
                if (segment.Length <= oSeg.Length)
                {
                    counter++;
                }
            }
            return counter;
        }


        /// <summary>
        /// True when the segment's start is nearer the bar's drawn start and StartTouch is set, or
        /// nearer the drawn end and EndTouch is set. Only the segment's start is tested, and equal
        /// distances give false.
        /// </summary>
        private bool SegmentOnDaylight2(ISegment segment, GrilleBar oBar)
        {
            ZALDETIA.CommonLibrary.Geometry.Vect2 v1 = new ZALDETIA.CommonLibrary.Geometry.Vect2(segment.GetStartPoint().X, segment.GetStartPoint().Y);
            ZALDETIA.CommonLibrary.Geometry.Vect2 v2 = new ZALDETIA.CommonLibrary.Geometry.Vect2(oBar.DrawStartX, oBar.DrawStartY);
            ZALDETIA.CommonLibrary.Geometry.Vect2 v3 = new ZALDETIA.CommonLibrary.Geometry.Vect2(oBar.DrawEndX, oBar.DrawEndY);

            float dist1 = v1.dist(v3);
            float dist2 = v1.dist(v2);

            if (oBar.StartTouch && dist2.CompareTo(dist1) < 0)
            {
                return true;
            }
            else if (oBar.EndTouch && dist1.CompareTo(dist2) < 0)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Works out the start angle and signed sweep of the sub-arc from oStart to oEnd, shifting
        /// angles by whole turns into the parent arc's range. For example, take a parent with start
        /// 5.5 and sweep 1.5 (ending at 7.0), with oStart at 6.0 and oEnd at 0.4. The end lies more
        /// than 3π/4 from 7.0, so it becomes 6.683, giving start 6.0 and sweep 0.683.
        /// </summary>
        private void GetStartAndSweepAngle(float parentSweepAngle, float parentStartAngle, ref float startAngle, ref float sweepAngle, PointF oCenter, PointF oStart, PointF oEnd)
        {
            bool parentNeg = false;
            if (parentSweepAngle < 0)
            {
                parentNeg = true;
            }

            float parentEnd = (parentStartAngle + parentSweepAngle);

            startAngle = (float)GetAnAngle(oCenter, oStart);

            // Correcting the angle of oStart so it isn't weird looking.
            if (parentNeg)
            {
                // Negative parent: a start angle above the parent's start, or below its end, at
                // four decimals, is moved down a turn. For example, with parent start 0.5 and
                // sweep -1.0, a start of 6.0 becomes about -0.28.
                if ((Math.Round(parentStartAngle, 4) < Math.Round(startAngle, 4)) ||
                    (Math.Round(parentStartAngle + parentSweepAngle, 4) > Math.Round(startAngle, 4)))
                {
                    startAngle = startAngle - (float)(2.0f * Math.PI);
                }
            }

            // A start a hair below zero (above -0.0001) is treated as 0 for the comparisons below;
            // parentEnd was already computed from the unrounded value.
            if (parentStartAngle < 0 && parentStartAngle > -0.0001)
            {
                parentStartAngle = 0;
            }
            float endAngle = (float)GetAnAngle(oCenter, oEnd);
            // Positive parent: an end within π/720 of angle 0 is set just under 2π (about 0.0044
            // below), so the sub-arc ends at the top of the range instead of at 0.
            if (!parentNeg && Math.Abs(endAngle) <= Math.PI / 720.0)
            {
                endAngle = 6.278822f;
            }
            // When the parent runs past 2π, an end or start more than 3π/4 from the parent's end
            // is raised a turn to join the wrapped range.
            if (Math.Abs(parentEnd - endAngle) > (3.0 * Math.PI) / 4.0 && parentEnd > 2.0 * Math.PI)
            {
                endAngle += (float)(2.0f * Math.PI);
            }

            if (Math.Abs(parentEnd - startAngle) > (3.0 * Math.PI) / 4.0 && parentEnd > 2.0 * Math.PI)
            {
                startAngle = startAngle + (float)(2.0f * Math.PI);
            }
            // Both angles move back a turn if the end passed 5π/2, or forward if it fell below
            // -2π, keeping their difference.
            if (endAngle > (5 * Math.PI) / 2)
            {
                startAngle = startAngle - (float)(2.0f * Math.PI);
                endAngle -= (float)(2.0f * Math.PI);
            }
            else if (endAngle < (-2 * Math.PI))
            {
                startAngle = startAngle + (float)(2.0f * Math.PI);
                endAngle += (float)(2.0f * Math.PI);
            }
            float angleDif = endAngle;

            // Negative parent: an end above the parent's start is dropped a turn. For example,
            // parent start 1.0 and sweep -1.5, with oStart at 0.5 and oEnd at 5.98, give an end of
            // -0.30 and a sweep of -0.80.
            if (parentNeg)
            {
                if (Math.Round(angleDif, 4) > Math.Round(parentStartAngle, 4))
                {
                    angleDif -= (float)(2.0 * Math.PI);
                }
            }
            sweepAngle = angleDif - startAngle;
            // A negative sweep larger in size than a positive parent's sweep is raised by 2π so it
            // follows the parent's direction.
            if (Math.Abs(sweepAngle) > Math.Abs(parentSweepAngle))
            {
                if (sweepAngle < 0 && parentSweepAngle > 0)
                {
                    sweepAngle = sweepAngle + (float)(2 * Math.PI);
                }
            }
        }


        // Find point of intersection between two radius segments
        private bool GetRadiusRadiusConnection(ref PointF intPoint, RadiusSegment oRS1, RadiusSegment oRS2)
        {
            // Returns one crossing of two arcs. Arcs with exactly equal centers set intPoint to
            // the first arc's start and return false. Arcs meeting end to start within 0.03125
            // return that point. Otherwise both circle crossings are computed, and only those
            // lying on both arcs count.
            bool toReturn = false;

            if (oRS1.CenterX == oRS2.CenterX && oRS1.CenterY == oRS2.CenterY)
            {
                intPoint.X = oRS1.CenterX + oRS1.Radius * (float)Math.Cos(oRS1.StartAngle);
                intPoint.Y = oRS1.CenterY + oRS1.Radius * (float)Math.Sin(oRS1.StartAngle);
            }
            else
            {
                double sqrtCoord;
                PointF refPoint = new PointF((float)(oRS1.CenterX + oRS1.Radius * Math.Cos(oRS1.StartAngle)), (float)(oRS1.CenterY + oRS1.Radius * Math.Sin(oRS1.StartAngle)));
                PointF rsStart2 = new PointF((float)(oRS2.CenterX + oRS2.Radius * Math.Cos(oRS2.StartAngle)), (float)(oRS2.CenterY + oRS2.Radius * Math.Sin(oRS2.StartAngle)));

                PointF rs1End = new PointF((float)(oRS1.CenterX + oRS1.Radius * Math.Cos(oRS1.StartAngle + oRS1.EndAngle)),
                                            (float)(oRS1.CenterY + oRS1.Radius * Math.Sin(oRS1.StartAngle + oRS1.EndAngle)));

                PointF rs2End = new PointF((float)(oRS2.CenterX + oRS2.Radius * Math.Cos(oRS2.StartAngle + oRS2.EndAngle)),
                                            (float)(oRS2.CenterY + oRS2.Radius * Math.Sin(oRS2.StartAngle + oRS2.EndAngle)));

                float dbMinDistBetweenBars = 0.03125f;
                float dbEndDistToBarTouch1 = (float)Math.Sqrt( (rs1End.X - rsStart2.X) * (rs1End.X - rsStart2.X) + (rs1End.Y - rsStart2.Y) * (rs1End.Y - rsStart2.Y) );
                float dbEndDistToBarTouch2 = (float)Math.Sqrt((rs2End.X - refPoint.X) * (rs2End.X - refPoint.X) + (rs2End.Y - refPoint.Y) * (rs2End.Y - refPoint.Y));

                // The meeting test needs the first arc's end within 0.03125 of the second arc's
                // start in distance, and its end angle within 0.03125 rad of the second's start
                // angle, compared without wrapping.
                if ((dbEndDistToBarTouch1 < dbMinDistBetweenBars) && ((oRS1.StartAngle + oRS1.EndAngle + dbMinDistBetweenBars > oRS2.StartAngle)
                    && (oRS1.StartAngle + oRS1.EndAngle - dbMinDistBetweenBars < oRS2.StartAngle)))
                {
                    intPoint.X = oRS1.CenterX + oRS1.Radius * (float)Math.Cos(oRS1.StartAngle + oRS1.EndAngle);
                    intPoint.Y = oRS1.CenterY + oRS1.Radius * (float)Math.Sin(oRS1.StartAngle + oRS1.EndAngle);
                    toReturn = true;
                }
                else if ((dbEndDistToBarTouch2 < dbMinDistBetweenBars) && ((oRS2.StartAngle + oRS2.EndAngle + dbMinDistBetweenBars > oRS1.StartAngle)
                     && (oRS2.StartAngle + oRS2.EndAngle - dbMinDistBetweenBars < oRS1.StartAngle)))
                {
                    intPoint.X = oRS1.CenterX + oRS1.Radius * (float)Math.Cos(oRS1.StartAngle);
                    intPoint.Y = oRS1.CenterY + oRS1.Radius * (float)Math.Sin(oRS1.StartAngle);
                    toReturn = true;
                }
                else
                {
                    // Circle crossing with d the distance between centers: there is none when d >
                    // r1 + r2 or d < |r1 − r2|. The chord's midpoint lies dblThird = (r1² − r2² +
                    // d²)/(2d) from center 1 toward center 2. For example, centers (0,0) and
                    // (8,0), both of radius 5, give d = 8 and dblThird = 4.
                    double dx = oRS1.CenterX - oRS2.CenterX;
                    double dy = oRS1.CenterY - oRS2.CenterY;
                    double dx2dy2 = dx * dx + dy * dy;
                    double dzrrrrrr1 = Math.Sqrt(dx2dy2);

                    if (dzrrrrrr1 > (oRS1.Radius + oRS2.Radius) || dzrrrrrr1 < Math.Abs(oRS1.Radius - oRS2.Radius))
                    {
                        return false;
                    }

                    double a = oRS1.Radius * oRS1.Radius;
                    double b = oRS2.Radius * oRS2.Radius;
                    sqrtCoord = dzrrrrrr1 * dzrrrrrr1;


                    double dblThird = (a - b + sqrtCoord) / (2 * dzrrrrrr1);

                    PointF cPnt = new PointF();

                    cPnt.X = (float)(oRS1.CenterX + dblThird * (oRS2.CenterX - oRS1.CenterX) / dzrrrrrr1);
                    cPnt.Y = (float)(oRS1.CenterY + dblThird * (oRS2.CenterY - oRS1.CenterY) / dzrrrrrr1);

                    dblThird = dblThird * dblThird;

                    // h is half the chord, √(r1² − dblThird²); in the example it is 3, giving the
                    // crossings (4,-3) and (4,3).
                    double h = Math.Sqrt(a - dblThird);

                    PointF point1 = new PointF();
                    PointF point2 = new PointF();

                    point1.X = (float)(cPnt.X + h * (oRS2.CenterY - oRS1.CenterY) / dzrrrrrr1);
                    point1.Y = (float)(cPnt.Y - h * (oRS2.CenterX - oRS1.CenterX) / dzrrrrrr1);

                    point2.X = (float)(cPnt.X - h * (oRS2.CenterY - oRS1.CenterY) / dzrrrrrr1);
                    point2.Y = (float)(cPnt.Y + h * (oRS2.CenterX - oRS1.CenterX) / dzrrrrrr1);

                    PointF p1 = new PointF();
                    p1.X = (float)(oRS1.CenterX + oRS1.Radius * Math.Cos(oRS1.StartAngle));
                    p1.Y = (float)(oRS1.CenterY + oRS1.Radius * Math.Sin(oRS1.StartAngle));

                    // distances of both points to the start of the first radius
                    double dbSqrtStart = point1.X - p1.X;
                    sqrtCoord = dbSqrtStart * dbSqrtStart;
                    dbSqrtStart = point1.Y - p1.Y;
                    dbSqrtStart = dbSqrtStart * dbSqrtStart;
                    double distpb1 = Math.Sqrt(sqrtCoord + dbSqrtStart);

                    dbSqrtStart = point2.X - p1.X;
                    sqrtCoord = dbSqrtStart * dbSqrtStart;

                    dbSqrtStart = point2.Y - p1.Y;
                    dbSqrtStart = dbSqrtStart * dbSqrtStart;
                    double distpb2 = Math.Sqrt(sqrtCoord + dbSqrtStart);

                    if (IsPointOnRadius(point1, oRS1) && IsPointOnRadius(point1, oRS2) &&
                        IsPointOnRadius(point2, oRS1) && IsPointOnRadius(point2, oRS2))
                    {
                        // When both crossings lie on both arcs, the one nearer the first arc's
                        // start is returned; otherwise whichever single crossing qualifies is
                        // returned, or false if neither does.
                        if (distpb1 < distpb2)
                        {
                            intPoint.X = point1.X;
                            intPoint.Y = point1.Y;
                        }
                        else
                        {
                            intPoint.X = point2.X;
                            intPoint.Y = point2.Y;
                        }
                        toReturn = true;
                    }
                    else if (IsPointOnRadius(point1, oRS1) && IsPointOnRadius(point1, oRS2))
                    {
                        intPoint.X = point1.X;
                        intPoint.Y = point1.Y;
                        toReturn = true;
                    }
                    else if (IsPointOnRadius(point2, oRS1) && IsPointOnRadius(point2, oRS2))
                    {
                        intPoint.X = point2.X;
                        intPoint.Y = point2.Y;
                        toReturn = true;
                    }
                }
            }

            return toReturn;
        }

        // Find point of intersection between radius and line
        private bool GetLineRadiusConnection(ref PointF intPoint, LineSegment oLS, RadiusSegment oRS)
        {
            // Intersects the full line through oLS with the arc's circle, in coordinates relative
            // to the center, then keeps only crossings on both the segment and the arc. With dx,
            // dy the line's direction, dr its length and D = x0·y1 − x1·y0, the discriminant is
            // r²·dr² − D². The crossings are x = (D·dy ± sgn(dy)·dx·√disc)/dr² and y = (−D·dx ±
            // |dy|·√disc)/dr².
            bool foundInt = false;
            PointF firstInt = new PointF();
            PointF secInt = new PointF();
            double qA;
            double qB;
            double qC;
            double qLen;
            double qDisc;
            
            float qX0 = oLS.StartX - oRS.CenterX;
            float qY0 = oLS.StartY - oRS.CenterY;
            float qX1 = oLS.EndX - oRS.CenterX;
            float qY1 = oLS.EndY - oRS.CenterY;
        
            qA = qX1 - qX0;
            qB = qY1 - qY0;
            qLen = Math.Sqrt((qA * qA) + (qB * qB));

            qC = (qX0 * qY1) - (qX1 * qY0);

            float qRad = oRS.Radius;
            
            int sign;

            // dy = 0 counts as positive, so a horizontal line still yields two distinct X values.
            if (qB < 0)
            {
                sign = -1;
            }
            else
            {
                sign = 1;
            }

            // Slightly negative discriminants, down to -0.5, become zero, giving one tangent point
            // for a line that just misses the circle. Since the discriminant equals dr²·(r² − p²),
            // with p the center's distance from the line, this allowance shrinks as the line gets
            // longer.
            qDisc = (qRad * qRad) * (qLen * qLen) - (qC * qC);
            if ((qDisc < 0) && (qDisc > -0.5))
            {
                qDisc = 0;
            }

            if(qDisc > 0)
            {
                // For example, a circle at (0,0) with r = 5 and the line (-10,3)→(10,3) give dx =
                // 20, dy = 0, dr = 20 and D = -60, so disc = 10000 − 3600 = 6400 and the crossings
                // are (4,3) and (-4,3).
                firstInt.X = (float)((qC * qB + sign * qA * Math.Sqrt(qDisc)) / (qLen * qLen));

                secInt.X = (float)((qC * qB - sign * qA * Math.Sqrt(qDisc)) / (qLen * qLen));

                firstInt.Y = (float)((-qC * qA + Math.Abs(qB) * Math.Sqrt(qDisc)) / (qLen * qLen));
                secInt.Y = (float)((-qC * qA - Math.Abs(qB) * Math.Sqrt(qDisc)) / (qLen * qLen));

                // Distances to the line's end are measured in absolute coordinates, with the
                // center added back, and decide the winner when both crossings are valid; in the
                // example that is (4,3).
                float xdif = (oRS.CenterX + firstInt.X - oLS.EndX) * (oRS.CenterX + firstInt.X - oLS.EndX);
                float ydif = (oRS.CenterY + firstInt.Y - oLS.EndY) * (oRS.CenterY + firstInt.Y - oLS.EndY);

                double oneDist = Math.Sqrt(xdif + ydif);

                float xdif2 = (oRS.CenterX + secInt.X - oLS.EndX) * (oRS.CenterX + secInt.X - oLS.EndX);
                ydif = (oRS.CenterY + secInt.Y - oLS.EndY) * (oRS.CenterY + secInt.Y - oLS.EndY);

                double twoDist = Math.Sqrt(xdif2 + ydif);

                // Origin fix.
                secInt.X = secInt.X + oRS.CenterX;
                secInt.Y = secInt.Y + oRS.CenterY;

                firstInt.X = firstInt.X + oRS.CenterX;
                firstInt.Y = firstInt.Y + oRS.CenterY;

                // When both crossings lie on the segment and the arc, the one nearer the line's
                // end is returned; FindSegmentIntersections reverses the line to obtain the other.
                if (IsPointOnLine(firstInt, oLS) &&
                    IsPointOnRadius(firstInt, oRS) &&
                    IsPointOnLine(secInt, oLS) &&
                    IsPointOnRadius(secInt, oRS))
                {
                    if (oneDist > twoDist)
                    {
                        intPoint.X = secInt.X;
                        intPoint.Y = secInt.Y;
                    }
                    else
                    {
                        intPoint.X = firstInt.X;
                        intPoint.Y = firstInt.Y;
                    }
                    foundInt = true;
                }
                else if (IsPointOnLine(firstInt, oLS) &&
                        IsPointOnRadius(firstInt, oRS))
                {
                    intPoint.X = firstInt.X;
                    intPoint.Y = firstInt.Y;
                    foundInt = true;
                }
                else if (IsPointOnLine(secInt, oLS) &&
                        IsPointOnRadius(secInt, oRS))
                {
                    intPoint.X = secInt.X;
                    intPoint.Y = secInt.Y;

                    foundInt = true;
                }

            }
            else if (qDisc == 0)
            {

                // Tangent case: the single point is the foot of the perpendicular from the center;
                // intPoint is written even when the checks below reject it.
                firstInt.X = (float)((qC * qB + sign * qA * Math.Sqrt(qDisc)) / (qLen * qLen));

                firstInt.Y = (float)((-qC * qA + Math.Abs(qB) * Math.Sqrt(qDisc)) / (qLen * qLen));

                intPoint.X = firstInt.X + oRS.CenterX;
                intPoint.Y = firstInt.Y + oRS.CenterY;

                if (IsPointOnLine(intPoint, oLS) &&
                    IsPointOnRadius(intPoint, oRS))
                {
                    foundInt = true;
                }

            }

            return foundInt;

        }

        /// <summary>
        /// Dispatches to the line or arc test; any other segment type gives false.
        /// </summary>
        private bool IsPointOnSegment(PointF pnt, ISegment oSeg)
        {
            if (oSeg.SegmentType == SegmentTypes.Line)
            {
                return IsPointOnLine(pnt, (LineSegment)oSeg);
            }
            else if (oSeg.SegmentType == SegmentTypes.Radius)
            {
                return IsPointOnRadius(pnt, (RadiusSegment)oSeg);
            }
            return false;
        }

        /// <summary>
        /// Two tests. First, the direction from the line's start to the point must match the line's
        /// direction within 0.0001 of a turn, and the point must lie in the line's bounding box
        /// widened by 0.002. Failing that, a point within 0.001 of either end still counts. For
        /// example, on (0,0)→(10,0), the point (5,0.001) passes but (5,0.01) does not.
        /// </summary>
        private bool IsPointOnLine(PointF pnt, LineSegment oLS)
        {
            float dbTol = (float)0.0001;
            float dbApproxTol = (float)0.002;
            bool isPointOnLine = false;
            LineSegment newSeg = new LineSegment(oLS.StartX, oLS.StartY, pnt.X, pnt.Y);

            float dbAngOrig = GetAnAngle(new PointF(oLS.StartX, oLS.StartY), new PointF(oLS.EndX, oLS.EndY));
            float dbAngCheck = GetAnAngle(new PointF(newSeg.StartX, newSeg.StartY), new PointF(newSeg.EndX, newSeg.EndY));

            // The first clause accepts directions that differ by almost a full turn, such as
            // 0.0001 and 6.2831, so lines pointing just below +X still match.
            if (Math.Abs(1 - Math.Abs((dbAngOrig - dbAngCheck) / (2 * Math.PI))) < dbTol ||
                Math.Abs((dbAngOrig - dbAngCheck) / (2 * Math.PI)) < dbTol)
            {
                float sx = oLS.StartX;
                float ex = oLS.EndX;
                if (oLS.StartX > oLS.EndX)
                {
                    sx = oLS.EndX;
                    ex = oLS.StartX;
                }
                float sy = oLS.StartY;
                float ey = oLS.EndY;
                if (oLS.StartY > oLS.EndY)
                {
                    sy = oLS.EndY;
                    ey = oLS.StartY;
                }
                // Strict comparisons against the widened box: a point exactly 0.002 outside it
                // fails.
                if ((((sx - dbApproxTol) < pnt.X) &&
                     ((ex + dbApproxTol) > pnt.X)) &&
                    ((((sy - dbApproxTol) < pnt.Y) &&
                     ((ey + dbApproxTol) > pnt.Y))))
                {
                    isPointOnLine = true;
                }
            }
            else if (ComparePointF(pnt, new PointF(oLS.StartX, oLS.StartY)) == 0 || ComparePointF(pnt, new PointF(oLS.EndX, oLS.EndY)) == 0)
            {
                isPointOnLine = true;
            }
            return isPointOnLine;
        }


        /// <summary>
        /// The point must lie within 0.001 of the circle, and its angle must then fall in the arc's
        /// range with 0.00001 rad of slack. For example, on an arc with start 5.5 and sweep 1.5 (to
        /// 7.0), a point at angle 0.3 misses as 0.3 and as -5.98 but fits as 6.58.
        /// </summary>
        private bool IsPointOnRadius(PointF pnt, RadiusSegment oRS1)
        {
            bool answer = true;
            float dbRad = GetAnAngle(new PointF(oRS1.CenterX, oRS1.CenterY), pnt);
            float dbEndAng = (oRS1.EndAngle + oRS1.StartAngle);
            float dbTest = 0;

            // Points off the circle by more than 0.001 fail at once, before any angle test.
            if (Math.Abs((float)Math.Sqrt(Math.Pow(pnt.X - oRS1.CenterX, 2) 
                + Math.Pow(pnt.Y - oRS1.CenterY, 2)) - oRS1.Radius) <= (.001))
            {
                // Three candidates (angle, minus 2π, plus 2π) cover arcs whose range runs below 0
                // or above 2π, since dbRad is always in [0, 2π).
                for (int j = 0; j < 3; j++)
                {
                    if (j == 0)
                    {
                        dbTest = dbRad;
                    }

                    if (j == 1)
                    {
                        dbTest = (float)(dbRad - (2.0 * Math.PI));
                    }
                    if (j == 2)
                    {
                        dbTest = (float)(dbRad + (2.0 * Math.PI));
                    }

                    answer = true;
                    // A positive sweep covers start to start + sweep, and a negative one covers
                    // start + sweep to start. A zero sweep goes to the negative branch and
                    // excludes nothing, so any point on the circle passes.
                    if (oRS1.EndAngle > 0)
                    {
                        if (dbEndAng < oRS1.StartAngle)
                        {
                            if (dbTest - 0.00001f > dbEndAng &&
                                dbTest + 0.00001f < oRS1.StartAngle)
                            {
                                answer = false;
                            }
                        }
                        else
                        {
                            if ((dbTest + 0.00001f < oRS1.StartAngle) ||
                                (dbTest - 0.00001f > dbEndAng))
                            {
                                answer = false;
                            }
                        }
                    }
                    else
                    {
                        if (dbEndAng < oRS1.StartAngle)
                        {
                            if (dbTest + 0.00001f < dbEndAng ||
                                dbTest - 0.00001f > oRS1.StartAngle)
                            {
                                answer = false;
                            }
                        }
                    }

                    if (answer)
                        break;
                }
            }
            else
            {
                answer = false;
            }
            return answer;
        }
    }
}
