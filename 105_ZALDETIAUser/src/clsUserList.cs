// clsUserList, used by 106's AddUsersForContactSync.
using System.Collections.Generic;

namespace ZALDETIA.User
{
    public class clsUserList : List<clsUser>
    {
        /// <summary>
        /// Replaces the list's contents. The bytes are read as UTF-8 text and deserialized as a
        /// list of users; a null result leaves the list empty.
        /// </summary>
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<clsUser> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<clsUser>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
