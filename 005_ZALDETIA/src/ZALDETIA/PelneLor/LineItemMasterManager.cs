/*
 * Adds and deletes line item master groups on a quote through the data access object given to the
 * constructor. Add rejects a group with no line items, then either sends it through AddSmart
 * (manufacturer) or loads the whole quote, appends the group and saves the quote. Each public
 * method returns false when no data access was given.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.PelneLor{
	public class LineItemMasterManager{
		private IDataAccess.IDataAccess oDA;
		public LineItemMasterManager(IDataAccess.IDataAccess oDA){ 
			this.oDA = oDA;
		}
		public bool Add(Guid QuoteID, clsLineItemMaster oIM, bool bIsManufacturer, ParadigmPlus.WebCommon.QuoteHashCodeTypeVersion quoteHashCodeTypeVersion){
			Guid unused = Guid.Empty;
			bool bRetval = false;
			if(oDA != null){
				try{
					// This throw is caught below, so an empty group ends with a message and false.
					if(oIM.LineItemCount() == 0){
						throw new Exception("Error - this line item master has no children");
					}
					if(bIsManufacturer){
						// Guid.Empty goes in as the history ID, with no last-modified time.
						bRetval = AddSmart(QuoteID, oIM, unused, null, quoteHashCodeTypeVersion);
					} else{
						clsQuotation oQuote = oDA.LoadQuote(QuoteID);
						if(oQuote != null){
							oQuote.AddLineItemMaster(oIM);
							// The Guid returned through out is discarded.
							bRetval = oDA.AddSmartQuote(oQuote, oQuote.PIT.gUserID, out unused);
						} else{
							return false;
						}
					}
				} catch(Exception ex){
                    ZALDETIABox.Show(ex.Message, string.Empty);
				}
			}
			return bRetval;
		}
		/// <summary>
		/// Returns true when the data access is the remote SQL type and the group was sent to it;
		/// any other data access writes nothing and returns false.
		/// </summary>
		public bool AddSmart(Guid QuoteID, clsLineItemMaster oIM, Guid quoteHistoryID, DateTime? quoteLastModified, ParadigmPlus.WebCommon.QuoteHashCodeTypeVersion? quoteHashCodeTypeVersion){
			bool bRetval = false;
			if(oDA != null){
				var rdal = oDA as ARemoteDataAccessSQL;
				if(rdal != null)
					rdal.AddSmartLineItemMaster(QuoteID, oIM, quoteHistoryID, false, quoteLastModified, null, quoteHashCodeTypeVersion);
				// True whenever the cast succeeded, regardless of what the call did.
				bRetval = rdal != null;
			}
			return bRetval;
		}
		public bool Delete(Guid lineItemMasterID, Guid quoteID){
			bool bRetval = false;
			if(oDA != null){
				bRetval = oDA.DeleteLineItemMaster(lineItemMasterID, quoteID);
			}
			return bRetval;
		}
	}
}
