// Turns a DataSet into bytes and back for WrappedDataSet: its XML with the schema.
using System.Data;
using System.IO;

namespace WeltaRia.WebCommon
{
    public static class AdoNetHelper
    {
        public static byte[] SerializeDataSet(DataSet dataSet)
        {
            using (var stream = new MemoryStream())
            {
                dataSet.WriteXml(stream, XmlWriteMode.WriteSchema);
                return stream.ToArray();
            }
        }

        public static DataSet DeserializeDataSet(byte[] data)
        {
            var dataSet = new DataSet();
            using (var stream = new MemoryStream(data))
                dataSet.ReadXml(stream, XmlReadMode.ReadSchema);
            return dataSet;
        }

        /// <summary>
        /// A table as bytes, the same way (its XML with the schema).
        /// </summary>
        public static byte[] SerializeDataTable(DataTable table)
        {
            using (var stream = new MemoryStream())
            {
                table.WriteXml(stream, XmlWriteMode.WriteSchema);
                return stream.ToArray();
            }
        }

        public static DataTable DeserializeDataTable(byte[] data)
        {
            var table = new DataTable();
            using (var stream = new MemoryStream(data))
                table.ReadXml(stream);
            return table;
        }
    }
}
