using System;

namespace WeltaRia.BillOfMaterials
{
    #region InstructionClassifications Enum
    /// <summary>
    /// Determines what a bill of materials instruction applies to
    /// </summary>
    public enum InstructionClassifications
    {
        /// <summary>
        /// Applies to assemblies and parts
        /// </summary>
        Both,
        /// <summary>
        /// Applies to assemblies only
        /// </summary>
        Assembly,
        /// <summary>
        /// Applies to parts only
        /// </summary>
        Part
    }
    #endregion
}
