// PresetDiscountEffectiveDateList, used by IDataAccess, 106 and 121.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class PresetDiscountEffectiveDateList : List<PresetDiscountEffectiveDate>
    {
        /// <summary>
        /// The bytes are handed to XmlPropertySerialization.LoadList, the loader PKVersionInfoList
        /// uses with an XML string.
        /// </summary>
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
    }
}
