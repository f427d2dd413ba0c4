/*
 * Holds a named dimension with display and backend names, plus a list of answers with the same two
 * names that starts empty rather than null.
 */
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class CustomDimension
    {
        public string DisplayName { set; get; }
        public string BackendName { set; get; }
        public IEnumerable<CustomDimensionAsnswer> Answers = new CustomDimensionAsnswer[] { };
    }

    public class CustomDimensionAsnswer
    {
        public string DisplayName { set; get; }
        public string BackendName { set; get; }
    }
}
