using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.ProgrammingPoints;
using DorroTo.ZALDETIACalendarControl;

namespace WeltaRia
{
	/// <summary>
	/// Base UI component for the Quote header.
	/// </summary>
	public partial class baseMainControl : UserControl
	{
		#region control events

		/// <summary>
		/// This method is called when the index of the combo box changes.
		/// </summary>
		private void comboSalesPerson_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (m_bInhibitSalesRep)
				return;

			CommonLibrary.SalesRep salesperson = (CommonLibrary.SalesRep)this.comboSalesPerson.SelectedItem;

			if (bLoading == false)
			{
				//Allows a default sales rep to be added but still have a primary sales rep in the box.
				//If the primary sales person already exists in the commissions list with a different commission
				//it shows an error, and then removes the default sales rep.

				if (m_oCommissionsSalesList.Count > 1)
				{
					bool bSalesPersonFound = false;
					CommonLibrary.SalesRep oDefaultSalesRep = null;
					// Whichever entry has the highest commission is treated as the default rep. On
					// equal commissions the earlier entry is kept.
					foreach (CommonLibrary.SalesRep commissionsalesperson in m_oCommissionsSalesList)
					{
						//Save the default sales rep object if it defaults added first
						if (oDefaultSalesRep == null || commissionsalesperson.Commission > oDefaultSalesRep.Commission)
							oDefaultSalesRep = commissionsalesperson;

						if (commissionsalesperson.Equals(salesperson.RepName))
							bSalesPersonFound = true;
					}

					// A rep who already holds a commission entry cannot also become the primary
					// rep, so the selection goes back to the default rep.
					if (bSalesPersonFound == true)
					{
						//The sales person selected is in the commissions list and needs to be removed.

						MessageBox.Show(string.Format(BaseQuoteHeaderResources.Strings.SalesPersonExistsMessage, lblSalesPerson.Text), appConfig.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
						// The flag stops SelectSalesRep from running this handler again while the
						// selection is reset.
						m_bInhibitSalesRep = true;					
						this.SelectSalesRep(oDefaultSalesRep.RepName); // set back to default rep.
						m_bInhibitSalesRep = false;						
						return;
					}
					else //The default sales rep needs to be removed, and the sales person added to the commissions list
					{
						// The new primary rep takes over the commission of the default rep it
						// replaces, so the total split stays the same.
						salesperson.Commission = oDefaultSalesRep.Commission;
						m_oCommissionsSalesList.Remove(oDefaultSalesRep);
						m_oCommissionsSalesList.Add(salesperson);
					}
				}
				else if (m_oCommissionsSalesList.Count == 1 || m_oCommissionsSalesList.Count == 0)
				{
					//This just populates the commisions list with one sales rep. It removes all of the other sales people if there were more than one in the commissions list
					// This would happen if someone switched from a quote that listed sales people with their commissions, and then went to a quote that did not.
					m_oCommissionsSalesList.Clear();
					m_oCommissionsSalesList.Add(salesperson);
				}
								
				QuoteSetDirty();
				AfterFieldValueChange(sender as Control);
			}
		}

		/// <summary>
		/// This method is called when the salesperson combobox is clicked.
		/// </summary>
		private void comboSalesPerson_Click(object sender, EventArgs e)
		{
			// An inactive rep stays in the list only to show a loaded quote. It is dropped when
			// the list is opened so it cannot be picked again.
			if (m_oInactiveSalesRep != null)
				this.comboSalesPerson.Items.Remove(m_oInactiveSalesRep);
		}

		private void comboSalesTerms_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (bLoading == false)
			{
				QuoteSetDirty();
				AfterFieldValueChange(sender as Control);
			}
		}

		/// <summary>
		/// This method is called when a comment text box is entered.
		/// </summary>
		private void textComment_Enter(object sender, EventArgs e)
		{
			// The text on entry is kept so that leaving the box marks the quote dirty only when
			// the comment really changed.
			m_sTextCommentText = textComment.Text;			
		}

		/// <summary>
		/// This method is called when a comment text box is left
		/// </summary>
		private void textComment_Leave(object sender, EventArgs e)
		{
			if (bLoading == false && m_sTextCommentText != textComment.Text)
			{
				QuoteSetDirty();
				m_sTextCommentText = textComment.Text;
			}			
		}

		/// <summary>
		/// This method is called when the text box is left.
		/// </summary>
		private void txtPurchaseOrder_Leave( object sender, EventArgs e )
		{
			if( appConfig.AutoPopulateLIPOFromQuoteWhenBlank )
			{
				// Only line items whose PO number is empty are filled, so per-line PO numbers that
				// were entered are kept.
				foreach( object itemMaster in (System.Collections.ArrayList)oQuote.LineItemMasters )
				{
					foreach( clsLineItem lineItem in ( (clsLineItemMaster)itemMaster ).LineItems )
					{
						if( lineItem.PONumber.Length == 0 )
						{
							lineItem.PONumber = txtPurchaseOrder.Text;
						}
					}
				}
			}
			// The duplicate warning is skipped for orders and commit requests, and also when the
			// PO has not changed since the last leave, so it is not shown again.
			if (txtPurchaseOrder.Text.Length > 0 && txtPurchaseOrder.Text != m_sPrevPO && ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_PURCHASEORDER) && ConfigValues[REQUIRED_DATA_FIELD_PURCHASEORDER].CheckForDuplicate
				&& VerifyPONumber(false, false) == baseMainControl.PONumberValidationResults.Duplicate
				&& oQuote.Status != CommonLibrary.Quotation.QuoteStatus.Ordered && oQuote.Status != CommonLibrary.Quotation.QuoteStatus.CommitRequest)
			{
				MessageBox.Show(BaseQuoteHeaderResources.Strings.TheEnteredPurchaseOrderAlreadyExists, BaseQuoteHeaderResources.Strings.Warning);
			}
			m_sPrevPO = txtPurchaseOrder.Text;
		}

		/// <summary>
		/// Marks the quote as dirty when the FOB is changed.
		/// </summary>
		private void comboFOB_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (bLoading == false)
			{
				QuoteSetDirty();
				AfterFieldValueChange(sender as Control);
			}
		}

		/// <summary>
		/// On selection of Installation, refresh header and line item as appropriate.
		/// </summary>
		private void comboInstallation_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!(appConfig.InstallationLinesEnabled && !(bLoading)))
			{
				return;
			}

			// The header XML is copied from the parent header before the installation lines
			// change.
			oQuote.QuoteHeader.QuoteHeaderXML = oParentQuoteHeader.QuoteHeaderXML;

			if (comboInstallation.SelectedIndex == 0)
			{
				List<clsLineItemMaster> oLineItemMasters = new List<clsLineItemMaster>();

				// Masters are collected first and deleted afterwards, so the collection is not
				// changed while it is being enumerated.
				foreach (clsLineItemMaster itemMaster in oQuote.LineItemMasters)
				{
					foreach (clsLineItem lineItem in itemMaster)
					{
						if (lineItem.Installable == CommonLibrary.Quotation.Installable.Install)
						{
							oLineItemMasters.Add(itemMaster);
							break;
						}
					}
				}

				if (oLineItemMasters.Count > 0)
				{
					foreach (clsLineItemMaster itemMaster in oLineItemMasters)
					{
						oQuote.DeleteLineItemMaster(itemMaster);
					}
				}

				ProgrammingPoints.InstallationSelectionInfo InstallInfo = new ProgrammingPoints.InstallationSelectionInfo(appObject, oQuote);
				InstallInfo.CalculateSetupCharges = CalculateSetupCharges;
				InstallInfo.RefreshSetupCharges = RefreshSetupCharges;
				m_oProgrammingPoints.AfterDeleteInstallLI(InstallInfo);

				// redraw the lines based on the new settings
				if (RefreshInstall != null)
				{
					RefreshInstall(oQuote);
					// After install lines are removed, every master is re-priced.
					for (int itemMasterCounter = 0; itemMasterCounter < oQuote.LineItemMasters.Count; itemMasterCounter++)
					{
						clsLineItemMaster oLineItemMaster = (clsLineItemMaster)oQuote.LineItemMasters[itemMasterCounter];
						appObject.UpdateMarginFromQuote(oLineItemMaster, oQuote, appObject.AppConfig.UseCustomerListPrice, true);
					}

				}

			}
			else if (comboInstallation.SelectedIndex == 1 && m_oProgrammingPoints != null)
			{
				RefreshInstall(oQuote);
				ProgrammingPoints.InstallationSelectionInfo InstallInfo = new ProgrammingPoints.InstallationSelectionInfo(appObject, oQuote);
				InstallInfo.CalculateSetupCharges = CalculateSetupCharges;
				InstallInfo.RefreshSetupCharges = RefreshSetupCharges;

				// If the extension turns installation down, the combo goes back to "none" without
				// running this handler again.
				if (!m_oProgrammingPoints.InstallationSelection(InstallInfo))
				{
					bLoading = true;
					comboInstallation.SelectedIndex = 0;
					bLoading = false;
					oQuote.QuoteHeader.QuoteHeaderXML = oParentQuoteHeader.QuoteHeaderXML;
					return;
				}

				for (int itemMasterCounter = 0; itemMasterCounter < oQuote.LineItemMasters.Count; itemMasterCounter++)
				{
					clsLineItemMaster oLineItemMaster = (clsLineItemMaster)oQuote.LineItemMasters[itemMasterCounter];
					if (oLineItemMaster.LineItems.Count > 0)
					{
						// The first line decides the type of the master. Install masters are not
						// re-priced unless the quote is a close-coupling child.
						if (((clsLineItem)oLineItemMaster.LineItems[0]).Installable != Installable.Install || oQuote.ChildType == CommonLibrary.Quotation.ChildQuoteTypes.CloseCoupling)
	    					appObject.UpdateMarginFromQuote(oLineItemMaster, oQuote, appObject.AppConfig.UseCustomerListPrice, true);
					}
				}
			}

			RefreshLines(oQuote, true);

			// Setting this control as dirty is required for correct basket refresh.
			ControlIsDirty(sender, e); // Setting this control as dirty is required for correct basket refresh.
			AfterFieldValueChange(sender as Control);
		}

		private void btnShipDateExclusionMessages_Click(object sender, EventArgs e)
		{
			using (FormShipDateExclusionMessages frm = new FormShipDateExclusionMessages())
			{
				frm.Initialize(this.oQuote, m_lLeadTimeDaysToLineItems, m_lMasterExclusionDates, dtShipDate.ExcludedDays.ExcludedDaysoftheWeek, appObject, ShipDate);
				frm.ShowDialog();
			}
		}

		/// <summary>
		/// Invoker for ProjectChanged event.
		/// </summary>
		/// <param name="project"></param>
		private void ChangeProject(ProjectData project)
		{
			if (ProjectChanged != null)
				ProjectChanged(project);
		}


		/// <summary>
		/// This method is called when the search project button is clicked.
		/// </summary>
		/// <param name="projectID">Project id. Used to store id of newly found project.</param>
		/// <param name="projectName">Project name. Used to store name of newly found project.</param>
		/// <param name="opportunityID">Opportunity Id. This is used to Perform the search on project that are linked to Opportunity.</param>
		/// <returns>
		/// Returns true if user finds a project to quote under, otherwise, returns false.
		/// </returns>
		private bool DoProjectSearch(ref int projectID, ref string projectName, ref string opportunityID)
		{
			bool bFound = false;

			if (ProjectSearch != null)
				bFound = ProjectSearch(ref projectID, ref projectName, ref opportunityID);

			return bFound;
		}

		#endregion

		private void cmbHeldItemDeliveryMethod_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!appConfig.EnableRetentionAndHeldItems || bLoading)
			{
				return;
			}

			oQuote.QuoteHeader.QuoteHeaderXML = oParentQuoteHeader.QuoteHeaderXML;

			QuoteSetDirty();
			AfterFieldValueChange(sender as Control);
		}

		private void baseMainControl_Resize(object sender, EventArgs e)
		{
			if (m_bShowWarningMessageForRushOrders && comboRush.Width > 0 && comboRush.Width + lblRushWarning.Width > comShippingMethod.Width)
			{
				// The rush combo is shrunk to end 8 pixels before the warning label.
				this.comboRush.Width = (lblRushWarning.Location.X - this.comboRush.Location.X) - 8;

				if (m_bUseHeldItemsXAdjustment)
				{
					using (Graphics graphics = this.CreateGraphics())
					{
						// 24 logical pixels scaled by DPI, e.g. 24 × 144/96 = 36 at 150%.
						cHeldItemsXAdjustment = Convert.ToInt32(24f * (graphics.DpiX / 96f));
						this.comboRush.Width = this.comboRush.Width - cHeldItemsXAdjustment;
					}
				}
			}
		}

		void OnShipDateClick(object sender, EventArgs e)
		{
			if (this.oQuote != null && this.oQuote.ShipDateLocked)
			{
				MessageBox.Show(this, BaseQuoteHeaderResources.Strings.LeadTimeMustBeRunForShipDateMessage, BaseQuoteHeaderResources.Strings.ShipDateLocked, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
		}

		/// <summary>
		/// Updates the quote header based on the changed values in configurable header.
		/// </summary>
		private void OnConfigurableDataChanged(object sender, EventArgs e)
		{
			if (m_oProgrammingPoints != null && bLoading == false)
			{
				// The name-to-control map is inverted to find the key of the sender. This throws
				// if the sender is not a registered configurable control.
				Dictionary<Control, string> dctConfigurableFieldNames = m_dctConfigurableFieldControls.ToDictionary(kvp => kvp.Value, kvp => kvp.Key);
				var key = dctConfigurableFieldNames[(Control)sender];

				if (!string.IsNullOrEmpty(key))
				{
					string FieldName = m_dctConfigurableFieldLabels[key].Text;
					// The field index is the key with "Configurable" removed, e.g. "Configurable3"
					// gives 3. Any other key format throws here.
					int FieldIndex = int.Parse(key.Replace("Configurable", string.Empty));

					// Get the new value
					object newValue = null;
					// The exact runtime type is compared, so a subclass of CheckBox or ComboBox
					// falls through to the Text branch.
					if (sender.GetType() == typeof(CheckBox))
					{
						newValue = ((CheckBox)sender).Checked;
					}
					else if (sender.GetType() == typeof(ComboBox))
					{
						newValue = ((ComboBox)sender).SelectedItem;
					}
					else if (sender.GetType() == typeof(DatePicker))
					{
						newValue = ((DatePicker)sender).Value;
					}
					else if (sender.GetType() == typeof(Button))
					{
						// First build the fields
						if (m_oFields == null)
						{
							// The fields are built lazily, only once, the first time a
							// configurable button is clicked.
							BuildFields();
						}

						AfterConfigurableButtonClickedInfo objCheckForDelete = new AfterConfigurableButtonClickedInfo(m_dctConfigurableFieldControls[(key)].Name, this.appObject, this.oQuote, m_oFields);
						this.AlternateProgrammingPoints.AfterConfigurableButtonClicked(objCheckForDelete);
						QuoteHeaderFieldChanged(CommonLibrary.QuoteHeaderFieldTypes.QuoteHeader, "");

						if (objCheckForDelete.RefreshLines == true)
						{
							RefreshLines(oQuote, objCheckForDelete.RefreshQuoteHeader);
						}

						return;
					}
					else
					{
						newValue = ((Control)sender).Text;
					}


					// Get the old value
					object oldValue = m_oCurrentConfigurableFieldValues[key];

					// The new value may be null, for example when a ComboBox has no
					// selected item.
					if (!object.Equals(newValue, oldValue))
					{
						AfterConfigurableDataChangedInfo info = new AfterConfigurableDataChangedInfo(FieldName, FieldIndex, newValue, oldValue, this.oQuote, appObject);

						if (this.AlternateProgrammingPoints.AfterConfigurableDataChanged(info))
						{
							m_oCurrentConfigurableFieldValues[key] = newValue;

							if (info.RefreshQuote)
							{
								RefreshLineItems(this.oQuote, false);
							}
						}
						else
						{
							// Restore the value
							if (sender.GetType() == typeof(CheckBox))
							{
								((CheckBox)sender).Checked = (bool)oldValue;
							}
							else if (sender.GetType() == typeof(ComboBox))
							{
								((ComboBox)sender).SelectedItem = oldValue;
							}
							else if (sender.GetType() == typeof(DatePicker))
							{
								((DatePicker)sender).Value = (DateTime)oldValue;
							}
							else
							{
								((Control)sender).Text = oldValue.ToString();
							}
						}

						AfterFieldValueChange(sender as Control);
					}
				}
			}
		}

		private void dpQuoteEffectiveDate_DateEnabled(object sender, EventArgs e)
		{
			// This stays true even when the date is later rolled back below.
			this.oQuote.IsEffectiveDateOverridden = true ; //This is set to true so that the effective date is kept when order is placed in Price2.
			// Past dates are allowed only when the app config permits it and the change is not
			// part of a load. Otherwise the earliest date is tomorrow.
			if ((!bLoading) && appObject != null && appObject.AppConfig != null && appObject.AppConfig.EnablePastEffectiveQuoteDate)
			{
				dpQuoteEffectiveDate.MinDate = DateTime.MinValue;
			}
			else
			{
				dpQuoteEffectiveDate.MinDate = DateTime.Today.AddDays(1);
			}
			if (!bLoading)
			{
				if (this.dpQuoteEffectiveDate.SelectedDate != null)
				{
					oQuote.EffectiveDate = this.dpQuoteEffectiveDate.SelectedDate;
					DateTime oldVal = oQuote.GetSpecialHeaderDataDate("EffectiveDate");
					// The dates are compared as short date strings, so a change in time of day
					// alone does not trigger re-pricing.
					if (oldVal.ToShortDateString() != oQuote.EffectiveDate.Value.ToShortDateString())
					{
						oQuote.SetSpecialHeaderDataDate("EffectiveDate", (DateTime)oQuote.EffectiveDate);
						QuoteSetDirty();
						// Re-pricing goes ahead only if a price book is valid for the new date and
						// the line items update. Otherwise the previous date is restored.
						if (ValidateAndSelectPriceBookForNewEffectiveDate((DateTime)oQuote.EffectiveDate) && UpdateLineItems(false))
							RefreshLineItems?.Invoke(oQuote, false);
						else
						{
							// The rollback runs with bLoading set so that switching the picker off
							// does not start the disabled handler and re-price the quote a second
							// time.
							bLoading = true;
							oQuote.EffectiveDate = null;
							oQuote.SetSpecialHeaderDataDate("EffectiveDate", oldVal);
							oQuote.IsEffectiveDateOverridden = false;
							this.dpQuoteEffectiveDate.IsDateEnabled = false;
							bLoading = false;
						}
					}
				}
			}
		}

		private void dpQuoteEffectiveDate_DateDisabled(object sender, EventArgs e)
		{
			if (!bLoading)
			{
				appObject.InsertPerformanceRecordOperationTotals(OperationType.EffectiveDateOverrideSwitch, true, CommonLibrary.ConfiguratorTypes.Orders, 1, false);
				DateTime? oldValue = oQuote.EffectiveDate;
				DateTime? value;
				if (m_oProgrammingPoints != null)
				{
					BeforeQuoteEffectiveDateDisabledResults results = m_oProgrammingPoints.BeforeQuoteEffectiveDateDisabled(new BeforeQuoteEffectiveDateDisabledParams(appObject, oQuote));
					value = results.QuoteEffectiveDate;
				}
				else
				{
					oQuote.IsEffectiveDateOverridden = false;
					oQuote.EffectiveDate = null;
					value = oQuote.EffectiveDate;
				}

				DateTime oldHeaderVal = oQuote.GetSpecialHeaderDataDate("EffectiveDate");
				// With no date from the extension, pricing falls back to the needed-by date, or to
				// today when that is unset (MinValue).
				if (value == null) value = dtNeededBy.Value != DateTime.MinValue ? dtNeededBy.Value : DateTime.Today;

				// A header date of MinValue means no effective date was ever stored, so there is
				// nothing to re-price from.
				if (oldHeaderVal != DateTime.MinValue)
				{
					if (oldHeaderVal.ToShortDateString() != value.Value.ToShortDateString())
					{
						oQuote.SetSpecialHeaderDataDate("EffectiveDate", value.Value);
						QuoteSetDirty();
						if (ValidateAndSelectPriceBookForNewEffectiveDate(value.Value) && UpdateLineItems(false))
							RefreshLineItems?.Invoke(oQuote, false);
						else
						{
							// The rollback runs with bLoading set so that switching the picker
							// back on does not re-enter the enabled handler. The quote is restored
							// to the override state it had before the switch.
							bLoading = true;
							oQuote.EffectiveDate = oldValue;
							oQuote.SetSpecialHeaderDataDate("EffectiveDate", oldHeaderVal);
							oQuote.IsEffectiveDateOverridden = true;
							this.dpQuoteEffectiveDate.IsDateEnabled = true;
							bLoading = false;
						}
					}
				}
			}
		}

		private void dpQuoteEffectiveDate_DateChanged(object sender, EventArgs e)
		{
			if (!bLoading)
			{
				DateTime? oldVal = oQuote.EffectiveDate;
				oQuote.EffectiveDate = this.dpQuoteEffectiveDate.SelectedDate;
				DateTime headerDate = oQuote.GetSpecialHeaderDataDate("EffectiveDate");
				// Only the date part is compared, so a change in time of day alone does not
				// re-price the lines.
				if (oQuote.EffectiveDate != null && headerDate.Date != oQuote.EffectiveDate.Value.Date)
				{
					oQuote.SetSpecialHeaderDataDate("EffectiveDate", (DateTime)oQuote.EffectiveDate.Value);
					QuoteSetDirty();
					if (ValidateAndSelectPriceBookForNewEffectiveDate((DateTime)oQuote.EffectiveDate) && UpdateLineItems(false))
						RefreshLineItems?.Invoke(oQuote, false);
					else
					{
						// The rollback runs with bLoading set so that writing the old date back
						// into the picker does not raise this handler again.
						bLoading = true;
						oQuote.EffectiveDate = oldVal;
						this.dpQuoteEffectiveDate.SelectedDate = oldVal;
						oQuote.SetSpecialHeaderDataDate("EffectiveDate", headerDate);
						bLoading = false;
					}
				}
			}
		}
	}
}
