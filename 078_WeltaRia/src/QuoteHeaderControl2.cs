/*
 * Implements the sold-to part of a quote header as a WinForms user control. It shows and edits the
 * customer contact, project owner, contact person, opportunity, two-step company, PO number and
 * configured extra fields, and writes them back onto the quote object it is given. The AppObject
 * setter chooses the data access and lays the controls out for one of three contact modes: a
 * custom search assembly, server contacts, or a local combo box. Initialize wires programming
 * points and custom UI regions. UpdateQuoteHeader then loads a quote into the controls, with
 * fSettingText raised so that change handlers do not re-apply values. AcquireDirtyData copies
 * edits back to the quote, ValidateSave and ValidateSubmit fill QuoteHeaderErrors, and changes
 * reach the host through events such as QuoteSetDirty, RefreshLines and CustomerSet.
 */
using ZALDETIA.CenterpointQuoteControls;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Contacts;
using ZALDETIA.CustomContactSearch;
using ZALDETIA.IDataAccess;
using WeltaRia.CentralizedContacts;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;

namespace WeltaRia
{
	/// <summary>
	/// Holds a quote reference (moQuote) and a working copy of the contact (clientInfo) that most
	/// handlers read and write. Code that touches moQuote expects UpdateQuoteHeader or the Quote
	/// setter to have supplied one. UpdateQuoteHeader also uses oAppObject and
	/// m_oProgrammingPoints, so the AppObject setter and Initialize must both run before it.
	/// </summary>
	public class QuoteHeaderControl2 : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Raised with fHeavy true by the PO number, extra field and company handlers and after a
		/// successful update PK run. SetQuoteDirty raises it with false; the contacts control,
		/// custom regions and project owner changes reach it through that method.
		/// </summary>
		public delegate void OnQuoteSetDirtyHandler(bool fHeavy, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote);
		/// <summary>
		/// ProjectSearch, ProjectChanged and QuoteSetDirty are static, so every instance of this
		/// control raises them to the same subscribers; the other events belong to one instance.
		/// </summary>
		public static event ZALDETIA.QuoteDataControl.OnProjectSearchHandler ProjectSearch;
		public static event ZALDETIA.CommonLibrary.Quotation.ProjectData.OnChangeProjectHandler ProjectChanged;
		/// <summary>
		/// Some paths raise QuoteSetDirty, RefreshLines, QuoteUpdatePricing, OpportunitySet and
		/// AfterUpdateQuotePricingPreferences without a null check, so the host subscribes to them
		/// before the user can edit.
		/// </summary>
		public static event OnQuoteSetDirtyHandler QuoteSetDirty;
		public event OnOpportunitySetHandler OpportunitySet;
		public delegate void OnOpportunitySetHandler(ZALDETIA.CommonLibrary.Quotation.Opportunity opportunity);
		public event OnProjectOwnerSetHandler ProjectOwnerSet;
		public delegate void OnProjectOwnerSetHandler(ZALDETIA.CommonLibrary.ClientsStruct projectOwner);
		public event OnCustomerSetHandler CustomerSet;
		/// <summary>
		/// CallCustomerSet reads keepQuoteDiscounts back. When a handler sets it, the brand
		/// discounts held before the contact change are restored onto the quote's client info.
		/// </summary>
		public delegate void OnCustomerSetHandler(ZALDETIA.CommonLibrary.ClientsStruct customer, bool settingDefaultCustomer, out bool keepQuoteDiscounts);
		public event OnUpdatePricingHandler QuoteUpdatePricing;
		public delegate void OnUpdatePricingHandler(bool updatePricing);
		public event OnRefreshLinesHandler RefreshLines;
		public delegate void OnRefreshLinesHandler(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, bool RefreshQuoteHeader);
		public event OnChangeClientHandler ChangeClient;
		public delegate void OnChangeClientHandler(System.Guid gOldClientID, ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, bool DoNotDisplaySelectClientUI, bool ClearQuoteHeaderXML);
		public event OnContactChangedHandler ContactChanged;
		public delegate void OnContactChangedHandler();
		public event OnSetRequiredDataValue SetRequiredDataValue;
		public delegate void OnSetRequiredDataValue(ZALDETIA.CommonLibrary.RequiredDataFieldName FieldName, string Value);
		public event OnQuoteMarkupTypeEditedHandler QuoteMarkupTypeEdited;
		public delegate void OnQuoteMarkupTypeEditedHandler(ZALDETIA.CommonLibrary.Quotation.MarkupTypes mt);
		public event OnDiscountForQuoteHeaderChangedHandler DiscountForQuoteheaderChange;
		public delegate void OnDiscountForQuoteHeaderChangedHandler(float NewDiscount);
		public event OnPaymentTermChangedHandler PaymentTermChange;
		/// <summary>
		/// SetContact raises this with the matching dealer payment term, or with 0 and an empty
		/// code when no term matches. If nothing is subscribed, the matched term is queued in
		/// m_oQueuedDefaultPayTerm instead.
		/// </summary>
		public delegate void OnPaymentTermChangedHandler(int NewPaymentTermID, string NewPaymentTermCode);
		public event System.Action AfterUpdateQuotePricingPreferences;
		/// <summary>
		/// Points at the contacts control's EnableJobInfo delegate from construction, so calling it
		/// here enables or disables job info in that control; Dispose clears the delegate on the
		/// contacts control.
		/// </summary>
		public System.Action<bool> EnableJobInfo;
		/// <summary>
		/// Gap in pixels kept between a field and the control to its right when
		/// panelSoldToData_Resize recomputes widths; the AppObject setter also adds it to the
		/// project owner checkbox offset.
		/// </summary>
		private int m_iControlSeperation = 6;
		/// <summary>
		/// Height in pixels of one extra field row. Each visible extra field moves the next row
		/// down by this much and grows panelExtraControls by the same amount.
		/// </summary>
		private int m_iControlSpace = 26;
		private System.Windows.Forms.Label lblContact;
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation moQuote;
		private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;
		private ZALDETIA.IDataAccess.IDataAccess oDataAccess;
		private bool m_bTwoStepUser;
		private bool m_bQuoteDataHere;
		private bool m_bHideContactInformation;
		/// <summary>
		/// True while UpdateQuoteHeader or ReloadContactsDropDown push values into controls. Change
		/// handlers test it so programmatic updates do not re-apply contacts, mark the quote dirty
		/// or start pricing work.
		/// </summary>
		private bool fSettingText;
		private string m_sContactName = "";
		/// <summary>
		/// Current project owner. SetProjectOwner assigns the same object to moQuote.ProjectOwner,
		/// and AcquireDirtyData stores it on the quote again after the job info control has saved
		/// into it.
		/// </summary>
		private CommonLibrary.ClientsStruct m_oProjectOwner;
		private string m_sProjectOwner = "";
		private bool m_bContactUseCustomSearch;
		private bool m_bProjOwnerVisible;
		/// <summary>
		/// True only in custom search mode with CustomInstallAt configured. It makes ticking the
		/// same-as checkbox ask the custom search whether an install-at record exists.
		/// </summary>
		private bool m_bUseCustomInstallAt;
		/// <summary>
		/// One TextBox per configured extra field, including fields the user may not see. Those
		/// hidden boxes are never placed on screen but still take part in loading and saving, so
		/// their values round-trip through QuoteHeaderXML unchanged.
		/// </summary>
		private System.Collections.Generic.List<System.Windows.Forms.TextBox> m_lExtraFields;
		private ZALDETIA.CustomContactSearch.ICustomContactSearch m_oCustomContactSearch;
		/// <summary>
		/// Replaced with a new list at the start of ValidateSave and ValidateSubmit, so it only
		/// holds errors from the latest validation; it is null until the first one.
		/// </summary>
		private CommonLibrary.QuoteHeaderErrorList m_alQuoteHeaderErrors;
		/// <summary>
		/// Set once the quote data control has been created and subscribed in the AppObject setter.
		/// It stops a second assignment of AppObject from subscribing the same handlers again.
		/// </summary>
		private bool m_IsAlreadyLoaded = false;
		/// <summary>
		/// Payment term that SetContact matched while PaymentTermChange had no subscriber;
		/// ClearPaytermChangeEventQueue delivers it later and empties the slot.
		/// </summary>
		private CommonLibrary.DealerCustomerPaymentTerm m_oQueuedDefaultPayTerm;
		private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
		/// <summary>
		/// Brand discounts of the contact as it was before SetContact replaced it; CallCustomerSet
		/// uses them when a CustomerSet handler asks to keep quote discounts.
		/// </summary>
		private ZALDETIA.CommonLibrary.NameValue.clsNamefValueList m_oPreviousBrandDiscounts;
		private string m_sCustomerContactIntegrationID = "";
		/// <summary>
		/// Set when submit validation finds contact errors and the user has RequireContactAtSave
		/// security. The next ValidateSave then skips the contact check once and clears the flag.
		/// </summary>
		private bool m_bDoNotValidateContactAtSave = false;
		private Contacts.clsContacts cContacts = null;
		private bool m_bContractorUser;

		public QuoteHeaderControl2()
		{
			InitializeComponent();

			// The contacts control reports edits through SetQuoteDirty, so they mark the quote
			// dirty with fHeavy false and stamp LastQuoteHeaderChange.
			this.contactsControl1.QuoteSetDirty += this.SetQuoteDirty;
			this.contactsControl1.ContactFieldChanged += new Contacts.ContactsControl.OnContactFieldChanged(this.ContactFieldHasChanged);
			this.contactsControl1.FindContactClicked += new System.EventHandler(this.butContactSearchAndCreate_Click);
			this.contactsControl1.EditContactClicked += new System.EventHandler(this.butContactViewAndEdit_Click);
			m_lExtraFields = new System.Collections.Generic.List<System.Windows.Forms.TextBox>();
			// Starts as the designer's quote data control; InitQuoteDataControl may later replace
			// both this reference and QuoteDataControl1 with a custom control.
			QuoteDataCustomInterface = (QuoteDataControl.IQuoteDataControl)QuoteDataControl1;
			// Runs after InitializeComponent, so this value replaces the one the designer code
			// assigned to the contacts control.
			contactsControl1.FENMEROLocation = ZALDETIA.Contacts.ContactsControl.ControlLocation.HeaderOnQuoteCustomer;

			this.contactsControl1.SetRequiredDataValue += new Contacts.ContactsControl.OnSetRequiredDataValue(this.SetRequiredDataFieldValue);
			// Shares the contacts control's delegate so hosts can toggle job info without reaching
			// into contactsControl1.
			EnableJobInfo = this.contactsControl1.EnableJobInfo;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// Managed cleanup only runs when disposing. It detaches the handlers the AppObject
			// setter attached to the quote data interface and those the constructor attached to
			// the contacts control, then disposes the quote data control.
			if (disposing)
			{
				if (this.QuoteDataControl1 != null)
				{
					// Removal with a freshly created delegate works because delegate equality
					// compares target and method, not the delegate instance.
					QuoteDataCustomInterface.QuoteSetDirty -= new ZALDETIA.QuoteDataControl.OnQuoteSetDirtyHandler(this.SetQuoteDirty);
					QuoteDataCustomInterface.ChangeClient -= new ZALDETIA.QuoteDataControl.OnChangeClientHandler(this.ChangeQuoteDataClient);
					QuoteDataCustomInterface.ProjectChanged -= new ZALDETIA.CommonLibrary.Quotation.ProjectData.OnChangeProjectHandler(this.ChangeProject);
					QuoteDataCustomInterface.ProjectSearch -= new ZALDETIA.QuoteDataControl.OnProjectSearchHandler(this.DoProjectSearch);
					this.contactsControl1.SetRequiredDataValue -= new ZALDETIA.Contacts.ContactsControl.OnSetRequiredDataValue(this.SetRequiredDataFieldValue);
					
					this.contactsControl1.FindContactClicked -= new System.EventHandler(this.butContactSearchAndCreate_Click);
					this.contactsControl1.EditContactClicked -= new System.EventHandler(this.butContactViewAndEdit_Click);
					this.contactsControl1.EnableJobInfo = null;
					this.QuoteDataControl1.Dispose();
					QuoteDataCustomInterface = null;
				}
				moQuote = null;
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void ContactFieldHasChanged(string FieldName, string NewValue)
		{
			// Only reacts when lines are configured to update on contact changes. Integration ID
			// and ship name are copied onto the quote's client info, and onto the project owner
			// when it is marked same as the contact; any other field name skips the copy but still
			// reruns pricing.
			if (oAppObject.AppConfig.UpdateLinesOnContactChange)
			{
				switch (FieldName)
				{
					case "integrationid":	
						moQuote.clientinfo.IntegrationID = NewValue;
						if (this.chkProjContact.Checked)
						{
							moQuote.ProjectOwner.IntegrationID = NewValue;
						}
						break;
					case "shipname":
						moQuote.clientinfo.ShipName = NewValue;
						if (this.chkProjContact.Checked)
						{
							moQuote.ProjectOwner.ShipName = NewValue;
						}
						break;
				}
				// Reprices the quote while keeping dealer custom pricing but not customer custom
				// pricing. Only an OK result marks the quote dirty, refreshes the lines and
				// header, requests a pricing update and reloads the contacts control from
				// clientInfo.
				if (this.RunUpdatePK(this.moQuote,null,true,false) == System.Windows.Forms.DialogResult.OK)
				{
					QuoteSetDirty(true, this.moQuote);
					this.moQuote.LastQuoteHeaderChange = System.DateTime.Now;
					this.RefreshLines(this.moQuote, true);
					this.QuoteUpdatePricing(true);
					this.contactsControl1.ContactsData = this.clientInfo;
				}
			}
		}

		private void SetQuoteDirty()
		{
			// A light dirty notification for plain edits; it neither refreshes lines nor requests
			// repricing.
			QuoteSetDirty(false, moQuote);
			this.moQuote.LastQuoteHeaderChange = System.DateTime.Now;
		}

		private void CopyContactPreferencesToQuote(ZALDETIA.CommonLibrary.ClientsStruct CS, ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote)
		{
			// Stays null when preference groups are off, in which case FilterMe receives null
			// instead of a list of allowed group names.
			List<string> preferencegroupsToFilterOn = null;
			if (oAppObject.AppConfig.UsePreferenceGroups)
			{
				var userSecurity = string.Empty;
				// The preference group definitions come from the preferences XML of the newest
				// stock unit configurator version.
				var configuratorversion = oAppObject.LocalDataAccess.GetNewestVersion(oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.StockUnitConfigurator));
				var xml = configuratorversion.Preferences;
				var preferencegroups = ApplicationObject.PreferenceGroupHelper.LoadGroupLevelDataFromXml(xml);

				if (((System.Collections.Generic.List<CommonLibrary.PreferenceGroup>)preferencegroups).Count > 0)
				{
					preferencegroupsToFilterOn = new List<string>();
				}


				foreach (var PG in ((System.Collections.Generic.List<CommonLibrary.PreferenceGroup>)preferencegroups))
				{
					var validuser = true;

					// A group with no security string is allowed for every user.
					if (!string.IsNullOrEmpty(PG.Security))
					{
						// Users who fail the group's security lose the group. Users who pass it
						// also have the group checked against the client's security XML, unless
						// the configuration limits filtering to user security.
						if (!oAppObject.User.ValidateSecurity(PG.Security))
						{
							validuser = false;
						}
						else if (!oAppObject.AppConfig.OnlyFilterPreferenceGroupsByUserSecurity)
						{
							// The client security XML is fetched at most once per call; later
							// groups reuse the cached string.
							userSecurity = string.IsNullOrEmpty(userSecurity) ? oAppObject.DataAccess.GetClientSecurityXML(oQuote.ParentClientID, oQuote.ClientID) : userSecurity;
							validuser = ZALDETIA.User.UserSecurityParser.ValidateSecurity(userSecurity, PG.Security);
						}
					}

					// Names are stored upper-cased and de-duplicated, so groups named "Sales" and
					// "SALES" add one entry.
					if (validuser && !preferencegroupsToFilterOn.Contains(PG.GroupName.ToUpper()))
					{
						preferencegroupsToFilterOn.Add(PG.GroupName.ToUpper());
					}
				}
			}

			// Only preferences from the allowed groups are handed on. The contact's pricing
			// profile is refreshed first, and the programming point then returns the quote
			// preferences that replace oQuote.Preferences.
			var filteredPrefs = CS.ConfiguratorPreferences.FilterMe(preferencegroupsToFilterOn);

			PricingShared.UpdateContactPricingProfile(CS, oAppObject.DataAccess);

			var parameters = new ProgrammingPoints.UpdateQuotePreferencesbyContactPreferencesParameters(oAppObject, oQuote)
			{
				ConfiguratorPreferences = filteredPrefs,
				Contact = CS,
			};

			oQuote.Preferences = this.m_oProgrammingPoints.UpdateQuotePreferencesbyContactPreferences(parameters);
		}

		private void UpdateMargin(CommonLibrary.Quotation.clsQuotation oQuote, bool bUseCustomerListPriceCodes)
		{
			// Walks every line item master and skips contract adjustments, return lines, and
			// dealer vendor lines whose pricing is not vendor independent.
			for (var i = 0; i < oQuote.LineItemMasters.Count; i++)
			{
				var lim = oQuote.LineItemMasters[i];

				if (lim.ContractAdjustment || lim.ReturnLIM != CommonLibrary.Quotation.ReturnLIMTypes.None)
				{
					continue;
				}

				if (lim.IsDealerVendorLine && !lim.VendorIndependentPricing)
				{
					continue;
				}

				// Each remaining line gets its margin recalculated between the before and after
				// margin programming points, both tagged as running during a quote header update.
				ProgrammingPoints.BeforeUpdateMarginParameters beforeUpdateMarginParameters =
					new ProgrammingPoints.BeforeUpdateMarginParameters(ProgrammingPoints.BeforeUpdateMarginParametersTypes.DuringQuoteHeaderUpdate, oQuote, lim, null, this.oAppObject);

				this.m_oProgrammingPoints.BeforeUpdateMargin(beforeUpdateMarginParameters);

				oAppObject.UpdateMarginFromQuote(lim, oQuote, true, bUseCustomerListPriceCodes);

				ProgrammingPoints.AfterUpdateMarginParameters afterUpdateMarginParameters =
					new ProgrammingPoints.AfterUpdateMarginParameters(ProgrammingPoints.AfterUpdateMarginParametersTypes.DuringQuoteHeaderUpdate, oQuote, lim, null, this.oAppObject);

				this.m_oProgrammingPoints.AfterUpdateMargin(afterUpdateMarginParameters);
			}

			// Tiered promotions are applied once for the whole quote after every line has been
			// updated.
			HelperClasses.PricingHelper.UpdateMarginWithTieredPromotion(m_oProgrammingPoints, oQuote, oAppObject, bUseCustomerListPriceCodes);
		}

		private bool ValidateContact(bool forSubmit)
		{
			// The helper decides what counts as a contact error; any error appends to the shared
			// list and fails the check.
			QuoteHeaderErrorList qherrList = HelperClasses.SubmitOrderHelper.ValidateSubmit_Contact(this.oAppObject, this.moQuote, forSubmit);
			if (qherrList.Count > 0)
			{
				// Only a failed submit with RequireContactAtSave security arms the one-time skip
				// of the contact check in the next ValidateSave.
				if (forSubmit && this.oAppObject.User.ValidateSecurity("RequireContactAtSave"))
				{
					m_bDoNotValidateContactAtSave = true;
				}
				this.m_alQuoteHeaderErrors.AddRange(qherrList);
				return false;
			}
			return true;
		}

		private bool ValidateJobAddress(bool forSubmit)
		{
			// Errors are always appended, and an empty list adds nothing; the result is true only
			// when no error came back.
			QuoteHeaderErrorList qherrList = HelperClasses.SubmitOrderHelper.ValidateSubmit_JobAddress(this.oAppObject, this.moQuote, forSubmit);
			this.m_alQuoteHeaderErrors.AddRange(qherrList);
			return qherrList.Count == 0;
		}

		private System.Windows.Forms.DialogResult RunUpdatePK(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, List<Guid> lineItemMasterIDs, bool keepDealerCustomPricing, bool keepCustomerCustomPricing)
		{
			// Forwards to the static update PK runner, passing the application object, programming
			// points and this control along with fixed flag values.
			return ZALDETIA.UpdatePK.UpdatePKStatic.RunUpdatePK(quote, lineItemMasterIDs,
				oAppObject, m_oProgrammingPoints, keepDealerCustomPricing, keepCustomerCustomPricing, false, true, this);
		}

		/// <summary>
		/// Retrieves all the fields in the 'Sold To' Tab, so that they can be sent collectively to validation
		/// </summary>
		/// <param name="fields">collected fields, keyed by control name</param>
		private void BuildFields(System.Collections.Generic.Dictionary<string, Control> fields)
		{
			// Collects the direct children of each panel inside panelSoldToData, keyed by control
			// name. When names repeat, the first control found wins.
			foreach (Control c in this.panelSoldToData.Controls)
			{
				if (c is System.Windows.Forms.Panel)
				{
					foreach (Control cc in c.Controls)
					{
						if (!fields.ContainsKey(cc.Name))
						{
							fields.Add(cc.Name, cc);
						}
					}
				}
			}
			// Shipping checkboxes are added last, so a sold-to field with the same name keeps its
			// place in the dictionary.
			BuildFieldsForShipping(fields, this.contactsControl1.ShippingControl.Controls);
		}

		/// <summary>
		/// Retrieves all the fields in the 'Sold To' Tab's Shipping Control, so that they can be send together to validation
		/// </summary>
		/// <param name="fields">collected fields, keyed by control name</param>
		/// <param name="controls">ContactControl Shipping Controls Collection</param>
		private void BuildFieldsForShipping(System.Collections.Generic.Dictionary<string, Control> fields, Control.ControlCollection controls)
		{
			foreach (Control c in controls)
			{
				//If this is a parent control
				if (c.Controls.Count > 0)
				{
					// Controls that have children are treated as containers and searched
					// recursively; their own entry is not added.
					this.BuildFieldsForShipping(fields, c.Controls);
				}
				else if (!fields.ContainsKey(c.Name))
				{
					//Add the child control
					if (c is System.Windows.Forms.CheckBox)
					{
						// Among leaf controls only checkboxes are collected, and only if their
						// name is not already a key.
						fields.Add(c.Name, c);
					}
				}
			}
		}

		/// <summary>
		/// Validates the form on save
		/// </summary>
		/// <returns>Whether or not validation returned errors</returns>
		public bool ValidateSave()
		{
			bool result = true;
			this.m_alQuoteHeaderErrors = new QuoteHeaderErrorList();

			// On the second save pass the built-in checks are skipped and only custom assembly
			// errors can fail the save.
			if (!oAppObject.QuoteSaveSecondPass)
			{
				if (!m_bDoNotValidateContactAtSave)
				{
					//Validate Contact
					result = this.ValidateContact(false);
				}

				//Validate Contacts Control (name, address, job lot block fields)
				if (result)
				{
					// The contacts control is validated only when the contact check passed. A
					// failed contact check therefore hides name, address and job lot block errors
					// until the contact is fixed.
					result = this.contactsControl1.ValidateSave(this.m_alQuoteHeaderErrors);
				}

				// Job address validation always runs and is combined with AND, so its errors are
				// collected even after an earlier failure. Example: contact fails, so result is
				// false, the contacts control is skipped and job address errors are still listed.
				result &= this.ValidateJobAddress(false);

				// The one-time skip set by a failed submit is used by at most one save.
				m_bDoNotValidateContactAtSave = false;
			}

			//this.m_alCustomQuoteHeaderErrors is set by the custom validate save event,
			//which is only raised when using custom assembly.
			if (this.m_alCustomQuoteHeaderErrors != null)
			{
				//Validate Custom Assembly
				if (result)
				{
					// Custom errors count only when every built-in check passed; otherwise they
					// are neither tested nor added to the list.
					result = this.m_alCustomQuoteHeaderErrors.Count == 0;

					if (this.m_alCustomQuoteHeaderErrors.Count > 0)
					{
						this.m_alQuoteHeaderErrors.AddRange(this.m_alCustomQuoteHeaderErrors);
					}
				}
			}
			return result;
		}

		public bool ValidateSubmit()
		{
			// Same order as ValidateSave but with submit rules: the contact is always checked, and
			// custom assembly errors are not considered.
			bool result = true;
			this.m_alQuoteHeaderErrors = new QuoteHeaderErrorList();

			//Validate Contact
			result = this.ValidateContact(true);

			//Validate Contacts Control (name, address, job lot block fields)
			if (result)
			{
				result = this.contactsControl1.ValidateSave(this.m_alQuoteHeaderErrors);
			}

			result &= this.ValidateJobAddress(true);

			return result;
		}

		public CommonLibrary.QuoteHeaderErrorList QuoteHeaderErrors
		{
			get
			{
				// Holds the errors of the latest ValidateSave or ValidateSubmit call.
				return this.m_alQuoteHeaderErrors;
			}
		}

		public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
		{
			set
			{
				// Setting this lays out the whole tab for the configured mode and the user's
				// security, so it runs before UpdateQuoteHeader.
				oAppObject = value;

				// Manufacturer users read companies and related data through the remote SQL
				// access, other users through local data access.
				if (((ZALDETIA.User.clsUser)oAppObject.User).Manufacturer)
				{
					oDataAccess = oAppObject.RemoteDataAccessSQL;
				}
				else
				{
					oDataAccess = oAppObject.LocalDataAccess;
				}

				// The PO number label keeps its designer text unless the configuration supplies a
				// non-empty name.
				if (oAppObject.AppConfig.SoldToTabPONumberLabelName.Length > 0)
				{
					lblPONumber.Text = oAppObject.AppConfig.SoldToTabPONumberLabelName;
				}

				// The client notes panel appears only for manufacturer users under full client
				// control who are not denied the notes button.
				if (oAppObject.AppConfig.FullClientControl &&
					oAppObject.User.Manufacturer &&
					!oAppObject.User.ValidateSecurity("HideViewClientNotesButton"))
				{
					PanelClientNotes.Visible = true;
				}
				else
				{
					PanelClientNotes.Visible = false;
				}

				// One chained assignment both labels the contact field and stores the name used
				// later in prompts and the same-as checkbox text.
				lblContact.Text = m_sContactName = oAppObject.AppConfig.SystemNameContactSingular;
				
				lblProjOwner.Text = m_sProjectOwner = oAppObject.AppConfig.SystemNameProjectOwnerSingular;
				// With a configured contact name of "Customer", the checkbox reads "Same as
				// Customer".
				chkProjContact.Text = "Same as " + m_sContactName;

				// A visible but non-editable owner disables its combo, checkbox and both buttons
				// but keeps them on screen; a hidden owner sets m_bProjOwnerVisible false, which
				// later skips owner layout and combo work.
				switch (oAppObject.AppConfig.ShowProjectOwnerFieldInQuoteSoldToTab)
				{
					case CommonLibrary.ControlStateEnum.ControlDoesNotShow:
						panelProjectOwner.Visible = false;
						m_bProjOwnerVisible = false;
						break;
					case CommonLibrary.ControlStateEnum.ControlIsVisibleNotEditable:
						cboProjOwner.Enabled = false;
						chkProjContact.Enabled = false;
						btnProjViewAndEdit.Enabled = false;
						btnProjSearchAndCreate.Enabled = false;
						m_bProjOwnerVisible = true;
						break;
					case CommonLibrary.ControlStateEnum.ControlIsVisibleAndEditable:
						m_bProjOwnerVisible = true;
						break;
				}

				// Quote and project fields sit on this tab only when configured for the sold-to
				// tab; otherwise their panel is hidden and ClientID is read from the quote.
				m_bQuoteDataHere = (oAppObject.AppConfig.ShowQuoteProjectFieldsInTab == CommonLibrary.QuoteControlTabEnum.SoldTo);

				if (m_bQuoteDataHere)
				{
					// InitQuoteDataControl may swap in a custom control before the handlers
					// attach, so the subscriptions land on the control that is finally shown.
					if (!m_IsAlreadyLoaded)
					{
						InitQuoteDataControl();
						QuoteDataCustomInterface.QuoteSetDirty += new ZALDETIA.QuoteDataControl.OnQuoteSetDirtyHandler(this.SetQuoteDirty);
						QuoteDataCustomInterface.ChangeClient += new ZALDETIA.QuoteDataControl.OnChangeClientHandler(this.ChangeQuoteDataClient);
						QuoteDataCustomInterface.ProjectChanged += new ZALDETIA.CommonLibrary.Quotation.ProjectData.OnChangeProjectHandler(this.ChangeProject);
						QuoteDataCustomInterface.ProjectSearch += new ZALDETIA.QuoteDataControl.OnProjectSearchHandler(this.DoProjectSearch);
						QuoteDataControl1.Visible = true;
						QuoteDataCustomInterface.DataAccess = oDataAccess;
						QuoteDataCustomInterface.AppObject = oAppObject;
						m_IsAlreadyLoaded = true;
					}
				}
				else
				{
					this.panelQuoteData.Visible = false;
				}

				// An editable company field needs no change here; UpdateQuoteHeader sets the
				// combo's Enabled state again from the same setting.
				switch (oAppObject.AppConfig.ShowCompanyFieldInQuoteSoldToTab)
				{
					case CommonLibrary.ControlStateEnum.ControlDoesNotShow:
						panelCompany.Visible = false;
						break;
					case CommonLibrary.ControlStateEnum.ControlIsVisibleNotEditable:
						this.comboCompany.Enabled = false;
						break;
				}

				if (oAppObject.AppConfig.ShowPONumberFieldInQuoteSoldToTab == CommonLibrary.ControlStateEnum.ControlDoesNotShow)
				{
					this.panelPONumber.Visible = false;
				}

				if (oAppObject.AppConfig.ShowContactIntegrationIDOnQuoteSoldToTab)
				{
					PanelIntegrationID.Visible = true;
					lblIntegrationID.Text = oAppObject.AppConfig.SystemNameContactIntegrationID + @":";
				}
				else
				{
					PanelIntegrationID.Visible = false;
				}

				// Custom search mode requires both a search assembly and a class name; an empty
				// value in either turns it off.
				m_bContactUseCustomSearch = oAppObject.AppConfig.CustomerSearchAssembly.Length > 0 &&
					oAppObject.AppConfig.CustomerSearchClass.Length > 0;

				// The contact person and opportunity panels exist only in custom search mode with
				// PO functionality enabled.
				panelProjectContact.Visible = m_bContactUseCustomSearch && oAppObject.AppConfig.EnablePOFunctionality;
				panelOpportunity.Visible = m_bContactUseCustomSearch && oAppObject.AppConfig.EnablePOFunctionality;
				this.pnlOpportunityID.Visible = oAppObject.AppConfig.ShowOpportunityIDFieldInQuoteSoldToTab && m_bContactUseCustomSearch;

				// DisableAddEditContacts hides the custom search mode's add and edit buttons here;
				// UpdateContactAndProjectButtons checks CustomersReadOnly instead.
				bool noContactChanges = oAppObject.User.ValidateSecurity("DisableAddEditContacts");

				// A user counts as two-step when holding either TwoStepUser or TwoStep security.
				this.m_bTwoStepUser = oAppObject.User.ValidateSecurity("TwoStepUser") ||
					oAppObject.User.ValidateSecurity("TwoStep");

				this.m_bContractorUser = oAppObject.User.ValidateSecurity(oAppObject.AppConfig.ContractorSecuritySetting);

				m_bUseCustomInstallAt = m_bContactUseCustomSearch && oAppObject.AppConfig.CustomInstallAt;

				if(m_bContactUseCustomSearch)
				{
					// In custom search mode the contact text box replaces the combo box and the
					// search object is created once per assignment of AppObject.
					m_oCustomContactSearch = ZALDETIA.CustomContactSearch.CustomContactSearchHelper.CreateCustomSearch( oAppObject );
					CustomContactSearchParameters parameters = new CustomContactSearchParameters();
					parameters.AppObject = oAppObject;
					cboContact.Visible = false;

					txtContact.Visible = true;
					btnContactViewAndEdit.Visible = true;
					btnContactSearchAndCreate.Visible = !noContactChanges;
					// Searching is enabled when local searching is allowed or service checks are
					// not required. Only otherwise is RequestServicesAvailable asked, because the
					// OR stops at the first true term.
					btnContactSearchAndCreate.Enabled = oAppObject.AppConfig.EnableLocalContactSearching ||
						!oAppObject.AppConfig.RequestServicesToDetermineButtonsEnabled ||
						m_oCustomContactSearch.RequestServicesAvailable(parameters);
					btnContactViewAndEdit.Visible = !noContactChanges;
					
					if (noContactChanges)
					{
						// When add and edit are denied, the search button moves into the view and
						// edit button's place so no gap is left.
						btnContactSearchAndCreate.Location = new System.Drawing.Point(btnContactViewAndEdit.Location.X, btnContactViewAndEdit.Location.Y);
					}

					if(m_bProjOwnerVisible)
					{
						cboProjOwner.Visible = false;

						txtProjOwner.Visible = true;
						this.btnProjViewAndEdit.Visible = true;
						this.btnProjSearchAndCreate.Visible = true;
						this.btnProjSearchAndCreate.Enabled = oAppObject.AppConfig.EnableLocalContactSearching ||
							!oAppObject.AppConfig.RequestServicesToDetermineButtonsEnabled ||
							m_oCustomContactSearch.RequestServicesAvailable(parameters);
						btnProjViewAndEdit.Visible = !noContactChanges;
						if (noContactChanges)
						{
							// The same-as checkbox shifts right by the search button's width plus
							// the 6 pixel gap, and the search button takes the view and edit
							// button's place.
							this.chkProjContact.Location = new System.Drawing.Point(this.chkProjContact.Location.X + this.btnProjSearchAndCreate.Width + m_iControlSeperation, chkProjContact.Location.Y);
							btnProjSearchAndCreate.Location = new System.Drawing.Point(btnProjViewAndEdit.Location.X, btnProjViewAndEdit.Location.Y);
						}
					}

					// Disabled for users who cannot import opportunities unless they are two-step
					// or contractor users. Otherwise it is enabled for a forecast quote whose
					// opportunity has a customer ID above -1, when service checks are not
					// required, or when services are available. A null quote counts as not
					// forecast, and UpdateQuoteHeader recomputes this flag.
					this.btnOpportunitySearch.Enabled = !(oAppObject.User.ValidateSecurity("CannotImportOpportunity") && !m_bTwoStepUser && !this.m_bContractorUser) &&
						( !(this.moQuote == null || !this.moQuote.Forecast || this.moQuote.Opportunity == null || this.moQuote.Opportunity.CustomerID <= -1) || !oAppObject.AppConfig.RequestServicesToDetermineButtonsEnabled || this.m_oCustomContactSearch.RequestServicesAvailable(parameters));
				}
				else if(oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts"))
				{
					// Server contacts mode shows names in text boxes without contact buttons; only
					// the project owner search button stays visible.
					cboContact.Visible = false;
					
					txtContact.Visible = true;
					btnContactViewAndEdit.Visible = false;
					btnContactSearchAndCreate.Visible = false;

					if(m_bProjOwnerVisible)
					{
						cboProjOwner.Visible = false;

						txtProjOwner.Visible = true;
						btnProjViewAndEdit.Visible = false;
						btnProjSearchAndCreate.Visible = true;
					}
				}
				else
				{
					// Local mode uses the combo boxes filled from local contacts, and all search
					// and edit buttons are hidden.
					cboContact.Visible = true;
					
					txtContact.Visible = false;
					btnContactViewAndEdit.Visible = false;
					btnContactSearchAndCreate.Visible = false;

					if(m_bProjOwnerVisible)
					{
						cboProjOwner.Visible = true;

						txtProjOwner.Visible = false;
						btnProjViewAndEdit.Visible = false;
						btnProjSearchAndCreate.Visible = false;
					}
				}

				// Extra field rows start 2 pixels down. Example: three visible fields sit at y 2,
				// 28 and 54 and grow the panel by 78 pixels.
				int iCurrentYPlace = 2;
				int iTabIndex = 0;

				if(oAppObject.AppConfig.SoldToExtraFields.Count > 0)
				{
					this.panelExtraControls.SuspendLayout();
					this.panelSoldToData.SuspendLayout();
					this.SuspendLayout();

					foreach(ZALDETIA.ApplicationConfiguration.ExtraField oExtraField in oAppObject.AppConfig.SoldToExtraFields)
					{
						// A field with no security points is visible to everyone; otherwise one
						// passing security point is enough.
						bool fUserCanSeeField = false;

						if(oExtraField.SecurityPoints.Count == 0)
						{
							fUserCanSeeField = true;
						}

						foreach(string sSecurityPoint in oExtraField.SecurityPoints)
						{
							if(oAppObject.User.ValidateSecurity(sSecurityPoint))
							{
								fUserCanSeeField = true;
								break;
							}
						}

						if(!fUserCanSeeField)
						{
							// Hidden fields get an off-screen text box holding only the key, so
							// UpdateQuoteHeader still loads their stored value and
							// AcquireDirtyData writes it back.
							TextBox txtExtraField = new TextBox();
							txtExtraField.Tag = oExtraField.Key;
							this.m_lExtraFields.Add(txtExtraField);
						}
						else
						{
							//Add Label
							System.Windows.Forms.Label lblExtraField = new System.Windows.Forms.Label();

							//
							// lblExtraField
							//
							lblExtraField.Location = new System.Drawing.Point(8, iCurrentYPlace);
							// Controls are named "lbl" and "txt" plus the field key, and the key
							// is also kept in Tag for the XML lookups.
							lblExtraField.Name = "lbl" + oExtraField.Key;
							lblExtraField.Size = new System.Drawing.Size(80, 21);
							lblExtraField.TabIndex = iTabIndex;
							lblExtraField.Text = oExtraField.Caption;
							lblExtraField.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
												
							//Add TextBox
							System.Windows.Forms.TextBox txtExtraField = new TextBox();
							txtExtraField.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right));
							
							//
							// txtExtraField
							//
							txtExtraField.Location = new System.Drawing.Point(128, iCurrentYPlace);
							txtExtraField.MaxLength = oExtraField.MaxLength;
							txtExtraField.Name = "txt" + oExtraField.Key;
							// The box is as wide as the PO number box and shares the label's tab
							// index; each row advances the index by 2.
							txtExtraField.Size = new System.Drawing.Size(this.textPONumber.Width, 20);
							txtExtraField.TabIndex = iTabIndex;
							// Shares the PO number handler, so typing marks the quote dirty unless
							// values are being loaded.
							txtExtraField.TextChanged += new System.EventHandler(this.textPONumber_TextChanged);
							txtExtraField.Tag = oExtraField.Key;
							this.m_lExtraFields.Add(txtExtraField);

							panelExtraControls.Controls.Add(lblExtraField);
							panelExtraControls.Controls.Add(txtExtraField);
							panelExtraControls.Height += m_iControlSpace;

							iCurrentYPlace += m_iControlSpace;
							iTabIndex += 2;
						}
					}

					// Layout was suspended on both panels and the control while rows were added;
					// it resumes here without an immediate relayout except for the extra panel.
					this.panelExtraControls.ResumeLayout(false);
					this.panelExtraControls.PerformLayout();
					this.panelSoldToData.ResumeLayout(false);
					this.ResumeLayout(false);
				}

				// The contacts control receives the application object after this control's own
				// layout is settled.
				this.contactsControl1.AppObject = oAppObject;
				contactsControl1.GeneralVisible = oAppObject.AppConfig.ShowContactsGeneralTab;
			}
		}

		public void UpdateQuoteHeader(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, int ClientCount)
		{
			// Set when a default customer is loaded during this call; it changes which project
			// owner is kept further down.
			var bRecalculate = false;

			// Raised until near the end so the many programmatic control changes below do not
			// trigger change handlers; it is lowered just before the custom panel event.
			this.fSettingText = true;

			if (m_bQuoteDataHere)
			{
				// The hosted quote data control is loaded first, before the contact fields.
				QuoteDataCustomInterface.UpdateQuoteHeader(oQuote, ClientCount);
			}

			// Publishes the quote to custom UI subscribers only when a region wrapper exists and
			// the event has subscribers.
			if (this.m_oRegionWrapper != null && this.m_oRegionWrapper.RegionEventAggregator != null && this.m_oRegionWrapper.RegionEventAggregator.GetEvent<CustomUI.CustomUpdateQuoteHeaderEvent>().HasSubscribers)
			{
				CustomUI.CustomUpdateQuoteHeaderEventParameters quoteHeaderParams = new CustomUI.CustomUpdateQuoteHeaderEventParameters();
				quoteHeaderParams.Quote = oQuote;
				quoteHeaderParams.AppObject = this.oAppObject;
				this.m_oRegionWrapper.RegionEventAggregator.GetEvent<CustomUI.CustomUpdateQuoteHeaderEvent>().Publish(quoteHeaderParams);
			}

			this.textPONumber.Text = oQuote.DealerPONumber;

			if (oQuote.clientinfo != null)
			{
				this.lblIntegrationIDValue.Text = oQuote.clientinfo.IntegrationID;
			}
			
			// The quote is stored before the shipping programming point runs, because that call
			// reads it through the Quote property.
			this.moQuote = oQuote;
			this.contactsControl1.Quote = this.moQuote;

			ProgrammingPoints.ContactShippingEnterParameters contactShippingEnterParameters =
				new ProgrammingPoints.ContactShippingEnterParameters(this.oAppObject, this.Quote, this.ContactsControl.ShippingControl);

			m_oProgrammingPoints.ContactShippingEnter(contactShippingEnterParameters);

			// When true, the contacts control is hidden at the end of this method.
			m_bHideContactInformation = ((ZALDETIA.User.clsUser)oAppObject.User).ValidateSecurity("HideContactInformation");
			
			// Two-step, CPC and corporate account users always have the project owner locked to
			// the contact.
			bool lockContactProjOwnerSameAs = (m_bTwoStepUser || oAppObject.User.ValidateSecurity("CPCUser") || oAppObject.User.ValidateSecurity("CorporateAccountUser"));
			if(lockContactProjOwnerSameAs)
			{
				chkProjContact.Checked = true;
				chkProjContact.Enabled = false;
			}
			else if (oAppObject.AppConfig.ShowProjectOwnerFieldInQuoteSoldToTab == ControlStateEnum.ControlIsVisibleAndEditable)
			{
				// Booked quotes keep the same-as checkbox disabled even when the owner field is
				// editable.
				if (moQuote != null && moQuote.BookDate > DateTime.MinValue)
					chkProjContact.Enabled = false;
				else
					chkProjContact.Enabled = true;
			}

			btnOpportunitySearch.Enabled = true;
			bool quoteIsForecastWithCustomerID = moQuote != null && moQuote.Forecast && moQuote.Opportunity != null && moQuote.Opportunity.CustomerID > -1;
			// AND binds tighter than OR here. The button is disabled when an import-restricted
			// user is neither two-step nor contractor, when the quote is a forecast with an
			// opportunity customer, or when the quote is booked.
			if (oAppObject.User.ValidateSecurity("CannotImportOpportunity") && !m_bTwoStepUser && !this.m_bContractorUser || quoteIsForecastWithCustomerID || moQuote != null && moQuote.BookDate != DateTime.MinValue)
			{
				btnOpportunitySearch.Enabled = false;
			}

			// The rebuild methods check the mode again and do nothing outside local mode, so this
			// guard only avoids calling them when all three server and custom conditions hold.
			if (!m_bContactUseCustomSearch || !oAppObject.AppConfig.UseServerContacts || !oAppObject.User.ValidateSecurity("UseServerContacts"))
			{
				this.RebuildContactCombobox();
				this.RebuildProjOwnerCombobox();
			}

			CustomContactSearchParameters parameters = new CustomContactSearchParameters();

			parameters.AppObject = this.oAppObject;

			if (oQuote.clientinfo != null)
			{
				// MTG-6610 & 6611 & 6612
				// defaulting customer made sold-to controls requestServices application throw an error
				// added logic to only check if the control is not a default customer
				if (m_bContactUseCustomSearch && oQuote.clientinfo.ClientID == Guid.Empty && m_oCustomContactSearch.DefaultCustomerForUser(parameters))
				{
					LoadDefaultCustomer(false);

					bRecalculate = true;
				}
				else
				{
					// Server contacts mode reloads the full contact from the server copy and falls
					// back to the quote's stored client info if that load fails.
					if (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts") && oQuote.clientinfo.ClientID != Guid.Empty && !m_bContactUseCustomSearch)
					{
						this.clientInfo = new ZALDETIA.CommonLibrary.ClientsStruct();
						if (!cContacts.Load(oQuote.clientinfo.ClientID, ref this.clientInfo, true, oQuote))
						{
							this.clientInfo = oQuote.clientinfo;
						}
					}
					else
					{
						this.clientInfo = oQuote.clientinfo;
					}

					// m_IsAlreadyLoaded only becomes true when the quote data control was set up
					// in the AppObject setter; otherwise the contacts control configuration is
					// reset on every call.
					if (!m_IsAlreadyLoaded)
					{
						contactsControl1.ResetConfigurations();
					}
					contactsControl1.ProjectOwner = oQuote.ProjectOwner;

					contactsControl1.ContactsData = this.clientInfo;
					if (m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
					{
						this.SetContact(this.clientInfo);
					}
					else
					{
						// Local mode only selects the matching combo entry; fSettingText is still
						// true, so the combo handler does not run SetContact.
						foreach (CommonLibrary.NameValue.NameGUID oNameGUID in this.cboContact.Items)
						{
							if (oNameGUID.ID == this.clientInfo.ClientID)
							{
								this.cboContact.SelectedItem = oNameGUID;
							}
						}
					}
				}
			}
			else if(m_bContactUseCustomSearch && m_oCustomContactSearch.DefaultCustomerForUser(parameters) && m_oCustomContactSearch.RequestServicesAvailable(parameters))
			{
				// A quote with no client info loads the default customer only when services are
				// known to be available.
				LoadDefaultCustomer(true);
				bRecalculate = true;
			}
			else
			{
				// Otherwise the contact is blanked. With fSettingText raised, SetContact only
				// updates the display text in text modes.
				this.SetContact(new CommonLibrary.ClientsStruct());
				this.contactsControl1.ContactsData = null;
			}

			// The quote's owner is kept when it has an ID and the owner is locked, no default
			// customer was loaded, or same-as is unchecked. A freshly loaded default customer with
			// same-as checked falls through, so the owner follows that customer.
			if (oQuote.ProjectOwner != null && oQuote.ProjectOwner.ClientID != Guid.Empty && (lockContactProjOwnerSameAs || !bRecalculate || !chkProjContact.Checked))
			{
				this.m_oProjectOwner = oQuote.ProjectOwner;

				CommonLibrary.NameValue.NameGUID oNameGUID = new ZALDETIA.CommonLibrary.NameValue.NameGUID();
				oNameGUID.Name = this.m_oProjectOwner.ShipName; 
				oNameGUID.ID = this.m_oProjectOwner.ClientID;

				if(!lockContactProjOwnerSameAs)
				{
					// Unlocked users get the checkbox back from the flag stored on the owner, and
					// the owner combo is usable only when the owner is not the contact.
					this.chkProjContact.Checked = this.m_oProjectOwner.ProjSameAsContact;
					this.cboProjOwner.Enabled = !this.m_oProjectOwner.ProjSameAsContact;
				}				

				if(m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
				{
					this.SetProjectOwner(m_oProjectOwner, false);
				}
				else
				{
					this.SetProjectOwner(oNameGUID);
				}
			}
			else
			{
				if(!lockContactProjOwnerSameAs)
				{
					this.chkProjContact.Checked = false;
				}

				// After a default customer load with same-as checked, the owner comes from the
				// reloaded contact when it has a shipping name, otherwise from clientInfo itself.
				if(bRecalculate && chkProjContact.Checked && this.clientInfo != null)
				{
					ZALDETIA.CommonLibrary.ClientsStruct oLoadedClientInfo = LoadContact(this.clientInfo.ClientID, false);
					if (oLoadedClientInfo.HaveShippingName)
					{
						this.SetProjectOwner(oLoadedClientInfo, false);
					}
					else
					{
						this.SetProjectOwner(this.clientInfo, false);
					}
				}
				else
				{
					SetProjectOwner(new ZALDETIA.CommonLibrary.NameValue.NameGUID());
				}
			}

			// Extra field values are read from QuoteHeaderData/QuoteHeader/<key> under the
			// document element; a missing node leaves the text box as it was.
			if (m_lExtraFields.Count > 0 && oQuote.QuoteHeader.QuoteHeaderXML != null && oQuote.QuoteHeader.QuoteHeaderXML.Length > 0)
			{
				System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
				oDoc.LoadXml(oQuote.QuoteHeader.QuoteHeaderXML);
				foreach (TextBox curTextBox in m_lExtraFields)
				{
					XmlNode oNode = null;

					try
					{
						// A key that makes an invalid XPath expression throws; the exception is
						// swallowed, so that field is skipped.
						oNode = oDoc.DocumentElement.SelectSingleNode("QuoteHeaderData/QuoteHeader/" + curTextBox.Tag.ToString());
					}
					catch {}

					if (oNode != null)
					{
						curTextBox.Text = oNode.InnerText;
					}
				}
				oDoc = null;
			}

			SetOpportunity(oQuote.Opportunity);

			if (oAppObject.AppConfig.StoreQuoteContactInformation)
			{
				m_sCustomerContactIntegrationID = "";
				try
				{
					// If the client info or its customer contact is null the exception is
					// swallowed, so the cached integration ID stays empty.
					m_sCustomerContactIntegrationID = this.moQuote.clientinfo.CustomerContact.IntegrationID;
				}
				catch {}
			}

			// The contact person list is rebuilt from scratch, with a blank contact as its first
			// entry.
			this.cbProjContact.SelectedIndex = -1;
			cbProjContact.Items.Clear();
			cbProjContact.Items.Add(new CommonLibrary.CustomerContact());

			if (moQuote.clientinfo != null)
			{
				if (moQuote.clientinfo.ClientID != Guid.Empty)
				{
					if (oAppObject.AppConfig.StoreQuoteContactInformation)
					{
						// Stored contact persons for the client are listed, and the quote's own
						// contact is added when none of them shares the cached integration ID.
						List<CommonLibrary.CustomerContact> customerContacts = oAppObject.LocalDataAccess.GetCustomerContacts(this.moQuote.clientinfo.ClientID);
							

						bool bFoundExisting = false;
						if (!string.IsNullOrEmpty(m_sCustomerContactIntegrationID))
						{
							foreach (ZALDETIA.CommonLibrary.CustomerContact oCustomerContact in customerContacts)
							{
								if (oCustomerContact.IntegrationID == m_sCustomerContactIntegrationID)
								{
									bFoundExisting = true;
									break;
								}
							}
						}

						if (!bFoundExisting && this.moQuote.clientinfo.CustomerContact != null)
						{
							customerContacts.Add(this.moQuote.clientinfo.CustomerContact);
						}

						this.cbProjContact.Items.AddRange(customerContacts.ToArray());

						int iLoop = 0;
						bFoundExisting = false;
						// Selects the first entry whose integration ID equals the cached value;
						// the loop stops at that match.
						while (iLoop < cbProjContact.Items.Count && bFoundExisting == false)
						{
							if (((CommonLibrary.CustomerContact)this.cbProjContact.Items[iLoop]).IntegrationID == m_sCustomerContactIntegrationID)
							{
								this.cbProjContact.SelectedIndex = iLoop;
								bFoundExisting = true;
							}
							iLoop += 1;
						}

					}
					else
					{
						// Without stored contact information, the quote's own contact object is
						// assigned as the selection.
						if (this.moQuote.clientinfo.CustomerContact != null)
						{
							cbProjContact.SelectedItem = this.moQuote.clientinfo.CustomerContact;
						}
					}
				}

				// When the list holds only the blank entry and a default customer applies, the
				// custom search supplies the contact persons instead.
				if (m_bContactUseCustomSearch && cbProjContact.Items.Count < 2 && m_oCustomContactSearch.DefaultCustomerForUser(parameters) && m_oCustomContactSearch.RequestServicesAvailable(parameters))
				{
					List<CommonLibrary.CustomerContact> custContacts = new List<ZALDETIA.CommonLibrary.CustomerContact>();
					parameters = new CustomContactSearchParameters();
					parameters.Request = RequestType.GetCustomerContacts;
					parameters.Quote = oQuote;
					parameters.AppObject = this.oAppObject;
					parameters.CustomerContacts = custContacts;

					this.m_oCustomContactSearch.DoRequest(parameters);
					cbProjContact.Items.AddRange(custContacts.ToArray());
				}


			}
			
			// Companies are reloaded without applying the default, so the quote's stored company
			// can be selected next.
			this.LoadClientCompanies(oQuote.ClientID, false);

			// Re-selecting the quote's company tells custom UI that this is a default selection;
			// fSettingText stops the combo handler from repricing.
			if (oQuote.TwoStepCompanyID != Guid.Empty)
			{
				foreach (WebCommon.TwoStepCompanyData tscdCompanyData in this.comboCompany.Items)
				{
					if (tscdCompanyData.CompanyID == oQuote.TwoStepCompanyID)
					{
						this.comboCompany.SelectedItem = tscdCompanyData;
						this.RaiseEventsToCustomUICompanySelection(true);
						break;
					}
				}
			}

			//If two step user, but can NOT change the company from what is defaulted
			if (this.m_bTwoStepUser && !oAppObject.User.ValidateSecurity("CanChangeTwoStepCompanyFromDefault"))
			{
				// Two-step users without permission to change the default company cannot pick
				// another one.
				this.comboCompany.Enabled = false;
			}
			else
			{
				this.comboCompany.Enabled = oAppObject.AppConfig.ShowCompanyFieldInQuoteSoldToTab == CommonLibrary.ControlStateEnum.ControlIsVisibleAndEditable;
			}

			contactsControl1.Visible = !m_bHideContactInformation;

			if (((ZALDETIA.User.clsUser)oAppObject.User).Manufacturer)
			{
				// Manufacturer users get the notes button only when the client has at least one
				// note.
				if (this.oAppObject.RemoteDataAccessSQL.ClientNoteCount(ClientID) > 0)
				{
					butNotes.Enabled = true;
				}
				else
				{
					butNotes.Enabled = false;
				}
			}

			// Read-only quotes lock the editable fields unless the user may modify them; which
			// contact controls are locked depends on the contact mode.
			if (oQuote.ReadOnly && !oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
			{
				if(m_bQuoteDataHere)
				{
					QuoteDataControl1.Enabled = false;
				}

				textPONumber.Enabled = false;
				comboCompany.Enabled = false;
				contactsControl1.ReadOnly = true;

				if(m_bContactUseCustomSearch)
				{
					txtContact.Enabled = false;
					txtProjOwner.Enabled = false;
					chkProjContact.Enabled = false;

					btnOpportunitySearch.Enabled = false;
				}
				else if(oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts"))
				{
					txtContact.Enabled = false;
					txtProjOwner.Enabled = false;
					chkProjContact.Enabled = false;
				}
				else
				{
					cboContact.Enabled = false;
					cboProjOwner.Enabled = false;
				}
			}
			else
			{
				if(m_bQuoteDataHere)
				{
					QuoteDataControl1.Enabled = true;
				}

				if (!m_bHideContactInformation)
				{
					cboContact.Enabled = true;
				}

				textPONumber.Enabled = true;

				if (!m_bTwoStepUser || oAppObject.User.ValidateSecurity("CanChangeTwoStepCompanyFromDefault"))
				{
					comboCompany.Enabled = oAppObject.AppConfig.ShowCompanyFieldInQuoteSoldToTab == CommonLibrary.ControlStateEnum.ControlIsVisibleAndEditable;
				}
				contactsControl1.ReadOnly = false;
			}

			// Users denied client edits, and quotes whose client came from the EZOrder web
			// context, cannot change the contact whatever else enabled it.
			if (oAppObject.User.ValidateSecurity("CannotEditClientInfo") || (this.moQuote.clientinfo != null && this.moQuote.clientinfo.WebContext == CommonLibrary.WebConfiguratorContext.EZOrder))
			{
				cboContact.Enabled = false;
				contactsControl1.ReadOnly = true;
			}
			
			UpdateContactAndProjectButtons();

			#region Allow customers to disable buttons and controls

			// The final enabled states are handed to a programming point. Its changes are applied
			// only when it returns true; otherwise the snapshot is discarded.
			var updateSoldToTabExistingControlPropertiesInfo = new ProgrammingPoints.UpdateSoldToTabExistingControlPropertiesInfo(oAppObject, oQuote)
			{
				BillingAddressControlEnabled = contactsControl1.BillingControl.Enabled,
				JobInfoAddressControlEnabled = contactsControl1.JobInfoControl.Enabled,
				ShippingAddressControlEnabled = contactsControl1.ShippingControl.Enabled,
				ProjOwnerSameAsCustomerEnabled = chkProjContact.Enabled,
				CustomerSearchAndAddEnabled = btnContactSearchAndCreate.Enabled,
				CustomerViewAndEditEnabled = btnContactViewAndEdit.Enabled,
				ProjOwnerSearchAndAddEnabled = btnProjSearchAndCreate.Enabled,
				ProjOwnerViewAndEditEnabled = btnProjViewAndEdit.Enabled,
				ContactSelectionEnabled = cbProjContact.Enabled,
				OpportunitySearchEnabled = btnOpportunitySearch.Enabled,
				CustomerPONumberControlEnabled = textPONumber.Enabled,
				CompanyControlEnabled = comboCompany.Enabled,
			};

			if (m_oProgrammingPoints.UpdateSoldToTabExistingControlProperties(updateSoldToTabExistingControlPropertiesInfo))
			{
				contactsControl1.BillingControl.Enabled = updateSoldToTabExistingControlPropertiesInfo.BillingAddressControlEnabled;
				contactsControl1.JobInfoControl.Enabled = updateSoldToTabExistingControlPropertiesInfo.JobInfoAddressControlEnabled;
				contactsControl1.ShippingControl.Enabled = updateSoldToTabExistingControlPropertiesInfo.ShippingAddressControlEnabled;
				chkProjContact.Enabled = updateSoldToTabExistingControlPropertiesInfo.ProjOwnerSameAsCustomerEnabled;
				btnContactSearchAndCreate.Enabled = updateSoldToTabExistingControlPropertiesInfo.CustomerSearchAndAddEnabled;
				btnContactViewAndEdit.Enabled = updateSoldToTabExistingControlPropertiesInfo.CustomerViewAndEditEnabled;
				btnProjSearchAndCreate.Enabled = updateSoldToTabExistingControlPropertiesInfo.ProjOwnerSearchAndAddEnabled;
				btnProjViewAndEdit.Enabled = updateSoldToTabExistingControlPropertiesInfo.ProjOwnerViewAndEditEnabled;
				cbProjContact.Enabled = updateSoldToTabExistingControlPropertiesInfo.ContactSelectionEnabled;
				btnOpportunitySearch.Enabled = updateSoldToTabExistingControlPropertiesInfo.OpportunitySearchEnabled;
				textPONumber.Enabled = updateSoldToTabExistingControlPropertiesInfo.CustomerPONumberControlEnabled;
				comboCompany.Enabled = updateSoldToTabExistingControlPropertiesInfo.CompanyControlEnabled;
			}

			#endregion

			// Handlers react to user changes again from here; the custom panel event below runs
			// with the flag lowered.
			fSettingText = false;

			//Raise the event on the custom panel
			this.RaiseQuoteHeaderControl2CustomPanelEvent(this.moQuote);
		}

		private void UpdateContactAndProjectButtons()
		{
			// Nothing is adjusted before a quote has been loaded.
			if (moQuote == null)
			{
				return;
			}

			// A book date after DateTime.MinValue means the quote has been submitted.
			bool bQuoteHasBeenSubmitted = (moQuote.BookDate > DateTime.MinValue);
			bool bReadOnly = (moQuote.ReadOnly && !oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes"));
			bool bForecast = moQuote.Forecast;
			bool bHaveClient = (moQuote.clientinfo != null && moQuote.clientinfo.ClientID != Guid.Empty);
			bool bTwoStep = (m_bTwoStepUser || oAppObject.User.ValidateSecurity("CPCUser") || oAppObject.User.ValidateSecurity("CorporateAccountUser"));
			bool bHaveProjOwner = (moQuote.ProjectOwner != null && moQuote.ProjectOwner.ClientID != Guid.Empty);
			// An opportunity counts only with a non-empty ID other than "-1".
			bool bHaveOpp = ((moQuote.Opportunity != null) && (!string.IsNullOrEmpty(moQuote.Opportunity.ID)) && (moQuote.Opportunity.ID != "-1"));
			bool noContactChanges = oAppObject.User.ValidateSecurity("CustomersReadOnly");
			bool bProjContactCheckboxChecked = chkProjContact.Checked;

			if (m_bContactUseCustomSearch)
			{
				// Buttons read "Edit" only when the user may change customers and the quote is
				// neither read-only nor submitted; otherwise "View".
				btnContactViewAndEdit.Text = (!noContactChanges && !bReadOnly && !bQuoteHasBeenSubmitted) ? "Edit" : "View";
				btnProjViewAndEdit.Text = (!noContactChanges && !bReadOnly && !bQuoteHasBeenSubmitted) ? "Edit" : "View";

				// Searching for a new contact is blocked on forecast quotes tied to an
				// opportunity; owner search is also blocked while the owner is the contact.
				// Example: a forecast quote with opportunity "42" disables search but keeps view
				// enabled when a client is set.
				btnContactSearchAndCreate.Enabled = !bReadOnly && !noContactChanges && !bQuoteHasBeenSubmitted && !(bHaveOpp && bForecast) && !bTwoStep;
				btnProjSearchAndCreate.Enabled = !bReadOnly && !noContactChanges && !bQuoteHasBeenSubmitted && !bTwoStep && !bProjContactCheckboxChecked;

				btnContactViewAndEdit.Enabled = (bHaveClient) && !bTwoStep;
				btnProjViewAndEdit.Enabled = (bHaveProjOwner) && !bTwoStep && !bProjContactCheckboxChecked;
			}
			else if (!m_bContactUseCustomSearch)
			{
				// Server contacts mode only disables the buttons for read-only quotes; it never
				// enables them here.
				if (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts"))
				{
					if (bReadOnly)
					{
						btnContactViewAndEdit.Enabled = false;
						btnContactSearchAndCreate.Enabled = false;
						btnProjViewAndEdit.Enabled = false;
						btnProjSearchAndCreate.Enabled = false;
					}
				}
				else if (oAppObject.User.ValidateSecurity("CentralizedContacts") && HaveCentralizedContactsSettings())
				{
					// Centralized contacts mode shows a single "Search" button at the view and
					// edit button's horizontal position.
					btnContactSearchAndCreate.Visible = true;
					btnContactSearchAndCreate.Text = "Search";
					btnContactViewAndEdit.Visible = false;
					btnContactSearchAndCreate.Location = new System.Drawing.Point(btnContactViewAndEdit.Location.X, btnContactSearchAndCreate.Location.Y);
				}
				else
				{
					btnContactSearchAndCreate.Visible = false;
					btnContactViewAndEdit.Visible = false;
				}
			}

			// Job info fields re-evaluate their enabled state after every button update.
			this.contactsControl1.JobInfoControl.EvaluateFieldsEnabled();
		}

		private void LoadDefaultCustomer(bool KnownThatServicesAreAvailable)
		{
			// Contact data is cleared first, so a failed default lookup leaves an empty contact
			// behind.
			this.contactsControl1.ContactsData = null;

			List<CommonLibrary.CustomerContact> lContacts = new List<ZALDETIA.CommonLibrary.CustomerContact>();
			ZALDETIA.CommonLibrary.ClientsStruct oClient = null;
			CustomContactSearchParameters parameters = new CustomContactSearchParameters();
			parameters.Request = RequestType.GetCustomerContacts;
			parameters.Quote = this.moQuote;
			parameters.AppObject = this.oAppObject;
			parameters.CustomerContacts = lContacts;

			// The service check is skipped when the caller already knows the services are
			// available.
			if (KnownThatServicesAreAvailable || m_oCustomContactSearch.RequestServicesAvailable(parameters))
			{
				oClient = m_oCustomContactSearch.DoRequest(parameters);
			}

			if (oClient == null || oClient.ClientID == Guid.Empty)
			{
				// When the search returns no client but names a restricted customer ID, the client
				// is looked up locally by that integration ID for this user.
				if (!string.IsNullOrEmpty(parameters.RestrictedCustomerID))
				{
					oClient = new CommonLibrary.ClientsStruct();

					this.oAppObject.LocalDataAccess.GetClientInfoFromIntegrationID(ref oClient, parameters.RestrictedCustomerID, this.oAppObject.User.UserID, null);
				}
			}

			if (oClient != null && oClient.ClientID != Guid.Empty)
			{
				CommonLibrary.CustomerContact oPrevContact = this.moQuote.clientinfo != null ? this.moQuote.clientinfo.CustomerContact : null;
				
				// fSettingText is lowered so SetContact fully applies the default customer even
				// when called from UpdateQuoteHeader, then restored for the rest of that load.
				bool fSettingTextPrevious = fSettingText;
				fSettingText = false;
				SetContact(oClient);
				// CustomerSet subscribers are told that this is a default customer.
				CallCustomerSet(oClient, true);
				fSettingText = fSettingTextPrevious;
				SetOpportunity(null);

				// Contact persons are re-listed and the one selected before the change is
				// re-selected by integration ID.
				PopulateCustomerContacts(lContacts, oPrevContact);
			}
			else
			{
				this.SetContact(new CommonLibrary.ClientsStruct());
				this.contactsControl1.ContactsData = null;
			}

			
		}

		public System.Guid ClientID
		{
			get
			{
				// With quote data hosted on this tab its control is the source of the client ID;
				// otherwise the quote is.
				if(m_bQuoteDataHere)
				{
					return this.QuoteDataCustomInterface.ClientID;
				}

				return this.moQuote.ClientID;
			}
		}

		public ContactsControl ContactsControl
		{
			get { return contactsControl1; }
		}

		private void LoadClientCompanies(System.Guid ClientID, bool setDefaultCompany)
		{
			this.comboCompany.Items.Clear();

			WebCommon.TwoStepCompanyDataList oCompanyList = new WebCommon.TwoStepCompanyDataList();

			// Two-step users under managed company assignment see only their assigned companies
			// for this client, or just the quote's current company if none are assigned.
			if (oAppObject.AppConfig.ManageUsersToTwoStepCompanies && m_bTwoStepUser)
			{
				CommonLibrary.UserToTwoStepCompanyList oUserToTwoStepCompanies =
					oDataAccess.GetTwoStepCompaniesForUser(oAppObject.User.UserID, ClientID);

				if (oUserToTwoStepCompanies != null && oUserToTwoStepCompanies.Count > 0)
				{
					foreach (CommonLibrary.UserToTwoStepCompany oTwoStepCompany in oUserToTwoStepCompanies)
					{
						oCompanyList.Add(oDataAccess.GetCompany(oTwoStepCompany.TwoStepCompanyID));
					}
				}
				else if (Quote.TwoStepCompanyID != Guid.Empty)
				{
					oCompanyList.Add(oDataAccess.GetCompany(Quote.TwoStepCompanyID));
				}
			}
			else
			{
				// Other users see every company of the client.
				oCompanyList = oDataAccess.GetCompanyList(ClientID);
			}

			Guid defaultTwoStepCompanyID = oDataAccess.GetDefaultTwoStepCompanyID(oAppObject.User.UserID, m_bTwoStepUser, ClientID);

			WebCommon.TwoStepCompanyData tscdNoSelection = new WebCommon.TwoStepCompanyData();

			tscdNoSelection.ClientID = System.Guid.Empty;
			tscdNoSelection.CompanyName = "";

			// The blank entry at index 0 stands for no company.
			this.comboCompany.Items.Add(tscdNoSelection);

			int defaultIndex = 0;

			foreach (WebCommon.TwoStepCompanyData tscdCompany in oCompanyList)
			{
				this.comboCompany.Items.Add(tscdCompany);

				if (tscdCompany.CompanyID == defaultTwoStepCompanyID)
				{
					// Records the combo position of the default company. Example: blank, A, B with
					// B as default gives index 2.
					defaultIndex = (this.comboCompany.Items.Count - 1);
				}
			}

			if (setDefaultCompany)
			{
				this.comboCompany.SelectedIndex = defaultIndex;
			}

			// A default found in the list locks the combo for users who may not change the default
			// company.
			if (defaultIndex != 0 && oAppObject.User.ValidateSecurity("CanChangeTwoStepCompanyFromDefault") == false)
			{
				this.comboCompany.Enabled = false;
			}
		}

		public void AcquireDirtyData()
		{
			// Quotes that started as purchase orders are left untouched.
			if (moQuote.StartedAsPO)
			{
				return;
			}

			if(m_bQuoteDataHere)
			{
				// A quote whose name was overridden keeps that name; project name and quote type
				// are still taken from the quote data control.
				if(!moQuote.KeepOverriddenQuoteName)
				{
					moQuote.QuotationName = QuoteDataCustomInterface.QuoteName;
				}
				moQuote.ProjectName = QuoteDataCustomInterface.ProjectName;
				moQuote.QuoteType = QuoteDataCustomInterface.QuoteType;
			}

			// The contacts control's data becomes both the working copy and the quote's client
			// info.
			this.clientInfo = contactsControl1.ContactsData;

			moQuote.clientinfo = clientInfo;

			if(oAppObject.AppConfig.UseProjectOwnerJobInfo)
			{
				// With project owner job info configured, the job info control saves into
				// m_oProjectOwner before the owner goes onto the quote.
				contactsControl1.JobInfoControl.SaveData(ref m_oProjectOwner);
			}
			moQuote.ProjectOwner = this.m_oProjectOwner;
			// Team member is always taken from the quote data interface, whether or not it is
			// hosted on this tab.
			moQuote.TeamMember = QuoteDataCustomInterface.TeamMember;

			if (m_lExtraFields.Count > 0)
			{
				XmlDocument oDoc = new XmlDocument();
				oDoc.LoadXml(moQuote.QuoteHeader.QuoteHeaderXML);
				XmlNode oQHDataParent = oDoc.DocumentElement.SelectSingleNode("QuoteHeaderData");
				XmlNode oOldQHDataParent = oQHDataParent;
				XmlNode oQHDataParentNode = oDoc.DocumentElement.SelectSingleNode("QuoteHeaderData/QuoteHeader");
				XmlNode oOldQHDataParentNode = oQHDataParentNode;
				foreach (TextBox curTextBox in m_lExtraFields)
				{
					// Each extra field is appended under QuoteHeaderData/QuoteHeader, which must
					// already exist in the header XML. Nodes from earlier saves with the same
					// name are replaced.
					for (int i = oQHDataParentNode.ChildNodes.Count - 1; i >= 0; i--)
					{
						// Nodes named after the field key are removed from the end first, so
						// removing one does not shift the indexes still to be checked.
						if (oQHDataParentNode.ChildNodes[i].Name == curTextBox.Tag.ToString())
						{
							oQHDataParentNode.RemoveChild(oQHDataParentNode.ChildNodes[i]);
						}
					}
					XmlNode oExtra = oDoc.CreateNode(XmlNodeType.Element, curTextBox.Tag.ToString(), "");
					oExtra.InnerText = curTextBox.Text;
					// The new node is added after the last existing child, so extra fields end up
					// in the order the text boxes were created.
					oQHDataParentNode.InsertAfter(oExtra, oQHDataParentNode.LastChild);
				}
				oQHDataParent.ReplaceChild(oQHDataParentNode, oOldQHDataParentNode);
				oDoc.DocumentElement.ReplaceChild(oQHDataParent, oOldQHDataParent);
				// The edited document replaces the stored header XML as a whole string.
				moQuote.QuoteHeader.QuoteHeaderXML = oDoc.OuterXml;
			}

			//Custom Assembly subscribes to this event so the custom UI can
			//update the quote data fields belonging to it
			if (this.m_oRegionWrapper != null && this.m_oRegionWrapper.RegionEventAggregator != null && this.m_oRegionWrapper.RegionEventAggregator.GetEvent<CustomUI.CustomAcquireDirtyDataEvent>().HasSubscribers)
			{
				// Custom assemblies get a chance to write their own fields before the PO number is
				// copied.
				CustomUI.CustomAcquireDirtyDataEventParameters quoteHeaderParams = new CustomUI.CustomAcquireDirtyDataEventParameters();
				quoteHeaderParams.Quote = this.moQuote;
				this.m_oRegionWrapper.RegionEventAggregator.GetEvent<CustomUI.CustomAcquireDirtyDataEvent>().Publish(quoteHeaderParams);
			}

			// The PO number is copied last, straight from the text box.
			moQuote.DealerPONumber = textPONumber.Text;
		}

		public void Initialize(WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
		{
			contactsControl1.ProgrammingPoints = programmingPoints;
			// The programming points must be stored before LoadCustomControls, which asks them for
			// the custom UI framework.
			m_oProgrammingPoints = programmingPoints;

			LoadCustomControls();


			ProgrammingPoints.AfterInitializeQuoteHeaderControl2Parameters afterInitializeQuoteHeaderControl2Parameters =
				new ProgrammingPoints.AfterInitializeQuoteHeaderControl2Parameters();

			afterInitializeQuoteHeaderControl2Parameters.QuoteHeaderControl2 = this;
			afterInitializeQuoteHeaderControl2Parameters.AppObject = this.oAppObject;

			// The after-initialize programming point receives this control and the application
			// object; oAppObject is null if AppObject has not been set yet.
			this.m_oProgrammingPoints.AfterInitializeQuoteHeaderControl2(afterInitializeQuoteHeaderControl2Parameters);
		}

		public ProgrammingPoints.OnCalculateSetupCharges CalculateSetupCharges
		{
			// Passes the setup charge callback through to the contacts control.
			set { contactsControl1.CalculateSetupCharges = value; }
		}

		public ProgrammingPoints.OnRefreshSetupCharges RefreshSetupCharges
		{
			set { contactsControl1.RefreshSetupCharges = value; }
		}

		#region Data

		public Contacts.clsContacts Contacts
		{
			// Supplies the object whose data access fills the local contact combos and which loads
			// contacts in server mode.
			set { cContacts = value; }
		}

		private System.Windows.Forms.Label lblCompany;
		private System.Windows.Forms.Button butNotes;
		private Contacts.ContactsControl contactsControl1;
		private System.Windows.Forms.Label lblPONumber;
		private System.Windows.Forms.Panel panelQuoteData;
		/// <summary>
		/// Interface view of QuoteDataControl1; both references are replaced together when a custom
		/// quote data control is created.
		/// </summary>
		private QuoteDataControl.IQuoteDataControl QuoteDataCustomInterface;
		/// <summary>
		/// Working copy of the current contact shared by SetContact, the project owner code and the
		/// contact person combo.
		/// </summary>
		private ZALDETIA.CommonLibrary.ClientsStruct clientInfo;
		private System.Windows.Forms.Panel panelSoldToData;
		private System.Windows.Forms.Button btnContactSearchAndCreate;
		private System.Windows.Forms.Button btnContactViewAndEdit;
		private System.Windows.Forms.Button btnProjViewAndEdit;
		private System.Windows.Forms.Button btnProjSearchAndCreate;
		private System.Windows.Forms.Label lblProjOwner;
		private System.Windows.Forms.CheckBox chkProjContact;
		private System.Windows.Forms.ComboBox cboContact;
		private System.Windows.Forms.ComboBox cboProjOwner;
		private System.Windows.Forms.Panel PanelClientNotes;
		private System.Windows.Forms.Panel panelContact;
		private System.Windows.Forms.Panel panelContactControl;
		private System.Windows.Forms.Panel panelProjectOwner;
		private System.Windows.Forms.Panel panelPONumber;
		private System.Windows.Forms.Panel panelCompany;
		private System.Windows.Forms.Panel panelExtraControls;
		private System.Windows.Forms.Panel panelProjectContact;
		private System.Windows.Forms.Label lblProjectContact;
		private System.Windows.Forms.Panel panelOpportunity;
		private System.Windows.Forms.Button btnOpportunitySearch;
		private System.Windows.Forms.TextBox txtOpportunity;
		private System.Windows.Forms.Label lblOpportunity;
		private System.Windows.Forms.ComboBox cbProjContact;
		private System.Windows.Forms.UserControl QuoteDataControl1;
        private System.Windows.Forms.Panel PanelIntegrationID;
		private System.Windows.Forms.Label lblIntegrationIDValue;
		private System.Windows.Forms.Label lblIntegrationID;
		private System.Windows.Forms.Panel pnlOpportunityID;
		private System.Windows.Forms.TextBox txtOpportunityID;
		private System.Windows.Forms.Label lblOpportunityID;

		private ComboBox comboCompany;
        private TextBox textPONumber;
		/// <summary>
		/// Filled by CustomValidate from the custom validate event and read by ValidateSave.
		/// </summary>
		private ZALDETIA.CommonLibrary.QuoteHeaderErrorList m_alCustomQuoteHeaderErrors = null;
		private System.Windows.Forms.TextBox txtContact;
		private System.Windows.Forms.TextBox txtProjOwner;
		/// <summary>
		/// Region that hosts the custom contact data module; it also carries the dirty, validate
		/// and pricing events.
		/// </summary>
		private ZALDETIA.CustomUIFramework.Regions.IRegionWrapper m_oRegionWrapper = null;
		private Panel panelCustomerContact;
		private Panel panelCustomRegion;
		private ZALDETIA.CustomUIFramework.Regions.IRegionWrapper m_oCustomRegionPanelWrapper = null;

		private System.ComponentModel.Container components = null;
		#endregion

		/// <summary>
		/// Designer layout: creates the child panels and fields, applies their resources and hooks
		/// the click, change and drag handlers used in this class.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteHeaderControl2));
			this.lblContact = new System.Windows.Forms.Label();
			this.comboCompany = new System.Windows.Forms.ComboBox();
			this.lblCompany = new System.Windows.Forms.Label();
			this.butNotes = new System.Windows.Forms.Button();
			this.lblPONumber = new System.Windows.Forms.Label();
			this.textPONumber = new System.Windows.Forms.TextBox();
			this.panelQuoteData = new System.Windows.Forms.Panel();
			this.QuoteDataControl1 = new ZALDETIA.QuoteDataControl.QuoteDataControl();
			this.panelSoldToData = new System.Windows.Forms.Panel();
			this.panelExtraControls = new System.Windows.Forms.Panel();
			this.panelCompany = new System.Windows.Forms.Panel();
			this.panelPONumber = new System.Windows.Forms.Panel();
			this.pnlOpportunityID = new System.Windows.Forms.Panel();
			this.txtOpportunityID = new System.Windows.Forms.TextBox();
			this.lblOpportunityID = new System.Windows.Forms.Label();
			this.panelOpportunity = new System.Windows.Forms.Panel();
			this.btnOpportunitySearch = new System.Windows.Forms.Button();
			this.txtOpportunity = new System.Windows.Forms.TextBox();
			this.lblOpportunity = new System.Windows.Forms.Label();
			this.panelProjectContact = new System.Windows.Forms.Panel();
			this.cbProjContact = new System.Windows.Forms.ComboBox();
			this.lblProjectContact = new System.Windows.Forms.Label();
			this.panelProjectOwner = new System.Windows.Forms.Panel();
			this.lblProjOwner = new System.Windows.Forms.Label();
			this.btnProjSearchAndCreate = new System.Windows.Forms.Button();
			this.btnProjViewAndEdit = new System.Windows.Forms.Button();
			this.cboProjOwner = new System.Windows.Forms.ComboBox();
			this.chkProjContact = new System.Windows.Forms.CheckBox();
			this.txtProjOwner = new System.Windows.Forms.TextBox();
			this.panelContact = new System.Windows.Forms.Panel();
			this.btnContactSearchAndCreate = new System.Windows.Forms.Button();
			this.btnContactViewAndEdit = new System.Windows.Forms.Button();
			this.cboContact = new System.Windows.Forms.ComboBox();
			this.txtContact = new System.Windows.Forms.TextBox();
			this.PanelClientNotes = new System.Windows.Forms.Panel();
			this.panelContactControl = new System.Windows.Forms.Panel();
			this.contactsControl1 = new ZALDETIA.Contacts.ContactsControl();
			this.PanelIntegrationID = new System.Windows.Forms.Panel();
			this.lblIntegrationIDValue = new System.Windows.Forms.Label();
			this.lblIntegrationID = new System.Windows.Forms.Label();
			this.panelCustomerContact = new System.Windows.Forms.Panel();
			this.panelCustomRegion = new System.Windows.Forms.Panel();
			this.panelQuoteData.SuspendLayout();
			this.panelSoldToData.SuspendLayout();
			this.panelCompany.SuspendLayout();
			this.panelPONumber.SuspendLayout();
			this.pnlOpportunityID.SuspendLayout();
			this.panelOpportunity.SuspendLayout();
			this.panelProjectContact.SuspendLayout();
			this.panelProjectOwner.SuspendLayout();
			this.panelContact.SuspendLayout();
			this.PanelClientNotes.SuspendLayout();
			this.panelContactControl.SuspendLayout();
			this.PanelIntegrationID.SuspendLayout();
			this.SuspendLayout();
			// 
			// lblContact
			// 
			resources.ApplyResources(this.lblContact, "lblContact");
			this.lblContact.Name = "lblContact";
			// 
			// comboCompany
			// 
			this.comboCompany.AllowDrop = true;
			resources.ApplyResources(this.comboCompany, "comboCompany");
			this.comboCompany.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboCompany.DropDownWidth = 240;
			this.comboCompany.Name = "comboCompany";
			this.comboCompany.SelectedIndexChanged += new System.EventHandler(this.comboCompany_SelectedIndexChanged);
			// 
			// lblCompany
			// 
			resources.ApplyResources(this.lblCompany, "lblCompany");
			this.lblCompany.Name = "lblCompany";
			// 
			// butNotes
			// 
			resources.ApplyResources(this.butNotes, "butNotes");
			this.butNotes.Name = "butNotes";
			this.butNotes.Click += new System.EventHandler(this.butNotes_Click);
			// 
			// lblPONumber
			// 
			resources.ApplyResources(this.lblPONumber, "lblPONumber");
			this.lblPONumber.Name = "lblPONumber";
			// 
			// textPONumber
			// 
			resources.ApplyResources(this.textPONumber, "textPONumber");
			this.textPONumber.Name = "textPONumber";
			this.textPONumber.TextChanged += new System.EventHandler(this.textPONumber_TextChanged);
			// 
			// panelQuoteData
			// 
			this.panelQuoteData.Controls.Add(this.QuoteDataControl1);
			resources.ApplyResources(this.panelQuoteData, "panelQuoteData");
			this.panelQuoteData.Name = "panelQuoteData";
			// 
			// QuoteDataControl1
			// 
			resources.ApplyResources(this.QuoteDataControl1, "QuoteDataControl1");
			this.QuoteDataControl1.BackColor = System.Drawing.SystemColors.Control;
			this.QuoteDataControl1.Name = "QuoteDataControl1";
			// 
			// panelSoldToData
			// 
			resources.ApplyResources(this.panelSoldToData, "panelSoldToData");
			this.panelSoldToData.Controls.Add(this.panelExtraControls);
			this.panelSoldToData.Controls.Add(this.panelCompany);
			this.panelSoldToData.Controls.Add(this.panelPONumber);
			this.panelSoldToData.Controls.Add(this.pnlOpportunityID);
			this.panelSoldToData.Controls.Add(this.panelOpportunity);
			this.panelSoldToData.Controls.Add(this.panelProjectContact);
			this.panelSoldToData.Controls.Add(this.panelProjectOwner);
			this.panelSoldToData.Controls.Add(this.panelContact);
			this.panelSoldToData.Name = "panelSoldToData";
			this.panelSoldToData.Resize += new System.EventHandler(this.panelSoldToData_Resize);
			// 
			// panelExtraControls
			// 
			resources.ApplyResources(this.panelExtraControls, "panelExtraControls");
			this.panelExtraControls.Name = "panelExtraControls";
			// 
			// panelCompany
			// 
			this.panelCompany.Controls.Add(this.comboCompany);
			this.panelCompany.Controls.Add(this.lblCompany);
			resources.ApplyResources(this.panelCompany, "panelCompany");
			this.panelCompany.Name = "panelCompany";
			// 
			// panelPONumber
			// 
			this.panelPONumber.Controls.Add(this.textPONumber);
			this.panelPONumber.Controls.Add(this.lblPONumber);
			resources.ApplyResources(this.panelPONumber, "panelPONumber");
			this.panelPONumber.Name = "panelPONumber";
			// 
			// pnlOpportunityID
			// 
			this.pnlOpportunityID.Controls.Add(this.txtOpportunityID);
			this.pnlOpportunityID.Controls.Add(this.lblOpportunityID);
			resources.ApplyResources(this.pnlOpportunityID, "pnlOpportunityID");
			this.pnlOpportunityID.Name = "pnlOpportunityID";
			// 
			// txtOpportunityID
			// 
			resources.ApplyResources(this.txtOpportunityID, "txtOpportunityID");
			this.txtOpportunityID.Name = "txtOpportunityID";
			this.txtOpportunityID.ReadOnly = true;
			// 
			// lblOpportunityID
			// 
			resources.ApplyResources(this.lblOpportunityID, "lblOpportunityID");
			this.lblOpportunityID.Name = "lblOpportunityID";
			// 
			// panelOpportunity
			// 
			this.panelOpportunity.Controls.Add(this.btnOpportunitySearch);
			this.panelOpportunity.Controls.Add(this.txtOpportunity);
			this.panelOpportunity.Controls.Add(this.lblOpportunity);
			resources.ApplyResources(this.panelOpportunity, "panelOpportunity");
			this.panelOpportunity.Name = "panelOpportunity";
			// 
			// btnOpportunitySearch
			// 
			resources.ApplyResources(this.btnOpportunitySearch, "btnOpportunitySearch");
			this.btnOpportunitySearch.Name = "btnOpportunitySearch";
			this.btnOpportunitySearch.UseVisualStyleBackColor = true;
			this.btnOpportunitySearch.Click += new System.EventHandler(this.butOpportunitySearch_Click);
			// 
			// txtOpportunity
			// 
			resources.ApplyResources(this.txtOpportunity, "txtOpportunity");
			this.txtOpportunity.Name = "txtOpportunity";
			// 
			// lblOpportunity
			// 
			resources.ApplyResources(this.lblOpportunity, "lblOpportunity");
			this.lblOpportunity.Name = "lblOpportunity";
			// 
			// panelProjectContact
			// 
			this.panelProjectContact.Controls.Add(this.cbProjContact);
			this.panelProjectContact.Controls.Add(this.lblProjectContact);
			resources.ApplyResources(this.panelProjectContact, "panelProjectContact");
			this.panelProjectContact.Name = "panelProjectContact";
			// 
			// cbProjContact
			// 
			resources.ApplyResources(this.cbProjContact, "cbProjContact");
			this.cbProjContact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbProjContact.FormattingEnabled = true;
			this.cbProjContact.Name = "cbProjContact";
			this.cbProjContact.SelectedIndexChanged += new System.EventHandler(this.cbProjContact_SelectedIndexChanged);
			// 
			// lblProjectContact
			// 
			resources.ApplyResources(this.lblProjectContact, "lblProjectContact");
			this.lblProjectContact.Name = "lblProjectContact";
			// 
			// panelProjectOwner
			// 
			this.panelProjectOwner.Controls.Add(this.lblProjOwner);
			this.panelProjectOwner.Controls.Add(this.btnProjSearchAndCreate);
			this.panelProjectOwner.Controls.Add(this.btnProjViewAndEdit);
			this.panelProjectOwner.Controls.Add(this.cboProjOwner);
			this.panelProjectOwner.Controls.Add(this.chkProjContact);
			this.panelProjectOwner.Controls.Add(this.txtProjOwner);
			resources.ApplyResources(this.panelProjectOwner, "panelProjectOwner");
			this.panelProjectOwner.Name = "panelProjectOwner";
			// 
			// lblProjOwner
			// 
			resources.ApplyResources(this.lblProjOwner, "lblProjOwner");
			this.lblProjOwner.Name = "lblProjOwner";
			// 
			// btnProjSearchAndCreate
			// 
			resources.ApplyResources(this.btnProjSearchAndCreate, "btnProjSearchAndCreate");
			this.btnProjSearchAndCreate.Name = "btnProjSearchAndCreate";
			this.btnProjSearchAndCreate.UseVisualStyleBackColor = true;
			this.btnProjSearchAndCreate.Click += new System.EventHandler(this.butProjSearchAndCreate_Click);
			// 
			// btnProjViewAndEdit
			// 
			resources.ApplyResources(this.btnProjViewAndEdit, "btnProjViewAndEdit");
			this.btnProjViewAndEdit.Name = "btnProjViewAndEdit";
			this.btnProjViewAndEdit.UseVisualStyleBackColor = true;
			this.btnProjViewAndEdit.Click += new System.EventHandler(this.butProjEditAndView_Click);
			// 
			// cboProjOwner
			// 
			resources.ApplyResources(this.cboProjOwner, "cboProjOwner");
			this.cboProjOwner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboProjOwner.FormattingEnabled = true;
			this.cboProjOwner.Name = "cboProjOwner";
			this.cboProjOwner.SelectedIndexChanged += new System.EventHandler(this.comboBoxProjOwner_SelectedIndexChanged);
			// 
			// chkProjContact
			// 
			resources.ApplyResources(this.chkProjContact, "chkProjContact");
			this.chkProjContact.Name = "chkProjContact";
			this.chkProjContact.UseVisualStyleBackColor = true;
			this.chkProjContact.CheckedChanged += new System.EventHandler(this.chkProjContact_CheckedChanged);
			// 
			// txtProjOwner
			// 
			resources.ApplyResources(this.txtProjOwner, "txtProjOwner");
			this.txtProjOwner.Name = "txtProjOwner";
			// 
			// panelContact
			// 
			resources.ApplyResources(this.panelContact, "panelContact");
			this.panelContact.Controls.Add(this.btnContactSearchAndCreate);
			this.panelContact.Controls.Add(this.btnContactViewAndEdit);
			this.panelContact.Controls.Add(this.cboContact);
			this.panelContact.Controls.Add(this.txtContact);
			this.panelContact.Controls.Add(this.lblContact);
			this.panelContact.Name = "panelContact";
			// 
			// btnContactSearchAndCreate
			// 
			resources.ApplyResources(this.btnContactSearchAndCreate, "btnContactSearchAndCreate");
			this.btnContactSearchAndCreate.Name = "btnContactSearchAndCreate";
			this.btnContactSearchAndCreate.UseVisualStyleBackColor = true;
			this.btnContactSearchAndCreate.Click += new System.EventHandler(this.butContactSearchAndCreate_Click);
			// 
			// btnContactViewAndEdit
			// 
			resources.ApplyResources(this.btnContactViewAndEdit, "btnContactViewAndEdit");
			this.btnContactViewAndEdit.Name = "btnContactViewAndEdit";
			this.btnContactViewAndEdit.UseVisualStyleBackColor = true;
			this.btnContactViewAndEdit.Click += new System.EventHandler(this.butContactViewAndEdit_Click);
			// 
			// cboContact
			// 
			this.cboContact.AllowDrop = true;
			resources.ApplyResources(this.cboContact, "cboContact");
			this.cboContact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboContact.FormattingEnabled = true;
			this.cboContact.Name = "cboContact";
			this.cboContact.SelectedIndexChanged += new System.EventHandler(this.ComboBoxContact_SelectedIndexChanged);
			this.cboContact.SelectionChangeCommitted += new System.EventHandler(this.cboContact_SelectionChangeCommitted);
			this.cboContact.DragDrop += new System.Windows.Forms.DragEventHandler(this.ComboBoxContact_DragDrop);
			this.cboContact.DragEnter += new System.Windows.Forms.DragEventHandler(this.ComboBoxContact_DragEnterOver);
			this.cboContact.DragOver += new System.Windows.Forms.DragEventHandler(this.ComboBoxContact_DragEnterOver);
			// 
			// txtContact
			// 
			resources.ApplyResources(this.txtContact, "txtContact");
			this.txtContact.Name = "txtContact";
			// 
			// PanelClientNotes
			// 
			this.PanelClientNotes.Controls.Add(this.butNotes);
			resources.ApplyResources(this.PanelClientNotes, "PanelClientNotes");
			this.PanelClientNotes.Name = "PanelClientNotes";
			// 
			// panelContactControl
			// 
			resources.ApplyResources(this.panelContactControl, "panelContactControl");
			this.panelContactControl.Controls.Add(this.contactsControl1);
			this.panelContactControl.Controls.Add(this.PanelClientNotes);
			this.panelContactControl.Controls.Add(this.PanelIntegrationID);
			this.panelContactControl.Name = "panelContactControl";
			// 
			// contactsControl1
			// 
			this.contactsControl1.AllowDrop = true;
			resources.ApplyResources(this.contactsControl1, "contactsControl1");
			this.contactsControl1.BillingVisible = true;
			this.contactsControl1.ClientsVisible = false;
			this.contactsControl1.CommentVisible = true;
			this.contactsControl1.ContactAdded = false;
			this.contactsControl1.GeneralVisible = true;
			this.contactsControl1.JobInfoVisible = true;
			this.contactsControl1.Name = "contactsControl1";
			this.contactsControl1.NewQuoteWorkflowMode = false;
			this.contactsControl1.PreferencesVisible = false;
			this.contactsControl1.ReadOnly = false;
			this.contactsControl1.ShippingVisible = true;
			this.contactsControl1.FENMEROLocation = ZALDETIA.Contacts.ContactsControl.ControlLocation.HeaderOnSalesCategory;
			this.contactsControl1.DragDrop += new System.Windows.Forms.DragEventHandler(this.ComboBoxContact_DragDrop);
			this.contactsControl1.DragEnter += new System.Windows.Forms.DragEventHandler(this.ComboBoxContact_DragEnterOver);
			this.contactsControl1.DragOver += new System.Windows.Forms.DragEventHandler(this.ComboBoxContact_DragEnterOver);
			// 
			// PanelIntegrationID
			// 
			this.PanelIntegrationID.Controls.Add(this.lblIntegrationIDValue);
			this.PanelIntegrationID.Controls.Add(this.lblIntegrationID);
			resources.ApplyResources(this.PanelIntegrationID, "PanelIntegrationID");
			this.PanelIntegrationID.Name = "PanelIntegrationID";
			// 
			// lblIntegrationIDValue
			// 
			resources.ApplyResources(this.lblIntegrationIDValue, "lblIntegrationIDValue");
			this.lblIntegrationIDValue.Name = "lblIntegrationIDValue";
			// 
			// lblIntegrationID
			// 
			resources.ApplyResources(this.lblIntegrationID, "lblIntegrationID");
			this.lblIntegrationID.Name = "lblIntegrationID";
			// 
			// panelCustomerContact
			// 
			resources.ApplyResources(this.panelCustomerContact, "panelCustomerContact");
			this.panelCustomerContact.Name = "panelCustomerContact";
			// 
			// panelCustomRegion
			// 
			resources.ApplyResources(this.panelCustomRegion, "panelCustomRegion");
			this.panelCustomRegion.Name = "panelCustomRegion";
			// 
			// QuoteHeaderControl2
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panelCustomerContact);
			this.Controls.Add(this.panelContactControl);
			this.Controls.Add(this.panelCustomRegion);
			this.Controls.Add(this.panelSoldToData);
			this.Controls.Add(this.panelQuoteData);
			this.Name = "QuoteHeaderControl2";
			this.panelQuoteData.ResumeLayout(false);
			this.panelSoldToData.ResumeLayout(false);
			this.panelSoldToData.PerformLayout();
			this.panelCompany.ResumeLayout(false);
			this.panelPONumber.ResumeLayout(false);
			this.panelPONumber.PerformLayout();
			this.pnlOpportunityID.ResumeLayout(false);
			this.pnlOpportunityID.PerformLayout();
			this.panelOpportunity.ResumeLayout(false);
			this.panelOpportunity.PerformLayout();
			this.panelProjectContact.ResumeLayout(false);
			this.panelProjectOwner.ResumeLayout(false);
			this.panelProjectOwner.PerformLayout();
			this.panelContact.ResumeLayout(false);
			this.panelContact.PerformLayout();
			this.PanelClientNotes.ResumeLayout(false);
			this.panelContactControl.ResumeLayout(false);
			this.PanelIntegrationID.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();

		}

		private void InitQuoteDataControl()
		{
			// A custom control is created only when an assembly is configured and the class name
			// is non-empty.
			if (m_bQuoteDataHere && oAppObject.AppConfig.SoldToTabCustomControlAssembly != null &&
				oAppObject.AppConfig.SoldToTabCustomControlClass.Length > 0)
			{
				if (this.QuoteDataControl1 != null)
				{
					// The designer control is disposed before the replacement is created.
					this.QuoteDataControl1.Dispose();
					this.QuoteDataControl1 = null;
					this.QuoteDataCustomInterface = null;
				}
				QuoteDataControl1 = this.CreateQuoteDataCustomControl();
				QuoteDataCustomInterface = (QuoteDataControl.IQuoteDataControl)QuoteDataControl1;
				this.SuspendLayout();
				QuoteDataControl1.Dock = System.Windows.Forms.DockStyle.Fill;
				QuoteDataControl1.Location = panelQuoteData.Location;
				QuoteDataControl1.Name = "QuoteDataControl1";
				// The panel is sized to the new control's height plus 50 pixels, and the control
				// is then given the panel's size.
				this.panelQuoteData.Size = new System.Drawing.Size(this.panelQuoteData.Width, QuoteDataControl1.Height + 50);
				QuoteDataControl1.Size = this.panelQuoteData.Size;
				QuoteDataControl1.TabIndex = 1;
				this.ResumeLayout(true);
				panelQuoteData.Controls.Add(QuoteDataControl1);
			}

			if (oAppObject.AppConfig.RunInRetailMode)
			{
				// Retail mode shrinks the panel. Example: a 300 pixel control with a 30 pixel
				// contact panel gives 300 - 90 + 11 = 221.
				panelQuoteData.SetBounds(this.QuoteDataControl1.Bounds.X, this.QuoteDataControl1.Bounds.Y, this.QuoteDataControl1.Bounds.Width, this.QuoteDataControl1.Bounds.Height - panelContact.Height * 3 + 11);
			}
		}

		private void CustomValidate(ZALDETIA.CenterpointQuoteControls.CustomUI.CustomValidateSaveEventParameters param)
		{
			// Only stores the errors; they take effect on the next ValidateSave.
			this.m_alCustomQuoteHeaderErrors = param.Errors;
		}

		private void LoadCustomControls()
		{
			ZALDETIA.CustomUIFramework.ABootstrapper customUIFramework = this.m_oProgrammingPoints.GetCustomUIFrameworkInstance();
			if (customUIFramework != null)
			{
				// The custom contact data module is loaded into panelCustomerContact; when no
				// wrapper comes back, none of its events are subscribed.
				this.m_oRegionWrapper = customUIFramework.LoadCustomRegion(this.panelCustomerContact, "CustomContactDataModule", new ZALDETIA.CenterpointQuoteControls.CustomUI.CustomContactDataParameters() { AppObject = this.oAppObject });
				if (this.m_oRegionWrapper != null)
				{
					foreach (Control c in this.panelCustomerContact.Controls)
					{
						if (c is CustomUIFramework.Views.IView)
						{
							// Custom views are docked to the top so they stack inside the panel.
							c.Dock = DockStyle.Top;
						}
					}

					// Custom modules can mark the quote dirty, report validation errors and
					// request custom pricing through these subscriptions.
					this.m_oRegionWrapper.RegionEventAggregator.GetEvent<ZALDETIA.CenterpointQuoteControls.CustomUI.CustomSetQuoteDirtyEvent>().Subscribe(delegate(object args) { this.SetQuoteDirty(); });
					this.m_oRegionWrapper.RegionEventAggregator.GetEvent<ZALDETIA.CenterpointQuoteControls.CustomUI.CustomeValidateSaveEvent>().Subscribe(delegate(ZALDETIA.CenterpointQuoteControls.CustomUI.CustomValidateSaveEventParameters args) { this.CustomValidate(args); });
					this.m_oRegionWrapper.RegionEventAggregator.GetEvent<ZALDETIA.CenterpointQuoteControls.CustomUI.CustomPricingEvent>().Subscribe(delegate(ZALDETIA.CenterpointQuoteControls.CustomUI.CustomPricingEventParameters args) { this.CustomPricing(args); });
				}

				// A second, independent region fills the custom panel and receives the quote
				// header events.
				this.m_oCustomRegionPanelWrapper = customUIFramework.LoadCustomRegion(this.panelCustomRegion, "QuoteHeaderControl2_SoldToTab_PanelCustomRegion", null);
			}
		}

		/// <summary>
		/// Runs the custom pricing programming point and refreshes the lines
		/// </summary>
		/// <param name="param">required by the event signature</param>
		private void CustomPricing(ZALDETIA.CenterpointQuoteControls.CustomUI.CustomPricingEventParameters param)
		{
			// Nothing happens unless the event asks for custom pricing; the lines are then
			// refreshed without refreshing the header.
			if (param.DoCustomPricing)
			{
				ProgrammingPoints.DoCustomPricingParams programingPointsParameters =
					new ProgrammingPoints.DoCustomPricingParams(moQuote, null, oAppObject);

				m_oProgrammingPoints.DoCustomPricing(programingPointsParameters);
				
				RefreshLines(moQuote, false);
			}
		}

		private System.Windows.Forms.UserControl CreateQuoteDataCustomControl()
		{
			System.Windows.Forms.UserControl oControl = null;

			// The assembly is loaded by name and the class is created case-insensitively; a null
			// instance throws with the assembly and class named in the message.
			System.Reflection.Assembly oAssembly = System.Reflection.Assembly.Load(oAppObject.AppConfig.SoldToTabCustomControlAssembly);
			if (oAssembly != null)
			{
				oControl = (System.Windows.Forms.UserControl )oAssembly.CreateInstance(oAppObject.AppConfig.SoldToTabCustomControlClass, true);
				if(oControl == null)
				{
					throw new System.ApplicationException("Could not create Quote Data object " + oAppObject.AppConfig.SoldToTabCustomControlAssembly + "." + oAppObject.AppConfig.SoldToTabCustomControlClass);
				}
			}

			return oControl;
		}

		#region combobox code
		private void comboCompany_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Selections made while loading are ignored entirely, including the custom UI events.
			if (!fSettingText)
			{
				if (this.comboCompany.SelectedItem != null)
				{
					WebCommon.TwoStepCompanyData tscdCompanyData = (WebCommon.TwoStepCompanyData)this.comboCompany.SelectedItem;

					// Re-selecting the quote's current company only raises the custom UI events
					// below.
					if (tscdCompanyData.CompanyID != moQuote.TwoStepCompanyID)
					{
						System.Collections.Generic.Dictionary<string, Control> fields = new System.Collections.Generic.Dictionary<string, Control>();
						// Fields and the change parameter are captured before the quote is
						// modified, so the programming point sees the tab as it was.
						this.BuildFields(fields);
						ProgrammingPoints.AfterQuoteHeaderFieldValueChangeParam oAfterQuoteHeaderFieldValueChangeParam =
							new ProgrammingPoints.AfterQuoteHeaderFieldValueChangeParam(oAppObject, moQuote, ref fields, this.comboCompany, 0.0f, fSettingText);

						moQuote.TwoStepCompanyID = tscdCompanyData.CompanyID;
						moQuote.TwoStepCompanyMarkupPriceType = tscdCompanyData.MarkupPriceType;
						moQuote.TwoStepCompanyDiscounts = tscdCompanyData.Discounts;

						// Choosing a real company makes the quote a two-step PO; choosing the
						// blank entry removes the company from the quote.
						if (tscdCompanyData.CompanyID != System.Guid.Empty)
						{
							m_oProgrammingPoints.AfterQuoteHeaderFieldValueChange(oAfterQuoteHeaderFieldValueChangeParam);

							moQuote.QuoteType = CommonLibrary.Quotation.QuoteTypes.TwoStepPO;

							QuoteDataControl.QuoteDataControl oQuoteDataControl = this.QuoteDataControl1 as QuoteDataControl.QuoteDataControl;
							if (oQuoteDataControl != null)
							{
								oQuoteDataControl.SetQuoteType(CommonLibrary.Quotation.QuoteTypes.TwoStepPO);
							}

							// Markup stays null unless both stored two-step margin preferences are
							// zero and the user confirms the markup dialog.
							decimal? markupPct = null, markupFlat = null;
							if (moQuote.TwoStepMarginPctPreference == 0 && moQuote.TwoStepMarginAmtPreference == 0)
							{
								using (GeneralUI.FormEnterMarkupFields form = new GeneralUI.FormEnterMarkupFields(CenterpointQuoteControlsResources.Strings.MarkupForCompany))
								{
									if (form.ShowDialog() == DialogResult.OK)
									{
										markupPct = form.MarkupPercentage;
										markupFlat = form.MarkupAmount;
									}
								}
							}
							
							bool bApplyToAllLines = false;
							// Users are asked about applying the company's markups or discounts to
							// every line only when lines exist, company pricing fields are enabled
							// and the company does not use margin pricing.
							if (moQuote.LineItemMasterCount() > 0 && oAppObject.AppConfig.EnableTwoStepCompanyPricingFields && tscdCompanyData.MarkupType != WebCommon.TwoStepCompanyMarkupTypes.Margin)
							{
								// The prompt word is "discounts" or "markups", lower-cased,
								// depending on the company's markup type.
								string markupOrDiscount = (tscdCompanyData.MarkupType == WebCommon.TwoStepCompanyMarkupTypes.Discount ? CenterpointQuoteControlsResources.Strings.Discounts : CenterpointQuoteControlsResources.Strings.Markups).ToLower();
								bApplyToAllLines = System.Windows.Forms.MessageBox.Show(
									string.Format(CenterpointQuoteControlsResources.Strings.WouldYouLikeToApplyTheNewCompanysCustomerMarkupsOrDiscountsToAllLineItems, markupOrDiscount),
									CenterpointQuoteControlsResources.Strings.Pricing,
									MessageBoxButtons.YesNo) == DialogResult.Yes;
							}

							HelperClasses.QuoteHelper.UpdateQuoteAfterChangingTwoStepCompany(moQuote, oAppObject, m_oProgrammingPoints, bApplyToAllLines, markupPct, markupFlat);

							//End update quote
							this.AcquireDirtyData();
						}
						else
						{
							m_oProgrammingPoints.AfterQuoteHeaderFieldValueChange(oAfterQuoteHeaderFieldValueChangeParam);

							HelperClasses.QuoteHelper.RemoveTwoStepCompanyFromQuote(moQuote, oAppObject, m_oProgrammingPoints);
						}

						if (oAfterQuoteHeaderFieldValueChangeParam.AffectQuotePreferences)
						{
							// Raised only when the programming point reports that the change
							// affected quote preferences.
							this.AfterUpdateQuotePricingPreferences();
						}

						// Every real company change ends with a heavy dirty mark and, when
						// subscribed, a refresh of lines and header.
						QuoteSetDirty(true, this.moQuote);
						this.moQuote.LastQuoteHeaderChange = System.DateTime.Now;

						if (this.RefreshLines != null)
						{
							this.RefreshLines(this.moQuote, true);
						}
					}
				}

				this.RaiseEventsToCustomUIForTwoStepCompanySelection();
			}
		}

		//This is called *after* the two step drop down has changed, so we know which
		//customer/company is being switched to
		private void RaiseEventsToCustomUIForTwoStepCompanySelection()
		{
			// Custom UI first hears of a user selection; a real company then also publishes its
			// integration ID to the custom panel.
			var tscdCompanyData = this.comboCompany.SelectedItem as WebCommon.TwoStepCompanyData;

			//Raise the company selection event, not as a default company selection
			this.RaiseEventsToCustomUICompanySelection(false);
			if (tscdCompanyData == null)
				return;

			//The quote also holds the two step company values (ID and Name)
			if (tscdCompanyData.CompanyID != Guid.Empty)
			{
				this.RaiseQuoteHeaderControl2CustomPanelEvent(this.moQuote, new CustomUI.TwoStepCompanyDropDownChanged
				{
					IntegrationId = tscdCompanyData.CompanyIntegrationID
				});
			}
		}

		private void RaiseEventsToCustomUICompanySelection(bool IsSetDefaultCompany)
		{
			// Publishes only when the shipping control has a custom checkbox region whose event
			// has subscribers; EventData carries whether this is a default selection.
			if (this.contactsControl1.ShippingControl.CustomCheckBoxRegion != null)
			{
				CustomUI.QuoteHeaderControl2CustomPanelEvent quoteheadereventHandler = this.contactsControl1.ShippingControl.CustomCheckBoxRegion.RegionEventAggregator.GetEvent<CustomUI.QuoteHeaderControl2CustomPanelEvent>();
				if (quoteheadereventHandler != null && quoteheadereventHandler.HasSubscribers)
				{
					quoteheadereventHandler.Publish(new CustomUI.QuoteHeaderControl2CustomPanelEventParams
					{
						CurrentQuote = this.moQuote,
						IsTwoStepUser = this.m_bTwoStepUser,
						EventData = IsSetDefaultCompany
					});
				}
			}
		}

		private void RaiseQuoteHeaderControl2CustomPanelEvent(CommonLibrary.Quotation.clsQuotation quote, object eventData = null)
		{
			// Publishes only when the custom region panel was loaded and its event has
			// subscribers.
			if (this.m_oCustomRegionPanelWrapper != null)
			{
				CustomUI.QuoteHeaderControl2CustomPanelEvent quoteheadereventHandler = this.m_oCustomRegionPanelWrapper.RegionEventAggregator.GetEvent<CustomUI.QuoteHeaderControl2CustomPanelEvent>();
				if (quoteheadereventHandler != null && quoteheadereventHandler.HasSubscribers)
				{
					quoteheadereventHandler.Publish(new CustomUI.QuoteHeaderControl2CustomPanelEventParams
					{
						CurrentQuote = quote,
						IsTwoStepUser = this.m_bTwoStepUser,
						EventData = eventData
					});
				}
			}
		}
		private void butNotes_Click(object sender, System.EventArgs e)
		{
			// Notes are fetched from the remote SQL data for the current ClientID and shown
			// modally with the parent form's icon.
			FormDisplayClientNotes oClientNotesForm = new FormDisplayClientNotes(this.ParentForm.Icon, this.oAppObject.RemoteDataAccessSQL.GetClientNotes(ClientID));
			oClientNotesForm.ShowDialog(this);
		}

		private void textPONumber_TextChanged(object sender, System.EventArgs e)
		{
			// Shared by the PO number box and every visible extra field box.
			if (!fSettingText)
			{
				QuoteSetDirty(true, moQuote);
                moQuote.LastQuoteHeaderChange = System.DateTime.Now;
			}
		}

		private void panelSoldToData_Resize(object sender, System.EventArgs e)
		{
			// Only custom search mode without server contacts, in configuration or in security,
			// resizes anything here.
			if (oAppObject == null || oAppObject.AppConfig == null || !m_bContactUseCustomSearch || oAppObject.AppConfig.UseServerContacts || oAppObject.User.ValidateSecurity("UseServerContacts"))
			{
				return;
			}

			if (panelSoldToData == null) return;

			int iWidth = 0;

			if (txtProjOwner != null && chkProjContact != null && cboProjOwner != null)
			{
				System.Drawing.Point projContactCheckBoxLocation = chkProjContact.Location;

				if (m_bProjOwnerVisible)
				{
					if (m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts"))	)
					{
						if (txtProjOwner.Width > 0)
						{
							// The owner text box is stretched to end 6 pixels before the checkbox.
							// Example: checkbox at x 400 and box at x 120 give a width of 274.
							iWidth = (chkProjContact.Location.X - (txtProjOwner.Location.X + m_iControlSeperation));

							if (iWidth != txtProjOwner.Width)
							{
								txtProjOwner.Width = iWidth;
							}
						}
					}
					else if(!m_bContactUseCustomSearch)
					{
						if (cboProjOwner.Width > 0)
						{
							//Now see what it's resized too
							int proposeNewCheckBoxLocation = panelSoldToData.Width - (chkProjContact.Width + m_iControlSeperation);

							//if it's different from what it *should* be, re-adjust it and the dependent control
							if (projContactCheckBoxLocation.X != proposeNewCheckBoxLocation)
							{
								chkProjContact.Location = new System.Drawing.Point(proposeNewCheckBoxLocation, chkProjContact.Location.Y);
							}

							iWidth = (chkProjContact.Location.X - (cboProjOwner.Location.X + m_iControlSeperation));
							if (iWidth != cboProjOwner.Width)
							{
								cboProjOwner.Width = iWidth;
							}
						}
					}
				}
			}

			if (txtContact != null && btnContactSearchAndCreate != null && cboContact != null)
			{
				if(m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
				{
					if (txtContact.Width > 0)
					{
						// The contact text box ends 6 pixels before the search button.
						iWidth = (btnContactSearchAndCreate.Location.X - (txtContact.Location.X + m_iControlSeperation));
						if (iWidth != txtContact.Width)
						{
							txtContact.Width = iWidth;
						}
					}
				}
				else if(!m_bContactUseCustomSearch)
				{
					if (cboContact.Width > 0)
					{
						iWidth = 0;
						// The local combo stops before the search button in centralized contacts
						// mode, otherwise 6 pixels from the panel's right edge.
						if (oAppObject.User.ValidateSecurity("CentralizedContacts") && this.HaveCentralizedContactsSettings())
						{
							iWidth = (btnContactSearchAndCreate.Location.X - (cboContact.Location.X + m_iControlSeperation));
						}
						else
						{
                            iWidth = (panelSoldToData.Width - (cboContact.Location.X + m_iControlSeperation));
						}
						
						if (iWidth != cboContact.Width)
						{
							cboContact.Width = iWidth;
						}
					}
				}
			}
		}

		#endregion

		//Called when the quote data control changes the client of the quote
		private void ChangeQuoteDataClient(System.Guid gOldClientID)
		{
			// Subscribers are told not to show a client selection UI and to clear the header XML.
			// The quote's client ID is read back after they have run, and companies are reloaded
			// with the default selected.
			ChangeClient(gOldClientID, this.moQuote, false, true);
			QuoteDataCustomInterface.ClientID = this.moQuote.ClientID;
			LoadClientCompanies(this.moQuote.ClientID, true);
		}

		private void ChangeProject(CommonLibrary.Quotation.ProjectData project)
		{
			// Forwards project changes from the quote data control to the static ProjectChanged
			// event.
			if (ProjectChanged != null)
				ProjectChanged(project);
		}

		private bool DoProjectSearch(ref int projectID, ref string projectName, ref string opportunityID)
		{
            // Returns false when no project search subscriber is attached.
            bool bRetValue = false;
            if (ProjectSearch != null)
	            bRetValue = ProjectSearch(ref projectID, ref projectName, ref opportunityID);
            return bRetValue;
		}

		#region Drag and Drop
		/// <summary>
		/// This event handler supports both Drag Drop events for Combobox objects.</summary>
		protected void ComboBoxContact_DragEnterOver(object sender, System.Windows.Forms.DragEventArgs e)
		{
			System.Windows.Forms.DragDropEffects dragEffect = System.Windows.Forms.DragDropEffects.None;
			Type dragType = (new CommonLibrary.ClientsStruct()).GetType();
			// Only a ClientsStruct payload is accepted, and only as a copy.
			if ( e.Data.GetDataPresent(dragType) == true )
				dragEffect = System.Windows.Forms.DragDropEffects.Copy;
			e.Effect = dragEffect;
		}

		/// <summary>
		/// This event handler supports both Drag Drop events for Combobox objects.</summary>
		protected void ComboBoxContact_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
		{
			CommonLibrary.ClientsStruct oDragContact = new CommonLibrary.ClientsStruct();
			Type dragType = oDragContact.GetType(); 
			if ( e.Data.GetDataPresent(dragType) == true )
			{
				oDragContact = (CommonLibrary.ClientsStruct)e.Data.GetData(dragType);
				// The dropped contact is reloaded in full by its ID.
				ZALDETIA.CommonLibrary.ClientsStruct oNewContact = this.LoadContact( oDragContact.ClientID, true);

				ProgrammingPoints.DragDropContactInfo dragDropContactInfo =
					new ProgrammingPoints.DragDropContactInfo(oAppObject, moQuote, oNewContact, oAppObject.AppConfig.KeepJobInfoAndCommentForNewContact);

				// A programming point can refuse the drop by returning false; without programming
				// points the drop always proceeds.
				if (m_oProgrammingPoints == null || m_oProgrammingPoints.DoDragDropContactOnQuote(dragDropContactInfo))
				{
					oNewContact = new CommonLibrary.ClientsStruct(dragDropContactInfo.NewContact, true);

					if (dragDropContactInfo.KeepJobInfoAndCommentForNewContact)
					{
						// Keep the comment and job info
						this.clientInfo = oNewContact.UpdateJobInfoAndComment(this.clientInfo);
					}
					else
					{
						// The contact's job info and comment are either kept from the current
						// contact or replaced, as the programming point decided.
						clientInfo = oNewContact;
					}

					if (m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
					{
						this.SetContact(oNewContact);
					}
					else
					{
						// Local mode re-selects the contact in the combo with loading off, so the
						// combo handler runs SetContact for it.
						ReloadContactsDropDown(false);
					}

					if (dragDropContactInfo.UpdateQuoteHeader)
					{
						// The programming point can ask for the whole header to be reloaded.
						this.UpdateQuoteHeader(this.moQuote, 1);
					}
				}
			}
			// Each drop is recorded as a performance operation, even when the payload was not a
			// contact.
			CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(CommonLibrary.PerformanceData.OperationType.ContactDraggingDropping, true, unchecked((ConfiguratorTypes)(-1)), 1, false);
		}
		#endregion

		private bool HaveCentralizedContactsSettings()
		{
			bool bHaveCentralizedContactsData = false;
			WeltaRia.CentralizedContacts.CentralizedContactsConfiguration oCentralizedContactsConfig = new WeltaRia.CentralizedContacts.CentralizedContactsConfiguration(this.oAppObject.AppConfig.DebugAppPath);
			// Centralized contacts are usable only when the configuration read from the
			// application path names a data access assembly and class and a screen assembly and
			// class.
			if (!string.IsNullOrEmpty(oCentralizedContactsConfig.DataAccessAssembly) &&
				!string.IsNullOrEmpty(oCentralizedContactsConfig.DataAccessClass) &&
				!string.IsNullOrEmpty(oCentralizedContactsConfig.ScreenAssembly) &&
				!string.IsNullOrEmpty(oCentralizedContactsConfig.ScreenClass))
			{
				bHaveCentralizedContactsData = true;
			}
			return bHaveCentralizedContactsData;
		}

		#region ProcessContact

		private void butFindContact_Click(object sender, System.EventArgs e)
		{
			try
			{
				// Centralized search sets the contact data directly and marks the quote lightly
				// dirty; it does not go through SetContact.
				WeltaRia.CentralizedContacts.ISearchForm searchForm = WeltaRia.CentralizedContacts.CentralizedContacts.CreateCCSearchForm(this.oAppObject, this.ParentForm.Icon);
				if (((Form)searchForm).ShowDialog(this) == DialogResult.OK)
				{
					CommonLibrary.ClientsStruct dataToUse = searchForm.Contact;

					// With project owner shipping configured, the chosen contact keeps the
					// previous shipping information.
					if (this.oAppObject.AppConfig.UseProjectOwnerShippingInfo && (dataToUse != null))
					{
						if (dataToUse == null)
						{
							dataToUse = new CommonLibrary.ClientsStruct();
						}
						CommonLibrary.ClientsStruct prevData = this.contactsControl1.ContactsData;
						dataToUse.OverrideShippingInfo(prevData);
					}

					this.contactsControl1.ContactsData = dataToUse;
					this.SetQuoteDirty();
				}
			}
			catch (System.Exception eX)
			{
                // Any error during the search is shown in the error handler dialog instead of
                // being thrown.
                ZALDETIA.Errorhandler.ErrorHandler errhandlerDialog = new ZALDETIA.Errorhandler.ErrorHandler(eX);
				errhandlerDialog.ShowDialog(this);
			}
		}
		#endregion

		#region ContactComboBox

		public void ReloadContactsDropDown()
		{
			// The parameterless form reloads as a load, so re-selecting the contact does not
			// re-apply it.
			ReloadContactsDropDown(true);
		}

		public void ReloadContactsDropDown(bool IsLoading)
		{
			if (!m_bContactUseCustomSearch && !(oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
			{
				this.fSettingText = true;
				RebuildContactCombobox();
				// With IsLoading false, re-selecting the contact below fires the combo handler and
				// applies it through SetContact.
				this.fSettingText = IsLoading;
				if (this.clientInfo != null)
				{
					foreach (CommonLibrary.NameValue.NameGUID oNameGUID in this.cboContact.Items)
					{
						if (oNameGUID.ID == this.clientInfo.ClientID)
						{
							this.cboContact.SelectedItem = oNameGUID;
							break;
						}
					}
				}

				if (m_bProjOwnerVisible)
				{
					RebuildProjOwnerCombobox();
					SetProjOwnerComboBox();
				}

				// fSettingText is always false on exit, whatever it was on entry.
				this.fSettingText = false;
			}
		}

		/// <summary>
		/// This method will rebuild the Contact combo box.</summary>
		public void RebuildContactCombobox()
		{
			if(!m_bContactUseCustomSearch && !(oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
			{
				this.cboContact.Items.Clear();

				CommonLibrary.NameValue.NameGUID oNoContact = new ZALDETIA.CommonLibrary.NameValue.NameGUID();
				// The unassigned entry at index 0 carries an empty ID and reads "(unassigned)" in
				// lower case.
				oNoContact.Name = string.Format("({0})", CommonLibraryResources.Strings.Unassigned.ToLower());
				oNoContact.ID = System.Guid.Empty;

				this.cboContact.Items.Add(oNoContact);

				// Includes shared contacts when that is enabled in the configuration.
				System.Collections.ArrayList al = cContacts.ApplicationObject.LocalDataAccess.GetAllContacts(oAppObject.AppConfig.EnableSharedContacts);
				foreach (CommonLibrary.NameValue.NameGUID nameGUID in al)
				{
					this.cboContact.Items.Add(nameGUID);
				}

				// Selecting index 0 applies the unassigned contact through the combo handler
				// unless fSettingText is raised.
				this.cboContact.SelectedIndex = 0;
			}
		}

		public void SetComboboxContact(System.Guid ContactID)
		{
			foreach (object o in this.cboContact.Items)
			{
				// Every matching entry is selected in turn, so the last match wins.
				if (((ZALDETIA.CommonLibrary.NameValue.NameGUID)o).ID == ContactID)
					this.cboContact.SelectedItem = o;
			}
		}

		private void butContactViewAndEdit_Click(object sender, System.EventArgs e)
		{
			// Opens the contact for viewing or selection through the same paths as searching.
			SearchOrEditContact(sender, e, ZALDETIA.CustomContactSearch.RequestType.ViewAndSelectCustomer);
		}

		private bool AddNewContact()
		{
			Guid contactId;
			return AddNewContact(out contactId, null);
		}

		private bool AddNewContact(out Guid contactID, CommonLibrary.ClientsStruct defaultData)
		{
			bool success = true;
			// Reports false only when the local form is cancelled; the custom search path reports
			// true whatever the search returns.
			contactID = Guid.Empty;

			CommonLibrary.ClientsStruct oNewContactInfo =
				new ZALDETIA.CommonLibrary.ClientsStruct(defaultData, false);

			System.Collections.Generic.List<CommonLibrary.CustomerContact> lContacts = new List<CommonLibrary.CustomerContact>();
			
			CustomContactSearchParameters parameters = new CustomContactSearchParameters();
			parameters.Request = RequestType.AddNew;
			parameters.Quote = this.moQuote;
			parameters.AppObject = this.oAppObject;
			parameters.CustomerContacts = lContacts;

			if (m_oCustomContactSearch != null && m_oCustomContactSearch.RequestServicesAvailable(parameters))
			{
				// Custom search handles the add when its services are available.
				oNewContactInfo = m_oCustomContactSearch.DoRequest(parameters);
			}
			else
			{
				ZALDETIA.LocalDataAccess.clsDataAccess oDataObject = oAppObject.LocalDataAccess;
				using (ZALDETIA.Contacts.frmContacts oForm = new ZALDETIA.Contacts.frmContacts(this.ParentForm.Icon, oDataObject, oAppObject.User, oAppObject.AppConfig.DiscountCodesVisible, oAppObject.UseCustomerListPriceCodes(System.Guid.Empty), oAppObject.AppConfig.SystemNameContactSingular, oAppObject, m_oProgrammingPoints))
				{
					oForm.ContactsData = oNewContactInfo;

					if (oForm.ShowDialog(this) == DialogResult.OK)
					{
						oNewContactInfo = oForm.ContactsData;
						// Contacts added through the local form are saved with errors shown, and
						// their contact persons are loaded from local data.
						SaveContact(oNewContactInfo, true, false);

						lContacts = oDataObject.GetCustomerContacts(oNewContactInfo.ClientID);
					}
					else
					{
						success = false;
					}
				}
			}

			if (oNewContactInfo != null && oNewContactInfo.ClientID != Guid.Empty)
			{
				contactID = oNewContactInfo.ClientID;

				// A new contact takes the quote, clears the opportunity and re-lists contact
				// persons with the previous person re-selected.
				CommonLibrary.CustomerContact oPrevContact = this.moQuote.clientinfo != null ? this.moQuote.clientinfo.CustomerContact : null;

				SetContact(oNewContactInfo);
				SetOpportunity(null);

				PopulateCustomerContacts(lContacts, oPrevContact);
			}

			return success;
		}

		private void PopulateCustomerContacts(List<CommonLibrary.CustomerContact> custContacts, CommonLibrary.CustomerContact prevCustContact)
		{
			// The selection is cleared before clearing the items, which fires the contact person
			// handler with no selection.
			this.cbProjContact.SelectedIndex = -1;

			this.cbProjContact.BeginUpdate();
			this.cbProjContact.Items.Clear();
			this.cbProjContact.Items.Add(new CommonLibrary.CustomerContact());
			this.cbProjContact.Items.AddRange(custContacts.ToArray());

			if (prevCustContact != null && prevCustContact != new CommonLibrary.CustomerContact())
			{
				int iIndex = 0;
				foreach (CommonLibrary.CustomerContact CustContact in this.cbProjContact.Items)
				{
					// Matches are made by integration ID, not by object, and the loop stops at the
					// first match.
					if (CustContact.IntegrationID == prevCustContact.IntegrationID)
					{
						this.cbProjContact.SelectedIndex = iIndex;
						break;
					}
					iIndex += 1;
				}
			}

			this.cbProjContact.EndUpdate();
		}

		private void butContactSearchAndCreate_Click(object sender, System.EventArgs e)
		{
			SearchOrEditContact(sender, e, ZALDETIA.CustomContactSearch.RequestType.SearchForCustomer);
			// Button states are recomputed after every search, since the contact may have changed.
			UpdateContactAndProjectButtons();
		}

		void SearchOrEditContact(object sender, System.EventArgs e, ZALDETIA.CustomContactSearch.RequestType typeOfCall)
		{
            // Centralized contacts take priority over every other search path.
            if(this.oAppObject.User.ValidateSecurity("CentralizedContacts") && this.HaveCentralizedContactsSettings())
            {
                butFindContact_Click(sender, e);
                return;
            }

			ZALDETIA.CommonLibrary.ClientsStruct oNewContactInfo = new ZALDETIA.CommonLibrary.ClientsStruct();

			ZALDETIA.CommonLibrary.ClientsStruct prevContactInfo = contactsControl1.ContactsData;
			ZALDETIA.CommonLibrary.Quotation.Opportunity prevOpportunity = moQuote.Opportunity;
			System.Collections.Generic.List<CommonLibrary.CustomerContact> lContacts = new System.Collections.Generic.List<CommonLibrary.CustomerContact>();

			bool success = true;

			CustomContactSearchParameters parameters = new CustomContactSearchParameters();
			parameters.AppObject = this.oAppObject;
			// The availability check uses parameters holding only the application object; the
			// request is then rebuilt with the search type, quote, previous contact and contact
			// list.
			if (m_oCustomContactSearch != null && m_oCustomContactSearch.RequestServicesAvailable(parameters))
			{
				parameters = new CustomContactSearchParameters();
				parameters.Request = typeOfCall;
				parameters.Quote = this.moQuote;
				parameters.CustomerInfo = prevContactInfo;
				parameters.AppObject = this.oAppObject;
				parameters.CustomerContacts = lContacts;
				
				oNewContactInfo = m_oCustomContactSearch.DoRequest(parameters);
				if (oNewContactInfo == null)
				{
					success = false;
				}				
			}
			else if(oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts"))
			{
				CenterpointUI.FormContactSearch oForm = new CenterpointUI.FormContactSearch(this.ParentForm.Icon, oAppObject, true, false, false, true, true, true);
				oForm.AddButtonName = "N&ew " + oAppObject.AppConfig.SystemNameContactSingular;
				// Adding from the server search form goes through AddNewContact, which closes the
				// form with OK and hands it the new ID.
				oForm.AddNewContact += new CenterpointUI.FormContactSearch.OnAddContact(fcs_AddNewContact);

				if(oForm.ShowDialog() == DialogResult.OK)
				{
					oNewContactInfo = LoadContact(oForm.ContactID, true);
					// A contact picked on the server is saved locally only.
					SaveContact(oNewContactInfo, true, true);
				}
				else
				{
					success = false;
				}
			}
			else
			{
				// With neither custom search nor server contacts, the centralized search form is
				// used and contact persons come from local data.
				WeltaRia.CentralizedContacts.ISearchForm oSearchForm = WeltaRia.CentralizedContacts.CentralizedContacts.CreateCCSearchForm(this.oAppObject, this.ParentForm.Icon);
				Form f = (Form)oSearchForm;
			
				if(f.ShowDialog(this) == DialogResult.OK)
				{
					oNewContactInfo = oSearchForm.Contact;
					lContacts = this.oAppObject.LocalDataAccess.GetCustomerContacts(oNewContactInfo.ClientID);
				}
				else
				{
					success = false;
				}
				f.Dispose();
			}

			if (success && oNewContactInfo != null && oNewContactInfo.ClientID != Guid.Empty)
			{
				CommonLibrary.CustomerContact oPrevContact = this.moQuote.clientinfo != null ? this.moQuote.clientinfo.CustomerContact : null;

				SetContact(oNewContactInfo);
				// Subscribers learn that this was not a default customer.
				CallCustomerSet(oNewContactInfo, false);

				if (prevContactInfo != null && prevContactInfo.ClientID == oNewContactInfo.ClientID)
				{
					// Picking the same contact keeps the opportunity; a different contact clears
					// it.
					SetOpportunity(prevOpportunity);
				}
				else
				{
					if (this.m_bUseCustomInstallAt)
					{
						chkProjContact.Checked = false;
						// Called explicitly because setting Checked raises no change event when
						// the box was already clear.
						ProjectContactCheckboxStateChange();
					}

					SetOpportunity(null);
				}

				PopulateCustomerContacts(lContacts, oPrevContact);
			}
		}

		private void fcs_AddNewContact(CenterpointUI.FormContactSearch owner, CommonLibrary.ClientsStruct defaultData)
		{
			Guid gContactId;
			if (AddNewContact(out gContactId, defaultData))
			{
				// Setting ContactID and closing with OK makes the search form's ShowDialog return
				// OK, so the caller loads the new contact by that ID.
				owner.ContactID = gContactId;
				owner.DialogResult = DialogResult.OK;
				owner.Close();
			}
		}

		private void fcs_AddNewProjectOwner(CenterpointUI.FormContactSearch owner, CommonLibrary.ClientsStruct defaultData)
		{
			Guid gContactId;
			if (AddNewProjectOwner(out gContactId, defaultData))
			{
				owner.ContactID = gContactId;
				owner.DialogResult = DialogResult.OK;
				owner.Close();
			}
		}

		private bool SaveContact(ZALDETIA.CommonLibrary.ClientsStruct contact, bool showErrors, bool saveLocalOnly)
		{
			// A fresh contacts object wired to the programming points is created for each save,
			// and the result of Save is returned.
			Contacts.clsContacts contacts = new Contacts.clsContacts(m_oProgrammingPoints);
			contacts.ApplicationObject = this.oAppObject;

			return contacts.Save(ref contact, showErrors, saveLocalOnly);
		}

		private CommonLibrary.ClientsStruct LoadContact(System.Guid contactID, bool showErrors)
		{
			CommonLibrary.ClientsStruct ccInfo = new CommonLibrary.ClientsStruct();
			ccInfo.ClientID = contactID;
			ProgrammingPoints.CustomLoadContactParam customLoadContactParam =
				new ProgrammingPoints.CustomLoadContactParam(this.oAppObject, this.moQuote);

			// A programming point may load the contact itself; its result is used only when it
			// reports Loaded.
			this.m_oProgrammingPoints.CustomLoadContact(customLoadContactParam);

			if (customLoadContactParam.Loaded)
			{
				ccInfo = customLoadContactParam.ContactInfo;
			}
			else if (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts"))
			{
				if (oAppObject.User.Manufacturer)
				{
					// In server mode manufacturers read the remote SQL store, online users call
					// the remote service and offline users fall back to local data.
					ccInfo = oAppObject.RemoteDataAccessSQL.GetContact(contactID);
				}
				else if (oAppObject.NetworkIsAvailable)
				{
					WebCommon.ReturnCodes retval = oAppObject.RemoteDataAccess.GetContact(contactID, out ccInfo);

					if (retval != WebCommon.ReturnCodes.Success && showErrors == true)
					{
						// Server failures are reported only when showErrors is true; ccInfo then
						// holds whatever the call returned.
						System.Windows.Forms.MessageBox.Show(CenterpointQuoteControlsResources.Strings.AnErrorHasOccuredLoadingTheContactTheServerReturnCodeIs + retval.ToString());
					}
				}
				else
				{
					oAppObject.LocalDataAccess.GetClientInfo(ref ccInfo);
				}
			}
			else
			{
				// Local loading fills the struct whose ClientID was set above.
				oAppObject.LocalDataAccess.GetClientInfo(ref ccInfo);
			}

			return ccInfo;
		}

		/// <summary>
		/// This method allows you to set the contact without having to check the combobox (no more infinite loop).</summary>
		private void SetContact(CommonLibrary.NameValue.NameGUID oNewContact)
		{
			// Resolves the combo entry to a full contact and applies it like any other contact.
			CommonLibrary.ClientsStruct ccInfo = this.LoadContact(oNewContact.ID, true);

			SetContact(ccInfo);
		}

		/// <summary>
		/// This method allows you to set the contact without having to check the combobox (no more infinite loop) and allows for you to pass in the clientstruct that you want to apply to the quote</summary>
		public void SetContact(CommonLibrary.ClientsStruct oClient)
		{	
			bool updateMargin = false; 
			bool markupChanged = false;
			bool preferencesChanged = false;

			// CPC, corporate account and contractor users take the contact's ship discount as the
			// session default discount.
			bool isForecast = ((oAppObject.User.ValidateSecurity("CPCUser") || oAppObject.User.ValidateSecurity("CorporateAccountUser") || oAppObject.User.ValidateSecurity(oAppObject.AppConfig.ContractorSecuritySetting)));

			// The full apply runs only outside loading; during loading text modes just refresh the
			// displayed name.
			if(oClient != null && !fSettingText)
			{
				// The working copy is re-read from the contacts control so edits made there are
				// treated as the previous contact.
				this.clientInfo = contactsControl1.ContactsData;

				CommonLibrary.ClientsStruct previousClientInfo = this.clientInfo;
				this.m_oPreviousBrandDiscounts = previousClientInfo.ShipBrandDiscounts;
				if (oClient.ClientID != System.Guid.Empty)
				{
					// The new contact inherits the used-as-shipping flag. Its shipping fields are
					// taken over from the current contact when project owner shipping is on or the
					// contact is not used as shipping.
					oClient.UsedAsShipping = clientInfo.UsedAsShipping;
					//Override Shipping Info
					if(oAppObject.AppConfig.UseProjectOwnerShippingInfo || !clientInfo.UsedAsShipping)
					{
						oClient.OverrideShippingInfo(clientInfo);
					}

					if (moQuote.ClientID != System.Guid.Empty)
					{
						bool bFoundDefaultPayTerm = false;

						foreach (CommonLibrary.DealerCustomerPaymentTerm dealercustomerpaymentterms in oAppObject.DataAccess.GetDealerCustomerPaymentTerms(moQuote.ClientID))
						{
							// Dealer payment terms are matched by code. Example: a ship payment
							// term "N30" selects the dealer term with code "N30" and sets its ID
							// on the quote.
							if (dealercustomerpaymentterms.PaymentTermCode == oClient.ShipPaymentTerm)
							{
								moQuote.CustomerPaymentTermsID = dealercustomerpaymentterms.PaymentTermsID;

								bFoundDefaultPayTerm = true;

								//when this quote header control is embedded in the setup charges ui, 
								// the PaymentTermChange event is not assigned
								if (PaymentTermChange != null)
								{
									PaymentTermChange(dealercustomerpaymentterms.PaymentTermsID, dealercustomerpaymentterms.PaymentTermCode);
								}
								else
								{
									this.m_oQueuedDefaultPayTerm = dealercustomerpaymentterms;
								}
							}
						}

						// With no match, subscribers are told to clear the term with ID 0 and an
						// empty code.
						if (!bFoundDefaultPayTerm && PaymentTermChange != null)
						{
							PaymentTermChange(0, "");
						}
					}

					if(isForecast)
					{
						moQuote.SessionDefaultDiscount = oClient.ShipDiscount;

						if (this.DiscountForQuoteheaderChange != null)
						{
							this.DiscountForQuoteheaderChange(oClient.ShipDiscount);
						}
					}

					if (oAppObject.AppConfig.KeepJobInfoAndCommentForNewContact)
					{
						// Keep the comment and job info
						this.clientInfo = oClient.UpdateJobInfoAndComment(this.clientInfo);
					}
					else
					{
						this.clientInfo = oClient;
					}

					// Losing contact preferences puts the quote's preferences back through the
					// helper.
					if (previousClientInfo.HavePreferences && !this.clientInfo.HavePreferences)
					{
						ApplicationObject.QuotePreferencesHelper.SetQuotePreferences(this.moQuote, this.oAppObject);
					}

					if(clientInfo.HavePreferences)
					{
						// Contact preferences are applied only after the user agrees, and that
						// triggers a margin update below.
						if(ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.Apply + m_sContactName + CenterpointQuoteControlsResources.Strings.PreferencesToThisQuote, CenterpointQuoteControlsResources.Strings.Preferences, System.Windows.Forms.MessageBoxButtons.YesNo ) == System.Windows.Forms.DialogResult.Yes)
						{
							CopyContactPreferencesToQuote(clientInfo, moQuote);
							updateMargin = true;
						}
					}
					else if (clientInfo.DisclaimerPreference != string.Empty)
					{
						// A contact without preferences but with a disclaimer offers to copy only
						// the disclaimer.
						if (ZALDETIA.CommonLibrary.ZALDETIABox.Show(string.Format(CenterpointQuoteControlsResources.Strings.ApplyContactDisclaimerOnly, m_sContactName),
							CenterpointQuoteControlsResources.Strings.Preferences, System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
						{
							ApplicationObject.QuotePreferencesHelper.CopyContactDisclaimerPreferenceToQuote(this.moQuote, clientInfo.DisclaimerPreference);
							preferencesChanged = true;
						}
					}
				}
				else
				{
					// Clearing the contact still carries the shipping flag and shipping fields
					// over to the blank contact.
					ZALDETIA.CommonLibrary.ClientsStruct oBlankContact = new ZALDETIA.CommonLibrary.ClientsStruct();
					oBlankContact.UsedAsShipping = clientInfo.UsedAsShipping;
					//Override Shipping Info
					if(oAppObject.AppConfig.UseProjectOwnerShippingInfo || !clientInfo.UsedAsShipping)
					{
						oBlankContact.OverrideShippingInfo(clientInfo);
					}
					if (oAppObject.AppConfig.KeepJobInfoAndCommentForNewContact)
					{
						// Keep the comment and job info
						this.clientInfo = oBlankContact.UpdateJobInfoAndComment(this.clientInfo);
					}
					else
					{
						this.clientInfo = oBlankContact;
					}
				}

				moQuote.clientinfo = clientInfo;

				// The contact's disclaimer is applied only when it is valid for the quote's
				// client, and the quote data control reloads it.
				if (clientInfo.ClientDisclaimerID > 0 && oAppObject.DataAccess.ValidClientDisclaimerForClient(clientInfo.ClientDisclaimerID, moQuote.ClientID))
				{
					moQuote.ClientDisclaimerID = clientInfo.ClientDisclaimerID;
					QuoteDataCustomInterface.ReloadDisclaimer();
				}

				if (oAppObject.AppConfig.UpdateLinesOnContactChange)
				{
					// If the user cancels repricing, both the quote and the working copy go back
					// to the previous contact.
					if (this.RunUpdatePK(this.moQuote, null, true, false) == System.Windows.Forms.DialogResult.OK)
					{
						QuoteSetDirty(true, this.moQuote);
						this.moQuote.LastQuoteHeaderChange = System.DateTime.Now;
						this.RefreshLines(this.moQuote, true);
						this.QuoteUpdatePricing(true);
					}
					else
					{
						moQuote.clientinfo = previousClientInfo;
						this.clientInfo = previousClientInfo;
					}
				}
				else
				{
					// Without line updates on contact change, the quote is only marked lightly
					// dirty.
					this.SetQuoteDirty();
				}

				contactsControl1.ContactAdded = true;
				contactsControl1.ContactsData = clientInfo;

				// A contact with a markup preference that differs from the quote's raises
				// QuoteMarkupTypeEdited.
				if (clientInfo.MarkupType != CommonLibrary.Quotation.MarkupTypes.NoContactPreference && clientInfo.MarkupType != moQuote.MarkupType)
				{
					if (this.QuoteMarkupTypeEdited != null)
					{
						this.QuoteMarkupTypeEdited(clientInfo.MarkupType);
					}
					markupChanged = true;
				}

				if (m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
				{
					// The display name falls back in order: unassigned for an empty ID, the forced
					// contact name, bill name, ship name, contact name. Example: an empty bill
					// name and ship name "Site A" show "Site A".
					if(oClient.ClientID == System.Guid.Empty)
					{
						txtContact.Text = string.Format("({0})", CommonLibraryResources.Strings.Unassigned.ToLower());
					}
					else if (oAppObject.AppConfig.ForceUseOfQuoteContactName)
					{
						this.txtContact.Text = this.clientInfo.ContactName;
					}
					else if (this.clientInfo.BillName.Length > 0)
					{
						this.txtContact.Text = this.clientInfo.BillName;
					}
					else if (this.clientInfo.ShipName.Length > 0)
					{
						this.txtContact.Text = this.clientInfo.ShipName;
					}
					else
					{
						this.txtContact.Text = this.clientInfo.ContactName;
					}
				}
				
				// With same-as checked the project owner follows the contact; an empty contact
				// clears the owner in local mode.
				if (this.chkProjContact.Checked)
				{
					if(m_bContactUseCustomSearch)
					{
						this.SetProjectOwner(this.clientInfo, true);
					}
					else
					{
						CommonLibrary.NameValue.NameGUID oNameGUID = new ZALDETIA.CommonLibrary.NameValue.NameGUID();
						oNameGUID.ID = this.clientInfo.ClientID;
						oNameGUID.Name = this.clientInfo.ShipName;

						if(this.clientInfo.ClientID == System.Guid.Empty)
						{
							SetProjectOwner(new ZALDETIA.CommonLibrary.NameValue.NameGUID());
						}
						else
						{
							SetProjectOwner(oNameGUID);
						}
					}
				}
				
				// Margins are recalculated only when preferences changed and the client uses
				// customer list price codes.
				if((updateMargin || preferencesChanged) && oAppObject.UseCustomerListPriceCodes(moQuote.ClientID))
				{
					UpdateMargin(moQuote, true);
					RefreshLines(moQuote, true);
				}
			}
			else if (m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
			{
				// During loading in text modes only the displayed name and, for forecast-style
				// users, the session discount are updated.
				if(oClient.ClientID == System.Guid.Empty)
				{
					txtContact.Text = string.Format("({0})", CommonLibraryResources.Strings.Unassigned.ToLower());
				}
				else if (oAppObject.AppConfig.ForceUseOfQuoteContactName)
				{
					txtContact.Text = oClient.ContactName;
				}
				else if (oClient.BillName.Length > 0)
				{
					txtContact.Text = oClient.BillName;
				}
				else if (oClient.ShipName.Length > 0)
				{
					txtContact.Text = oClient.ShipName;
				}
				else
				{
					txtContact.Text = oClient.ContactName;
				}

				if(isForecast)
				{
					moQuote.SessionDefaultDiscount = oClient.ShipDiscount;

					if (this.DiscountForQuoteheaderChange != null)
					{
						this.DiscountForQuoteheaderChange(oClient.ShipDiscount);
					}
				}
			}

			if(oAppObject.AppConfig.ShowContactsGeneralTab && this.ContactChanged != null)
			{
				// ContactChanged is raised only when the general tab is shown and the contact has
				// a sales person, shipping zone or lead source.
				if (!string.IsNullOrEmpty(clientInfo.GenSalesPerson) || !string.IsNullOrEmpty(clientInfo.GenShippingZone) || !string.IsNullOrEmpty(clientInfo.GenLeadSource))
				{
					this.ContactChanged();
				}
			}

			ProgrammingPoints.AfterSetContactParameter afterSetContactParameter =
				new ProgrammingPoints.AfterSetContactParameter(Quote);
			afterSetContactParameter.ShippingControl = this.ContactsControl.ShippingControl;
			// The after-set-contact programming point runs on every call, including during
			// loading, and can ask for lines and header to be refreshed.
			this.m_oProgrammingPoints.AfterSetContact(afterSetContactParameter);

			if (afterSetContactParameter.UpdateQuoteHeader && this.RefreshLines != null)
			{
				this.RefreshLines(this.Quote, true);
			}

			// Any pricing-related change lets the host re-apply quote pricing preferences.
			if(updateMargin || markupChanged || preferencesChanged)
			{
				this.AfterUpdateQuotePricingPreferences();
			}
		}

		internal void ClearPaytermChangeEventQueue()
		{
			// Delivers a queued payment term once a subscriber exists, then empties the queue so
			// it is sent only once.
			if (this.PaymentTermChange != null && this.m_oQueuedDefaultPayTerm != null)
			{
				this.PaymentTermChange(this.m_oQueuedDefaultPayTerm.PaymentTermsID, this.m_oQueuedDefaultPayTerm.PaymentTermCode);
				this.m_oQueuedDefaultPayTerm = null;
			}
		}
		
		private void cboContact_SelectionChangeCommitted(object sender, EventArgs e)
		{
			// SelectionChangeCommitted fires only for user selections, so only those are recorded
			// as client changes.
			CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(CommonLibrary.PerformanceData.OperationType.ClientChange, true, unchecked((ConfiguratorTypes)(-1)), 1, false);
		}

		private void ComboBoxContact_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(this.cboContact.SelectedItem != null)
			{
				// The reverse contact creation checkbox shows only on the unassigned entry when
				// reverse creation is allowed.
				this.contactsControl1.CreateContactCheckVisible = (this.cboContact.SelectedIndex == 0 && this.oAppObject.AppConfig.AllowReverseContactCreation);

				if (!fSettingText)
				{
					// Contact data counts as in use for any entry except the unassigned one.
					this.contactsControl1.UseContactDataChecked = (this.cboContact.SelectedIndex != 0);

					CommonLibrary.NameValue.NameGUID oNameGUID = (CommonLibrary.NameValue.NameGUID)this.cboContact.SelectedItem;
					SetContact(oNameGUID);
				}
			}
		}

		#endregion

		#region Required Data Check

		private void SetRequiredDataFieldValue(CommonLibrary.RequiredDataFieldName FieldName, string Value)
		{
			// Forwards required-field values from the contacts control to the host when
			// subscribed.
			if (SetRequiredDataValue != null)
				SetRequiredDataValue(FieldName, Value);
		}

		#endregion

		//Fire off the customer set
		private void CallCustomerSet(ZALDETIA.CommonLibrary.ClientsStruct newClient, bool settingDefaultCustomer)
		{
			bool keepQuoteDiscounts = false;
			// Nothing is raised while the programming points run their preload.
			if (CustomerSet != null && this.m_oProgrammingPoints.RunningPreload == false)
			{
				CustomerSet(newClient, settingDefaultCustomer, out keepQuoteDiscounts);
				if (keepQuoteDiscounts)
				{
					// When the previous contact had no brand discounts but the new one has some,
					// each new value is set to -101; otherwise the previous list replaces the new
					// one.
					if (m_oPreviousBrandDiscounts.Count == 0 && moQuote.clientinfo.ShipBrandDiscounts.Count > 0)
					{
						foreach (ZALDETIA.CommonLibrary.NameValue.clsNamefValue bd in moQuote.clientinfo.ShipBrandDiscounts)
						{
							bd.Value = -101;
						}
					}
					else
					{
						moQuote.clientinfo.ShipBrandDiscounts = m_oPreviousBrandDiscounts;
					}
				}
			}
		}

		#region ProjOwner combo box
		private void RebuildProjOwnerCombobox()
		{
			if(!m_bContactUseCustomSearch && !(oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
			{
				this.cboProjOwner.Items.Clear();

				CommonLibrary.NameValue.NameGUID oNoContact = new ZALDETIA.CommonLibrary.NameValue.NameGUID();
				oNoContact.Name = string.Format("({0})", CommonLibraryResources.Strings.Unassigned.ToLower());
				oNoContact.ID = System.Guid.Empty;

				this.cboProjOwner.Items.Add(oNoContact);

				// Unlike the contact combo, this list is requested without the shared contacts
				// flag.
				foreach (CommonLibrary.NameValue.NameGUID nameGUID in cContacts.ApplicationObject.LocalDataAccess.GetAllContacts())
				{
					this.cboProjOwner.Items.Add(nameGUID);
				}

				this.cboProjOwner.SelectedIndex = 0;
			}
		}

		private void SetProjOwnerComboBox()
		{
			if (m_oProjectOwner != null && m_oProjectOwner.ClientID != Guid.Empty)
			{
				foreach (CommonLibrary.NameValue.NameGUID NGRef in this.cboProjOwner.Items)
				{
					// Owners are matched by ship name, not ID, and the first match is selected;
					// with no match the selection stays where it was.
					if (NGRef.Name == this.m_oProjectOwner.ShipName)
                    {
						this.cboProjOwner.SelectedItem = NGRef;
						return;
                    }
				}
			}
			else
			{
				// An empty owner selects the unassigned entry.
				this.cboProjOwner.SelectedIndex = 0;
			}
		}

		private void butProjEditAndView_Click(object sender, System.EventArgs e)
		{
			SearchOrEditProjectOwner(ZALDETIA.CustomContactSearch.RequestType.ViewAndSelectProjectOwner);
		}

		private void butProjSearchAndCreate_Click(object sender, System.EventArgs e)
		{
			SearchOrEditProjectOwner(ZALDETIA.CustomContactSearch.RequestType.SearchForProjectOwner);
			UpdateContactAndProjectButtons();
		}
		
		void SearchOrEditProjectOwner(ZALDETIA.CustomContactSearch.RequestType typeOfCall)
		{
			ZALDETIA.CommonLibrary.ClientsStruct oNewContactInfo = new ZALDETIA.CommonLibrary.ClientsStruct();

			CustomContactSearchParameters parameters = new CustomContactSearchParameters();
			parameters.Request = typeOfCall;
			parameters.Quote = this.moQuote;
			parameters.AppObject = this.oAppObject;
			// The custom search, the server search form or the centralized search form supplies
			// the owner; cancelling any of them leaves an empty result that changes nothing.
			if (m_oCustomContactSearch != null && m_oCustomContactSearch.RequestServicesAvailable(parameters))
			{
				oNewContactInfo = m_oCustomContactSearch.DoRequest(parameters);
			}
			else if(oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts"))
			{
				CenterpointUI.FormContactSearch oForm = new CenterpointUI.FormContactSearch(this.ParentForm.Icon, oAppObject, true, false, false, true, true, true);
				oForm.AddNewContact += new CenterpointUI.FormContactSearch.OnAddContact(fcs_AddNewProjectOwner);
				
				if(oForm.ShowDialog() == DialogResult.OK)
				{
					oNewContactInfo = LoadContact(oForm.ContactID, true);
					SaveContact(oNewContactInfo, true, true);
				}
			}
			else
			{
				WeltaRia.CentralizedContacts.ISearchForm oSearchForm = WeltaRia.CentralizedContacts.CentralizedContacts.CreateCCSearchForm(this.oAppObject, this.ParentForm.Icon);

				Form f = (Form)oSearchForm;

				if(f.ShowDialog(this) == DialogResult.OK)
				{
					oNewContactInfo = oSearchForm.Contact;
				}
				f.Dispose();
			}

			if(oNewContactInfo != null && oNewContactInfo.ClientID != Guid.Empty)
			{
				// Text modes load the owner's full details; local mode resolves the owner by ID
				// and ship name.
				if(m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
				{
					this.SetProjectOwner(oNewContactInfo, true);
				}
				else
				{
					CommonLibrary.NameValue.NameGUID oNameGUID = new ZALDETIA.CommonLibrary.NameValue.NameGUID();
					oNameGUID.ID = oNewContactInfo.ClientID;
					oNameGUID.Name = oNewContactInfo.ShipName; 
					this.SetProjectOwner(oNameGUID);
				}
			}
		}

		private bool AddNewProjectOwner()
		{
			Guid contactId;
			return AddNewProjectOwner(out contactId, null);
		}

		/// <param name="contactID">ID of the created project owner</param>
		/// <param name="defaultData">pass in a non null clientstruct if you wish to have default form data</param>
		private bool AddNewProjectOwner(out Guid contactID, CommonLibrary.ClientsStruct defaultData)
		{
			bool success = true;
			// Starts from a copy of any default data the search form passed in.
			ZALDETIA.CommonLibrary.ClientsStruct oNewContactInfo = new ZALDETIA.CommonLibrary.ClientsStruct(defaultData, false);
			contactID = Guid.Empty;

			CustomContactSearchParameters parameters = new CustomContactSearchParameters();
			parameters.Request = RequestType.AddProjectOwner;
			parameters.Quote = this.moQuote;
			parameters.AppObject = this.oAppObject;
			if (m_oCustomContactSearch != null && m_oCustomContactSearch.RequestServicesAvailable(parameters))
			{
				oNewContactInfo = m_oCustomContactSearch.DoRequest(parameters);
			}
			else
			{
				ZALDETIA.LocalDataAccess.clsDataAccess oDataObject = oAppObject.LocalDataAccess;

				using (ZALDETIA.Contacts.frmContacts oForm = new ZALDETIA.Contacts.frmContacts(this.ParentForm.Icon, oDataObject, oAppObject.User, oAppObject.AppConfig.DiscountCodesVisible, oAppObject.UseCustomerListPriceCodes(System.Guid.Empty), oAppObject.AppConfig.SystemNameProjectOwnerSingular, oAppObject, m_oProgrammingPoints))
				{
					oForm.ContactsData = oNewContactInfo;

					if (oForm.ShowDialog() == DialogResult.OK)
					{
						oNewContactInfo = oForm.ContactsData;
						SaveContact(oNewContactInfo, true, false);
					}
					else
					{
						success = false;
					}
				}
			}

			// Reports false only when the local form was cancelled; a created owner is applied as
			// in a search.
			if (oNewContactInfo != null && oNewContactInfo.ClientID != Guid.Empty)
			{
				contactID = oNewContactInfo.ClientID;

				if(m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
				{
					this.SetProjectOwner(oNewContactInfo, true);
				}
				else
				{
					CommonLibrary.NameValue.NameGUID newContact = new ZALDETIA.CommonLibrary.NameValue.NameGUID();
					newContact.ID = oNewContactInfo.ClientID;
					newContact.Name = oNewContactInfo.ShipName;

					SetProjectOwner(newContact);
				}
			}

			return success;
		}

		private void SetProjectOwner(CommonLibrary.NameValue.NameGUID NewNameGUID)
		{
			// The old owner is kept so the contacts control is only updated when the owner really
			// changed.
			var oldProjectowner = this.moQuote.ProjectOwner; // Save the old project owner

			if (NewNameGUID != null && NewNameGUID.ID != Guid.Empty)
			{
				ZALDETIA.CommonLibrary.ClientsStruct ccInfo = this.LoadContact(NewNameGUID.ID, true);
				this.m_oProjectOwner = ccInfo;
				// The new owner records whether it is the same as the contact.
				this.m_oProjectOwner.ProjSameAsContact = this.chkProjContact.Checked;

				moQuote.ProjectOwner = this.m_oProjectOwner;

				if (!fSettingText)
				{
					this.SetQuoteDirty();
				}

				if(m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
				{
					this.txtProjOwner.Text = NewNameGUID.Name;
					// Tag holds the owner's Guid here but an empty NameGUID object when the owner
					// is cleared, so code reading Tag must accept both.
					this.txtProjOwner.Tag = NewNameGUID.ID;
				}
				else
				{
					SetProjOwnerComboBox();
				}
			}
			else
			{
				this.m_oProjectOwner = new ZALDETIA.CommonLibrary.ClientsStruct();
				moQuote.ProjectOwner = m_oProjectOwner;

				if(m_bContactUseCustomSearch || (oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
				{
					CommonLibrary.NameValue.NameGUID oNameGUID = new ZALDETIA.CommonLibrary.NameValue.NameGUID();
					oNameGUID.Name = "";
					oNameGUID.ID = System.Guid.Empty;

					this.txtProjOwner.Text = string.Format("({0})", CommonLibraryResources.Strings.Unassigned.ToLower());
					this.txtProjOwner.Tag = oNameGUID;
				}
				else
				{
					SetProjOwnerComboBox();
				}
			}

			// With project owner shipping on, the owner's shipping fields overwrite the contact's
			// when the contact is used as shipping, except on quotes that started as POs.
			if (oAppObject.AppConfig.UseProjectOwnerShippingInfo && !moQuote.StartedAsPO)
			{
				clientInfo = contactsControl1.ContactsData;
				if(clientInfo.UsedAsShipping)
				{
					clientInfo.OverrideShippingInfo(m_oProjectOwner);
				}
				contactsControl1.ContactsData = clientInfo;
			}

			// Serialized forms are compared, so an owner equal in content to the old one is not
			// pushed to the contacts control again.
			if (oldProjectowner == null || oldProjectowner.GetSerialization() != this.moQuote.ProjectOwner.GetSerialization())
			{
				this.contactsControl1.ProjectOwner = this.m_oProjectOwner;
			}

			if(this.ProjectOwnerSet != null)
			{
				// ProjectOwnerSet is raised on every call, even when the owner did not change.
				this.ProjectOwnerSet(this.m_oProjectOwner);
			}
		}

		public void SetProjectOwner(CommonLibrary.ClientsStruct oProjectOwner, bool loadProjectOwner)
		{
			bool isForecast = ((oAppObject.User.ValidateSecurity("CPCUser") || oAppObject.User.ValidateSecurity("CorporateAccountUser") || oAppObject.User.ValidateSecurity(oAppObject.AppConfig.ContractorSecuritySetting)));
			ZALDETIA.CommonLibrary.ClientsStruct oldProjectOwnerToBeRemoved = this.moQuote.ProjectOwner;

			string serialization;

			// Details are reloaded only when asked for and in custom search mode or for
			// forecast-style users; the reloaded data is used only if it has a shipping name.
			if (loadProjectOwner && (m_bContactUseCustomSearch || isForecast))
			{
				ZALDETIA.CommonLibrary.ClientsStruct shippingDetailedData = this.LoadContact(oProjectOwner.ClientID, true);
				serialization = shippingDetailedData.HaveShippingName ? shippingDetailedData.GetSerialization() : oProjectOwner.GetSerialization();
			}
			else
			{
				serialization = oProjectOwner.GetSerialization();
			}

			var newProjectOwnerValue = new CommonLibrary.ClientsStruct();
			// The owner stored on the quote is a new instance rebuilt from serialized text, not
			// the object passed in.
			newProjectOwnerValue.LoadSerialization(serialization);
			newProjectOwnerValue.ProjSameAsContact = this.chkProjContact.Checked;

			this.moQuote.ProjectOwner = this.m_oProjectOwner = newProjectOwnerValue;
			
			// Owner text prefers ship name before bill name, the reverse of the contact box; when
			// every name is empty the text is left unchanged.
			if (oAppObject.AppConfig.ForceUseOfQuoteContactName)
			{
				this.txtProjOwner.Text = this.moQuote.ProjectOwner.ContactName;
			}
			else if(this.moQuote.ProjectOwner.ShipName.Length > 0)
			{
				this.txtProjOwner.Text = this.moQuote.ProjectOwner.ShipName;
			}
			else if (moQuote.ProjectOwner.BillName.Length > 0)
			{
				this.txtProjOwner.Text = this.moQuote.ProjectOwner.BillName;
			}
			else if (this.moQuote.ProjectOwner.ContactName.Length > 0)
			{
				this.txtProjOwner.Text = this.moQuote.ProjectOwner.ContactName;
			}

			this.txtProjOwner.Tag = this.moQuote.ProjectOwner.ClientID;

			if(oAppObject.AppConfig.UseProjectOwnerShippingInfo)
			{
				clientInfo = contactsControl1.ContactsData;
				if(clientInfo.UsedAsShipping)
				{
					clientInfo.OverrideShippingInfo(this.m_oProjectOwner);
					// The shipping control is reloaded directly so it shows the owner's address at
					// once.
					contactsControl1.ShippingControl.LoadData(clientInfo);
				}
				contactsControl1.ContactsData = clientInfo;
			}

			//Set it to the contact control
			if (oldProjectOwnerToBeRemoved == null ||
				oldProjectOwnerToBeRemoved.GetSerialization() != this.moQuote.ProjectOwner.GetSerialization())
			{
				this.contactsControl1.ProjectOwner = this.m_oProjectOwner;
			}

			if(this.ProjectOwnerSet != null)
			{
				this.ProjectOwnerSet(this.m_oProjectOwner);
			}
		}

		private void chkProjContact_CheckedChanged(object sender, System.EventArgs e)
		{
			// Every change of the checkbox, by user or by code, runs the same state logic.
			ProjectContactCheckboxStateChange();
		}

		private void comboBoxProjOwner_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Programmatic selections during loading do not set the owner.
			if(this.cboProjOwner.SelectedItem != null && !fSettingText)
			{
				CommonLibrary.NameValue.NameGUID oNameGUID = (CommonLibrary.NameValue.NameGUID)this.cboProjOwner.SelectedItem;
				SetProjectOwner(oNameGUID);
			}
		}

		#endregion

		public ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
		{
			get { return this.moQuote; }
			set { this.moQuote = value; }
		}

		#region customer contact

		private void cbProjContact_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (cbProjContact.SelectedItem != null)
			{
				// The chosen contact person is stored on the working contact, and its integration
				// ID is cached when contact information is stored.
				this.clientInfo.CustomerContact = (CommonLibrary.CustomerContact)cbProjContact.SelectedItem;
				if (this.oAppObject.AppConfig.StoreQuoteContactInformation)
				{
					m_sCustomerContactIntegrationID = this.clientInfo.CustomerContact.IntegrationID;
				}
			}
			else if (this.clientInfo.CustomerContact == null)
			{
				this.clientInfo.CustomerContact = new CommonLibrary.CustomerContact();
			}
		}

		#endregion

		#region opportunity

		private void butOpportunitySearch_Click(object sender, System.EventArgs e)
		{
			ZALDETIA.CommonLibrary.Quotation.Opportunity oOpportunity = new ZALDETIA.CommonLibrary.Quotation.Opportunity();
			ZALDETIA.CommonLibrary.ClientsStruct customerInfo = new ZALDETIA.CommonLibrary.ClientsStruct();

			CustomContactSearchParameters parameters = new CustomContactSearchParameters();
			parameters.Quote = this.moQuote;
			parameters.AppObject = this.oAppObject;
			parameters.CustomerInfo = customerInfo;
			// Only custom search mode supplies opportunities; without services the user is told
			// the operation needs a connection.
			if (m_oCustomContactSearch.RequestServicesAvailable(parameters))
			{
				oOpportunity = m_oCustomContactSearch.OpportunityRequest(parameters);

				// An opportunity with a customer ID of -1 or less is ignored.
				if (oOpportunity.CustomerID > -1)
				{
					customerInfo = parameters.CustomerInfo;
					SetOpportunity(oOpportunity);

					OpportunitySet(oOpportunity);

					//MTG-7762 Only keep contact information if the user is not a 'contractor' and not a QE, and that system info is acquired
					bool KeepContactInfo = !(m_bContractorUser || m_bTwoStepUser || customerInfo == null || customerInfo.ClientID == Guid.Empty);

					if (KeepContactInfo)
					{
						// The lot number is kept across the copy of contact data into shipping,
						// which would otherwise replace it.
						var lot = customerInfo.Lot;
						SetContact(customerInfo);
						if (contactsControl1.ShippingControl.HasShippingAddress())
						{
							// An existing delivery address is overwritten only after the user
							// agrees.
							if (ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.DeliveryAddressOverwriteWarning, CenterpointQuoteControlsResources.Strings.ImportOpportunity, System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
							{
								customerInfo.ContactToShipping();
								customerInfo.Lot = lot;
								contactsControl1.ShippingControl.LoadData(customerInfo,false,false);
							}
						}
						else
						{
							customerInfo.ContactToShipping();
							customerInfo.Lot = lot;
							contactsControl1.ShippingControl.LoadData(customerInfo, false, false);
						}
						CallCustomerSet(customerInfo, false);
					}
					// The whole header is reloaded from the quote after an opportunity is
					// imported.
					UpdateQuoteHeader(moQuote, 1);
					return;
				}
			}
			else
			{
				System.Windows.Forms.MessageBox.Show(CenterpointQuoteControlsResources.Strings.YouAreCurrentlyNotOnlineAndCanNotPerformThisOperation, oAppObject.AppConfig.ApplicationName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
			}
		}

		private void SetOpportunity(ZALDETIA.CommonLibrary.Quotation.Opportunity Opportunity)
		{
			// The quote always takes the value, including null; the boxes show unassigned for null
			// or the ID "-1".
			moQuote.Opportunity = Opportunity;
			if (Opportunity != null && Opportunity.ID != "-1")
			{
				this.txtOpportunity.Text = Opportunity.ToString();
				this.txtOpportunityID.Text = Opportunity.ID.ToString();

			}
			else
			{
				txtOpportunity.Text = string.Format("({0})", CommonLibraryResources.Strings.Unassigned.ToLower());
				txtOpportunityID.Text = string.Format("({0})", CommonLibraryResources.Strings.Unassigned.ToLower());

			}
		}

		#endregion opportunity

		private bool KeepExistingData()
		{
			bool jobInfoDataExists = contactsControl1.HasJobInfoData();
			bool commentDataExists = contactsControl1.HasCommentData();

			// Asks only when job info or comment data exists, and returns true only for a Yes
			// answer.
			if (jobInfoDataExists || commentDataExists)
			{
				string msg = CenterpointQuoteControlsResources.Strings.DataIsPresentDoYouWishToKeepTheExistingData;
				string labels = "";

				if (jobInfoDataExists)
				{
					// The prompt begins "Job Info", "Job Info and Comment" or "Comment Info",
					// followed by the resource message.
					labels = "Job Info";
					if (commentDataExists)
					{
						labels += " and Comment";
					}
				}
				else
				{
					labels = "Comment Info";
				}

				 msg = labels + msg;
				 if (ZALDETIA.CommonLibrary.ZALDETIABox.Show(msg, CenterpointQuoteControlsResources.Strings.DataValidation, MessageBoxButtons.YesNo) == DialogResult.Yes)
				 {
					 return true;
				 }
				 else
				 {
					 return false;
				 }
			}
			else
			{
				return false;
			}
		}

		private void ProjectContactCheckboxStateChange()
		{
			if (this.chkProjContact.Checked)
			{
				// In local mode the owner combo is disabled while the owner is the contact and
				// enabled again when it is not.
				if (!m_bContactUseCustomSearch && !(oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
				{
					cboProjOwner.Enabled = false;
				}
			}
			else
			{
				bool fCanOverrideShippingData;

				if (ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.oAppObject.User.SecurityXML, "CustomersReadOnly"))
				{
					fCanOverrideShippingData = true;
				}
				else
				{
					fCanOverrideShippingData = ZALDETIA.User.UserSecurityParser.ValidateSecurity(this.oAppObject.User.SecurityXML, "CustomersEditOnly");

				}

				if (!m_bContactUseCustomSearch)
				{
					if (!(oAppObject.AppConfig.UseServerContacts && oAppObject.User.ValidateSecurity("UseServerContacts")))
					{
						cboProjOwner.Enabled = true;
					}
				}
			}

			// During loading only the combo state changes; the owner is not reset.
			if (fSettingText)
			{
				//It's just loading
				return;
			}

			//Fire off Custom Assembly event
			if (this.chkProjContact.Checked && m_bUseCustomInstallAt && oAppObject != null && oAppObject.NetworkIsAvailable)
			{
				CustomContactSearchParameters parameters = new CustomContactSearchParameters();
				parameters.Request = RequestType.customProjectOwnerInstallAtExists;
				parameters.Quote = this.moQuote;
				parameters.AppObject = this.oAppObject;
				parameters.CustomerInfo = this.clientInfo;
				parameters.InstallAtExists = false;

				m_oCustomContactSearch.DoRequest(parameters);

				// If no install-at record exists the box is cleared, which raises this handler
				// again on the unchecked path and clears the owner.
				if (!parameters.OptionalSuccessFlag)
				{
					chkProjContact.Checked = false;
					return;
				}
			}
			
			if(chkProjContact.Checked && this.clientInfo.ClientID != System.Guid.Empty)
			{
				// A checked box with a real contact makes the contact the owner, with full details
				// loaded; otherwise the owner is cleared.
				this.SetProjectOwner(this.clientInfo, true);
			}
			else
			{
				this.SetProjectOwner(new ZALDETIA.CommonLibrary.NameValue.NameGUID());
			}

			// Owner buttons depend on the checkbox, so they are recomputed after every change.
			UpdateContactAndProjectButtons();
		}
	}
}
