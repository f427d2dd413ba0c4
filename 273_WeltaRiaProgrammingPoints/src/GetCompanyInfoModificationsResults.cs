/*
 * Results holding per-key maximum-length overrides, with string keys and int lengths. The
 * constructor starts an empty dictionary, so callers may add entries at once.
 */
using System.Collections.Generic;

namespace WeltaRia.ProgrammingPoints
{
    public class GetCompanyInfoModificationsResults
    {
        public GetCompanyInfoModificationsResults()
        {
            // Uses the default comparer, so keys match case-sensitively.
            MaxLengthOverrides = new Dictionary<string, int>();
        }

        public Dictionary<string, int> MaxLengthOverrides { get; set; }
    }
}
