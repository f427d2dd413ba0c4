/*
 * Moves drawing primes by an offset, rebuilds the bounding rectangles of prime containers, layers
 * and prime lists, and converts those rectangles to pixel space. It also covers colour matrices,
 * the decomposition of regions and rectangles into lines and arcs, arc bounds and angle wrapping.
 * SetStartPointBy hands each container's own prime list and each layer's list to
 * SetPrimesStartPointBy, which shifts every item and returns their union, and that union is
 * written into the Limits properties. The RecalculateLimits overloads all end in the internal
 * five-argument versions, which walk container, then layers, then primes, and overwrite every
 * Limits they pass. ZeroStartPoint must read the start point first, then shift, then recalculate,
 * because the recalculation depends on the shifted coordinates.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;


namespace DorroTo.RenderControl.Primes
{
	public partial class PrimeHelper
	{
		/// <summary>
		/// Shifts every prime of each top-level container by (dX, dY) and rewrites the Limits of
		/// the container and each of its layers. Child containers are only re-measured here, from
		/// their own primes as they stand.
		/// </summary>
		public static void SetStartPointBy(ref ArrayList primeContainers, float dX, float dY, bool includeInvisibleLayersLimit)
		{
			foreach (PrimeContainer primeContainer in primeContainers)
			{
				// Stays (0,0,0,0) when the container has neither own primes nor layers, and in
				// that case Limits is not written at all.
				RectangleF primeLimits = new RectangleF(0, 0, 0, 0);
				bool firstTime = true;
				if (primeContainer.oPrimes.Count > 0)
				{
					// The container's own primes seed its bounds. Layer bounds are unioned onto
					// them below.
					primeLimits = SetPrimesStartPointBy(ref primeContainer.oPrimes, dX, dY);
					primeContainer.Limits = primeLimits;
					firstTime = false;
				}

				if (primeContainer.oLayers.Count > 0)
				{
					foreach (LayerContainer oLayer in primeContainer.oLayers)
					{
						if (oLayer.oPrimes.Count > 0)
						{
							// Invisible layers are still moved and get their own Limits. The flag
							// decides only whether they count toward the container's bounds.
							RectangleF layerLimits = new RectangleF(0, 0, 0, 0);
							var primes = oLayer.oPrimes;
							layerLimits = SetPrimesStartPointBy(ref primes, dX, dY);
							// add in limits
							oLayer.Limits = layerLimits;
							// The non-short-circuit "|" gives the same result here as "||". A
							// layer counts if it is visible or if the caller asked for invisible
							// layers.
							if (!oLayer.Invisible | includeInvisibleLayersLimit)
							{
								// Seeding from the first counted layer avoids a union with the
								// (0,0,0,0) start value, which would stretch the bounds out to the
								// origin.
								if (firstTime)
								{
									primeLimits = layerLimits;
									firstTime = false;
								}
								else
								{
									primeLimits = RectangleF.Union(primeLimits, layerLimits);
								}
							}
						}
					}
					// When layers exist but none of them counts and there are no own primes, this
					// writes (0,0,0,0).
					primeContainer.Limits = primeLimits;
				}

				// Iterate child primes containers
				foreach (PrimeContainer primeContainerChild in primeContainer.Children)
				{
					// recalculateChildren is true, so the whole subtree under each child gets
					// fresh Limits.
					RecalculateLimits(primeContainerChild, includeInvisibleLayersLimit, true);
				}
			}
		}
        
		/// <summary>
		/// Moves each item in drawPrimes in place by (dX, dY) and returns the union of their bounds
		/// after the move. An empty list returns (0,0,0,0).
		/// </summary>
		public static RectangleF SetPrimesStartPointBy(ref ArrayList drawPrimes, float dX, float dY)
		{
			RectangleF returnLimits = new RectangleF(0, 0, 0, 0);
			for (int i = 0; i < drawPrimes.Count; i++)
			{
				RectangleF primeLimits = new RectangleF(0, 0, 0, 0);
				// Dispatch uses the exact runtime type name. An item of any type not listed keeps
				// primeLimits at (0,0,0,0), and that value then takes part in the union like any
				// other.
				switch (drawPrimes[i].GetType().ToString())
				{
					case "DorroTo.RenderControl.Primes.DrawLine":
						((DrawLine)drawPrimes[i]).X1 = ((DrawLine)drawPrimes[i]).X1 + dX;
						((DrawLine)drawPrimes[i]).X2 = ((DrawLine)drawPrimes[i]).X2 + dX;
						((DrawLine)drawPrimes[i]).Y1 = ((DrawLine)drawPrimes[i]).Y1 + dY;
						((DrawLine)drawPrimes[i]).Y2 = ((DrawLine)drawPrimes[i]).Y2 + dY;
						primeLimits = ((DrawLine)drawPrimes[i]).GetThisPrimeRect();
						break;
					case "DorroTo.RenderControl.Primes.DrawArc":
						((DrawArc)drawPrimes[i]).X1 = ((DrawArc)drawPrimes[i]).X1 + dX;
						((DrawArc)drawPrimes[i]).X2 = ((DrawArc)drawPrimes[i]).X2 + dX;
						((DrawArc)drawPrimes[i]).CenterX = ((DrawArc)drawPrimes[i]).CenterX + dX;
						((DrawArc)drawPrimes[i]).CornerX = ((DrawArc)drawPrimes[i]).CornerX + dX;
						((DrawArc)drawPrimes[i]).Y1 = ((DrawArc)drawPrimes[i]).Y1 + dY;
						((DrawArc)drawPrimes[i]).Y2 = ((DrawArc)drawPrimes[i]).Y2 + dY;
						((DrawArc)drawPrimes[i]).CenterY = ((DrawArc)drawPrimes[i]).CenterY + dY;
						((DrawArc)drawPrimes[i]).CornerY = ((DrawArc)drawPrimes[i]).CornerY + dY;

						// GetArcBounds(DrawArc) is an instance method, so a throwaway PrimeHelper
						// is created. The stored RectF is refreshed so that later readers, such as
						// GetLimitsLineArc, see the moved bounds.
						primeLimits = new PrimeHelper().GetArcBounds((DrawArc)drawPrimes[i]);
						((DrawArc)drawPrimes[i]).RectF = primeLimits;

						break;
					case "DorroTo.RenderControl.Primes.DrawText":
						((DrawText)drawPrimes[i]).X1 = ((DrawText)drawPrimes[i]).X1 + dX;
						((DrawText)drawPrimes[i]).Y1 = ((DrawText)drawPrimes[i]).Y1 + dY;
						primeLimits = ((DrawText)drawPrimes[i]).GetThisPrimeRect();
						break;
                    case "DorroTo.RenderControl.Primes.DrawDimensionLine":
                        ((DrawDimensionLine)drawPrimes[i]).X1 = ((DrawDimensionLine)drawPrimes[i]).X1 + dX;
						((DrawDimensionLine)drawPrimes[i]).X2 = ((DrawDimensionLine)drawPrimes[i]).X2 + dX;
						((DrawDimensionLine)drawPrimes[i]).Y1 = ((DrawDimensionLine)drawPrimes[i]).Y1 + dY;
						((DrawDimensionLine)drawPrimes[i]).Y2 = ((DrawDimensionLine)drawPrimes[i]).Y2 + dY;
						primeLimits = ((DrawDimensionLine)drawPrimes[i]).GetThisPrimeRect();
						break;
					case "DorroTo.RenderControl.Primes.DrawRegion":
						// A region is moved item by item: line items by their end points, arc
						// items by their centre and the origin of their bounding rect.
						var thisRegion = (DrawRegion)drawPrimes[i];
						var regionItemsRegion = thisRegion.RegionItems;
                        for (int j = 0; j < regionItemsRegion.Count; j++)
						{
							var regionEntity = (DrawRegion.RegionItem) regionItemsRegion[j];
							switch (regionEntity.Type)
							{
								case DrawRegion.RegionType.Line:
								{
									var itemInner = (DrawRegion.RegionLine)regionEntity.Item;
									itemInner.X1 += dX;
									itemInner.X2 += dX;
									itemInner.Y1 += dY;
									itemInner.Y2 += dY;
									// Line items rebuild their own rect after the move. Arc items
									// shift rect.X and rect.Y directly instead, keeping width and
									// height.
									itemInner.RecalcRect();
									break;
								}
								case DrawRegion.RegionType.Arc:
								{
									var itemInner = (DrawRegion.RegionArc)regionEntity.Item;
									itemInner.CenterX += dX;
									itemInner.CenterY += dY;
									itemInner.rect.X += dX;
									itemInner.rect.Y += dY;
									break;
								}
							}
						}

						// The region's bounds are read only after every inner item has moved.
						primeLimits = thisRegion.GetThisPrimeRect();
						break;
					case "DorroTo.RenderControl.Primes.DrawConnectionPoint":
						var thisPrime1 = (DrawConnectionPoint)drawPrimes[i];
						thisPrime1.X1 = thisPrime1.X1 + dX;
						thisPrime1.X2 = thisPrime1.X2 + dX;
						thisPrime1.Y1 = thisPrime1.Y1 + dY;
						thisPrime1.Y2 = thisPrime1.Y2 + dY;
						primeLimits = thisPrime1.GetThisPrimeRect();
						break;
					case "DorroTo.RenderControl.Primes.DrawEllipse":
						var thisPrime2 = (DrawEllipse)drawPrimes[i];
						thisPrime2.X1 = thisPrime2.X1 + dX;
						thisPrime2.Y1 = thisPrime2.Y1 + dY;
						primeLimits = thisPrime2.GetThisPrimeRect();
						break;
					case "DorroTo.RenderControl.Primes.DrawEllipticalArc":
						var thisPrime3 = (DrawEllipticalArc)drawPrimes[i];
						thisPrime3.X = thisPrime3.X + dX;
						thisPrime3.Y = thisPrime3.Y + dY;
						primeLimits = thisPrime3.GetThisPrimeRect();
						break;
					case "DorroTo.RenderControl.Primes.DrawRectangle":
						var thisPrime4 = (DrawRectangle)drawPrimes[i];
						thisPrime4.X1 = thisPrime4.X1 + dX;
						thisPrime4.Y1 = thisPrime4.Y1 + dY;
						primeLimits = thisPrime4.GetThisPrimeRect();
						break;
					// The image prime's bounds are read as they are. No coordinate of it is
					// changed here.
					case "DorroTo.RenderControl.Primes.DrawImage":
						primeLimits = ((DrawImage)drawPrimes[i]).GetThisPrimeRect();
						break;
					// The mesh case goes through a separate method (see the comment on
					// SetMeshStartPointBy).
					case "DorroTo.RenderControl.Primes.Draw3DMesh":
						primeLimits = SetMeshStartPointBy(drawPrimes[i], dX, dY);
						break;
				}

				// now need to deal with limits
				if (i == 0)
				{
					// The first item seeds the union so that the (0,0,0,0) start value never joins
					// it.
					returnLimits = primeLimits;
				}
				else
				{
					returnLimits = RectangleF.Union(returnLimits, primeLimits);
				}
			}
			return returnLimits;
		}

		// The mesh case of SetPrimesStartPointBy, in its own method so that the 2D primes move where WPF
		// (PresentationCore, which the mesh's positions need) is absent.
		private static RectangleF SetMeshStartPointBy(object prime, float dX, float dY)
		{
			// Each position is replaced with a new Point3D, because Point3D is a struct and a copy
			// returned by the indexer cannot be edited in place. Z is kept as it was.
			var thisMesh = (Draw3DMesh)prime;
			// A null or empty Positions collection is skipped, and the mesh's own rect is still
			// returned.
			if ((thisMesh.Positions != null) && (thisMesh.Positions.Count > 0))
			{
				for (int j = 0; j < thisMesh.Positions.Count; j++)
				{
					thisMesh.Positions[j] = new System.Windows.Media.Media3D.Point3D(thisMesh.Positions[j].X + dX, thisMesh.Positions[j].Y + dY, thisMesh.Positions[j].Z);
				}
			}
			return thisMesh.GetThisPrimeRect();
		}

		/// <summary>
		/// Same as the four-argument form, with dimension lines and text kept in the bounds.
		/// </summary>
		public static void ZeroStartPoint(ref ArrayList primeContainers, bool includeInvisibleLayersLimit)
		{
			ZeroStartPoint(ref primeContainers, includeInvisibleLayersLimit, false);
		}

		public static void ZeroStartPoint(ref ArrayList primeContainers)
		{
			ZeroStartPoint(ref primeContainers, false, false);
		}

        /// <summary>
        /// One flag here hides both dimension lines and text from the bounds used after the move.
        /// </summary>
        public static void ZeroStartPoint(ref ArrayList primeContainers, bool includeInvisibleLayersLimit, bool hideDimensionLinesAndText)
        {
	        ZeroStartPoint(primeContainers, includeInvisibleLayersLimit, hideDimensionLinesAndText, hideDimensionLinesAndText);
        }

        internal static void ZeroStartPoint(ArrayList primeContainers, bool includeInvisibleLayersLimit, bool hideDimensionLines, bool hideText)
        {
            // GetStartPoint yields the offset to remove, with dimension lines and text left out as
            // requested. The shift below moves everything by its negation, so that point lands at
            // (0,0).
            GetStartPoint(primeContainers, out float dX, out float dY, hideDimensionLines, hideText);
            // The shift always counts invisible layers when it writes limits. The caller's flag
            // only applies in the recalculation that follows, which overwrites those limits.
            SetStartPointBy(ref primeContainers, -dX, -dY, true);

            // Children are recalculated too, so every Limits in the tree matches the moved
            // coordinates.
            RecalculateLimits(primeContainers, includeInvisibleLayersLimit, hideDimensionLines, hideText, true);
        }

		/// <summary>
		/// All three public overloads below end in the internal five-argument form, with dimension
		/// lines and text included.
		/// </summary>
		public static RectangleF RecalculateLimits(ref ArrayList primeContainers)
		{
			return RecalculateLimits(ref primeContainers, false);
		}

		public static RectangleF RecalculateLimits(ref ArrayList primeContainers, bool includeInvisibleLayersLimit)
		{
			return RecalculateLimits(primeContainers, includeInvisibleLayersLimit, false);
		}

		public static RectangleF RecalculateLimits(ArrayList primeContainers, bool includeInvisibleLayersLimit, bool recalculateChildren)
		{
			return RecalculateLimits(primeContainers, includeInvisibleLayersLimit, false, false, recalculateChildren);
		}

        /// <summary>
        /// Returns the union of every top-level container's bounds and rewrites each container's
        /// Limits (and its children's when asked). An empty list returns RectangleF.Empty.
        /// </summary>
        internal static RectangleF RecalculateLimits(ArrayList primeContainers, bool includeInvisibleLayersLimit, bool hideDimensionLines, bool hideText, bool recalculateChildren)
        {
            RectangleF limits = RectangleF.Empty;
            bool firstTime = true;
            foreach (PrimeContainer primeContainer in primeContainers)
            {
                RectangleF localLimits = RecalculateLimits(primeContainer, includeInvisibleLayersLimit, hideDimensionLines, hideText, recalculateChildren);
                // Containers whose bounds come back Empty are left out, unless invisible layers
                // are included, in which case even an Empty result joins the union.
                if (localLimits != RectangleF.Empty | includeInvisibleLayersLimit)
                {
                    if (firstTime)
                    {
                        limits = localLimits;
                        firstTime = false;
                    }
                    else
                    {
                        limits = RectangleF.Union(limits, localLimits);
                    }
                }
            }
            // Example: containers bounded by (0,0,10,10) and (20,5,5,5) union to (0,0,25,10).
            return limits;
        }

        /// <summary>
        /// Recalculate Prime container limits
        /// </summary>
        /// <param name="primeContainer"></param>
        /// <param name="includeInvisibleLayersLimit">
        ///     True to recalculate limits on all layers,
        ///     False to only include limits from visible layers (default)
	    /// </param>
        /// <returns></returns>
		public static RectangleF RecalculateLimits(PrimeContainer primeContainer, bool includeInvisibleLayersLimit)
		{
			// Children are not recalculated by this overload.
			return RecalculateLimits(primeContainer, includeInvisibleLayersLimit, false);
		}

        /// <summary>
        /// Recalculate Prime container limits
        /// </summary>
        /// <param name="primeContainer"></param>
        /// <param name="includeInvisibleLayersLimit">
        ///     True to recalculate limits on all layers,
        ///     False to only include limits from visible layers (default)
	    /// </param>
        /// <param name="recalculateChildren">True to also recalculate the Limits property on any child PrimeContainers</param>
        /// <returns></returns>
		public static RectangleF RecalculateLimits(PrimeContainer primeContainer, bool includeInvisibleLayersLimit, bool recalculateChildren)
		{
            // Dimension lines and text are both included.
            return RecalculateLimits(primeContainer, includeInvisibleLayersLimit, false, false, recalculateChildren);
        }

		/// <summary>
		/// Writes the container's Limits from its own primes and its layers, and recurses into
		/// children when asked. The result is RectangleF.Empty if nothing qualifies.
		/// </summary>
		internal static RectangleF RecalculateLimits(PrimeContainer primeContainer, bool includeInvisibleLayersLimit, bool hideDimensionLines, bool hideText, bool recalculateChildren)
        {
			RectangleF limits = RectangleF.Empty;
            bool first = true;

            // Hiding only applies when invisible layers are excluded. Asking for all layers also
            // brings dimension lines and text back into the bounds.
            bool hideDimensionLinesActual = hideDimensionLines && !includeInvisibleLayersLimit;
            bool hideTextActual = hideText && !includeInvisibleLayersLimit;

            if (primeContainer.oPrimes != null && primeContainer.oPrimes.Count > 0)
			{
                RectangleF tempLimits = RecalculateLimitsPrimes(primeContainer.oPrimes, hideDimensionLinesActual, hideTextActual);
                // An Empty result from the own primes is kept only when invisible layers are
                // included. Otherwise the first layer seeds the bounds instead.
                if (tempLimits != RectangleF.Empty || includeInvisibleLayersLimit)
                {
                    limits = tempLimits;
                    first = false;
                }
            }

			if (primeContainer.oLayers != null && primeContainer.oLayers.Count > 0)
			{
                foreach (LayerContainer oLayer in primeContainer.oLayers)
                {
                    // Every layer, even an invisible one, gets its Limits rewritten before the
                    // decision on whether it counts.
                    RectangleF localLimits = RecalculateLimits(oLayer, hideDimensionLinesActual, hideTextActual);
                    // A visible layer counts only if it has non-Empty bounds. With
                    // includeInvisibleLayersLimit set, every layer counts, Empty ones included.
                    if ((localLimits != RectangleF.Empty && !oLayer.Invisible) || includeInvisibleLayersLimit)
                    {
                        if (first)
                        {
                            limits = localLimits;
                            first = false;
                        }
                        else
                        {
                            limits = RectangleF.Union(limits, localLimits);
                        }
                    }
                }
			}
			primeContainer.Limits = limits;

            // Iterate child primes containers
            if (recalculateChildren)
            {
                foreach (PrimeContainer primeContainerChild in primeContainer.Children)
                {
                    // The original hide flags are passed down, not the adjusted ones. Each child
                    // applies the includeInvisibleLayersLimit rule again itself.
                    RecalculateLimits(primeContainerChild, includeInvisibleLayersLimit, hideDimensionLines, hideText, true);
                }
            }

			return limits;
		}

		/// <summary>
		/// Rewrites the layer's Limits from all its primes and returns the new value.
		/// </summary>
		public static RectangleF RecalculateLimits(LayerContainer layer)
		{
            return RecalculateLimits(layer, false, false);
		}

        internal static RectangleF RecalculateLimits(LayerContainer layer, bool hideDimensionLines, bool hideText)
        {
            layer.Limits = RecalculateLimitsPrimes(layer.oPrimes, hideDimensionLines, hideText);
            return layer.Limits;
        }

		public static RectangleF RecalculateLimitsPrimes(ArrayList drawPrimes)
        {
            return RecalculateLimitsPrimes(drawPrimes, false, false);
		}

        /// <summary>
        /// Returns the union of the items' bounds, optionally leaving out dimension lines and text.
        /// The result is RectangleF.Empty for an empty list or when every item is left out.
        /// </summary>
        internal static RectangleF RecalculateLimitsPrimes(ArrayList drawPrimes, bool hideDimensionLines, bool hideText)
        {
            RectangleF returnLimits = RectangleF.Empty;
            bool firstTime = true;
            // The foreach casts each element to IDrawItems, so an element that does not implement
            // it throws InvalidCastException.
            foreach (IDrawItems prim in drawPrimes)
            {
                // Every prime type other than the two below always counts.
                bool recalculateBounds = true;
                switch (prim.PrimeType)
                {
                    case PrimeTypes.DrawDimensionLine:
                        recalculateBounds = !hideDimensionLines;
                        break;
                    case PrimeTypes.DrawText:
                        recalculateBounds = !hideText;
                        break;
                }
                if (recalculateBounds)
                {
                    // Seeding from the first counted item keeps the Empty start value out of the
                    // union.
                    RectangleF primeLimits = prim.GetThisPrimeRect();
                    if (firstTime)
                    {
                        returnLimits = primeLimits;
                        firstTime = false;
                    }
                    else
                    {
                        returnLimits = RectangleF.Union(returnLimits, primeLimits);
                    }
                }
            }
            return returnLimits;
        }

		/// <summary>
		/// Returns the union of the bounds of the lines and arcs in the list only, skipping all
		/// other prime types. It returns RectangleF.Empty if there are none.
		/// </summary>
		public static RectangleF GetLimitsLineArc(ArrayList alDrawPrimes)
		{
			bool primeCalculated;
			bool firstTime = true;
			RectangleF returnrectf = RectangleF.Empty;

			for (int i = 0; i < alDrawPrimes.Count; i++)
			{
				primeCalculated = true;
				RectangleF rect = RectangleF.Empty;
				if (alDrawPrimes[i] is DrawLine)
				{
					rect = ((DrawLine)alDrawPrimes[i]).GetThisPrimeRect();
				}
				else if (alDrawPrimes[i] is DrawArc)
				{
					// Arcs use their stored RectF, which SetPrimesStartPointBy refreshes, rather
					// than recomputing the arc's geometry.
					rect = ((DrawArc)alDrawPrimes[i]).RectF;
				}
				else
				{
					primeCalculated = false;
				}
				if (primeCalculated)
				{
					// The union is seeded by the first line or arc found, wherever it sits in the
					// list, so the Empty start rectangle is never unioned in.
					if (firstTime)
					{
						returnrectf = rect;
						firstTime = false;
					}
					else
					{
						returnrectf = RectangleF.Union(returnrectf, rect);
					}
				}
			}
			return returnrectf;
		}

		public static double GetDistanceToArc(DrawArc oArc, float fX, float fY)
		{
 			return GetDistanceToArc(oArc, new PointF(fX, fY));
		}
		/// <summary>
		/// Builds a helper line between the point and the arc's centre, intersects it with the arc,
		/// and picks either the radial gap or the distance to the nearer arc end from the kind of
		/// intersection.
		/// </summary>
		public static double GetDistanceToArc(DrawArc oArc, PointF oReferencePoint)
		{
			double dDistance; 
			DrawLine oTempLine;
			// The reference point lies strictly inside the arc's circle.
			if (GetDistanceBetweenPoints(oArc.CenterX, oArc.CenterY, oReferencePoint.X, oReferencePoint.Y) < oArc.Radius)
			{
				// The line runs from the centre through the point, so it must be lengthened before
				// it can reach the circle.
				oTempLine = new DrawLine(oArc.CenterX, oArc.CenterY, oReferencePoint.X, oReferencePoint.Y, 0, Color.Red, 0);
				double dMaxDistance;
				// dMaxDistance ends up as the larger distance from the origin (0,0) of the line's
				// two end points.
				double dSt1 = GetDistanceBetweenPoints(0, 0, oTempLine.X1, oTempLine.Y1);
				dMaxDistance = dSt1;
				dSt1 = GetDistanceBetweenPoints(0, 0, oTempLine.X2, oTempLine.Y2);
				if (dSt1 > dMaxDistance)
				{
					dMaxDistance = dSt1;
				}
				object vLine = oTempLine;
				// The extension length is the gap between float.MaxValue and that larger distance,
				// rounded down.
				ExtendPrimeBy(ref vLine, 2, (float)Math.Floor((float.MaxValue - dMaxDistance)));
				oTempLine = (DrawLine)vLine;
			}
			else
			{
				// For a point on or outside the circle, a line from the point to the centre
				// already crosses the circle.
				oTempLine = new DrawLine(oReferencePoint.X, oReferencePoint.Y, oArc.CenterX, oArc.CenterY, 0, Color.Red, 0);
			}
			PointF oArcIntersectPoint1 = new PointF();
			PointF oArcIntersectPoint2 = new PointF();
			float fT=0;
			IntersectPoint iIntersects = DoTheyIntersect(oTempLine, oArc, ref oArcIntersectPoint1, ref oArcIntersectPoint2, ref fT);
			// For these three outcomes the distance is radial. Example: centre (0,0), radius 5,
			// point (8,0) gives |8 - 5| = 3.
			if (iIntersects == IntersectPoint.None ||
				iIntersects == IntersectPoint.OnTwo ||
				iIntersects == IntersectPoint.OnBoth)
			{
				dDistance = Math.Abs(GetDistanceBetweenPoints(oReferencePoint.X, oReferencePoint.Y, oArc.CenterX, oArc.CenterY) - oArc.Radius);
			}
			else  //found one or more intersection points
			{
				double dSt1, dSt2;
				// For any other outcome the distance is to the nearer of the arc's two end points
				// (X1,Y1) and (X2,Y2).
				dSt1 = GetDistanceBetweenPoints(oArc.X1, oArc.Y1, oReferencePoint.X, oReferencePoint.Y);
				dSt2 = GetDistanceBetweenPoints(oArc.X2, oArc.Y2, oReferencePoint.X, oReferencePoint.Y);
				dDistance = dSt1;
				if (dSt2 < dSt1)
				{
					dDistance = dSt2;
				}
			}
			return dDistance;
		}

        #region Coordinate Conversion Methods

        /// <summary>
        /// Maps a rectangle in drawing units to a pixel rectangle on a canvas whose y axis points
        /// down, adding margins and subtracting the scaled origin.
        /// </summary>
        public static Rectangle ConvertToPixelCoordinates(ZALDETIARectangleF primeCoordinates, RenderParams renderParams)
        {
            // Example: 0.05 units at 10 pixels per unit gives 0.5 pixels, which is raised to 1
            // below, so a tiny non-zero size stays visible.
            float width = primeCoordinates.Width * renderParams.PixelsPerUnitOfMeasurment;
            float height = primeCoordinates.Height * renderParams.PixelsPerUnitOfMeasurment;

            // The origin is scaled the same way as the rectangle and subtracted in x and added in
            // y further down.
            float dOriginX = renderParams.Origin.X * renderParams.PixelsPerUnitOfMeasurment;
            float dOriginY = renderParams.Origin.Y * renderParams.PixelsPerUnitOfMeasurment;

            // if the width or height are between 1 and -1, but not zero, only display as one pixel.
            if (primeCoordinates.Width != 0) // if width is zero, leave as is.
            {
                // Negative sizes keep their sign: -0.5 becomes -1.
                if (0 < width && width < 1)
                {
                    width = 1;
                }
                else if (0 > width && width > -1)
                {
                    width = -1;
                }
            }
            if (primeCoordinates.Height != 0) // if height is zero, leave as is.
            {
                if (0 < height && height < 1)
                {
                    height = 1;
                }
                else if (0 > height && height > -1)
                {
                    height = -1;
                }
            }

            float y;
            // Example, origin (0,0): StartX 3, 10 px/unit, side margin 5 gives x = 35.
            float x = (primeCoordinates.StartX * renderParams.PixelsPerUnitOfMeasurment) + renderParams.MarginPixelsSide;
            // The y value is flipped against the canvas height, then the height is subtracted so
            // the result is the top edge. Example: canvas 500, StartY 2, 10 px/unit, height 30,
            // top margin 5 gives 500 - 20 - 30 - 5 = 445.
            y = new PrimeHelper().ReturnCorrectYPos(primeCoordinates.StartY * renderParams.PixelsPerUnitOfMeasurment, renderParams.TotalCanvasHeight) - height - renderParams.MarginPixelsTop;

            x -= dOriginX;
            y += dOriginY;

            // The (int) casts truncate toward zero, so 34.9 becomes 34.
            return new Rectangle((int)x, (int)y, (int)width, (int)height);
        }

        public static Rectangle ConvertToPixelCoordinates(RectangleF primeCoordinates, RenderParams renderParams)
        {
            return ConvertToPixelCoordinates(new ZALDETIARectangleF(primeCoordinates.X, primeCoordinates.Y, primeCoordinates.Width, primeCoordinates.Height), renderParams);
        }

        #endregion

        #region Color Matrix conversions

        /// <summary>
        /// Returns null unless source is exactly 5 by 5, the size System.Drawing's ColorMatrix
        /// works with.
        /// </summary>
        internal static ColorMatrix BuildColorMatrix(float[,] source)
        {
            if (source == null || source.GetLength(0) != 5 || source.GetLength(1) != 5)
            {
                return null;
            }
            var vectorTemp1 = new float[5][];
            for (int i = 0; i < 5; i++)
            {
                // Convert from 2d array to jagged array because that's what ColorMatrix accepts:
                vectorTemp1[i] = GetRow(source, i).ToArray();
            }
            return new ColorMatrix(vectorTemp1);
        }
        /// <summary>
        /// Writes a matrix as "{a,b,...},{...}" using invariant culture and G9, so that
        /// ConvertStringToMatrix can read each float back exactly. A null matrix returns null.
        /// </summary>
        public static string ConvertMatrixToString(float[,] source)
        {
            if (source == null)
            {
                return null;
            }
            var strRet = new StringBuilder(100);
            var numRows = source.GetLength(0);
            var numCols = source.GetLength(1);
            for (int i = 0; i < numRows; i++)
            {
                // Each row starts with ",{" and each value ends with ","; the stray commas are
                // removed in one step at the end.
                strRet.Append(",{");
                for (int j = 0; j < numCols; j++)
                {
                    strRet.Append(source[i, j].ToString("G9", CultureInfo.InvariantCulture) + ",");
                }
                strRet.Append("}");
            }
            // Example: {{1,0},{0,1}} first builds ",{1,0,},{0,1,}". Replacing ",}" and dropping
            // the first character gives "{1,0},{0,1}".
            var formatString = strRet.Replace(",}", "}").Remove(0, 1).ToString();

            return formatString;
        }
        /// <summary>
        /// Parses the format written by ConvertMatrixToString, but only for exactly five rows of
        /// five values. It returns null for null, empty or non-matching text.
        /// </summary>
        public static float[,] ConvertStringToMatrix(string source)
        {
            if (!string.IsNullOrEmpty(source))
            {
                // Exponents such as "1E-05", which G9 can write, are accepted by this pattern.
                var valuePattern = @"\s*-?\d+\.?\d*(?:[eE][-+]?\d+)?\s*";
                // Each row group captures its five comma-separated values without the braces.
                // Whitespace is allowed around values and rows, and a value needs a digit before
                // any decimal point, so ".5" is rejected.
                var rowPattern = @"\s*\{(" + valuePattern + "," + valuePattern + "," + valuePattern + "," + valuePattern + "," + valuePattern + @")\}\s*";
                // The ^ and $ anchors make the whole string match or nothing does. Exactly five
                // rows are required, so a 4-by-4 matrix string returns null.
                var stringPattern = "^" + rowPattern + "," + rowPattern + "," + rowPattern + "," + rowPattern + "," + rowPattern + "$";
                var rex = new Regex(stringPattern);
                var matches = rex.Matches(source);
                // Six groups means the whole match plus the five captured rows.
                if (matches.Count == 1 && matches[0].Groups.Count == 6)
                {
                    var rows = new System.Collections.Generic.List<float[]>(5);
                    for (int i = 0; i < 5; i++)
                    {
                        var rowString = matches[0].Groups[i + 1].Value;
                        // Values are parsed with invariant culture to match the writer, so "1.5"
                        // is read the same in any locale.
                        rows.Add(rowString.Split(',').Select(x => Convert.ToSingle(x, CultureInfo.InvariantCulture)).ToArray());
                    }
                    if (rows.Count == 5)
                    {
                        var theMatrixToBuild = new float[5, 5];
                        for (int i = 0; i < 5; i++)
                        {
                            if (rows[i].Length != 5)
                            {
                                return null;
                            }
                            for (int j = 0; j < rows[i].Length; j++)
                            {
                                theMatrixToBuild[i, j] = rows[i][j];
                            }
                        }
                        return theMatrixToBuild;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Lazily yields the elements of one row, across every column of the array.
        /// </summary>
        private static System.Collections.Generic.IEnumerable<T> GetRow<T>(T[,] array, int row)
        {
            for (int ii = 0; ii < array.GetLength(1); ii++)
            {
                yield return array[row, ii];
            }
        }
        #endregion

        #region DrawArc Related Functions
        /// <summary>
        /// Flattens a prime list into new lines and arcs. Lines and arcs are cloned, rectangles
        /// become four lines, regions are expanded, and every other type is dropped.
        /// </summary>
        private static ArrayList CloneAndConvertToBasicPrimes(ArrayList inputPrimes)
        {
            var outputPrimes = new ArrayList();
            foreach (var prime in inputPrimes)
            {
                if (prime is DrawLine oLine)
                {
                    outputPrimes.Add(oLine.Clone());
                }
                else if (prime is DrawArc oArc)
                {
                    outputPrimes.Add(oArc.Clone());
                }
                else if (prime is DrawRectangle oRectangle)
                {
                    // The four edges run X1,Y1 to X1,Y2 to X2,Y2 to X2,Y1 and back to X1,Y1,
                    // forming a closed loop with the rectangle's pen settings.
                    outputPrimes.Add(new DrawLine(oRectangle.X1, oRectangle.Y1, oRectangle.X1, oRectangle.Y2, oRectangle.LineWidth, oRectangle.LineColor, oRectangle.LineStyle));
                    outputPrimes.Add(new DrawLine(oRectangle.X1, oRectangle.Y2, oRectangle.X2, oRectangle.Y2, oRectangle.LineWidth, oRectangle.LineColor, oRectangle.LineStyle));
                    outputPrimes.Add(new DrawLine(oRectangle.X2, oRectangle.Y2, oRectangle.X2, oRectangle.Y1, oRectangle.LineWidth, oRectangle.LineColor, oRectangle.LineStyle));
                    outputPrimes.Add(new DrawLine(oRectangle.X2, oRectangle.Y1, oRectangle.X1, oRectangle.Y1, oRectangle.LineWidth, oRectangle.LineColor, oRectangle.LineStyle));

                }
                else if (prime is DrawRegion oRegion)
                {
                    foreach (var outputPrime in ConvertToDrawLinesAndArcs(oRegion))
                    {
                        outputPrimes.Add(outputPrime);
                    }
                }
            }
            return outputPrimes;
        }

        /// <summary>
        /// Yields one line or arc per region item, in the region's own order. Items of any other
        /// type yield nothing.
        /// </summary>
        private static System.Collections.Generic.IEnumerable<ADrawItems> ConvertToDrawLinesAndArcs(DrawRegion region)
        {
            foreach (var item in region.RegionItems)
            {
                var regionEntity = (DrawRegion.RegionItem)item;
                switch (regionEntity.Type)
                {
                    case DrawRegion.RegionType.Line:
                        yield return ConvertToDrawLine(region, (DrawRegion.RegionLine)regionEntity.Item);
                        break;
                    case DrawRegion.RegionType.Arc:
                        yield return ConvertToDrawArc(region, (DrawRegion.RegionArc)regionEntity.Item);
                        break;
                }
            }
        }

        internal static DrawLine ConvertToDrawLine(DrawRegion region, DrawRegion.RegionLine item)
        {
            // The line width is fixed at 0, while colour and style come from the region.
            return new DrawLine(item.X1, item.Y1, item.X2, item.Y2, 0, region.LineColor, region.LineStyle);
        }

        /// <summary>
        /// Converts a region arc's start angle s and end angle e into the start and sweep that
        /// DrawArc takes, and marks arcs with a negative e as Group -1.
        /// </summary>
        internal static DrawArc ConvertToDrawArc(DrawRegion region, DrawRegion.RegionArc item)
        {
            // Example: s = 30, e = 60 gives startAngle 270 and arcAngle 330. C# % keeps the
            // dividend's sign, so s + e above 360 gives a negative startAngle.
            var startAngle = (360 - item.StartAngle - item.EndAngle) % 360;  // (360 - s - e) % 360
            var arcAngle =   (360 - item.StartAngle) % 360; // (360 - s) % 360

            var group = 0;

            // Example: s = 30, e = -60 gives startAngle 330 and arcAngle (360 - 30 + 60) % 360 =
            // 30.
            if (item.EndAngle < 0)
            {
                startAngle = (360 - item.StartAngle) % 360;  // (360 - s) % 360
                arcAngle = (360 - item.StartAngle - item.EndAngle) % 360;  // (360 - s - e) % 360
                group = -1;
            }

            // Without this case a full circle would give 0 and 0 from the formulas above.
            if (item.StartAngle == 0 && item.EndAngle == 360)
            {
                startAngle = 0;
                arcAngle = 360;
            }

            // For this case the formulas above give 0 and 0, so these values are set directly.
            if (item.StartAngle == 360 && item.EndAngle == -360)
            {
                startAngle = 360;
                arcAngle = 0;
            }

            return new DrawArc(item.CenterX, item.CenterY, item.Radius, startAngle, arcAngle, 0, region.LineColor, region.LineStyle)
            {
                Group = group
            };
        }
        #endregion

        #region Conversion Methods

        [Obsolete("ConvertRGB is deprecated, please use Primes.MyUtility.ConvertStringToColor instead.")]
        public Color ConvertRGB(string RGBin)
        {
            return MyUtility.ConvertStringToColor(RGBin);
        }

        /// <summary>
        /// Any exception from the Font constructor, such as an unknown family, falls back to the
        /// generic monospace family at size 10 with a regular style, ignoring SizeIn and StyleIn.
        /// </summary>
        public Font GetFont(string FontIn, float SizeIn, FontStyle StyleIn)
        {
            try
            {
                return new Font(FontIn, SizeIn, StyleIn);
            }
            catch
            {
                return new Font(new FontFamily(GenericFontFamilies.Monospace), 10);
            }
        }

		/// <summary>
		/// Convert a Short to a DashStyle (enum)
		/// </summary>
		/// <param name="stylein"></param>
		/// <returns></returns>
		public System.Drawing.Drawing2D.DashStyle ReturnDashStyle(short stylein)
		{
			// Codes 1 to 4 map to Dash, DashDot, DashDotDot and Dot. Any other value, negative
			// ones included, gives Solid.
			System.Drawing.Drawing2D.DashStyle SReturn = System.Drawing.Drawing2D.DashStyle.Solid;
			switch(stylein)
			{
				case 1:
					SReturn = System.Drawing.Drawing2D.DashStyle.Dash;
					break;
				case 2:
					SReturn = System.Drawing.Drawing2D.DashStyle.DashDot;
					break;
				case 3:
					SReturn = System.Drawing.Drawing2D.DashStyle.DashDotDot;
					break;
				case 4:
					SReturn = System.Drawing.Drawing2D.DashStyle.Dot;
					break;
				default:
					SReturn = System.Drawing.Drawing2D.DashStyle.Solid;
					break;
			}
			return SReturn;
		}

		/// <summary>
		/// Flips a y value for a top-down canvas. Example: canvas height 500 and y 20 give 480.
		/// </summary>
		public float ReturnCorrectYPos(float y, int TotalCanvasHeight)
		{
			return (TotalCanvasHeight - y);
		}

		[Obsolete("The non-static RadiansToDegrees function should no longer be used. Use the static ConvertRadiansToDegrees function instead.")]
		public double RadiansToDegrees(double radians)
		{
			// Example: π gives 180.
			return (double)(radians * 180 / System.Math.PI);
		}

		[Obsolete("The non-static DegreesToRadians function should no longer be used. Use the static ConvertDegreesToRadians function instead.")]
		public double DegreesToRadians(double degrees)
		{
			return (double)(degrees * System.Math.PI / 180);
		}

		#endregion
		///<summary>
		/// Gets the rectangle which bounds and ARC object.
		///</summary>
		public RectangleF GetArcBounds(float CornerX, float CornerY, float Radius, double StartAngle, double ArcAngle)
		{
			// Builds a GraphicsPath arc in a square of side 2 × Radius with its corner at
			// (CornerX, CornerY), and returns the path's bounds. A negative radius is made
			// positive first.
			if(Radius < 0)
				Radius = System.Math.Abs(Radius);
			System.Drawing.Drawing2D.GraphicsPath p = new System.Drawing.Drawing2D.GraphicsPath();
			try
			{
				// The start passed to GDI+ is 360 - StartAngle - ArcAngle, the same mapping
				// ConvertToDrawArc uses. Any exception from AddArc is swallowed, and the bounds of
				// whatever is in the path are returned.
				p.AddArc(CornerX, CornerY, Radius * 2, Radius * 2, (float)(360-StartAngle-ArcAngle), (float)ArcAngle);
			}
			catch{}
			return p.GetBounds();
		}

		///<summary>
		/// Gets the rectangle which bounds and ARC object.
		///</summary>
		public RectangleF GetArcBounds(DrawArc oA)
		{
			// The bounds start at the first end point. A zero-length arc returns a zero-size
			// rectangle at (X1, Y1).
			float x = oA.X1, maxX = x;
			float y = oA.Y1, maxY = y;
			
			if (oA.Length != 0)
			{
			//
			// end points
			//
			float t;
			// Each "t" test widens the min and max in x or y to take in one more candidate point.
			t = oA.X2; if (t > maxX) maxX = t; if (t < x) x = t;
			t = oA.Y2; if (t > maxY) maxY = t; if (t < y) y = t;
			//
			// extreme points
			//
			float sta = oA.StartAngleRaw;
			float eta = oA.EndAngleRaw;
			//
			// We do have to be careful not to dramatically increase bounds when the arc has more than 360 degrees.
			// We just take the start angle and the end angle and try to simplify as much as possible.
			// Then we check for a couple of very straightforward conditions.
			//
			// simplify arc angles
			SimplifyArcAnglesInDegrees(ref sta, ref eta);

			// Example: StartAngleRaw 350 and EndAngleRaw 370 simplify to sta 350 and eta 370. Only
			// the 0° test passes (370 ≥ 360), which adds CenterX + r.
			float r = oA.Radius;

			// 90° adds the point above the centre (CenterY + r), so angles here use a y axis that
			// points up.
			if (( sta <=  90 &&  90 <= eta) || eta >= 360 + 90) // 90
			{
				t = oA.CenterX;
				if (t > maxX) maxX = t; if (t < x) x = t;
				t = oA.CenterY + r;
				if (t > maxY) maxY = t; if (t < y) y = t;
			}
            // The "360 +" test catches a sweep that wraps past 360 and reaches this angle again.
            // Since eta is at most sta + 360, it is below 720.
            if ((sta <= 270 && 270 <= eta) || eta >= 360 + 270) // 270
			{
				t = oA.CenterX;
				if (t > maxX) maxX = t; if (t < x) x = t;
				t = oA.CenterY - r;
				if (t > maxY) maxY = t; if (t < y) y = t;
            }
			if (( sta <= 180 && 180 <= eta) || eta >= 360 + 180) // 180
			{
				t = oA.CenterX - r;
				if (t > maxX) maxX = t; if (t < x) x = t;
				t = oA.CenterY;
				if (t > maxY) maxY = t; if (t < y) y = t;
			}
            if ((sta <= 0 && 0 <= eta) || eta >= 360 + 0) // 0
			{
				t = oA.CenterX + r;
				if (t > maxX) maxX = t; if (t < x) x = t;
				t = oA.CenterY;
				if (t > maxY) maxY = t; if (t < y) y = t;
			}
			}
			//
			return new RectangleF(x, y, maxX - x, maxY - y);
		}

		/// <summary>
		/// Simplifies the raw arc angles by 
		/// 1. if start angle > end angle > swap
		/// 2. if end angle > start angle > 360 > set to 360;
		/// 3. sets start angle between 0 and 359
		/// This helps with arcs with more than 360 degrees 
		/// and reversed arcs (a arc defined in the reverse path).
		/// </summary>
		/// <param name="startAngleRaw">the raw start angle</param>
		/// <param name="endAngleRaw">the raw end angle</param>
		public static void SimplifyArcAnglesInDegrees(ref float startAngleRaw, ref float endAngleRaw)
		{
			if (startAngleRaw > endAngleRaw) Swap(ref startAngleRaw, ref endAngleRaw);
			float angle = endAngleRaw - startAngleRaw;
			if (angle > 360f) angle = 360f;
			startAngleRaw = GetAbsoluteAngleInDegrees(startAngleRaw);
			// The sweep is measured before wrapping the start, so it survives the wrap. Example:
			// -30 and 500 give a sweep of 530, capped at 360, then start 330 and end 690. Example:
			// 400 and 100 are swapped first, giving start 100, sweep 300, end 400.
			endAngleRaw = startAngleRaw + angle;
		}

        /// <summary>
        /// Wraps an angle to between 0 (inclusive) and 360 (exclusive) degrees
        /// </summary>
        public static float GetAbsoluteAngleInDegrees(float angle)
		{
			// C# % keeps the sign, so -30 stays -30 here and is shifted below to 330.
			angle %= 360;
			if (angle < 0)
			{
				// worth noting we can never get angle == -360 because 
				// then this line will just be applied to undo it
				// (always gets nicely between 0 and 360 exclusive)
				angle += 360;
                // For a tiny negative float such as -1e-6, adding 360 rounds to exactly 360, which
                // is mapped to 0 to keep the upper bound exclusive.
                if (angle == 360)
                {
                    angle = 0;
                }
			}
			return angle;
		}
        /// <summary>
        /// Wraps an angle to between 0 (inclusive) and 360 (exclusive) degrees
        /// </summary>
        public static double GetAbsoluteAngleInDegrees(double angle)
        {
            // Same steps as the float version, for double.
            angle %= 360;
            if (angle < 0)
            {
                angle += 360;
                // For a tiny negative double, adding 360 can round to exactly 360, and this maps
                // it to 0.
                if (angle == 360)
                {
                    angle = 0;
                }
            }
            return angle;
        }

        /// <summary>
		/// fast swap
		/// </summary>
		public static void Swap(ref float a, ref float b)
		{
			float t = a;
			a = b;
			b = t;
		}
		/// <summary>
		/// fast swap
		/// </summary>
		public static void Swap(ref double a, ref double b)
		{
			double t = a;
			a = b;
			b = t;
		}

	}
}
