// FastSerializableDataTable, used by 121 RemotedDataAccessSQL.PrivateQuotesAndUsers/.PrivateTwoStepAndClientLocks: a
// DataTable the server hands back, in the form FastSerializableDataSet uses (its XML with the schema).
using System.Data;

namespace WeltaRia.WebCommon
{
    public class FastSerializableDataTable : DataTable
    {
        /// <summary>
        /// Fills the table from the bytes the server sends.
        /// </summary>
        public void LoadSerialization(byte[] data)
        {
            ReadXml(new System.Xml.XmlNodeReader(XmlPropertySerialization.LoadDocument(data)));
        }
    }
}
