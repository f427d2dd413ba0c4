// FENMEROCultureInfo: missing from the first commit; written from its callers (106 reads and writes the installed
// languages, 029 lists them): a culture with whether it is a parent culture and the LCID of its parent.
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public class FENMEROCultureInfo : CultureInfo
    {
        public FENMEROCultureInfo(int lcid) : this(lcid, false, null) { }

        public FENMEROCultureInfo(int lcid, bool isParent, int? parentId) : base(lcid)
        {
            IsParent = isParent;
            ParentId = parentId;
        }

        public bool IsParent { get; }
        public int? ParentId { get; }
    }
}
