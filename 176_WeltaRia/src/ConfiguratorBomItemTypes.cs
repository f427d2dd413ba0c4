namespace WeltaRia
{
    public enum ConfiguratorBomItemTypes
    {
        /// <summary>
        /// Values are fixed explicitly, so reordering the members keeps each number.
        /// </summary>
        Assembly = 0, AssemblyInstruction = 1, Part = 2, PartInstruction = 3
    }
}
