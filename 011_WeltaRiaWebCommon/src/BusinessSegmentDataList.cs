// BusinessSegmentDataList, used by 055 IUserManagementDataAccess and 057.
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
    public class BusinessSegmentDataList : List<BusinessSegmentData>
    {
    }
}
