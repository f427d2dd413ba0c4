// PostalCodeList: missing from the first commit; written from its callers (106's PostalCodeSearch).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class PostalCodeList : List<PostalCode>
    {
    }
}
