/*
 * Result holder with two settable flags, both false unless assigned.
 */
using System;

namespace WeltaRia.ProgrammingPoints
{
    public class DuringCopyLineItemBeforeUpdateResults
    {
        public Boolean IsSuccess { get; set; }
        public Boolean HidePriceOverrideForm { get; set; }
    }
}
