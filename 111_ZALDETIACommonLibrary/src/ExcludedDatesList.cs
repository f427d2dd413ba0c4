// ExcludedDatesList, used by IDataAccess.GetAllExcludedDates, 106 and 121.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ExcludedDatesList : List<ExcludedDates>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
