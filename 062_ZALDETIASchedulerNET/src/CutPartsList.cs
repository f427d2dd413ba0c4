/*
 * A list of CutPart items whose CloneMe builds a new list holding each item's own CloneMe result,
 * in the same order.
 */
using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    public class CutPartsList : List<CutPart>
    {
        public CutPartsList CloneMe()
        {
            CutPartsList clone = new CutPartsList();
            CutPart        clonePiece;

            foreach(CutPart Piece in this)
            {
                clonePiece = Piece.CloneMe();

                clone.Add(clonePiece);
            }

            return clone;
        }
    }
}
