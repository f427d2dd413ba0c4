namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// Encapsulates the specific text of the PART scripts to create and modify the tables on the back end database.
    /// </summary>
    public struct TableTransactionStatements
    {
        // Tables that are based on BaseUnit data
        public string CreateBaseUnitsTable;
        // Tables that are based on Single-Variable assembly data (one header item per assembly)
        public string CreateAssemblyTable;
        // Tables that are based on Instruction Data
        public string CreateInstructionTable;
        // Tables that are based on Part Data
        public string CreatePartTable;
        // Tables that are based on Meta Data Relationships
        public string CreateAssemblyTypeTable;
        /// <summary>
        /// Each field holds the script for the matching table, keyed by its field name.
        /// </summary>
        public string CreateInstructionTypeTable;
        // Tables that store the application of MetaData relationships to the ShortCounter Object Data
        public string CreateShortDescriptionToAssemblyTableName;
        public string CreateShortDescriptionToAssemblyInstructionTableName;
        public string CreateShortDescriptionToAssemblyPartTableName;
        public string CreateShortDescriptionToPartInstructionTableName;
    }

    public struct TransactionStatementInfo
    {
        /// <summary>
        /// Pairs one statement's text with its ID.
        /// </summary>
        public string ID;
        public string Statement;
    }
}
