// ExcludedDatesList: missing from the first commit; written from its callers (IDataAccess.GetAllExcludedDates, 106, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public class ExcludedDatesList : List<ExcludedDates>
    {
    }
}
