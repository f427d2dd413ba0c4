/*
 * Keeps every dimension clsQuarterRound measures and only reports RightFacingQuarterRound as its
 * shape. The base constructor, and its Initialize, runs before m_eShape is set here.
 */
using System.Collections;
using static DorroTo.RenderControl.Primes.DrawRegion;

namespace ZALDETIA.ShapeIdentifier
{
	public class clsRightFacingQuarterRound : clsQuarterRound
	{
		EShapes m_eShape;
		public clsRightFacingQuarterRound(ArrayList alRegions) :base(alRegions)
		{
			m_eShape=EShapes.RightFacingQuarterRound;
		}

		#region IShape Members

		public override EShapes Shape
		{
			get
			{
				return m_eShape;
			}
		}

		public override object GetObject
		{
			get
			{
				return this;
			}
		}
		#endregion

	}
}
