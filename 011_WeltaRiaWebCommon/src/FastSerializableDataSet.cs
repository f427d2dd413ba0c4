// FastSerializableDataSet, used by 055 ARemoteDataAccessSQL and 121: a DataSet the server hands back.
using System.Data;

namespace WeltaRia.WebCommon
{
    public class FastSerializableDataSet : DataSet
    {
        /// <summary>
        /// A data set holding one empty table of that name.
        /// </summary>
        public static FastSerializableDataSet GetEmptyDataSetWithTable(string tableName)
        {
            FastSerializableDataSet data = new FastSerializableDataSet();
            data.Tables.Add(tableName);
            return data;
        }

        /// <summary>
        /// Fills the data set from the bytes the server sends (its XML with the schema).
        /// </summary>
        public void LoadSerialization(byte[] data)
        {
            ReadXml(new System.Xml.XmlNodeReader(XmlPropertySerialization.LoadDocument(data)), XmlReadMode.ReadSchema);
        }
    }
}
