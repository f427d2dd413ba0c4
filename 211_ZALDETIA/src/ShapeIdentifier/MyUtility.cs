/*
 * Geometry helpers over RegionLine and RegionArc: point distance, line slope and length,
 * perpendicular and parallel tests, and checks that lines and an arc meet end to end in a closed
 * loop. Slope marks vertical lines with -1000000000, and IsPerpendicular and IsParallel rely on
 * that marker. Every endpoint test goes through Geometry.CompareFloat and counts only a result of
 * 0 as equal. Lines are expected in drawing order, each starting where the one before ends.
 */
using System;
using ZALDETIA.CommonLibrary;
using static DorroTo.RenderControl.Primes.DrawRegion;
using System.Collections;
using DorroTo.RenderControl.Primes;

namespace ZALDETIA.ShapeIdentifier
{
    public class MyUtility
    {
        public MyUtility()
        {
        }

		//Suppose these two points are (x1,y1),(x2,y2)
		public static float LengthOfTwoPoints(float x1, float y1, float x2, float y2)
		{
			// The differences are passed to the delta overload, which takes the square root;
			// swapping the two points gives the same length.
			float deltaX = (float)(x2 - x1);
			float deltaY = (float)(y2 - y1);

			return MyUtility.LengthOfTwoPoints(deltaX, deltaY);
		}

		public static float LengthOfTwoPoints(float deltaX, float deltaY)
		{
			// Euclidean distance sqrt(dx² + dy²), never negative; for example dx 3 and dy 4 give
			// 5.
			float rLength = 0;
			rLength = (float)System.Math.Sqrt(System.Math.Pow((System.Convert.ToDouble(deltaX)), 2) 
				+ System.Math.Pow((System.Convert.ToDouble(deltaY)), 2));
			return rLength;
		}

        public static bool IsPerpendicular(RegionLine line0, RegionLine line1)
        {
            float slopeLine0 = MyUtility.Slope(line0);
            float slopeLine1 = MyUtility.Slope(line1);

            // A horizontal and a vertical line are matched against the vertical marker by exact
            // equality, because their product 0 × -1000000000 is 0 and would fail the -1 test.
            // Other pairs pass when CompareFloat finds the product equal to -1, for example slopes
            // 2 and -0.5.
            if ((slopeLine0 == 0.0f && slopeLine1 == -1000000000.0f) ||
                (slopeLine0 == -1000000000.0f && slopeLine1 == 0.0f) ||
                Geometry.CompareFloat(slopeLine0 * slopeLine1, -1.0f) == 0)
            {
                return true;
            }
            return false;
        }

        public static bool IsParallel(RegionLine line0, RegionLine line1)
        {
            // Two vertical lines both get the marker slope and so count as parallel; direction is
            // ignored, so a line and its reverse are parallel too.
            if (Geometry.CompareFloat(MyUtility.Slope(line0), 
                MyUtility.Slope(line1)) == 0)
            {
                return true;
            }

            return false;
        }

        public static bool IsConnected(RegionLine line0, RegionArc arc0)
        {
            // True only when the line starts at the arc rectangle's (Right, Top) corner and ends
            // at its (Left, Top) corner, closing the arc with one straight side; the arc's own
            // angles are not checked.
            if (Geometry.CompareFloat(line0.X2, arc0.rect.Left) == 0 &&
                Geometry.CompareFloat(line0.Y2, arc0.rect.Top) == 0 &&
                Geometry.CompareFloat(line0.X1, arc0.rect.Right) == 0 &&
                Geometry.CompareFloat(line0.Y1, arc0.rect.Top) == 0)
            {
                return true;
            }

            return false;
        }

        public static bool IsConnected(RegionLine line0, RegionArc arc0, RegionLine line1)
        {
            // Requires the loop line0 → arc → line1 → line0: line0 ends at the rectangle's (Left,
            // Bottom), line1 starts at (Right, Top), and line1 ends where line0 starts.
            if (Geometry.CompareFloat(line0.X2, arc0.rect.Left) == 0 &&
                Geometry.CompareFloat(line0.Y2, arc0.rect.Bottom) == 0 &&
                Geometry.CompareFloat(line1.X1, arc0.rect.Right) == 0 &&
                Geometry.CompareFloat(line1.Y1, arc0.rect.Top) == 0 &&
                Geometry.CompareFloat(line1.X2, line0.X1) == 0 &&
                Geometry.CompareFloat(line1.Y2, line0.Y1) == 0)
            {
                return true;
            }

            return false;
        }

        public static bool IsConnected(RegionArc arc0, RegionLine line0, RegionLine line1)
        {
            // The same kind of closed loop in the other order: line0 starts at the rectangle's
            // (Right, Bottom), runs into line1, and line1 ends at (Left, Top).
            if (Geometry.CompareFloat(line0.X1, arc0.rect.Right) == 0 &&
                Geometry.CompareFloat(line0.Y1, arc0.rect.Bottom) == 0 &&
                Geometry.CompareFloat(line0.X2, line1.X1) == 0 &&
                Geometry.CompareFloat(line0.Y2, line1.Y1) == 0 &&

                Geometry.CompareFloat(line1.X2, arc0.rect.Left) == 0 &&
                Geometry.CompareFloat(line1.Y2, arc0.rect.Top) == 0)
            {
                return true;
            }

            return false;
        }

        public static bool IsConnected(RegionLine line0, RegionArc arc0, RegionLine line1, 
            RegionLine line2, string shape)
        {
            bool rc = false;
            // Each case demands the chain line0 → arc → line1 → line2 → line0 and differs only in
            // whether each arc corner sits on Top or Bottom; any other shape string returns false.
            switch(shape)
            {
                case "HalfRoundAboveSpringLine":
                    if (Geometry.CompareFloat(line0.X2, arc0.rect.Left) == 0 &&
                        Geometry.CompareFloat(line0.Y2, arc0.rect.Top) == 0 &&
                        Geometry.CompareFloat(line1.X1, arc0.rect.Right) == 0 &&
                        Geometry.CompareFloat(line1.Y1, arc0.rect.Top) == 0 &&
                        Geometry.CompareFloat(line1.X2, line2.X1) == 0 &&
                        Geometry.CompareFloat(line1.Y2, line2.Y1) == 0 &&
                        Geometry.CompareFloat(line2.X2, line0.X1) == 0 &&
                        Geometry.CompareFloat(line2.Y2, line0.Y1) == 0)
                    {
                        rc = true;
                    }
                    break;
                case "LeftFacingQuarterRoundAboveSpringLine":
                    if (Geometry.CompareFloat(line0.X2, arc0.rect.Left) == 0 &&
                        Geometry.CompareFloat(line0.Y2, arc0.rect.Top) == 0 &&
                        Geometry.CompareFloat(line1.X1, arc0.rect.Right) == 0 &&
                        Geometry.CompareFloat(line1.Y1, arc0.rect.Bottom) == 0 &&
                        Geometry.CompareFloat(line1.X2, line2.X1) == 0 &&
                        Geometry.CompareFloat(line1.Y2, line2.Y1) == 0 &&
                        Geometry.CompareFloat(line2.X2, line0.X1) == 0 &&
                        Geometry.CompareFloat(line2.Y2, line0.Y1) == 0)
                    {
                        rc = true;
                    }
                    break;
                case "RightFacingQuarterRoundAboveSpringLine":
                    // Mirror of the previous case: line0 meets the arc on its bottom edge and
                    // line1 leaves from its top.
                    if (Geometry.CompareFloat(line0.X2, arc0.rect.Left) == 0 &&
                        Geometry.CompareFloat(line0.Y2, arc0.rect.Bottom) == 0 &&
                        Geometry.CompareFloat(line1.X1, arc0.rect.Right) == 0 &&
                        Geometry.CompareFloat(line1.Y1, arc0.rect.Top) == 0 &&
                        Geometry.CompareFloat(line1.X2, line2.X1) == 0 &&
                        Geometry.CompareFloat(line1.Y2, line2.Y1) == 0 &&
                        Geometry.CompareFloat(line2.X2, line0.X1) == 0 &&
                        Geometry.CompareFloat(line2.Y2, line0.Y1) == 0)
                    {
                        rc = true;
                    }
                    break;                    
            }
            return rc;
        }

        public static bool AllLinesConnected(ArrayList alRegions)
        {
            // Each item must be a RegionItem wrapping a RegionLine, or the cast throws. An empty
            // list throws at alRegions[0], and a single line passes only if its start equals its
            // end.
            bool bTrue = true;
            int nCount = alRegions.Count;
            // Checks that every line starts where the previous one ends, stopping at the first
            // gap.
            for (int i = 0; i < nCount - 1; i++)
            {
                RegionLine oLine0 = (RegionLine)((RegionItem)alRegions[i]).oItem;
                RegionLine oLine1 = (RegionLine)((RegionItem)alRegions[i + 1]).oItem;

                if (Geometry.CompareFloat(oLine1.X1, oLine0.X2) == 0 &&
                    Geometry.CompareFloat(oLine1.Y1, oLine0.Y2) == 0)
                {
                    bTrue = bTrue;
                }
                else
                {
                    bTrue = false;
                    break;
                }
            }
            // The last line must then end at the first line's start, closing the outline; this
            // check runs even after a gap, but the result stays false.
            RegionLine first = (RegionLine)((RegionItem)alRegions[0]).oItem;
            RegionLine last = (RegionLine)((RegionItem)alRegions[nCount -1]).oItem;

            if (Geometry.CompareFloat(first.X1, last.X2) == 0 &&
            Geometry.CompareFloat(first.Y1, last.Y2) == 0)
            {
                bTrue = bTrue;
            }
            else
            {
                bTrue = false;
            }
            return bTrue;
        }

        public static void PointOfIntersection(RegionLine line0, RegionLine line1, ref float x, ref float y)
        {
			//This is to support our profiling. Incomping profiles are organized from Bottom to Top 
			//Bottom Line (X1, Y1, X2, Y2) is tops up. Next line will have NextLine(X1, Y1) = this line (X2, Y2),
			// eventually matching back the first lines (X1, Y1).)
            if (Geometry.CompareFloat(line0.X1, line1.X2) == 0 &&
            Geometry.CompareFloat(line0.Y1, line1.Y2) == 0)
            {
                x = (float)line0.X1;
                y = (float)line0.Y1;
            }
            else if (Geometry.CompareFloat(line1.X1, line0.X2) == 0 &&
                Geometry.CompareFloat(line1.Y1, line0.Y2) == 0)
            {
                x = (float)line1.X1;
                y = (float)line1.Y1;
            }
            else
            {
                x = -1;
                y = -1;
            }
            return;
        }

        public static float Slope(RegionLine line0)
        {
            float slope = 0;
            float deltaX = line0.X2 - line0.X1;
            float deltaY = line0.Y2 - line0.Y1;

            // deltaX is tested for exact zero, so a nearly vertical line gets a large finite slope
            // rather than the marker. For example (0,0) to (2,4) gives 4 / 2 = 2.
            if (deltaX == 0)
            {
                slope = -1000000000.0f;
            }
            else
            {
                slope = deltaY / deltaX;
            }
            return slope;
        }

        public static float Length(RegionLine line0)
        {
            // Measures the segment from its endpoint differences, so its direction does not
            // matter.
            float deltaX = line0.X2 - line0.X1;
            float deltaY = line0.Y2 - line0.Y1;

            return MyUtility.LengthOfTwoPoints(deltaX, deltaY);
        }
    }
}
