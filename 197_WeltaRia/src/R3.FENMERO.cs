/*
 * Declares the integer-backed enums an import step uses: when a value is applied, whether the
 * specified or the source value is taken, how a source is matched, and which special output is
 * set.
 */
using System;
using System.Windows;

namespace WeltaRia
{
    #region FENMEROImport Constants
    public enum FENMEROImportApplyValueTypes
    {
        /// <summary>
        /// Explicit numbers keep each member's value fixed even if the members are reordered.
        /// </summary>
        FirstMatchOnly = 0,
        Always = 1,
        IfSpecificPreviousValueApplied = 2,
        // Members the business logic names (appended).
        OnlyIfParentDid = 3,
        OnlyOne = 4
    }

    public enum FENMEROImportValueTypes
    {
        UseSpecifiedValue = 0,
        UseSourceValue = 1
    }

    public enum FENMEROImportMatchTypes
    {
        /// <summary>
        /// NotSet is 0, which is also default(FENMEROImportMatchTypes) for an unassigned field.
        /// </summary>
        NotSet = 0,
        Exact = 1,
        StartsWith = 2,
        EndsWith = 3,
        Contains = 4,
        Any = 5,
        LessThan = 6,
        GreaterThan = 7,
        Range = 8,
        Matched = 9
    }

    public enum FENMEROImportSpecialOutputValues
    {
        None = 0,
        WindowsetID = 1,
        NumberWide = 2,
        /// <summary>
        /// These three are aliases that equal the members they name, so they compare equal to them
        /// and a switch cannot have cases for both.
        /// </summary>
        SetQuestion = None,
        SetWSID = WindowsetID,
        SetNumberWide = NumberWide
    }

    #endregion

}
