/*
 * Loads quotes through a supplied data-access object, optionally checking the lock first, and then
 * fills in their line item masters and updates quote flags and status. Instance methods that reach
 * the data access first check it for null and, if it is null, skip the call and return their
 * default. Load takes or continues the lock, then reads through the local data access when that is
 * the concrete type and through the interface otherwise. The static save handler reads and clears
 * the errors the data access collected, and may reset a sold order's status.
 */
using System;
using System.Collections;

using ZALDETIA.IDataAccess;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationPrefs;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.PelneLor
{
	public class QuoteManager
	{
		private ZALDETIA.IDataAccess.IDataAccess oDA;

		public QuoteManager(IDataAccess.IDataAccess oDA)
		{
			this.oDA = oDA;
		}

		public void QuoteHasNoManufacturerLines(Guid gQuoteID)
		{
			if (oDA != null)
				oDA.QuoteHasNoManufacturerLines(gQuoteID);
		}

		/// <summary>
		/// Does nothing unless the data access holds at least one error. The message box is skipped
		/// when suppressUI is true, but the status reset and the clearing still happen.
		/// </summary>
		public static void HandleOutputErrorsAfterSave(clsQuotation quote, IDataAccess.IDataAccess dataAccess, Boolean suppressUI)
		{
			if (dataAccess.OutputErrors != null &&
				dataAccess.OutputErrors.Count > 0)
			{
				string errorMessage = "";
				bool resetStatus = false;

				errorMessage = ApplicationObjectResources.Strings.AnErrorOccurredWhileSaving + "\n";
				foreach (OutputError error in dataAccess.OutputErrors)
				{
					// The status test does not depend on the error, so a single error with
					// forcesReset set on an Order_sold quote is enough to trigger the reset.
					if (error.forcesReset &&
						quote.Status == QuoteStatus.Order_sold)
					{
						resetStatus = true;
					}
				}

				if (resetStatus)
				{
					errorMessage += ApplicationObjectResources.Strings.ThisWillRequireThatTheStatusOfThisOrderOrQuoteBeChangedTheQuoteOrOrderWasSuccessfullySavedOnTheServerHoweverPleaseDownloadItFromTheServerToBringItUpToDateOnYourComputer;
				}
				if (!suppressUI)
				{
					ZALDETIABox.Show(errorMessage, ApplicationObjectResources.Strings.ErrorsOnSave, System.Windows.Forms.MessageBoxButtons.OK, SystemIcons.Error);
				}

				if (resetStatus)
				{
					dataAccess.UpdateQuoteStatus(quote.QuotationID, QuoteStatus.None);
				}
				// The list is cleared after handling, so these errors are not reported again on
				// the next save.
				dataAccess.ClearOutputErrors();
			}

		}

		public void UpdateChildQuoteFlag(clsQuotation quote)
		{
			if (oDA != null)
				oDA.UpdateChildQuoteFlag(quote.QuotationID, quote.ChildQuotes.Count);
		}

		public void SetQuoteChangedFlag(Guid QuoteID, Boolean Changed)
		{
			if (oDA != null)
				oDA.SetQuoteChangedFlag(QuoteID, Changed);
		}

		public enum LoadQuoteStatus : int
		{
			Success = 0,
			LockedByAnotherUser = 1,
			LockedByThisUser = 2,
			LockedForProcessing = 3,
			Error = 4
		}

		/// <summary>
		/// Returns Error when there is no data access or the load yields null, and quote stays null
		/// unless the result is Success. A failed lock is mapped to LockedForProcessing for either
		/// processing reason and to LockedByAnotherUser for any other reason, so LockedByThisUser
		/// is never returned here.
		/// </summary>
		public LoadQuoteStatus Load(Guid quoteId, out clsQuotation quote, LineLoadingOptions loadingOptions, ref Boolean localFileNotFound)
		{
			loadingOptions = loadingOptions ?? new LineLoadingOptions();
			LoadQuoteStatus loadStatus = LoadQuoteStatus.Error;

			bool lockCheckPassed = false;
			quote = null;

			if (oDA != null)
			{
				if (loadingOptions.CheckLocking)
				{
					if (oDA.LockQuoteOrContinueLock(quoteId, oDA.UserID) == true)
					{
						lockCheckPassed = true;
					}
					else
					{
						LockReason lockReason = oDA.QuoteLocked(quoteId);

						if (lockReason == LockReason.LockedForProcessing ||
							lockReason == LockReason.LockedInDatabaseAndForProcessing)
						{
							loadStatus = LoadQuoteStatus.LockedForProcessing;
						}
						else
						{
							loadStatus = LoadQuoteStatus.LockedByAnotherUser;
						}
					}
				}
				else
				{
					lockCheckPassed = true;
				}


				if (lockCheckPassed == true)
				{
					if(this.IsRunningLocally)
					{
						// Only the local path uses the loading options and localFileNotFound;
						// lines are loaded unless LoadQuoteWithoutLines is set.
						clsQuotation loadQuote = ((ZALDETIA.LocalDataAccess.clsDataAccess)oDA).LoadQuote(quoteId, !loadingOptions.LoadQuoteWithoutLines, loadingOptions.LoadUnitConfigurations, ref localFileNotFound);
						
						if (loadQuote != null)
						{
							quote = loadQuote;
							loadStatus = LoadQuoteStatus.Success;
						}
					}
					else
					{
						quote = oDA.LoadQuote(quoteId);
						if (quote != null)
						{
							loadStatus = LoadQuoteStatus.Success;
						}
					}
				}
			}

			return loadStatus;
		}

		public void LoadAllLineItemMasters(ref clsQuotation oQuote, LineLoadingOptions loadingOptions )
		{
			if(oDA != null)
			{
				loadingOptions = loadingOptions ?? new LineLoadingOptions();
				
				// The cast requires the data access to be ARemoteDataAccessSQL, otherwise it
				// throws. Deleted masters go to the quote's delete list instead of its active
				// lines.
				ArrayList aLIMs = ((ZALDETIA.IDataAccess.ARemoteDataAccessSQL)oDA).GetAllLineItemMasters(oQuote.QuotationID, loadingOptions);
				foreach(clsLineItemMaster LIM in aLIMs)
				{
					if(LIM.Deleted)
					{
						oQuote.AddLineItemMasterToDeleteList(LIM);
					}
					else
					{
						oQuote.AddLineItemMaster(LIM);
					}
				}
				
			}
		}

		public void LoadAllLineItemMasters(ref clsQuotation oQuote)
		{
			LoadAllLineItemMasters(ref oQuote, new LineLoadingOptions());
		}

		public string GetLockedUserName(Guid QuoteID)
		{
			string Name = "";

			if (oDA != null)
				Name = oDA.GetLockUserName(QuoteID);

			return Name;
		}
		public DateTime GetLockedTime(Guid QuoteID)
		{
			// DateTime.MinValue is returned when there is no data access.
			DateTime Dt = System.DateTime.MinValue;

			if (oDA != null)
				Dt = oDA.GetLockTime(QuoteID);

			return Dt;
		}

		public bool IsRunningLocally
		{
			get
			{
				// This is false when the data access is null.
				return oDA is LocalDataAccess.clsDataAccess;
			}
		}


	}
}
