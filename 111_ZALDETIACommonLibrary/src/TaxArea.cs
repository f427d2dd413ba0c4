// TaxArea: missing from the first commit; written from its caller (123 baseMainControl.TaxAreaCodeList, which finds one
// by ID or by name). A tax area code.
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
