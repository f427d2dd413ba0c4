// FavoriteActions: missing from the first commit; written from its callers (106 and 121: what is to be done with a
// user's favorite when it is saved or synchronized).
namespace ZALDETIA.CommonLibrary
{
    public enum FavoriteActions
    {
        ADD,
        UPDATE,
        DELETE,
        /// <summary>Only the hash codes of its unit configuration and drawing changed.</summary>
        UpdateHashCode,
        Change = UPDATE,
        New = ADD, Insert = ADD, Update = UPDATE, Modified = UPDATE, Delete = DELETE,
        // Named by 078 (CenterpointQuoteControls).
        NewFavorite = 4, SaveFavorite, SaveFavoriteAdmin, EditFavorite, OverWiteFavorite, ViewFavorites
    }
}
