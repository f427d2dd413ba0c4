// FENMEROCultureInfo: a culture with whether it is a parent culture and the LCID of its parent (106 reads and writes
// the installed languages, 029 lists them).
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
