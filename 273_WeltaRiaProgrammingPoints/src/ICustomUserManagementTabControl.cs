/*
 * Contract for a custom user-management tab. It has settable application, edited-user and tab-name
 * context, plus LoadData and Submit. The interface itself enforces no call order.
 */
using ZALDETIA.ApplicationObject;
using WeltaRia.WebCommon;

namespace WeltaRia.ProgrammingPoints
{
    public interface ICustomUserManagementTabControl
    {
        clsApplicationObject AppObject { get; set; }

        UserDataMgt EditedUser { get; set; }

        string TabName { get; set; }

        void Submit();

        void LoadData();
    }
}
