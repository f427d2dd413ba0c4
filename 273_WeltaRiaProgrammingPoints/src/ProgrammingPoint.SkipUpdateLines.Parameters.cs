using System;

using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameters to <see cref="clsProgrammingPointID.SkipUpdateLines"/> programming point
    /// </summary>
    public class SkipUpdateLinesResults
    {
        /// <summary>
        /// Prgraming point results. Holds the reason why the line should be skipped from
        /// update calculations.
        /// </summary>
        public SkipUpdateLineReason SkipReason { get; set; }

        /// <summary>
        /// This value is used to store a message (the message displayed in update errors) as
        /// a result of the <see cref="clsProgrammingPointID.SkipUpdateLines"/> Programming Point
        /// </summary>
        public string Message { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        public SkipUpdateLinesResults()
        {
            // Defaults to None with an empty message, so a hook that does nothing skips no line.
            this.SkipReason = SkipUpdateLineReason.None;
            this.Message = String.Empty;
        }
    }

    /// <summary>
    /// Parameters to <see cref="clsProgrammingPointID.SkipUpdateLines"/> programming point
    /// </summary>
    public class SkipUpdateLinesParameters
    {
        /// <summary>
        /// The <see cref="ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster"/> that has been submited to
        /// the update process, and needs to be verified for updates.
        /// </summary>
        public clsLineItemMaster LineItemMaster { get; set; }

        /// <summary>
        /// <para>
        /// If the programming point logic should skip the update process for the submited LIM,
        /// this parameter should be set with the pre-defined reason.
        /// </para>
        /// <para>If no skid should happen, this parameter should be set to null.</para>
        /// </summary>
        public SkipUpdateLineReason SkipReason { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="lim"></param>
        /// <param name="reason"></param>
        public SkipUpdateLinesParameters(clsLineItemMaster lim, SkipUpdateLineReason reason)
        {
            // The line item master is stored as passed, with no null check.
            this.LineItemMaster = lim;
            // SkipUpdateLineReason is an enum, so SkipReason cannot be null. The reason passed in
            // is stored unchanged.
            this.SkipReason = reason;
        }
    }
}
