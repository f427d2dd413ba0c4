/*
 * Routes each click on the line-item toolstrip of the quote control to the action for that button.
 * These actions include creating, inserting, editing, copying, deleting and cancelling lines;
 * opening dialogs for attributes, discounts, preferences, warranties, promotions, templates and
 * held items; and repricing or translating lines. Any click that matches no known button goes to a
 * configured custom button event or to the custom line item handler. Before any branch runs, the
 * method moves focus and calls ForceEditsToApply, and when renumbering is enabled it stops on
 * duplicate line numbers. The button comparisons run in order, so only the first matching branch
 * runs. After the branch, the toolbar state is refreshed, and after a finished new-line
 * configuration a timed performance record is written; branches that return early skip both steps.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.IO;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Windows.Documents;

using TenTec.Windows.iGridLib;


using ZALDETIA.ApplicationObject;
using ZALDETIA.CenterpointQuoteControls;
using ZALDETIA.CenterpointQuoteControls.CustomUI;
using DorroTo.LineItemControl;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Events;


using ZALDETIA.GeneralUI;

using ZALDETIA.HelperClasses;
using ZALDETIA.HelperClasses.Resources;

using ZALDETIA.LocalDataAccess;
using ZALDETIA.PriceMods;
using ZALDETIA.QuoteManagement;
using ZALDETIA.QuotePreferences;
using ZALDETIA.User;
using ZALDETIA.UpdatePK;
using CenterpointQuoteControls = ZALDETIA.CenterpointQuoteControls;
using System.Diagnostics.CodeAnalysis;
using ZALDETIA.CenterpointUI;
using Strings = WeltaRia.CenterpointQuoteControlsResources.Strings;

namespace WeltaRia
{
	public partial class MasterControlQoute : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Handles ItemClicked for toolStripLineItems. The three locals declared first carry
		/// results from whichever branch runs to the shared steps at the end of the method.
		/// </summary>
		private void toolStripLineItems_ItemClicked(object sender, System.Windows.Forms.ToolStripItemClickedEventArgs e)
		{
			// Set only by branches that ran a configuration, template change or held-item change.
			// On its own it writes nothing; the final record also needs the session info below.
			bool bShowAfterConfigPerf = false;
			clsLineItemMaster oLIM = null;
			// Only NewItem fills this, through its out parameter. In every other branch it stays
			// null, so the closing performance record can only follow a New or Insert click.
			ConfigurationSessionPerformanceInfo oConfigurationSessionPerformanceInfo = null;
			//only want the performance record for the configurator to get timed from this point to the time the configuration completes
			//if the user presses the line item button or the insert line item button
			bool bUpdateToolbarButtons = !(e.ClickedItem is ToolStripSplitButton) || ((ToolStripSplitButton)e.ClickedItem).ButtonPressed;
			// Taking focus onto the toolstrip makes KeyDown and AnyMask textboxes raise their
			// update events, and ForceEditsToApply then pushes those edits into the quote, so
			// every branch below works with current values.
			toolStripLineItems.Focus();//force KeyDown and AnyMask textboxes to fire an update event
			ForceEditsToApply();
			// When line renumbering is enabled and DuplicateMasterNumberValidation fails, the
			// click is dropped completely, including the toolbar refresh at the end.
			if (AppConfig.AllowLineRenumbering && !DuplicateMasterNumberValidation())
			{
				return;
			}

			// New and Insert act only when ButtonPressed is true. A click on either item with
			// ButtonPressed false keeps going through the later comparisons and, if nothing else
			// matches, reaches the custom line item handler at the bottom.
			if ((e.ClickedItem.Equals(tsbtnNewLine) && tsbtnNewLine.ButtonPressed)
				|| (e.ClickedItem.Equals(tsbtnInsertLine) && tsbtnInsertLine.ButtonPressed))
			{
				// The user's default configurator choice applies unless vendor mode replaces it
				// below.
				ConfiguratorChoice oChoice = userObject.ApplicationPreferences.DefaultConfiguratorChoice;
				//new item for vendors always to UX configurator
				if (AppObject.VendorMode == true)
				{
					// Vendor mode ignores the preference and always uses a choice named None with
					// its flag set to true.
					oChoice = new ConfiguratorChoice("None", true);
				}
				// Insert only inserts when the quote already holds at least one line master. With
				// zero lines, bInsertLine is false and the click behaves exactly like New.
				bool bInsertLine = e.ClickedItem.Equals(tsbtnInsertLine) && m_oQuote.LineItemMasterCount() > 0;
				// The second argument is true when any vendor definitions are loaded. NewItem
				// returns whether the configuration performance record should be written, and it
				// outputs the session info that the closing block reads.
				bShowAfterConfigPerf = NewItem(bInsertLine, AppObject.VendorDefinitionList.Count > 0, oChoice, out oConfigurationSessionPerformanceInfo);

				// The quote-open progress dialog is closed after NewItem returns, whatever its
				// result.
				this.CloseQuoteOpenProgressDialog();
			}
			else if (e.ClickedItem.Equals(tsbtnTouchQuote))
			{
				DisplayAssessmentScreen();
			}
			else if(e.ClickedItem.Equals(tsbtnEditLine))
			{
				// Edit works on the selected master; with nothing selected, only the toolbar
				// refresh at the end runs.
				oLIM = this.FindSelectedLIM();
				if (oLIM != null)
				{
					clsLineItem oLI = FindSelectedLI();
					// Lines that EditLineAsService accepts go to the service-line editor, and its
					// result sets the performance flag. All other lines are split into dealer
					// vendor lines and local lines.
					if (EditLineAsService(oLIM, oLI, ServiceLineEditTypes.Edit))
					{
						bShowAfterConfigPerf = EditServiceLine(oLIM, oLI, ServiceLineEditTypes.Edit);
					}
					else
					{
						// Dealer vendor lines are not edited in place. They are sent to the vendor
						// system through VendorLineEditRequest or refused with a message, and each
						// of these paths returns early.
						if (oLIM.IsDealerVendorLine)
						{
							// A service order's placeholder line on a vendor line has its own
							// editor, and the shared toolbar refresh is skipped by returning.
							if (m_oQuote.ChildType == ChildQuoteTypes.ServiceOrder && oLIM.DMSServicePlaceholder)
							{
								EditServiceOrderVendorLine(oLIM);
								return;
							}
							else if (VendorLineEditRequest != null)
							{
								// This starts as the enum's default value, which is not null, so
								// the HasValue check below only matters after
								// CheckResetVendorIndependentPricing has replaced it.
								IndependentPricingOptions? eCustomPricingOption = new IndependentPricingOptions();
								if (oLIM.VendorIndependentPricing)
								{
									eCustomPricingOption = CheckResetVendorIndependentPricing(oLIM);
									// A null answer from CheckResetVendorIndependentPricing
									// abandons the edit without sending any request.
									if (!eCustomPricingOption.HasValue)
									{
										return;
									}
								}

								QuoteInputData oQID = new QuoteInputData();
								// The request carries the vendor-side quote ID taken from the
								// line's DealerVendor, not this quote's QuotationID, together with
								// the local master ID.
								oQID.QuoteID = oLIM.DealerVendor.QuoteID;
								oQID.LineItemMasterID = oLIM.LineItemMasterID;
								oQID.LineEditRequest = LineEditRequestType.EditLine;
								// KeepCustomPricingOnlyForLIM is set only when the user chose to
								// keep independent pricing.
								if (eCustomPricingOption == IndependentPricingOptions.KeepIndependentPricing)
								{
									oQID.KeepCustomPricingOnlyForLIM = true;
								}
								// The handler is invoked synchronously. The UI is then refreshed
								// for this master, and the return skips the shared toolbar
								// refresh.
								this.VendorLineEditRequest(oQID);
								this.UpdateUIAfterVendorEvent(oQID.LineItemMasterID);
								return;
							}
							else
							{
								// No handler is subscribed, so the vendor line cannot be edited
								// from here and the user is told to use the vendor system.
								ZALDETIABox.Show(Strings.ThisLineMustBeEditedFromWithinTheVendorSystem,
									Strings.RequestValidation);
								return;
							}
						}
						else
						{
							// The selected purchase-order view cells are saved before EditItem and
							// restored after it. EditItem receives the current time and true, and
							// its result drives the performance flag.
							SaveSelectedPOViewCells();
							bShowAfterConfigPerf = EditItem(oLIM, DateTime.Now, true);
							RestoreSelectedPOViewCells();
						}
					}
				}
			}
			else if (e.ClickedItem.Equals(tsbtnEditReturn))
			{
				if (DisplayReturnFormCallback != null)
				{
					// The return form only opens when a callback is assigned; it receives the
					// quote's ID.
					DisplayReturnFormCallback(m_oQuote.QuotationID);
				}
			}
			else if (e.ClickedItem.Equals(tsbtnAttributeDisplay))
			{
				// The parameter object is built first, and the default form is constructed from
				// its values. GetAll is the negation of UseAttributesPKFiltering, so PK filtering
				// turned on means not all attributes are fetched.
				ProgrammingPoints.BeforeAttributeDisplayParams oParams = new ProgrammingPoints.BeforeAttributeDisplayParams(
					ParentForm.Icon, m_oQuote, AppObject, !AppConfig.UseAttributesPKFiltering,
					AppConfig.ShowNonVisibleAnswersInAttributeDisplay, null, null, null, false, true, false);
				FormAttributeDisplay oFormAttributeDisplay
					= new FormAttributeDisplay(
						oParams.Icon, oParams.Quote, oParams.AppObject, oParams.GetAll, 
						oParams.ShowNonVisible, oParams.Attribute, oParams.Config, 
						oParams.AlInconsistencCols, oParams.SharedAppFolderForTerminalServices, 
						oParams.ProcessPreferences, oParams.SignOffMode);
				// oForm stays null unless the BeforeAttributeDisplay programming point lets the
				// display go ahead.
				Form oForm = null;

				// Line editing from the attribute display is allowed only when both the control
				// and the quote are writable. The flag is set on both the parameters and the
				// default form, because the form was already built from the parameters.
				oParams.AllowEditLineItem = !ReadOnly && !m_oQuote.ReadOnly;
				oFormAttributeDisplay.AllowEditLineItem = !ReadOnly && !m_oQuote.ReadOnly; 

				ProgrammingPoints.BeforeAttributeDisplayFormInfo oFormInfo
					= new ProgrammingPoints.BeforeAttributeDisplayFormInfo(oFormAttributeDisplay);
				// The programming point may cancel the display by returning false, or it may put
				// its own IAttributeDisplay into oFormInfo. Whichever form is there receives the
				// configurator launch handler and is shown modally.
				if (this.m_oProgrammingPoints.BeforeAttributeDisplay(oFormInfo, oParams))
				{
					oFormInfo.IAttributeDisplay.SetLaunchConfiguratorHandler(new LaunchConfigurator(LaunchConfigurator));
					oForm = (Form)oFormInfo.IAttributeDisplay;
					oForm.ShowDialog();
				}

				// A replacement form is disposed here, and the default form is disposed by the
				// next line. The inequality check keeps the default form out of this call.
				if (oForm is not null && oForm != oFormAttributeDisplay)
				{
					oForm.Dispose();
				}
				oFormAttributeDisplay.Dispose();

				// The attribute-display activation is counted even when the programming point
				// cancelled the display.
				AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(
					OperationType.AttributeDisplayActivated, true, ConfiguratorTypes.Unassigned, null, false, null);
			}
			else if (e.ClickedItem.Equals(tsbtnDeleteLine))
			{
				// Delete needs a selected master and an OK on a prompt that shows the master's
				// display number.
				oLIM = this.FindSelectedLIM();
				if (oLIM != null)
				{
					if (ZALDETIABox.Show(string.Format(Strings.DeleteLinePrompt, oLIM.NumberForDisplay.ToString()), 
						Strings.DeleteLineItem, MessageBoxButtons.OKCancel) == DialogResult.OK)
					{
						clsLineItem oLI = FindSelectedLI();
						// Service lines are removed from the child controls before the service
						// delete runs.
						if (EditLineAsService(oLIM, oLI, ServiceLineEditTypes.Delete))
						{
							this.HideChildControls(oLIM);
							EditServiceLine(oLIM, oLI, ServiceLineEditTypes.Delete);
						}
						else
						{
							// Only plain vendor lines must be deleted through the vendor system.
							// These are lines that are not returns, not service placeholders and
							// not contract adjustments; all other lines fall through to the local
							// DeleteItem.
							if (oLIM.IsDealerVendorLine && oLIM.ReturnLIM == ReturnLIMTypes.None
								&& !oLIM.DMSServicePlaceholder && !oLIM.ContractAdjustment)
							{
								if (this.VendorLineEditRequest != null)
								{
									// Child controls are hidden before the delete request is
									// raised. The UI refresh afterwards receives Guid.Empty
									// instead of the master's ID.
									HideChildControls(oLIM);
									QuoteInputData oQID = new QuoteInputData();
									oQID.LineEditRequest = LineEditRequestType.DeleteLine;
									oQID.QuoteID = oLIM.DealerVendor.QuoteID;
									oQID.LineItemMasterID = oLIM.LineItemMasterID;
									this.VendorLineEditRequest(oQID);
									this.UpdateUIAfterVendorEvent(System.Guid.Empty);
									return;
								}
								else
								{
									ZALDETIABox.Show(Strings.ThisLineMustBeDeletedFromWithinTheVendorSystem,
										Strings.RequestValidation);
									return;
								}
							}
							else
							{
								DeleteItem(oLIM);
							}
						}
					}
				}
			}
			else if (e.ClickedItem.Equals(tsbtnCopyLine)
					|| e.ClickedItem.Equals(tsbtnCopyLineSplit) && tsbtnCopyLineSplit.ButtonPressed)
			{
				// The condition groups as CopyLine or (CopyLineSplit and ButtonPressed), because
				// && binds tighter than ||, so the plain copy button copies on every click.
				// CopyItemAction receives false and -1 and can set oLIM through ref.
				bShowAfterConfigPerf = CopyItemAction(false, -1, ref oLIM);
			}
			else if(e.ClickedItem.Equals(tsbtnDetailPageStatus))
			{
				// Toggles bExpandAllDetailPage and switches the button's image and text to offer
				// the opposite action. When the pages are expanded the button reads Collapse All,
				// and when they are collapsed it reads Expand All.
				if(!bExpandAllDetailPage)
				{
					bExpandAllDetailPage = true;
					tsbtnDetailPageStatus.ImageIndex = 19;
					tsbtnDetailPageStatus.Text = Strings.CollapseAllBtn;
				}
				else
				{
					tsbtnDetailPageStatus.ImageIndex = 20;
					bExpandAllDetailPage = false;
					tsbtnDetailPageStatus.Text = Strings.ExpandAllBtn;
				}
			}
			else if(e.ClickedItem.Equals(tsbtnCAD) && tsbtnCAD.ButtonPressed)
			{
				// The DXF export is bracketed by the Before and After export programming points. A
				// false from Before skips the export and the toolbar refresh, while a false from
				// After only skips the toolbar refresh.
				AppObject.GetQuoteDirtyData(m_oQuote);
				if (!m_oProgrammingPoints.BeforeQuoteExport(m_oQuote, AppObject))
				{
					return;
				}
				this.ExportToDXF();
				if (!m_oProgrammingPoints.AfterQuoteExport(m_oQuote, AppObject))
				{
					return;
				}
			}
			else if(e.ClickedItem.Equals(tsbtnReloadWPF))
			{
				// Clearing the cached styles and all items, and redrawing columns for the current
				// view, before DisplayQuote rebuilds the WPF line control from scratch.
				WPFLineItemContainer.Styles = null;
				wpfLineItemControl.LineItemContainer.ClearAllItems(true);
				wpfLineItemControl.LineItemContainer.ReDrawColumns(wpfLineItemControl.LineItemContainer.Settings.LineItemControlView);
				DisplayQuote();
			}
			else if (e.ClickedItem.Equals(tsbtnQuoteDiscounts))
			{
				// The discounts dialog opens only when CanSeeDiscounts allows it; otherwise a
				// permission message is shown. Totals are recomputed and the quote is dirtied only
				// when the user actually changed something.
				FormQuoteDiscounts QD = new FormQuoteDiscounts(ParentForm.Icon, AppObject, m_oQuote);
				if (QD.CanSeeDiscounts)
				{
					QD.ShowDialog(this);
					if (QD.UserMadeChanges)
					{
						this.UpdatePricingTotals();
						QuoteSetDirty(true, m_oQuote);
					}
				}
				else
				{
					ZALDETIABox.Show(HelperClasses.Resources.Strings.PermissionDenied, Strings.Error);
				}
			}
			else if(e.ClickedItem.Equals(tsbtnScheduleStatus))
			{
				// Tracking needs the button to be visible and a LaunchTracking handler. The line
				// ID comes from ExtraFields[1] of the selected line and stays an empty string when
				// no line is selected.
				if(tsbtnScheduleStatus.Visible && LaunchTracking != null)
				{
					string strLineItemID = string.Empty;
					if(wpfLineItemControl.LineItemContainer.SelectedLineItem != null)
					{
						clsLineItem oLI = this.FindSelectedLI();
						if (oLI != null)
						{
							strLineItemID = (string)oLI.ExtraFields[1];
						}
					}
					LaunchTracking(m_oQuote.UserQuoteNumber, strLineItemID);
				}
			}
			else if (e.ClickedItem.Equals(tsbtnPreferences))
			{
				// The quote's dirty data is gathered before BeforeQuotePreferences, which can
				// cancel the dialog, and the return also skips the toolbar refresh.
				AppObject.GetQuoteDirtyData(m_oQuote);
				if (!m_oProgrammingPoints.BeforeQuotePreferences(
					m_oQuote, AppObject))
				{
					return;
				}

				// The preferences form receives the first configurator returned by
				// GetAllConfigurators(false, true), along with the quote, the user and several
				// configuration switches.
				QuotePrefs frmQuotePreferences =
					new QuotePrefs(oLocalDataAccess
						, AppObject.LocalDataAccess.GetAllConfigurators(false, true)[0]
						, CommonLibrary.PreferenceTypes.Quote
						, this.m_oQuote
						, AppObject.User
						, AppObject.AppConfig.DiscountCodesVisible
						, this.bUseCustomerListPriceCodes
						, AppObject.AppConfig.EnableGCCustomerTaxes
						, AppObject.AppConfig.UseProductGroupDates
						, AppObject.AppConfig.ShowPricingTabOnPreferencesForm
						, AppConfig
						, AppObject
						, m_oProgrammingPoints);
				if (frmQuotePreferences.ShowDialog() == DialogResult.OK)
				{
					// With customer list price codes in use, a change to either the customer or
					// the price-code discount codes recomputes margin, redisplays the quote and
					// marks it dirty. If neither changed, nothing here runs.
					if (this.bUseCustomerListPriceCodes)
					{
						bool bCustomerDCDirty, bPriceCodeDCDirty;
						
						frmQuotePreferences.DiscountCodesChanged(out bCustomerDCDirty, out bPriceCodeDCDirty);
						if (bCustomerDCDirty || bPriceCodeDCDirty)
						{
							this.UpdateMargin();
							this.DisplayQuote(m_bOpenFromOrderHoldForm);
							QuoteSetDirty(true, m_oQuote);
						}
					}

					// On a dealer system, dirty pricing data is announced to the vendor side, but
					// only when a handler is subscribed.
					if (this.AppConfig.DealerSystem &&
						frmQuotePreferences.PricingDataIsDirty &&
						this.OnVendorQuotePricingPreferencesChangedRequest != null)
					{
						this.OnVendorQuotePricingPreferencesChangedRequest();
					}

					// AfterUpdateQuotePricingPreferences runs only for a quote with no line
					// masters whose pricing data changed.
					if (this.m_oQuote.LineItemMasters.Count == 0 && frmQuotePreferences.PricingDataIsDirty)
					{
						this.AfterUpdateQuotePricingPreferences();
					}

					frmQuotePreferences.Dispose();

					// A false from AfterQuotePreferences returns early and so skips the toolbar
					// refresh.
					if (!m_oProgrammingPoints.AfterQuotePreferences(
						m_oQuote, AppObject))
					{
						return;
					}
				}
			}
			else if(e.ClickedItem.Equals(tsbtnGlobalChanges))
			{
			}
			else if(e.ClickedItem.Equals(tsbtnDiscountCodes))
			{
				// Discount codes need a selected display row that also resolves to a line item.
				// The dialog receives that line's DiscountCodes and the master's BrandID, and the
				// master's row is refreshed after the dialog closes.
				LineItemDisplayData oLineItemContainer = wpfLineItemControl.LineItemContainer.SelectedLineItem;
				if (oLineItemContainer != null) //if no line item is selected then leave
				{
					oLIM = FindSelectedLIM();
					clsLineItem oLI = FindSelectedLI();  //get the line item that was selected
					if (oLI != null)
					{
						FormDiscountCodes DC = new FormDiscountCodes(this.ParentForm.Icon, oLI.DiscountCodes,
							this.oDataAccess, oLIM.BrandID);
						DC.ShowDialog(this);
						
						wpfLineItemControl.LineItemContainer.RefreshLineItemMaster(oLIM.LineItemMasterID);
					}
				}
			}
			else if(e.ClickedItem.Equals(tsbtnQuoteAttachments))
			{
				DisplayQuoteAttachmentsForm(null);
			}
			else if(e.ClickedItem.Equals(tsbtnViewAssessmentFields))
			{
				// The assessment form opens only while the button is enabled, for the currently
				// selected master.
				if (tsbtnViewAssessmentFields.Enabled)
				{
					FormTQAssessment frmTQAssessment = new FormTQAssessment(this.ParentForm.Icon, FindSelectedLIM(), AppObject);
					frmTQAssessment.ShowDialog(this);
					
				}
			}
			else if(e.ClickedItem.Equals(tsbtnDiscount))
			{
				oLIM = FindSelectedLIM();
				clsLineItem oLI = FindSelectedLI();
				// Line discounts are shown only when a line item resolves, and that master's row
				// is then redrawn.
				if (oLI != null)
				{
					
					ShowLineItemDiscounts(oLI, oLIM);
					wpfLineItemControl.LineItemContainer.RefreshLineItemMaster(oLIM.LineItemMasterID);
				}
			}
			else if(e.ClickedItem.Equals(tsbnFavoriteProduct))
			{
				// A favorite is saved only when a row is selected in the line item container.
				if (wpfLineItemControl.LineItemContainer.SelectedLineItem != null)
				{
					oLIM = FindSelectedLIM();
					SaveFavorite(oLIM);
				}
			}
				// Managed Accessories Button
			else if(e.ClickedItem.Equals(tsbtnManagedAccessories))
			{
				// The accessories form is created with the negation of QuoteView. Its changes are
				// applied only when it closes with OK and reports FormDirty.
				IManagedAccessories fManagedAccessoriesForm = CreateCustomManagedAccessoriesForm(this.ParentForm.Icon, !lineItemMasterContainer.QuoteView);

				if (fManagedAccessoriesForm.ShowDialog() == DialogResult.OK 
					&& (fManagedAccessoriesForm.FormDirty))
				{
					// The previous accessories are kept so that RunAfterManagedAccessoriesLogic
					// can compare old against new. The helper reports through needToDisplayObj
					// whether a redisplay and a dirty flag are needed.
					var originalManagedAccessories = m_oQuote.ManagedAccessories;
					m_oQuote.ManagedAccessories = fManagedAccessoriesForm.QuoteManagedAccessories();

					RunAfterManagedAccessoriesLogicParam needToDisplayObj = new RunAfterManagedAccessoriesLogicParam();
					ManagedAccessoryHelper.RunAfterManagedAccessoriesLogic(m_oQuote, m_oProgrammingPoints, AppObject,
						originalManagedAccessories, this.lineItemMasterContainer.PurchaseViewVisible, this.ParentForm, needToDisplayObj);

					if (needToDisplayObj.NeedToDisplayQuote)
					{
						DisplayQuote(m_bOpenFromOrderHoldForm);
					}

					//if there is any minimum fee, we need to mark quote dirty every time closing the managed accessories window
					if (needToDisplayObj.NeedToSetQuoteDirty)
					{
						QuoteSetDirty(true, m_oQuote);
					}

				}
				fManagedAccessoriesForm.Dispose();
			} //End Managed Accessories Button
				// Cancel Line Button
			else if(e.ClickedItem.Equals(tsbtnCancelLine))
			{
				// Works as a toggle. A master whose lines are all cancelled but not all
				// vendor-independent cancelled is reinstated (False), and any other master is
				// cancelled (True). LineItemEdited runs whether or not the status changed.
				oLIM = FindSelectedLIM();	
				CanceledStatus eCancelStatus = CanceledStatus.True;
				if (oLIM.AllLinesCanceled && !oLIM.AllLinesVendorIndependentCanceled)
				{
					eCancelStatus = CanceledStatus.False;
				}
				if (SetLineCancelledStatus(oLIM, eCancelStatus, false, false, fCustomerDiscount))
				{
					DisplayQuote();
				}
				this.LineItemEdited(oLIM.LineItemMasterID);

			} 
			else if (e.ClickedItem.Equals(tsbtnCustomerCancel))
			{
				// The customer-cancel variant passes true as the fourth argument and decides the
				// toggle from AllLinesVendorIndependentCanceled alone, so a fully
				// vendor-independent cancelled master is reinstated.
				oLIM = FindSelectedLIM();
				CanceledStatus eCancelStatus = CanceledStatus.True;
				if (oLIM.AllLinesVendorIndependentCanceled)
				{
					eCancelStatus = CanceledStatus.False;
				}
				if (SetLineCancelledStatus(oLIM, eCancelStatus, false, true, fCustomerDiscount))
				{
					DisplayQuote();
				}
			} // End Cancel Line Button
			else if(e.ClickedItem.Equals(tsbtnItemInfo))
			{
				// The selected line is looked up with both flags set to true, so it is returned
				// with its LIR, kit and service attached.
				clsLineItem oSelLI = FindSelectedLI(true, true);//has LIR, kit, and service attached
				if (oLIM == null)
				{
					oLIM = FindSelectedLIM();
				}
				if (oLIM != null && oLIM.LineItems.Count > 0)
				{
					// The first line's purchase-order quantity is recorded before the dialog
					// opens, so that a quantity change made in the dialog can be detected
					// afterwards.
					float prevQuantity = ((clsLineItem)oLIM.LineItems[0]).POLineItem.OrderQty;
					if (oSelLI != null && oLIM != null)
					{
						AppObject.GetQuoteDirtyData(m_oQuote);

						LineItemInfo f = new LineItemInfo(ParentForm.Icon, oLIM, oSelLI, m_oProgrammingPoints, AppObject, m_oQuote, fCustomerDiscount);
						
						// Changes are applied only on OK, and only when the master is unlocked and
						// has its PK, or is a dealer vendor line. Because && binds tighter than
						// ||, a dealer vendor line passes even when it is locked.
						if ((f.ShowDialog() == DialogResult.OK) && (!oLIM.IsLocked && !oLIM.MissingPK || oLIM.IsDealerVendorLine))
						{
							//Line item was edited,
							if (lineItemMasterContainer.QuoteView)
							{
								wpfLineItemControl.LineItemContainer.RefreshLineItemMaster(oLIM.LineItemMasterID);
							}

							clsLineItemMaster oNewLI = f.LineItemMaster;
							// The quantity is compared on the master the dialog returns. A
							// different PO quantity runs the service charge update, which receives
							// oNewLI by ref.
							if (((clsLineItem)oNewLI.LineItems[0]).POLineItem.OrderQty != prevQuantity)
							{
								//When changing the PO Qty, some upddates are done to SC in this method.
								ValidateAndUpdateServiceChargeForPOQtyChange(ref oNewLI, oNewLI.Quantity, oNewLI.ConfiguratorID);
							}

							if (oNewLI != null)
							{
								// The edited master is written into the quote, passed to the
								// shared edit hooks and quote-wide updates with the customer
								// discount, and then reported through LineItemEdited.
								this.m_oQuote.EditLineItemMaster(oNewLI);

								m_oEditItemShared.OnLineItemEdit(m_oQuote, oNewLI.LineItemMasterID);
								m_oEditItemShared.UpdateQuoteAfterLineChanges(m_oQuote, fCustomerDiscount);

								LineItemEdited(oNewLI.LineItemMasterID);
							}

							// After the AfterEditLineItem programming point, the quote is
							// redisplayed and marked dirty. In quote view the original master is
							// then selected again.
							ProgrammingPoints.AfterEditLineItemParameters oParams = new ProgrammingPoints.AfterEditLineItemParameters(AppObject,  m_oQuote, oNewLI, true, true);
							m_oProgrammingPoints.AfterEditLineItem(oParams);
                            
							this.DisplayQuote(m_bOpenFromOrderHoldForm);
							QuoteSetDirty(true, m_oQuote);

							if (lineItemMasterContainer.QuoteView)
							{
								wpfLineItemControl.LineItemContainer.SelectLineItemMaster(oLIM);
							}
						}
					}
				}	// end if
			}
			else if(e.ClickedItem.Equals(tsbtnUpdateLineItems))
			{
				this.UpdateAllLineItems(true);
			}
			else if(e.ClickedItem.Equals(tsbtnPriceBook))
			{
				FormSelectPriceBook oFormSelect = new FormSelectPriceBook(m_oQuote.ClientID);

				oFormSelect.InitializeWithAppObject(AppObject, AppConfig.ApplicationIconActual, false,
					m_oQuote.PriceBook, m_oQuote.EffectiveDate);
								
				// The new price book is set before UpdateAllLineItems(false), and if that call
				// returns false the old ID and backend name are restored. An OK with no book
				// selected clears the price book to 0 and an empty name, with no rollback.
				if (oFormSelect.ShowDialog() == DialogResult.OK)
				{
					if (oFormSelect.PriceBook != null)
					{
						int iOldPriceBook = m_oQuote.PriceBook;
						string sOldPriceBookName = m_oQuote.PriceBookBackendName;
						m_oQuote.PriceBook = oFormSelect.PriceBook.ID;
						m_oQuote.PriceBookBackendName = oFormSelect.PriceBook.BackendName;
						if (!this.UpdateAllLineItems(false))
						{
							m_oQuote.PriceBook = iOldPriceBook;
							m_oQuote.PriceBookBackendName = sOldPriceBookName;
						}
					}
					else
					{
						m_oQuote.PriceBook = 0;
						m_oQuote.PriceBookBackendName = "";
						this.UpdateAllLineItems(false);
					}
				}
			}
			else if(e.ClickedItem.Equals(tsbtnVerifyQuote))
			{
				// The pending verification action stored remotely for this quote decides which
				// view CompleteVerification opens.
				QuoteVerificationPendingActions eViewOption = AppObject.RemoteDataAccessSQL.GetQuoteVerificationPendingActionForQuote(m_oQuote.QuotationID);
				m_oQVH.CompleteVerification(eViewOption, m_oQuote, AppObject.User,
					FormVerificationReport.DisplayVerificationReport,
					ReadOnly: false);
			}
			else if(e.ClickedItem.Equals(tsbtnServiceQuote))
			{
				// The reset confirmation is asked only when SourceQuoteID is empty; a quote that
				// already has a source goes straight to UpdateServiceOrder through short-circuit
				// evaluation.
				if (m_oQuote.SourceQuoteID != Guid.Empty || 
					ZALDETIABox.Show(Strings.TheCurrentQuoteSInformationWillBeResetBasedUponTheQuoteSelectedForServiceContinue, 
					Strings.SelectQuoteForService, MessageBoxButtons.YesNo) == DialogResult.Yes)
				{
					UpdateServiceOrder();
				}
			}
			else if(e.ClickedItem.Equals(tsbtnWarranty))
			{
				// The wait cursor covers the whole warranty flow and is reset after it, even when
				// no line is selected.
				this.Cursor = Cursors.WaitCursor;
				oLIM = FindSelectedLIM();
				clsLineItem oLI = FindSelectedLI();
				if (oLIM != null && oLI != null)
				{
					bool bEdited = false;
					ProgrammingPoints.UpdateLineItemWarrantiesData oParams = new ProgrammingPoints.UpdateLineItemWarrantiesData(oLI,  AppObject, m_oQuote, oLIM);
					// The UpdateLineItemWarranties programming point runs first. A false skips the
					// dialog, and its UpdatesMade value seeds bEdited, which any dialog edits can
					// only add to.
					if (m_oProgrammingPoints.UpdateLineItemWarranties(oParams))
					{
						bEdited = oParams.UpdatesMade;
						WarrantyInformation WI = new WarrantyInformation(AppObject, m_oQuote, oLI);
						if (WI.ShowDialog() == DialogResult.OK)
						{
							bEdited |= WI.EditsMade;
							if (WI.PricingUpdateNeeded)
							{
								// Update the price on the current line
								Guid gLIMID = oLIM.LineItemMasterID;
								List<Guid> alLIMsToCalc = new List<Guid>();
								alLIMsToCalc.Add(gLIMID);
								// Only this master is sent to RunUpdatePK, with the invariant
								// culture's LCID. On OK the master is fetched again by its saved
								// ID, and that instance is the one repriced.
								DialogResult oResult = RunUpdatePK(alLIMsToCalc, true, true, System.Globalization.CultureInfo.InvariantCulture.LCID);
								if (oResult == DialogResult.OK)
								{
									oLIM = m_oQuote.GetLineItemMaster(gLIMID);
									// The discount is reapplied only when CanUpdateQuoteDiscount
									// allows it. Margin with tiered promotions is then
									// recalculated for every master that
									// GetLineItemMastersToReprice returns for the brand.
									if (PricingHelper.CanUpdateQuoteDiscount(fCustomerDiscount, m_oQuote, AppObject, bReOrderQuote))
									{
										Pricing.UpdatePricing(oLIM, fCustomerDiscount, AppConfig.DiscountUserEnteredParts);
									}

									var affectedLims = m_oQuote.GetLineItemMastersToReprice(oLIM.BrandID);
									PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, bUseCustomerListPriceCodes, affectedLims, oLIM.BrandID, true);

									DisplayQuote(m_bOpenFromOrderHoldForm);
									bEdited = true;
								}
							}
						}
					}


					// The quote is marked dirty only when the programming point, the dialog or the
					// repricing changed something.
					if (bEdited)
					{
						QuoteSetDirty(true, m_oQuote);
					}
				}
				
				this.Cursor = Cursors.Default;
			}
			else if (e.ClickedItem.Equals(tsbtnQuotePromotions))
			{
				System.Windows.Window quotePromotionsWindow = new QuotePromotionsWindow(m_oQuote, AppObject, appIcon);
				UIHelper.SetWPFWindowWithWinFormsParentWindow(quotePromotionsWindow, this.ParentForm);
				// The WPF window is parented to the WinForms form. ShowDialog returns a nullable
				// bool, and only true leads to the repricing below.
				bool? stillSaved = quotePromotionsWindow.ShowDialog();
				if (stillSaved is not null && (bool)stillSaved)
				{
					// Every master is cloned before its margin changes. UpdatePKWPF compares these
					// clones with the updated quote and is shown only when ChangesDetected is
					// true.
					LineItemMasterList originalLIMList = new LineItemMasterList();
					foreach (clsLineItemMaster oLIM1 in m_oQuote.LineItemMasters)
					{
						originalLIMList.Add(oLIM1.SmartClone(oLIM1.Number, false, false, true));
					}

					// Each master's margin is recalculated between the BeforeUpdateMargin and
					// AfterUpdateMargin programming points, and then one tiered-promotion pass
					// runs over the whole quote.
					for (int i = 0; i < m_oQuote.LineItemMasters.Count; i++)
					{
						clsLineItemMaster oLIM1 = m_oQuote.LineItemMasters[i];
						ProgrammingPoints.BeforeUpdateMarginParameters oParams = new
							ProgrammingPoints.BeforeUpdateMarginParameters(
							ProgrammingPoints.BeforeUpdateMarginParametersTypes.LineItemMaster, m_oQuote, oLIM1, null, AppObject, true);
						this.m_oProgrammingPoints.BeforeUpdateMargin(oParams);

						AppObject.UpdateMarginFromQuote(oLIM1, m_oQuote, true, AppObject.UseCustomerListPriceCodes(m_oQuote.ClientID));

						ProgrammingPoints.AfterUpdateMarginParameters oParams1 = new
							ProgrammingPoints.AfterUpdateMarginParameters(
							ProgrammingPoints.AfterUpdateMarginParametersTypes.LineItemMaster, m_oQuote, oLIM1, null, AppObject);
						this.m_oProgrammingPoints.AfterUpdateMargin(oParams1);
					}

					PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, AppObject.UseCustomerListPriceCodes(m_oQuote.ClientID));

					DisplayQuote();

					UpdatePKWPF oUpdatePK = new UpdatePKWPF(m_oQuote, AppObject, originalLIMList,
						AppObject.AppConfig.SystemNameCustomerPriceSingular, System.Globalization.CultureInfo.CurrentCulture);
					UIHelper.SetWPFWindowWithWinFormsParentWindow(oUpdatePK, this.FindForm());
					if (oUpdatePK.ChangesDetected)
					{
						oUpdatePK.ShowDialog();
					}
				}
			}
			else if(e.ClickedItem.Equals(tsbtnTemplate))
			{
				// The template dialog works on a clone of TemplateInfo and a SmartClone of the
				// quote. The chosen options are applied to the live quote through
				// MakeTemplateChanges.
				TemplateInfo oTI = m_oQuote.TemplateInfo.Clone();

				bool useReturnService = m_oQuote.ChildType == ChildQuoteTypes.ReturnService;
				FormSelectTemplateOptions f = new FormSelectTemplateOptions(oTI, ReadOnly, m_oQuote.SmartClone(), AppObject,wpfLineItemControl.LineItemContainer.Settings, useReturnService);
				if (f.ShowDialog() == DialogResult.OK)
				{
					DialogResult iChangesSuccessful = DialogResult.Cancel;
					// Only one parent for return/service
					if (m_oQuote.ChildType == ChildQuoteTypes.ReturnService && m_oQuote.ParentQuotes != null && m_oQuote.ParentQuotes.Count > 0)
					{
						// For a return/service quote, the first parent's ParentID is passed so the
						// template changes use that parent.
						QuoteRelationShip oQR = (QuoteRelationShip)m_oQuote.ParentQuotes[0];
						iChangesSuccessful = CreateFromTemplateShared.MakeTemplateChanges(m_oQuote, oTI, AppObject, m_oProgrammingPoints, oQR.ParentID, (Control)this);
					}
					else
					{
						iChangesSuccessful = CreateFromTemplateShared.MakeTemplateChanges(m_oQuote, oTI, AppObject, m_oProgrammingPoints, this);
					}

					// OK redisplays the quote and passes false to QuoteSetDirty. Yes counts as
					// success with no further work, and any other result shows an error built from
					// the template name.
					if (iChangesSuccessful == DialogResult.OK)
					{
						DisplayQuote();

						if (QuoteSetDirty != null)
						{
							QuoteSetDirty(false, m_oQuote);
						}
						bShowAfterConfigPerf = true;
					}
					else if (iChangesSuccessful == DialogResult.Yes) //Do nothing
					{
						bShowAfterConfigPerf = true;
					}
					else
					{
						ZALDETIABox.Show(Strings.ErrorChanging + AppConfig.SystemNameTemplateSingular + Strings.Options, tsbtnTemplate.Text);
					}
				}
			}
			else if (e.ClickedItem.Equals(tsbtnHeldItems))
			{
				HeldItemDeliveryMethods eHeldItemDeliveryMethod;

				// The delivery method is stored as text in the quote header. Empty text means
				// None, and a value that names no enum member makes Enum.Parse throw.
				string deliveryMethod = m_oQuote.QuoteHeader.GetStandardQuoteHeaderNodeValue("HeldItemDeliveryMethod");


				if (String.IsNullOrEmpty(deliveryMethod))
				{
					eHeldItemDeliveryMethod = HeldItemDeliveryMethods.None;
				}
				else
				{
					eHeldItemDeliveryMethod = (HeldItemDeliveryMethods)Enum.Parse(typeof(HeldItemDeliveryMethods), deliveryMethod);
				}

				// The held-items form is read-only when the control is read-only, or when the
				// quote is Ordered and is not being reordered.
				bool bReadOnly = this.ReadOnly || (m_oQuote.Status == CommonLibrary.Quotation.QuoteStatus.Ordered && !bReOrderQuote);
				FormLineItemHeldItems heldItemsForm = new FormLineItemHeldItems(m_oQuote, eHeldItemDeliveryMethod, AppObject, bReadOnly);
				// On OK both line containers are refreshed and false is passed to QuoteSetDirty.
				if (heldItemsForm.ShowDialog() == DialogResult.OK)
				{
					lineItemMasterContainer.Refresh();
					wpfLineItemControl.LineItemContainer.RefreshAllLines();
					if (QuoteSetDirty != null)
					{
						QuoteSetDirty(false, m_oQuote);
					}

					bShowAfterConfigPerf = true;
				} // end if

			}
			else if (e.ClickedItem.Equals(tsbtnTranslateQuote))
			{
				// Only masters whose culture differs from the current UI culture are translated. A
				// single master missing its PK anywhere in the quote blocks the whole translation.
				List<Guid> alLIMsToTranslate = m_oQuote.GetLIMsInDifferentCulture(System.Windows.Forms.Application.CurrentCulture.LCID);

				if (alLIMsToTranslate.Count > 0)
				{
					bool bMissingPK = false;
					foreach (clsLineItemMaster oLIM1 in m_oQuote.LineItemMasters)
					{
						if (oLIM1.MissingPK)
						{
							bMissingPK = true;
							break;
						}
					}

					if (bMissingPK)
					{
						ZALDETIABox.Show(HelperClasses.Resources.Strings.PermissionDeniedYouDoNotHaveThisPKVersion, Strings.Error);
					}
					else
					{

						// The masters are rerun through RunUpdatePK in the current culture. Only
						// an OK result dirties and redisplays the quote.
						DialogResult oResults = RunUpdatePK(alLIMsToTranslate, true, true, System.Windows.Forms.Application.CurrentCulture.LCID);
						if (oResults != DialogResult.OK)
						{
							ZALDETIABox.Show(Strings.TranslatingTheLineItemsFailed,
								Strings.Error, MessageBoxButtons.OK);
						}
						else
						{
							QuoteSetDirty(true, m_oQuote);
							DisplayQuote();
						}

					} // end else

				}
				else
				{
					ZALDETIABox.Show(Strings.ThereAreNoLinesThatRequireTranslation,
						Strings.LineItemTranslation, MessageBoxButtons.OK);
				}
			}
			else if (e.ClickedItem.Equals(tsbtnRunExternalCustomPricingApp))
			{

				ProgrammingPoints.RunExternalCustomPricingParameters oParams = new ProgrammingPoints.RunExternalCustomPricingParameters(AppObject, m_oQuote);
				if (m_oProgrammingPoints.BeforeRunExternalCustomPricingApp(oParams))
				{

					Process proc = new Process();
					// The executable path joins the application folder with the configured
					// relative path, and its folder becomes the working directory. Process.Start
					// does not wait, so the After programming point runs while the external app
					// may still be open.
					string sFilePath = System.IO.Path.Combine(AppObject.AppPath, AppObject.AppConfig.CalculateCustomPricingExternalAppPath);
					proc.StartInfo.WorkingDirectory = Path.GetDirectoryName(sFilePath);
					proc.StartInfo.FileName = sFilePath;
					proc.Start();
					m_oProgrammingPoints.AfterRunExternalCustomPricingApp(oParams);
				}

			}
			else if (e.ClickedItem.Equals(tsbtnImportCustomPricingFromExternalApp))
			{
				ProgrammingPoints.ImportCustomPricingFromExternalAppSettings oParams = new ProgrammingPoints.ImportCustomPricingFromExternalAppSettings(AppObject, m_oQuote);
				// The programming point performs the import itself; a true result recomputes
				// totals and marks the quote dirty.
				if (m_oProgrammingPoints.ImportCustomPricingFromExternalApp(oParams))
				{
					UpdatePricingTotals();
					QuoteSetDirty(true, m_oQuote);
				}

			}
			else if (e.ClickedItem.Equals(tsbtnBuildMore))
			{
				List<clsLineItemMaster> selectedLines = this.GetSelectedLines();
				// Build more needs exactly one selected line. Any other count, including zero,
				// shows the too-many-lines message.
				if (selectedLines.Count == 1)
				{
					clsLineItemMaster selectedLine = selectedLines[0];
					EditItemSharedResults oResults = m_oEditItemShared.CreateMultipleItemsFromLIM(m_oQuote, selectedLine);
					if (oResults != null)
					{
						// The timing covers UpdatesAfterNewOrEdit. The totals record one
						// activation and AddedLines.Count created lines, so three added variations
						// are stored as 3.
						DateTime dtBuildAllStart = DateTime.Now;
						Cursor = Cursors.WaitCursor;
						UpdatesAfterNewOrEdit(oResults);
						Cursor = Cursors.Default;

						AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(dtBuildAllStart, DateTime.Now,
							TimedInfoOperation.BuildANumberOfVariationsOnALinesSeriesInMs, true, default(ConfiguratorTypes), false);
						AppObject.InsertPerformanceRecordOperationTotals(OperationType.BuildAllActivated,
							true, default(ConfiguratorTypes), 1, false, selectedLine.BrandID);
						AppObject.InsertPerformanceRecordOperationTotals(OperationType.BuildAllLinesCreated,
							true, default(ConfiguratorTypes), oResults.AddedLines.Count, false, selectedLine.BrandID);

					}
				}
				else
				{
					MessageBox.Show(Strings.TooManyLinesSelected);
				}
			}
			else if (e.ClickedItem.Equals(tsbtnMyBuild))
			{
				// OpenMyBuildForm is raised with the quote ID only when it has subscribers.
				OpenMyBuildForm?.Invoke(m_oQuote.QuotationID);
			}
			else if (m_alCustomButtonNames != null && m_alCustomButtonNames.Count > 0 && m_alCustomButtonNames.Contains(e.ClickedItem.Name))
			{
				// Buttons whose names are listed in m_alCustomButtonNames publish
				// CustomToolstripEvent. Publishing happens only when an aggregator exists and the
				// event has subscribers, and it carries the button name, the quote and the
				// selected lines.
				if (m_oCustomRegion.RegionEventAggregator != null && m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.CustomToolstripEvent>().HasSubscribers)
				{
                    CustomToolstripEventParameters ctep = new CustomToolstripEventParameters
					{
						ButtonName = e.ClickedItem.Name,
						Quote = m_oQuote,
						SelectedLIMs = this.GetSelectedLines()
					};

					m_oCustomRegion.RegionEventAggregator.GetEvent<CustomUI.CustomToolstripEvent>().Publish(ctep);
				}
			}

			else // customer line item Handler 
			{
				// Any other item goes to customLineItemData with the selected line's ID, or
				// Guid.Empty when no line resolves. The quote is redisplayed only when a line was
				// selected.
				if (customLineItemData != null)
				{

					customLineItemData.Quote = m_oQuote;
					clsLineItem oLI = FindSelectedLI();
					if (oLI != null)
					{
						//Tell custom class it's button was clicked and refresh quote
						customLineItemData.ButtonClicked(oLI.LineItemID, this.toolStripLineItems, e);
						DisplayQuote(m_bOpenFromOrderHoldForm);
					}
					else
					{
						customLineItemData.ButtonClicked(Guid.Empty, this.toolStripLineItems, e);
					}


				} // end if not null

			} // end else customer line item Handler 


			// bUpdateToolbarButtons is false only for a split button whose ButtonPressed is false,
			// so clicks that do not press the button part leave the toolbar state alone.
			if (bUpdateToolbarButtons)
			{
				this.UpdateToolbarButtons();
			}

			// The record spans from the configuration finish time to now, which covers the cost
			// calculation. If configuration finished 2.5 s before this point, the record covers
			// those 2.5 s. A MinValue finish time, a null performance object or a false flag skips
			// it.
			if (bShowAfterConfigPerf && oConfigurationSessionPerformanceInfo != null && oConfigurationSessionPerformanceInfo.ConfigurationFinishedTime != DateTime.MinValue && AddPerformanceDataStatic.AddPerformanceDataObject != null)
			{
				//add a performance object for configuration after cost has been calculated
				AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
					oConfigurationSessionPerformanceInfo.ConfigurationFinishedTime,
					DateTime.Now, TimedInfoOperation.ConfigurationSessionInMsCostCalculated,
					true, oConfigurationSessionPerformanceInfo.ConfiguratorType, string.Empty,
					oConfigurationSessionPerformanceInfo.ConfigurationSessionID,
					oConfigurationSessionPerformanceInfo.UseUXConfigurator,
					oConfigurationSessionPerformanceInfo.BrandID);
			}

		}

    }
}
