/*
 * Holds AClusterPiece items, such as those in AClusterLayer.Pieces, and adds an int indexer that
 * casts each entry on read.
 */
using System.Collections;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for ClusterPieceList.
	/// </summary>
	public class ClusterPieceList : ZALDETIA.CommonLibrary.ZALDETIAArrayList
	{
        public ClusterPieceList()
        {}

        public ClusterPieceList(int capacity) : base(capacity)
        {}

        public ClusterPieceList(System.Collections.ICollection collection) : base(collection)
        {}

        #region Instance Properties

        /// <summary>
        /// Reading an entry that is not an AClusterPiece throws InvalidCastException, and a null
        /// entry reads as null.
        /// </summary>
        public AClusterPiece this[int indexin]
        {
            get{ return (AClusterPiece)base[indexin]; }
            set{ base[indexin] = value; }
        }	

        #endregion
    }
}
