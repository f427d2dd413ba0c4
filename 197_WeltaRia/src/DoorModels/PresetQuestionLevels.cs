using System;

using ZALDETIA.CommonLibrary;

namespace WeltaRia.DoorModels
{
    #region PresetQuestionLevels Enum
    /// <summary>
    /// Identifies the level a preset question applies to
    /// </summary>
    public enum PresetQuestionLevels
    {
        /// <summary>
        /// PresetQuestionLevels not set
        /// </summary>
        NotSet,
        /// <summary>
        /// Window Question preset
        /// </summary>
        WindowQuestion,
        /// <summary>
        /// Window dimension preset
        /// </summary>
        WindowDimension,
        /// <summary>
        /// Wrapping question preset
        /// </summary>
        WrappingQuestion,
        /// <summary>
        /// Grille type question preset
        /// </summary>
        GrilleType,
        /// <summary>
        /// Grille pattern preset
        /// </summary>
        GrillePattern,
        /// <summary>
        /// Grille application question preset
        /// </summary>
        GrilleAppQuestion,
        // Members the PK libraries name (appended).
        Visualization = 8,
        Window = 9,
    }
    #endregion
}
