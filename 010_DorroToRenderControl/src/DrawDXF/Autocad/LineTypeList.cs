/*
 * ArrayList of LineType entries. Its indexer casts on read, so a non-LineType element read through
 * it throws InvalidCastException.
 */
using System.Collections; 
	
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class LineTypeList : ArrayList	
    {
        public new LineType this[int indexin]
        {
            get { return (LineType)base[indexin]; }
            set { base[indexin] = value; }
        }

        public LineTypeList() : base()
        {
        }
    }
}
