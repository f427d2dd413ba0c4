using System;
using System.Windows.Forms;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.PelneLor
{
	public class LineItemMasterManager
	{
		private IDataAccess.IDataAccess oDA;

		public LineItemMasterManager(IDataAccess.IDataAccess oDA)
		{
			this.oDA = oDA;
		}

		#region Public Methods

		/// <summary>
		/// Add a line item master to a quote (smart add for manufacturer lines)
		/// </summary>
		/// <returns></returns>
		public bool Add(Guid QuoteID, clsLineItemMaster oIM, bool bIsManufacturer, ParadigmPlus.WebCommon.QuoteHashCodeTypeVersion quoteHashCodeTypeVersion)
		{
			Guid newQuoteHistoryID = Guid.Empty;
			bool bRetVal = false;

			// Every public method checks for a null data access first and returns its default
			// result, false here, without touching the store.
			if( oDA != null ) {
				try {
					// A group with no lines is refused before anything is written; the exception
					// is caught below and shown as a warning, so callers only see false.
					if (oIM.LineItemCount() == 0) {
						throw new Exception("Error - this line item master has no children");
					}

					if (bIsManufacturer) {
						// Manufacturer groups go through the smart add with an empty history id;
						// the non-manufacturer path instead loads the whole quote, appends the
						// group and saves the quote again.
						bRetVal = AddSmart(QuoteID, oIM, newQuoteHistoryID, null, quoteHashCodeTypeVersion);
					} else {
						clsQuotation quote = oDA.LoadQuote(QuoteID);
						// A quote that cannot be loaded is not saved.
						if (quote == null) return false;
						quote.AddLineItemMaster(oIM);
						bRetVal = oDA.AddSmartQuote(quote, quote.PIT.gUserID, out newQuoteHistoryID);
					}
				} catch( Exception e1 ) {
					// Every failure in this method ends here as a warning box and a false return,
					// so this must run on a UI thread.
					System.Windows.Forms.MessageBox.Show(null, e1.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Warning );
				}
			}
			
			return bRetVal;
		}

		/// <summary>
		/// Smart load a line item master (add all lines that meet the manufacturer specific criteria)
		/// </summary>
		/// <returns></returns>
		public bool AddSmart(Guid QuoteID, clsLineItemMaster oIM)
		{
			return AddSmart(QuoteID, oIM, Guid.Empty);
		}

		/// <summary>
		/// Smart load a line item master (add all lines that meet the manufacturer specific criteria)
		/// </summary>
		/// <returns></returns>
		public bool AddSmart(Guid QuoteID, clsLineItemMaster oIM, Guid quoteHistoryID, DateTime? quoteLastModified = null, ParadigmPlus.WebCommon.QuoteHashCodeTypeVersion? quoteHashCodeTypeVersion = null)
		{
			bool bRetVal = false;
			if (oDA != null) {
				// Only the remote SQL access supports the smart add; with any other access nothing
				// is written, and the method returns false.
				if (oDA is ARemoteDataAccessSQL) {
					((ARemoteDataAccessSQL)oDA).AddSmartLineItemMaster(QuoteID, oIM, quoteHistoryID, false, quoteLastModified, null, quoteHashCodeTypeVersion);
					// True means the group was sent to the remote SQL access, not that lines were changed.
					bRetVal = true;
				}
			}

			return bRetVal;
		}

		/// <summary>
		/// Delete a line item master
		/// </summary>
		/// <param name="lineItemMasterID"></param>
		/// <returns></returns>
		public bool Delete(Guid lineItemMasterID, Guid quoteID)
		{
			bool bRetVal = false;
			if( oDA != null ) {
				bRetVal = oDA.DeleteLineItemMaster(lineItemMasterID, quoteID);
			}
			
			return bRetVal;
		}

		/// <summary>
		/// Load a line item master and it's children(line items)
		/// </summary>
		/// <param name="oIM"></param>
		/// <returns></returns>
		public bool Load(ref clsLineItemMaster oIM, Guid quoteID)
		{
			bool bRetVal = false;
			if (oDA != null)
			{
				oIM = oDA.LoadLineItemMaster(oIM.LineItemMasterID, quoteID);
				bRetVal = oIM != null;
			}

			return bRetVal;
		}

		#endregion 
	}
}
