/*
 * Result holder for a quote copy. UseLatestPK is nullable, so it can stay unset rather than
 * defaulting to false.
 */
using System;

namespace WeltaRia.ProgrammingPoints
{
    public class DuringCopyQuoteBeforeUpdateResults
    {
        public Boolean IsSuccess { get; set; }
        public Boolean HidePriceOverrideForm { get; set; }
        public Boolean? UseLatestPK { get; set; }
        public Boolean SkipUpdatePK { get; set; }    
    }
}
