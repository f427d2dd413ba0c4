// FavoriteActions: what is to be done with a user's favorite when it is saved or synchronized (used by 106 and 121).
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
