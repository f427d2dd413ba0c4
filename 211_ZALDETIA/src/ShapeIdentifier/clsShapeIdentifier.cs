/*
 * Classifies a drawn figure by merging the items of every DrawRegion into one list, counting its
 * lines and arcs, and choosing a family of candidate shapes from those counts. Within a family the
 * validators run in a fixed order, and the first one that passes sets the shape through its ref
 * parameter. Every validator reads items by their position in the merged list, so results depend
 * on the order in which the items arrive. Input that no validator accepts becomes a clsOther built
 * from the original region list.
 */
using System;
using System.Drawing;
using System.Collections;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

namespace ZALDETIA.ShapeIdentifier
{
	public class clsShapeIdentifier
	{
		/// <summary>
		/// The class holds no fields, so one instance can classify any number of figures in turn.
		/// </summary>
		public clsShapeIdentifier()
		{
			
		}

		/// <summary>
		/// Returns the first matching shape, or clsOther; it never returns null because every path
		/// assigns a shape before returning.
		/// </summary>
		public IShape IdentifyShape(System.Collections.ArrayList alPrimes)
		{
			// Only RegionType.Line and RegionType.Arc items are counted; items of any other type
			// are still merged into the list passed to the validators.
			int iLines = 0;
			int iArcs = 0;

			IShape shape = null;

			ArrayList alRegions = new ArrayList();
			
			for(int i = 0; i < alPrimes.Count; i++)
			{
				// Each element of alPrimes must be a DrawRegion, otherwise this cast throws
				// InvalidCastException.
				DrawRegion region = (DrawRegion)alPrimes[i];

				// Each pass appends to the list, so the validators below see the items of every
				// region visited, as the counts do.
				ArrayList alItems = region.RegionItems;
				alRegions.AddRange(alItems);

				for(int j = 0; j < alItems.Count; j++)
				{
					DrawRegion.RegionItem regionItem = (DrawRegion.RegionItem)alItems[j];
					if(regionItem.eType == DrawRegion.RegionType.Line)
					{
						iLines++;
						DrawRegion.RegionLine line = (DrawRegion.RegionLine)regionItem.oItem;

					}
					else if(regionItem.eType == DrawRegion.RegionType.Arc)
					{
						iArcs++;
					}
				}

			}

			// The isosceles test runs first, so a right triangle whose first two lines have equal
			// length is reported as isosceles.
			if(iLines == 3 && iArcs == 0)
			{

				if(ValidateIsoscelesTriangle(alRegions, ref shape))
					return shape;

				if(ValidateRightTriangle(alRegions, ref shape))
					return shape;

				// The fallback is built from alPrimes, the region list, not from the merged item
				// list the validators receive.
				shape = new clsOther(alPrimes);

				return shape;
			}

			if(iLines == 4 && iArcs == 0)
			{
				// A rectangle also meets the parallelogram law, so testing ValidateRectangle first
				// claims such figures before ValidateParallelogram can.
				if(ValidateRectangle(alRegions, ref shape))
					return shape;

				if(ValidateParallelogram(alRegions, ref shape))
					return shape;

				if(ValidateTrapezoid(alRegions, ref shape))
					return shape;

				shape = new clsOther(alPrimes);

				return shape;
			}

			if(iLines == 5 && iArcs == 0)
			{
				// A figure that passes the clipped-trapezoid check never reaches the
				// single-triangle-top check.
				if(ValidateClippedTrapezoid(alRegions, ref shape))
					return shape;

				if(ValidateSingleTriangleTop(alRegions, ref shape))
					return shape;
				
				shape = new clsOther(alPrimes);

				return shape;
			}

			if(iLines == 8 && iArcs == 0)
			{
				if(ValidateOctagon(alRegions, ref shape))
					return shape;

				shape = new clsOther(alPrimes);

				return shape;
			}

			if(iLines == 0 && iArcs == 1)
			{
				if(ValidateFullCircle(alRegions, ref shape))
					return shape;

				shape = new clsOther(alPrimes);

				return shape;
			}

			if(iLines == 1 && iArcs == 1)
			{
				if(ValidateHalfRound(alRegions, ref shape))
					return shape;

				shape = new clsOther(alPrimes);

				return shape;
			}

			// With three items, ValidateQuarterRound expects exactly two lines in its two-slot
			// array, which these counts guarantee.
			if(iLines == 2 && iArcs == 1)
			{
				if(ValidateQuarterRound(alRegions, ref shape))
					return shape;

				shape = new clsOther(alPrimes);

				return shape;
			}

			if(iLines == 3 && iArcs == 1)
			{
				// The half-round test requires a rounded end angle of exactly OFFSET_ANGLE, while
				// the quarter-round test below accepts 86 to 90, so the two never both match.
				if(ValidateHalfRoundAboveSpringLine(alRegions, ref shape))
					return shape;

				if(ValidateQuarterRoundAboveSpringLine(alRegions, ref shape))
					return shape;

				shape = new clsOther(alPrimes);

				return shape;
			}

			// All other combinations land here, including empty input with zero lines and zero
			// arcs.
			shape = new clsOther(alPrimes);

			return shape;
		}

		/// <summary>
		/// Needs connected lines and an exact float match between the lengths of the first two
		/// lines; lengths of 5.0 and 5.0001 fail. The third line takes no part in the test.
		/// </summary>
		bool ValidateIsoscelesTriangle(ArrayList alRegions, ref IShape shape)
		{
			DrawRegion.RegionLine line1;
			DrawRegion.RegionLine line2;
			DrawRegion.RegionLine line3;
			bool bValid;

			line1 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[0]).oItem;
			line2 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[1]).oItem;
			line3 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[2]).oItem;

			bValid = true;

			//First Make Sure All Lines are connnect
			bValid &= MyUtility.AllLinesConnected(alRegions);
			bValid &= (MyUtility.Length(line1) == MyUtility.Length(line2));

			if (bValid)
				shape = new clsIsoscelesTriangle(alRegions);
			return bValid;
		}

		/// <summary>
		/// Facing is chosen by which line meets the third at a right angle: line1 gives
		/// right-facing, otherwise line2 gives left-facing. A right triangle whose right angle sits
		/// between line1 and line2 matches neither and returns false.
		/// </summary>
		bool ValidateRightTriangle(ArrayList alRegions, ref IShape shape)
		{
			DrawRegion.RegionLine line1;
			DrawRegion.RegionLine line2;
			DrawRegion.RegionLine line3;
			bool bValid;

			line1 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[0]).oItem;
			line2 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[1]).oItem;
			line3 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[2]).oItem;

			bValid = true;

			//First Make Sure All Lines are connnect
			bValid &= MyUtility.AllLinesConnected(alRegions);
			
			//Then Make Sure Right Triangle Right Facing
			if(MyUtility.IsPerpendicular(line1, line3))
			{
				shape = new clsRightFacingRightTriangle(alRegions);
				bValid &= true;
			}
			//Or Left Facing
			else if(MyUtility.IsPerpendicular(line2, line3))
			{
				shape = new clsLeftFacingRightTriangle(alRegions);
				bValid &= true;
			}
			else
				bValid = false;

			return bValid;

		}

		/// <summary>
		/// Only two corners are checked, line1 against line2 and line3 against line4; the remaining
		/// corners are not tested directly.
		/// </summary>
		bool ValidateRectangle(ArrayList alRegions, ref IShape shape)
		{
			DrawRegion.RegionLine line1;
			DrawRegion.RegionLine line2;
			DrawRegion.RegionLine line3;
			DrawRegion.RegionLine line4;
			bool bValid;

			line1 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[0]).oItem;
			line2 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[1]).oItem;
			line3 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[2]).oItem;
			line4 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[3]).oItem;

			bValid = true;

			//First Make Sure All Lines are connnect
			bValid &= MyUtility.AllLinesConnected(alRegions);

			//Then Make Sure That Sides are Perpendicular
			bValid &= MyUtility.IsPerpendicular(line1, line2) && MyUtility.IsPerpendicular(line3, line4);
				

			if (bValid)
				shape = new clsRectangle(alRegions);

			return bValid;
		}

		bool ValidateParallelogram(ArrayList alRegions, ref IShape shape)
		{
			DrawRegion.RegionLine line1;
			DrawRegion.RegionLine line2;
			DrawRegion.RegionLine line3;
			DrawRegion.RegionLine line4;
			double dblDistance1;
			double dblDistance2;
			bool bValid;

			line1 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[0]).oItem;
			line2 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[1]).oItem;
			line3 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[2]).oItem;
			line4 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[3]).oItem;

			// When the four lines run head to tail, line1 ends at the second corner and line3 at
			// the fourth, so these endpoint distances are the two diagonals.
			dblDistance1 = MyUtility.LengthOfTwoPoints(line1.X2, line1.Y2, line3.X2, line3.Y2);
			dblDistance2 = MyUtility.LengthOfTwoPoints(line2.X2, line2.Y2, line4.X2, line4.Y2);

			bValid = true;

			//First Make Sure All Lines are connnect
			bValid &= MyUtility.AllLinesConnected(alRegions);

			//Then Make Sure That Sides are Parallel
			bValid &= MyUtility.IsParallel(line1, line3) && MyUtility.IsParallel(line2, line4);
			
			//Parallelogram Law: Squared Diagonals Equal Squared Sides
			float dblLeft = (float)(Math.Pow(dblDistance1, 2) + Math.Pow(dblDistance2, 2));
			// For a 3 by 4 rectangle the sides give 9 + 16 + 9 + 16 = 50 and the diagonals of 5
			// give 25 + 25 = 50, so both sums match.
			float dblRight = (float)(Math.Pow(MyUtility.Length(line1), 2) + Math.Pow(MyUtility.Length(line2), 2) +
				Math.Pow(MyUtility.Length(line3), 2) + Math.Pow(MyUtility.Length(line4), 2));
			// Both sums are rounded to whole numbers before comparing, which absorbs small pixel
			// and float errors; 49.6 and 50.3 both become 50.
			bValid &= (Math.Round((decimal)dblLeft, 0) == Math.Round((decimal)dblRight, 0));

			if (bValid)
				shape = new clsParallelogram(alRegions);

			return bValid;

		}

		/// <summary>
		/// Exactly one pair of opposite sides must be parallel; two parallel pairs or none fail the
		/// test.
		/// </summary>
		bool ValidateTrapezoid(ArrayList alRegions, ref IShape shape)
		{
			DrawRegion.RegionLine line1;
			DrawRegion.RegionLine line2;
			DrawRegion.RegionLine line3;
			DrawRegion.RegionLine line4;
			bool bValid;

			line1 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[0]).oItem;
			line2 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[1]).oItem;
			line3 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[2]).oItem;
			line4 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[3]).oItem;

			bValid = true;

			//First Make Sure All Lines are connnect
			bValid &= MyUtility.AllLinesConnected(alRegions);

			//Then Make Sure That It Is Not a Rectangle or Parallelogram
			bValid &= (MyUtility.IsParallel(line1, line3) && !MyUtility.IsParallel(line2, line4))
				|| (!MyUtility.IsParallel(line1, line3) && MyUtility.IsParallel(line2, line4));

			float top_distance = MyUtility.Length(line1);
			float bot_distance = MyUtility.Length(line3);
			
			// Facing always compares line1 with line3, even when line2 and line4 are the parallel
			// pair. Equal lengths reject the figure.
			if(top_distance > bot_distance)
				shape = new clsRightFacingTrapezoid(alRegions);
			else if(top_distance < bot_distance)
				shape = new clsLeftFacingTrapezoid(alRegions);
			else
				bValid = false;


			return bValid;
		}

		/// <summary>
		/// Slope is compared exactly against MyConstants.UNDEFINED and 0; the first slanted line
		/// among line2 and line3 decides which corners must be square and which facing is reported.
		/// </summary>
		bool ValidateClippedTrapezoid(ArrayList alRegions, ref IShape shape)
		{
			DrawRegion.RegionLine line1;
			DrawRegion.RegionLine line2;
			DrawRegion.RegionLine line3;
			DrawRegion.RegionLine line4;
			DrawRegion.RegionLine line5;
			bool bValid;

			line1 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[0]).oItem;
			line2 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[1]).oItem;
			line3 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[2]).oItem;
			line4 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[3]).oItem;
			line5 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[4]).oItem;

			bValid = true;

			//First Make Sure All Lines are connnect
			bValid &= MyUtility.AllLinesConnected(alRegions);

			//Then Make Sure That The Left Or Right Side is perpendicular
			
			if(MyUtility.Slope(line2) != MyConstants.UNDEFINED && MyUtility.Slope(line2) != 0)
			{
					// When line2 is slanted, line1 must be square to line5 and line3 square to
					// line4.
					bValid &= MyUtility.IsPerpendicular(line1, line5) && MyUtility.IsPerpendicular(line3, line4);
					if(bValid)
						shape = new clsLeftFacingClippedTrapezoid(alRegions);
			}
			else if(MyUtility.Slope(line3) != MyConstants.UNDEFINED && MyUtility.Slope(line3) != 0)
			{
					// When line3 is slanted instead, line1 must be square to line2 and line4
					// square to line5.
					bValid &= MyUtility.IsPerpendicular(line1, line2) && MyUtility.IsPerpendicular(line4, line5);
					if(bValid)
						shape = new clsRightFacingClippedTrapezoid(alRegions);
			}
			else
				bValid = false;

			return bValid;
		}

		/// <summary>
		/// line5 must be square to both line1 and line4, and line2 and line3 must have exactly
		/// equal float lengths.
		/// </summary>
		bool ValidateSingleTriangleTop(ArrayList alRegions, ref IShape shape)
		{
			DrawRegion.RegionLine line1;
			DrawRegion.RegionLine line2;
			DrawRegion.RegionLine line3;
			DrawRegion.RegionLine line4;
			DrawRegion.RegionLine line5;
			bool bValid;

			line1 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[0]).oItem;
			line2 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[1]).oItem;
			line3 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[2]).oItem;
			line4 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[3]).oItem;
			line5 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[4]).oItem;

			bValid = true;

			//First Make Sure All Lines are connnect
			bValid &= MyUtility.AllLinesConnected(alRegions);

			//Then Bottom is Perpendicular On the Sides
			bValid &= MyUtility.IsPerpendicular(line1, line5) && MyUtility.IsPerpendicular(line4, line5);

			//The Top Lines are of Equal Length
			bValid &= MyUtility.Length(line2) == MyUtility.Length(line3);
		
			if(bValid)
				shape = new clsSingleTriangleTop(alRegions);

			return bValid;
		}

		/// <summary>
		/// Lines i and i + 4 are treated as opposite sides; each such pair must be parallel and
		/// have lengths for which Geometry.CompareFloat returns 0.
		/// </summary>
		bool ValidateOctagon(ArrayList alRegions, ref IShape shape)
		{
			DrawRegion.RegionLine line1;
			DrawRegion.RegionLine line2;
			DrawRegion.RegionLine line3;
			DrawRegion.RegionLine line4;
			DrawRegion.RegionLine line5;
			DrawRegion.RegionLine line6;
			DrawRegion.RegionLine line7;
			DrawRegion.RegionLine line8;
			bool bValid;

			line1 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[0]).oItem;
			line2 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[1]).oItem;
			line3 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[2]).oItem;
			line4 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[3]).oItem;
			line5 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[4]).oItem;
			line6 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[5]).oItem;
			line7 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[6]).oItem;
			line8 = (DrawRegion.RegionLine)((DrawRegion.RegionItem)alRegions[7]).oItem;

			bValid = true;

			//First Make Sure All Lines are connnect
			bValid &= MyUtility.AllLinesConnected(alRegions);
			
			//Then Opposites Parallel
			bValid &= (MyUtility.IsParallel(line1, line5) && MyUtility.IsParallel(line2, line6) &&
				MyUtility.IsParallel(line3, line7) && MyUtility.IsParallel(line4, line8));

			//And Opposites Equal Distance
			bValid &= (Geometry.CompareFloat(MyUtility.Length(line1), MyUtility.Length(line5)) == 0) && 
						(Geometry.CompareFloat(MyUtility.Length(line2), MyUtility.Length(line6)) == 0) && 
						(Geometry.CompareFloat(MyUtility.Length(line3), MyUtility.Length(line7)) == 0) &&
				        (Geometry.CompareFloat(MyUtility.Length(line4), MyUtility.Length(line8)) == 0);

			if (bValid)
				shape = new clsOctagon(alRegions);

			return bValid;
		}

		/// <summary>
		/// Expects the single item to be an arc, which the one-arc, zero-line count ensures.
		/// </summary>
		bool ValidateFullCircle(ArrayList alRegions, ref IShape shape)
		{
			DrawRegion.RegionArc arc;
			bool bValid;

			arc = (DrawRegion.RegionArc)((DrawRegion.RegionItem)alRegions[0]).oItem;

			bValid = true;

			float dEndAngle = arc.EndAngle;
			// Rounding comes before the comparison, so an end angle of 359.6 becomes 360 and
			// matches MAX_ANGLE, while 359.4 becomes 359.
			dEndAngle = (float)Math.Round(dEndAngle, 0);

			if(Geometry.CompareFloat(dEndAngle, (float)MyConstants.MAX_ANGLE) == 0)
			{
				shape = new clsFullCircle(alRegions);
				bValid &= true;
			}
			else
				bValid = false;

			return bValid;
		}

		/// <summary>
		/// The loop keeps the last line and the last arc it finds; the one-line, one-arc count
		/// guarantees that both are set before use.
		/// </summary>
		bool ValidateHalfRound(ArrayList alRegions, ref IShape shape)
		{
			bool bValid = true;
			DrawRegion.RegionLine line = null;
			DrawRegion.RegionArc arc = null;

			// you have to know what these 2 regionitems are
			for(int i = 0; i < alRegions.Count; i++)
			{
				DrawRegion.RegionItem regionItem = (DrawRegion.RegionItem)alRegions[i];
				if(regionItem.eType == DrawRegion.RegionType.Line)
				{
					line = (DrawRegion.RegionLine)regionItem.oItem;
				}
				else if(regionItem.eType == DrawRegion.RegionType.Arc)
				{
					arc = (DrawRegion.RegionArc)regionItem.oItem;
				}
			}

			float dEndAngle = arc.EndAngle;
			dEndAngle = (float)Math.Round(dEndAngle, 0);

			float max = (float)MyConstants.OFFSET_ANGLE;
			// The accepted window is 170 to 180 inclusive after rounding: 175.3 passes as 175,
			// while 169.4 becomes 169 and fails.
			float min = max - 10;

			bValid &= MyUtility.IsConnected(line, arc);
			bValid &= ((min <= dEndAngle) && (dEndAngle <= max));

			if(bValid)
				shape = new clsHalfRound(alRegions);

			return bValid;
		}

		/// <summary>
		/// Lines fill lineArray in list order; a third line would overflow the two slots, which the
		/// caller's counts rule out.
		/// </summary>
		bool ValidateQuarterRound(ArrayList alRegions, ref IShape shape)
		{
			int index = 0;
			bool bValid = true;
			bool isLeftFacing = false;
			DrawRegion.RegionLine[] lineArray = new DrawRegion.RegionLine[2];
			DrawRegion.RegionArc arc = null;

			// you have to know what these regionitems are
			for(int i = 0; i < alRegions.Count; i++)
			{
				DrawRegion.RegionItem regionItem = (DrawRegion.RegionItem)alRegions[i];
				if(regionItem.eType == DrawRegion.RegionType.Line)
				{
					lineArray[index++] = (DrawRegion.RegionLine)regionItem.oItem;
				}
				else if(regionItem.eType == DrawRegion.RegionType.Arc)
				{
					// Facing depends only on whether the arc is the first item of the merged list;
					// an arc at index 0 marks the figure as left-facing.
					arc = (DrawRegion.RegionArc)regionItem.oItem;

					// this is a hack
					if(i == 0)
					{
						// left facing
						isLeftFacing = true;
					}
				}
			}

			float dEndAngle = arc.EndAngle;
			dEndAngle = (float)Math.Round(dEndAngle, 0);

			// The accepted window is 83 to 90 inclusive after rounding, starting from half of
			// OFFSET_ANGLE.
			float max = (float)MyConstants.OFFSET_ANGLE / 2;
			float min = max - 7;

			bValid &= ((min <= dEndAngle) && (dEndAngle <= max));

			// set shape based on lines that were drawn 

			if(isLeftFacing)
			{
				// The argument order differs by facing: the arc comes first for left-facing and
				// between the two lines for right-facing, matching where the arc sits in the list.
				bValid &= MyUtility.IsConnected(arc, lineArray[0], lineArray[1]);

				if(bValid)
					shape = new clsLeftFacingQuarterRound(alRegions);
			}
			else
			{
				bValid &= MyUtility.IsConnected(lineArray[0], arc, lineArray[1]);

				if(bValid)
					shape = new clsRightFacingQuarterRound(alRegions);

			}

			return bValid;
		}

		/// <summary>
		/// lineArray collects the three lines in list order; the one-arc, three-line count
		/// guarantees that all three slots are filled.
		/// </summary>
		bool ValidateHalfRoundAboveSpringLine(ArrayList alRegions, ref IShape shape)
		{
			int index = 0;
			bool bValid = true;
			DrawRegion.RegionArc arc = null;
			DrawRegion.RegionLine[] lineArray = new DrawRegion.RegionLine[3];

			// you have to know what these regionitems are
			for(int i = 0; i < alRegions.Count; i++)
			{
				DrawRegion.RegionItem regionItem = (DrawRegion.RegionItem)alRegions[i];
				if(regionItem.eType == DrawRegion.RegionType.Line)
				{
					lineArray[index++] = (DrawRegion.RegionLine)regionItem.oItem;
				}
				else if(regionItem.eType == DrawRegion.RegionType.Arc)
				{
					arc = (DrawRegion.RegionArc)regionItem.oItem;
				}
			}

			float dEndAngle = arc.EndAngle;
			dEndAngle = (float)Math.Round(dEndAngle, 0);

			float ninty = (float)MyConstants.OFFSET_ANGLE;

			// The rounded end angle must match OFFSET_ANGLE through CompareFloat, not a range as
			// in the half-round test.
			bValid &= (Geometry.CompareFloat(dEndAngle, ninty) == 0);
			// This IsConnected overload also receives the shape name as a string from EShapes.
			bValid &= MyUtility.IsConnected(lineArray[0], arc, lineArray[1], lineArray[2], EShapes.HalfRoundAboveSpringLine.ToString());

			// The first two lines must each be square to the third line and parallel to each
			// other.
			bValid &= (MyUtility.IsPerpendicular(lineArray[0], lineArray[2]) && MyUtility.IsPerpendicular(lineArray[1], lineArray[2]));
			bValid &= (MyUtility.IsParallel(lineArray[0], lineArray[1]));

			if(bValid)
				shape = new clsHalfRoundAboveSpringLine(alRegions);

			return bValid;
		}

		bool ValidateQuarterRoundAboveSpringLine(ArrayList alRegions, ref IShape shape)
		{
			int index = 0;
			bool bValid = true;
			bool isLeftFacing = false;
			DrawRegion.RegionArc arc = null;
			DrawRegion.RegionLine[] lineArray = new DrawRegion.RegionLine[3];

			// you have to know what these regionitems are
			for(int i = 0; i < alRegions.Count; i++)
			{
				DrawRegion.RegionItem regionItem = (DrawRegion.RegionItem)alRegions[i];
				if(regionItem.eType == DrawRegion.RegionType.Line)
				{
					lineArray[index++] = (DrawRegion.RegionLine)regionItem.oItem;
				}
				else if(regionItem.eType == DrawRegion.RegionType.Arc)
				{
					arc = (DrawRegion.RegionArc)regionItem.oItem;
				}
			}

			// Facing is taken from the start angle without rounding, compared to OFFSET_ANGLE; the
			// end angle is rounded only for the range test below.
			float threeSixty = (float)MyConstants.OFFSET_ANGLE;
			if(Geometry.CompareFloat(arc.StartAngle, threeSixty) == 0)
			{
				// left facing
				isLeftFacing = true;
			}
			
			float dEndAngle = arc.EndAngle;
			dEndAngle = (float)Math.Round(dEndAngle, 0);

			float max = (float)MyConstants.OFFSET_ANGLE / 2;
			// The accepted window is 86 to 90 inclusive after rounding, narrower than the 83 to 90
			// used by ValidateQuarterRound.
			float min = max - 4;

			bValid &= ((min <= dEndAngle) && (dEndAngle <= max));

			if(isLeftFacing)
			{
				// The item order is the same for both facings; only the EShapes name passed to
				// IsConnected differs.
				bValid &= MyUtility.IsConnected(lineArray[0], arc, lineArray[1], lineArray[2], EShapes.LeftFacingQuarterRoundAboveSpringLine.ToString());
			}
			else
			{
				bValid &= MyUtility.IsConnected(lineArray[0], arc, lineArray[1], lineArray[2], EShapes.RightFacingQuarterRoundAboveSpringLine.ToString());
			}

			// These are the same square and parallel checks as in
			// ValidateHalfRoundAboveSpringLine, and they apply to both facings.
			bValid &= (MyUtility.IsPerpendicular(lineArray[0], lineArray[2]) && MyUtility.IsPerpendicular(lineArray[1], lineArray[2]));
			bValid &= (MyUtility.IsParallel(lineArray[0], lineArray[1]));

			// The shape is assigned only after every check passes, using the facing found from the
			// start angle.
			if(bValid)
			{
				if(isLeftFacing)
				{
					shape = new clsLeftFacingQuarterRoundAboveSpringLine(alRegions);
				}
				else
				{
					shape = new clsRightFacingQuarterRoundAboveSpringLine(alRegions);
				}
			}
			
			return bValid;
		}
	}
}
