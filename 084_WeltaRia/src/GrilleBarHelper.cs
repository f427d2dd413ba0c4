/*
 * Builds grille bars as lists of line and arc segments, clipped to a source shape, and then
 * reshapes them. FindIntersections pairs parallel source segments through FindTwoParallelSegments.
 * It intersects each bar segment with both members of a pair through FindIntersectionSegment and
 * FindIntersectionPoint, and turns a two-chord result into a closed outline. The truncate methods
 * chain bar outlines and intersection outlines in alternating order through MergeSegments, which
 * joins pieces whose end and start points meet, as found by FindStartSegment and FindEndSegment.
 * FindClosestSegment and FindFarthestSegment pick a segment by its distance from a bar's first
 * segment, skipping segments already in that bar. No state is kept between calls, but several
 * methods consume the intersection lists passed to them.
 */
using System;
using System.Drawing;

using ZALDETIA.CommonLibrary;
using static ZALDETIA.CommonLibrary.Geometry;



namespace WeltaRia
{
    /// <summary>
    /// Has only static methods and no fields, so the methods share nothing but the lists passed to
    /// them.
    /// </summary>
    public class GrilleBarHelper
    {
        #region Public Methods

        //Find all the intersections with a source in sections
        public static SegmentList FindIntersections(SegmentList alGrilleBarSegments, SegmentList alSource, GrilleBarTypes grillebartype)
        {
            ZALDETIAArrayList alPossibleIntersections = new ZALDETIAArrayList();
            SegmentList svIntersections = new SegmentList();
            // One pass per possible starting index: with 4 source segments this is 4/2+1 = 3
            // passes (indexes 0, 1, 2). A pass whose starting segment has no parallel partner
            // later in the list is skipped.
            int iNumParallelSegments = alSource.Count / 2 + 1;

            for (int i = 0; i < iNumParallelSegments; i++)
            {
                // Retrieve two segments that are parallel.
                ISegment segment1 = null;
                ISegment segment2 = null;
                // For a rectangle [bottom, right, top, left], pass 0 pairs bottom with top and
                // pass 1 pairs right with left. Pass 2 finds nothing after top that is parallel to
                // it, so it continues.
                if (!FindTwoParallelSegments(alSource, ref segment1, ref segment2, i))
                    continue;

                for (int j = 0; j < alGrilleBarSegments.Count; j++)
                {
                    ISegment source = alGrilleBarSegments[j];
                    ISegment intersection = null;

                    // A bar segment lying on a source segment is an edge of the shape itself, not
                    // a crossing, so it is excluded.
                    if (IsSegmentInSegments(source, alSource))
                        continue;
                    
                    // A chord is recorded only when the bar segment meets both parallel segments;
                    // meeting just one of them adds nothing.
                    if (FindIntersectionSegment(ref intersection, source, segment1, segment2))
                    {
                        alPossibleIntersections.Add(source.SegmentType);
                        svIntersections.Add(intersection);
                    }
                }
            }

            if (svIntersections.Count > 0)
            {
                // A single chord cannot bound a region, so it is discarded and an empty list is
                // returned. Three or more chords are returned unchanged.
                if (svIntersections.Count == 1)
                {
                    svIntersections.Clear();
                }
                else if (svIntersections.Count == 2)
                {
                    LineSegment firstLineSeg = null;
                    RadiusSegment firstRadiusSeg = null;
                    LineSegment secondLineSeg = null;
                    RadiusSegment secondRadiusSeg = null;
                    ISegment firstSeg = svIntersections[0];
                    ISegment secondSeg = svIntersections[1];

                    if (firstSeg.SegmentType == SegmentTypes.Line)
                        firstLineSeg = (LineSegment)firstSeg;
                    else
                        firstRadiusSeg = (RadiusSegment)firstSeg;

                    if (secondSeg.SegmentType == SegmentTypes.Line)
                        secondLineSeg = (LineSegment)secondSeg;
                    else
                        secondRadiusSeg = (RadiusSegment)secondSeg;

                    // Two chords become a closed four-sided loop. For LineRight the first chord is
                    // reversed and the gaps are bridged. For example, first (0,0)-(10,0) becomes
                    // (10,0)-(0,0) and second is (0,5)-(10,5), so third is (0,0)-(0,5) and fourth
                    // is (10,5)-(10,0), in the order first, third, second, fourth.
                    if (grillebartype == GrilleBarTypes.LineRight)
                    {
                        LineSegment newLineSeg = new LineSegment(firstLineSeg.EndX, firstLineSeg.EndY, firstLineSeg.StartX, firstLineSeg.StartY);
                        svIntersections[0] = newLineSeg;
                        firstLineSeg = newLineSeg;
                        LineSegment thirdLineSeg = new LineSegment(firstLineSeg.EndX, firstLineSeg.EndY, secondLineSeg.StartX, secondLineSeg.StartY);
                        LineSegment fourthLineSeg = new LineSegment(secondLineSeg.EndX, secondLineSeg.EndY, firstLineSeg.StartX, firstLineSeg.StartY);
                        svIntersections.Insert(1, thirdLineSeg);
                        svIntersections.Add(fourthLineSeg);
                    }
                    else if (grillebartype == GrilleBarTypes.LineLeft || grillebartype == GrilleBarTypes.Vertical)
                    {
                        // For LineLeft and Vertical the second chord is reversed instead. The list
                        // ends up as fourth, first, third, second, so each segment starts where
                        // the previous one ends and the last ends where the first starts.
                        LineSegment newLineSeg = new LineSegment(secondLineSeg.EndX, secondLineSeg.EndY, secondLineSeg.StartX, secondLineSeg.StartY);
                        svIntersections[1] = newLineSeg;
                        secondLineSeg = newLineSeg;
                        LineSegment thirdLineSeg = new LineSegment(firstLineSeg.EndX, firstLineSeg.EndY, secondLineSeg.StartX, secondLineSeg.StartY);
                        LineSegment fourthLineSeg = new LineSegment(secondLineSeg.EndX, secondLineSeg.EndY, firstLineSeg.StartX, firstLineSeg.StartY);
                        svIntersections.Insert(0, fourthLineSeg);
                        svIntersections.Insert(2, thirdLineSeg);
                    }
                    else
                    {
                        // For other bar types the chords themselves are dropped and only the two
                        // connecting sides are kept: one from start to start and one from end to
                        // end.
                        svIntersections.Clear();
                        PointF start1 = new PointF();
                        PointF start2 = new PointF();
                        PointF end1 = new PointF();
                        PointF end2 = new PointF();
                        // Arc chords supply their end points through GetStartPoint and
                        // GetEndPoint; otherwise the line coordinates are read directly.
                        if (firstSeg.SegmentType == SegmentTypes.Radius && secondSeg.SegmentType == SegmentTypes.Radius)
                        {
                            start1 = firstRadiusSeg.GetStartPoint();
                            start2 = secondRadiusSeg.GetStartPoint();
                            end1 = firstRadiusSeg.GetEndPoint();
                            end2 = secondRadiusSeg.GetEndPoint();
                        }
                        else
                        {
                            start1 = new PointF(firstLineSeg.StartX, firstLineSeg.StartY);
                            start2 = new PointF(secondLineSeg.StartX, secondLineSeg.StartY);
                            end1 = new PointF(firstLineSeg.EndX, firstLineSeg.EndY);
                            end2 = new PointF(secondLineSeg.EndX, secondLineSeg.EndY);
                        }
                        LineSegment thirdLineSeg = new LineSegment(start1.X, start1.Y, start2.X, start2.Y);
                        LineSegment fourthLineSeg = new LineSegment(end1.X, end1.Y, end2.X, end2.Y);
                        svIntersections.Add(thirdLineSeg);
                        svIntersections.Add(fourthLineSeg);
                    }
                }
            }

            return svIntersections;
        }


        // Find whether or such the souce segment and the 2 given segments will intersect
        public static bool FindIntersectionSegment(ref ISegment intersection, ISegment source, ISegment segment1, ISegment segment2)
        {
            // intersection is assigned only on success; on false the caller's reference is left as
            // it was.
            bool doesIntersect = false;

            PointF point1 = PointF.Empty;
            PointF point2 = PointF.Empty;

            // Both hit points are needed. Because && short-circuits, the second lookup is not made
            // when the first fails.
            if (FindIntersectionPoint(ref point1, source, segment1) && FindIntersectionPoint(ref point2, source, segment2))
            {
                switch (source.SegmentType)
                {
                    case SegmentTypes.Line:
                        doesIntersect = true;
                        intersection = new LineSegment(point1.X, point1.Y, point2.X, point2.Y);
                        break;

                    // An arc bar segment also yields a straight chord between its two hit points,
                    // not an arc.
                    case SegmentTypes.Radius:
                        {
                            doesIntersect = true;
                            intersection = new LineSegment(point1.X, point1.Y, point2.X, point2.Y);
                        }
                        break;

                    // Any other segment type produces no intersection.
                    default:
                        break;
                }
            }
            return doesIntersect;
        }


        /// <summary>
        /// Dispatches on the pair of segment types to a Geometry routine that writes the hit point
        /// into intersectPoint, and returns false when either segment is null. Line-arc and
        /// arc-line both pass the line first, with its direction angle, so GetLineRadiusConnection
        /// gets the same argument order either way. Any pair that is not line-line, line-arc or
        /// arc-line is cast to two arcs.
        /// </summary>
        public static bool FindIntersectionPoint(ref PointF intersectPoint, ISegment source, ISegment segment)
        {
            bool doesIntersect = false;

            if (source == null || segment == null)
                return doesIntersect;
            if (source.SegmentType == SegmentTypes.Line && segment.SegmentType == SegmentTypes.Line)
            {
                LineSegment mSeg = (LineSegment)source;
                LineSegment jSeg = (LineSegment)segment;
                GetAngle(mSeg.StartX, mSeg.StartY, mSeg.EndX, mSeg.EndY);

                doesIntersect = GetLineLineConnection(ref intersectPoint, mSeg.StartX, mSeg.StartY, mSeg.EndX, mSeg.EndY, jSeg.StartX, jSeg.StartY, jSeg.EndX, jSeg.EndY);
                
            }
            else if (source.SegmentType == SegmentTypes.Line && segment.SegmentType == SegmentTypes.Radius)
            {
                LineSegment mSeg = (LineSegment)source;
                RadiusSegment jSeg = (RadiusSegment)segment;
                float jAngle = GetAngle(mSeg.StartX, mSeg.StartY, mSeg.EndX, mSeg.EndY);


                doesIntersect = GetLineRadiusConnection(ref intersectPoint, mSeg.StartX, mSeg.StartY, jAngle, true, mSeg.EndX, mSeg.EndY,
                    jSeg.CenterX, jSeg.CenterY, jSeg.Radius, jSeg.StartAngle, jSeg.EndAngle);

            }
            else if (source.SegmentType == SegmentTypes.Radius && segment.SegmentType == SegmentTypes.Line)
            {
                RadiusSegment mSeg = (RadiusSegment)source;
                LineSegment jSeg = (LineSegment)segment;
                float jAngle = GetAngle(jSeg.StartX, jSeg.StartY, jSeg.EndX, jSeg.EndY);


                doesIntersect = GetLineRadiusConnection(ref intersectPoint, jSeg.StartX, jSeg.StartY, jAngle, true, jSeg.EndX, jSeg.EndY,
                    mSeg.CenterX, mSeg.CenterY, mSeg.Radius, mSeg.StartAngle, mSeg.EndAngle);

            }
            else
            {
                RadiusSegment mSeg = (RadiusSegment)source;
                RadiusSegment jSeg = (RadiusSegment)segment;
                doesIntersect = GetRadiusRadiusConnection(ref intersectPoint, mSeg.CenterX, mSeg.CenterY, mSeg.Radius,
                    mSeg.StartAngle, mSeg.EndAngle, jSeg.CenterX, jSeg.CenterY, jSeg.Radius, jSeg.StartAngle, jSeg.EndAngle);

            }
            return doesIntersect;

        }



        // Find intersections create by line.
        public static bool FindLineIntersection(LineSegment line, ZALDETIAArrayList alIntersections, SegmentList alSource)
        {
            // Returns true when at least one source segment is hit. alIntersections is appended
            // to, not cleared, so earlier contents stay, and each hit is added as a PointF.
            bool findIntersection = false;


            for (int i = 0; i < alSource.Count; i++)
            {
                ISegment tSeg = alSource[i];
                PointF intersectPoint = PointF.Empty;
                // The angle depends only on line, so it is the same for every source segment; the
                // line is described by its start point and this angle rather than by its end
                // point.
                float lineAngle = GetAngle(line.StartX, line.StartY, line.EndX, line.EndY);

                switch (tSeg.SegmentType)
                {
                    case SegmentTypes.Line:
                        // Straight line.
                        LineSegment lineSeg = (LineSegment)tSeg;

                        if (GetLineLineConnection(ref intersectPoint, line.StartX, line.StartY, lineAngle, lineSeg.StartX, lineSeg.StartY, lineSeg.EndX, lineSeg.EndY))
                        {
                            findIntersection = true;
                            alIntersections.Add(intersectPoint);
                        }
                        break;

                    case SegmentTypes.Radius:
                        // Circle.
                        RadiusSegment radiusSeg = (RadiusSegment)tSeg;

                        if (GetLineRadiusConnection(ref intersectPoint, line.StartX, line.StartY, lineAngle, true, 0, 0,
                            radiusSeg.CenterX, radiusSeg.CenterY, radiusSeg.Radius, radiusSeg.StartAngle, radiusSeg.EndAngle))
                        {
                            findIntersection = true;
                            alIntersections.Add(intersectPoint);
                        }
                        break;

                    default:
                        // No intersections.
                        break;
                }
            }

            return findIntersection;
        }


        // Find intersections created by a radius
        public static bool FindRadiusIntersection(RadiusSegment line, ZALDETIAArrayList alIntersections, SegmentList alSource)
        {
            bool blnFindIntersection = false;

            return blnFindIntersection;
        }

        //Check to see if an intersection will happen at least in one position from 
        //two segments at different angle or same angle but not the same position
        public static bool WillIntersect(GrilleBarTypes grillebartype, GrilleBarTypes type)
        {
            bool intersect = false;
            // Two bars of the same diagonal type (both LineRight or both LineLeft) give false.
            // Equal Vertical or Concentric types, or any two different types, give true:
            // (LineRight, LineRight) is false and (LineRight, LineLeft) is true.
            if (grillebartype == type)
            {
                if (grillebartype == GrilleBarTypes.LineRight)
                {
                    intersect = false;
                }
                else if (grillebartype == GrilleBarTypes.LineLeft)
                {
                    intersect = false;
                }
                else
                {
                    intersect = true;
                }
            }
            else
            {
                intersect = true;
            }

            return intersect;
        }


        //Retrieves te first 2 parallel segments comparing each segment with the next segments
        public static bool FindTwoParallelSegments(SegmentList alSource, ref ISegment segment1, ref ISegment segment2, int index)
        {
            bool isParallel = false;
            // index must be within alSource. segment1 is that entry and only later entries are
            // candidates, so each pair is found once, from its earlier member.
            segment1 = alSource[index];
            segment2 = null;

            // On false, segment2 holds the last entry scanned, or null when index is the last
            // entry, so callers should rely on the return value rather than on segment2.
            for (int i = index + 1; i < alSource.Count; i++)
            {
                segment2 = alSource[i];

                if (segment1.SegmentType == SegmentTypes.Line && segment2.SegmentType == SegmentTypes.Line)
                {
                    LineSegment line1 = (LineSegment)segment1;
                    LineSegment line2 = (LineSegment)segment2;

                    // Line pairs match when CompareFloat reports equal angles; a line pair that
                    // does not match moves on to the next candidate.
                    if (ZALDETIA.CommonLibrary.Geometry.CompareFloat(line1.CalculateAngle(), line2.CalculateAngle()) == 0)
                    {
                        isParallel = true;
                        break;
                    }
                    continue;
                }
                // Any two arcs count as parallel without comparing centres or radii, and a line
                // paired with an arc is never a match.
                if (segment1.SegmentType == SegmentTypes.Radius && segment2.SegmentType == SegmentTypes.Radius)
                {
                    isParallel = true;
                    break;
                }
            }

            return isParallel;
        }


        // Find the closest segment
        public static ISegment FindClosestSegment(GrilleBar origBar, SegmentList alSegments)
        {
            // The reference point is the start of the bar's first segment when it is a line, or
            // its end point when it is an arc. Only that first segment is used.
            if (origBar.GrilleBarSegments.Count <= 0)
                return null;

            int closest = 0;
            float distance = 0.0f;
            // The starting bound is large enough that the first measured distance replaces it. If
            // nothing is measured, closest stays 0 and alSegments[0] is returned, so alSegments
            // must not be empty.
            float shortest = 1000000000;

            PointF origPnt = PointF.Empty;
            SegmentTypes shortestType = SegmentTypes.Line;

            ISegment origSeg = origBar.GrilleBarSegments[0];
            LineSegment origLnSeg;
            RadiusSegment origRadisSeg;

            switch (origSeg.SegmentType)
            {
                case SegmentTypes.Line:
                    origLnSeg = (LineSegment)origSeg;
                    origPnt.X = origLnSeg.StartX;
                    origPnt.Y = origLnSeg.StartY;
                    break;

                case SegmentTypes.Radius:
                    origRadisSeg = (RadiusSegment)origSeg;
                    origPnt = origRadisSeg.GetEndPoint();
                    break;
                default:
                    break;
            }


            // iterate through alSegments to find the one which creates the shortest distance from origBar
            for (int i = 0; i < alSegments.Count; i++)
            {
                ISegment compSeg = alSegments[i];

                // Segments belonging to the bar itself would sit at distance zero, so they are
                // skipped.
                if (IsSegmentInSegments(compSeg, origBar.GrilleBarSegments))
                    continue;

                // otherPnt stays PointF.Empty for types other than line and arc, and the check
                // below then skips the segment. Because PointF.Empty is (0,0), a candidate point
                // at the origin is skipped too, and a reference point at the origin causes every
                // candidate to be skipped.
                PointF otherPnt = PointF.Empty;
                switch (compSeg.SegmentType)
                {
                    case SegmentTypes.Line:
                        LineSegment compLnSeg = (LineSegment)compSeg;
                        otherPnt.X = compLnSeg.StartX;
                        otherPnt.Y = compLnSeg.StartY;
                        break;
                    case SegmentTypes.Radius:
                        RadiusSegment compRadisSeg = (RadiusSegment)compSeg;
                        // Candidate arcs are measured from their start point, while the reference
                        // arc uses its end point.
                        otherPnt = compRadisSeg.GetStartPoint();
                        break;
                    default:
                        break;
                }

                // calculate the distance
                if (origPnt != PointF.Empty && otherPnt != PointF.Empty)
                {
                    distance = Distance(origPnt, otherPnt);

                    // check: shortest === distance if false; replace shortest properties with current ones.
                    if (distance < shortest)
                    {
                        shortestType = compSeg.SegmentType;
                        shortest = distance;
                        closest = i;
                    }
                    else if (distance == shortest)
                    {
                        // check: whether the current compSeg is a line, and the shortest coordinates are from a radius.  if yes,
                        // Set the shortest = to the distance and the closest index to the current compSeg.  Line length takes priority over
                        // radius
                        if (shortestType == SegmentTypes.Radius && compSeg.SegmentType == SegmentTypes.Line)
                        {
                            //switch the closest variable.
                            shortestType = compSeg.SegmentType;
                            shortest = distance;
                            closest = i;
                        }
                    }
                }
            }

            // Between two lines or two arcs at equal distance, the earlier index is kept, because
            // only a strictly shorter distance replaces it.
            return alSegments[closest];
        }

        // Find the farthest segment
        public static ISegment FindFarthestSegment(GrilleBar origBar, SegmentList alSegments)
        {
            // Mirrors FindClosestSegment with the comparison reversed, except that candidate arcs
            // are measured from their end point rather than their start point.
            if (origBar.GrilleBarSegments.Count <= 0)
                return null;

            int farthest = 0;
            float distance = 0.0f;
            // Starting at 0, any positive distance replaces the bound. If no candidate is
            // measured, or all candidates are at distance 0, index 0 is returned.
            float longest = 0;

            PointF origPnt = PointF.Empty;
            SegmentTypes shortestType = SegmentTypes.Line;

            ISegment origSeg = origBar.GrilleBarSegments[0];
            LineSegment origLnSeg;
            RadiusSegment origRadisSeg;

            switch (origSeg.SegmentType)
            {
                case SegmentTypes.Line:
                    origLnSeg = (LineSegment)origSeg;
                    origPnt.X = origLnSeg.StartX;
                    origPnt.Y = origLnSeg.StartY;
                    break;

                case SegmentTypes.Radius:
                    origRadisSeg = (RadiusSegment)origSeg;
                    origPnt = origRadisSeg.GetEndPoint();
                    break;
                default:
                    break;
            }


            // iterate through alSegments to find the one which creates the longest distance from origBar
            for (int i = 0; i < alSegments.Count; i++)
            {
                ISegment compSeg = alSegments[i];

                if (IsSegmentInSegments(compSeg, origBar.GrilleBarSegments))
                    continue;

                PointF otherPnt = PointF.Empty;
                switch (compSeg.SegmentType)
                {
                    case SegmentTypes.Line:
                        LineSegment compLnSeg = (LineSegment)compSeg;
                        otherPnt.X = compLnSeg.StartX;
                        otherPnt.Y = compLnSeg.StartY;
                        break;
                    case SegmentTypes.Radius:
                        RadiusSegment compRadisSeg = (RadiusSegment)compSeg;
                        otherPnt = compRadisSeg.GetEndPoint();
                        break;
                    default:
                        break;
                }

                // calculate the distance
                if (origPnt != PointF.Empty && otherPnt != PointF.Empty)
                {
                    distance = Distance(origPnt, otherPnt);

                    // check: longest === distance if false; replace longest properties with current ones.
                    if (distance > longest)
                    {
                        longest = distance;
                        farthest = i;
                    }
                    else if (distance == longest)
                    {
                        // check: whether the current compSeg is a line, and the shortest coordinates are from a radius.  if yes,
                        // Set the longest = to the distance and the farthest index to the current compSeg.  Line length takes priority over
                        // radius
                        if (shortestType == SegmentTypes.Radius && compSeg.SegmentType == SegmentTypes.Line)
                        {
                            //switch the farthest variable.
                            shortestType = compSeg.SegmentType;
                            longest = distance;
                            farthest = i;
                        }
                    }
                }
            }

            // An equal distance keeps the earlier index, since shortestType only leaves Line
            // inside the tie branch, which requires it to be Radius already.
            return alSegments[farthest];
        }


        /// <summary>
        /// Returns true when miniSegment lies within some entry of segmentList of the same kind:
        /// lines are checked with IsLineInLine and arcs with IsRadiusInRadius, and a line is never
        /// matched against an arc. Every entry whose type is not Line is treated as an arc.
        /// </summary>
        public static bool IsSegmentInSegments(ISegment miniSegment, SegmentList segmentList)
        {
            bool isInSegment = false;
            LineSegment lnSegment = null;
            RadiusSegment radSegment = null;

            for (int i = 0; i < segmentList.Count; i++)
            {
                ISegment compareSeg = segmentList[i];

                if (compareSeg.SegmentType == SegmentTypes.Line)
                {
                    lnSegment = (LineSegment)compareSeg;
                    if (miniSegment.SegmentType != SegmentTypes.Line)
                        continue;

                    if (IsLineInLine((LineSegment)miniSegment, lnSegment))
                    {
                        isInSegment = true;
                        break;
                    }
                }
                else
                {
                    radSegment = (RadiusSegment)compareSeg;
                    if (miniSegment.SegmentType != SegmentTypes.Radius)
                        continue;

                    if (IsRadiusInRadius((RadiusSegment)miniSegment, radSegment))
                    {
                        isInSegment = true;
                        break;
                    }
                }

            }

            return isInSegment;
        }


        // Is full size Linesegment within a section's segment.
        public static bool IsLineInLine(LineSegment miniLineSeg, LineSegment lineSeg)
        {
            bool inSegment = false;

            float lineSlope = (float)miniLineSeg.CalculateSlope();
            float contesSegmentSlope = (float)lineSeg.CalculateSlope();

            // Any exception inside the try is swallowed, and the method returns whatever inSegment
            // held at that point.
            try
            {
                // Slopes are compared by absolute value, so slopes 1 and -1 both pass this step
                // and the end-point tests decide. For example, mini (2,2)-(4,4) inside container
                // (0,0)-(10,10) has slope 1 for both lines and both end points on the line, so the
                // result is true.
                inSegment = Math.Abs(lineSlope) == Math.Abs(contesSegmentSlope);
                Line containerLineSeg = new Line(lineSeg.StartX, lineSeg.StartY, lineSeg.EndX, lineSeg.EndY);

                // &= keeps the result false once any test fails, so both end points must lie on
                // the container line.
                inSegment &= IsPointOnLine(containerLineSeg, miniLineSeg.GetStartPoint(), true);
                inSegment &= IsPointOnLine(containerLineSeg, miniLineSeg.GetEndPoint(), true);
            }
            catch
            {
            }

            return inSegment;
        }

        // Is full size radiussegment within a section's segment.
        public static bool IsRadiusInRadius(RadiusSegment miniRadiusSeg, RadiusSegment radiusSeg)
        {
            // The centres and radii must match, and both StartAngle and StartAngle + EndAngle of
            // the inner arc must fall in the outer arc's region. The single & evaluates all four
            // tests even when one has already failed.
            return ComparePointF(new PointF(miniRadiusSeg.CenterX, miniRadiusSeg.CenterY), new PointF(radiusSeg.CenterX, radiusSeg.CenterY)) == 0
                & CompareFloat(miniRadiusSeg.Radius, radiusSeg.Radius) == 0
              & IsAngleInRegion(miniRadiusSeg.StartAngle, radiusSeg.StartAngle, radiusSeg.EndAngle)
              & IsAngleInRegion(miniRadiusSeg.StartAngle + miniRadiusSeg.EndAngle, radiusSeg.StartAngle, radiusSeg.EndAngle)
              ;
        }

        // Checks to see if the bar need to cut two bars
        public static bool IsGrilleBarSplit(GrilleBarList alGrilleBars, int barIndexToBeDeleted)
        {
            bool isSplit = false;

            // Only an interior bar of a list of three or more splits the grille into two parts.
            // With 5 bars, index 2 gives true; index 0, index 4, or any index with 2 bars gives
            // false.
            if (alGrilleBars.Count <= 2 || barIndexToBeDeleted == 0 || barIndexToBeDeleted == alGrilleBars.Count - 1)
            {
                isSplit = false;
            }
            else
            {
                isSplit = true;
            }

            return isSplit;
        }


        //Truncate the grillebar bases on the grillebar type. The functions will see which indexes
        //were removed and inserted, rebuilds the grillebar based on that information.
        public static GrilleBar TruncateGrilleBar(GrilleBarTypes type, int index, GrilleBarList grilleBars, ZALDETIAArrayList intersections)
        {
            GrilleBar newBar = null;

            // All three line types share one routine and Concentric uses the arc routine; any
            // other type leaves newBar null.
            switch (type)
            {
                case GrilleBarTypes.LineRight:
                    newBar = TruncateLineGrilleBar(index, grilleBars, intersections);
                    break;

                case GrilleBarTypes.LineLeft:
                    newBar = TruncateLineGrilleBar(index, grilleBars, intersections);
                    break;

                case GrilleBarTypes.Vertical:
                    newBar = TruncateLineGrilleBar(index, grilleBars, intersections);
                    break;

                case GrilleBarTypes.Concentric:
                    newBar = TruncateRadiusGrilleBar(index, grilleBars, intersections);
                    break;
            }


            return newBar;
        }



        //Truncate line grille bar based on what the first and last elements in Segments represent.
        public static GrilleBar TruncateLineGrilleBar(int index, GrilleBarList grilleBars, ZALDETIAArrayList intersections)
        {
            // intersections is consumed from the front as pieces are used, so the caller's list is
            // shorter afterwards.
            GrilleBar newGrilleBar = new GrilleBar();
            SegmentList segments = new SegmentList();
            int count = 0;

            // Bars and intersection outlines alternate, so there is one merge per piece after the
            // first: 2 bars and 2 intersections give 2 + 2 - 1 = 3 merges.
            count = grilleBars.Count + intersections.Count - 1;

            // With index 0 the chain starts with an intersection; even steps then take bar i/2 and
            // odd steps take the next intersection. 2 bars and 2 intersections merge in the order
            // I0, B0, I1, B1.
            if (index == 0)
            {
                if (intersections.Count > 0)
                {
                    segments = (SegmentList)intersections[0];
                    intersections.RemoveAt(0);
                }

                for (int i = 0; i < count; i++)
                {
                    SegmentList tempSegments = new SegmentList();

                    if (i % 2 == 0)
                    {
                        // A missing bar or intersection leaves tempSegments empty; MergeSegments
                        // describes what an empty list yields.
                        if (grilleBars.Count > i / 2)
                        {
                            tempSegments = grilleBars[i / 2].GrilleBarSegments;
                        }
                    }
                    else
                    {
                        if (intersections.Count >= 1)
                        {
                            tempSegments = (SegmentList)intersections[0];
                            intersections.RemoveAt(0);
                        }
                    }

                    segments = MergeSegments(segments, tempSegments);
                }
            }
            else
            {
                // Otherwise the chain starts with bar 0; even steps take the next intersection and
                // odd steps take bar (i+1)/2, so 2 bars and 1 intersection give B0, I0, B1.
                if (grilleBars.Count >= 1)
                {
                    segments = grilleBars[0].GrilleBarSegments;
                }

                for (int i = 0; i < count; i++)
                {
                    SegmentList tempSegments = new SegmentList();

                    if (i % 2 == 0)
                    {
                        if (intersections.Count >= 1)
                        {
                            tempSegments = (SegmentList)intersections[0];
                            intersections.RemoveAt(0);
                        }
                    }
                    else
                    {
                        if (grilleBars.Count > (i + 1) / 2)
                        {
                            tempSegments = grilleBars[(i + 1) / 2].GrilleBarSegments;
                        }
                    }
                    // The new piece is passed as the top list here, the reverse of the index 0
                    // branch. So the new piece's first segment and the accumulated outline's third
                    // segment are kept, and the sides between are joined.
                    segments = MergeSegments(tempSegments, segments);
                }
            }

            // The whole merged list is added as a single entry of the new bar's GrilleBarSegments.
            newGrilleBar.GrilleBarSegments.Add(segments);

            return newGrilleBar;
        }

        // Truncate radiusgrillebar
        public static GrilleBar TruncateRadiusGrilleBar(int index, GrilleBarList grilleBars, ZALDETIAArrayList intersections)
        {
            return new GrilleBar();
        }

        // Merge two segments togeter based on the the 2 start and the 2 end points.
        public static SegmentList MergeSegments(SegmentList alTopSegment, SegmentList alBottomSegment)
        {
            // Works on four-sided outlines like those FindIntersections builds. Entry 0 comes from
            // the top list and entry 2 from the bottom list, and each other top entry is stretched
            // to meet the first bottom entry that touches it end to start. Top entries that touch
            // nothing are dropped. An empty bottom list leaves only top entry 0, and an empty top
            // list gives an empty result.
            PointF startFirstSegment = PointF.Empty;
            PointF endFirstSegment = PointF.Empty;
            PointF startSecondSegment = PointF.Empty;
            PointF endSecondSegment = PointF.Empty;
            SegmentList allNewSegments = new SegmentList();

            for (int i = 0; i < alTopSegment.Count; i++)
            {
                ISegment newSegment = null;
                ISegment topSegment = alTopSegment[i];
                startFirstSegment = FindStartSegment(topSegment);
                endFirstSegment = FindEndSegment(topSegment);

                if (i == 0)
                {
                    allNewSegments.Add(topSegment);
                }
                else if (i == 2)
                {
                    if (alBottomSegment.Count >= 3)
                    {
                        newSegment = alBottomSegment[2];
                        allNewSegments.Add(newSegment);
                    }
                }
                else
                {
                    for (int j = 0; j < alBottomSegment.Count; j++)
                    {
                        ISegment bottomSegment = null;
                        ISegment finalSegment = null;
                        bottomSegment = alBottomSegment[j];

                        startSecondSegment = FindStartSegment(bottomSegment);
                        endSecondSegment = FindEndSegment(bottomSegment);

                        // When the top ends where the bottom starts, the joined line runs from the
                        // top start to the bottom end: (0,0)-(0,5) with (0,5)-(0,9) becomes
                        // (0,0)-(0,9).
                        if (ComparePointF(endFirstSegment, startSecondSegment) == 0)
                        {
                            switch (topSegment.SegmentType)
                            {
                                case SegmentTypes.Line:
                                    LineSegment endSegment = new LineSegment();
                                    LineSegment lnTopSegment = (LineSegment)topSegment;
                                    // The top segment's type picks the branch, so a line top
                                    // segment needs its touching bottom segment to be a line as
                                    // well, or this cast throws.
                                    LineSegment lnBtmSegment = (LineSegment)bottomSegment;
                                    endSegment.StartX = lnTopSegment.StartX;
                                    endSegment.StartY = lnTopSegment.StartY;
                                    endSegment.EndX = lnBtmSegment.EndX;
                                    endSegment.EndY = lnBtmSegment.EndY;

                                    finalSegment = endSegment;
                                    break;

                                case SegmentTypes.Radius:
                                    finalSegment = new RadiusSegment();

                                    break;
                                default:

                                    break;
                            }

                            allNewSegments.Add(finalSegment);
                            // Only the first touching bottom segment is used for each top entry.
                            break;
                        }

                        // When the bottom ends where the top starts, the joined line runs from the
                        // bottom start to the top end: (0,0)-(0,5) with top (0,5)-(0,9) becomes
                        // (0,0)-(0,9).
                        if (ComparePointF(endSecondSegment, startFirstSegment) == 0)
                        {
                            switch (topSegment.SegmentType)
                            {
                                case SegmentTypes.Line:
                                    LineSegment endSegment = new LineSegment();
                                    LineSegment lnTopSegment = (LineSegment)topSegment;
                                    LineSegment lnBtmSegment = (LineSegment)bottomSegment;
                                    endSegment.StartX = lnBtmSegment.StartX;
                                    endSegment.StartY = lnBtmSegment.StartY;
                                    endSegment.EndX = lnTopSegment.EndX;
                                    endSegment.EndY = lnTopSegment.EndY;

                                    finalSegment = endSegment;
                                    break;

                                case SegmentTypes.Radius:
                                    finalSegment = new RadiusSegment();
                                    break;
                                default:

                                    break;
                            }

                            allNewSegments.Add(finalSegment);
                            break;
                        }

                    }
                }

            }


            return allNewSegments;
        }


        // Truncate and devides a grillebar into two
        public static GrilleBarList TruncateNDevideGrilleBar(GrilleBarTypes type, int index, GrilleBarList grilleBars, ZALDETIAArrayList intersections)
        {
            GrilleBarList newGrilleBars = new GrilleBarList();

            // Concentric goes to the arc routine and the three line types share the line routine;
            // any other type returns an empty list.
            switch (type)
            {
                case GrilleBarTypes.LineRight:
                    newGrilleBars = TruncateNDevideLineGrilleBar(index, grilleBars, intersections);
                    break;

                case GrilleBarTypes.LineLeft:
                    newGrilleBars = TruncateNDevideLineGrilleBar(index, grilleBars, intersections);
                    break;

                case GrilleBarTypes.Vertical:
                    newGrilleBars = TruncateNDevideLineGrilleBar(index, grilleBars, intersections);
                    break;

                case GrilleBarTypes.Concentric:
                    newGrilleBars = TruncateNDevideRadiusGrilleBar(index);
                    break;
            }


            return newGrilleBars;
        }


        public static GrilleBarList TruncateNDevideLineGrilleBar(int index, GrilleBarList grilleBars, ZALDETIAArrayList intersections)
        {
            GrilleBar newGrilleBar = null;
            GrilleBar newGrilleBar2 = new GrilleBar();
            GrilleBar newGrilleBar3 = new GrilleBar();
            GrilleBarList newGrilleBars = new GrilleBarList();
            GrilleBarList grillePatterns1 = new GrilleBarList();
            GrilleBarList grillePatterns2 = new GrilleBarList();
            ZALDETIAArrayList interSections1 = new ZALDETIAArrayList();
            ZALDETIAArrayList interSections2 = new ZALDETIAArrayList();
            SegmentList segmentList = new SegmentList();

            // Bars and intersections before index go to the first part and the rest go to the
            // second. For example, bars B0, B1 and intersections I0, I1 with index 1 give part one
            // B0, I0 and part two B1, I1.
            for (int i = 0; i < index; i++)
            {
                if (grilleBars.Count > i)
                {
                    GrilleBar gBar = grilleBars[i];
                    grillePatterns1.Add(gBar);
                }

                if (intersections.Count > i)
                {
                    SegmentList allSegments = (SegmentList)intersections[i];
                    interSections1.Add(allSegments);
                }
            }

            // The upper bound is the last bar or intersection, and the loop is inclusive, so every
            // item from index on is copied.
            int endCount = Math.Max(grilleBars.Count, intersections.Count) - 1;

            for (int i = index; i <= endCount; i++)
            {
                if (grilleBars.Count > i)
                {
                    GrilleBar gBar = grilleBars[i];
                    grillePatterns2.Add(gBar);
                }

                if (intersections.Count > i)
                {
                    SegmentList allSegments = (SegmentList)intersections[i];
                    interSections2.Add(allSegments);
                }
            }


            int count = grillePatterns1.Count + interSections1.Count - 1;

            // Part one starts from its first bar and alternates: even steps take the next
            // intersection and odd steps take the next bar, so B0 and I0 merge into one outline.
            // It is built only when part one has both a bar and an intersection; otherwise
            // newGrilleBar2 stays empty.
            if (grillePatterns1.Count > 0 && interSections1.Count > 0)
            {
                newGrilleBar = grillePatterns1[0];
                grillePatterns1.RemoveAt(0);
                segmentList = newGrilleBar.GrilleBarSegments;

                // Odd steps read grillePatterns1[0] without a count check, so part one needs as
                // many bars as intersections, or one more.
                for (int i = 0; i < count; i++)
                {
                    SegmentList tempSegments = new SegmentList();

                    if (i % 2 == 0)
                    {
                        if (interSections1.Count >= 1)
                        {
                            tempSegments = (SegmentList)interSections1[0];
                            interSections1.RemoveAt(0);
                        }
                    }
                    else
                    {
                        newGrilleBar = grillePatterns1[0];
                        grillePatterns1.RemoveAt(0);
                        tempSegments = newGrilleBar.GrilleBarSegments;
                    }

                    segmentList = MergeSegments(segmentList, tempSegments);
                }

                newGrilleBar2.GrilleBarSegments.Add(segmentList);
            }

            count = grillePatterns2.Count + interSections2.Count - 1;

            // Part two starts from its first intersection and then alternates bar, intersection,
            // so B1 and I1 become I1 merged with B1.
            if (grillePatterns2.Count > 0 && interSections2.Count > 0)
            {
                segmentList = (SegmentList)interSections2[0];
                interSections2.RemoveAt(0);

                for (int i = 0; i < count; i++)
                {
                    SegmentList tempSegments = new SegmentList();

                    if (i % 2 == 0)
                    {
                        newGrilleBar = grillePatterns2[0];
                        grillePatterns2.RemoveAt(0);
                        tempSegments = newGrilleBar.GrilleBarSegments;
                    }
                    else
                    {
                        // Odd steps read interSections2[0] without a count check, so part two
                        // needs as many intersections as bars, or one more.
                        tempSegments = (SegmentList)interSections2[0];
                        interSections2.RemoveAt(0);
                    }
                    segmentList = MergeSegments(segmentList, tempSegments);
                }

                newGrilleBar3.GrilleBarSegments.Add(segmentList);
            }
            // Both bars are added even when empty, so the result has two entries: the part before
            // index first and the part from index on second.
            newGrilleBars.Add(newGrilleBar2);
            newGrilleBars.Add(newGrilleBar3);

            return newGrilleBars;
        }

        public static GrilleBarList TruncateNDevideRadiusGrilleBar(int index)
        {
            return new GrilleBarList();
        }


        //Find the End of the _Segment Angle
        public static PointF FindEndSegment(ISegment segment)
        {
            // Only a line yields a real end point; any other type returns PointF.Empty, which is
            // (0,0).
            PointF end = PointF.Empty;
            switch (segment.SegmentType)
            {
                case SegmentTypes.Line:
                    LineSegment endLineSeg = (LineSegment)segment;
                    end.X = endLineSeg.EndX;
                    end.Y = endLineSeg.EndY;
                    break;

                case SegmentTypes.Radius:
                    break;

                default:
                    break;
            }

            return end;
        }

        //Find the Start of the _Segment Angle
        public static PointF FindStartSegment(ISegment segment)
        {
            // Lines give their start coordinates and arcs give their GetStartPoint result; other
            // types return PointF.Empty.
            PointF start = PointF.Empty;
            switch (segment.SegmentType)
            {
                case SegmentTypes.Line:
                    LineSegment startLineSeg = (LineSegment)segment;
                    start.X = startLineSeg.StartX;
                    start.Y = startLineSeg.StartY;
                    break;

                case SegmentTypes.Radius:
                    RadiusSegment startRadisSeg = (RadiusSegment)segment;
                    start.X = startRadisSeg.GetStartPoint().X;
                    start.Y = startRadisSeg.GetStartPoint().Y;
                    break;

                default:
                    break;
            }

            return start;
        }
        #endregion
    }
}
