// clsMessageOfTheDayList: missing from the first commit; written from its callers (IDataAccess.GetAllMessageOfTheDay, 106, 072, 121).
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
            Clear();
            List<clsMessageOfTheDay> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<List<clsMessageOfTheDay>>(xml);
            if (items != null)
                AddRange(items);
        }
        public byte[] GetBinarySerialization() { return System.Text.Encoding.UTF8.GetBytes(WeltaRia.WebCommon.XmlPropertySerialization.GetSerialization(this)); }
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<clsMessageOfTheDay> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<clsMessageOfTheDay>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
