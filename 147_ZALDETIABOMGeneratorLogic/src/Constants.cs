namespace ZALDETIA.BOMGenerator.Logic
{
    /// <summary>
    /// Encapsulates frequently used constants so that they can readily be modified.
    /// </summary>
    public static class Constants
    {
        /// <summary>
        /// This is a default string value for blank or empty values on a MasterData object.
        /// </summary>
        public const string BlankField = "-";
    }

    /// <summary>
    /// Encapsulates the flag variables that are set in the software
    /// </summary>
    public struct GlobalFlags
    {
        /// <summary>
        /// Being a struct, copies of GlobalFlags are independent and a change to a copy is not seen
        /// elsewhere.
        /// </summary>
        public bool InitialDatabaseSetupComplete;
        public bool StoredProceduresEnabled;
    }
}
