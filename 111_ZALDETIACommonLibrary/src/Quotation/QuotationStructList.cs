/*
 * ArrayList whose hiding indexer returns and stores QuotationStruct items, casting each element on
 * read.
 */
using System.Collections;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class QuotationStructList : ArrayList
    {
        public new QuotationStruct this[int indexin]
        {
            get { return (QuotationStruct)base[indexin]; }
            set { base[indexin] = value; }
        }
    }
}
