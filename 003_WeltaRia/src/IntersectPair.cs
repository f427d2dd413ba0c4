/*
 * Holds up to two intersection points found on a segment, together with the segment's start point
 * and a bar segment list. It derives from the points how many intersections are real.
 */
using System.Drawing;

namespace WeltaRia
{
	public class IntersectPair
	{
		private int numInts;
		private SegmentList barSegs;
		private PointF firstPoint, secondPoint, segStartPoint;

		/// <summary>
		/// Leaves all points at (0,0) and the count at 0.
		/// </summary>
		public IntersectPair()
		{
		}

		// float valued constructor
		public IntersectPair(float firstX, float firstY, 
							 float secondX, float secondY,
							 float segStartX, float segStartY,
							 SegmentList gBarSegs)
		{
			firstPoint.X = firstX;
			firstPoint.Y = firstY;
			secondPoint.X = secondX;
			secondPoint.Y = secondY;
			segStartPoint.X = segStartX;
			segStartPoint.Y = segStartY;
			barSegs = gBarSegs;
			SetNumInts();
		}

		// private method
		private void SetNumInts()
		{
			// (0,0) is read as "no point". Examples: first (3,2) and second (0,0) gives 1; both
			// (0,0) gives 0; any non-zero second point gives 2, even when the first point is
			// (0,0).
			if (secondPoint.X == 0 && secondPoint.Y==0)
			{
				numInts = 1;// pretty poor to test 2 floats for 0
				if (firstPoint.X == 0 && firstPoint.Y==0)
				{
					numInts = 0;
					return;
				}
			}
			else
				numInts = 2;
		
		
		}//end SetNumInts....

		public PointF FirstPoint
		{
			get { return firstPoint; }
		}

		public PointF SecondPoint
		{
			get { return secondPoint; }
		}
		public PointF SegmentStartPoint
		{
			get {return segStartPoint;}
		}
		public int count
		{
			get { return numInts;}
		}
		public SegmentList BarSegs
		{
			get {return barSegs;  }
			set {barSegs = value; }
		}


	}//end class IntersectPair

}//end namespace
