// Favorites: missing from the first commit; written from its callers (IDataAccess.GetAllUserFavorites, 106, 072).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class Favorites : List<Favorite>
    {
    }
}
