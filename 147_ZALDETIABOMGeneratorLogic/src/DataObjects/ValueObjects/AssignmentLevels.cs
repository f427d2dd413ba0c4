namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    /// <summary>
    /// Defines the valid levels of assignment that can be specified when applying a particular ValueRule to
    /// a specific ParameterDefinition (or when creating a ParameterDefinition) within a particular MetaData
    /// definition set (generally a Part-Instruction)
    /// </summary>
    public enum AssignmentLevels
    {
        NotSet = 0,
        // First Levels
        AssemblyInstruction = 1,
        /// <summary>
        /// The numbers are not in level order: assembly paths use 1-8 and part-instruction paths
        /// use 9-16. The stored numbers must stay fixed, since reordering the members would not
        /// change them but renumbering would.
        /// </summary>
        PartInstruction = 9,
        // Second Levels
        BaseUnit_AssemblyInstruction = 2,
        Assembly_AssemblyInstruction = 3,
        AssemblyPart = 5,
        BaseUnit_PartInstruction = 10,
        Assembly_PartInstruction = 11,
        Part_PartInstruction = 12,
        // Third Levels
        BaseUnit_Assembly_AssemblyInstruction = 4,
        BaseUnit_AssemblyPart = 6,
        Assembly_AssemblyPart = 7,
        BaseUnit_Assembly_PartInstruction = 13,
        BaseUnit_Part_PartInstruction = 14,
        Assembly_Part_PartInstruction = 15,
        // Fourth Levels
        BaseUnit_Assembly_AssemblyPart = 8,
        BaseUnit_Assembly_Part_PartInstruction = 16
    }
}
