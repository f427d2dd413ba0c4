/*
 * Plain carrier for one assembly's rework, holding the assembly, work order, old and new sequence
 * IDs, a reuse flag and two AssemblyStatus values, plus a list with a typed indexer.
 */
using System.Collections;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// Summary description for ReworkAssembly.
    /// </summary>
    public class ReworkAssemblyData
    {
        public string AssemblyID;
        public string OldAssemblySeqID;
        public string NewAssemblySeqID;
        /// <summary>
        /// Explicitly false; the other fields start as null or as the enum's zero value.
        /// </summary>
        public bool ReusePart=false;
        public AssemblyStatus Status;
        public AssemblyStatus MaximumStatusInSchedule;
        public string WorkorderID;

        public ReworkAssemblyData()
        {
        }
    }

    public class ReworkAssemblyDataList : ArrayList
    {
        public ReworkAssemblyData this[int indexin]
        {
            get
            {
                return (ReworkAssemblyData)(base[indexin]);
            }
            set
            {
                base[indexin] = value;
            }
        }

    }
}
