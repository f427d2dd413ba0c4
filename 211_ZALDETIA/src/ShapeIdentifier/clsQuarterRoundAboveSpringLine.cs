/*
 * Reads a QuarterRoundAboveSpringLine region list at construction. Lines are gathered in list
 * order and the last arc is kept. The arc's start angle then decides which line gives Short and
 * which gives the height. The left- and right-facing subclasses reuse these values, and a null or
 * empty list leaves them at zero.
 */
using System.Collections;
using static DorroTo.RenderControl.Primes.DrawRegion;
namespace ZALDETIA.ShapeIdentifier
{
	public class clsQuarterRoundAboveSpringLine: IShape
	{
		ArrayList m_alRegions=null;
		EShapes m_eShape;
		float m_fRadius,m_fWidth,m_fHeight,m_fShort;

		public clsQuarterRoundAboveSpringLine(ArrayList alRegions)
		{
			m_eShape=EShapes.QuarterRoundAboveSpringLine;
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
		public float Short
		{
			get
			{
				return m_fShort;
			}
		}

		private void Initialize()
		{
			int nLine=0;
			bool bHasLeftFace=false;
			RegionArc arc=null;
			// There is room for three lines at most, so the list must contain no more than three.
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
					{
						arc=(RegionArc) reg_item.oItem;

						// The flag is set when CompareFloat on the arc's StartAngle and 180
						// returns 0. With several arcs, any one that matches sets it.
						if(ZALDETIA.CommonLibrary.Geometry.CompareFloat(arc.StartAngle,180)==0)
							bHasLeftFace=true;
					}
				}

				// Width always comes from line[2]. The flag only swaps the first two lines: the
				// left face takes Short from line[0] and height from line[1], and otherwise the
				// roles are reversed.
				if(bHasLeftFace)
				{
					m_fRadius = arc.Radius ; 
					m_fWidth = MyUtility.Length(line[2]) ;
					m_fShort= MyUtility.Length(line[0]) ;
					m_fHeight = MyUtility.Length(line[1]) ;
				}
				else
				{
					m_fRadius = arc.Radius ; 
					m_fWidth = MyUtility.Length(line[2]) ;
					m_fShort= MyUtility.Length(line[1]) ;
					m_fHeight = MyUtility.Length(line[0]) ;
				}
			}
		}

	}
}
