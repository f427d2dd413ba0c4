// SearchData: a criterion a caller hands the quote search before it opens
// (FormQuoteSearch.AddSearchData, QuoteSearch.Initialize).
using ZALDETIA.AdvancedSearch;

namespace ZALDETIA.GeneralUI
{
    public class SearchData
    {
        public SearchData(BaseAdvancedSearch.FieldNameType fieldType, string data)
        {
            FieldType = fieldType;
            Data = data;
        }

        public BaseAdvancedSearch.FieldNameType FieldType { get; }
        public string Data { get; }
    }
}
