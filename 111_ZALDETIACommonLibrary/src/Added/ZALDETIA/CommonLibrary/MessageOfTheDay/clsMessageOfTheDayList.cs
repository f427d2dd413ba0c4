// clsMessageOfTheDayList: missing from the first commit; written from its callers (IDataAccess.GetAllMessageOfTheDay, 106, 072, 121).
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.MessageOfTheDay
{
    public class clsMessageOfTheDayList : List<clsMessageOfTheDay>
    {
    }
}
