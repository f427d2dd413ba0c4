/*
 * Carries a Guid, a compressed byte payload and a HistoryDataType that says how to unpack that
 * payload, and formats them for display.
 */
using System;

namespace ZALDETIA.History
{
    public class HistoryDataItem
    {
        public Guid Id { get; set; }

        public byte[] CompressedData { get; set; }

        /// <summary>
        /// Defines how to unpack the variables in the compressed data.
        /// </summary>
        public HistoryDataType DataType;


        /// <summary>
        /// Picks a label for the Id from the data type and falls back to "Id" for any other value;
        /// for QuoteDetail the text reads "QuoteDetail - Quote Detail FK: " followed by the Guid.
        /// </summary>
        public override string ToString()
        {
            String dataTypedName;
            switch (DataType)
            {
                case HistoryDataType.QuoteHistoryXMLComp:
                    dataTypedName = "Quote Id";
                    break;
                case HistoryDataType.QuoteDetail:
                    dataTypedName = "Quote Detail FK";
                    break;
                case HistoryDataType.LineItemMasterHistoryXMLComp:
                    dataTypedName = "LIM Id";
                    break;
                case HistoryDataType.LineItemMasterDetail:
                    dataTypedName = "LIM Detail FK";
                    break;
                case HistoryDataType.LineItemDetail:
                    dataTypedName = "LI Detail FK";
                    break;
                default:
                    dataTypedName = "Id";
                    break;
            }
            return String.Format("{0} - {1}: {2}", Enum.GetName(typeof(HistoryDataType), DataType), dataTypedName, Id.ToString());
        }
    }
}
