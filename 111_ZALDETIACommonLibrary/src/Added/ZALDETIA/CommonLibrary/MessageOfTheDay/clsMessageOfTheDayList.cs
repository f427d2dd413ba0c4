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
    }
}
