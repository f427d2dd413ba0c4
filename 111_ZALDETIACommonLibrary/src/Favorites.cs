// Favorites, used by IDataAccess.GetAllUserFavorites, 106 and 072.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class Favorites : List<Favorite>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }

        public string GetSerialization()
        {
            return WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(new List<Favorite>(this));
        }
    }
}
