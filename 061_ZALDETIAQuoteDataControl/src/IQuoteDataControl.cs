/*
 * Defines the contract between a quote editor and the quote header control. The editor pushes a
 * quotation in with UpdateQuoteHeader, reads the edited header fields back through the getters,
 * and listens for client, project and dirty events.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using System;

namespace ZALDETIA.QuoteDataControl
{
    public interface IQuoteDataControl
    {
			event OnChangeClientHandler ChangeClient;
			event OnProjectSearchHandler ProjectSearch;
	        event ProjectData.OnChangeProjectHandler ProjectChanged;
			event OnQuoteSetDirtyHandler QuoteSetDirty;

			void UpdateQuoteHeader(clsQuotation oQuote, int ClientCount);

			string QuoteDate{get;}
			string QuoteName{get;}
			string QuoteNumber{get;}
			QuoteTypes QuoteType{get;}
			string ProjectName{get;}
			Guid ClientID{get;set;}
			ZALDETIA.IDataAccess.IDataAccess DataAccess{set;}
            clsApplicationObject AppObject { set; }
			string TeamMember{get;}
			void ReloadDisclaimer();

    }
}
