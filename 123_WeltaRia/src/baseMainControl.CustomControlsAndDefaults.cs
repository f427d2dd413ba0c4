/*
 * Checks required quote header fields, hosts two add-on controls loaded by reflection, and fills
 * the header's lists and default answers. The Verify methods add a QuoteHeaderError to alErrors
 * for each missing required answer and return false; the ConfigValues entry for a field decides
 * whether it is required and what it is called. InitQuoteHeaderDealerControl and
 * InitQuoteDataControl create the add-ons named in the app configuration, place them in
 * panelCustomControl and panelSoldTo, and pass the header add-on's events on through this
 * control's own events. LoadDefaults clears and refills every list and sets enabled state from the
 * quote status. It calls SetDefaultAnswers last, so configured defaults are picked from the
 * refreshed items.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Reflection;
using System.Collections.Generic;
using System.Linq;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.UpdatePK;
using DorroTo.ZALDETIACalendarControl;
using ZALDETIA.IASIQuoteHeader;
using ZALDETIA.QuoteDataControl;
using ZALDETIA.BaseQuoteHeaderCustomControl;

namespace WeltaRia
{
    public partial class baseMainControl : UserControl
	{
		/// <summary>
		/// Returns false and records one error only when the shipping method combo is enabled, has
		/// items, has no real choice, and the config marks the field as required; every other case
		/// passes.
		/// </summary>
		private bool VerifyShippingMethod()
		{
			if(comShippingMethod.Enabled && comShippingMethod.Items.Count > 0)
			{
				// A selected entry whose ID is Guid.Empty counts the same as no selection, so a
				// placeholder item in the list does not satisfy the requirement.
				if(comShippingMethod.SelectedItem == null ||
					((ShippingMethods) comShippingMethod.SelectedItem).ID == Guid.Empty)
				{
					// A missing config entry means the field is optional, so the check passes even
					// when nothing is chosen.
					if(ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_SHIPPINGMETHOD, out var oShippingMethod) && oShippingMethod.Required)
					{
						string sName = "Shipping method";

						// A non-empty configured Name replaces the built-in label, so the message
						// names the field as the user sees it.
						if(oShippingMethod.Name.Length > 0)
							sName = oShippingMethod.Name;

						QuoteHeaderError oTemp = new QuoteHeaderError();
						oTemp.ErrorMessage = sName + " is a required field";
						oTemp.ErrorType = ErrorTypes.Required;
						alErrors.Add(oTemp);

						return false;
					}
				}
			}

			return true;
		}

		/// <summary>
		/// Works like VerifyShippingMethod, but only a null selection counts as unanswered; the
		/// zone items are not checked for an empty ID.
		/// </summary>
		private bool VerifyShippingZone()
		{
			if(comboShippingZone.Enabled && comboShippingZone.Items.Count > 0 && comboShippingZone.SelectedItem == null)
			{
				if(ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_SHIPPINGZONE, out var oShippingZone) && oShippingZone.Required)
				{
					string sName = "Shipping zone";

					if(oShippingZone.Name.Length > 0)
						sName = oShippingZone.Name;

					QuoteHeaderError oTemp = new QuoteHeaderError();
					oTemp.ErrorMessage = sName + " is a required field";
					oTemp.ErrorType = ErrorTypes.Required;
					alErrors.Add(oTemp);

					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// Checks both business segment and order type and does not stop at the first failure, so
		/// both errors can be reported at once. A field is checked only when its config entry
		/// exists, is shown to the user and is required; the combo's Enabled state is not looked at
		/// here.
		/// </summary>
		private bool VerifyConstructionType()
		{
			bool isVerificationPassed = true;

            ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_BUSINESSSEGMENT, out var unused);
            if (unused != null && unused.ShowControlToUser && unused.Required && comboBusinessSegment.SelectedItem == null)
            {
				QuoteHeaderError oTemp = new QuoteHeaderError
				{
					ErrorMessage = $"{ appConfig.BusinessSegmentText} is a required field",
					ErrorType = ErrorTypes.Required
				};
				alErrors.Add(oTemp);

				isVerificationPassed = false;
			}

            // The same out variable is reused; TryGetValue resets it to null when the key is
            // absent, so a failed lookup cannot carry over the business segment entry.
            ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_ORDERTYPE, out unused);
            if (unused != null && unused.ShowControlToUser && unused.Required && comboOrderType.SelectedItem == null)
			{
                QuoteHeaderError oTemp = new QuoteHeaderError
				{
					ErrorMessage = $"{ appConfig.OrderTypeText} is a required field",
					ErrorType = ErrorTypes.Required
				};
                alErrors.Add(oTemp);

				isVerificationPassed = false;
			}

			return isVerificationPassed;
		}

		/// <summary>
		/// Walks the numbered configurable slots and adds one error for each shown, required slot
		/// whose control is enabled and still blank. Returns false if any slot failed.
		/// </summary>
		private bool VerifyConfigurableControls()
		{
			bool isVerificationPassed = true;

			for(int i = 1; i <= m_icMaximumNumberOfConfigurableControls; ++i)
			{
				// Slot numbers are padded to two digits: i = 1 gives "Configurable01", i = 9 gives
				// "Configurable09", and i = 10 gives "Configurable10".
				var key = $"Configurable{ (i <= 9 ? "0" : "") }{ i }";
				ConfigValues.TryGetValue(key, out var unused);
				if(unused != null && unused.ShowControlToUser && unused.Required)
				{
					// The label and control dictionaries are read with the indexer, so both must
					// hold an entry for every key that is shown and required, or a
					// KeyNotFoundException is thrown. Checkbox slots also need a label, because
					// the error is built before the switch.
					var oTemp = new QuoteHeaderError
					{
						ErrorMessage = $"{ m_dctConfigurableFieldLabels[key].Text } is required",
						ErrorType = ErrorTypes.Required
					};

					switch(unused.ControlType)
					{
						// A checkbox always has an answer, so it never fails the required check.
						case ZALDETIA.ApplicationConfiguration.BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Checkbox:
							break;
						case ZALDETIA.ApplicationConfiguration.BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.ComboBox:

							if(((ComboBox) m_dctConfigurableFieldControls[key]).SelectedItem == null && ((ComboBox) m_dctConfigurableFieldControls[key]).Enabled)
							{
								alErrors.Add(oTemp);
								isVerificationPassed = false;
							}

							break;

						case ZALDETIA.ApplicationConfiguration.BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.DatePicker:

							// DateTime.MinValue is the blank value for these pickers, the same
							// value SetDefaultAnswers uses to clear the built-in dates.
							if(((DatePicker) m_dctConfigurableFieldControls[key]).Value == DateTime.MinValue && ((Control)(DatePicker) m_dctConfigurableFieldControls[key]).Enabled)
							{
								alErrors.Add(oTemp);
								isVerificationPassed = false;
							}

							break;

						// DollarYear slots are hosted in a TextBox, like Text slots, so both are
						// blank when their text is null or empty.
						case ZALDETIA.ApplicationConfiguration.BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.DollarYear:
						case ZALDETIA.ApplicationConfiguration.BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Text:

							if(string.IsNullOrEmpty(((TextBox) m_dctConfigurableFieldControls[key]).Text) && ((TextBox) m_dctConfigurableFieldControls[key]).Enabled)
							{
								alErrors.Add(oTemp);
								isVerificationPassed = false;
							}

							break;
					}
				}
			}

			return isVerificationPassed;
		}

		/// <summary>
		/// Runs its body only once, while quoteHeaderCustomControl1 is still null, and only when an
		/// assembly and a non-empty class name are configured. The created control must implement
		/// IBaseQuoteHeaderCustomControl, or the cast throws.
		/// </summary>
		private void InitQuoteHeaderDealerControl()
		{
			if(quoteHeaderCustomControl1 == null && appObject.AppConfig.BaseQuoteHeaderCustomAssembly != null && appObject.AppConfig.BaseQuoteHeaderCustomClass.Length > 0)
			{
				quoteHeaderCustomControl1 = CreateQuoteHeaderCustomControl();

				quoteHeaderCustomInterface = (IBaseQuoteHeaderCustomControl)quoteHeaderCustomControl1;
				// Each add-on event is routed to a handler that either re-raises one of this
				// control's events or acts on the current quote. Together they let the add-on mark
				// the quote dirty, reprice it, refresh lines, set notes, change the client and
				// save.
				quoteHeaderCustomInterface.QuoteSetDirty += SetQuoteDirty;
				quoteHeaderCustomInterface.QuoteUpdatePricing += UpdateQuotePricing;
				quoteHeaderCustomInterface.RefreshLineItems += RefreshLines;
				quoteHeaderCustomInterface.SetQuoteNote += quoteHeaderCustomInterface_SetQuoteNote;

				quoteHeaderCustomInterface.ChangeClient += ChangeQuoteDataClientCustom;
				quoteHeaderCustomInterface.SaveCurrentQuote += SaveCurrentQuoteHandler;

				quoteHeaderCustomInterface.BusinessSegmentChanged += OnBusinessSegmentChanged;

				quoteHeaderCustomInterface.FieldValueChanged += AfterFieldValueChange;
				// EnableJobInfo is a callback the add-on calls, not an event, so assigning it
				// replaces any earlier value.
				quoteHeaderCustomInterface.EnableJobInfo = new Action<bool>((enable) =>
				{
					EnableJobInfo(enable);
				});

				// SetClientTaxCode exists only on the ABaseQuoteHeaderCustomControl base class. An
				// add-on that implements only the interface makes the cast throw, the empty catch
				// absorbs it, and the add-on is used without tax-code support.
				try
				{
					((ABaseQuoteHeaderCustomControl)quoteHeaderCustomControl1).SetClientTaxCode += quoteHeaderCustomInterface_SetClientTaxCode;
				}
				catch { }

				// The application object and parent header are handed over after the events are
				// wired.
				quoteHeaderCustomInterface.appObject = appObject;
				quoteHeaderCustomInterface.ParentQuoteHeader = oParentQuoteHeader;

				SuspendLayout();
				quoteHeaderCustomControl1.Dock = DockStyle.Fill;
				quoteHeaderCustomControl1.Location = panelCustomControl.Location;
				quoteHeaderCustomControl1.Name = "quoterHeaderDealerControl1";
				// The panel first takes the add-on's designed size, then the add-on is sized to
				// the panel, so the panel grows or shrinks to fit it before Dock.Fill takes
				// effect.
				panelCustomControl.Size = quoteHeaderCustomControl1.Size;
				quoteHeaderCustomControl1.Size = panelCustomControl.Size;
				quoteHeaderCustomControl1.TabIndex = 2;
				ResumeLayout(true);
				panelCustomControl.Controls.AddRange(new Control[] { quoteHeaderCustomControl1 });
			}
		}

		/// <summary>
		/// Unlike the header add-on, this control is rebuilt on every call: an existing instance is
		/// disposed and replaced. Nothing happens unless m_bQuoteDataHere is set and an assembly
		/// and a non-empty class name are configured.
		/// </summary>
		private void InitQuoteDataControl()
		{
			//
			// Create new QuoteDataControl and display in tab page
			//
			if(m_bQuoteDataHere && appObject.AppConfig.SoldToTabCustomControlAssembly != null && appObject.AppConfig.SoldToTabCustomControlClass.Length > 0)
			{

				// Destroy current control first
				if(QuoteDataControl1 != null)
				{
					// Disposing a WinForms control also removes it from its parent's Controls, so
					// the old instance leaves panelSoldTo before the new one is added.
					QuoteDataControl1.Dispose();
					QuoteDataControl1 = null;
					QuoteDataCustomInterface = null;
				}

				QuoteDataControl1 = CreateQuoteDataCustomControl();
				QuoteDataCustomInterface = (IQuoteDataControl)QuoteDataControl1;

				SuspendLayout();
				QuoteDataControl1.Dock = DockStyle.Fill;
				QuoteDataControl1.Name = "QuoteDataControl1";
				// The panel keeps its width and takes only the height of the new control.
				panelSoldTo.Size = new Size(panelSoldTo.Size.Width, QuoteDataControl1.Size.Height);
				QuoteDataControl1.Size = panelSoldTo.Size;
				// The header add-on is repositioned only when InitQuoteHeaderDealerControl has
				// created it.
				if(quoteHeaderCustomControl1 != null)
					quoteHeaderCustomControl1.Location = panelCustomControl.Location;
				QuoteDataControl1.TabIndex = 1;
				ResumeLayout(true);

				panelSoldTo .Controls.Add(QuoteDataControl1);
			}
		}

		/// <summary>
		/// Loads the configured assembly and creates the class by name; the type name is matched
		/// ignoring case. If the type is not found, CreateInstance returns null and an
		/// ApplicationException naming assembly and class is thrown. A type that is not a
		/// UserControl fails the cast.
		/// </summary>
		private UserControl CreateQuoteHeaderCustomControl()
		{
			UserControl oTemp = null;

			Assembly asmCustom = Assembly.Load(appObject.AppConfig.BaseQuoteHeaderCustomAssembly);

			if(asmCustom != null)
			{
				oTemp = (UserControl)asmCustom.CreateInstance(appObject.AppConfig.BaseQuoteHeaderCustomClass, true);
				if(oTemp == null)
					throw new ApplicationException("Could not create Quote Header object " + appObject.AppConfig.BaseQuoteHeaderCustomAssembly + "." + appObject.AppConfig.BaseQuoteHeaderCustomClass);
			}

			return oTemp;
		}

		/// <summary>
		/// Same reflection steps as CreateQuoteHeaderCustomControl, using the sold-to tab assembly
		/// and class settings.
		/// </summary>
		private UserControl CreateQuoteDataCustomControl()
		{
			UserControl oTemp = null;

			Assembly asmCustom = Assembly.Load(appObject.AppConfig.SoldToTabCustomControlAssembly);
			if(asmCustom != null)
			{
				oTemp = (UserControl)asmCustom.CreateInstance(appObject.AppConfig.SoldToTabCustomControlClass, true);
				if(oTemp == null)
					throw new ApplicationException("Could not create Quote Data object " + appObject.AppConfig.SoldToTabCustomControlAssembly + "." + appObject.AppConfig.SoldToTabCustomControlClass);
			}

			return oTemp;
		}

		/// <summary>
		/// Passes the add-on's dirty notice on to this control's subscribers; nothing happens if
		/// there are none.
		/// </summary>
		private void SetQuoteDirty()
		{
			QuoteSetDirty?.Invoke();
		}

		/// <summary>
		/// Dereferences QuoteDataCustomInterface without a check, so it may only run after
		/// InitQuoteDataControl has created the sold-to control.
		/// </summary>
		private void ChangeQuoteDataClient(Guid gOldClientID)
		{
			ChangeClient(gOldClientID, oQuote, false);
			QuoteDataCustomInterface.ClientID = oQuote.ClientID;
		}

		/// <summary>
		/// Used by the header add-on. The null check lets it run even when no sold-to control was
		/// created; the add-on can also ask for the client selection UI to be skipped.
		/// </summary>
		private void ChangeQuoteDataClientCustom(Guid gOldClientID, bool DoNotDisplaySelectClientUI)
		{
			ChangeClient(gOldClientID, oQuote, DoNotDisplaySelectClientUI);
			if(QuoteDataCustomInterface != null)
				QuoteDataCustomInterface.ClientID = oQuote.ClientID;
		}

		private void RefreshLines (clsQuotation oQuote, bool RefreshQuoteHeader)
		{
			RefreshLineItems?.Invoke(oQuote, RefreshQuoteHeader);
		}

		private void UpdateQuotePricing (bool update)
		{
			QuoteUpdatePricing?.Invoke(update);
		}

		/// <summary>
		/// Forwards the add-on's save request with all its flags unchanged and returns false when
		/// no one is subscribed. If several handlers are attached, the delegate call returns the
		/// last handler's result.
		/// </summary>
		private bool SaveCurrentQuoteHandler(clsQuotation quote, bool reopen, bool updateTimeStamp, bool saveToServer, bool checkReorder,
			bool checkCertifyStatus, bool skipMasterControlValidation, bool askUserAboutServerSave, bool secondaryPass, bool forceServerSave)
		{
			bool isSaveSuccessful = false;

			if(SaveCurrentQuote != null)
				isSaveSuccessful = SaveCurrentQuote (quote, reopen, updateTimeStamp, saveToServer, checkReorder, checkCertifyStatus, skipMasterControlValidation, askUserAboutServerSave, secondaryPass, forceServerSave);

			return isSaveSuccessful;
		}

		/// <summary>
		/// Returns the keys of every internalControlNames entry whose value equals the given name,
		/// ignoring case; for example "TXTPURCHASEORDER" matches a value of "txtPurchaseOrder".
		/// </summary>
		private string[] ControlNameToKeys(string sControlName)
		{
			return internalControlNames.Cast<KeyValuePair<string, string>>().Where(pair => sControlName.ToUpper().Equals(pair.Value.ToUpper())).Select(pair => pair.Key).ToArray();
		}

		/// <summary>
		/// Returns the first matching key, or null when no entry matches.
		/// </summary>
		private string ControlNameToKey(string sControlName)
		{
			string[] matches = ControlNameToKeys(sControlName);
			return (matches.Length == 0) ? null : matches[0];
		}

		/// <summary>
		/// bLoading stays true from here until the final line, covering every change made while the
		/// header is refilled.
		/// </summary>
		private void LoadDefaults(QuoteStatus quotestatus, BaseQuoteHeaderAvailableData BaseQuoteHeaderAvailableData)
		{
			bLoading = true;

			// Configurable fields are added and reordered on the first load only. Later loads
			// reorder only when UpdateConfigurableFields reports a change.
			if(!m_bConfigurableFieldsAdded)
			{
				AddConfigurableFields();
				ReOrderControls();
				m_bConfigurableFieldsAdded = true;
			}
			else
			{
				if(UpdateConfigurableFields())
					ReOrderControls();
			}

			// Load defaults answers
			comboRush.Items.Clear();
			// Items are added as False then True, so index 0 is False and the fallback below
			// leaves Rush unset.
			comboRush.Items.Add(LocalizableBooleanForUI.False);
			comboRush.Items.Add(LocalizableBooleanForUI.True);

			if(!SetBlankAnswer(comboRush))
				comboRush.SelectedIndex = 0;

			comboAlternateQuote.Items.Clear();
			comboAlternateQuote.Items.Add(LocalizableBooleanForUI.False);
			comboAlternateQuote.Items.Add(LocalizableBooleanForUI.True);

			if(!SetBlankAnswer(comboAlternateQuote))
				comboAlternateQuote.SelectedIndex = 0;

			// Kept as is for backwards compatibility, but uses Yes/No if config flag is set
			comboInstallation.Items.Clear();
			// The same two positions are used in both modes, index 0 being No or False, so the
			// index taken from ClientInstallation means the same either way.
			if(appObject.AppConfig.QuoteLevelInstallationUseYesNo)
			{
				comboInstallation.Items.Add(LocalizableBooleanForUI.No);
				comboInstallation.Items.Add(LocalizableBooleanForUI.Yes);
			}
			else
			{
				comboInstallation.Items.Add(LocalizableBooleanForUI.False);
				comboInstallation.Items.Add(LocalizableBooleanForUI.True);
			}

			if(!SetBlankAnswer(comboInstallation))
				comboInstallation.SelectedIndex = 0;

			bool enableInstallation = false;

			// With no quote, installation stays disabled; the later uses of oQuote.IsNewQuote and
			// ShippingBranchID are skipped as well.
			if(oQuote != null)
			{
				enableInstallation = appObject.UserCanChangeInstallableFlag(oQuote);
				comboInstallation.SelectedIndex = BaseQuoteHeaderAvailableData.ClientInstallation;
			}
			comboInstallation.Enabled = enableInstallation;

			comboFOB.Items.Clear();

			foreach(FOB fob in Enum.GetValues(typeof(FOB)))
				comboFOB.Items.Add(fob);

			if(!SetBlankAnswer(comboFOB))
				comboFOB.SelectedIndex = 0;

			comboBusinessSegment.Items.Clear();
			comboOrderType.Items.Clear();

			foreach(var businessSegment in BaseQuoteHeaderAvailableData.BusinessSegments)
			{
				// An item with no security setting is always listed; otherwise the user must pass
				// ValidateSecurity for it.
				if(businessSegment.SecuritySetting == null || appObject.User.ValidateSecurity(businessSegment.SecuritySetting))
					comboBusinessSegment.Items.Add(businessSegment);
			}

			foreach(var orderType in BaseQuoteHeaderAvailableData.OrderTypes)
			{
				if(orderType.SecuritySetting == null || appObject.User.ValidateSecurity(orderType.SecuritySetting))
				{
					// Order types with a hardcoded type also need the
					// CanOverrideHardcodedOrderTypes right.
					if(orderType.HardcodedType == OrderTypeHardcodedType.None || appObject.User.ValidateSecurity("CanOverrideHardcodedOrderTypes"))
						comboOrderType.Items.Add(orderType);
				}
			}

			// Both combos start with no selection; SetDefaultAnswers may pick a configured default
			// later.
			comboBusinessSegment.SelectedIndex = -1;
			comboOrderType.SelectedIndex = -1;

			if(oQuote != null && oQuote.IsNewQuote)
				SetBlankAnswer(comboOrderType);

			cmbHeldItemDeliveryMethod.Items.Clear();

			foreach(HeldItemDeliveryMethods hidm in Enum.GetValues(typeof(HeldItemDeliveryMethods)))
				cmbHeldItemDeliveryMethod.Items.Add(hidm);

			
			// The retention bill date is today plus the client's timespan in days; for example, 30
			// gives a date thirty days ahead.
			dtpRetentionBillDate.Value = DateTime.Today.AddDays(BaseQuoteHeaderAvailableData.ClientRetentionBillDateTimespan);

			if(!SetBlankAnswer(cmbHeldItemDeliveryMethod))
				cmbHeldItemDeliveryMethod.SelectedItem = BaseQuoteHeaderAvailableData.ClientHeldItemDeliveryMethod;

			txtPurchaseOrder.Text = "";
			textCustomDiscount.Text = "0";
			m_TaxCodeSource = ClientTaxCodeSource.None;
			m_TaxExempt = false;
			DisplayClientTaxCode(null);
			tax1 = -1;
			tax2 = -1;
			// The deposit total is shown as currency, and it is left blank when no quote is
			// loaded.
			txtDepositReceived.Text = oQuote == null ? "" : oQuote.CashDepositsTotal(appConfig.IncludeIncompletePaymentsInTotals).ToString("C");
			chxCreditHoldOverride.Checked = false;

			if(!SetBlankAnswer(comboDiscount) && comboDiscount.Items.Count > 0)
				comboDiscount.SelectedIndex = 0;

			bool lockIfOrdered = false;

			// For ordered quotes, a user with ReOrderQuote keeps editable controls, subject to the
			// purchase order's LockIfOrdered setting; any other user gets the listed header
			// controls disabled. Quotes in other states always go through EnableControls with
			// lockIfOrdered false.
			if(quotestatus == QuoteStatus.Ordered || quotestatus == QuoteStatus.OrderedUnsubmitted)
			{
				if(clsUserObject.ValidateSecurity("ReOrderQuote"))
				{
					if(ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_PURCHASEORDER) && ConfigValues[REQUIRED_DATA_FIELD_PURCHASEORDER].LockIfOrdered)
						lockIfOrdered = true;

					EnableControls(lockIfOrdered);
				}
				else
				{
					txtPurchaseOrder.Enabled = false;
					((Control)dtNeededBy).Enabled = false;
					comShippingMethod.Enabled = false;
					comboShippingZone.Enabled = false;
					comboBranch.Enabled = false;
					comboSalesPerson.Enabled = false;
					comboSalesTerms.Enabled = false;
					textDropNumber.Enabled = false;
					textComment.Enabled = false;
					comboRush.Enabled = false;
					comboInstallation.Enabled = false;
					comboDiscount.Enabled = false;
					textCustomDiscount.Enabled = false;
					comboFOB.Enabled = false;
					((Control)dtCompletionDate).Enabled = false;
					((Control)dtLoadDate).Enabled = false;
					((Control)dtShipDate).Enabled = false;
					cmbPromotion.Enabled = false;
					btnTaxCode.Enabled = false;
					chxCreditHoldOverride.Enabled = false;
					comboAlternateQuote.Enabled = false;
					((Control)dtSiteMeasureDate).Enabled = false;
					comboSiteMeasureStatus.Enabled = false;
					comboPricingType.Enabled = false;
					comboBoxQuoteHeaderExpandableField.Enabled = false;
					((Control)dtExpandable).Enabled = false;
					chkExpandable.Enabled = false;
					comboBusinessSegment.Enabled = false;
					comboOrderType.Enabled = false;
					btnEnterDeposit.Enabled = false;
					cmbHeldItemDeliveryMethod.Enabled = false;
					((Control)dtpRetentionBillDate).Enabled = false;
				}
			}
			else
				EnableControls(lockIfOrdered);

			// Runs after the enabled states are set and before the lists below are filled.
			SetVisibilityAndOrderingForRequiredDataFields();

			LoadShippingMethods(false, BaseQuoteHeaderAvailableData.ShippingMethods, BaseQuoteHeaderAvailableData.ClientShippingAddressDefaultShippingMethodID);

			// The quote's branch is read before LoadShippingBranches refills the combo and is
			// selected again once the list exists.
			Guid shippingBranchId = oQuote == null ? Guid.Empty : oQuote.ShippingBranchID;
			LoadShippingBranches(BaseQuoteHeaderAvailableData.ShippingBranches);
			if(shippingBranchId != Guid.Empty)
			{
				SelectShippingBranch(shippingBranchId);
			}

			LoadSalesPeople(BaseQuoteHeaderAvailableData.SalesReps, BaseQuoteHeaderAvailableData.ClientDefaultSalesRepID);
			LoadShippingZones(BaseQuoteHeaderAvailableData.ShippingZones);
			LoadSalesTerms(BaseQuoteHeaderAvailableData.PayTerms);
			LoadPromotions(BaseQuoteHeaderAvailableData.Promotions);
			LoadSiteMeasurementStatuses();
			LoadExpandableFieldValues(BaseQuoteHeaderAvailableData.QuoteHeaderExpandableFields);

			// Called last because SetComboBoxDefaultAnswerFromConfig searches the items just
			// loaded. When a usable default is configured, it can replace selections made above,
			// such as the installation index or the restored shipping branch.
			SetDefaultAnswers();

			bLoading = false;
		}

		/// <summary>
		/// Date defaults are stored as a day offset from today: a DefaultAnswer of "3" gives today
		/// plus three days. A value that is not a whole number throws inside the try, is ignored,
		/// and leaves the field at DateTime.MinValue.
		/// </summary>
		private void SetDefaultAnswers()
		{
			// Set the default values
			dtNeededBy.Value = DateTime.MinValue;

			if(ConfigValues.TryGetValue(REQUIRED_DATA_FIELD_DATEREQUESTED, out var oTmp) && !oTmp.DefaultUnanswered && oTmp.DefaultAnswer.Length > 0)
			{
				try
				{
					dtNeededBy.Value = System.DateTime.Today.AddDays(Convert.ToInt32(oTmp.DefaultAnswer));
				}
				catch {}
			}

			// m_dtOldEffectiveDate records the needed-by date as it stands after defaulting.
			m_dtOldEffectiveDate = dtNeededBy.Value;
			dtCompletionDate.Value = DateTime.MinValue;

			if(ConfigValues.TryGetValue (REQUIRED_DATA_FIELD_COMPLETIONDATE, out oTmp) && !oTmp.DefaultUnanswered && oTmp.DefaultAnswer.Length > 0)
			{
				try
				{
					dtCompletionDate.Value = DateTime.Today.AddDays(Convert.ToInt32(oTmp.DefaultAnswer));
				}
				catch {}
			}

			dtLoadDate.Value = DateTime.MinValue;

			if(ConfigValues.TryGetValue (REQUIRED_DATA_FIELD_LOADDATE, out oTmp) && !oTmp.DefaultUnanswered && oTmp.DefaultAnswer.Length > 0)
			{
				try
				{
					dtLoadDate.Value = DateTime.Today.AddDays(Convert.ToInt32(oTmp.DefaultAnswer));
				}
				catch {}
			}

			dtShipDate.Value = DateTime.MinValue;

			if(ConfigValues.TryGetValue (REQUIRED_DATA_FIELD_SHIPDATE, out oTmp) && !oTmp.DefaultUnanswered && oTmp.DefaultAnswer.Length > 0)
			{
				try
				{
					dtShipDate.Value = DateTime.Today.AddDays(Convert.ToInt32(oTmp.DefaultAnswer));
				}
				catch {}
			}

			textDropNumber.Text = string.Empty;

			if(ConfigValues.TryGetValue (REQUIRED_DATA_FIELD_DROPNUMBER, out oTmp) && !oTmp.DefaultUnanswered && oTmp.DefaultAnswer.Length > 0)
				textDropNumber.Text = oTmp.DefaultAnswer;

			textComment.Text = string.Empty;

			if(ConfigValues.TryGetValue (REQUIRED_DATA_FIELD_ORDERCOMMENT, out oTmp) && !oTmp.DefaultUnanswered && oTmp.DefaultAnswer.Length > 0)
				textComment.Text = oTmp.DefaultAnswer;


			dtSiteMeasureDate.Value = DateTime.MinValue;

			dtExpandable.Value = DateTime.MinValue;

			// Unlike the other dates, this branch does not check DefaultUnanswered or an empty
			// answer; it relies on SetBlankAnswer, and an empty DefaultAnswer fails
			// Convert.ToInt32 inside the try, so the date stays at DateTime.MinValue.
			if(ConfigValues.TryGetValue (REQUIRED_DATA_FIELD_EXPANDABLEDATEFIELD, out oTmp) && !SetBlankAnswer(this.dtExpandable))
			{
				try
				{
					dtExpandable.Value = DateTime.Today.AddDays(Convert.ToInt32(oTmp.DefaultAnswer));
				}
				catch {}
			}

			bool isDefaultToChecked = false;

			if(ConfigValues.TryGetValue (REQUIRED_DATA_FIELD_EXPANDABLEBITFIELD, out oTmp) && !oTmp.DefaultUnanswered && oTmp.DefaultAnswer.Length > 0)
			{
				// Only text that Boolean.TryParse accepts, such as "true" in any case, checks the
				// box; anything else leaves it unchecked.
				Boolean.TryParse(oTmp.DefaultAnswer, out isDefaultToChecked);
			}

			chkExpandable.Checked = isDefaultToChecked;

			SetComboBoxDefaultAnswerFromConfig(comboShippingZone, REQUIRED_DATA_FIELD_SHIPPINGZONE);
			SetComboBoxDefaultAnswerFromConfig(comShippingMethod, REQUIRED_DATA_FIELD_SHIPPINGMETHOD);
			SetComboBoxDefaultAnswerFromConfig(comboBranch, REQUIRED_DATA_FIELD_SHIPPINGBRANCH);
			SetComboBoxDefaultAnswerFromConfig(comboSalesPerson, REQUIRED_DATA_FIELD_SALESPERSON);
			SetComboBoxDefaultAnswerFromConfig(comboSalesTerms, REQUIRED_DATA_FIELD_SALESTERMS);
			SetComboBoxDefaultAnswerFromConfig(comboRush, REQUIRED_DATA_FIELD_RUSH);
			SetComboBoxDefaultAnswerFromConfig(comboDiscount, REQUIRED_DATA_FIELD_DISCOUNT);
			SetComboBoxDefaultAnswerFromConfig(comboInstallation, REQUIRED_DATA_FIELD_INSTALLATION);
			SetComboBoxDefaultAnswerFromConfig(comboBoxQuoteHeaderExpandableField, REQUIRED_DATA_FIELD_EXPANDABLEFIELD);
			SetComboBoxDefaultAnswerFromConfig(comboBusinessSegment, REQUIRED_DATA_FIELD_BUSINESSSEGMENT);
			SetComboBoxDefaultAnswerFromConfig(comboOrderType, REQUIRED_DATA_FIELD_ORDERTYPE);
			SetComboBoxDefaultAnswerFromConfig(cmbPromotion, REQUIRED_DATA_FIELD_PROMOTION);	
		}

		/// <summary>
		/// A missing config entry becomes an empty answer, which leaves the combo's selection
		/// unchanged.
		/// </summary>
		private bool SetComboBoxDefaultAnswerFromConfig(ComboBox oBox, string sConfigName)
		{
			string sAnswer = string.Empty;
			if (ConfigValues.TryGetValue(sConfigName, out var oKeyValue))
				sAnswer=oKeyValue.DefaultAnswer;

			return SetComboBoxDefaultAnswer(oBox, sAnswer);
		}

		/// <summary>
		/// A numeric answer is taken as an index and applied only from -1 to Count - 1, so "-1"
		/// clears the selection and "5" on a three-item list is ignored. Any other text selects the
		/// first item whose ToString matches it exactly, case included; with no match, the
		/// selection is unchanged.
		/// </summary>
		private bool SetComboBoxDefaultAnswer(ComboBox oBox, string sDefaultAnswer)
		{
			bool UseDefaultAnswer = false;
			if (sDefaultAnswer.Length > 0)
			{
				int nDefaultIndex;

				if (int.TryParse(sDefaultAnswer, out nDefaultIndex))
				{
					if (nDefaultIndex > -2 && nDefaultIndex < oBox.Items.Count)
						oBox.SelectedIndex = nDefaultIndex;
				}
				else
				{
					foreach (object item in oBox.Items)
					{
						// compare to text value
						if (item.ToString() == sDefaultAnswer)
						{
							oBox.SelectedItem = item;
							break;
						}
					}
				}
			}

			return UseDefaultAnswer;
		}
	}
}
