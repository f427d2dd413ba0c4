/*
 * Turns the result of clsShapeIdentifier into a clsObrazoShape record. IdentifyShape passes the
 * ArrayList of primitives to the identifier, switches on the reported EShapes value, casts
 * GetObject to the matching measuring class, and copies its measurements into lettered dimension
 * slots along with a fixed shape number. clsObrazoShape is a plain holder of a kind, a number and
 * eight float values, all starting at -1, so any slot a case does not write keeps -1. The
 * converter keeps no state between calls; each call builds a fresh identifier and a fresh result.
 */
using System.Collections;
using System.Drawing;

using ZALDETIA.ShapeIdentifier;

namespace ZALDETIA.ObrazoShapeIdentifier
{
	public class clsObrazoShapeConverter
	{
		public clsObrazoShapeConverter()
		{
		}

		/// <summary>
		/// Returns a new object on every call, never null. An EShapes value with no case here, such
		/// as Parallelogram, Trapezoid, ClippedTrapezoid or RightTriangle, skips the whole switch
		/// and comes back with the constructor defaults: AutoCAD_DXF, ShapeNumber -1 and every
		/// dimension -1. The Other case differs from that because it sets ShapeNumber to 100.
		/// </summary>
		public clsObrazoShape IdentifyShape(ArrayList alPrimes)
		{
			clsObrazoShape _clsObrazoShape = new clsObrazoShape();
			clsShapeIdentifier _clsShapeIdentifier = new clsShapeIdentifier();

			// The reported Shape picks the case, and each case then casts GetObject to one
			// concrete class, so an object of another class throws InvalidCastException. The
			// facing subclasses in the identifier override Shape, so a left-facing trapezoid
			// reports LeftFacingTrapezoid rather than the Trapezoid of its base class.
			IShape clsShape = _clsShapeIdentifier.IdentifyShape(alPrimes);

			switch (clsShape.Shape)
			{
				// Other carries no measurements, so only the kind and the number 100 are set, and
				// every dimension slot stays at -1.
				case(EShapes.Other):
					_clsObrazoShape.ObrazoShape = EObrazoShapes.AutoCAD_DXF;
					_clsObrazoShape.ShapeNumber = 100;
					break;
				// Height goes to L and Width to B; for example, a rectangle with Width 40 and
				// Height 60 gives L 60 and B 40.
				case(EShapes.Rectangle):
					clsRectangle _clsRectangle = (clsRectangle)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.Rectangle;
					_clsObrazoShape.ShapeNumber = 0;
					_clsObrazoShape.LDimension = _clsRectangle.Height;
					_clsObrazoShape.BDimension = _clsRectangle.Width;
					break;
				// Here Height goes to L and Short to R. The left-facing case below swaps those
				// two, while B and T take Base and Top in both.
				case(EShapes.RightFacingClippedTrapezoid):
					clsRightFacingClippedTrapezoid _clf = (clsRightFacingClippedTrapezoid)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.RightFacingClippedTrapezoid;
					_clsObrazoShape.ShapeNumber = 1;
					_clsObrazoShape.LDimension = _clf.Height;
					_clsObrazoShape.RDimension = _clf.Short;
					_clsObrazoShape.BDimension = _clf.Base;
					_clsObrazoShape.TDimension = _clf.Top;
					break;
				case(EShapes.LeftFacingClippedTrapezoid):
					clsLeftFacingClippedTrapezoid _cff = (clsLeftFacingClippedTrapezoid)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.LeftFacingClippedTrapezoid;
					_clsObrazoShape.ShapeNumber = 2;
					_clsObrazoShape.LDimension = _cff.Short;
					_clsObrazoShape.RDimension = _cff.Height;
					_clsObrazoShape.BDimension = _cff.Base;
					_clsObrazoShape.TDimension = _cff.Top;
					break;
				// The case order differs from the numbers: LeftFacingTrapezoid gets 4 and the next
				// case, RightFacingTrapezoid, gets 3. Only B, L and R are written, so T stays -1.
				case(EShapes.LeftFacingTrapezoid):
					clsLeftFacingTrapezoid _tlf = (clsLeftFacingTrapezoid)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.LeftFacingTrapezoid;
					_clsObrazoShape.ShapeNumber = 4;
					_clsObrazoShape.LDimension = _tlf.Short;
					_clsObrazoShape.RDimension = _tlf.Height;
					_clsObrazoShape.BDimension = _tlf.Width;
					break;
				case(EShapes.RightFacingTrapezoid):
					clsRightFacingTrapezoid _trf = (clsRightFacingTrapezoid)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.RightFacingTrapezoid;
					_clsObrazoShape.ShapeNumber = 3;
					_clsObrazoShape.LDimension = _trf.Height;
					_clsObrazoShape.RDimension = _trf.Short;
					_clsObrazoShape.BDimension = _trf.Width;
					break;
				// Both right-triangle cases write only L and B, from Height and Base, and differ
				// only in kind and number.
				case(EShapes.RightFacingRightTriangle):
					clsRightFacingRightTriangle _rff = (clsRightFacingRightTriangle)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.RightFacingRightTriangle;
					_clsObrazoShape.ShapeNumber = 5;
					_clsObrazoShape.LDimension = _rff.Height;
					_clsObrazoShape.BDimension = _rff.Base;
					break;
				case(EShapes.LeftFacingRightTriangle):
					clsLeftFacingRightTriangle _lrf = (clsLeftFacingRightTriangle)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.LeftFacingRightTriangle;
					_clsObrazoShape.ShapeNumber = 6;
					_clsObrazoShape.LDimension = _lrf.Height;
					_clsObrazoShape.BDimension = _lrf.Base;
					break;
				case(EShapes.IsoscelesTriangle):
					clsIsoscelesTriangle _iso = (clsIsoscelesTriangle)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.IsoscelesTriangle;
					_clsObrazoShape.ShapeNumber = 7;
					_clsObrazoShape.LDimension = _iso.Height;
					_clsObrazoShape.BDimension = _iso.Base;
					break;
				case(EShapes.SingleTriangleTop):
					clsSingleTriangleTop _stt = (clsSingleTriangleTop)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.SingleTriangleTop;
					_clsObrazoShape.ShapeNumber = 15;
					_clsObrazoShape.LDimension = _stt.Height;
					_clsObrazoShape.RDimension = _stt.Short;
					_clsObrazoShape.BDimension = _stt.Width;
					break;
				// Octagon is one of the few cases that fills four slots: T from Top, L from
				// Height, R from Short and B from Base.
				case(EShapes.Octagon):
					clsOctagon _oct = (clsOctagon)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.Octagon;
					_clsObrazoShape.ShapeNumber = 25;
					_clsObrazoShape.TDimension = _oct.Top;
					_clsObrazoShape.LDimension = _oct.Height;
					_clsObrazoShape.RDimension = _oct.Short;
					_clsObrazoShape.BDimension = _oct.Base;
					break;
				// A full circle writes only B, taken from Diameter.
				case(EShapes.FullCircle):
					clsFullCircle _fc = (clsFullCircle)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.FullCircle;
					_clsObrazoShape.ShapeNumber = 51;
					_clsObrazoShape.BDimension = _fc.Diameter;
					break;
				// The two quarter-round cases store Radius in T. Further down, the
				// above-spring-line quarter rounds put Radius in S, and the half round above
				// spring line puts it in R.
				case(EShapes.RightFacingQuarterRound):
					clsRightFacingQuarterRound _rfqr = (clsRightFacingQuarterRound)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.RightFacingQuarterRound;
					_clsObrazoShape.ShapeNumber = 66;
					_clsObrazoShape.BDimension = _rfqr.Width;
					_clsObrazoShape.LDimension = _rfqr.Height;
					_clsObrazoShape.TDimension = _rfqr.Radius;
					break;
				case(EShapes.LeftFacingQuarterRound):
					clsLeftFacingQuarterRound _lfqr = (clsLeftFacingQuarterRound)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.LeftFacingQuarterRound;
					_clsObrazoShape.ShapeNumber = 67;
					_clsObrazoShape.BDimension = _lfqr.Width;
					_clsObrazoShape.LDimension = _lfqr.Height;
					_clsObrazoShape.TDimension = _lfqr.Radius;
					break;
				case(EShapes.HalfRound):
					clsHalfRound _hr = (clsHalfRound)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.HalfRound;
					_clsObrazoShape.ShapeNumber = 76;
					_clsObrazoShape.LDimension = _hr.Height;
					_clsObrazoShape.BDimension = _hr.Width;
					break;
				case(EShapes.HalfRoundAboveSpringLine):
					clsHalfRoundAboveSpringLine _hras = (clsHalfRoundAboveSpringLine)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.HalfRoundAboveSpringLine;
					_clsObrazoShape.ShapeNumber = 60;
					_clsObrazoShape.LDimension = _hras.Height;
					_clsObrazoShape.RDimension = _hras.Radius;
					_clsObrazoShape.BDimension = _hras.Width;
					break;
				case(EShapes.RightFacingQuarterRoundAboveSpringLine):
					clsRightFacingQuarterRoundAboveSpringLine _rfqras = (clsRightFacingQuarterRoundAboveSpringLine)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.RightFacingQuarterRoundAboveSpringLine;
					_clsObrazoShape.ShapeNumber = 70;
					_clsObrazoShape.LDimension = _rfqras.Height;
					_clsObrazoShape.RDimension = _rfqras.Short;
					_clsObrazoShape.SDimension = _rfqras.Radius;
					_clsObrazoShape.BDimension = _rfqras.Width;
					break;
				// Mirrors the right-facing case above: Short moves to L and Height to R, while S
				// and B are the same.
				case(EShapes.LeftFacingQuarterRoundAboveSpringLine):
					clsLeftFacingQuarterRoundAboveSpringLine _lfqras = (clsLeftFacingQuarterRoundAboveSpringLine)clsShape.GetObject;
					_clsObrazoShape.ObrazoShape = EObrazoShapes.LeftFacingQuarterRoundAboveSpringLine;
					_clsObrazoShape.ShapeNumber = 71;
					_clsObrazoShape.LDimension = _lfqras.Short;
					_clsObrazoShape.RDimension = _lfqras.Height;
					_clsObrazoShape.SDimension = _lfqras.Radius;
					_clsObrazoShape.BDimension = _lfqras.Width;
					break;
			}

			return _clsObrazoShape ;
		}
	}

	#region ObrazoShape Class
	/// <summary>
	/// A mutable record whose fields all have public getters and setters. Nothing checks the
	/// values, so a caller can store any number, including negatives.
	/// </summary>
	public class clsObrazoShape
	{
		private EObrazoShapes m_eObrazoShape;
		private int m_nShapeNumber;
		private float m_fHorizontalDimension;
		private float m_fVerticalDimension;
		
		// Dimensions
		private float m_fBDimension;
		private float m_fLDimension;
		private float m_fRDimension;
		private float m_fTDimension;
		private float m_fSDimension;
		private float m_fUDimension;

		/// <summary>
		/// Every float and ShapeNumber start at -1, so a slot that was never written can be told
		/// apart from a measured zero. The kind starts as AutoCAD_DXF, which is the same kind the
		/// Other case sets.
		/// </summary>
		public clsObrazoShape()
		{
			m_eObrazoShape = EObrazoShapes.AutoCAD_DXF;
			m_nShapeNumber = -1;
			m_fBDimension = -1.0F;
			m_fLDimension = -1.0F;
			m_fRDimension = -1.0F;
			m_fTDimension = -1.0F;
			m_fSDimension = -1.0F;
			m_fUDimension = -1.0F;
			m_fVerticalDimension = -1.0F;
			m_fHorizontalDimension = -1.0F;
		}

		public EObrazoShapes ObrazoShape
		{
			get { return m_eObrazoShape; }
			set { m_eObrazoShape = value; }
		}

		public int ShapeNumber
		{
			get { return m_nShapeNumber; }
			set { m_nShapeNumber = value; }
		}

		public float HorizontalDimension
		{
			get { return m_fHorizontalDimension; }
			set { m_fHorizontalDimension = value; }
		}

		public float VerticalDimension
		{
			get { return m_fVerticalDimension; }
			set { m_fVerticalDimension = value; }
		}

		public float BDimension
		{
			get { return m_fBDimension; }
			set { m_fBDimension = value; }
		}

		public float LDimension
		{
			get { return m_fLDimension; }
			set { m_fLDimension = value; }
		}

		public float RDimension
		{
			get { return m_fRDimension; }
			set { m_fRDimension = value; }
		}

		public float TDimension
		{
			get { return m_fTDimension; }
			set { m_fTDimension = value; }
		}

		public float SDimension
		{
			get { return m_fSDimension; }
			set { m_fSDimension = value; }
		}

		public float UDimension
		{
			get { return m_fUDimension; }
			set { m_fUDimension = value; }
		}
	}
	#endregion
}
