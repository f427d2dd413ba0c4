using System;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// Name is never set here, so ToString returns null until a loader fills it.
    /// </summary>
    public class Department
    {
        //Members
        public int ID;
        public int BranchID;
        public string Name;

        /// <summary>
        /// To String of Department is the department name.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }
    }
}
