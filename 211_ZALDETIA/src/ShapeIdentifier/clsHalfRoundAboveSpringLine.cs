/*
 * Measures a HalfRoundAboveSpringLine region list during construction. Lines are collected in list
 * order and the last arc is kept. Radius, width, Short and height are then filled from them, each
 * line giving one fixed dimension. A null or empty list leaves every value at zero.
 */
using System.Collections;
using static DorroTo.RenderControl.Primes.DrawRegion;

namespace ZALDETIA.ShapeIdentifier
{
	public class clsHalfRoundAboveSpringLine: IShape
	{
		ArrayList m_alRegions=null;
		EShapes m_eShape;
		float m_fRadius,m_fWidth,m_fShort,m_fHeight;

		public clsHalfRoundAboveSpringLine(ArrayList alRegions)
		{
			m_eShape=EShapes.HalfRoundAboveSpringLine;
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
		public float Width
		{
			get
			{
				return m_fWidth;
			}
		}
		public float Short
		{
			get
			{
				return m_fShort;
			}
		}
		public float Height
		{
			get
			{
				return m_fHeight;
			}
		}
		private void Initialize()
		{
			int nLine=0;
			RegionArc arc=null;
			// There is room for three lines only, so the list must contain no more than three.
			RegionLine[] line=new RegionLine[3];
			if(m_alRegions!=null && m_alRegions.Count>0)
			{
				//3 lines 1 arc
			
				for(int i=0;i<m_alRegions.Count;i++)
				{
					RegionItem reg_item=(RegionItem)m_alRegions[i];

					if(reg_item.eType==RegionType.Line)
						line[nLine++]=(RegionLine)reg_item.oItem;
					else if(reg_item.eType==RegionType.Arc)
						arc=(RegionArc) reg_item.oItem;
				}

				m_fRadius = arc.Radius ; 
				m_fWidth = MyUtility.Length(line[2]) ;
				m_fShort = MyUtility.Length(line[1]) ;
				// Height adds the first line's length to the height of the arc's rect, so 2 plus
				// 1.5 gives 3.5.
				m_fHeight = MyUtility.Length(line[0]) + arc.rect.Height ;
			}
		}
	}
}
