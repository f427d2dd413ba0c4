// clsMessageOfTheDayList, used by IDataAccess.GetAllMessageOfTheDay, 106, 072 and 121.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.MessageOfTheDay
{
    public class clsMessageOfTheDayList : List<clsMessageOfTheDay>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
        public byte[] GetBinarySerialization() { return WeltaRia.WebCommon.XmlPropertySerialization.GetBinarySerialization(this); }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
