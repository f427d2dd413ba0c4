/*
 * Sent to a programming point with the user being edited; the handler can fill in a custom
 * user-management tab control and a tab title. The control is explicitly null at the start, and
 * TabTitle stays null until set.
 */
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using WeltaRia.WebCommon;

namespace WeltaRia.ProgrammingPoints
{
    public class FetchCustomUserManagementControlParams : BaseProgrammingPointParams
    {
        public UserDataMgt EditedUser { get; set; }
        public ICustomUserManagementTabControl CustomUserManagementControl { get; set; }
        public string TabTitle { get; set; }

        public FetchCustomUserManagementControlParams(clsApplicationObject appObject, UserDataMgt editedUser)
            : base(appObject)
        {
            EditedUser = editedUser;
            CustomUserManagementControl = null;
        }
    }
}
