using System;

using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    #region WindowGroupContexts Enum
    /// <summary>
    /// Enumerates the contexts under which the WindowGroupWorkStation acts
    /// </summary>
    public enum WindowGroupContexts
    {
        /// <summary>
        /// Unk
        /// </summary>
        Unknown,
        /// <summary>
        /// New
        /// </summary>
        New,
        /// <summary>
        /// NewFromCopy
        /// </summary>
        NewFromCopy,
        /// <summary>
        /// Edit
        /// </summary>
        Edit,
        Quoting,
        // Members the business logic names (appended).
        Child = 5,
        ConfiguratorForAdd = 6,
        ConfiguratorForEditNewLine = 7,
        SpecialOrder = 8,
        TouchQuote = 9,
        // Named by the configurator's screens (132).
        DEC = 10,
        // Named by 059's window and door configurator (appended).
        Assessment = 11,
        CopyFromRoomToqWin = 12,
        EDI = 13,
        EditConfiguration = 14,
        EditDesign = 15,
        Transformation = 16,
        WebWindowSetStandardEdit = 17,
        WebWindowSetStandardNew = 18
    }
    #endregion
}
