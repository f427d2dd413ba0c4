/*
 * ArrayList of BlockRecord entries. Its indexer casts on read, so reading an element of any other
 * type through it throws InvalidCastException.
 */
using System.Collections;

namespace DorroTo.RenderControl.DrawDXF.Autocad
{
    public class BlockRecordList : ArrayList
    {
        public new BlockRecord this[int indexin]
        {
            get { return (BlockRecord)base[indexin]; }
            set { base[indexin] = value; }
        }

        public BlockRecordList() : base()
        {
        }
    }
}
