// UserManagementItemsAsString, used by 009's main window: the names of the user-management security items, as
// clsUser.ValidateSecurity(string) takes them (the other parts pass the same names as plain strings).
namespace ZALDETIA.IDataAccess
{
    public static class UserManagementItemsAsString
    {
        public const string OrderIntegrationExport = "OrderIntegrationExport";
        public const string DisableAutoQuoteDelete = "DisableAutoQuoteDelete";
        public const string HideProjectTree = "HideProjectTree";
        public const string CannotEditContractedQuotes = "CannotEditContractedQuotes";
        public const string CannotSaveQuotes = "CannotSaveQuotes";
        public const string CanModifyReturns = "CanModifyReturns";
        public const string CanModifyCredits = "CanModifyCredits";
    }
}
