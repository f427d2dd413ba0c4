// SearchResult, FieldCollectionList: the rows a quote search returns (one FieldCollection a quote), built
// by BaseAdvancedSearch or read from the quote service's bytes.
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.AdvancedSearch
{
    public class SearchResult
    {
        public FieldCollectionList SearchResultList { get; set; } = new FieldCollectionList();
        public SearchResultErrorCode ErrorCode { get; set; }

        public void Add(FieldCollection row)
        {
            SearchResultList.Add(row);
        }

        public void Clear()
        {
            SearchResultList.Clear();
        }

        /// <summary>
        /// Puts every row's fields in the given order (see FieldCollection.SortFields).
        /// </summary>
        public void SortFields(IEnumerable<int> order)
        {
            foreach (FieldCollection row in SearchResultList)
                row.SortFields(order);
        }

        public byte[] GetBinarySerialization()
        {
            return XmlPropertySerialization.GetBinarySerialization(this);
        }

        public void LoadBinarySerialization(byte[] data)
        {
            XmlPropertySerialization.LoadInto(XmlPropertySerialization.FromBinary(data), this);
        }
    }

    /// <summary>
    /// The rows of a search result.
    /// </summary>
    public class FieldCollectionList : List<FieldCollection>
    {
    }
}
