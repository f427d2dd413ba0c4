/*
 * A list of quote records holding an ID, number and error message; each record prints as its quote
 * number.
 */
using System.Collections.Generic;

namespace ZALDETIA.IDataAccess
{
    public class QuoteInfoList : List<QuoteInfo>
    {
    }

    public class QuoteInfo
    {
        public System.Guid QuoteID;
        public string QuoteNumber;
        public string ErrorMessage;

        public override string ToString()
        {
            return this.QuoteNumber;
        }
    }
}
