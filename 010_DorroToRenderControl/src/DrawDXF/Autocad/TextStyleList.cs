/*
 * ArrayList of TextStyle entries. Its indexer casts on read, so a non-TextStyle element read
 * through it throws InvalidCastException.
 */
using System.Collections; 
	
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class TextStyleList : ArrayList	
    {
        public new TextStyle this[int indexin]
        {
            get { return (TextStyle)base[indexin]; }
            set { base[indexin] = value; }
        }

        public TextStyleList() : base()
        {
        }
    }
}
