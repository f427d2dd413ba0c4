/*
 * ArrayList of Layer entries. Its indexer casts on read, so a non-Layer element read through it
 * throws InvalidCastException.
 */
using System.Collections; 
	
namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class LayerList : ArrayList
    {
        public new Layer this[int indexin]
        {
            get { return (Layer)base[indexin]; }
            set { base[indexin] = value; }
        }

        public LayerList() : base()
        {
        }
    }
}
