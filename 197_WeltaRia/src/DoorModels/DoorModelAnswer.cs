using System;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.DoorModels
{
    #region DoorModelAnswerCalculations Enum
    /// <summary>
    /// Determines the manner in which an answer's value is derived
    /// </summary>
    public enum DoorModelAnswerCalculations
    {
        /// <summary>
        /// A static value
        /// </summary>
        FixedValue,
        /// <summary>
        /// An offset added to a specific dimension
        /// </summary>
        OffsetFromSize,
        // Members the PK libraries name (appended).
        OffsetDimension = 3,
    } 
    #endregion

    #region DoorModelDimensions Enum
    /// <summary>
    /// Determines the dimension an answer value will be added to
    /// </summary>
    public enum DoorModelDimensions
    {
        /// <summary>
        /// No dimension is affected
        /// </summary>
        NotSet,
        /// <summary>
        /// Overall width of door frame
        /// </summary>
        FrameWidth,
        /// <summary>
        /// Overall height of door frame
        /// </summary>
        FrameHeight,
        /// <summary>
        /// Overall width of door slab
        /// </summary>
        SlabWidth,
        /// <summary>
        /// Overall height of door slab
        /// </summary>
        SlabHeight,
        // Members the PK libraries name (appended).
        Height = 6,
        TotalMulledHeight = 7,
        TotalMulledWidth = 8,
        Width = 9,
    } 
    #endregion
}
