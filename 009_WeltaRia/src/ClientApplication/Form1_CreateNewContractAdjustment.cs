/*
 * Creates contract adjustments and template options as child quotes of an existing quote. The
 * entry methods find the parent quote: contract adjustments always come from a search dialog,
 * while template options first try the open quote and the project viewer. The On... methods then
 * close the parent and create a child copy. They build a ContractAdjustmentInfo that defines the
 * selection grid's columns and hidden line items, and let programming points cancel. Next they
 * show FormLISelect and prune zero-quantity items and emptied masters from the child. Finally they
 * save the child quote and open it with its first master selected.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;

using ZALDETIA.Contacts;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.HelperClasses;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.GeneralUI;
using WeltaRia.SpecialOrder;


using ZALDETIA.CenterpointUI;

using ZALDETIA.ApplicationObject;

using ZALDETIA.RemoteDataAccessSQL;

using WeltaRia.ProgrammingPoints;
using WeltaRia.CenterpointResources;



namespace WeltaRia.ClientApplication
{
	public partial class Form1
	{
		#region Contract Adjustment methods

		/// <summary>
		/// Repeats the quote search until an adjustment is created or the user cancels. Any dialog
		/// result other than OK or Cancel reopens the search. A quote that is refused shows an
		/// error and the search runs again. Each loaded quote is unlocked at the end of its pass,
		/// including after its adjustment was created and opened.
		/// </summary>
		private void CreateNewContractAdjustment() {

			if (AppObject.ApplicationDisabled) {
				OptionDisabled();
				return;
			}
			
			bool bDone = false;
			while(!bDone) {

				FormQuoteSearch frmQQS = new FormQuoteSearch(
					AppObject.DataAccess,
					AppObject,
					AppObject.User.Manufacturer,
					true,
					false,
					false,
					false,
					false,
					false);

				frmQQS.AllowMultipleQuoteSelect	= false;

				clsQuotation quoteToAdjust = null;

				DialogResult result = frmQQS.ShowDialog(this);
				if(result == DialogResult.OK) {
					
					// Only the first selected quote is used; multiple selection is turned off
					// above.
					quoteToAdjust = oSQO.LoadQuote(
						frmQQS.QuoteGuids[0].QuoteID,
						true,
						false,
						AppObject.AppConfig.ApplicationName,
						false);

					if(quoteToAdjust != null) {

						// Only a top-level quote can be adjusted. A contract adjustment, credit,
						// return or other child quote is refused, and its type is named in the
						// error.
						if(quoteToAdjust.ChildType == ChildQuoteTypes.None) {

							//
							// Is this client allowed to make CAs?
							bool bAllowThisClient = AppObject.RemoteDataAccessSQL.GetClientContractAdjustments(quoteToAdjust.ClientID);

							if (!bAllowThisClient) {
								ZALDETIABox.Show(Strings.ContractAdjustmentsAreNotEnabledForThisClient, Strings.Error);
							} else {
								bDone = true;

								// Open the quote
								OnCreateNewContractAdjustment(quoteToAdjust);
							}
						}
						else {
							string sType = string.Empty;
							switch(quoteToAdjust.ChildType) {
								case ChildQuoteTypes.ContractAdjustment:
									sType = "contract adjustment";
									break;
								case ChildQuoteTypes.Credit:
									sType = "credit";
									break;
								case ChildQuoteTypes.Return:
									sType = "return";
									break;
								default:
									// Other child types show their enum name, for example
									// TemplateOption.
									sType = quoteToAdjust.ChildType.ToString();
									break;
							}

							ZALDETIABox.Show(Strings.CannotCreateAContractAdjustmentForA + sType, Strings.Error);
						}

						AppObject.DataAccess.UnlockQuote(quoteToAdjust.QuotationID, AppObject.DataAccess.UserID);
					}
				}
				else if(result == DialogResult.Cancel) {
					bDone = true;
				}
			}
		}

		/// <summary>
		/// Turns the picked quote into a contract adjustment child. Each step can stop the process:
		/// closing the parent, the open hook, the line item dialog, and the save hook.
		/// </summary>
		private void OnCreateNewContractAdjustment(clsQuotation QuoteToAdjust) {

			clsQuotation childQuote = null;

			// Close before creating the adjustment
			if(!Current_CloseQuote(true,
					false,
					QuoteToAdjust)) {
				// If the parent cannot be closed, no child quote is created.
				return;
			}

			QuoteServiceOrderHelper.ApplyBrandFiltering(AppObject, QuoteToAdjust);

			// The child's removed-line-item flag is true only when vendor-independent pricing
			// changes are set to EnterPricing.
			bool bChildRemovedLI = (AppObject.AppConfig.AllowVendorIndependentPricingChanges == 
				AllowVendorIndependentPricingChanges.EnterPricing);
			childQuote = QuoteToAdjust.CreateChildQuote(ChildQuoteTypes.ContractAdjustment, bChildRemovedLI);

			ContractAdjustmentInfo setup = GetContractAdjustmentFormSetup(QuoteToAdjust, childQuote);

			// At this point the parent is already closed but nothing has been saved, so cancelling
			// here leaves no adjustment behind.
			if(!m_oProgrammingPoints.BeforeContractAdjustmentOpen(setup)) {

				//programming point returned false so do not continue
				return;
			}

			// get line item select form ready
			FormLISelect formLISelect = new FormLISelect(m_oProgrammingPoints, AppObject, QuoteToAdjust, childQuote, setup.HiddenLineItemIDs, setup.LISelectSetup);
			formLISelect.Title = Strings.ContractAdjustment;

			// Cancelling the selection discards childQuote unsaved.
			if(formLISelect.ShowDialog(this) == DialogResult.OK) {

				childQuote.ChildType = ChildQuoteTypes.ContractAdjustment;

				List<clsLineItem> lisToRemove = new List<clsLineItem>();
				List<clsLineItemMaster> limsToRemove = new List<clsLineItemMaster>();

				// Masters that came from a quote template are left as they are. In the other
				// masters, zero-quantity items are dropped and every remaining item is made
				// negative.
				foreach(clsLineItemMaster lim in childQuote.LineItemMasters) {

					if(!lim.isFromQuoteTemplate) {

						foreach(clsLineItem item in lim.LineItems) {
							if(item.Quantity == 0) {
								lisToRemove.Add(item);
							}
							else {
								item.SetQuantityNegative(true, true);
							}
						}

						// Items are collected first and removed afterwards so LineItems is not
						// changed while it is being enumerated.
						foreach(clsLineItem item in lisToRemove) {
							lim.LineItems.Remove(item);
						}

						lisToRemove.Clear();
						if(lim.LineItems.Count == 0) {
							limsToRemove.Add(lim);
						}
						else {
							lim.ContractAdjustment = true;
							// The master takes the quantity of its first remaining item, which is
							// already negative by now.
							lim.Quantity = (lim.LineItems[0] as clsLineItem).Quantity;

							// find the parent lineitemmaster
							foreach(clsLineItemMaster limCA in QuoteToAdjust.LineItemMasters) {

								// this is the parent
								if(lim.SourceLineItemMaster == limCA.LineItemMasterID) {
									// The matching master on the parent, found by
									// SourceLineItemMaster, is flagged as well, so both sides
									// record the adjustment.
									limCA.ContractAdjustment = true;
									break;
								}
							}
						}
					}
				}

				foreach(clsLineItemMaster lim in limsToRemove) {
					childQuote.LineItemMasters.Remove(lim);
				}

				childQuote.ResetLineItemMasterNumber();
				childQuote.IsAlternateQuote = false;

				// If the save hook returns false, the child is neither saved nor opened. Otherwise
				// the after-save hook runs before the child is opened.
				if(m_oProgrammingPoints.BeforeContractAdjustmentSave(setup)) {

					SaveChildQuote(QuoteToAdjust, childQuote);
					m_oProgrammingPoints.AfterContractAdjustmentSave(setup);

					Current_OpenQuote(
						childQuote.QuotationID,
						true,
						AppObject.User.ApplicationPreferences.DefaultStartTab,
						false,
						true,
						false,
						false,
						true,
						string.Empty,
						false);
				
					// Select the first LineItemMaster
					if(childQuote.LineItemMasterCount() > 0) {
						m_oQuoteControl.SelectLineItemMaster(childQuote.LineItemMasters[0].LineItemMasterID, childQuote.QuotationID);
					}
				}

			}

		}

		/// <summary>
		/// Builds the selection grid for a contract adjustment with six columns: original number,
		/// available quantity, selected quantity, description, room comments and panel. It hides
		/// separate-price lines, hidden lines and template-originated adjusted lines. It also
		/// strips ResearchRequired items from the child quote.
		/// </summary>
		private ContractAdjustmentInfo GetContractAdjustmentFormSetup(clsQuotation quoteToAdjust, clsQuotation childQuote) {

			ContractAdjustmentInfo info = new ContractAdjustmentInfo(AppObject);

			info.QuoteToAdjust	= quoteToAdjust;
			info.ChildQuote		= childQuote;

			info.LISelectSetup.SQDs = new List<object>(6);

			// Original #
			SQDColOriginalLineNumber sqdOriginalLineNumbers = new SQDColOriginalLineNumber();
			info.LISelectSetup.SQDs.Add(sqdOriginalLineNumbers);

			// Current
			List<ChildQuoteTypes> ChildTypesToSumQuantities = new List<ChildQuoteTypes>();
			ChildTypesToSumQuantities.Add(ChildQuoteTypes.Return);
			ChildTypesToSumQuantities.Add(ChildQuoteTypes.ContractAdjustment);
			// Returns rows keyed by SourceLineItem with a Used amount, summed over the quote's
			// Return and ContractAdjustment children; the Available column is built from it.
			DataSet dsSumOfLineItems = info.AppObject.RemoteDataAccessSQL.SumOfLineItems(info.QuoteToAdjust.QuotationID, ChildTypesToSumQuantities);

			SQDColAvailableQuantity sqdCurrentQuantity = new SQDColAvailableQuantity(dsSumOfLineItems);
			sqdCurrentQuantity.Name = "Available";
			sqdCurrentQuantity.DataFieldColumn.Width = 60;
			info.LISelectSetup.SQDs.Add(sqdCurrentQuantity);

			// Selected
			info.LISelectSetup.SQDs.Add(new SQDColSelectedQuantity());

			// Description
			info.LISelectSetup.SQDs.Add(new SQDColDescription());

			// Comments
			SQDColRoomComments sqdRoom = new SQDColRoomComments(info.AppObject.AppConfig.CommentRoomFieldTitle, true);
			sqdRoom.DataFieldColumn.Width = 223;
			info.LISelectSetup.SQDs.Add(sqdRoom);

			// Panel
			ContractAdjustmentPanelMain sqdPanel = new ContractAdjustmentPanelMain(info.AppObject, info.QuoteToAdjust);
			info.LISelectSetup.SQDs.Add(sqdPanel);

			foreach(clsLineItemMaster lim in info.QuoteToAdjust.LineItemMasters) {

				foreach(clsLineItem li in lim) {

					if(li.Installable == Installable.SeparatePrice || li.HiddenLine) {
						info.HiddenLineItemIDs.Add(li.LineItemID);
					}

					// Keep track of quote template contract adjustment items
					if(lim.ContractAdjustment && lim.isFromQuoteTemplate) {

						bool bFound = false;
						// Only the first row whose SourceLineItem matches is changed, because of
						// the break.
						foreach(DataRow row in dsSumOfLineItems.Tables[0].Rows) {
							if(row["SourceLineItem"] != DBNull.Value) {
								Guid gSourceLineItem = (Guid) row["SourceLineItem"];
								if(gSourceLineItem.Equals(li.SourceLineItem)) {
									float fUsed = Convert.ToSingle(row["Used"]);
									
									// deduct from user
									fUsed -= li.Quantity;
									
									row["Used"] = fUsed;
									bFound = true;
									break;
								}
							}
						}

						if(!bFound) {
							DataRow rNew = dsSumOfLineItems.Tables[0].NewRow();
							rNew["SourceLineItem"] = li.SourceLineItem;
							rNew["Used"] = (li.Quantity * -1);
							dsSumOfLineItems.Tables[0].Rows.Add(rNew);
						}

						// This item belongs to the quote tempate so it can't be used in a contract adjustment
						info.HiddenLineItemIDs.Add(li.LineItemID);
					}
				}
			}
			

			List<clsLineItem> lisToRemove		= new List<clsLineItem>();
			List<clsLineItemMaster> limsToRemove = new List<clsLineItemMaster>();

			// ResearchRequired items cannot go into the adjustment. Masters left with no items are
			// removed after the loop, so the collection is not changed while it is being
			// enumerated.
			foreach(clsLineItemMaster lim in info.ChildQuote.LineItemMasters) {

				// The list is cleared for each master so removals from one master do not carry
				// over to the next.
				lisToRemove.Clear();

				foreach(clsLineItem li in lim) {
					if(li.productionStatus == ProductionStatus.ResearchRequired) {
						lisToRemove.Add(li);
					}
				}

				foreach(clsLineItem li in lisToRemove) {
					lim.LineItems.Remove(li);
				}

				if(lim.LineItems.Count == 0) {
					limsToRemove.Add(lim);
				}
			}

			foreach(clsLineItemMaster lim in limsToRemove) {
				info.ChildQuote.LineItemMasters.Remove(lim);
			}

			return info;
		}

		#endregion


		#region Template Option Methods

		/// <summary>
		/// Picks the parent template in this order: the open quote if it is a template, then the
		/// project viewer selection, then a search restricted to templates.
		/// </summary>
		private void CreateNewTemplateOption() {

			if(AppObject.ApplicationDisabled) {
				OptionDisabled();
				return;
			}

			if(m_oQuoteControl.CurrentQuote != null &&
				m_oQuoteControl.CurrentQuote.Status == QuoteStatus.QuoteTemplate) {

				OnCreateNewTemplateOption(m_oQuoteControl.CurrentQuote);
				return;
			}
			else {
				// if someone is trying to select from proj viewer
				// so look in the projectControl1 object for the current value.
				clsQuotation parentTemplate;
				clsQuotation childQ;
				projectControl1.GetSelectedParentChildQuote(out parentTemplate, out childQ);
				if(childQ != null) {
					// A selected child replaces the parent. If that child is not a template, the
					// search runs even when its parent is one.
					parentTemplate = childQ;
				}

				if(parentTemplate != null && parentTemplate.Status == QuoteStatus.QuoteTemplate) {
					OnCreateNewTemplateOption(parentTemplate);
					return;
				}
			}

			// if we haven't returned by now then we still need to show the quote search
			FormQuoteSearch frmQQS = new FormQuoteSearch(
					AppObject.DataAccess,
					AppObject,
					AppObject.User.Manufacturer,
					true,
					false,
					false,
					false,
					false,
					false);

			frmQQS.AllowMultipleQuoteSelect	= false;
			frmQQS.SearchContext = WeltaRia.WebCommon.QuoteSearchContext.Template;

			if(frmQQS.ShowDialog(this) == DialogResult.OK) {

				clsQuotation parentTemplate = oSQO.LoadQuote(
						frmQQS.QuoteGuids[0].QuoteID,
						true,
						false,
						AppObject.AppConfig.ApplicationName,
						false);

				if(parentTemplate != null) {
					OnCreateNewTemplateOption(parentTemplate);
					// Only this search path unlocks the quote, after the option has been created.
					AppObject.DataAccess.UnlockQuote(parentTemplate.QuotationID, AppObject.DataAccess.UserID);
				}
			}
		}

		/// <summary>
		/// The parent is saved and then closed before the child is made; failure at either step
		/// stops the process.
		/// </summary>
		private void OnCreateNewTemplateOption(clsQuotation ParentTemplate) {

			clsQuotation childTemplate = null;

			// Save before creating the child
			if(!Current_SaveQuote(ParentTemplate)) {
				return;
			}

			// Close template before creating the option template
			if(!Current_CloseQuote(true,
					false,
					ParentTemplate)) {
				return;
			}

			QuoteServiceOrderHelper.ApplyBrandFiltering(AppObject, ParentTemplate);

			bool bChildRemovedLI = (AppObject.AppConfig.AllowVendorIndependentPricingChanges == 
				AllowVendorIndependentPricingChanges.EnterPricing);
			childTemplate = ParentTemplate.CreateChildQuote(ChildQuoteTypes.TemplateOption, bChildRemovedLI);

			ContractAdjustmentInfo setup = GetTemplateOptionFormSetup(ParentTemplate, childTemplate);

			if(!m_oProgrammingPoints.BeforeTemplateOptionOpen(setup)) {

				//programming point returned false so do not continue
				return;
			}

			// get line item select form ready
			FormLISelect formLISelect = new FormLISelect(m_oProgrammingPoints, AppObject, ParentTemplate, childTemplate, setup.HiddenLineItemIDs, setup.LISelectSetup);
			formLISelect.Title = string.Format(Strings.TemplateOptionWindowTitle, AppObject.AppConfig.SystemNameTemplateSingular);

			if(formLISelect.ShowDialog(this) == DialogResult.OK) {

				List<clsLineItem> lisToRemove = new List<clsLineItem>();
				List<clsLineItemMaster> limsToRemove = new List<clsLineItemMaster>();

				// Unlike contract adjustments, every master is processed, including template ones.
				// Zero-quantity items are dropped, and other items keep their sign: positive items
				// go through SetQuantityPositive and negative ones through SetQuantityNegative.
				foreach(clsLineItemMaster lim in childTemplate.LineItemMasters) {

					foreach(clsLineItem item in lim.LineItems) {
						if(item.Quantity == 0) {
							lisToRemove.Add(item);
						}
						else if(item.Quantity > 0) {
							item.SetQuantityPositive(true, true);
						}
						else {
							item.SetQuantityNegative(true, true);
						}
					}

					foreach(clsLineItem item in lisToRemove) {
						lim.LineItems.Remove(item);
					}

					lisToRemove.Clear();
					if(lim.LineItems.Count == 0) {
						limsToRemove.Add(lim);
					}
					else {
						lim.ContractAdjustment = true;
						// Surviving option masters are also flagged ContractAdjustment and take
						// their first item's quantity.
						lim.Quantity = (lim.LineItems[0] as clsLineItem).Quantity;
					}
				}

				foreach(clsLineItemMaster lim in limsToRemove) {
					childTemplate.LineItemMasters.Remove(lim);
				}

				childTemplate.ResetLineItemMasterNumber();

				// This hook runs before the status is set and the child is saved; its result does
				// not stop the save.
				QuoteHelper.BeforeTemplateOptionSave(m_oProgrammingPoints, AppObject, setup.ChildQuote, setup.QuoteToAdjust.QuotationID);
				childTemplate.Status = QuoteStatus.QuoteTemplate;

				SaveChildQuote(ParentTemplate, childTemplate);

				// Mark it dirty so we can sync it down;
				if(AppObject.User != null &&
						!AppObject.User.Manufacturer) {

					if(AppObject.LocalDataAccess != null) {
						AppObject.LocalDataAccess.UpdateQuoteDirtyBit(childTemplate.QuotationID, LocalQuoteDirtyBit.Updated);
					}
				}

				Current_OpenQuote(
					childTemplate.QuotationID,
					true,
					AppObject.User.ApplicationPreferences.DefaultStartTab,
					false,
					true,
					false,
					false,
					true,
					string.Empty,
					false);

				// Select the first LineItemMaster
				if(childTemplate.LineItemMasterCount() > 0) {	
					m_oQuoteControl.SelectLineItemMaster(childTemplate.LineItemMasters[0].LineItemMasterID, childTemplate.QuotationID);
				}
			}

		}


		/// <summary>
		/// Builds the selection grid for a template option. When
		/// TemplateOptionCreationShowLineItemMaster is set, every column uses the Read workflow and
		/// the original number column is read-only. Hidden lines are separate-price lines, lines
		/// under adjusted masters when the parent is itself a template option, and lines with zero
		/// or negative quantity.
		/// </summary>
		private ContractAdjustmentInfo GetTemplateOptionFormSetup(clsQuotation parentTemplate, clsQuotation childQuote) {

			ContractAdjustmentInfo info = new ContractAdjustmentInfo(AppObject);

			info.QuoteToAdjust = parentTemplate;
			info.ChildQuote = childQuote;

			info.LISelectSetup.ShowLineItemMaster = AppObject.AppConfig.TemplateOptionCreationShowLineItemMaster;

			// always allow saving with no rows
			info.LISelectSetup.SaveWithNoRows = true;

			// never have it be read only if ordered
			info.LISelectSetup.ReadOnlyIfOrdered = false;

			info.LISelectSetup.SQDs = new List<object>(6);

			// Original #
			SQDColOriginalLineNumber sqdOriginalLineNumbers = new SQDColOriginalLineNumber();
			sqdOriginalLineNumbers.ReadOnly = AppObject.AppConfig.TemplateOptionCreationShowLineItemMaster;
			if(AppObject.AppConfig.TemplateOptionCreationShowLineItemMaster) {
				sqdOriginalLineNumbers.WorkFlow = SelectedQuoteDataWorkFlows.Read;
			}
			info.LISelectSetup.SQDs.Add(sqdOriginalLineNumbers);

			// Base
			SQDColAvailableQuantity sqdbaseQuantity = new SQDColAvailableQuantity();
			sqdbaseQuantity.Name = Strings.BaseQuantityLabel;
			if(AppObject.AppConfig.TemplateOptionCreationShowLineItemMaster) {
				sqdbaseQuantity.WorkFlow = SelectedQuoteDataWorkFlows.Read;
			}

			info.LISelectSetup.SQDs.Add(sqdbaseQuantity);

			// Selected
			SQDColSelectedQuantity sqdOptionQty = new SQDColSelectedQuantity();
			sqdOptionQty.Name = Strings.OptionQuantityLabel;
			sqdOptionQty.ForTemplateOption = true;
			sqdOptionQty.AllowNull = true;
			if(AppObject.AppConfig.TemplateOptionCreationShowLineItemMaster) {
				sqdOptionQty.WorkFlow = SelectedQuoteDataWorkFlows.Read;
			}
			info.LISelectSetup.SQDs.Add(sqdOptionQty);

			// Description
			SQDColDescription sqdDescription = new SQDColDescription();
			if(AppObject.AppConfig.TemplateOptionCreationShowLineItemMaster) {
				sqdDescription.WorkFlow = SelectedQuoteDataWorkFlows.Read;
			}
			info.LISelectSetup.SQDs.Add(sqdDescription);

			// Comments
			SQDColRoomComments sqdRoom = new SQDColRoomComments(info.AppObject.AppConfig.CommentRoomFieldTitle, true);
			sqdRoom.DataFieldColumn.Width = 223;
			if(AppObject.AppConfig.TemplateOptionCreationShowLineItemMaster) {
				sqdRoom.WorkFlow = SelectedQuoteDataWorkFlows.Read;
			}
			info.LISelectSetup.SQDs.Add(sqdRoom);

			// Panel
			TemplateOptionPanelMain sqdPanel = new TemplateOptionPanelMain(info.AppObject, info.QuoteToAdjust, info.ChildQuote);
			info.LISelectSetup.SQDs.Add(sqdPanel);

			foreach(clsLineItemMaster lim in info.QuoteToAdjust.LineItemMasters) {

				foreach(clsLineItem li in lim) {

					if(li.Installable == Installable.SeparatePrice) {
						info.HiddenLineItemIDs.Add(li.LineItemID);
					}
					else if(info.QuoteToAdjust.ChildType == ChildQuoteTypes.TemplateOption && lim.ContractAdjustment) {
						info.HiddenLineItemIDs.Add(li.LineItemID);
					}
					else if (li.Quantity <= 0)
					{
						info.HiddenLineItemIDs.Add(li.LineItemID);
					}
				}
			}

			return info;
		}

		#endregion
	}
}
