/*
 * Bit flags giving why company info is invalid. None is 0, and each reason is its own bit from 1
 * to 16.
 */
using System;

namespace WeltaRia.ProgrammingPoints
{
    [Flags]
    public enum CompanyInfoInvalidReasons
    {
        /// <summary>
        /// All is -1, every bit set, so a check with HasFlag is true for each reason.
        /// </summary>
        All = -1,
        None = 0,
        DuplicateCompanyName = 1,
        InvalidIntegrationId = 2,
        InvalidIntegrationId2 = 4,
        BlankIntegrationId2 = 8,
        // Named by 161 (CompanyInfo).
        DuplicateIntegrationID2 = 16
    }
}
