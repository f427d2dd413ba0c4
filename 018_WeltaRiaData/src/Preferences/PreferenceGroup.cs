using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A brand's questions and answers as preference headers (built by the data access for PK testing).
    /// </summary>
    public class PreferenceGroup
    {
        public int BrandID { get; set; }
        public string BackendName { get; set; }
        public string GroupName { get; set; }
        /// <summary>The security permission a user needs to see the group; empty for every user.</summary>
        public string Security { get; set; }
        public clsPrefHeaderList Headers { get; } = new clsPrefHeaderList();
    }
}
