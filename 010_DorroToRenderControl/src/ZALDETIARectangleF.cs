/*
 * Wraps a System.Drawing.RectangleF in a reference type, forwarding geometry queries and edits to
 * the wrapped struct and adding helpers that treat each axis as a half-open range. Instance
 * methods such as Inflate, Intersect and Offset change this object's own rectangle in place, while
 * the static Inflate, Intersect, Union and FromLBRT build new objects through the constructors.
 * SplitByXRange and SplitByYRange intersect a rectangle with a band on one axis and return the
 * zero, one or two pieces left outside the band, each keeping the full extent on the other axis.
 */
using System;
using System.Drawing;

namespace DorroTo.RenderControl
{
	public class ZALDETIARectangleF
	{
		/// <summary>
		/// The only state. Because RectangleF is a struct, the property setters and mutating calls
		/// below change this field directly, and the private constructor's copy is independent of
		/// its source.
		/// </summary>
		private System.Drawing.RectangleF m_oRealRectangle;

		#region Constructors

		public ZALDETIARectangleF(PointF location, SizeF size)
		{
			m_oRealRectangle = new RectangleF(location, size);
		}

		public ZALDETIARectangleF(float x, float y, float width, float height)
		{
			m_oRealRectangle = new RectangleF( x, y, width, height);
		}

		/// <summary>
		/// Used by the static helpers to wrap a struct result without splitting it into
		/// coordinates.
		/// </summary>
		private ZALDETIARectangleF(System.Drawing.RectangleF rect)
		{
			m_oRealRectangle = rect;
		}

		#endregion

		#region OperatorOverloads

		public static bool operator != (ZALDETIARectangleF left, ZALDETIARectangleF right)
		{
			return !(left == right);
		}

		/// <summary>
		/// The casts to object compare references, so checking for null does not call this operator
		/// again. Two nulls are equal and one null is not; otherwise the wrapped rectangles are
		/// compared by value.
		/// </summary>
		public static bool operator == (ZALDETIARectangleF left, ZALDETIARectangleF right)
		{
			if ( (object)left == null)
				if ( (object)right == null)
					return true;
				else
					return false;
			else  if ( (object)right == null)
				return  false;

			return left.m_oRealRectangle == right.m_oRealRectangle;
		}

		#endregion

		#region Properties

		public float Bottom 
		{
			get 
			{
				return m_oRealRectangle.Top;
			}
		}

		public float Height
		{
			get
			{
				return m_oRealRectangle.Height;
			}
			set
			{
				m_oRealRectangle.Height = value;
			}
		}

		public float Left 
		{
			get 
			{
				return m_oRealRectangle.Left;
			}
		}

		public PointF Location 
		{
			get 
			{
				return m_oRealRectangle.Location;
			}
			set 
			{
				m_oRealRectangle.Location = value;
			}
		}

		public float Right 
		{
			get 
			{
				return m_oRealRectangle.Right;
			}
		}

		public SizeF Size 
		{
			get 
			{
				return m_oRealRectangle.Size;
			}
			set 
			{
				m_oRealRectangle.Size = value;
			}
		}

		public float Top 
		{
			get 
			{
				return m_oRealRectangle.Bottom;
			}
		}


		public float Width
		{
			get
			{
				return m_oRealRectangle.Width;
			}
			set
			{
				m_oRealRectangle.Width = value;
			}
		}

		public float X 
		{
			get 
			{
				return m_oRealRectangle.X;
			}
			set 
			{
				m_oRealRectangle.X = value;
			}
		}

		public float Y 
		{
			get 
			{
				return m_oRealRectangle.Y;
			}
			set 
			{
				m_oRealRectangle.Y = value;
			}
		}

		#endregion

		#region Functions that mirror .Net RectangleF

		public bool Contains(PointF pt)
		{
			return m_oRealRectangle.Contains(pt);
		}

		public bool Contains(ZALDETIARectangleF rect)
		{
			return m_oRealRectangle.Contains(rect.m_oRealRectangle);
		}

		public bool Contains(float x, float y)
		{
			return m_oRealRectangle.Contains(x, y);
		}

		/// <summary>
		/// Agrees with == and GetHashCode, all of which defer to the wrapped struct, so two
		/// wrappers with the same coordinates match as dictionary keys.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (obj == null)
				return false;

			return obj is ZALDETIARectangleF && m_oRealRectangle.Equals((obj as ZALDETIARectangleF).m_oRealRectangle);
		}

		/// <summary>
		/// Bottom becomes Y and top - bottom the height, so FromLBRT(2, 1, 5, 4) gives X=2, Y=1,
		/// width 3, height 3. A top below bottom gives a negative height.
		/// </summary>
		public static ZALDETIARectangleF FromLBRT(float left, float bottom, float right, float top)
		{
			return new ZALDETIARectangleF(left, bottom, right - left, top - bottom);
		}

		public override int GetHashCode()
		{
			return m_oRealRectangle.GetHashCode();
		}

		public void Inflate(SizeF size)
		{
				m_oRealRectangle.Inflate(size);
		}

		public void Inflate(float x, float y)
		{
				m_oRealRectangle.Inflate(x, y);
		}

		public static ZALDETIARectangleF Inflate(ZALDETIARectangleF rect, float x, float y)
		{
			return new ZALDETIARectangleF(RectangleF.Inflate(rect.m_oRealRectangle, x, y));
		}

		/// <summary>
		/// Takes a plain RectangleF rather than a wrapper and narrows this object's own rectangle.
		/// </summary>
		public void Intersect(RectangleF rect)
		{
				m_oRealRectangle.Intersect(rect);
		}

		public static ZALDETIARectangleF Intersect(ZALDETIARectangleF a, ZALDETIARectangleF b)
		{
			return new ZALDETIARectangleF( RectangleF.Intersect(a.m_oRealRectangle, b.m_oRealRectangle));
		}

		public bool IntersectsWith(ZALDETIARectangleF rect)
		{
			return m_oRealRectangle.IntersectsWith(rect.m_oRealRectangle);
		}

		public void Offset(PointF pos)
		{
				m_oRealRectangle.Offset(pos);
		}

		public void Offset(float x, float y)
		{
				m_oRealRectangle.Offset(x, y);
		}

		public override string ToString()
		{
			return m_oRealRectangle.ToString();
		}

		public static ZALDETIARectangleF Union(ZALDETIARectangleF a, ZALDETIARectangleF b)
		{
			return new ZALDETIARectangleF(RectangleF.Union(a.m_oRealRectangle, b.m_oRealRectangle));
		}

		#endregion
		#region Ease of use functions

		/// <summary>
		/// StartX and StartY are the same values as X and Y. EndX and EndY are the exclusive far
		/// edges used by the range checks.
		/// </summary>
		public float StartX
		{
			get { return m_oRealRectangle.X; }
			set { m_oRealRectangle.X = value; }
		}

		public float EndX
		{
			get { return m_oRealRectangle.Right; }
		}

		public float StartY
		{
			get { return m_oRealRectangle.Y; }
			set { m_oRealRectangle.Y = value; }
		}

		public float EndY
		{
			get { return m_oRealRectangle.Bottom; }
		}

		public bool OverlapsX(float RangeStartX, float RangeEndX)
		{
			return RangesOverlap(StartX, EndX, RangeStartX, RangeEndX);
		}

		public bool OverlapsY(float RangeStartY, float RangeEndY)
		{
			return RangesOverlap(StartY, EndY, RangeStartY, RangeEndY);
		}
		
		/// <summary>
		/// Treats both ranges as half-open: they overlap when either start lies at or after the
		/// other start and before that range's end. For [0,10) and [10,20) both tests fail because
		/// 10 &gt; 10 is false, so touching edges do not count.
		/// </summary>
		private bool RangesOverlap(float Range1Start, float Range1End, float Range2Start, float Range2End)
		{
			return (Range1Start <= Range2Start && Range1End > Range2Start) || (Range2Start <= Range1Start && Range2End > Range1Start);
		}

		/// <summary>
		/// Builds a band spanning RangeStart..RangeEnd in X and the input's full Y extent, so the
		/// overlap only ever cuts along X.
		/// </summary>
		public static ZALDETIARectangleF[] SplitByXRange(ZALDETIARectangleF ToSplit, float RangeStart, float RangeEnd)
		{
			ZALDETIARectangleF RangeRect = ZALDETIARectangleF.FromLBRT(RangeStart, ToSplit.StartY, RangeEnd, ToSplit.EndY);

			ZALDETIARectangleF Overlap = ZALDETIARectangleF.Intersect(ToSplit, RangeRect);
			// RectangleF.Intersect gives an empty rectangle when the two don't meet, so zero width
			// means nothing is removed and a copy of the input is returned.
			if(Overlap == null || Overlap.Width == 0)
				return new ZALDETIARectangleF[] {new ZALDETIARectangleF(ToSplit.m_oRealRectangle)};

			float MyStart = ToSplit.StartX;
			float MyEnd = ToSplit.EndX;

			//Totally cover
			if(Overlap.StartX <= MyStart)
			{
				//Totally cover and cut off
				if(Overlap.EndX >= MyEnd)
				{
					// The band covers the whole width, so no piece remains.
					return new ZALDETIARectangleF[] {};
				}

				//Cover from beginning
				float NewStart = Overlap.EndX;
				float NewWidth = MyEnd - Overlap.EndX;
				// Keeps only the part to the right of the band.
				ZALDETIARectangleF NewRect = new ZALDETIARectangleF(NewStart, ToSplit.StartY, NewWidth, ToSplit.Height);
				return new ZALDETIARectangleF[] {NewRect};
			}
			//Cover till end
			else if(Overlap.EndX >= MyEnd)
			{
				float NewStart = MyStart;
				// Keeps only the part to the left of the band.
				float NewWidth = Overlap.StartX - MyStart;
				ZALDETIARectangleF NewRect = new ZALDETIARectangleF(NewStart, ToSplit.StartY, NewWidth, ToSplit.Height);
				return new ZALDETIARectangleF[] {NewRect};
			}
			//Cover middle
			else
			{
				// The band lies strictly inside. For example, X=0 and width 10 with range 3..6
				// yields pieces 0..3 (width 3) and 6..10 (width 4).
				float NewStart1 = MyStart;
				float NewWidth1 = Overlap.StartX - MyStart;
				float NewStart2 = Overlap.EndX;
				float NewWidth2 = MyEnd - Overlap.EndX;
				ZALDETIARectangleF NewRect1 = new ZALDETIARectangleF(NewStart1, ToSplit.StartY, NewWidth1, ToSplit.Height); 
				ZALDETIARectangleF NewRect2 = new ZALDETIARectangleF(NewStart2, ToSplit.StartY, NewWidth2, ToSplit.Height);
				return new ZALDETIARectangleF[] {NewRect1, NewRect2};
			}
		}

		/// <summary>
		/// Same as SplitByXRange with the axes swapped: the band spans the input's full X extent,
		/// and the pieces keep its X and width while being cut along Y.
		/// </summary>
		public static ZALDETIARectangleF[] SplitByYRange(ZALDETIARectangleF ToSplit, float RangeStart, float RangeEnd)
		{
			ZALDETIARectangleF RangeRect = ZALDETIARectangleF.FromLBRT(ToSplit.StartX, RangeStart, ToSplit.EndX, RangeEnd);

			ZALDETIARectangleF Overlap = ZALDETIARectangleF.Intersect(ToSplit, RangeRect);
			if(Overlap == null || Overlap.Height == 0)
				return new ZALDETIARectangleF[] {new ZALDETIARectangleF(ToSplit.m_oRealRectangle)};

			float MyStart = ToSplit.StartY;
			float MyEnd = ToSplit.EndY;

			//Totally cover
			if(Overlap.StartY <= MyStart)
			{
				//Totally cover and cut off
				if(Overlap.EndY >= MyEnd)
				{
					return new ZALDETIARectangleF[] {};
				}

				//Cover from beginning
				float NewStart = Overlap.EndY;
				float NewHeight = MyEnd - Overlap.EndY;
				ZALDETIARectangleF NewRect = new ZALDETIARectangleF(ToSplit.StartX, NewStart, ToSplit.Width, NewHeight);
				return new ZALDETIARectangleF[] {NewRect};
			}
			//Cover till end
			else if(Overlap.EndY >= MyEnd)
			{
				float NewStart = MyStart;
				float NewHeight = Overlap.StartY - MyStart;
				ZALDETIARectangleF NewRect = new ZALDETIARectangleF(ToSplit.StartX, NewStart, ToSplit.Width, NewHeight);
				return new ZALDETIARectangleF[] {NewRect};
			}
			//Cover middle
			else
			{
				float NewStart1 = MyStart;
				float NewHeight1 = Overlap.StartY - MyStart;
				float NewStart2 = Overlap.EndY;
				float NewHeight2 = MyEnd - Overlap.EndY;
				ZALDETIARectangleF NewRect1 = new ZALDETIARectangleF(ToSplit.StartX, NewStart1, ToSplit.Width, NewHeight1); 
				ZALDETIARectangleF NewRect2 = new ZALDETIARectangleF(ToSplit.StartX, NewStart2, ToSplit.Width, NewHeight2);
				return new ZALDETIARectangleF[] {NewRect1, NewRect2};
			}
		}
		#endregion
	}
}
