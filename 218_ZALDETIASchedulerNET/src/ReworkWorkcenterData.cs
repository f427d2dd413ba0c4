/*
 * Pairs a work center ID with the capacity it uses, and gives an ArrayList whose indexer casts
 * each element to ReworkWorkcenterData, so an element of another type fails with
 * InvalidCastException when read.
 */
using System.Collections;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// Summary description for ReworkWorkcenterData.
    /// </summary>
    public class ReworkWorkcenterData
    {
        public int WorkCenterID;
        public double UsedCapacity;

        public ReworkWorkcenterData()
        {
        }
    }

    public class ReworkWorkcenterDataList : ArrayList
    {
        public ReworkWorkcenterData this[int indexin]
        {
            get
            {
                return (ReworkWorkcenterData)(base[indexin]);
            }
            set
            {
                base[indexin] = value;
            }
        }

    }


}
