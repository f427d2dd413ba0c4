/*
 * Finds the outline primitives of a drawing, the primitives that surround a point, and distances
 * between primitives, and it orders containers and layers. GetOuterPrimes gathers primes from a
 * container, or from the layers whose names match keywords, into one LayerContainer. It
 * segmentizes them and scans them along both axes through OuterPrimeInfo wrappers, keeping the
 * primes at the extremes. It then drops duplicates and can sort the result clockwise.
 * GetEnclosingPrimes gathers primes the same way and casts rays from the point into the largest
 * uncovered angular gap until the hits cover 0–360 degrees, and returns the primes hit. The
 * remaining helpers measure distances, sort containers and layers by area and name keywords, clone
 * primes and dispatch intersection tests by prime type.
 */
#region Using Directives

using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;

#endregion Using Directives

namespace DorroTo.RenderControl.Primes
{
    public partial class PrimeHelper
    {
        #region >>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>  METHODS  <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

        /// <summary>
        /// Passing a null keyword list makes the overload below take the container's own primes
        /// plus the primes of every layer.
        /// </summary>
        public static ArrayList GetOuterPrimes(PrimeContainer PC, bool SortClockWise, float SortTolerance, float LoopTolerance)
        {
            return GetOuterPrimes(PC, null, SortClockWise, SortTolerance, LoopTolerance);
        }

        /// <summary>
        /// With keywords, only primes of matching layers are used and the container's top-level
        /// oPrimes are ignored. Without keywords, everything is gathered.
        /// </summary>
        public static ArrayList GetOuterPrimes(PrimeContainer PC, ArrayList LayerNameKeywordList, bool SortClockWise, float SortTolerance, float LoopTolerance)
        {
            LayerContainer InputLC = new LayerContainer();
            if (LayerNameKeywordList != null)
            {
                Regex r = null;
                // Each keyword is compiled as a case-insensitive regex and tested against every
                // layer name. A layer whose name matches several keywords has its primes added
                // once per match.
                foreach (string k in LayerNameKeywordList)
                {
                    r = new Regex(k, RegexOptions.IgnoreCase);
                    if (PC.oLayers != null && PC.oLayers.Count > 0)
                    {
                        foreach (LayerContainer lc in PC.oLayers)
                        {
                            if (r.IsMatch(lc.sLayerName))
                            {
                                foreach (IDrawItems prime in lc.oPrimes) InputLC.AddPrime(prime);
                            }
                        }
                    }
                }
            }
            else
            {
                // The container's own primes go in first, then each layer's primes in layer order.
                foreach (IDrawItems prime in PC.oPrimes) InputLC.AddPrime(prime);
                if (PC.oLayers != null && PC.oLayers.Count > 0)
                {
                    foreach (LayerContainer lc in PC.oLayers)
                    {
                        foreach (IDrawItems prime in lc.oPrimes) InputLC.AddPrime(prime);
                    }
                }
            }
            return GetOuterPrimes(InputLC, SortClockWise, SortTolerance, LoopTolerance);
        }

        /// <summary>
        /// The pipeline is fixed: convert the primes, bail out on degenerate input, segmentize,
        /// collect the extremes on both axes, remove duplicates, then unwrap and optionally sort.
        /// The extreme scan works on the segmentized list, so Segmentize must run before it.
        /// </summary>
        public static ArrayList GetOuterPrimes(LayerContainer InputLC, bool SortClockWise, float SortTolerance, float LoopTolerance)
        {
            var inputPrimes = CloneAndConvertToBasicPrimes(InputLC.oPrimes);
            var limits = RecalculateLimitsPrimes(inputPrimes);
            // Fewer than two primes, or a bounding box thinner than LoopTolerance in width or
            // height, returns the converted primes as they are. In that case they are neither
            // segmentized nor sorted, even when SortClockWise is set.
            if (inputPrimes.Count < 2 || limits.Height < LoopTolerance || limits.Width < LoopTolerance) return inputPrimes;

            // The list is passed by ref, so inputPrimes may refer to a different list afterwards.
            // Everything below uses whatever list it refers to then.
            Segmentize(ref inputPrimes, LoopTolerance, SortTolerance);

            var outerPrimes = GetOuterPrimesMainLoops(inputPrimes, LoopTolerance);
            RemoveDuplicates(outerPrimes, LoopTolerance);

            // The results are the Prime objects held by the OuterPrimeInfo wrappers, taken from
            // the converted list rather than from InputLC.oPrimes.
            ArrayList outerPrimeObjects = new ArrayList(outerPrimes.Select(pi => pi.Prime).ToArray());
            if (SortClockWise) SortPrimesClockWise(ref outerPrimeObjects, true, SortTolerance);

            return outerPrimeObjects;

        }

        /// <summary>
        /// Wraps every prime once, so both axis passes share the same OuterPrimeInfo instances.
        /// This lets the Contains checks in the pass below recognise an entry that was already
        /// collected.
        /// </summary>
        private static List<OuterPrimeInfo> GetOuterPrimesMainLoops(ArrayList inputPrimes, float tolerance)
        {
            List<OuterPrimeInfo> outerPrimes = new List<OuterPrimeInfo>();

            OuterPrimeInfo[] inputPrimeInfo = new OuterPrimeInfo[inputPrimes.Count];
            for (int i = 0; i < inputPrimes.Count; i++)
            {
                // Each wrapper keeps its index into inputPrimes along with the prime and the
                // tolerance.
                inputPrimeInfo[i] = new OuterPrimeInfo(i, inputPrimes[i], tolerance);
            }

            // The same outerPrimes list collects results from the pass with direction true and
            // then the pass with direction false. The false pass only appends primes not already
            // present.
            GetOuterPrimesMainLoop(inputPrimeInfo, outerPrimes, true, tolerance);
            GetOuterPrimesMainLoop(inputPrimeInfo, outerPrimes, false, tolerance);

            return outerPrimes;
        }

        /// <summary>
        /// For each scan value on one axis, finds the primes whose extent on that axis covers the
        /// value. Among them it keeps those with the lowest minimum and those with the highest
        /// maximum on the other axis. Those extreme primes are appended to outerPrimes.
        /// </summary>
        private static void GetOuterPrimesMainLoop(OuterPrimeInfo[] inputPrimeInfo, List<OuterPrimeInfo> outerPrimes, bool direction, float tolerance)
        {
            List<OuterPrimeInfo> primesPerDirVal = new List<OuterPrimeInfo>();
            List<OuterPrimeInfo> maxPrimes = new List<OuterPrimeInfo>();

            // The scan values are the distinct minima, on the scan axis, of the primes whose
            // DirectionMinVal flag is set. Every prime is then tested against each value, so the
            // cost grows with values times primes.
            foreach (var directionVal in inputPrimeInfo.Where(pi => pi.DirectionMinVal).Select(pi => pi.GetMinValue(direction)).Distinct())
            {
                //On each value we process the primes

                primesPerDirVal.Clear();
                maxPrimes.Clear();

                foreach (var primeInfo in inputPrimeInfo)
                {
                    // A prime takes part only if the scan value lies inside its span on this axis,
                    // widened by tolerance on both sides.
                    if (directionVal < primeInfo.GetMinValue(direction) - tolerance) continue;
                    if (directionVal > primeInfo.GetMaxValue(direction) + tolerance) continue;

                    // The first qualifying prime seeds both the low-side list and the high-side
                    // list, so index 0 of each list is always filled for the comparisons below.
                    if (primesPerDirVal.Count == 0)
                    {
                        primesPerDirVal.Add(primeInfo);
                        maxPrimes.Add(primeInfo);
                        continue;
                    }

                    // The prime is compared with the first entry of the low list. For example,
                    // with tolerance 0.01, a seed at 0, a prime at 0.005 and then one at -1: the
                    // 0.005 prime is appended as equal, and the -1 prime resets the list to itself
                    // alone.
                    float testMinVal = primeInfo.GetMinValue(!direction);
                    float minVal = primesPerDirVal[0].GetMinValue(!direction);

                    if (Math.Abs(testMinVal - minVal) < tolerance) //This is an equalish prime
                    {
                        primesPerDirVal.Add(primeInfo);
                    }
                    else if (testMinVal < minVal) //This is a more exterior prime
                    {
                        primesPerDirVal.Clear();
                        primesPerDirVal.Add(primeInfo);
                    }

                    // The same test runs in the other direction on the cross-axis maximum. The
                    // variable testMinVal is reused here to hold maxima, and a larger maximum
                    // replaces the high list.
                    testMinVal = primeInfo.GetMaxValue(!direction);
                    minVal = maxPrimes[0].GetMaxValue(!direction);

                    if (Math.Abs(testMinVal - minVal) < tolerance) //This is an equalish prime
                    {
                        maxPrimes.Add(primeInfo);
                    }
                    else if (testMinVal > minVal) //This is a more exterior prime
                    {
                        maxPrimes.Clear();
                        maxPrimes.Add(primeInfo);
                    }

                }

                // The low and high winners for this scan value are merged into outerPrimes. The
                // Contains check stops a prime found at several scan values from being appended
                // more than once.
                foreach (var maxPrime in primesPerDirVal)
                {
                    if (!outerPrimes.Contains((maxPrime))) outerPrimes.Add(maxPrime);
                }

                foreach (var maxPrime in maxPrimes)
                {
                    if (!outerPrimes.Contains((maxPrime))) outerPrimes.Add(maxPrime);
                }
            }
        }




        /// <summary>
        /// Compares every ordered pair and removes the later-indexed member j whenever it matches
        /// entry i. Lines are compared only with lines and arcs only with arcs, so a line and an
        /// arc are never treated as duplicates.
        /// </summary>
        private static void RemoveDuplicates(List<OuterPrimeInfo> outerPrimes, float tolerance)
        {
            for (int i = 0; i < outerPrimes.Count; i++)
            {
                for (int j = 0; j < outerPrimes.Count; j++)
                {
                    // Removals can shrink the list below i during the inner loop. This guard stops
                    // indexing past the end.
                    if (i >= outerPrimes.Count) break;
                    if (i == j) continue;

                    OuterPrimeInfo piI = outerPrimes[i];
                    OuterPrimeInfo piJ = outerPrimes[j];

                    if (piI.IsLine && piJ.IsLine)
                    {
                        // A non-negative ComparePointsTo result counts as a match for lines.
                        if (piI.Line.ComparePointsTo(piJ.Line, tolerance) >= 0) outerPrimes.RemoveAt(j--);
                    }
                    else if (piI.IsArc && piJ.IsArc)
                    {
                        DrawArc arcI = piI.Arc;
                        DrawArc arcJ = piJ.Arc;

                        // Arc centres must be exactly equal, with no tolerance. The start and end
                        // angles must also match exactly, and only the endpoint comparison uses
                        // tolerance.
                        if (!arcI.CenterX.Equals(arcJ.CenterX)) continue;
                        if (!arcI.CenterY.Equals(arcJ.CenterY)) continue;
                        if (arcI.ComparePointsTo(arcJ, tolerance) < 0) continue;
                        if (arcI.StartAngleRaw != arcJ.StartAngleRaw) continue;
                        if (arcI.EndAngleRaw != arcJ.EndAngleRaw) continue;
                        // Stepping j back after RemoveAt keeps the element that shifted into slot
                        // j from being skipped.
                        outerPrimes.RemoveAt(j--);
                    }
                }
            }
        }

            
        /// <summary>
        /// Flattens every container's top-level and layer primes into one LayerContainer, then runs
        /// the ray search with segmentation.
        /// </summary>
        public static ArrayList GetEnclosingPrimes(float X, float Y, ArrayList PrimeContainers)
        {
            LayerContainer inputPrimes = new LayerContainer();
            foreach (PrimeContainer primeContainer in PrimeContainers)
            {
                // The primes are appended straight to oPrimes rather than through AddPrime.
                inputPrimes.oPrimes.AddRange(primeContainer.oPrimes.ToArray());
                foreach (LayerContainer lc in primeContainer.oLayers) inputPrimes.oPrimes.AddRange(lc.oPrimes.ToArray());
            }
            return GetEnclosingPrimes(X, Y, inputPrimes, true);
        }

        public static ArrayList GetEnclosingPrimes(float X, float Y, PrimeContainer PC)
        {
            // A point outside the container's Limits rectangle returns an empty list before any
            // primes are gathered.
            if (X < PC.Limits.X || X > PC.Limits.X + PC.Limits.Width || Y < PC.Limits.Y || Y > PC.Limits.Y + PC.Limits.Height) return new ArrayList();
            LayerContainer inputPrimes = new LayerContainer();
            foreach (IDrawItems idi in PC.oPrimes)
            {
                inputPrimes.AddPrime(idi);
            }

            if (PC.oLayers != null && PC.oLayers.Count > 0)
            {
                foreach (LayerContainer lc in PC.oLayers)
                {
                    foreach (IDrawItems idi in lc.oPrimes)
                    {
                        inputPrimes.AddPrime(idi);
                    }
                }
            }
            return GetEnclosingPrimes(X, Y, inputPrimes, true);
        }

        /// <summary>
        /// Runs the ray search without debug output.
        /// </summary>
        public static ArrayList GetEnclosingPrimes(float X, float Y, LayerContainer LC, bool NeedSegmentation)
        {
            return GetEnclosingPrimes(X, Y, LC, NeedSegmentation, false);
        }

        /// <summary>
        /// Casts rays from (X, Y) to the edge of the bounding box and records the nearest prime
        /// each ray hits. Each hit prime's endpoints, seen from the point, mark an angular range as
        /// covered. The next ray goes into the middle of the gap between the first two ranges. The
        /// loop stops when coverage reaches 0–360, when a prime is hit a second time, or when a ray
        /// hits nothing.
        /// </summary>
        public static ArrayList GetEnclosingPrimes(float X, float Y, LayerContainer LC, bool NeedSegmentation, bool debug)
        {
            ArrayList alReturn = new ArrayList();
            // Segmentize replaces this method's LC reference, so the limits and oPrimes read below
            // come from the segmentized container.
            if (NeedSegmentation) Segmentize(ref LC, 0.004f, 0.004f);

            // NaN or infinite coordinates, or a point outside the limits, return an empty list.
            if (float.IsNaN(X) || float.IsNaN(Y) || float.IsInfinity(X) || float.IsInfinity(Y) || X < LC.Limits.X || X > LC.Limits.X + LC.Limits.Width || Y < LC.Limits.Y || Y > LC.Limits.Y + LC.Limits.Height) return new ArrayList();

            // With fewer than two primes or a near-zero extent, the lines and arcs are returned
            // without ray casting. The runtime type name must match exactly, so other prime types
            // are excluded.
            if (LC.oPrimes.Count < 2 || LC.Limits.Height < 0.001 || LC.Limits.Width < 0.001)
            {
                for (int i = 0; i < LC.oPrimes.Count; i++)
                {
                    string sType = LC.oPrimes[i].GetType().ToString();
                    if (sType == "DorroTo.RenderControl.Primes.DrawArc" || sType == "DorroTo.RenderControl.Primes.DrawLine") alReturn.Add(LC.oPrimes[i]);
                }
                return alReturn;
            }

            ArrayList alDebugDrawnPrimes = new ArrayList();
            ArrayList alDrawnPrimes = new ArrayList();
            ArrayList alRayCasts = new ArrayList();
            // These four bounds are the edges that every ray ends on.
            float XLim1 = LC.Limits.X;
            float XLim2 = LC.Limits.X + LC.Limits.Width;
            float YLim1 = LC.Limits.Y;
            float YLim2 = LC.Limits.Y + LC.Limits.Height;
            // The angle is in degrees and starts at 0, pointing toward the XLim2 edge. The first
            // iteration is the only one at exactly 0, which the range setup below relies on.
            float fCurrentAngle = 0.0f;
            bool bAllDirectionsCovered = false;
            Color debugColor = Color.Blue;
            int icount = 0;

            while (!bAllDirectionsCovered)
            {
                icount++;
                DrawLine dlTest = null;
                float fCurrentXTest = float.NaN;
                float fCurrentYTest = float.NaN;
                float fX1 = float.NaN;
                float fX2 = float.NaN;
                float fY1 = float.NaN;
                float fY2 = float.NaN;
                float fDist1 = float.NaN;
                float fDist2 = float.NaN;
                float fClosestDist = float.NaN;
                int iClosest = -1;
                PointF pi1 = PointF.Empty;
                PointF pi2 = PointF.Empty;
                float angle = float.NaN;
                IntersectPoint ip = IntersectPoint.None;

                // Each 90-degree sector ends its ray on one edge of the box. Sectors around 0 and
                // 180 fix X at an edge and solve for Y with the tangent. Sectors around 90 and 270
                // fix Y and solve for X by dividing by the tangent.
                if (fCurrentAngle >= 315 || fCurrentAngle < 45) //case 1
                {
                    fCurrentXTest = XLim2;
                    // The degree angle is scaled to radians for Math.Tan. At angle 0 the tangent
                    // is 0, so the ray runs from (X, Y) to (XLim2, Y).
                    fCurrentYTest = (float)(Y + (fCurrentXTest - X) * Math.Tan(fCurrentAngle * 0.0174532925));
                }
                else if (fCurrentAngle >= 45 && fCurrentAngle < 135) //case 2
                {
                    fCurrentYTest = YLim2;
                    // Near 90 degrees the tangent is very large, so fCurrentXTest ends up very
                    // close to X and the ray runs almost straight to the YLim2 edge.
                    fCurrentXTest = (float)(X + (fCurrentYTest - Y) / Math.Tan(fCurrentAngle * 0.0174532925));
                }
                else if (fCurrentAngle >= 135 && fCurrentAngle < 225) //case 3
                {
                    fCurrentXTest = XLim1;
                    fCurrentYTest = (float)(Y + (fCurrentXTest - X) * Math.Tan(fCurrentAngle * 0.0174532925));
                }
                else if (fCurrentAngle >= 225 && fCurrentAngle < 315) //case 4
                {
                    fCurrentYTest = YLim1;
                    fCurrentXTest = (float)(X + (fCurrentYTest - Y) / Math.Tan(fCurrentAngle * 0.0174532925));
                }

                if (!float.IsNaN(fCurrentXTest) && !float.IsNaN(fCurrentYTest))
                    dlTest = new DrawLine(X, Y, fCurrentXTest, fCurrentYTest, 0.0f, debugColor, 0);


                if (dlTest != null)
                {
                    for (int j = 0; j < LC.oPrimes.Count; j++)
                    {
                        if (LC.oPrimes[j] is DrawLine)
                        {
                            // Ray hits use a wider tolerance of 0.04, compared with the 0.004 used
                            // for segmentation.
                            ip = DoTheyIntersect(dlTest, (DrawLine)LC.oPrimes[j], ref pi1, ref pi2, 0.04f);
                        }
                        else if (LC.oPrimes[j] is DrawArc)
                        {
                            ip = DoTheyIntersect(dlTest, (DrawArc)LC.oPrimes[j], ref pi1, ref pi2, ref angle, 0.04f);
                        }

                        // An intersection point that is not reported gets float.MaxValue as its
                        // distance, so only reported points can win the nearest-hit test.
                        if (ip == IntersectPoint.OnOne)
                        {
                            fDist1 = (float)Math.Sqrt(Math.Pow(pi1.Y - Y, 2) + Math.Pow(pi1.X - X, 2));
                            fDist2 = float.MaxValue;
                        }
                        else if (ip == IntersectPoint.OnTwo)
                        {
                            fDist1 = float.MaxValue;
                            fDist2 = (float)Math.Sqrt(Math.Pow(pi2.Y - Y, 2) + Math.Pow(pi2.X - X, 2));
                        }
                        else if (ip == IntersectPoint.OnBoth)
                        {
                            fDist1 = (float)Math.Sqrt(Math.Pow(pi1.Y - Y, 2) + Math.Pow(pi1.X - X, 2));
                            fDist2 = (float)Math.Sqrt(Math.Pow(pi2.Y - Y, 2) + Math.Pow(pi2.X - X, 2));
                        }
                        else continue;

                        // The first prime hit sets the baseline. Later primes replace it only with
                        // a strictly shorter distance, so on ties the lower index is kept.
                        if (float.IsNaN(fClosestDist))
                        {
                            //first one
                            fClosestDist = fDist1 < fDist2 ? fDist1 : fDist2;
                            iClosest = j;
                        }
                        else
                        {
                            //subsequent ones
                            if (fDist1 < fClosestDist)
                            {
                                fClosestDist = fDist1;
                                iClosest = j;
                            }
                            if (fDist2 < fClosestDist)
                            {
                                fClosestDist = fDist2;
                                iClosest = j;
                            }

                        }

                    }

                    if (iClosest >= 0)
                    {
                        if (debug)
                        {
                            alDebugDrawnPrimes.Add(dlTest);
                            alDebugDrawnPrimes.Add(new DrawText(dlTest.X2, dlTest.Y2, 0.2f, debugColor, fCurrentAngle.ToString() + " [" + iClosest.ToString() + "] - " + icount.ToString(), "", 0, 0));
                        }

                        // Hitting a prime that is already recorded ends the whole search. This
                        // also stops the loop when the next angle did not change and the same ray
                        // would be cast again.
                        if (alDrawnPrimes.Contains(iClosest)) break;
                        else alDrawnPrimes.Add(iClosest);

                        if (LC.oPrimes[iClosest] is DrawLine)
                        {
                            DrawLine dl = (DrawLine)LC.oPrimes[iClosest];
                            // Endpoints are rounded to three decimals before their angles are
                            // measured from the point.
                            fX1 = (float)Math.Round(dl.X1, 3);
                            fX2 = (float)Math.Round(dl.X2, 3);
                            fY1 = (float)Math.Round(dl.Y1, 3);
                            fY2 = (float)Math.Round(dl.Y2, 3);
                        }
                        else if (LC.oPrimes[iClosest] is DrawArc)
                        {
                            DrawArc da = (DrawArc)LC.oPrimes[iClosest];
                            fX1 = (float)Math.Round(da.X1, 3);
                            fX2 = (float)Math.Round(da.X2, 3);
                            fY1 = (float)Math.Round(da.Y1, 3);
                            fY2 = (float)Math.Round(da.Y2, 3);
                        }

                        //ensure angle is from same origin
                        float[] aFloats = new float[2]; //{a1, a2}
                        // Both endpoint angles are measured around (X, Y) in degrees, so they can
                        // be compared with the 0–360 coverage ranges.
                        aFloats[0] = Convert.ToSingle(GetAbsoluteAngleInDegrees(ConvertRadiansToDegrees(Math.Atan2(fY1 - Y, fX1 - X))));
                        aFloats[1] = Convert.ToSingle(GetAbsoluteAngleInDegrees(ConvertRadiansToDegrees(Math.Atan2(fY2 - Y, fX2 - X))));


                        // The endpoints are swapped with add and subtract so that aFloats[0] holds
                        // the smaller angle.
                        if (aFloats[0] > aFloats[1])
                        {
                            aFloats[0] += aFloats[1];
                            aFloats[1] = aFloats[0] - aFloats[1];
                            aFloats[0] = aFloats[0] - aFloats[1];
                        }

                        // The ray at 0 crosses a prime that spans angle 0, so its coverage wraps
                        // around. For endpoints at 30 and 330 degrees the two ranges are [0, 30]
                        // and [330, 360].
                        if (fCurrentAngle == 0.0f)
                        {
                            alRayCasts.Add(new float[] { 0.0f, aFloats[0] });
                            alRayCasts.Add(new float[] { aFloats[1], 360.0f });
                        }
                        else
                        {
                            bool bMergedAngles = false;
                            for (int i = 0; i < alRayCasts.Count; i++)
                            {
                                //Regular 0 - 360 ranges
                                float[] aTestFloats = (float[])alRayCasts[i];
                                // A new span whose end meets an existing range's start, or whose
                                // start meets its end, within 0.1 degrees extends that range in
                                // place. Only the first range that fits is changed.
                                if (Math.Abs(aTestFloats[0] - aFloats[1]) <= 0.1)
                                {
                                    aTestFloats[0] = aFloats[0];
                                    bMergedAngles = true;
                                    break;
                                }
                                if (Math.Abs(aTestFloats[1] - aFloats[0]) <= 0.1)
                                {
                                    aTestFloats[1] = aFloats[1];
                                    bMergedAngles = true;
                                    break;
                                }
                            }

                            // After an extension, at most one pair of ranges that now meet is
                            // joined into one. A span that touches no range is inserted at the
                            // front instead, so it becomes alRayCasts[0] for choosing the next
                            // angle.
                            if (bMergedAngles)
                            {
                                bMergedAngles = false;
                                for (int i = 0; i < alRayCasts.Count; i++)
                                {
                                    for (int j = 0; j < alRayCasts.Count; j++)
                                    {
                                        if (i != j)
                                        {
                                            float[] aTestFloats1 = (float[])alRayCasts[i];
                                            float[] aTestFloats2 = (float[])alRayCasts[j];

                                            // A range starting at 0 is never extended downward and
                                            // one ending at 360 is never extended upward. These
                                            // checks keep the wrap-around ends fixed.
                                            if (aTestFloats1[0] != 0.0f && Math.Abs(aTestFloats1[0] - aTestFloats2[1]) <= 0.1)
                                            {
                                                aTestFloats1[0] = aTestFloats2[0];
                                                alRayCasts.RemoveAt(j--);
                                                bMergedAngles = true;
                                                break;
                                            }
                                            if (aTestFloats1[1] != 360.0f && Math.Abs(aTestFloats1[1] - aTestFloats2[0]) <= 0.1)
                                            {
                                                aTestFloats1[1] = aTestFloats2[1];
                                                alRayCasts.RemoveAt(j--);
                                                bMergedAngles = true;
                                                break;
                                            }
                                        }
                                    }
                                    if (bMergedAngles) break;
                                }
                            }
                            else alRayCasts.Insert(0, aFloats);
                        }


                        // All directions count as covered only when a single range [0, 360]
                        // remains.
                        if (alRayCasts.Count == 1)
                        {
                            float[] aTestFloats = (float[])alRayCasts[0];
                            if (aTestFloats[0] == 0.0f && aTestFloats[1] == 360.0f) bAllDirectionsCovered = true;
                        }
                        else if (alRayCasts.Count >= 2)
                        {
                            // The next angle is the midpoint of the smaller gap between the first
                            // two ranges. With [0, 30] and [330, 360], the gap |0 - 360| is
                            // skipped and |30 - 330| = 300 gives an angle of 180. After a hit
                            // spanning [150, 210] is put in front of [0, 30], the gaps 120 and 210
                            // give an angle of 90.
                            float[] aFloats1 = (float[])alRayCasts[0];
                            float[] aFloats2 = (float[])alRayCasts[1];
                            float fDelta = float.MaxValue;

                            for (int i = 0; i < 2; i++) //pick innermost angle to re-cast
                            {
                                float fXdist = Math.Abs(aFloats1[i] - aFloats2[Math.Abs(1 - i)]); //i = 0 -> 1, i = 1 -> 0
                                // A gap of exactly 360 is the distance across the wrap between 0
                                // and 360, not a real gap, so it is skipped.
                                if (fXdist < fDelta && fXdist != 360.0f)
                                {
                                    fDelta = fXdist;
                                    fCurrentAngle = (aFloats1[i] + aFloats2[Math.Abs(1 - i)]) / 2;
                                }
                            }
                        }
                    }
                    else break;
                }
            }

            // Primes are returned in the order the rays first hit them. In debug mode the rays and
            // their labels follow.
            foreach (int i in alDrawnPrimes) alReturn.Add(LC.oPrimes[i]);
            if (debug) foreach (object o in alDebugDrawnPrimes) alReturn.Add(o);

            return alReturn;
        }



        /// <summary>
        /// Returns the perpendicular distance from AtPoint to a line, or for an arc the distance
        /// along the line toward its centre to the crossing point. Any other input, or an arc
        /// result other than OnOne or OnTwo, gives -1.
        /// </summary>
        public static float GetNormalDistance(object DrawPrime, PointF AtPoint)
        {
            float fHorM = 0.0f;
            PointF pRes = new PointF(0.0f, 0.0f);

            IntersectPoint ip;
            PointF pConnect = new PointF(0.0f, 0.0f);
            DrawLine dlConnect = null;

            if (DrawPrime is DrawLine)
            {
                DrawLine dl = (DrawLine)DrawPrime;

                float fDeltaX = dl.X2 - dl.X1;
                // fHorM holds the line's Y difference and fDeltaX its X difference.
                fHorM = dl.Y2 - dl.Y1;

                // The foot of the perpendicular is found by projecting AtPoint onto the infinite
                // extension of the line.
                float fLenSq = fDeltaX * fDeltaX + fHorM * fHorM;
                // The projection is not clamped to the segment. For the line (0,0)-(10,0) and the
                // point (3,4), t is 0.3, the foot is (3,0) and the distance is 4. For the point
                // (15,2), t is 1.5 and the distance is 2. A zero-length line uses t = 0, giving
                // the distance to its first point.
                float fT = fLenSq == 0.0f ? 0.0f : ((AtPoint.X - dl.X1) * fDeltaX + (AtPoint.Y - dl.Y1) * fHorM) / fLenSq;
                pConnect = new PointF(dl.X1 + fT * fDeltaX, dl.Y1 + fT * fHorM);

                return (float)Math.Sqrt(Math.Pow(AtPoint.X - pConnect.X, 2) + Math.Pow(AtPoint.Y - pConnect.Y, 2));
            }
            else if (DrawPrime is DrawArc)
            {
                DrawArc da = (DrawArc)DrawPrime;
                // The connecting line runs from the point to the arc centre, and its crossing with
                // the arc gives the nearest point on the arc.
                dlConnect = new DrawLine(AtPoint.X, AtPoint.Y, da.CenterX, da.CenterY, da.LineWidth, da.LineColor, da.LineStyle);
                float fAngle = 0.0f;

                ip = DoTheyIntersect(dlConnect, da, ref pConnect, ref pRes, ref fAngle);

                if (ip == IntersectPoint.OnOne) return (float)Math.Sqrt(Math.Pow(AtPoint.X - pConnect.X, 2) + Math.Pow(AtPoint.Y - pConnect.Y, 2));
                else if (ip == IntersectPoint.OnTwo) return (float)Math.Sqrt(Math.Pow(AtPoint.X - pRes.X, 2) + Math.Pow(AtPoint.Y - pRes.Y, 2));
            }

            return -1.0f;
        }

        /// <summary>
        /// Compares both endpoints of the first prime with both endpoints of the second and returns
        /// the smallest of the four distances. A prime that is neither a line nor an arc has both
        /// its endpoints at the origin.
        /// </summary>
        public static float GetClosestDistance(object DrawPrime1, object DrawPrime2, out int WhichEnd)
        {
            WhichEnd = -1;
            PointF P1 = new PointF(0.0f, 0.0f);
            PointF P2 = new PointF(0.0f, 0.0f);
            PointF P3 = new PointF(0.0f, 0.0f);
            PointF P4 = new PointF(0.0f, 0.0f);

            if (DrawPrime1 is DrawLine)
            {
                DrawLine dl = (DrawLine)DrawPrime1;
                P1 = new PointF(dl.X1, dl.Y1);
                P2 = new PointF(dl.X2, dl.Y2);
            }
            else if (DrawPrime1 is DrawArc)
            {
                DrawArc da = (DrawArc)DrawPrime1;
                P1 = new PointF(da.X1, da.Y1);
                P2 = new PointF(da.X2, da.Y2);
            }


            if (DrawPrime2 is DrawLine)
            {
                DrawLine dl = (DrawLine)DrawPrime2;
                P3 = new PointF(dl.X1, dl.Y1);
                P4 = new PointF(dl.X2, dl.Y2);
            }
            else if (DrawPrime2 is DrawArc)
            {
                DrawArc da = (DrawArc)DrawPrime2;
                P3 = new PointF(da.X1, da.Y1);
                P4 = new PointF(da.X2, da.Y2);
            }


            ArrayList alPrimeCheck = new ArrayList(new PointF[] { P1, P2 }); //P1 = (x1, y1), P2 = (x2, y2)
            ArrayList alPrimeTestPoints = new ArrayList(new PointF[] { P3, P4 }); //P3 = (x1, y1), P4 = (x2, y2)
            double dMin = 0.0;

            for (int i = 0; i < alPrimeCheck.Count; i++)
            {
                PointF pCheck = (PointF)alPrimeCheck[i];
                double dDist = 0.0;
                for (int j = 0; j < alPrimeTestPoints.Count; j++)
                {
                    PointF pTest = (PointF)alPrimeTestPoints[j];
                    //pythagoras a^2 + b^2 = c^2
                    dDist = Math.Sqrt(Math.Pow(pCheck.X - pTest.X, 2) + Math.Pow(pCheck.Y - pTest.Y, 2));
                    // The first pair seeds the minimum. After that only strictly smaller distances
                    // replace it, so on a tie the earlier pair is kept.
                    if (dDist < dMin || (i == 0 && j == 0))
                    {
                        dMin = dDist;
                        // WhichEnd is 1 when the nearest pair uses the first prime's start point
                        // and 2 when it uses its end point.
                        WhichEnd = i + 1;
                    }
                }
            }
            return Convert.ToSingle(dMin);
        }

        /// <summary>
        /// Orders containers by ascending area, then each container's layers by ascending area. It
        /// then optionally moves containers whose names or first layer names match fixed keywords
        /// toward the end.
        /// </summary>
        public static void SortLayers(ref ArrayList alPrimes, bool SortSGPars)
        {
            ArrayList alPrimeCopy = new ArrayList();

            if (alPrimes.Count > 0) alPrimeCopy.Add(alPrimes[0]);
            for (int i = 1; i < alPrimes.Count; i++)
            {
                PrimeContainer pUnknown = (PrimeContainer)alPrimes[i];
                bool insert = false;
                for (int j = 0; j < alPrimeCopy.Count; j++)
                {
                    PrimeContainer pKnown = (PrimeContainer)alPrimeCopy[j];
                    // Each item is inserted before the first kept item with a strictly larger
                    // area, so items of equal area keep their input order. Areas 4, 2, 4 become 2,
                    // 4, 4.
                    if (pUnknown.Limits.Width * pUnknown.Limits.Height < pKnown.Limits.Height * pKnown.Limits.Width)
                    {
                        alPrimeCopy.Insert(j, pUnknown);
                        insert = true;
                        break;
                    }
                }
                if (!insert) alPrimeCopy.Add(pUnknown);
            }

            // The caller's variable is pointed at a new list, and the original ArrayList is left
            // in its old order.
            alPrimes = alPrimeCopy;

            foreach (PrimeContainer pc in alPrimes)
            {
                ArrayList alLayers = pc.oLayers;
                ArrayList alLayerCopy = new ArrayList();
                if (alLayers.Count > 0) alLayerCopy.Add(alLayers[0]);
                for (int i = 1; i < alLayers.Count; i++)
                {
                    LayerContainer pUnknown = (LayerContainer)alLayers[i];
                    bool insert = false;
                    for (int j = 0; j < alLayerCopy.Count; j++)
                    {
                        LayerContainer pKnown = (LayerContainer)alLayerCopy[j];
                        if (pUnknown.Limits.Width * pUnknown.Limits.Height < pKnown.Limits.Height * pKnown.Limits.Width)
                        {
                            alLayerCopy.Insert(j, pUnknown);
                            insert = true;
                            break;
                        }
                    }
                    if (!insert) alLayerCopy.Add(pUnknown);
                }
                pc.oLayers = alLayerCopy;
            }

            if (SortSGPars)
            {
                ArrayList alKeyWords = new ArrayList();
                Regex rCluster = new Regex("cluster", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                Regex rCaming = new Regex("caming", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                Regex rText = new Regex(@"text", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                Regex rBox = new Regex(@"box", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                Regex rChannel = new Regex(@"channel", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                Regex rSpacer = new Regex(@"spacer", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                Regex rInterior = new Regex(@"backer", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                Regex rGlass = new Regex(@"glass", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                Regex rConstruction = new Regex(@"construction", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                Regex rSingle = new Regex(@"single", RegexOptions.IgnoreCase | RegexOptions.IgnorePatternWhitespace);
                // Each keyword pass moves its matches to the end, so the last pass decides the
                // tail. Containers matching "text" end up last, those matching "backer" just
                // before them, and so on back to "glass".
                alKeyWords.Add(rGlass);
                alKeyWords.Add(rCluster);
                alKeyWords.Add(rCaming);
                alKeyWords.Add(rConstruction);
                alKeyWords.Add(rBox);
                alKeyWords.Add(rChannel);
                alKeyWords.Add(rSpacer);
                alKeyWords.Add(rInterior);
                alKeyWords.Add(rText);

                foreach (Regex r in alKeyWords)
                {
                    int iBottomLoop = 0;
                    for (int i = 0; i < alPrimes.Count; i++)
                    {
                        PrimeContainer pc = (PrimeContainer)alPrimes[i];
                        LayerContainer lc = null;
                        if (pc.oLayers.Count > 0)
                        {
                            // lc is taken before the "single" layers are moved, so the keyword
                            // test below uses the layer that was first at this point.
                            lc = (LayerContainer)pc.oLayers[0];
                            for (int j = 0; j < pc.oLayers.Count; j++)
                            {
                                LayerContainer lcTest = (LayerContainer)pc.oLayers[j];
                                // A layer whose name contains "single" is moved to the front of
                                // the container's layer list. Earlier layers shift down one slot.
                                if (rSingle.IsMatch(lcTest.sLayerName))
                                {
                                    //resort the layers
                                    pc.oLayers.RemoveAt(j);
                                    pc.oLayers.Insert(0, lcTest);
                                }
                            }

                            if (r.IsMatch(lc.sLayerName) || r.IsMatch(pc.sName))
                            {
                                // iBottomLoop counts the containers already moved to the end in
                                // this pass. They are not moved again.
                                if (i < alPrimes.Count - iBottomLoop)
                                {
                                    // Stepping i back re-examines the container that slid into
                                    // slot i after the removal.
                                    alPrimes.RemoveAt(i--);
                                    alPrimes.Add(pc);
                                    iBottomLoop++;
                                }
                            }
                        }
                    }
                }
            }
        }
        #endregion >>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>> END METHODS <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<




        /// <summary>
        /// The type argument is ignored.
        /// </summary>
        public static object GetClone(string type, object prime)
        {
            return GetClone(prime);
        }

        /// <summary>
        /// Returns the object's own ICloneable copy, or null for objects that do not implement
        /// ICloneable.
        /// </summary>
        public static object GetClone(object prime)
        {
            if (prime is ICloneable) return ((ICloneable)prime).Clone();
            return null;
        }



        #region >>>>>>>>>>>>>>>>>>>>>>>>>  INTERSECTION ALGORITHMS  <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<
        /// <summary>
        /// Uses the default tolerance of 0.004.
        /// </summary>
        public static IntersectPoint DoTheyIntersect(object oPrime1, object oPrime2, out PointF p1, out PointF p2, out float angle)
        {
            return DoTheyIntersect(oPrime1, oPrime2, out p1, out p2, out angle, 0.004f);
        }


        /// <summary>
        /// Dispatches on the runtime types of the two primes. The outputs start at zero, and a pair
        /// that is not made of lines and arcs returns Fail.
        /// </summary>
        public static IntersectPoint DoTheyIntersect(object oPrime1, object oPrime2, out PointF p1, out PointF p2, out float angle, float fTolerance)
        {
            p1 = new PointF(0.0f, 0.0f);
            p2 = new PointF(0.0f, 0.0f);
            angle = 0.0f;

            if (oPrime1 is DrawLine && oPrime2 is DrawLine)
                return DoTheyIntersect((DrawLine)oPrime1, (DrawLine)oPrime2, ref p1, ref p2, fTolerance);

            if (oPrime1 is DrawLine && oPrime2 is DrawArc)
                return DoTheyIntersect((DrawLine)oPrime1, (DrawArc)oPrime2, ref p1, ref p2, ref angle, fTolerance);

            // For an arc paired with a line, the arguments are swapped so the line always comes
            // first. The reported points then follow the line–arc form of the test.
            if (oPrime1 is DrawArc && oPrime2 is DrawLine)
                return DoTheyIntersect((DrawLine)oPrime2, (DrawArc)oPrime1, ref p1, ref p2, ref angle, fTolerance);

            if (oPrime1 is DrawArc && oPrime2 is DrawArc)
                return DoTheyIntersect((DrawArc)oPrime1, (DrawArc)oPrime2, ref p1, ref p2, ref angle, fTolerance);

            return IntersectPoint.Fail;
        }


        /// <summary>
        /// Uses the default tolerance of 0.004.
        /// </summary>
        public static bool GetIntersectPoints(DrawLine oPrime1, DrawLine oPrime2, ref PointF p1, ref PointF p2)
        {
            return GetIntersectPoints(oPrime1, oPrime2, ref p1, ref p2, 0.004f);
        }
        #endregion >>>>>>>>>>>>>>>>>>>>>>>>>> END INTERSECTION ALS <<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<<

    }
}
