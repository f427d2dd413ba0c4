using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// The packaging types a work order can be shipped in. Used by 104's packaging type form, through
    /// BaseDataAccess.GetAllPackagingType.
    /// </summary>
    public class PackagingList : List<Packaging>
    {
    }
}
