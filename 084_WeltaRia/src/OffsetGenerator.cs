/*
 * Builds offset outlines from drawing primitives. The primitives go to a Truncation with a width,
 * and from each resulting piece the code keeps the pair element that PickPair marks for removal.
 * The instance path starts by setting PrimeContainers, which merges every primitive into one
 * segmentized layer. GetPerimeter then picks the primitives that enclose a point, and GetOffset
 * offsets that perimeter by the uniform Offset. The static GetOffset overloads use no instance
 * state: they segmentize a copy of the caller's list, drop open segments, choose the side from the
 * sign of the offset, prune pieces and extend the results by 0.05.
 */
namespace WeltaRia
{
    using System;
    using Collections = System.Collections;
    using Drawing = System.Drawing;

    public class OffsetGenerator
    {
        /// <summary>
        /// Expected to hold PrimeContainer items, since Init casts each element to that type;
        /// assigning through PrimeContainers rebuilds the merged layer.
        /// </summary>
        private Collections.ArrayList alPrimeContainers;
        /// <summary>
        /// Merged layer built by Init. It is null until PrimeContainers is first set to a non-null
        /// list, and until then GetPerimeter returns an empty list. Setting PrimeContainers to null
        /// later leaves the previous merged layer in place.
        /// </summary>
        private Controls.RenderControl.Primes.LayerContainer oMainLC;
        /// <summary>
        /// NaN whenever the four sides are not known to be equal. For example, Offset = 5 sets all
        /// five fields to 5, and a later OffsetTop = 3 turns this back to NaN while the other sides
        /// stay at 5.
        /// </summary>
        private float fOffset;
        private float fOffsetTop;
        private float fOffsetBottom;
        private float fOffsetLeft;
        private float fOffsetRight;

        public OffsetGenerator()
        {
            fOffset = Single.NaN;
            fOffsetTop = Single.NaN;
            fOffsetBottom = Single.NaN;
            fOffsetLeft = Single.NaN;
            fOffsetRight = Single.NaN;
        }

        public Collections.ArrayList PrimeContainers
        {
            get { return alPrimeContainers; }
            set { alPrimeContainers = value; Init(); }
        }

        public float Offset
        {
            get { return fOffset; }
            set { fOffset = value; fOffsetTop = value; fOffsetBottom = value; fOffsetLeft = value; fOffsetRight = value; }
        }

        public float OffsetTop
        {
            get { return fOffsetTop; }
            // NaN compares unequal to every value, so once Offset is NaN no side setter can
            // restore it; only assigning Offset does.
            set { fOffsetTop = value; if (fOffset != fOffsetTop) { fOffset = Single.NaN; } }
        }

        public float OffsetBottom
        {
            get { return fOffsetBottom; }
            set { fOffsetBottom = value; if (fOffset != fOffsetBottom) { fOffset = Single.NaN; } }
        }

        public float OffsetLeft
        {
            get { return fOffsetLeft; }
            set { fOffsetLeft = value; if (fOffset != fOffsetLeft) { fOffset = Single.NaN; } }
        }

        public float OffsetRight
        {
            get { return fOffsetRight; }
            set { fOffsetRight = value; if (fOffset != fOffsetRight) { fOffset = Single.NaN; } }
        }

        /// <summary>
        /// Returns the primitives in the merged layer that enclose (X, Y), as found by
        /// PrimeHelper.GetEnclosingPrimes; an empty list is returned before any containers are set.
        /// </summary>
        public Collections.ArrayList GetPerimeter(float X, float Y)
        {
            Collections.ArrayList alReturn = new Collections.ArrayList();

            if (oMainLC != null)
            {
                alReturn = Controls.RenderControl.Primes.PrimeHelper.GetEnclosingPrimes(X, Y, oMainLC, false, false);
            }

            return alReturn;
        }

        public Collections.ArrayList GetOffset(float X, float Y)
        {
            return GetOffset(GetPerimeter(X, Y));
        }

        /// <summary>
        /// Offsets a given perimeter, extending and removing on the outside, with the width taken
        /// from the uniform Offset property; a null list gives an empty result. Each piece adds the
        /// pair element at the index PickPair returns for the Remove type.
        /// </summary>
        public Collections.ArrayList GetOffset(Collections.ArrayList alPerimeter)
        {
            Collections.ArrayList alReturn = new Collections.ArrayList();

            if (alPerimeter == null)
            {
                return alReturn;
            }

            Controls.RenderControl.Primes.PrimeContainer oPC = new Controls.RenderControl.Primes.PrimeContainer();
            Controls.RenderControl.Primes.LayerContainer oLC = new Controls.RenderControl.Primes.LayerContainer();

            foreach (object oItem in alPerimeter)
            {
                oLC.AddPrime(oItem);
            }
            oPC.AddLayer(oLC);
            Truncation oOffset = new Truncation(oPC, (Controls.RenderControl.RenderControl)null, ExtendFrom.Outside) { Remove = RemovePair.Outside, Tag = "GenerateGlass", Width = Offset };

            oOffset.SetWidth();

            foreach (TruncationPiece oTP in oOffset.PieceList)
            {
                int iRemove = oTP.PickPair(TruncationPiece.PickType.Remove);

                alReturn.Add(oTP.Pair[iRemove]);
            }

            return alReturn;
        }

        /// <summary>
        /// Drops every segment with an endpoint that meets no endpoint of another segment within
        /// 1/32, leaving only closed chains. The scan restarts after each removal, so a chain
        /// losing its end exposes its next segment wherever that segment lies in the list.
        /// </summary>
        private static void RemoveHangingSegment(ref Collections.ArrayList alPrimes)
        {
            const float fDelta = 1f / 32f;

            for (int i = 0; i < alPrimes.Count; i++)
            {
                Controls.RenderControl.Primes.IDrawItems oI = ((Controls.RenderControl.Primes.IDrawItems)alPrimes[i]);
                bool bI1 = false, bI2 = false;

                for (int j = 0; j < alPrimes.Count; j++)
                {
                    if (i != j)
                    {
                        Controls.RenderControl.Primes.IDrawItems oJ = ((Controls.RenderControl.Primes.IDrawItems)alPrimes[j]);

                        // Each endpoint of i is checked against both endpoints of j, so a
                        // neighbour joined in either direction counts.
                        if (Math.Sqrt(Math.Pow(oI.X1 - oJ.X1, 2) + Math.Pow(oI.Y1 - oJ.Y1, 2)) < fDelta)
                        {
                            bI1 = true;
                        }
                        else if (Math.Sqrt(Math.Pow(oI.X1 - oJ.X2, 2) + Math.Pow(oI.Y1 - oJ.Y2, 2)) < fDelta)
                        {
                            bI1 = true;
                        }
                        if (Math.Sqrt(Math.Pow(oI.X2 - oJ.X1, 2) + Math.Pow(oI.Y2 - oJ.Y1, 2)) < fDelta)
                        {
                            bI2 = true;
                        }
                        else if (Math.Sqrt(Math.Pow(oI.X2 - oJ.X2, 2) + Math.Pow(oI.Y2 - oJ.Y2, 2)) < fDelta)
                        {
                            bI2 = true;
                        }
                        if (bI1 && bI2)
                        {
                            break;
                        }
                    }
                }

                if (!bI1 || !bI2)
                {
                    // Scanning restarts from the first element, so neighbours left hanging by
                    // this removal are checked again.
                    alPrimes.RemoveAt(i);
                    i = -1;
                }
            }
        }

        public static Collections.ArrayList GetOffset(Collections.ArrayList DrawPrimes, float Offset)
        {
            return GetOffset(DrawPrimes, Offset, Drawing.PointF.Empty);
        }

        /// <summary>
        /// Only the copy is segmentized and pruned, so the caller's ArrayList keeps its own
        /// elements and order; a null list gives an empty result.
        /// </summary>
        public static Collections.ArrayList GetOffset(Collections.ArrayList DrawPrimes, float Offset, Drawing.PointF ReferencePoint)
        {
            Collections.ArrayList DrawPrimesOffset = new Collections.ArrayList();

            if (DrawPrimes == null)
            {
                return DrawPrimesOffset;
            }

            Collections.ArrayList DrawPrimesSeg = new Collections.ArrayList();

            foreach (object DrawPrime in DrawPrimes)
            {
                DrawPrimesSeg.Add(DrawPrime);
            }

            Controls.RenderControl.Primes.PrimeHelper.Segmentize(ref DrawPrimesSeg, 0.03f, 0.03f);

            // Pruning runs after Segmentize, so it works on the segmentized pieces; its join
            // distance of 1/32 (0.03125) is just above the 0.03 tolerances passed to Segmentize.
            RemoveHangingSegment(ref DrawPrimesSeg);

            Controls.RenderControl.Primes.PrimeContainer pc = new Controls.RenderControl.Primes.PrimeContainer();
            Controls.RenderControl.Primes.LayerContainer lc = new Controls.RenderControl.Primes.LayerContainer();
            
            foreach (object DrawPrime in DrawPrimesSeg)
            {
                lc.AddPrime(DrawPrime);
            }
            pc.AddLayer(lc);

            Truncation t = new Truncation(pc, (Controls.RenderControl.RenderControl)null, ExtendFrom.Outside);
            t.Tag = "GenerateGlass";

            // PointF.Empty is (0, 0), so a reference point exactly at the origin counts as not
            // given and is never passed to Truncation.
            if (!ReferencePoint.IsEmpty)
            {
                t.ReferencePoint = ReferencePoint;
            }
            // The sign picks the side: Offset = -2 extends and removes on the outside, while 2 or
            // 0 uses the inside. Width keeps the signed value, but both pruning calls below get
            // the magnitude, 2 in either case.
            if (Offset < 0)
            {
                t.Extend = ExtendFrom.Outside;
                t.Remove = RemovePair.Outside;
            }
            else
            {
                t.Extend = ExtendFrom.Inside;
                t.Remove = RemovePair.Inside;
            }

            t.Width = Offset;
            t.SetWidth();

            t.RemovePairsThatCrossedOrigin(System.Math.Abs(Offset));
            t.RemoveHangingPairs(System.Math.Abs(Offset));

            foreach (TruncationPiece oTP in t.PieceList)
            {
                int j = oTP.PickPair(TruncationPiece.PickType.Remove);

                // An element is taken only when the pair list is long enough for PickPair's index;
                // a piece that fails this check adds nothing.
                if (oTP != null && oTP.Pair.Count > j)
                {
                    object o = oTP.Pair[j];
                    if (o is Controls.RenderControl.Primes.DrawArc oArc)
                    {
                        oArc.Group = oTP.Group;
                    }
                    DrawPrimesOffset.Add(o);
                }
            }

            Controls.RenderControl.Primes.PrimeHelper.ExtendPrimes(ref DrawPrimesOffset, 0.05f);

            return DrawPrimesOffset;
        }

        /// <summary>
        /// Copies the primitives held directly by each container, and by each of its layers, into
        /// one new layer. The layer is then segmentized with tolerances of 0.004, finer than the
        /// 0.03 used by the static GetOffset.
        /// </summary>
        private void Init()
        {
            if (alPrimeContainers != null)
            {
                oMainLC = new Controls.RenderControl.Primes.LayerContainer();
                
                foreach (Controls.RenderControl.Primes.PrimeContainer oPC in PrimeContainers)
                {
                    oMainLC.oPrimes.AddRange(oPC.oPrimes.ToArray());

                    foreach(Controls.RenderControl.Primes.LayerContainer oLC in oPC.oLayers)
                    {
                        oMainLC.oPrimes.AddRange(oLC.oPrimes.ToArray());
                    }
                }
                Controls.RenderControl.Primes.PrimeHelper.Segmentize(ref oMainLC, 0.004f, 0.004f);
            }
        }
    }
}
