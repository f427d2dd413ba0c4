/*
 * Opens a saved quote in the client form, and runs the vendor-quote pass used both when a quote
 * opens and when it is saved. Current_OpenQuote loads the quote into a new CurrentQuote and runs a
 * chain of checks: open parent and child quotes, vendors, returns, hooks, read-only state,
 * promotions and price book. Most failures after the load back out through ResetQuote. On success
 * it stores the entry in m_oCQ under the quote ID and refreshes the form. It can then force a
 * price update and show the price differences against a snapshot of the line items taken before
 * that update. ProcessVendorQuotes is shared by UpdateVendorQuotes and SaveVendorQuotes, and the
 * two differ only in the remote action run for each vendor quote.
 */
using System;

using System.Windows.Forms;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.HelperClasses;
using ZALDETIA.Contacts;

using ZALDETIA.IDataAccess;


using ZALDETIA.RemoteDataAccess;
using ZALDETIA.RemoteDataAccessSQL;


using System.Text;
using ZALDETIA.CustomUIFramework;



using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;
using ZALDETIA.UpdatePK;
using ZALDETIA.UpdatePKBusinessLogic;


namespace WeltaRia.ClientApplication
{
	/// <summary> Summary description for Form1. </summary>
	public partial class Form1 : Form
	{






		/// <summary>
		/// Opens the quote with the given ID, or returns early when a check fails. The flags choose
		/// whether CanOpenQuote is skipped, whether locking is checked on load, whether client
		/// warnings are shown, and what VerifyPriceBook is told about service mode. TabToDisplay is
		/// the tab the form shows once the quote is open.
		/// </summary>
		private void Current_OpenQuote(Guid gQuoteID, bool UseThreadedDialog,
			QuoteTabs TabToDisplay, bool PromptForServerCheck, bool checkLocking, bool serviceRequest, bool SkipOpenQuoteCheck, bool displayClientWarnings, string CustomerIntegrationQuoteStatus,
			bool QuoteOpenAsDirty)
		{
			// The flag is captured before the close and CanOpenQuote calls and written back after
			// them, so the rest of the open sees the value it held on entry.
			bool oldValue = m_bOpenFromOrderHoldForm;
			// An entry already held for this ID is closed before the quote is loaded again; if
			// that close is refused, the open is abandoned.
			if (m_oCQ.ContainsKey(gQuoteID))
			{
				if (!Current_CloseQuote(false, true, m_oCQ[gQuoteID].oCurrentOpenQuote))
				{
					return;
				}
			}

			if (!SkipOpenQuoteCheck)
			{
				if (!CanOpenQuote())
				{
					return;
				}
			}

			m_bOpenFromOrderHoldForm = oldValue;
			// The pre-checks gate all the work below; when they fail, the only effect is clearing
			// the project control's selection.
			if (Current_OpenQuotePreChecks(gQuoteID, UseThreadedDialog, PromptForServerCheck))
			{
				// The user and machine IDs tag a placeholder quotation; Form_LoadQuote must assign
				// its out argument, so the object built here is replaced by the loaded quote.
				PersonalInfoTag oTag;
				oTag.gUserID = AppObject.User.UserID;
				oTag.gMachineID = AppObject.User.MachineID;

				CurrentQuote oTempNewQuote = new CurrentQuote();
				oTempNewQuote.oCurrentOpenQuote = new clsQuotation(oTag);

				// The entry starts as Opening, clean and with Closed lock status; Form_LoadQuote
				// gets it by ref and can change these before later steps read eIsDirty and
				// eOpenedLockStatus.
				oTempNewQuote.eCurrentQuoteSource = CurrentQuoteSource.Opening;
				oTempNewQuote.QuoteOpenAsDirty = QuoteOpenAsDirty;
				oTempNewQuote.eIsDirty = DirtyStatus.None;
				oTempNewQuote.eOpenedLockStatus = OpenedLockStatus.Closed;

				if (Form_LoadQuote(gQuoteID, out oTempNewQuote.oCurrentOpenQuote, UseThreadedDialog, checkLocking, ref oTempNewQuote))
				{
					// The quote joins the project control before the checks run, so each rejection
					// below calls ResetQuote, which closes it and clears the selection.
					projectControl1.AddOpenQuote(oTempNewQuote.oCurrentOpenQuote);

					// Only the first parent relationship is used; Guid.Empty means no parent, and
					// then every parent-specific step below is skipped.
					Guid gParentQuoteID = System.Guid.Empty;
					if (oTempNewQuote.oCurrentOpenQuote.ParentQuotes != null && oTempNewQuote.oCurrentOpenQuote.ParentQuotes.Count > 0)
					{
						gParentQuoteID = ((QuoteRelationShip)oTempNewQuote.oCurrentOpenQuote.ParentQuotes[0]).ParentID;
					}
					// An open parent is closed only when the new quote is a contract adjustment,
					// or a service order while returns on service orders are allowed; other child
					// types leave the parent open.
					if (gParentQuoteID != System.Guid.Empty && m_oCQ.ContainsKey(gParentQuoteID))
					{
						//
						// need to close the parent because we are opening the child
						//
						if ((oTempNewQuote.oCurrentOpenQuote.ChildType == ChildQuoteTypes.ServiceOrder && AppObject.AppConfig.AllowReturnsOnServiceOrders)
							||
							oTempNewQuote.oCurrentOpenQuote.ChildType == ChildQuoteTypes.ContractAdjustment)
						{
							if (!Current_CloseQuote(false, false, m_oCQ[gParentQuoteID].oCurrentOpenQuote))
							{
								ResetQuote(oTempNewQuote.oCurrentOpenQuote);
								return;
							}
						}
					}

					// Any vendor on the quote that fails validation ends the open.
					if (!QuoteValidationHelper.QuoteHasValidVendors(AppObject, oTempNewQuote.oCurrentOpenQuote, true))
					{
						ResetQuote(oTempNewQuote.oCurrentOpenQuote);
						return;
					}

					// Users who are not manufacturer users cannot open a quote that contains
					// returns.
					if (!AppObject.User.Manufacturer && oTempNewQuote.oCurrentOpenQuote.ContainsReturns)
					{
						ZALDETIABox.Show(Strings.ThisQuoteContainsReturnsYouCannotOpenAQuoteContainingReturns, string.Format(Strings.OpenQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps));
						ResetQuote(oTempNewQuote.oCurrentOpenQuote);
						return;
					}

					//
					// check whether a child quote of this quote is already open
					//
					if (oTempNewQuote.oCurrentOpenQuote.ChildQuotes.Count > 0)
					{
						// An open child blocks opening its parent when the child is a return, a
						// contract adjustment, or a service order while returns on service orders
						// are allowed; the first blocking child shows its message and ends the
						// open.
						foreach (QuoteRelationShip quoteRelationship in (ZALDETIA.CommonLibrary.ZALDETIAArrayList3)oTempNewQuote.oCurrentOpenQuote.ChildQuotes)
						{
							if (m_oCQ.ContainsKey(quoteRelationship.ChildID))
							{
								// This new instance is overwritten by TryGetValue.
								CurrentQuote oSubQuote = new CurrentQuote();
								if (m_oCQ.TryGetValue(quoteRelationship.ChildID, out oSubQuote))
								{
									ChildQuoteTypes cChildQuoteTypes = oSubQuote.oCurrentOpenQuote.ChildType;
									bool blnCanOpenSubQuote = true;
									string strCannotOpenSubquoteMessage = null;
									if (cChildQuoteTypes == ChildQuoteTypes.Return)
									{
										blnCanOpenSubQuote = false;
										strCannotOpenSubquoteMessage = Strings.CannotOpenParentQuoteWhileReturnChildQuoteIsOpen;
									}
									else if (cChildQuoteTypes == ChildQuoteTypes.ServiceOrder)
									{
										if (AppObject.AppConfig.AllowReturnsOnServiceOrders)
										{
											blnCanOpenSubQuote = false;
											strCannotOpenSubquoteMessage = Strings.CannotOpenParentQuoteWhileServiceOrderChildQuoteIsOpen;
										}
									}
									else if (cChildQuoteTypes == ChildQuoteTypes.ContractAdjustment)
									{
										blnCanOpenSubQuote = false;
										strCannotOpenSubquoteMessage = Strings.CannotOpenParentQuoteWhileContractAdjustmentChildQuoteIsOpen;
									}

									if (blnCanOpenSubQuote == false)
									{
										ZALDETIABox.Show(strCannotOpenSubquoteMessage, string.Format(Strings.OpenQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps));
										ResetQuote(oTempNewQuote.oCurrentOpenQuote);
										return;
									}
								}
							}
						}
					}

					// The caller's integration status is set on the quote for this session only.
					oTempNewQuote.oCurrentOpenQuote.SessionLevelCustomerIntegrationQuoteOrderStatus = CustomerIntegrationQuoteStatus;

					// For manufacturer users, the same child types that closed the parent above
					// get the parent loaded here. When it loads, UnlockQuote is called for it with
					// the remote user ID and it is kept as ParentQuote; when it fails to load, the
					// open ends.
					if (AppObject.User.Manufacturer && gParentQuoteID != System.Guid.Empty)
					{
						if ((oTempNewQuote.oCurrentOpenQuote.ChildType == ChildQuoteTypes.ServiceOrder && AppObject.AppConfig.AllowReturnsOnServiceOrders)
							|| oTempNewQuote.oCurrentOpenQuote.ChildType == ChildQuoteTypes.ContractAdjustment)
						{
							clsQuotation oParentQuote = oSQO.LoadQuote(gParentQuoteID, true, false, AppObject.AppConfig.ApplicationName, false);
							if (oParentQuote != null)
							{
								AppObject.RemoteDataAccessSQL.UnlockQuote(gParentQuoteID, AppObject.RemoteDataAccessSQL.UserID);
							}
							else
							{
								ZALDETIABox.Show(Strings.UnableToLoadParentQuote, string.Format(Strings.OpenQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps));
								ResetQuote(oTempNewQuote.oCurrentOpenQuote);
								return;
							}
							oTempNewQuote.ParentQuote = oParentQuote;
						}
					}

					// Vendor quotes are recalculated before the open hook runs; this pass can mark
					// the entry dirty or merge vendor data into the quote.
					UpdateVendorQuotes(oTempNewQuote.oCurrentOpenQuote);

					if (oTempNewQuote.oCurrentOpenQuote.QuoteShell)
					{
						QuotePreferencesHelper.SetQuotePreferences(oTempNewQuote.oCurrentOpenQuote, AppObject);
					}


					// A false result from the BeforeQuoteOpen hook cancels the open; QuoteReOpen
					// is cleared either way.
					bool bTmpBool = m_oProgrammingPoints.BeforeQuoteOpen(oTempNewQuote.oCurrentOpenQuote, AppObject);

					AppObject.QuoteReOpen = false;
					if (!bTmpBool)
					{
						ResetQuote(oTempNewQuote.oCurrentOpenQuote);
						return;
					}

					// When line item images are saved and the quote is editable and not imported,
					// images are cleared from the masters and line items of the quote control's
					// current quote.
					if (AppObject.AppConfig.SaveLineItemImage && !oTempNewQuote.oCurrentOpenQuote.ReadOnly &&
						oTempNewQuote.oCurrentOpenQuote.Status != QuoteStatus.Imported)
					{
						foreach (clsLineItemMaster oLineItemMaster in m_oQuoteControl.CurrentQuote.LineItemMasters)
						{
							if (oLineItemMaster.Image != null)
							{
								oLineItemMaster.Image = null;
							}
							foreach (clsLineItem oLineItem in oLineItemMaster.LineItems)
							{
								if (oLineItem.Image != null)
								{
									oLineItem.Image = null;
								}
							}
						}
					}

					// Start CalnoVio Integration Region
					// Set up CalnoVio status booleans for current quote
					if (
							!SeparationsHelper.UpdateCalnoVioStatusInformationForQuote(oTempNewQuote.oCurrentOpenQuote, AppObject, true).Success
						)
					{
						// Show message here to let the user know that CalnoVio information could not be loaded
						System.Windows.Forms.MessageBox.Show("The CalnoVio system cannot be reached at this time. Some operations will not be allowed.");
					}
					// End CalnoVio Integration Region

					// disable grids based on read only values in quote on quote open
					bool bResult = false;
					// When this reports false, the method returns at once without calling
					// ResetQuote.
					DoReadOnlyChecksBeforeOpenQuote(ref oTempNewQuote, gQuoteID, UseThreadedDialog, out bResult);
					if (!bResult)
						return;

					// A FirstOrderDate of DateTime.MinValue marks a quote that was never ordered.
					// Only such quotes that carry a quote promotion or applied promotions get
					// their promotions rechecked against the effective date from the hook.
					if (oTempNewQuote.oCurrentOpenQuote.FirstOrderDate == DateTime.MinValue)
					{
						//We processed this quote once but no ship date was put on the quote.
						//Now let's see if we need to process this quote again with a ship date
						if ((oTempNewQuote.oCurrentOpenQuote.PromotionID > 0 ||
							oTempNewQuote.oCurrentOpenQuote.HasAppliedPromotions()))
						{
							var effectiveDate = m_oProgrammingPoints.GetDiscountEffectiveDate(
								new GetDiscountEffectiveDateParams(AppObject, oTempNewQuote.oCurrentOpenQuote));
							var bUpdatePKNeeded = false;
							if (oTempNewQuote.oCurrentOpenQuote.PromotionID > 0)
							{
								// Check if the Promotion is still valid.
								ZALDETIA.CommonLibrary.Promotion oPromotion = null;
								// A failed lookup leaves oPromotion null, so neither the expired
								// branch nor the deleted branch runs and the promotion ID is kept.
								try
								{
									oPromotion = AppObject.DataAccess.GetPromotion(oTempNewQuote.oCurrentOpenQuote.PromotionID);
								}
								catch
								{
									// Not causing real trouble here as we will print out a message before any critical code is executed.
								}

								// Expiry is tested first, so a promotion that is both expired and
								// deleted shows only the expired message. In either case the
								// promotion ID drops to 0 and an update is queued.
								if (oPromotion != null && !oPromotion.IsActive(effectiveDate)) // The Promotion expired
								{
									ZALDETIABox.Show(Strings.ExpiredQuotePromotion, Strings.PromotionExpired, MessageBoxButtons.OK);
									oTempNewQuote.oCurrentOpenQuote.PromotionID = 0;
									bUpdatePKNeeded = true;
								}
								else if (oPromotion != null && oPromotion.Deleted) // The Promotion deleted
								{
									ZALDETIABox.Show(Strings.DeletedQuotePromotion, Strings.PromotionDeleted, MessageBoxButtons.OK);
									oTempNewQuote.oCurrentOpenQuote.PromotionID = 0;
									bUpdatePKNeeded = true;
								}
							}

							// Any line item promotion expiring before the effective date queues
							// the update; the line item promotions themselves are not changed
							// here.
							if (GetEarliestLineItemPromotionExpirationDate(oTempNewQuote.oCurrentOpenQuote, AppObject.DataAccess) < effectiveDate)
							{
								ZALDETIABox.Show(Strings.ExpiredLineItemPromotion, Strings.PromotionExpired, MessageBoxButtons.OK);
								bUpdatePKNeeded = true;
							}
							var bDeleteLineItemPromotions = HaveDeletedLineItemPromotion(oTempNewQuote.oCurrentOpenQuote, AppObject.DataAccess);
							if (bDeleteLineItemPromotions)
							{
								ZALDETIABox.Show(Strings.DeletedLineItemPromotions, Strings.PromotionDeleted, MessageBoxButtons.OK);
								bUpdatePKNeeded = true;
							}

							if (bUpdatePKNeeded)
							{
								// One line item update covers every reason found above, and the
								// entry is marked Heavy dirty so the changes count as unsaved.
								PerformUpdateLineItems(oTempNewQuote.oCurrentOpenQuote, true, false, true, true, false, false, false, null, System.Globalization.CultureInfo.InvariantCulture.LCID);
								oTempNewQuote.eIsDirty = DirtyStatus.Heavy;
							}
						}

					}

					if (AppObject.AppConfig.AlertUsersOfLineItemsInProduction)
					{
						string sLines = "";
						foreach (clsLineItemMaster oLineItemMaster in oTempNewQuote.oCurrentOpenQuote.LineItemMasters)
						{
							foreach (clsLineItem oLineItem in oLineItemMaster.LineItems)
							{
								if (oLineItem.productionStatus == ProductionStatus.Released)
								{
									sLines += oLineItemMaster.NumberForDisplay.ToString() + "-" + oLineItem.Number.ToString() + "\n";
								}
							}
						}
						if (sLines.Length > 0)
						{
							MessageBox.Show(Strings.TheFollowingLineItemsAreInProduction + sLines + Strings.PleaseContactTheManufacturingManagerBeforeMakingAnyChangesToThisQuote, Strings.LineItemsInProduction, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
						}
					}

					// The entry enters the map before the AfterQuoteOpen hook runs, so a veto from
					// the hook is still cleaned up through ResetQuote.
					m_oCQ[gQuoteID] = oTempNewQuote;
					projectControl1.Focus();

					if (!m_oProgrammingPoints.AfterQuoteOpen(oTempNewQuote.oCurrentOpenQuote, AppObject))
					{
						ResetQuote(oTempNewQuote.oCurrentOpenQuote);
						return;
					}
					Form_UpdateTheWorld(oTempNewQuote.oCurrentOpenQuote, TabToDisplay);

					if (AppObject.User.Manufacturer)
					{
						AppObject.LocalDataAccess.UpdateUserRecentQuotesTable(gQuoteID, AppObject.User.UserID);
					}

					// For a manufacturer quote opened with a lock, the lock is released again when
					// the server reports it as a read-only lock.
					if (oTempNewQuote.eOpenedLockStatus == OpenedLockStatus.OpenAndLock && oTempNewQuote.oCurrentOpenQuote != null && AppObject.User.Manufacturer && AppObject.RemoteDataAccessSQL != null)
					{
						var lockReason = AppObject.RemoteDataAccessSQL.QuoteLocked(oTempNewQuote.oCurrentOpenQuote.QuotationID); // BR08796
						if (lockReason == LockReason.ReadOnly)
						{
							AppObject.RemoteDataAccessSQL.UnlockQuote(oTempNewQuote.oCurrentOpenQuote.QuotationID, AppObject.RemoteDataAccessSQL.UserID);
						}
					}

					if (oTempNewQuote.oCurrentOpenQuote != null)
					{
						//displays client notes (if any) after the quote is open
						if (displayClientWarnings && AppObject.User.Manufacturer && AppObject.RemoteDataAccessSQL.ClientNoteCount(m_oQuoteControl.CurrentQuote.ClientID, ClientNoteTypes.Warning) > 0)
						{
							FormDisplayClientNotes oForm = new FormDisplayClientNotes(this.Icon, AppObject.RemoteDataAccessSQL.GetClientNotes(m_oQuoteControl.CurrentQuote.ClientID, ClientNoteTypes.Warning));
							oForm.ShowDialog(this);
						}

						//Create a copy of the quote upon open to use in perfsp when a ship date changes.
						//This performs a save upon a ship date change for warranty lines. 
						if (oTempNewQuote.oCurrentOpenQuote.WarrantyInfo != null
							&& oTempNewQuote.oCurrentOpenQuote.WarrantyInfo.ContainsData
							&& oTempNewQuote.oCurrentOpenQuote.FirstOrderDate > DateTime.MinValue)
						{
							// A copy made by serializing and deserializing the quote is kept in
							// oQuoteCopy. This happens only for ordered quotes with warranty data,
							// and only when saving on a ship date change is allowed.
							if (AppObject.AppConfig.AllowSaveOnShipDateChangeWhenWarrantied)
							{
								oQuoteCopy = new clsQuotation();
								oQuoteCopy.LoadSerialization(oTempNewQuote.oCurrentOpenQuote.GetSerialization(true));
							}
						}
					}

					//this section of code was added because we were trying to edit the name of the primary contact fields
					//the user would click and edit, then press tab inside the grid, this would result in the user being taken to the contacts tab for
					//adding a primary contact.
					if (oTempNewQuote.oCurrentOpenQuote.clientinfo != null
						&& (!string.IsNullOrEmpty(oTempNewQuote.oCurrentOpenQuote.clientinfo.ShipName) || !string.IsNullOrEmpty(oTempNewQuote.oCurrentOpenQuote.clientinfo.GenName)))
					{
						//if any contact info exists, don't check the box
						m_oQuoteControl.SetCreateContactCheckVisible(oTempNewQuote.oCurrentOpenQuote.QuotationID, false);
					}
					else
					{
						// With neither a ship name nor a general name, the create-contact check
						// follows the reverse-contact-creation setting; if either name exists, the
						// check is hidden.
						m_oQuoteControl.SetCreateContactCheckVisible(oTempNewQuote.oCurrentOpenQuote.QuotationID, AppObject.AppConfig.AllowReverseContactCreation);
					}
					//end section

					int iOriginalPriceBook = oTempNewQuote.oCurrentOpenQuote.PriceBook;
					// Check the price book
					// don't verify price book if we are in service mode
					if (!m_oQuoteBusinessLogic.VerifyPriceBook(oTempNewQuote.oCurrentOpenQuote, serviceRequest, false, this))
					{
						// A false result from VerifyPriceBook marks the entry Heavy dirty and
						// writes it back into the map. Lines are refreshed only when the price
						// book number actually changed, for example from 2 to 5.
						oTempNewQuote.eIsDirty = DirtyStatus.Heavy;
						m_oCQ[oTempNewQuote.oCurrentOpenQuote.QuotationID] = oTempNewQuote;
						if (iOriginalPriceBook != oTempNewQuote.oCurrentOpenQuote.PriceBook)
						{
							// refresh any pricing
							m_oQuoteControl.RefreshLines(oTempNewQuote.oCurrentOpenQuote);
						}
					}
				}
				else
				{
					// The load failed, so the open stops here, as after every other failed check.
					ResetQuote(oTempNewQuote.oCurrentOpenQuote);
					return;
				}

				// Forced updates are turned off for invoiced, voided and read-only quotes,
				// whatever the setting says.
				bool bForcePKUpdate = AppObject.AppConfig.ForcePKUpdateWhenOpeningQuotes;

				if (bForcePKUpdate)
				{
					if (oTempNewQuote.oCurrentOpenQuote.Status == QuoteStatus.Invoiced ||
						oTempNewQuote.oCurrentOpenQuote.Status == QuoteStatus.Voided ||
						oTempNewQuote.oCurrentOpenQuote.ReadOnly)
					{
						bForcePKUpdate = false;
					}
				}

				// keep the original line items to calculate the differences due to price changes
				LineItemMasterList oOriginalLineItems = new LineItemMasterList();

				// The && binds tighter than ||. The snapshot is therefore taken when a forced
				// update and the updated-prices view are both on, or whenever forced pricing on
				// open is on; otherwise the list stays empty. Masters are cloned with their
				// numbers so that prices can later be matched by line item ID.
				if (bForcePKUpdate && AppObject.AppConfig.ShowUpdatedPricesAfterOpenQuote || 	AppObject.AppConfig.ForcePricingUpdateWhenOpeningQuote)
				{
					foreach (clsLineItemMaster oLineItemMaster in oTempNewQuote.oCurrentOpenQuote.LineItemMasters)
					{
						oOriginalLineItems.Add(oLineItemMaster.SmartClone(oLineItemMaster.Number, false, false, true));
					}
				}

				//Whether the quote will be updated here or should be done on a different information
				if (bForcePKUpdate)
				{
					// The forced update runs only when the quote is unlocked or locked read-only.
					LockReason lockReason = oDataAccess.QuoteLocked(gQuoteID); // BR08796
					if (lockReason == LockReason.NotLocked || lockReason == LockReason.ReadOnly)
					{
						OnUpdatePK(gQuoteID, false);
					}
				}

				// Read-only and imported quotes skip all the repricing and pricing dialogs below.
				if (!(oTempNewQuote.oCurrentOpenQuote.ReadOnly || oTempNewQuote.oCurrentOpenQuote.Status == QuoteStatus.Imported))
				{
					bool bPricingUpdated = false;

					// update margin - this will update the listprice if the codes change
					if (oTempNewQuote.eIsDirty == DirtyStatus.None
						&& AppObject.AppConfig.ForcePricingUpdateWhenOpeningQuote)
					{
						for (int iMaster = 0; iMaster < oTempNewQuote.oCurrentOpenQuote.LineItemMasters.Count; iMaster++)
						{
							clsLineItemMaster oLineItemMaster = oTempNewQuote.oCurrentOpenQuote.LineItemMasters[iMaster];

							BeforeUpdateMarginParameters oPreUpdateMarginParameters =
								new BeforeUpdateMarginParameters(BeforeUpdateMarginParametersTypes.LineItemMaster,
							oTempNewQuote.oCurrentOpenQuote, oLineItemMaster, null, AppObject);

							m_oProgrammingPoints.BeforeUpdateMargin(oPreUpdateMarginParameters);

							AppObject.UpdateMarginFromQuote(oLineItemMaster, oTempNewQuote.oCurrentOpenQuote, true, AppObject.UseCustomerListPriceCodes(oTempNewQuote.oCurrentOpenQuote.ClientID));

							AfterUpdateMarginParameters oPostUpdateMarginParameters =
								new AfterUpdateMarginParameters(AfterUpdateMarginParametersTypes.LineItemMaster,
							oTempNewQuote.oCurrentOpenQuote, oLineItemMaster, null, AppObject);

							m_oProgrammingPoints.AfterUpdateMargin(oPostUpdateMarginParameters);
						}
						// #8299- Update MarginTiered promotion discounts. 
						PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, oTempNewQuote.oCurrentOpenQuote, AppObject, AppObject.UseCustomerListPriceCodes(oTempNewQuote.oCurrentOpenQuote.ClientID));
						// Each line item is matched to the snapshot by LineItemID. A price that
						// differs once rounded to cents, or a line with no match, sets
						// bPricingUpdated and ends the scan.
						for (int iMaster = 0; iMaster < oTempNewQuote.oCurrentOpenQuote.LineItemMasters.Count; iMaster++)
						{
							clsLineItemMaster oLineItemMaster = oTempNewQuote.oCurrentOpenQuote.LineItemMasters[iMaster];
							if (!bPricingUpdated)
							{

								foreach (clsLineItem oLineItem in oLineItemMaster.LineItems)
								{
									bool bFoundMatch = false;
									foreach (clsLineItemMaster oOriginalLineItemMaster in oOriginalLineItems)
									{
										foreach (clsLineItem oOriginalLineItem in oOriginalLineItemMaster.LineItems)
										{
											if (oLineItem.LineItemID == oOriginalLineItem.LineItemID)
											{
												// The new price is rounded to 4 decimals and then to
												// 2; the old price goes straight to 2. For example,
												// 10.004 becomes 10.00 against an old 10.00, so no
												// change, while 10.006 becomes 10.01, which counts
												// as a change.
												if (System.Math.Round(System.Math.Round(oLineItem.CustomerPrice, 4), 2)
													!= System.Math.Round(oOriginalLineItem.CustomerPrice, 2))
												{
													bPricingUpdated = true;
												}

												bFoundMatch = true;
												break;
											}
										}
										if (bFoundMatch)
										{
											break;
										}
									}
									// A line item absent from the snapshot counts as a pricing
									// change.
									bPricingUpdated |= !bFoundMatch;
									if (bPricingUpdated)
									{
										break;
									}
								}
							}
						}
						if (bPricingUpdated && m_oQuoteControl.CurrentQuote != null)
						{
							// RefreshLines and the header refresh are invoked on the quote
							// control's thread, and the current quote is then flagged dirty.
							MasterControl.UpdateControlDelegate oSetupBlankQuoteDelegate =
								new MasterControl.UpdateControlDelegate(this.m_oQuoteControl.RefreshLines);
							// Invoke this call back on the control's thread.
							this.m_oQuoteControl.Invoke(oSetupBlankQuoteDelegate, new object[] {
																					   this.m_oQuoteControl.CurrentQuote});

							MasterControl.LineItemsChangedRefreshQuoteHeaderDelegate oLineItemsChangedDelegate =
								new MasterControl.LineItemsChangedRefreshQuoteHeaderDelegate(this.m_oQuoteControl.LineItemsChangedRefreshQuoteHeader);
							this.m_oQuoteControl.Invoke(oLineItemsChangedDelegate);

							this.m_oQuoteControl.CurrentQuote.OnSetQuoteDirty(true, this.m_oQuoteControl.CurrentQuote);
						}
					}

					// The updated-prices window is built against the snapshot and shown modally
					// only when it detects changes. It is skipped when customer prices are hidden
					// for the client.
					if (AppObject.AppConfig.ShowUpdatedPricesAfterOpenQuote && !AppObject.HideCustomerPrice(oTempNewQuote.oCurrentOpenQuote.ClientID, false))
					{
						// Get the pricing in the quote now.
						UpdatePKWPF frmUpdatePK =
							new UpdatePKWPF(oTempNewQuote.oCurrentOpenQuote, AppObject, oOriginalLineItems,
							AppObject.AppConfig.SystemNameCustomerPriceSingular,
							System.Globalization.CultureInfo.CurrentCulture);

						ZALDETIA.CommonLibrary.UIHelper.SetWPFWindowWithWinFormsParentWindow(frmUpdatePK,
							this.FindForm());

						//only show this update pk form if the changes are detected
						if (frmUpdatePK.ChangesDetected)
						{
							// This needs to be shown modal.
							frmUpdatePK.ShowDialog();
						}
					}
					// Manufacturer users read the last update results from the SQL data access;
					// other users read them from the remote data access only when the network is
					// available. Otherwise oUpdatePKResults stays null and no window opens.
					if (AppObject.AppConfig.ShowLastUpdatePKResultsAfterQuoteOpen)
					{
						UpdatePKResultDictionary oUpdatePKResults = null;
						if (AppObject.User.Manufacturer)
						{
							oUpdatePKResults = AppObject.RemoteDataAccessSQL.GetUpdatePKResultsForQuote(oTempNewQuote.oCurrentOpenQuote.QuotationID);
						}
						else if (AppObject.NetworkIsAvailable)
						{
							oUpdatePKResults = AppObject.RemoteDataAccess.GetUpdatePKResultsForQuote(oTempNewQuote.oCurrentOpenQuote.QuotationID);
						}

						ZALDETIA.UpdatePK.UpdateLineItemsShared.RemovePricingChangesFromResults(oUpdatePKResults, AppObject, oTempNewQuote.oCurrentOpenQuote);

						// The window opens only when results remain after the filtering call
						// above.
						if (oUpdatePKResults != null && oUpdatePKResults.Count > 0)
						{
							System.Windows.Window oForm = new UpdatePKWPF(oTempNewQuote.oCurrentOpenQuote, AppObject, oUpdatePKResults);
							ZALDETIA.CommonLibrary.UIHelper.SetWPFWindowWithWinFormsParentWindow(oForm, this.FindForm());
							oForm.ShowDialog();
						}
					}
				}

				// The impersonation warning shows at the end of every open that reaches this
				// point.
				if (AppObject.User.ImpersonatedSession)
				{
					MessageBox.Show(Strings.ImpersonateSessionOpenMessage, Strings.ImpersonateSessionWarningTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
			}
			else
			{
				// When the pre-checks fail, nothing was loaded, so only the project control's
				// selection is cleared.
				projectControl1.UnSelectQuote();
			}

			return;
		}

		/// <summary>
		/// Recalculates the vendor quotes of the given quote.
		/// </summary>
		/// <param name="oQuote">the current quote</param>
		private void UpdateVendorQuotes(clsQuotation oQuote)
		{
			ProcessVendorQuotes(oQuote, false);
		}

		/// <summary>
		/// Runs one remote action for every quote of each vendor listed on oQuote: a save when
		/// SavingQuote is true, a recalculation otherwise. Remote failures are gathered and shown
		/// together at the end, and quote errors reported by vendors are listed in a single message
		/// box. Nothing happens when the quote has no vendor quotes.
		/// </summary>
		private void ProcessVendorQuotes(clsQuotation oQuote, bool SavingQuote)
		{
			// Set up an arraylist to hold any error messages from the dealer vendor side
			ZALDETIA.CommonLibrary.Quotation.DealerVendorMessageList colExistingDealerVendorErrorMessages = new ZALDETIA.CommonLibrary.Quotation.DealerVendorMessageList();

			ZALDETIA.CommonLibrary.Quotation.DealerVendorQuoteList oVendorQuoteList = oQuote.DealerVendors.GetVendorList();

			// To determine if any of the vendor quotes show having errors, this dictionary
			// will be used solely to collect vendor names and their accompanying error message
			// if any exist.
			Dictionary<Guid, string> dcDVQuotesWithErrors = new Dictionary<Guid, string>();

			DealerVendorRemoteDataAccessOutputParameter oDealerVendorRemoteDataAccessOutputParameter = new DealerVendorRemoteDataAccessOutputParameter();

			if (oVendorQuoteList.Count > 0)
			{
				var oTemp = (AppObject.VendorProcessList as DealerVendorProcessList);

				// The vendor processes the quote needs are started before any of them is looked up
				// in the loop.
				oTemp.StartNeededVendors(oQuote, true, AppObject.NetworkIsAvailable);

				foreach (ZALDETIA.CommonLibrary.Quotation.DealerVendorQuote oDealerVendorQuote in oVendorQuoteList)
				{
					DealerVendorProcess oDVP = oTemp.GetVendor(oDealerVendorQuote.VendorID);
					// Every quote belonging to this vendor is processed, looked up by the vendor
					// process ID.
					ZALDETIA.CommonLibrary.Quotation.DealerVendorQuoteList quoteList = oQuote.DealerVendors.GetQuoteList(oDVP.ID);

					string strVendorName = AppObject.DataAccess.GetDealerVendorName(oDealerVendorQuote.VendorID);

					foreach (ZALDETIA.CommonLibrary.Quotation.DealerVendorQuote vendorQuote in quoteList)
					{
						bool bSuccessActionSuccessful = false;
						bool bRemoteDataAccessVariablesSet = true;
						if (SavingQuote)
						{
							DealerVendorRemoteDataAccessInputParameter oDealerVendorRemoteDataAccessInputParameter =
							new DealerVendorRemoteDataAccessInputParameter();
							oDealerVendorRemoteDataAccessInputParameter.QuoteInputData =
								new QuoteInputData(RunFunctionAction.SaveVendorQuote);
							oDealerVendorRemoteDataAccessInputParameter.QuoteInputData.QuoteID = vendorQuote.QuoteID;
							oDealerVendorRemoteDataAccessInputParameter.VendorQuote = vendorQuote;

							bSuccessActionSuccessful = oTemp.RunDealerVendorRemoteDataAccessFunction(AppObject.AppConfig, oDVP, RunFunctionAction.SaveVendorQuote,
																		oDealerVendorRemoteDataAccessInputParameter,
																		out oDealerVendorRemoteDataAccessOutputParameter,
																		out bRemoteDataAccessVariablesSet);
							// Process the quote back
							if (oDealerVendorRemoteDataAccessOutputParameter.LastServerUpdate != DateTime.MinValue)
							{
								vendorQuote.Quote.LastServerUpdate = oDealerVendorRemoteDataAccessOutputParameter.LastServerUpdate;
								vendorQuote.QuoteXML = vendorQuote.Quote.GetSerialization(true);
							}
						}
						else
						{
							DealerVendorRemoteDataAccessInputParameter oDealerVendorRemoteDataAccessInputParameter =
								new DealerVendorRemoteDataAccessInputParameter();
							oDealerVendorRemoteDataAccessInputParameter.QuoteInputData =
								new QuoteInputData(RunFunctionAction.CalculateVendorQuote);
							oDealerVendorRemoteDataAccessInputParameter.QuoteInputData.QuoteID = vendorQuote.QuoteID;
							oDealerVendorRemoteDataAccessInputParameter.VendorQuote = vendorQuote;
							bSuccessActionSuccessful = oTemp.RunDealerVendorRemoteDataAccessFunction(AppObject.AppConfig, oDVP, RunFunctionAction.CalculateVendorQuote,
																		oDealerVendorRemoteDataAccessInputParameter,
																		out oDealerVendorRemoteDataAccessOutputParameter,
																		out bRemoteDataAccessVariablesSet);
						}

						// When the remote call did not set its output variables, this vendor quote
						// is skipped with no error message and no merge.
						if (bRemoteDataAccessVariablesSet)
						{
							if (!bSuccessActionSuccessful)
							{
								// Failures add the vendor's error messages to the summary shown
								// after the loop.
								colExistingDealerVendorErrorMessages.AddRange(
									CreateDealerVendorMessages(oDVP.DealerVendorRemoteDataAccess.ErrorMessages, oDVP.Name, vendorQuote.Quote));
							}
							else
							{
								if (oDealerVendorRemoteDataAccessOutputParameter.SerializedQuoteXML != null)
								{
									DealerVendorHelperFunctions oDVP2 = new DealerVendorHelperFunctions(oDVP.ID);
									ZALDETIA.CommonLibrary.Quotation.clsQuotation oExistingVendorQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
									// The vendor's copy of the quote is rebuilt from the returned
									// XML so it can be compared with the local one.
									oExistingVendorQuote.LoadSerialization(oDealerVendorRemoteDataAccessOutputParameter.SerializedQuoteXML);

									//this is just here for error reporting, storing the group
									//of errors, and we'll tell the user all at once after
									//the loop finishes
									if (oExistingVendorQuote.QuoteErrorMessage != string.Empty)
									{
										// Each entry reads as vendor name, quote number and error
										// message, and is keyed by the vendor quote ID.
										dcDVQuotesWithErrors.Add(vendorQuote.QuoteID, strVendorName + ", " + oExistingVendorQuote.QuoteNumber + " - " + oExistingVendorQuote.QuoteErrorMessage);
									}

									// Differing server update times mean the local vendor quote is
									// out of date. Answering Yes merges the vendor's copy into the
									// quote; answering No marks every line item master for
									// vendor-independent pricing.
									if (vendorQuote.Quote.LastServerUpdate != oExistingVendorQuote.LastServerUpdate)
									{
										System.Text.StringBuilder oMessageToTheUser = new System.Text.StringBuilder();
										oMessageToTheUser.AppendLine(string.Format(Strings.VendorQuoteErrorMessage, strVendorName));
										oMessageToTheUser.AppendLine(Strings.TheLocalCopyOfYourQuoteIsOutOfDate);
										oMessageToTheUser.AppendLine("");
										oMessageToTheUser.AppendLine(Strings.UpdateQuoteFromVendorMessage);
										if (ZALDETIABox.Show(oMessageToTheUser.ToString(), Strings.VendorSaveError, MessageBoxButtons.YesNo) == DialogResult.Yes)
										{
											oDVP2.MergeQuoteExistingVendorQuote(oQuote, oExistingVendorQuote, vendorQuote, AppObject.User.UserContext);
										}
										else
										{
											foreach (clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
											{
												oLineItemMaster.VendorIndependentPricing = true;
											}
										}
									}

									//this is dealing with the vendor quote we've modified locally
									//we need to set it dirty since we pushed information back into the DVQ
									CurrentQuote oQuoteTemp = m_oCQ[oQuote.QuotationID];
									// Whenever a vendor quote comes back, the open entry is read
									// from the map, marked Heavy dirty and written back.
									oQuoteTemp.eIsDirty = DirtyStatus.Heavy;
									m_oCQ[oQuote.QuotationID] = oQuoteTemp;
								}
							}
						}
					}
				}


				if (dcDVQuotesWithErrors.Count > 0)
				{
					System.Text.StringBuilder oMessageToTheUser = new System.Text.StringBuilder();
					oMessageToTheUser.AppendLine(Strings.TheFollowingVendorsHaveQuoteErrors);
					foreach (string strTemp in dcDVQuotesWithErrors.Values)
					{
						oMessageToTheUser.AppendLine(strTemp);
					}

					oMessageToTheUser.AppendLine(Strings.PleaseGoToTheVendorQuotesTabToViewMoreDetails);
					ZALDETIABox.Show(oMessageToTheUser.ToString(), Strings.LoadingVendorQuotes);
				}

				//After all the vendor quotes are done running, we need to switch back to our process
				SetFocusToOurProcess();

				// Errors gathered from failed remote calls are shown after focus has been switched
				// back to this process.
				this.DisplayRemoteSystemErrorMessages(colExistingDealerVendorErrorMessages);
			}
		}
		/// <summary>
		/// Saving uses the same pass with the SaveVendorQuote action, which also copies back the
		/// server update time.
		/// </summary>
		private void SaveVendorQuotes(clsQuotation oQuote)
		{
			ProcessVendorQuotes(oQuote, true);
		}

		/// <summary>
		/// Closes the given quote with arguments true and false, unlike the close calls in
		/// Current_OpenQuote. It then redraws the form for the quote control's current quote on the
		/// user's default start tab and clears the project selection, which backs out of a partly
		/// opened quote.
		/// </summary>
		private void ResetQuote(clsQuotation oQuote)
		{
			Current_CloseQuote(true, false, oQuote);
			Form_UpdateTheWorld(m_oQuoteControl.CurrentQuote, AppObject.User.ApplicationPreferences.DefaultStartTab);

			projectControl1.UnSelectQuote();
		}
	}
}
