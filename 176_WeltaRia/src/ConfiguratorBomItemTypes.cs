namespace WeltaRia
{
    public enum ConfiguratorBomItemTypes
    {
        /// <summary>
        /// Values are fixed explicitly, so reordering the members keeps each number.
        /// </summary>
        Assembly = 0, AssemblyInstruction = 1, Part = 2, PartInstruction = 3,
        // Named by 059's window and door configurator (appended).
        Instruction = 4,
        Subcomponent = 5
    }
}
