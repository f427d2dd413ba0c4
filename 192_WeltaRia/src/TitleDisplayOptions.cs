using System;

namespace WeltaRia
{
    [Flags]
    public enum TitleDisplayOptions
    {
        /// <summary>
        /// -1 has every bit set, so All also includes flags added later.
        /// </summary>
        All = -1,
        NotSet = 0,
        //These flags can be combined to indicate what data should appear in the Paradigm Title bar.
        QuoteNumber = 1,
        QuoteName = 2,
        ClientName = 4,
        ClientIntegrationID = 8,
        CustomerSystemUser = 16,
    }
}
