// clsUserList: missing from the first commit; written from its callers (106's AddUsersForContactSync).
using System.Collections.Generic;

namespace ZALDETIA.User
{
    public class clsUserList : List<clsUser>
    {
    }
}
