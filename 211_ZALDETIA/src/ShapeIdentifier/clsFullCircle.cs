/*
 * Reads a full-circle region list once at construction and takes the diameter from the first
 * region's arc. Through IShape it reports FullCircle and the object itself.
 */
using System.Collections;
using static DorroTo.RenderControl.Primes.DrawRegion;

namespace ZALDETIA.ShapeIdentifier
{
	public class clsFullCircle : IShape
	{
		ArrayList m_alRegions=null;
		EShapes m_eShape;
		float m_fDiameter;

		public clsFullCircle(ArrayList alRegions)
		{
			m_eShape=EShapes.FullCircle;
			m_alRegions=alRegions;

			Initialize();
		}

		#region IShape Members

		public EShapes Shape
		{
			get
			{
				return m_eShape;
			}
		}

		public object GetObject
		{
			get
			{
				return this;
			}
		}

		#endregion

		public float Diameter
		{
			get
			{
				return m_fDiameter;
			}
		}
		private void Initialize()
		{
			RegionArc arc=null;

			if(m_alRegions!=null && m_alRegions.Count>0)
			{
				// The first entry must be a RegionItem whose oItem is a RegionArc, or a cast
				// throws. A radius of 1.5 gives a diameter of 3.0.
				arc = (RegionArc)((RegionItem)m_alRegions[0]).oItem;

				m_fDiameter = arc.Radius * 2.0f;
			}
		}
    
	}
}
