/*
 * Holds AClusterLayer items in a ZALDETIAArrayList and adds an int indexer that casts each entry
 * to AClusterLayer on read.
 */
using System.Collections;

namespace WeltaRia
{
	/// <summary>
	/// Summary description for ClusterLayerList.
	/// </summary>
	public class ClusterLayerList : ZALDETIA.CommonLibrary.ZALDETIAArrayList
	{
        public ClusterLayerList()
        {}

        public ClusterLayerList(int capacity) : base(capacity)
        {}

        public ClusterLayerList(System.Collections.ICollection collection) : base(collection)
        {}

        /// <summary>
        /// Reading an entry that is not an AClusterLayer throws InvalidCastException.
        /// </summary>
        public AClusterLayer this[int indexin]
        {
            get{ return (AClusterLayer)base[indexin]; }
            set{ base[indexin] = value; }
        }	
	}
}
