/*
 * Gives a programming point the user being copied, the custom user-management tab control and the
 * new user's ID. All three come from constructor arguments and stay writable afterwards.
 */
using System;
using ZALDETIA.ApplicationObject;
using WeltaRia.WebCommon;

namespace WeltaRia.ProgrammingPoints
{
    public class CopyCustomUserManagementControlParams : BaseProgrammingPointParams
    {
        public UserDataMgt UserToCopy { get; set; }
        public ICustomUserManagementTabControl CustomUserManagementControl { get; set; }
        public Guid NewUserID { get; set; }

        public CopyCustomUserManagementControlParams(clsApplicationObject appObject, UserDataMgt userToCopy, ICustomUserManagementTabControl customUserManagementControl, Guid newUserID)
            : base(appObject)
        {
            UserToCopy = userToCopy;
            CustomUserManagementControl = customUserManagementControl;
            NewUserID = newUserID;
        }
    }
}
