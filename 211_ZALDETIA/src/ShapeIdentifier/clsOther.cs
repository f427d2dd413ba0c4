/*
 * Measures shapes from lists of region items. Each class implements IShape, keeps the ArrayList it
 * is given, reads RegionLine objects from fixed positions in it and derives named measurements
 * such as Width, Height, Short, Top and Base. Each constructor records the EShapes kind and then
 * calls Initialize, so the measurements are fixed once construction returns. Left- and
 * right-facing variants inherit the measuring of their base class and only change the kind that
 * Shape reports. A null or empty list is not read and leaves every measurement at 0, while a
 * non-empty list shorter than the positions a class reads throws from the ArrayList indexer.
 */
using System.Collections;
using System.Drawing;

using ZALDETIA.CommonLibrary;
using static DorroTo.RenderControl.Primes.DrawRegion;

namespace ZALDETIA.ShapeIdentifier
{
	#region Other Class
	/// <summary>
	/// Kind used for anything that is not matched. It keeps the list but computes no measurement,
	/// so the converter only records its kind.
	/// </summary>
	public class clsOther : IShape
	{
		private ArrayList m_alRegions;
		private EShapes m_eShape;

		public clsOther(ArrayList alRegions)
		{
			m_eShape = EShapes.Other;
			m_alRegions = alRegions;
		}

		#region IShape Members
		public EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		// Returns this class instance
		public object GetObject
		{
			get { return this; }
		}
		#endregion
	}
	#endregion

	#region Rectangle Class
	/// <summary>
	/// Needs at least two items, each a RegionItem whose oItem is a RegionLine; an item of a
	/// different type throws InvalidCastException.
	/// </summary>
	public class clsRectangle : IShape
	{
		private ArrayList m_alRegions;
		private EShapes m_eShape;

		// This class' variables
		private float m_fWidth;
		private float m_fHeight;

		public clsRectangle(ArrayList alRegions)
		{
			m_eShape = EShapes.Rectangle;
			m_alRegions = alRegions;
			Initialize();
		}

		#region IShape Members
		public EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		// Returns this class instance
		public object GetObject
		{
			get { return this; }
		}
		#endregion

		#region Class Members
		public float Width
		{
			get { return m_fWidth; }
		}

		public float Height
		{
			get { return m_fHeight; }
		}
		#endregion

		#region Private Functions
		/// <summary>
		/// Height comes from the first line and Width from the second; for example, lines of length
		/// 60 and 40 give Height 60 and Width 40.
		/// </summary>
		private void Initialize()
		{
			RegionLine LineA = null;
			RegionLine LineB = null;

			if ((m_alRegions != null) && (m_alRegions.Count > 0))
			{
				LineA = (RegionLine)((RegionItem)m_alRegions[0]).oItem;
				LineB = (RegionLine)((RegionItem)m_alRegions[1]).oItem;			
				
				m_fWidth = MyUtility.Length(LineB);
				m_fHeight = MyUtility.Length(LineA);
			}
		}
		#endregion
	}
	#endregion

	#region Parallelogram Class
	/// <summary>
	/// Needs at least four items, the same as the trapezoids.
	/// </summary>
	public class clsParallelogram : IShape
	{
		private ArrayList m_alRegions;
		private EShapes m_eShape;

		// This class' variables
		private float m_fWidth;
		private float m_fHeight;

		public clsParallelogram(ArrayList alRegions)
		{
			m_eShape = EShapes.Parallelogram;
			m_alRegions = alRegions;
			Initialize();
		}

		#region IShape Members
		public EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		// Returns this class instance
		public object GetObject
		{
			get { return this; }
		}
		#endregion

		#region Class Members
		public float Width
		{
			get { return m_fWidth; }
		}

		public float Height
		{
			get { return m_fHeight; }
		}
		#endregion

		#region Private Functions
		private void Initialize()
		{
			RegionLine LineA = null;
			RegionLine LineB = null;
			RegionLine LineC = null;
			RegionLine LineD = null;

			if ((m_alRegions != null) && (m_alRegions.Count > 0))
			{
				LineA = (RegionLine)((RegionItem)m_alRegions[0]).oItem;
				LineB = (RegionLine)((RegionItem)m_alRegions[1]).oItem;
				LineC = (RegionLine)((RegionItem)m_alRegions[2]).oItem;
				LineD = (RegionLine)((RegionItem)m_alRegions[3]).oItem;
				
				// Height is the signed rise of A, not its length: A from y 5 to y 45 gives 40, and
				// the same line drawn from 45 down to 5 gives -40. Width is the length of D.
				m_fHeight = LineA.Y2 - LineA.Y1;
				m_fWidth = MyUtility.Length(LineD);
			}
		}
		#endregion
	}
	#endregion

	#region Trapezoid Class
	/// <summary>
	/// Base class of the left- and right-facing trapezoids. Their constructors call this one first,
	/// so Initialize has already measured before the subclass sets its own kind.
	/// </summary>
	public class clsTrapezoid : IShape
	{
		private ArrayList m_alRegions;
		private EShapes m_eShape;

		// This class' variables
		private float m_fShort;
		private float m_fWidth;
		private float m_fHeight;

		public clsTrapezoid(ArrayList alRegions)
		{
			m_eShape = EShapes.Trapezoid;
			m_alRegions = alRegions;
			Initialize();
		}

		#region IShape Members
		/// <summary>
		/// Virtual so that the facing subclasses can report their own kind. Each subclass keeps a
		/// separate private m_eShape, because this class's field is private to it.
		/// </summary>
		public virtual EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		// Returns this class instance
		public virtual object GetObject
		{
			get { return this; }
		}
		#endregion

		#region Class Members
		public float Short
		{
			get { return m_fShort; }
		}

		public float Width
		{
			get { return m_fWidth; }
		}

		public float Height
		{
			get { return m_fHeight; }
		}
		#endregion

		#region Private Functions
		private void Initialize()
		{
			RegionLine LineA = null;
			RegionLine LineB = null;
			RegionLine LineC = null;
			RegionLine LineD = null;

			if ((m_alRegions != null) && (m_alRegions.Count > 0))
			{
				LineA = (RegionLine)((RegionItem)m_alRegions[0]).oItem;
				LineB = (RegionLine)((RegionItem)m_alRegions[1]).oItem;
				LineC = (RegionLine)((RegionItem)m_alRegions[2]).oItem;
				LineD = (RegionLine)((RegionItem)m_alRegions[3]).oItem;
				
				// When CompareFloat returns a negative result for A against C, Short is A's length
				// and Height is C's; otherwise Short is C's and Height is A's. Width is D's length
				// either way. For example, with A 30 and C 50 and a negative result, this gives
				// Short 30 and Height 50. Equal lengths take the else branch, which yields the
				// same pair of values.
				if (Geometry.CompareFloat(MyUtility.Length(LineA), MyUtility.Length(LineC)) < 0)
				{
					m_fWidth = MyUtility.Length(LineD);
					m_fShort = MyUtility.Length(LineA);
					m_fHeight = MyUtility.Length(LineC);
				}
				else
				{
					m_fWidth = MyUtility.Length(LineD);
					m_fShort = MyUtility.Length(LineC);
					m_fHeight = MyUtility.Length(LineA);
				}
			}
		}
		#endregion
	}
	#endregion

	#region LeftFacingTrapezoid Class
	public class clsLeftFacingTrapezoid : clsTrapezoid
	{
		private EShapes m_eShape;

		/// <summary>
		/// The base constructor runs first and does all the measuring; this body only replaces the
		/// kind that Shape reports.
		/// </summary>
		public clsLeftFacingTrapezoid(ArrayList alRegions) : base(alRegions)
		{
			m_eShape = EShapes.LeftFacingTrapezoid;
		}

		#region IShape Members
		public override EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		public override object GetObject
		{
			get { return this; }
		}
		#endregion
	}
	#endregion

	#region RightFacingTrapezoid Class	 
	public class clsRightFacingTrapezoid : clsTrapezoid
	{
		private EShapes m_eShape;

		public clsRightFacingTrapezoid(ArrayList alRegions) : base(alRegions)
		{
			m_eShape = EShapes.RightFacingTrapezoid;
		}

		#region IShape Members
		public override EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		public override object GetObject
		{
			get { return this; }
		}
		#endregion
	}
	#endregion

	#region ClippedTrapezoid Class
	/// <summary>
	/// Base class of the two facing clipped trapezoids, and it needs at least five items.
	/// </summary>
	public class clsClippedTrapezoid: IShape
	{
		private ArrayList m_alRegions;
		private EShapes m_eShape;

		// This class' variables
		private float m_fTop;
		private float m_fBase;
		private float m_fShort;
		private float m_fHeight;

		public clsClippedTrapezoid(ArrayList alRegions)
		{
			m_eShape = EShapes.ClippedTrapezoid;
			m_alRegions = alRegions;
			Initialize();
		}

		#region IShape Members
		public virtual EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		// Returns this class instance
		public virtual object GetObject
		{
			get { return this; }
		}
		#endregion

		#region public Members
		public float Top
		{
			get { return m_fTop; }
		}

		public float Base
		{
			get { return m_fBase; }
		}

		public float Short
		{
			get { return m_fShort; }
		}

		public float Height
		{
			get { return m_fHeight; }
		}
		#endregion

		#region Private Functions
		private void Initialize()
		{
			RegionLine LineA = null;
			RegionLine LineB = null;
			RegionLine LineC = null;
			RegionLine LineD = null;
			RegionLine LineE = null;

			if ((m_alRegions != null) && (m_alRegions.Count > 0))
			{
				LineA = (RegionLine)((RegionItem)m_alRegions[0]).oItem;
				LineB = (RegionLine)((RegionItem)m_alRegions[1]).oItem;
				LineC = (RegionLine)((RegionItem)m_alRegions[2]).oItem;
				LineD = (RegionLine)((RegionItem)m_alRegions[3]).oItem;
				LineE = (RegionLine)((RegionItem)m_alRegions[4]).oItem;
				
				// When A's length compares below D's, Short is A, Height is D and Top is C;
				// otherwise Short is D, Height is A and Top is B. Base is E in both branches. For
				// example, A 20 and D 50 give Short 20 and Height 50, with Top taken from C.
				if (Geometry.CompareFloat(MyUtility.Length(LineA), MyUtility.Length(LineD)) < 0)
				{
					m_fTop = MyUtility.Length(LineC);
					m_fBase = MyUtility.Length(LineE);
					m_fShort = MyUtility.Length(LineA);
					m_fHeight = MyUtility.Length(LineD);
				}
				else
				{
					m_fTop = MyUtility.Length(LineB);
					m_fBase = MyUtility.Length(LineE);
					m_fShort = MyUtility.Length(LineD);
					m_fHeight = MyUtility.Length(LineA);
				}
			}
		}
		#endregion
	}
	#endregion

	#region LeftFacingClippedTrapezoid Class
	/// <summary>
	/// Measures exactly as clsClippedTrapezoid. The converter reads this subclass's Short into L
	/// and its Height into R.
	/// </summary>
	public class clsLeftFacingClippedTrapezoid : clsClippedTrapezoid
	{
		private EShapes m_eShape;

		public clsLeftFacingClippedTrapezoid(ArrayList alRegions) : base(alRegions)
		{
			m_eShape = EShapes.LeftFacingClippedTrapezoid;
		}

		#region IShape Members
		public override EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		public override object GetObject
		{
			get { return this; }
		}
		#endregion
	}
	#endregion

	#region RightFacingClippedTrapezoid Class	 
	/// <summary>
	/// Measures exactly as clsClippedTrapezoid. The converter reads this subclass's Height into L
	/// and its Short into R, the reverse of the left-facing one.
	/// </summary>
	public class clsRightFacingClippedTrapezoid : clsClippedTrapezoid
	{
		private EShapes m_eShape;

		public clsRightFacingClippedTrapezoid(ArrayList alRegions) : base(alRegions)
		{
			m_eShape = EShapes.RightFacingClippedTrapezoid;
		}

		#region IShape Members
		public override EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		public override object GetObject
		{
			get { return this; }
		}
		#endregion
	}
	#endregion

	#region IsoscelesTriangle Class
	public class clsIsoscelesTriangle : IShape
	{
		private ArrayList m_alRegions;
		private EShapes m_eShape;

		// This class' variables
		private float m_fBase;
		private float m_fHeight;

		public clsIsoscelesTriangle(ArrayList alRegions)
		{
			m_eShape = EShapes.IsoscelesTriangle;
			m_alRegions = alRegions;
			Initialize();
		}

		#region IShape Members
		public EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		// Returns this class instance
		public object GetObject // Get only
		{
			get { return this; }
		}
		#endregion

		#region Class Members
		public float Base
		{
			get { return m_fBase; }
		}

		public float Height
		{
			get { return m_fHeight; }
		}
		#endregion

		#region Private Functions
		/// <summary>
		/// This method is public, so calling it again recomputes the values from the stored list.
		/// It needs at least three items.
		/// </summary>
		public void Initialize()
		{
			RegionLine LineA = null;
			RegionLine LineB = null;
			RegionLine LineC = null;

			if ((m_alRegions != null) && (m_alRegions.Count > 0))
			{
				LineA = (RegionLine)((RegionItem)m_alRegions[0]).oItem;
				LineB = (RegionLine)((RegionItem)m_alRegions[1]).oItem;
				LineC = (RegionLine)((RegionItem)m_alRegions[2]).oItem;

				// The midpoint of C's x-extent, used as the x of the measuring point. With C from x
				// 10 to 30 this gives the midpoint 20.
				float fX = (LineC.X1 + LineC.X2) / 2.0F;
				// Only C.Y1 is used, so on a C that is not level the measuring point sits at the
				// height of C's first end.
				float fY = LineC.Y1;

				// For example, C from (10,0) to (30,0) and A ending at (20,50) give Distance
				// between (20,0) and (20,50) for the Height.
				m_fBase = MyUtility.Length(LineC);
				// The second point is the end of A, built from A's X2 and Y2.
				m_fHeight = Geometry.Distance(new PointF(fX, fY), new PointF(LineA.X2, LineA.Y2));
			}
		}
		#endregion
	}
	#endregion

	#region RightTriangle Class
	/// <summary>
	/// Base class of the facing right triangles, which reuse this measuring unchanged. It needs at
	/// least three items.
	/// </summary>
	public class clsRightTriangle : IShape
	{
		private ArrayList m_alRegions;
		private EShapes m_eShape;

		// This class' variables
		private float m_fBase;
		private float m_fHeight;

		public clsRightTriangle(ArrayList alRegions)
		{
			m_eShape = EShapes.RightTriangle;
			m_alRegions = alRegions;
			Initialize();
		}

		#region IShape Members
		public virtual EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		public virtual object GetObject
		{
			get { return this; }
		}
		#endregion

		#region Class Members
		public float Base
		{
			get { return m_fBase; }
		}

		public float Height
		{
			get { return m_fHeight; }
		}
		#endregion

		#region Private Functions
		public void Initialize()
		{
			RegionLine LineA = null;
			RegionLine LineB = null;
			RegionLine LineC = null;

			if ((m_alRegions != null) && (m_alRegions.Count > 0))
			{
				LineA = (RegionLine)((RegionItem)m_alRegions[0]).oItem;
				LineB = (RegionLine)((RegionItem)m_alRegions[1]).oItem;
				LineC = (RegionLine)((RegionItem)m_alRegions[2]).oItem;
			
				// This is an exact float equality test against -1e+09F. When Slope of A returns
				// exactly that value, Height is A's length; otherwise it is B's. Base is C's
				// length in both branches.
				if (MyUtility.Slope(LineA) != -1e+09F)
				{
					m_fBase = MyUtility.Length(LineC);
					m_fHeight = MyUtility.Length(LineB);
				}
				else
				{
					m_fBase = MyUtility.Length(LineC);
					m_fHeight = MyUtility.Length(LineA);
				}
			}
		}
		#endregion
	}
	#endregion

	#region RightFacingRightTriangle Class
	/// <summary>
	/// Differs from clsRightTriangle only in the kind that Shape reports.
	/// </summary>
	public class clsRightFacingRightTriangle : clsRightTriangle
	{
		private EShapes m_eShape;

		public clsRightFacingRightTriangle(ArrayList alRegions) : base(alRegions)
		{
			m_eShape = EShapes.RightFacingRightTriangle;
		}

		#region IShape Members
		public override EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		public override object GetObject
		{
			get { return this; }
		}
		#endregion
	}
	#endregion

	#region LeftFacingRightTriangle Class
	/// <summary>
	/// Differs from clsRightTriangle only in the kind that Shape reports.
	/// </summary>
	public class clsLeftFacingRightTriangle : clsRightTriangle
	{
		private EShapes m_eShape;

		public clsLeftFacingRightTriangle(ArrayList alRegions) : base(alRegions)
		{
			m_eShape = EShapes.LeftFacingRightTriangle;
		}

		#region IShape Members
		public override EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		public override object GetObject
		{
			get { return this; }
		}
		#endregion
	}
	#endregion

	#region SingleTriangle Class
	public class clsSingleTriangleTop : IShape
	{
		private ArrayList m_alRegions;
		private EShapes m_eShape;
		
		// This class' variables
		private float m_fWidth;
		private float m_fShort;
		private float m_fHeight; 

		public clsSingleTriangleTop(ArrayList alRegions)
		{
			m_eShape = EShapes.SingleTriangleTop;
			m_alRegions = alRegions;
			Initialize();
		}

		#region IShape Members
		public EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		// Returns this class instance
		public object GetObject // Get only
		{
			get { return this; }
		}
		#endregion

		#region Class Members
		public float Width
		{
			get { return m_fWidth; }
		}

		public float Short
		{
			get { return m_fShort; }
		}

		public float Height
		{
			get { return m_fHeight; }
		}
		#endregion

		#region Private Functions
		/// <summary>
		/// Public and callable again to recompute the values. It needs at least five items.
		/// </summary>
		public void Initialize()
		{
			RegionLine LineA = null;
			RegionLine LineB = null;
			RegionLine LineC = null;
			RegionLine LineD = null;
			RegionLine LineE = null;

			if ((m_alRegions != null) && (m_alRegions.Count > 0))
			{
				LineA = (RegionLine)((RegionItem)m_alRegions[0]).oItem;
				LineB = (RegionLine)((RegionItem)m_alRegions[1]).oItem;
				LineC = (RegionLine)((RegionItem)m_alRegions[2]).oItem;
				LineD = (RegionLine)((RegionItem)m_alRegions[3]).oItem;
				LineE = (RegionLine)((RegionItem)m_alRegions[4]).oItem;
			
				m_fWidth = MyUtility.Length(LineE);
				m_fShort = MyUtility.Length(LineA);
				// Height adds A's length to B's signed rise: A of length 30 and B from y 30 to y
				// 50 give 30 + 20 = 50, and a B drawn downward subtracts instead. Width comes from
				// E and Short from A.
				m_fHeight = MyUtility.Length(LineA) + (LineB.Y2 - LineB.Y1);
			}
		}
		#endregion
	}
	#endregion

	#region Octagon Class
	public class clsOctagon : IShape
	{
		private ArrayList m_alRegions;
		private EShapes m_eShape;

		// This class' variables
		private float m_fTop;
		private float m_fBase;
		private float m_fShort;
		private float m_fHeight;

		public clsOctagon(ArrayList alRegions)
		{
			m_eShape = EShapes.Octagon;
			m_alRegions = alRegions;
			Initialize();
		}

		#region IShape Members
		public EShapes Shape // Get only
		{
			get { return m_eShape; }
		}

		// Returns this class instance
		public object GetObject // Get only
		{
			get { return this; }
		}
		#endregion

		#region Class Members
		public float Top
		{
			get { return m_fTop; }
		}

		public float Base
		{
			get { return m_fBase; }
		}

		public float Short
		{
			get { return m_fShort; }
		}

		public float Height
		{
			get { return m_fHeight; }
		}
		#endregion

		#region Private Functions
		/// <summary>
		/// Needs at least eight items, and it is public, so it can be called again to recompute the
		/// values.
		/// </summary>
		public void Initialize()
		{
			RegionLine LineA = null;
			RegionLine LineB = null;
			RegionLine LineC = null;
			RegionLine LineD = null;
			RegionLine LineE = null;
			RegionLine LineF = null;
			RegionLine LineG = null;
			RegionLine LineH = null;

			if ((m_alRegions != null) && (m_alRegions.Count > 0))
			{
				LineA = (RegionLine)((RegionItem)m_alRegions[0]).oItem;
				LineB = (RegionLine)((RegionItem)m_alRegions[1]).oItem;
				LineC = (RegionLine)((RegionItem)m_alRegions[2]).oItem;
				LineD = (RegionLine)((RegionItem)m_alRegions[3]).oItem;
				LineE = (RegionLine)((RegionItem)m_alRegions[4]).oItem;
				LineF = (RegionLine)((RegionItem)m_alRegions[5]).oItem;
				LineG = (RegionLine)((RegionItem)m_alRegions[6]).oItem;
				LineH = (RegionLine)((RegionItem)m_alRegions[7]).oItem;
			
				m_fTop = MyUtility.Length(LineD);
				// Base sums the signed x-runs of G and A with H's length, and those two runs are
				// positive only when the lines run toward smaller x. For example, G from x 20 to
				// 10 gives 10, H of length 50, and A from x 80 to 70 gives 10, for a Base of 70.
				m_fBase = (LineG.X1 - LineG.X2) +
					(MyUtility.Length(LineH) + (LineA.X1 - LineA.X2));
				m_fShort = MyUtility.Length(LineF);
				// Height likewise sums the signed y-rises of A and C with B's length. For example,
				// A from y 0 to 10, B of length 40 and C from y 50 to 60 give a Height of 60. Top
				// is D's length and Short is F's.
				m_fHeight = (LineA.Y2 - LineA.Y1) +
					(MyUtility.Length(LineB) + (LineC.Y2 - LineC.Y1));
			}
		}
		#endregion
	}
	#endregion
}
