namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Enum result of question mapping
    /// </summary>
    public enum MappingResults
    {
        /// <summary>
        /// Nothing was mapped.
        /// </summary>
        NotMapped,
        /// <summary>
        /// Field names were mapped, not values.
        /// </summary>
        NameMapped,
        /// <summary>
        /// Both field names and values were mapped.
        /// </summary>
        NameAndValueMapped,
        // Named by 059's window and door configurator: a mapping that took both the name and the value.
        Success = NameAndValueMapped
    }
}
