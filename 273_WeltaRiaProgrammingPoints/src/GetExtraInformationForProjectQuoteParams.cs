using System;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// program point to get extra information 
    /// </summary>
    public class GetExtraInformationForProjectQuoteParams : BaseProgrammingPointParams
    {
        /// <summary>
        /// Only QuoteID identifies the quote; it is Guid.Empty until set.
        /// </summary>
        public GetExtraInformationForProjectQuoteParams(clsApplicationObject appObject) : base(appObject) { }

        public Guid QuoteID { get; set; }
    }
}
