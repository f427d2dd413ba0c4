/*
 * ArrayList of ViewPort whose indexer casts each element, so a non-ViewPort element throws
 * InvalidCastException.
 */
using System.Collections;

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
	/// <summary>
	/// Summary description for ViewPortList.
	/// </summary>
	public class ViewPortList : ArrayList
	{
		public new ViewPort this[int indexin]
		{
			get{return (ViewPort)base[indexin];}
			set{base[indexin]=value;}
		}
		public ViewPortList()
		{
		}
	}
}
