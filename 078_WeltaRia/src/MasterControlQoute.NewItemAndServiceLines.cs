using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

using ZALDETIA.CallOldParadigm;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.LineItemControl;
using ZALDETIA.HelperClasses;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.UpdatePK;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace WeltaRia
{
	public partial class MasterControlQoute : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// <para>Edits a service line provided by the caller.</para>
		/// </summary>
		/// <param name="oLIM">The Line Item Master that the service line should be a part of.</param>
		/// <param name="oServiceLine">The service line that will be included when the edit page opens.</param>
		/// <param name="eEditType">The type of dialog to be opened and the actions to be performed.</param>
		/// <returns>Returns true if a service line is successfully created, edited, or chosen for deletion.</returns>
		private bool EditServiceLine(
			clsLineItemMaster oLIM,
			clsLineItem oServiceLine,
			ServiceLineEditTypes eEditType)
		{
			// Built before the switch and reused after it, so the after-edit programming point
			// sees the same info object the before-edit programming point saw.
			EditServiceLineInfo beforeEditServiceLineInfo = new EditServiceLineInfo(AppObject, m_oQuote, oLIM, oServiceLine, eEditType);
			// A programming point may veto the edit. Returning false here leaves the quote and the
			// line untouched.
			if (!m_oProgrammingPoints.BeforeEditServiceLine(beforeEditServiceLineInfo))
				return false;

			bool bServiceLineEdited = false;
			// Captured before any change so the master's sequence number can be put back when the
			// quote must keep its numbering.
			int iOriginalSequenceNumber = oLIM.Number;

			switch (eEditType)
			{
				case ServiceLineEditTypes.Add:
				{
					// Add succeeds only for a line that is not already on the master. The line is
					// attached after the switch, once UpdateServiceLine reports success.
					bServiceLineEdited = !oLIM.LineItems.Contains(oServiceLine) && UpdateServiceLine(oServiceLine, oLIM, true);
					break;
				}
				case ServiceLineEditTypes.Edit:
				{
					// A manufacturer user editing a line created in the ZALDETIAUser context may
					// only replace its description through the dialog. The full service-line
					// editor is not opened for it.
					if (oServiceLine.UserContext == UserContexts.ZALDETIAUser && AppObject.User.UserContext == UserContexts.MCP)
					{
						using (FormMakeServicedByManufacturer form = new FormMakeServicedByManufacturer(appIcon, oServiceLine.Description, false))
						{
							bServiceLineEdited = form.ShowDialog(this) == DialogResult.OK;
							if (bServiceLineEdited)
							{
								oServiceLine.Description = form.ManufacturerServiceDescription;
							}
						}
					}
					else if (oServiceLine.UserContext != AppObject.User.UserContext)
					{
						CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.YouCannotModifyAServiceLineCreatedByAnotherOrganization, CenterpointQuoteControlsResources.Strings.EditServiceLine);
						bServiceLineEdited = false;
					}
					else
					{
						// Edit requires the line to already belong to this master. The update runs
						// without touch-time preferences, unlike Add.
						bServiceLineEdited = oLIM.LineItems.Contains(oServiceLine) && UpdateServiceLine(oServiceLine, oLIM, false);
					}

					break;
				}
				case ServiceLineEditTypes.Delete:
				{
					// Delete carries no dialog of its own. It succeeds only for a line from the
					// user's own context that is on this master, and the removal happens after the
					// switch.
					if (oServiceLine.UserContext != AppObject.User.UserContext)
					{
						CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.YouCannotDeleteAServiceLineCreatedByAnotherOrganization, CenterpointQuoteControlsResources.Strings.DeleteServiceLine);
						bServiceLineEdited = false;
					}
					else
					{
						bServiceLineEdited = oLIM.LineItems.Contains(oServiceLine);
					}

					break;
				}
				default:
				{
					// An unknown edit type returns before any repricing and before the after-edit
					// programming point fires.
					return false;
				}

			}

			// Everything below runs only on success, so a cancelled or refused edit does not
			// reprice, renumber or dirty the quote.
			if (bServiceLineEdited)
			{
				if (eEditType == ServiceLineEditTypes.Add)
				{
					oLIM.AddLineItem(oServiceLine);
				}
				else if (eEditType == ServiceLineEditTypes.Delete)
				{
					oLIM.LineItems.Remove(oServiceLine);
				}

				//update quote margin
				if (PricingHelper.CanUpdateQuoteDiscount(this.fCustomerDiscount, m_oQuote, AppObject, bReOrderQuote))
				{
					// Runs after the add or remove so pricing sees the master's final set of
					// lines. For Delete it still prices the removed line object.
					CommonLibrary.Pricing.UpdatePricing(oServiceLine, this.fCustomerDiscount, AppConfig.DiscountUserEnteredParts);
				}

				// Margin preferences are applied once per line. A line that already has them keeps
				// its existing margins.
				if (!oServiceLine.MarginPreferencesSet)
					PricingShared.SetMarginPreferences(m_oQuote, oServiceLine, true, AppObject, oLIM.BrandID);


				DoesTieredPricingExistForBrandParameters tieredPricingExistForBrandParameters = new DoesTieredPricingExistForBrandParameters(m_oQuote, oLIM.BrandID);
				// With tiered pricing, every master of the brand returned by the quote is repriced
				// together, because a tier can depend on the other lines. Otherwise only this
				// master is repriced, wrapped in the before/after margin programming points.
				if (m_oProgrammingPoints.DoesTieredPricingExistForBrand(tieredPricingExistForBrandParameters) ||
					oLIM.DoesTieredPricingExist())
				{
					CommonLibrary.Quotation.LineItemMasterList oLimList = m_oQuote.GetLineItemMastersToReprice(oLIM.BrandID);
					PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, m_oQuote, AppObject, bUseCustomerListPriceCodes, oLimList, oLIM.BrandID, true);
				}
				else
				{
					BeforeUpdateMarginParameters beforeUpdateMarginParams = new BeforeUpdateMarginParameters(
						BeforeUpdateMarginParametersTypes.UpdateMarginSingleLIM, m_oQuote, oLIM, null, AppObject);
					m_oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParams);

					AppObject.UpdateMarginFromQuote(oLIM, m_oQuote, true, bUseCustomerListPriceCodes);

					AfterUpdateMarginParameters afterUpdateMarginParams = new AfterUpdateMarginParameters(
						AfterUpdateMarginParametersTypes.UpdateMarginSingleLIM, m_oQuote, oLIM, null, AppObject);
					m_oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParams);
				}

				m_oProgrammingPoints.AfterEditServiceLine(beforeEditServiceLineInfo);

				// Listeners and quote totals are updated after repricing so they see the new
				// prices.
				m_oEditItemShared.OnLineItemEdit(m_oQuote, oLIM.LineItemMasterID);
				m_oEditItemShared.UpdateQuoteAfterLineChanges(m_oQuote, this.fCustomerDiscount);
				this.LineItemEdited?.Invoke(oLIM.LineItemMasterID);

				if (m_oQuote.Status == CommonLibrary.Quotation.QuoteStatus.None || m_oQuote.Status == CommonLibrary.Quotation.QuoteStatus.OrderHeld)
				{
					// Line-master numbers are reset on a quote that has never been ordered and is
					// not a drop-ship order. For None (an open quote) and OrderHeld status,
					// bResetNumberAfterDelete also forces a reset. In every other case this master
					// keeps its original number.
					if (this.bResetNumberAfterDelete || ((m_oQuote.FirstOrderDate == DateTime.MinValue) && (m_oQuote.Status != CommonLibrary.Quotation.QuoteStatus.Drop_Ship_Order)))
					{
						//reset the LineItemMaster numbers
						m_oQuote.ResetLineItemMasterNumber();
					}
					else
					{
						//restore the previous LineNumber
						oLIM.Number = iOriginalSequenceNumber;
					}
				}
				else
				{
					// For other statuses the flag is ignored, and the numbering rule depends only
					// on the first order date and the drop-ship status.
					if ((m_oQuote.FirstOrderDate == DateTime.MinValue) && (m_oQuote.Status != CommonLibrary.Quotation.QuoteStatus.Drop_Ship_Order))
					{
						//reset the LineItemMaster numbers
						m_oQuote.ResetLineItemMasterNumber();
					}
					else
					{
						//restore the previous LineNumber
						oLIM.Number = iOriginalSequenceNumber;
					}
				}

				//refresh the item in the line item control
				DisplayQuote();

				//select the line we modified
				wpfLineItemControl.LineItemContainer.SelectLineItemMaster(oLIM);

				// Marked dirty last, after display and selection, so the saved state includes the
				// final renumbering.
				QuoteSetDirty(true, m_oQuote);
			}

			return bServiceLineEdited;
		}

		private bool ICanEditThisLine(Guid VersionID)
		{
			// The final argument is passed as false. What it controls lives in CopyLineHelper.
			return CopyLineHelper.IHavePermissionToUsePK(this.AppObject, VersionID, false);
		}

		private bool CopyItem(CommonLibrary.Quotation.clsLineItemMaster oLIM, bool bImport, bool bUpdatePK, ref Guid gNewLIMID, bool copyAndInsert, int newLineNumber, ref string errorMessage)
		{
			EditItemSharedResults results;
			// The purchase view is passed as the negation of QuoteView. Results are applied to
			// listeners and the UI even when no changes were made, so line selection can still
			// move.
			var changesMade = m_oEditItemShared.CopyItem(m_oQuote, oLIM, bImport, bUpdatePK, ref gNewLIMID, copyAndInsert, newLineNumber, ref errorMessage,
				!lineItemMasterContainer.QuoteView, this.fCustomerDiscount, false, out results);
			UpdatesAfterNewOrEdit(results);
			return changesMade;
		}

		private bool NewItem(bool bInsert, bool IsDealerQuoteLine, ConfiguratorChoice oChoice, out ConfigurationSessionPerformanceInfo configurationSessionPerformance)
		{
			// Start of the whole add-line interaction, including time spent in the chooser. It is
			// recorded with usage statistics.
			DateTime OpenConfiguratorTime = DateTime.Now;
			configurationSessionPerformance = new ConfigurationSessionPerformanceInfo();
			// Checked against the selected master's index so a programming point can refuse an
			// insert at that position. The progress dialog must be closed on refusal, or it stays
			// open.
			if (!m_oEditItemShared.BeforeNewLineAttempt(m_oQuote, bInsert, m_oQuote.FindLineItemMasterIndex(FindSelectedLIM())))
			{
				CloseQuoteOpenProgressDialog();
				return false;
			}

			if (this.m_oQuoteOpenProgressDialogCallback != null)
			{
				m_oQuoteOpenProgressDialogCallback.SetLabelValue(CenterpointQuoteControlsResources.Strings.LoadingCatalogDetails);
			}

			ConfiguratorStructList oCSL = AppObject.LocalDataAccess.GetAllConfigurators(true, false);
			// With no configurators nothing can load, so the progress dialog is closed here. The
			// method then falls through to the final AfterNewLineItemAttempt and returns false.
			if (oCSL.Count == 0)
			{
				//The configuratorList is null, we can close the m_oQuoteOpenProgressDialog
				CloseQuoteOpenProgressDialog();
			}
			System.Collections.Hashtable oPreferencesHashtableForConfigurators = new System.Collections.Hashtable();
			foreach (ConfiguratorStruct configStruct in oCSL)
			{
				// Add this configurator and its preference configuration to the hash table		
				oPreferencesHashtableForConfigurators.Add(configStruct.ConfiguratorID, configStruct);
			}

			bool NewItemCreated = false;
			bool IsSpecialOrderLine = false;

			string sQuickCode = null;
			int iVendorID = 0;
			ConfiguratorStruct oConfig = new ConfiguratorStruct();
			// Created before the configurator runs. The later overload may replace it through its
			// ref parameter.
			clsLineItemMaster oLIM = LineItemMasterHelper.CreateLIMObjectForNewLine(m_oQuote, !lineItemMasterContainer.QuoteView, AppObject);
			LineItemMasterList oLIML = new LineItemMasterList(m_oQuote);
			if (oCSL.Count > 0)
			{
				oCSL = CheckForServiceAllowed(oCSL);
				oConfig = oCSL.GetConfiguratorByID(oChoice.ConfiguratorID);
				int iBrandID = oChoice.BrandID;
				ConfiguratorClasses configClass = oChoice.ClassToLoad;
				OtherConfigurationTechnologies OCT = oChoice.OCT;
				DealerVendorDefinition oVendor = null;

				DateTime configuratorDialogEnds = System.DateTime.Now;
				bool useChoice = false;

				// The chooser dialog opens when the caller gave no choice, the chosen configurator
				// is not in the allowed list, or the app is in vendor mode. Cancelling the dialog
				// leaves useChoice false, and the default struct then reaches VerifyConfigurator.
				if (oChoice.IsNullChoice || oConfig == null || AppObject.VendorMode)
				{
					oConfig = new ConfiguratorStruct();
					ChooseConfigurator fChooseConfig = new ChooseConfigurator(oCSL, userObject, AppConfig, AppObject, m_oProgrammingPoints, m_oQuote, lineItemMasterContainer.QuoteView, true, m_iPreviousVendorID);
					if (fChooseConfig.ShowDialog(this) == DialogResult.OK)
					{
						configuratorDialogEnds = System.DateTime.Now;
						oVendor = fChooseConfig.Vendor;
						oConfig = fChooseConfig.Configurator;
						iBrandID = fChooseConfig.BrandID;
						configClass = oConfig.ClassToLoad;
						OCT = fChooseConfig.OtherConfigurationTechnology;

						IsSpecialOrderLine = fChooseConfig.SpecialOrder;
						sQuickCode = fChooseConfig.QuickCode;

						useChoice = true;
					}
				}
				else
				{
					//oConfig was specified, fire an event in case the ProgrammingPoint
					//needs to override the selected configurator
					oConfig = m_oProgrammingPoints.OverrideSelectedConfiguratorStruct(
						new OverrideSelectedConfiguratorStructParams(oConfig, AppObject, m_oQuote));
					// A caller-supplied choice keeps its brand, class and other configuration
					// technology from oChoice. Only the configurator struct may be replaced by the
					// programming point.
					useChoice = true;
				}

				if (useChoice)
				{
					BeforeNewLineItemAfterConfiguratorSelectedParam beforeNewLineItemParams =
						new BeforeNewLineItemAfterConfiguratorSelectedParam(m_oQuote, AppObject, (ConfiguratorTypes)oConfig.ConfiguratorType);
					// An early return here skips AfterNewLineItemAttempt.
					if (!m_oProgrammingPoints.BeforeNewLineItemAfterConfiguratorSelected(beforeNewLineItemParams))
						return false;

					// Peform additional actions
					// Track the most recently selected vendor 
					// for use during line item creation
					if (oVendor != null)
					{
						m_iPreviousVendorID = oVendor.ID;
					}
					else
					{
						// Reset to 0 when no vendor was chosen, so the next chooser does not
						// preselect a stale vendor.
						m_iPreviousVendorID = 0;
					}

					// A dealer-quote vendor hands the request to VendorNewLineRequest listeners
					// and creates no line here. With no listener the result is false.
					if (oVendor != null && oVendor.Type == ZALDETIA.CommonLibrary.DealerVendor.DealerVendorType.DealerQuote)
					{
						//user selected a quote from a lookup host
						CloseQuoteOpenProgressDialog();
						if (this.VendorNewLineRequest != null)
						{
							this.VendorNewLineRequest(oVendor.ID);
							UpdateUIAfterVendorEvent(Guid.Empty);
							return true;
						}
						else
						{
							return false;
						}
					}
					else if (OCT == OtherConfigurationTechnologies.StockUnit)
					{
						// Stock units follow their own dialog flow and return without configurator
						// verification or usage statistics.
						bool createdNewLine = NewItemStockUnit();
						m_oProgrammingPoints.AfterNewLineItemAttempt(m_oQuote, AppObject);
						return createdNewLine;
					}
					else
					{
						oLIM.BrandID = iBrandID;
						oLIM.ConfiguratorClass = configClass;

						if (oVendor != null)
						{
							iVendorID = oVendor.ID;

							// The dealer call-back question is asked only when configured, the
							// network is up and the dealer still needs a reply. The user's answer
							// is saved either way.
							if (this.AppConfig.UseDealerCallBack && AppObject.NetworkIsAvailable)
							{
								//there is a valid dealer selected
								//ask if the user wants to do the customer the call back
								if (DealerCallBackNeedsQuestion(iVendorID))
								{
									if (ZALDETIA.CommonLibrary.ZALDETIABox.Show(this.AppConfig.DealerCallBackQuestion, CenterpointQuoteControlsResources.Strings.SubmitRequest, MessageBoxButtons.YesNo) == DialogResult.Yes)
									{
										DealerCallBackSaveResponse(iVendorID, true);
									}
									else
									{
										DealerCallBackSaveResponse(iVendorID, false);
									}
								}
							}
						}
					}
				}

				if (VerifyConfigurator(oConfig))
				{
					if (oConfig.ConfiguratorType == (int)ConfiguratorTypes.Import)
					{
						bool importCreated = NewItemImport(bInsert, oConfig, oLIM, sQuickCode, IsSpecialOrderLine, oPreferencesHashtableForConfigurators, configuratorDialogEnds);
						// The vendor is stamped only after a successful import and only for a real
						// vendor ID (above 0).
						if (importCreated && iVendorID > 0)
							oLIM.DealerVendor.VendorID = iVendorID;

						m_oProgrammingPoints.AfterNewLineItemAttempt(m_oQuote, AppObject);
						if (importCreated)
						{
							ProcessInsertPerformanceRecordOperationTotals(oConfig, OperationType.AddLine, oLIM.BrandID);
							ProcessInsertPerformanceRecordTimed(oConfig, TimedInfoOperation.CloseConfiguratorSelectLineType, OpenConfiguratorTime, oLIM.BrandID);
						}
						return importCreated;
					}
					else if (oConfig.ConfiguratorType == (int)ConfiguratorTypes.SERVICE_CONFIG)
					{
						// Service masters are not reconfigured when their quantity changes.
						oLIM.CallConfiguratorOnQtyChange = false;
						bool serviceCreated = NewItemService(bInsert, oConfig, oLIM, iVendorID);
						m_oProgrammingPoints.AfterNewLineItemAttempt(m_oQuote, AppObject);
						if (serviceCreated)
						{
							ProcessInsertPerformanceRecordTimed(oConfig, TimedInfoOperation.CloseConfiguratorSelectLineType, OpenConfiguratorTime, oLIM.BrandID);
							ProcessInsertPerformanceRecordOperationTotals(oConfig, OperationType.AddLine, oLIM.BrandID);
						}
						return serviceCreated;
					}
					else if (oConfig.ConfiguratorID != Guid.Empty)
					{
						LineItemMasterList oLineItemMastersCreated = null;
						// The configurator itself is called with AllowMultiple set to true, so one
						// session may create several masters.
						NewItemCreated = NewItem(bInsert, oConfig, ref oLIM, sQuickCode, IsSpecialOrderLine, oPreferencesHashtableForConfigurators,
							IsDealerQuoteLine, iVendorID, true, configuratorDialogEnds, out configurationSessionPerformance, out oLineItemMastersCreated);
						// Update multipliers
						if (NewItemCreated)
						{
							foreach (clsLineItemMaster oLineItemMaster in m_oQuote.LineItemMasters)
							{
								foreach (clsLineItem oLI in oLineItemMaster.LineItems)
								{
									// Recomputed for every line on the quote, not only new ones.
									// Integer quantities would divide as integers, so 3 / 2 gives
									// 1, and a master quantity of 0 would throw.
									oLI.Multiplier = oLI.Quantity / oLineItemMaster.Quantity;
								}
							}
						}

						m_oProgrammingPoints.AfterNewLineItemAttempt(m_oQuote, AppObject);
						if (NewItemCreated && AddPerformanceDataStatic.AddPerformanceDataObject != null)
						{
							ProcessInsertPerformanceRecordTimed(oConfig, TimedInfoOperation.CloseConfiguratorSelectLineType, OpenConfiguratorTime, oLIM.BrandID);
							// When the configurator returns a list, each created master is counted
							// once, under that master's own brand.
							if (oLineItemMastersCreated != null)
							{
								// Increment LINE ITEMS operation for multiple newly added lines
								foreach (clsLineItemMaster newLineItemMaster in oLineItemMastersCreated)
								{
									ProcessInsertPerformanceRecordOperationTotals(oConfig, OperationType.AddLine, newLineItemMaster.BrandID);
								}
							}
							else
							{
								// Increment LINE ITEMS operation by 1
								ProcessInsertPerformanceRecordOperationTotals(oConfig, OperationType.AddLine, oLIM.BrandID);
							}
							// Create a list of preferences and options to record usage
							PreferenceTotalsInfoList preferenceUsageTotalsList = new PreferenceTotalsInfoList();
							preferenceUsageTotalsList = GetPreferenceTotalsInfoList(oLIM);

							// If there are any preferences or options, record the preference/option usage
							if (preferenceUsageTotalsList.Count > 0)
							{
								// Configurator will remain unknown to prevent multiple CONFIGURATORS records being inserted for each usage
								AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.PreferenceSelected, true, CommonLibrary.ConfiguratorTypes.UnknownProcedureType, preferenceUsageTotalsList, false, string.Empty, iBrandID);
							}
						}
						return NewItemCreated;
					}
				}
			}

			// Reached when no configurator exists, verification fails, or the configurator ID is
			// empty. NewItemCreated is still false on this path.
			m_oProgrammingPoints.AfterNewLineItemAttempt(m_oQuote, AppObject);
			return NewItemCreated;
		}

		private bool NewItemStockUnit()
		{
			CloseQuoteOpenProgressDialog();

			// On the first line of an empty quote, the quote pricing preferences are synced before
			// lines are created so the new line prices with them.
			if (this.m_oQuote.LineItemMasters.Count == 0)
			{
				lineItemMasterContainer.UpdateQuotePricingPreferences();
			}

			if (AppConfig != null && AppConfig.ProductBuilderConfiguration != null && AppConfig.ProductBuilderConfiguration.UseProductionBuilder)
			{
				var productBuilderForm = new StockUnitConfigurator.frmProductBuilderSKUEntry(m_oQuote, AppObject, m_oProgrammingPoints);
				productBuilderForm.Icon = this.appIcon;
				productBuilderForm.ShowDialog();
				// A dialog closed with OK but no created lines still counts as no change.
				if (productBuilderForm.DialogResult == DialogResult.OK && productBuilderForm.CreatedLines != null && productBuilderForm.CreatedLines.Count != 0)
				{
					// Stock units are never inserted at the selection. They are added with no
					// dealer vendor (0).
					return AfterNewItems(productBuilderForm.CreatedLines, false, 0);
				}
			}
			else
			{
				var productForm = new StockUnitConfigurator.frmStockUnitQuickEntry(m_oQuote, AppObject, m_oProgrammingPoints);
				productForm.Icon = this.appIcon;
				productForm.ShowDialog();
				if (productForm.DialogResult == DialogResult.OK && productForm.CreatedLines != null && productForm.CreatedLines.Count != 0)
				{
					return AfterNewItems(productForm.CreatedLines, false, 0);
				}
			}
			return false;
		}

		private bool NewItem(
			bool bInsert,
			ConfiguratorStruct oCS,
			ref CommonLibrary.Quotation.clsLineItemMaster oLIM,
			string sQuickCode,
			bool bSpecialOrder,
			System.Collections.Hashtable oHash,
			bool IsDealerQuoteLine,
			int iDealerVendorID,
			bool AllowMultiple,
			DateTime startTimeOpenConfigurator,
			out ConfigurationSessionPerformanceInfo configurationSessionPerformance,
			out LineItemMasterList lineItemMastersCreated)
		{
			bool bCreated = false;

			if (this.m_oQuote.LineItemMasters.Count == 0)
			{
				lineItemMasterContainer.UpdateQuotePricingPreferences();
			}

			// ParentForm must be non-null here, or reading its Handle throws.
			ZALDETIA.CallOldParadigm.CallConfigurator oCall = new ZALDETIA.CallOldParadigm.CallConfigurator(oCS, AppObject, this.m_oProgrammingPoints, m_oQuote, oHash);
			oCall.ParentWindowHandle = this.ParentForm.Handle;

			lineItemMastersCreated = null;

			CallConfiguratorNewParams callConfiguratorParams = new CallConfiguratorNewParams
			{
				AllowMultiSelect = AllowMultiple,
				IsDealerQuoteLine = IsDealerQuoteLine,
				LineItemMaster = oLIM,
				QuickCode = sQuickCode,
				SpecialOrder = bSpecialOrder,
				UpdatePreferences = true,
				PreferenceConfiguration = this.AppObject.RetrievePreferenceGroups(this.m_oQuote.ClientID, this.m_oQuote.ParentClientID),
				ConfiguratorCalledFromPurchaseView = !lineItemMasterContainer.QuoteView,
				QuoteOpenProgressDialog = m_oQuoteOpenProgressDialogCallback
			};

			callConfiguratorParams.ConfigurationSessionPerformanceData.ConfiguratorLaunchedTime = startTimeOpenConfigurator;

			configurationSessionPerformance = new ConfigurationSessionPerformanceInfo();

			//if we are calling the Universal Configurator, verify that the user can see parts
			if (oCS.ConfiguratorType == (int)ConfiguratorTypes.Universal)
			{
				callConfiguratorParams.CanAddParts = AppObject.User.ValidateSecurity("ShowPartsInUXConfigurator");

				//Never use the LATEST product knowledge version when opening a line in the Universal Configurator
				oCall.UseLatestPK = false;
				oCall.UserConfigurationChanges = GlobalChanges.UserConfigurationChangesSessionData.InitializeUserConfigurationChanges(UserConfigurationChangeWorkflows.Quoting, AppObject, m_oQuote, false);
			}
			if (!string.IsNullOrEmpty(sQuickCode))
			{
				string sErrorMessage = "";
				// An error message set by the configurator is read back but only the generic
				// invalid-quick-code message is shown.
				callConfiguratorParams.ErrorMessage = sErrorMessage;
				bCreated = oCall.NewLineItemMasterFromQuickCode(callConfiguratorParams);
				oLIM = callConfiguratorParams.LineItemMaster;
				sErrorMessage = callConfiguratorParams.ErrorMessage;
				configurationSessionPerformance = callConfiguratorParams.ConfigurationSessionPerformanceData;
				if (bCreated)
				{
					bCreated = AfterNewItem(oLIM, bInsert, iDealerVendorID);
				}
				else
				{
					CommonLibrary.ZALDETIABox.Show(WeltaRia.CenterpointQuoteControlsResources.Strings.InvalidQuickCode, WeltaRia.CenterpointQuoteControlsResources.Strings.Error);
				}
			}
			else
			{
				if (AllowMultiple)
				{
					lineItemMastersCreated = new LineItemMasterList(m_oQuote);
					callConfiguratorParams.LineItemMasterList = lineItemMastersCreated;
					bCreated = oCall.NewLineItemMasterMulti(callConfiguratorParams);
					lineItemMastersCreated = callConfiguratorParams.LineItemMasterList;
					oLIM = callConfiguratorParams.LineItemMaster;
					configurationSessionPerformance = callConfiguratorParams.ConfigurationSessionPerformanceData;
					// Short-circuit: AfterNewItems runs only if the configurator reported success.
					bCreated = bCreated && AfterNewItems(lineItemMastersCreated, bInsert, iDealerVendorID);
					if (bCreated)
					{
						// On success the first created master stands in as the primary one for
						// statistics and preferences.
						oLIM = lineItemMastersCreated[0];
					}
				}
				else
				{
					bCreated = oCall.NewLineItemMasterSingle(callConfiguratorParams);
					oLIM = callConfiguratorParams.LineItemMaster;
					configurationSessionPerformance = callConfiguratorParams.ConfigurationSessionPerformanceData;
					bCreated = bCreated && AfterNewItem(oLIM, bInsert, iDealerVendorID);
				}
			}

			// Applied whether or not a line was created, because the configurator may update
			// preferences even on cancel.
			if (callConfiguratorParams.UpdatePreferences)
			{
				m_oEditItemShared.UpdateQuotePreferences(m_oQuote, callConfiguratorParams.UpdatedPreferences);
			}

			if (bCreated)
			{
				GlobalChanges.UserConfigurationChangesSessionData.ProcessUserConfigurationChanges(oCall.UserConfigurationChanges, AppObject, m_oQuote);
			}

			return bCreated;
		}

		private bool AfterNewItems(LineItemMasterList oLIML, bool bInsert, int iDealerVendorID)
		{
			EditItemSharedResults results;
			var bChanged = m_oEditItemShared.AfterNewItems(m_oQuote, oLIML, bInsert, iDealerVendorID, m_oQuote.FindLineItemMasterIndex(FindSelectedLIM()), !lineItemMasterContainer.QuoteView, this.fCustomerDiscount, out results);
			UpdatesAfterNewOrEdit(results);
			return bChanged;
		}

		private bool AfterNewItem(clsLineItemMaster oLIM, bool bInsert, int iDealerVendorID)
		{
			var oLIML = new LineItemMasterList();
			oLIML.Add(oLIM);
			return AfterNewItems(oLIML, bInsert, iDealerVendorID);
		}

		private void UpdatesAfterNewOrEdit(EditItemSharedResults results)
		{
			// Listener events and UI refreshes happen only when there are changes. Line selection
			// below still runs when nothing changed.
			if (results.AnyChanges)
			{
				if ((results.EditedLine != Guid.Empty) && m_oQuote.LineItemMasters.GetLineItemMaster(results.EditedLine) != null)
				{
					 // Lines that no longer exist on the quote raise no event. A full redisplay or
					 // a refresh of all lines makes a single-row refresh unnecessary.
					 LineItemEdited?.Invoke(results.EditedLine);
					if (!results.DisplayQuote && !results.RefreshAllLines)
						wpfLineItemControl.LineItemContainer.RefreshLineItemMaster(results.EditedLine);
				}
				foreach (var addedLine in results.AddedLines)
				{
					// Recorded for the session even if the line has since left the quote.
					m_oLineItemMastersAddedThisSession.Add(addedLine);

					var addedLIM = m_oQuote.LineItemMasters.GetLineItemMaster(addedLine);
					if (addedLIM != null)
					{
						 LineItemAdded?.Invoke(addedLine);
						if (!results.DisplayQuote)
							AddLineItem(addedLIM, true);
					}
				}
				foreach (var addedCancelFeeLine in results.AddedCancelFeeLines)
				{
					if (!results.DisplayQuote)
					{
						var lim = m_oQuote.LineItemMasters.GetLineItemMaster(addedCancelFeeLine);
						if (lim != null)
							AddLineItem(lim, false);
					}
				}
				foreach (var deletedLine in results.DeletedLines)
				{
					 LineItemDeleted?.Invoke(deletedLine);
				}
				foreach (var canceledLine in results.CanceledLines)
				{
					if (ChangeLineItemCancelledStatus != null)
					{
						var lim = m_oQuote.LineItemMasters.GetLineItemMaster(canceledLine.Item1);
						// The canceled master may already sit in the quote's list of masters to
						// delete, so it is looked up there. The handler can still receive null if
						// it is in neither list.
						if (lim == null)
						{
							//A previously saved version of the Line Item Master was deleted.
							//This occurs only in the cancellation workflow where we replace the
							//previously saved line item master with a new version containing a cancellation fee.
							lim = m_oQuote.LineItemMasterListToDelete.GetLineItemMaster(canceledLine.Item1);
						}
						ChangeLineItemCancelledStatus(lim, canceledLine.Item2);
					}
					if (!results.DisplayQuote && !results.RefreshAllLines)
						wpfLineItemControl.LineItemContainer.RefreshLineItemMaster(canceledLine.Item1);
				}
				foreach (var qtyChangedLine in results.QuantityChangedLines)
				{
					if (m_oQuote.LineItemMasters.GetLineItemMaster(qtyChangedLine) != null)
					{
						 LineItemQtyChanged?.Invoke(qtyChangedLine);
						if (!results.DisplayQuote && !results.RefreshAllLines)
							wpfLineItemControl.LineItemContainer.RefreshLineItemMaster(qtyChangedLine);
					}
				}
				if (results.GloballyChangedLines.Count != 0)
				{
					 // Guid.Empty signals listeners that many lines changed, not a single one.
					 LineItemEdited?.Invoke(Guid.Empty);
				}
				if (results.OrderTypeChanged)
				{
					 OrderTypeChanged?.Invoke();
				}
				if (results.DisplayQuote)
				{
					// A full redisplay replaces the separate setup-charge, toolbar and totals
					// refreshes.
					RefreshQuoteAfterProgrammingPoints(results.Quote);
				}
				else
				{
					if (results.RefreshAllLines)
						wpfLineItemControl.LineItemContainer.RefreshAllLines(true);

					//don't just refresh cell list
					RefreshSetupChargeLineItems();
					UpdateToolbarButtons();
					UpdatePricingTotals();
				}
				QuoteSetDirty(true, m_oQuote);
			}

			if ((results.LineToSelect != Guid.Empty))
			{
				SelectLineItemMaster(results.LineToSelect);
				// If there is a PO control, sync it up as well.
				if (AppObject.AppConfig.EnablePOFunctionality)
				{
					lineItemMasterContainer.LineItemControlPO.SelectLineItemMaster(m_oQuote.GetLineItemMaster(results.LineToSelect));
				}
			}
		}

		public void RefreshQuoteAfterProgrammingPoints(CommonLibrary.Quotation.clsQuotation quote)
		{
			var reload = m_oProgrammingPoints.RefreshQuote;
			if (reload)
			{
				// Cleared before the redisplay so the reload request is consumed exactly once.
				m_oProgrammingPoints.RefreshQuote = false;
			}

			DisplayQuote(this.m_bOpenFromOrderHoldForm);

			if (reload)
			{
				//if we reloaded, there should be no changes since we did a save prompt.
				//if the set quote dirty is sent with false, we will not set the status to saved
				// on the orders screen.
				quote.OnSetQuoteDirty(true, quote);
			}
		}

		/// <summary>
		/// Adds a SERVICE line item to the quote and populates the SERVICE line item with
		/// the information from the configurator.
		/// </summary>
		/// <param name="bInsert"></param>
		/// <param name="oCS"></param>
		/// <param name="oLIM"></param>
		/// <returns></returns>
		private bool NewItemService(bool bInsert, ConfiguratorStruct oCS, CommonLibrary.Quotation.clsLineItemMaster oLIM, int iDealerVendorID)
		{
			// Guards against misuse. A non-service configurator produces no line.
			if (oCS.ConfiguratorType != (int)ConfiguratorTypes.SERVICE_CONFIG)
			{
				return false;
			}

			clsLineItem oLIService = new clsLineItem();
			oLIService.Quantity = 1;
			// With unique minor numbers the number is taken from the quote-wide counter. Otherwise
			// it is one past this master's largest minor number, so a master whose largest is 4
			// gets 5.
			if (AppConfig.UniqueMinorLineNumber)
			{
				oLIService.Number = m_oQuote.NextLineItemNumber;
			}
			else
			{
				oLIService.Number = oLIM.GreatestMinorNumber + 1;
			}
			oLIService.ConfiguratorType = ConfiguratorTypes.SERVICE_CONFIG;
			// Stamped with the creator's context. EditServiceLine later refuses other
			// organizations' edits and deletes based on it.
			oLIService.UserContext = AppObject.User.UserContext;

			// The line is attached only after the editor accepts it, so a cancel leaves the master
			// unchanged.
			if (UpdateServiceLine(oLIService, oLIM, true))
			{
				// The PackingCharge is set to 0.0 for a new SERVICE line
				oLIService.PackingCharge = 0.0;
				oLIM.AddLineItem(oLIService);
				return AfterNewItem(oLIM, bInsert, iDealerVendorID);
			}

			return false;
		}

		/// <summary>
		/// Updates the edited/newly created service line
		/// </summary>
		/// <param name="oLI">the SERVICE line that was added, edited, or deleted</param>
		/// <param name="oLIM">the Line Item Master the SERVICE line is part of</param>
		/// <param name="applyTouchTimePrefs">if set to <c>true</c> [apply touch time prefs].</param>
		/// <returns></returns>
		private bool UpdateServiceLine(clsLineItem oLI, clsLineItemMaster oLIM, bool applyTouchTimePrefs)
		{
			// The read-only state is passed through, so the shared editor can open without
			// allowing changes.
			return m_oEditItemShared.UpdateServiceLine(oLI, oLIM, m_oQuote, applyTouchTimePrefs, ReadOnly);
		}

		/// <summary>
		/// Determines whether the selected LIM and selected LI qualify for an edit or delete action.
		/// The items qualify only if the given SERVICE line is part of the given LIM and the
		/// SERVICE line was generated by the Service Configurator or is an installation SERVICE line.
		/// </summary>
		/// <param name="oSelectedLIM">the LIM</param>
		/// <param name="oServiceLine">the LI</param>
		/// <param name="EditType">the type of edit being done (used to determine permission to perform the edit)</param>
		/// <returns>True if the given LIM and LI qualify for the edit or delete action based on the edit type</returns>
		private bool EditLineAsService(clsLineItemMaster oSelectedLIM, clsLineItem oServiceLine, ServiceLineEditTypes EditType)
		{
			// The line must belong to the given master. A null master or line never qualifies.
			if (oSelectedLIM != null && oServiceLine != null && oSelectedLIM.LineItems.Contains(oServiceLine))
			{
				// If this is an SSO quote, then service line deletion is fine
				if (oServiceLine.ConfiguratorType == ConfiguratorTypes.SERVICE_CONFIG &&
					m_oQuote.ChildType == CommonLibrary.Quotation.ChildQuoteTypes.SelectCareQuote)
				{
					// We have to not allow deleting the last service line
					if (EditType == ServiceLineEditTypes.Delete && oSelectedLIM.LineItems.Count == 1)
					{
						return false;
					}
					else
					{
						return true;
					}
				}

				// Installation lines may only be edited, never deleted through this path, and only
				// with the CanEditInstallLines right.
				if (EditType == ServiceLineEditTypes.Edit && oServiceLine.Installable == Installable.InstallationLine &&
					AppObject.User.ValidateSecurity("CanEditInstallLines"))
				{
					return true;
				}
			}

			return false;
		}
	}
}
