// PostalCodeList, used by 106's PostalCodeSearch.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class PostalCodeList : List<PostalCode>
    {
    }
}
