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
        Part,
        // Named by 059's window and door configurator (appended).
        Instruction = 3,
        Subcomponent = 4
    }
    #endregion
}
