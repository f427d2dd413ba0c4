// TaxArea: a tax area code, used by 123 baseMainControl.TaxAreaCodeList, which finds one by ID or by name.
using System;

namespace ZALDETIA.CommonLibrary
{
    [Serializable]
    public class TaxArea
    {
        public Guid ID { get; set; }
        public string Name { get; set; }
    }
}
