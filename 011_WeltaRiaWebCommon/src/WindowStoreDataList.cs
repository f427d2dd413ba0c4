// WindowStoreDataList: missing from the first commit; written from its callers (055 IUserManagementDataAccess, 057).
using System.Collections.Generic;

namespace WeltaRia.WebCommon
{
    public class WindowStoreDataList : List<WindowStoreData>
    {
    }
}
