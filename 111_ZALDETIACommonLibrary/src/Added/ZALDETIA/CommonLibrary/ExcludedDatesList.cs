// ExcludedDatesList: missing from the first commit; written from its callers (IDataAccess.GetAllExcludedDates, 106, 121).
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
            Clear();
            List<ExcludedDates> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<List<ExcludedDates>>(xml);
            if (items != null)
                AddRange(items);
        }
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<ExcludedDates> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<ExcludedDates>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
