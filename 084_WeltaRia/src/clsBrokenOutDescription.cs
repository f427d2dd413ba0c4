using System.Collections.Generic;
using ZALDETIA.CommonLibrary.NameValue;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One block of a line's broken-out description: a header, a title and a tag, then its
    /// name/value pairs (kept on the line item as DescriptionXML; see clsBrokenOutDescriptionHelper).
    /// </summary>
    public class clsBrokenOutDescription
    {
        public clsBrokenOutDescription()
        {
            NameValueList = new List<clsNameValue>();
        }

        public string Header { get; set; }
        public string Title { get; set; }
        public string Tag { get; set; }
        public List<clsNameValue> NameValueList { get; set; }
    }
}
