// FastSerializableDataSet: missing from the first commit; written from its callers (055 ARemoteDataAccessSQL, 121): a DataSet the server hands back.
using System.Data;

namespace WeltaRia.WebCommon
{
    public class FastSerializableDataSet : DataSet
    {
    }
}
