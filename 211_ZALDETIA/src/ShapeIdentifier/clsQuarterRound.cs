/*
 * Measures a quarter-round region list during construction. Lines are gathered in list order and
 * the last arc is kept, then radius, width and height are filled in. Subclasses override Shape and
 * GetObject and reuse these dimensions. A null or empty list leaves them at zero.
 */
using System.Collections;
using static DorroTo.RenderControl.Primes.DrawRegion;

namespace ZALDETIA.ShapeIdentifier
{
	public class clsQuarterRound : IShape
	{
		ArrayList m_alRegions=null;
		EShapes m_eShape;
		float m_fRadius;
		float m_fWidth,m_fHeight;

		public clsQuarterRound(ArrayList alRegions)
		{
			m_eShape=EShapes.QuaterRound;
			m_alRegions=alRegions;

			Initialize();
		}
		#region IShape Members

		public virtual EShapes Shape
		{
			get
			{
				return m_eShape;
			}
		}

		public virtual object GetObject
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
			bool bHasLeftFace=false;
			RegionArc arc=null;
			// There is room for two lines only, so the list must hold no more than two. It also
			// needs an arc, or arc stays null below.
			RegionLine[] line=new RegionLine[2];

			if(m_alRegions!=null && m_alRegions.Count>0)
			{
				//2 lines 1 arc
			
				for(int i=0;i<m_alRegions.Count;i++)
				{
					RegionItem reg_item=(RegionItem)m_alRegions[i];

					if(reg_item.eType==RegionType.Line)
						line[nLine++]=(RegionLine)reg_item.oItem;
					else if(reg_item.eType==RegionType.Arc)
						{
						arc=(RegionArc) reg_item.oItem;
						// An arc at index 0 marks the left face. Both branches below then read
						// line[1] as width and line[0] as height.
						if(i==0)
							bHasLeftFace=true;
					}
				}

				if(bHasLeftFace)
				{
					m_fRadius = arc.Radius ; 
					m_fWidth = MyUtility.Length(line[1]) ;
					m_fHeight = MyUtility.Length(line[0]) ;
				}
				else
				{
					m_fRadius = arc.Radius ; 
					m_fWidth = MyUtility.Length(line[1]) ;
					m_fHeight = MyUtility.Length(line[0]) ;
				}
			}
		}
	}
}
