/*
 * ArrayList of DimensionStyle entries. Its indexer casts on read, so an element of another type
 * read through it throws InvalidCastException.
 */
using System.Collections;
			
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class DimensionStyleList : ArrayList	
    {
        public new DimensionStyle this[int indexin]
        {
            get { return (DimensionStyle)base[indexin]; }
            set { base[indexin] = value; }
        }

        public DimensionStyleList() : base()
        { }

    }
}
