// PresetDiscountEffectiveDateList: missing from the first commit; written from its callers (IDataAccess, 106, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class PresetDiscountEffectiveDateList : List<PresetDiscountEffectiveDate>
    {
        public void LoadBinarySerialization(byte[] data) { Clear(); System.Collections.Generic.List<PresetDiscountEffectiveDate> items = WeltaRia.WebCommon.XmlPropertySerialization.LoadSerialization<System.Collections.Generic.List<PresetDiscountEffectiveDate>>(System.Text.Encoding.UTF8.GetString(data)); if (items != null) AddRange(items); }
    }
}
