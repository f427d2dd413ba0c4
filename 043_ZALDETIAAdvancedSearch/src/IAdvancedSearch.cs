// IAdvancedSearch, IAdvancedLineItemSearch: the members the quote and line item search screens call on
// BaseAdvancedSearch / BaseAdvancedLineItemSearch or on a configured custom search class.
using System.Collections;
using System.Data;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRia
{
    public interface IAdvancedSearch
    {
        FieldCollection SearchObject { get; set; }
        FieldCollection ResultObject { get; set; }
        UserDataMgtList Users { get; }
        NameGUIDList Clients { get; }
        NameGUIDList SalesReps { get; }
        QuoteSearchContext SearchContext { get; set; }
        /// <summary>The extra lists of values some search fields offer (customer numbers, client integration IDs).</summary>
        ArrayList ExtraField1 { get; }
        NameGUIDList ExtraField2 { get; }
        NameGUIDList ExtraField3 { get; }
        bool UseWebService { get; set; }
        bool SearchArchive { get; set; }
        void Initialize();
        void InitializeTouchQuote();
        void InitializeWebService(ArrayList alServers, string quoteService);
        SearchResult DoSearch();
        void ClearSearchObject();
        void ShowSearchField();
    }

    public interface IAdvancedLineItemSearch
    {
        FieldCollection LineItemSearchFields { get; }
        NameGUIDList ClientsForSearch { get; }
        UserDataMgtList UsersForSearch { get; }
        void InitializeLineItemSearch();
        DataSet GetSearchResults();
    }
}
