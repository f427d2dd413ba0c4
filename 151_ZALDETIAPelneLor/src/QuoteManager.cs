using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;

using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
// The save messages are the project's own, kept with 005's strings.
using PelneLorResources = ApplicationObjectResources;

namespace ZALDETIA.PelneLor
{
	public class QuoteManager
	{
		public enum LoadQuoteStatus { Success, LockedByAnotherUser, LockedByThisUser, LockedForProcessing, Error };

		private IDataAccess.IDataAccess oDA;

		public QuoteManager(IDataAccess.IDataAccess oDA)
		{
			this.oDA = oDA;
		}

		/// <summary>
		/// Get a value indicating whether the dataaccess is local or remote
		/// </summary>
		public bool IsRunningLocally
		{
			// Local mode is decided purely by the concrete type of the data access; Load and other
			// callers branch on this.
			get { return oDA is clsDataAccess; }
		}

		/// <summary>
		/// Delete a quotation
		/// </summary>
		/// <param name="oQuoteID"></param>
		/// <returns></returns>
		public bool Delete(Guid oQuoteID)
		{
			bool bRetVal = false;
			if( oDA != null ) {
				bRetVal = oDA.DeleteQuote(oQuoteID);
			}

			return bRetVal;
		}

		/// <summary>
		/// Tell the dataaccess to update the quote to indicate that this quote has no manufacturer lines
		/// </summary>
		/// <param name="gQuoteID"></param>
		public void QuoteHasNoManufacturerLines(Guid gQuoteID)
		{
			if (oDA != null)
			{
				oDA.QuoteHasNoManufacturerLines(gQuoteID);
			}
		}

		/// <summary>
		/// Static so it can run after a save with any data access; it does nothing unless the save
		/// left output errors behind.
		/// </summary>
		public static void HandleOutputErrorsAfterSave(clsQuotation quote, IDataAccess.IDataAccess dataAccess, bool suppressUI)
		{
			//If any errors came back in the save...
			if (dataAccess.OutputErrors != null && dataAccess.OutputErrors.Count > 0)
			{
				String requestString = "";
				bool resetQuoteToOpen = false;

				requestString = PelneLorResources.Strings.AnErrorOccurredWhileSaving + "\n"; 

				//Go through each error, look for stuff we need to handle
				foreach (OutputError oe in dataAccess.OutputErrors)
				{
					// A reset is needed only when an error demands it and the quote is a sold
					// order, so the user can edit it again.
					if (oe.forcesReset)
					{
						if (quote.Status == QuoteStatus.Ordered) 
						{
							resetQuoteToOpen = true;
						}
					}
				}

				if (resetQuoteToOpen)
				{
					requestString = requestString + PelneLorResources.Strings.ThisWillRequireThatTheStatusOfThisOrderOrQuoteBeChangedTheQuoteOrOrderWasSuccessfullySavedOnTheServerHoweverPleaseDownloadItFromTheServerToBringItUpToDateOnYourComputer;
				}

				// With suppressUI set, the message is built but never shown, while the status
				// reset and error clearing below still happen.
				if (!suppressUI)
				{
					//Display the error message!  
					ZALDETIABox.Show(requestString, PelneLorResources.Strings.ErrorsOnSave, MessageBoxButtons.OK, SystemIcons.Error);
				}

				//set quote back to 'new'
				if (resetQuoteToOpen)
				{
					// The sold order goes back to a new quote only after the message is shown, so the
					// user reads the download advice before the status changes.
					dataAccess.UpdateQuoteStatus(quote.QuotationID, QuoteStatus.None);
				}

				//Empty the output error list
				dataAccess.ClearOutputErrors();
			}
		}

		public void UpdateChildQuoteFlag(clsQuotation quote)
		{
			if (oDA != null)
			{
				// The flag is set from the count of child quotes, so ChildQuotes must not be null.
				oDA.UpdateChildQuoteFlag(quote.QuotationID, quote.ChildQuotes.Count);
			}
		}

		public Int32 QuoteErrorCount()
		{
			Int32 iRetVal = 0;
			if( oDA != null ) {
				iRetVal = oDA.GetQuoteErrorCount();
			}

			return iRetVal;
		}

		public void SetQuoteChangedFlag(Guid QuoteID, Boolean Changed)
		{
			if( oDA != null ) {
				oDA.SetQuoteChangedFlag(QuoteID, Changed);
			}
		}

		public void SetDirtyBit(Guid QuoteID, LocalQuoteDirtyBit DirtyBit)
		{
			if (oDA != null)
			{
				oDA.UpdateQuoteDirtyBit(QuoteID, DirtyBit);
			}
		}

		/// <summary>
		/// Load the quote (all units)
		/// </summary>
		/// <param name="quote"></param>
		/// <returns></returns>
		public LoadQuoteStatus Load(Guid quoteId, out clsQuotation quote, LineLoadingOptions loadingOptions, ref bool localFileNotFound)
		{
			quote = null;
			// A null options argument means defaults, so callers may pass null.
			loadingOptions = loadingOptions ?? new LineLoadingOptions();

			// Error stays the result when there is no data access or the lock succeeds but the
			// load fails.
			LoadQuoteStatus retVal = LoadQuoteStatus.Error;
			bool success = false;
			if (oDA != null)
			{
				if (loadingOptions.CheckLocking)
				{
					// This takes the lock, or renews a lock the user already holds; only when it
					// fails is the reason looked up.
					if( oDA.LockQuoteOrContinueLock(quoteId, oDA.UserID) )
					{
						success = true;
					}
					else
					{
						var reason = oDA.QuoteLocked(quoteId);
						switch(reason)
						{
							case LockReason.LockedByCurrentUser:
								retVal = LoadQuoteStatus.LockedByThisUser;
								break;
							case LockReason.LockedForProcessing:
							// Processing locks map to one status whether or not the quote is also
							// locked in the database.
							case LockReason.LockedInDatabaseAndForProcessing:
								retVal = LoadQuoteStatus.LockedForProcessing;
								break;
							// Any other reason, including ones added later, is reported as locked
							// by another user.
							default:
								retVal = LoadQuoteStatus.LockedByAnotherUser;
								break;
						}
					}
				}
				else
				{
					// With lock checking off the quote loads without taking a lock.
					success = true;
				}
				

				if (success)
				{
					if (IsRunningLocally)
					{
						clsDataAccess da = (clsDataAccess)oDA;
                        // Only the local access honours the line and unit configuration options
                        // and can report a missing file; the remote load ignores them.
                        quote = da.LoadQuote(quoteId, !loadingOptions.LoadQuoteWithoutLines, loadingOptions.LoadUnitConfigurations, ref localFileNotFound);
					}
					else
					{
						quote = oDA.LoadQuote(quoteId);
					}
					if (quote != null)
					{
						retVal = LoadQuoteStatus.Success;
					} 
				}
			}

			return retVal;
		}
		
		public void LoadAllLineItemMasters(ref clsQuotation oQuote, LineLoadingOptions loadingOptions)
		{
			if( oDA != null)
			{
				loadingOptions = loadingOptions ?? new LineLoadingOptions();

				// The cast assumes the remote SQL access; a local data access here throws an
				// invalid cast.
				ArrayList arr = ((ARemoteDataAccessSQL)oDA).GetAllLineItemMasters(oQuote.QuotationID, loadingOptions);
				foreach (clsLineItemMaster lineItemMaster in arr)
				{
					// Deleted groups are kept apart in the delete list so a later save can remove
					// them, not shown as part of the quote.
					if (lineItemMaster.Deleted)
					{
						oQuote.AddLineItemMasterToDeleteList(lineItemMaster);
					}
					else
					{
						oQuote.AddLineItemMaster(lineItemMaster);
					}
				}
			}
		}

		public void LoadAllLineItemMasters(ref clsQuotation oQuote)
		{
			LoadAllLineItemMasters(ref oQuote, new LineLoadingOptions());
		}

		/// <summary>
		/// Gets error message from data access for the given quote
		/// </summary>
		/// <param name="QuoteID"></param>
		/// <returns></returns>
		public String GetQuoteErrorMessage(Guid QuoteID)
		{
			String szRetVal = "";
			if( oDA != null ) {
				szRetVal = oDA.GetQuoteErrorMessage(QuoteID);
			}

			return szRetVal;
		}

		/// <summary>
		/// Tells dataaccess to clear the quoteError field on the given quote
		/// </summary>
		/// <param name="QuoteID"></param>
		public void ClearQuoteError(Guid QuoteID)
		{
			if( oDA != null ) {
				oDA.ClearQuoteError(QuoteID);
			}
		}

		/// <summary>
		/// Sets a quote flag on the given quote
		/// </summary>
		/// <param name="QuoteID"></param>
		/// <param name="Flag"></param>
		public void SetQuoteFlag(Guid QuoteID, QuoteFlags Flag, String FlagMessage)
		{
			if( oDA != null ) {
				oDA.SetQuoteFlag(QuoteID, Flag, FlagMessage);
			}
		}

		public void SetQuoteStatus(Guid QuoteID, QuoteStatus status)
		{
			if (oDA != null)
			{
				oDA.UpdateQuoteStatus(QuoteID, status);
			}
		}

		/// <summary>
		/// Clears the quote flag on the given quote
		/// </summary>
		/// <param name="QuoteID"></param>
		public void ClearQuoteFlag(Guid QuoteID)
		{
			if( oDA != null ) {
				oDA.ClearQuoteFlag(QuoteID);
			}
		}

		/// <summary>
		/// Returns the name of the person who locked the quote
		/// </summary>
		/// <param name="QuoteID"></param>
		/// <returns></returns>
		public String GetLockedUserName(Guid QuoteID)
		{
			String szRetVal = "";
			if( oDA != null ) {
				szRetVal = oDA.GetLockUserName(QuoteID);
			}

			return szRetVal;
		}

		/// <summary>
		/// Returns the time stamp of when the quote was locked
		/// </summary>
		/// <param name="QuoteID"></param>
		/// <returns></returns>
		public DateTime GetLockedTime(Guid QuoteID)
		{
			// MinValue is returned when there is no data access, meaning no lock time is known.
			DateTime dtRetVal = DateTime.MinValue;
			if( oDA != null ) {
				dtRetVal = oDA.GetLockTime(QuoteID);
			}

			return dtRetVal;
		}
	}
}
