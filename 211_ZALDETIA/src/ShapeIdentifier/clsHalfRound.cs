/*
 * Measures a half-round from its region list during construction. The loop keeps the last line and
 * the last arc it finds. Radius and height then come from the arc, and width comes from the line.
 * A null or empty list leaves all three at zero.
 */
using System.Collections;
using static DorroTo.RenderControl.Primes.DrawRegion;

namespace ZALDETIA.ShapeIdentifier
{
	public class clsHalfRound : IShape
	{
		ArrayList m_alRegions=null;
		EShapes m_eShape;
		float m_fRadius,m_fHeight,m_fWidth;

		public clsHalfRound(ArrayList alRegions)
		{
			m_eShape=EShapes.HalfRound;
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

		public float Radius
		{
			get
			{
				return m_fRadius;
			}
		}
		public float Height
		{
			get
			{
				return m_fHeight;
			}
		}
		public float Width
		{
			get
			{
				return m_fWidth;
			}
		}
		private void Initialize()
		{
			RegionLine line=null;
			RegionArc arc=null;
			if(m_alRegions!=null && m_alRegions.Count>0)
			{
				for(int i=0;i<m_alRegions.Count;i++)
				{
					RegionItem reg_item=(RegionItem)m_alRegions[i];

					if(reg_item.eType==RegionType.Line)
						line=(RegionLine)reg_item.oItem;
					else if(reg_item.eType==RegionType.Arc)
						arc=(RegionArc)reg_item.oItem;
				}
																				
				// The list must hold both a line and an arc, or arc or line is still null here and
				// the access fails.
				m_fRadius = arc.Radius ; 
				m_fHeight = arc.rect.Height;
				m_fWidth = MyUtility.Length(line);
			}
		}
	}
}
