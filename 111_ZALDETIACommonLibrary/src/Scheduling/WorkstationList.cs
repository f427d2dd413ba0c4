/*
 * WorkstationList.CloneMe builds a new list of per-item CloneMe copies, so items are new objects
 * that still share their Machines lists.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class WorkstationList : List<Workstation>
    {
        public WorkstationList CloneMe()
        {
            WorkstationList newWcList = new WorkstationList();

            foreach (Workstation ws in this)
            {
                newWcList.Add( ws.CloneMe() );
            }

            return newWcList;
        }

    }
}
