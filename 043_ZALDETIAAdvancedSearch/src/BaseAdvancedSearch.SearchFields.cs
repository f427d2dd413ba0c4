/*
 * Builds the set of fields offered by the advanced quote search by appending Field entries to
 * m_oSearch, based on application configuration, user security rights and instance flags.
 * InitializeSearchObject first adds one of two blocks of header fields: one when
 * UseAlternateFieldOrderOnAdvancedSearchForm is set, the other in every remaining case, including
 * no configuration. It then adds address fields, either as fixed shipping and billing sets or
 * through AddAddressSearchFields, depending on whether EnableSoldToSearch has entries. When
 * QuoteArchiveSearchFields is set, it limits the last constructor argument of many fields to the
 * names it lists. Last, the collection is sorted and each label has "Quote" replaced by the
 * configured system name.
 */
using System;
using System.Data.Sql;
using System.Collections.Generic;

using System.Windows.Forms;
using System.Resources;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using WeltaRia;

namespace ZALDETIA.AdvancedSearch
{
	public partial class BaseAdvancedSearch : IAdvancedSearch
	{
		/// <summary>
		/// Only appends to m_oSearch and never clears it, so m_oSearch must already exist, and
		/// calling this twice would add every field a second time. m_oAppConfig, m_AppObject,
		/// m_bManufacturer, m_bSearchArchive and the two display-name fields must be set before the
		/// call, because each one decides whether a field is added or what its label is.
		/// </summary>
		private void InitializeSearchObject()
		{
			// flag is true only when a configuration exists and its archive field list is
			// non-empty. With no list, every field that consults flag gets true as its last
			// argument, so an absent list leaves those fields switched on instead of off.
			bool flag = (m_oAppConfig != null) && !string.IsNullOrEmpty(m_oAppConfig.QuoteArchiveSearchFields);
			System.Collections.Generic.List<string> list = new System.Collections.Generic.List<string>();
			if (flag)
			{
				// The split does no trimming, so entries must match field names exactly. For
				// example, "PONumber,OrderDate" yields ["PONumber", "OrderDate"], which gives the
				// PONumber and OrderDate fields true and the ShipDate field false. The value
				// "PONumber, OrderDate" would instead yield " OrderDate", which matches nothing.
				foreach (string item in m_oAppConfig.QuoteArchiveSearchFields.Split(','))
				{
					list.Add(item);
				}
			}

			// The configuration is known to be non-null inside this branch. That is why later
			// lines here can read ShowLotSearchForm and similar flags directly, even though some
			// conditions still repeat the null check.
			if (m_oAppConfig != null && m_oAppConfig.UseAlternateFieldOrderOnAdvancedSearchForm)
			{
				// Client integration IDs come first in this ordering and always use the configured
				// search name as the label. The default branch falls back to a resource string
				// only when there is no configuration, which cannot happen here.
				m_oSearch.Add(new Field(m_oAppConfig.ClientIntegrationIDSearchName, FieldName.ClientIntegrationID, "Clients", "", true, true, true));
				if (m_oAppConfig.ShowClientIntegrationID2FieldInAdvancedSearch)
				{
					m_oSearch.Add(new Field(m_oAppConfig.ClientIntegrationID2SearchName, FieldName.ClientIntegrationID2, "Clients", "", true, true, true));
				}

				// Dealer systems get a different label for the same QuoteNumber field. The field
				// name and table stay identical, so only the caption changes.
				if (m_oAppConfig != null && m_oAppConfig.DealerSystem)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.DealerQuoteNumber, FieldName.QuoteNumber, "Quotes", "", true, true, true));
				}
				else
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteNumber, FieldName.QuoteNumber, "Quotes", "", true, true, true));
				}
				// The client and user fields ignore the archive list and always pass true as their
				// last argument.
				m_oSearch.Add(new Field(m_sClientDisplayName, FieldName.ClientID, "Quotes", "", true, true, true));
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.UserName, FieldName.UserID, "Quotes", "", true, true, true));
				// Only users who pass this security check get the tablet quote type field. It is
				// the only field in either branch created with the default value "0", and both of
				// its trailing flags are false.
				if (m_AppObject != null && m_AppObject.User.ValidateSecurity("CenterpointOnlyQuoteSearch"))
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.TabletQuoteType, FieldName.TabletQuoteType, "Quotes", "0", true, false, false));
				}
				// Date fields are flagged with IsDate after construction. The constructor has no
				// parameter for it, so IsDate must be set before the field is added.
				Field cdField1 = new Field(BaseAdvancedSearchResources.Strings.CreationDate, FieldName.CreationDate, "Quotes", "", true, true, flag ? list.Contains(FieldName.CreationDate) : true);
				cdField1.IsDate = true;
				m_oSearch.Add(cdField1);
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteName, FieldName.QuoteName, "Quotes", "", true, true, flag ? list.Contains(FieldName.QuoteName) : true));
				if (m_oAppConfig != null && m_oAppConfig.ShowQuoteStatusTab)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.Status, FieldName.Status, "Quotes", "", true, true, flag ? list.Contains(FieldName.Status) : true));
				}
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.ProjectName, FieldName.ProjectName, "Quotes", "", true, true, flag ? list.Contains(FieldName.ProjectName) : true));
				// The single QuoteAddress field appears only when sold-to search is off. When
				// EnableSoldToSearch has entries, the per-table address fields added near the end
				// of the method take its place, so the two never appear together.
				if (m_oAppConfig == null || m_oAppConfig.EnableSoldToSearch.Count == 0)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteAddress, FieldName.QuoteAddress, "Quotes", "", true, true, flag ? list.Contains(FieldName.QuoteAddress) : true));
				}
				// && binds tighter than ||, so this reads as (config present and not a dealer
				// system) or no config. In practice the contact name field is added for every
				// non-dealer setup.
				if (m_oAppConfig != null && !m_oAppConfig.DealerSystem || m_oAppConfig == null)
				{
					m_oSearch.Add(new Field(m_sContactDisplayName, FieldName.ContactName, "Quotes", "", true, true, flag ? list.Contains(FieldName.ContactName) : true));
				}
				// The contact ID field is added unconditionally. Its sixth argument is false,
				// unlike the contact name field above.
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.Contact, FieldName.CustomerContactID, "Quotes", "", true, false, true));

				if (m_oAppConfig != null && m_oAppConfig.ShowIntegrationIDOnSearchForm)
				{
					m_oSearch.Add(new Field(m_oAppConfig.QuoteIntegrationIDSearchName, FieldName.IntegrationID, "Quotes", "", true, true, flag ? list.Contains(FieldName.IntegrationID) : true));
				}
				if (m_oAppConfig != null && m_oAppConfig.ShowIntegrationID2OnSearchForm)
				{
					m_oSearch.Add(new Field(m_oAppConfig.QuoteIntegrationID2SearchName, FieldName.IntegrationID2, "Quotes", "", true, true, flag ? list.Contains(FieldName.IntegrationID2) : true));
				}

				if (m_oAppConfig != null && m_oAppConfig.ShowCustomQuoteStatusTab)
				{
					m_oSearch.Add(new Field(m_oAppConfig.CustomQuoteStatusName, "CustomQuoteStatus", "Quotes", "", true, true, flag ? list.Contains("CustomQuoteStatus") : true));
				}

				// The PO number label comes from configuration when one exists and from resources
				// otherwise. The else path cannot be reached inside this branch but does run in
				// the default branch.
				if (m_oAppConfig != null && !m_oAppConfig.DealerSystem || m_oAppConfig == null)
				{
					if (m_oAppConfig != null)
					{
						m_oSearch.Add(new Field(m_oAppConfig.QuotePONumberSearchName, "PONumber", "Quotes", "", true, true, flag ? list.Contains("PONumber") : true));
					}
					else
					{
						m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.PONumber, "PONumber", "Quotes", "", true, true, flag ? list.Contains("PONumber") : true));
					}
				}
				// DealerPONumber is added whenever the sold-to tab setting is anything other than
				// Shown, whether or not this is a dealer system.
				if (m_oAppConfig != null && m_oAppConfig.ShowPONumberFieldInQuoteSoldToTab != ControlStateEnum.Shown)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.DealerPONumber, "DealerPONumber", "Quotes", "", true, true, flag ? list.Contains("DealerPONumber") : true));
				}
				
				// These three fields are created with a sixth argument of false. Their last
				// argument still follows the archive list, keyed on their own field names.
				m_oSearch.Add(new Field("JDE Sales Order Number", "Field4", "Quotes", "", true, false, flag ? list.Contains("Field4") : true));
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.OrderDate, "OrderDate", "Quotes", "", true, false, flag ? list.Contains("OrderDate") : true));
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.ShipDate, "ShipDate", "Quotes", "", true, false, flag ? list.Contains("ShipDate") : true));
				
				// The Lot field's archive switch is looked up under the list entry
				// "QuoteShippingLot", not under its field name "Lot". A list must use that entry
				// to turn this field on. The Block and Model fields below ignore the list.
				if (m_oAppConfig.ShowLotSearchForm)
				{
					m_oSearch.Add(new Field("Lot / Unit", "Lot", "Quotes", "", true, true, flag ? list.Contains("QuoteShippingLot") : true));
				}

				if (m_oAppConfig.ShowBlockSearchForm)
				{
					m_oSearch.Add(new Field("Block / Building", "Block", "Quotes", "", true, true, true));
				}

				if (m_oAppConfig.ShowModelSearchForm)
				{
					m_oSearch.Add(new Field("Model", "Model", "Quotes", "", true, true, true));
				}
				
				// These two fields use their FieldName constant as both label and field name. The
				// label still goes through the "Quote" rename at the end of the method.
				m_oSearch.Add(new Field(FieldName.HasLinesThatHaveNotBeenOrdered, FieldName.HasLinesThatHaveNotBeenOrdered, "Quotes", "", true, false, true));
				m_oSearch.Add(new Field(FieldName.HasNoManufacturerLines, FieldName.HasNoManufacturerLines, "Quotes", "", true, false, true));
				// The UpdatingProjectTree entry takes the enum member's name as both label and
				// field name. It has no table, and its fifth and sixth arguments are both false.
				string sUpdatingProjectTreeFieldName = BaseAdvancedSearch.FieldNameType.UpdatingProjectTree.ToString();
				m_oSearch.Add(new Field(sUpdatingProjectTreeFieldName, sUpdatingProjectTreeFieldName, "", "", false, false, true));
				// Vendor fields have no table name, and their last argument is false, so the
				// archive list does not affect them.
				if (m_oAppConfig != null && m_oAppConfig.DealerSystem)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.VendorName, FieldName.VendorName, "", "", true, true, false));
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.VendorQuoteNumber, FieldName.VendorQuoteNumber, "", "", true, true, false));
				}

				// The Company field needs an application object and a non-manufacturer instance,
				// and the user must hold neither of the two security rights checked here. If the
				// user holds either right, the field is left out.
				if (m_AppObject != null && !m_bManufacturer && !m_AppObject.User.ValidateSecurity("TwoStepUser") && !m_AppObject.User.ValidateSecurity("TwoStep"))
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.Company, FieldName.TwoStepCompanyID, "Quotes", string.Empty, true, true, true));
				}

				// This does the same as the separate IsDate assignment used for the creation date.
				// The last argument is fixed at false rather than taken from the archive list.
				Field cdField2 = new Field(BaseAdvancedSearchResources.Strings.LastModifiedDate, FieldName.LastServerUpdate, "Quotes", "", true, true, false) { IsDate = true };
				m_oSearch.Add(cdField2);
				string quoteTypeTitle = BaseAdvancedSearchResources.Strings.QuoteType;
				m_oSearch.Add(new Field(quoteTypeTitle, "ChildType", "Quotes", string.Empty, true, true, true));
			}
			else {
				// The default branch runs when the alternate order is off or there is no
				// configuration at all. Some of its conditions therefore also accept a null
				// configuration, and where a label would come from configuration they use resource
				// strings instead.
				if (m_oAppConfig != null && !m_oAppConfig.DealerSystem || m_oAppConfig == null)
				{
					if (m_oAppConfig != null)
					{
						m_oSearch.Add(new Field(m_oAppConfig.QuotePONumberSearchName, "PONumber", "Quotes", "", true, true, flag ? list.Contains("PONumber") : true));
					}
					else
					{
						m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.PONumber, "PONumber", "Quotes", "", true, true, flag ? list.Contains("PONumber") : true));
					}
				}
				// As in the alternate branch, DealerPONumber depends only on the sold-to tab
				// setting not being Shown, and it is skipped when there is no configuration.
				if (m_oAppConfig != null && m_oAppConfig.ShowPONumberFieldInQuoteSoldToTab != ControlStateEnum.Shown)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.DealerPONumber, "DealerPONumber", "Quotes", "", true, true, flag ? list.Contains("DealerPONumber") : true));
				}
				// Same label switch as in the alternate branch: dealer systems use the dealer
				// quote number caption.
				if (m_oAppConfig != null && m_oAppConfig.DealerSystem)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.DealerQuoteNumber, FieldName.QuoteNumber, "Quotes", "", true, true, true));
				}
				else
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteNumber, FieldName.QuoteNumber, "Quotes", "", true, true, true));
				}
				if (m_AppObject != null && m_AppObject.User.ValidateSecurity("CenterpointOnlyQuoteSearch"))
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.TabletQuoteType, FieldName.TabletQuoteType, "Quotes", "0", true, false, false));
				}
				if (m_oAppConfig != null && m_oAppConfig.ShowIntegrationIDOnSearchForm)
				{
					m_oSearch.Add(new Field(m_oAppConfig.QuoteIntegrationIDSearchName, FieldName.IntegrationID, "Quotes", "", true, true, flag ? list.Contains(FieldName.IntegrationID) : true));
				}
				if (m_oAppConfig != null && m_oAppConfig.ShowIntegrationID2OnSearchForm)
				{
					m_oSearch.Add(new Field(m_oAppConfig.QuoteIntegrationID2SearchName, FieldName.IntegrationID2, "Quotes", "", true, true, flag ? list.Contains(FieldName.IntegrationID2) : true));
				}

				if (m_oAppConfig != null && m_oAppConfig.ShowCustomQuoteStatusTab)
				{
					m_oSearch.Add(new Field(m_oAppConfig.CustomQuoteStatusName, "CustomQuoteStatus", "Quotes", "", true, true, flag ? list.Contains("CustomQuoteStatus") : true));
				}

				// Unlike the alternate branch, the status field is also added when there is no
				// configuration, not only when ShowQuoteStatusTab is set.
				if ((m_oAppConfig != null && m_oAppConfig.ShowQuoteStatusTab) || m_oAppConfig == null)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.Status, FieldName.Status, "Quotes", "", true, true, flag ? list.Contains(FieldName.Status) : true));
				}
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.ProjectName, FieldName.ProjectName, "Quotes", "", true, true, flag ? list.Contains(FieldName.ProjectName) : true));
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteName, FieldName.QuoteName, "Quotes", "", true, true, flag ? list.Contains(FieldName.QuoteName) : true));
				// With no configuration, the client integration ID takes its label from resources.
				// The second client integration ID is added only when configuration explicitly
				// enables it.
				if (m_oAppConfig != null)
				{
					m_oSearch.Add(new Field(m_oAppConfig.ClientIntegrationIDSearchName, FieldName.ClientIntegrationID, "Clients", "", true, true, true));
				}
				else
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.ClientIntegrationID, FieldName.ClientIntegrationID, "Clients", "", true, true, true));
				}
				if (m_oAppConfig != null && m_oAppConfig.ShowClientIntegrationID2FieldInAdvancedSearch)
				{
					m_oSearch.Add(new Field(m_oAppConfig.ClientIntegrationID2SearchName, FieldName.ClientIntegrationID2, "Clients", "", true, true, true));
				}
				// Same rule as in the alternate branch: a null configuration or an empty
				// EnableSoldToSearch keeps the single QuoteAddress field.
				if (m_oAppConfig == null || m_oAppConfig.EnableSoldToSearch.Count == 0)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.QuoteAddress, FieldName.QuoteAddress, "Quotes", "", true, true, flag ? list.Contains(FieldName.QuoteAddress) : true));
				}
				m_oSearch.Add(new Field(m_sClientDisplayName, FieldName.ClientID, "Quotes", "", true, true, true));
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.UserName, FieldName.UserID, "Quotes", "", true, true, true));

				// Identical to the three fields in the alternate branch, including the
				// archive-list keys.
				m_oSearch.Add(new Field("JDE Sales Order Number", "Field4", "Quotes", "", true, false, flag ? list.Contains("Field4") : true));
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.OrderDate, "OrderDate", "Quotes", "", true, false, flag ? list.Contains("OrderDate") : true));
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.ShipDate, "ShipDate", "Quotes", "", true, false, flag ? list.Contains("ShipDate") : true));
				// cdField is declared here and reused further down for the last-modified date.
				Field cdField = new Field(BaseAdvancedSearchResources.Strings.CreationDate, FieldName.CreationDate, "Quotes", "", true, true, flag ? list.Contains(FieldName.CreationDate) : true);
				cdField.IsDate = true;
				m_oSearch.Add(cdField);

				// The Lot, Block and Model flags can only be read from a configuration, so a null
				// configuration skips all three. The Lot field again checks the archive list under
				// "QuoteShippingLot".
				if (m_oAppConfig != null)
				{

					if (m_oAppConfig.ShowLotSearchForm)
					{
						m_oSearch.Add(new Field("Lot / Unit", "Lot", "Quotes", "", true, true, flag ? list.Contains("QuoteShippingLot") : true));
					}

					if (m_oAppConfig.ShowBlockSearchForm)
					{
						m_oSearch.Add(new Field("Block / Building", "Block", "Quotes", "", true, true, true));
					}

					if (m_oAppConfig.ShowModelSearchForm)
					{
						m_oSearch.Add(new Field("Model", "Model", "Quotes", "", true, true, true));
					}
				}

				// Here the contact name field needs a non-null, non-dealer configuration. A null
				// configuration leaves it out, unlike the alternate branch's condition.
				if (m_oAppConfig != null && !m_oAppConfig.DealerSystem)
				{
					m_oSearch.Add(new Field(m_sContactDisplayName, FieldName.ContactName, "Quotes", "", true, true, flag ? list.Contains(FieldName.ContactName) : true));
				}
				m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.Contact, FieldName.CustomerContactID, "Quotes", "", true, false, true));
				m_oSearch.Add(new Field(FieldName.HasLinesThatHaveNotBeenOrdered, FieldName.HasLinesThatHaveNotBeenOrdered, "Quotes", "", true, false, true));
				m_oSearch.Add(new Field(FieldName.HasNoManufacturerLines, FieldName.HasNoManufacturerLines, "Quotes", "", true, false, true));
				// EarliestLRD is added only in the default branch, with its own name as the label,
				// a sixth argument of false and a fixed true last argument.
				m_oSearch.Add(new Field("EarliestLRD", "EarliestLRD", "Quotes", "", true, false, true));
				string sUpdatingProjectTreeFieldName = BaseAdvancedSearch.FieldNameType.UpdatingProjectTree.ToString();
				m_oSearch.Add(new Field(sUpdatingProjectTreeFieldName, sUpdatingProjectTreeFieldName, "", "", false, false, true));
				if (m_oAppConfig != null && m_oAppConfig.DealerSystem)
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.VendorName, FieldName.VendorName, "", "", true, true, false));
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.VendorQuoteNumber, FieldName.VendorQuoteNumber, "", "", true, true, false));
				}

				if (m_AppObject != null && !m_bManufacturer && !m_AppObject.User.ValidateSecurity("TwoStepUser") && !m_AppObject.User.ValidateSecurity("TwoStep"))
				{
					m_oSearch.Add(new Field(BaseAdvancedSearchResources.Strings.Company, FieldName.TwoStepCompanyID, "Quotes", string.Empty, true, true, true));
				}

				// QuoteShell is also added only in the default branch. Its last two arguments are
				// false.
				m_oSearch.Add(new Field("QuoteShell", "QuoteShell", "Quotes", "", true, false, false));
				cdField = new Field(BaseAdvancedSearchResources.Strings.LastModifiedDate, FieldName.LastServerUpdate, "Quotes", "", true, true, false) { IsDate = true };
				m_oSearch.Add(cdField);
                string quoteTypeTitle = BaseAdvancedSearchResources.Strings.QuoteType;
                m_oSearch.Add(new Field(quoteTypeTitle, "ChildType", "Quotes", string.Empty, true, true, true));
            }

			// Fixed shipping and billing address fields require a non-archive search, a
			// configuration with SwitchToLatestDBSchemaVersion set, and an empty
			// EnableSoldToSearch. The block at the end of the method requires EnableSoldToSearch
			// to have entries, so at most one of the two ever runs.
			if (!m_bSearchArchive && m_oAppConfig != null && m_oAppConfig.SwitchToLatestDBSchemaVersion && m_oAppConfig.EnableSoldToSearch.Count == 0)
			{ 
				// Each shipping field is tagged with the shipping filter tab before it is added.
				// The fd variable is reused for each new instance, so each Add receives a distinct
				// Field.
				Field fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingName, FieldName.QSAName, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingAddress1, FieldName.QSAAddress, "QuoteShippingAddress", string.Empty, true, true, flag ? list.Contains("QuoteShippingAddress") : true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingAddress2, FieldName.QSAAddress2, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingAddress3, FieldName.QSAAddress3, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingCity, FieldName.QSACity, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingCounty, FieldName.QSACounty, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingState, FieldName.QSAState, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingCountry, FieldName.QSACountry, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingZip, FieldName.QSAPostalCode, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingPhone, FieldName.QSAPhone, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				Field tmpMobileShippingField = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingMobilePhone, FieldName.QSAMobile, "QuoteShippingAddress", string.Empty, true, true, true);
				tmpMobileShippingField.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(tmpMobileShippingField);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingFax, FieldName.QSAFax, "QuoteShippingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(fd);
				Field tmpEmailShippingField = new Field(BaseAdvancedSearchResources.Strings.QuoteShippingEmail, FieldName.QSAEmail, "QuoteShippingAddress", string.Empty, true, true, true);
				tmpEmailShippingField.FilterTab = QuoteSearchFilterTabs.ShippingTab;
				m_oSearch.Add(tmpEmailShippingField);

				// Custom shipping fields exist only when the quote header configuration is present
				// and holds an entry for the matching key. A missing key or a null entry skips
				// that field.
				if (m_oAppConfig.baseQuoteHeaderConfiguration != null)
				{
					if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey(FieldName.ShippingLot))
					{
						ApplicationConfiguration.BaseQuoteHeaderField lotTitle = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues[FieldName.ShippingLot];
                        if (lotTitle != null)
                        {
                            // A configured header field name overrides the resource label, and an
                            // empty or null name falls back to it. For example, a header entry
                            // named "Unit" gives the shipping lot field the label "Unit".
                            fd = new Field(!string.IsNullOrEmpty(lotTitle.Name) ? lotTitle.Name : BaseAdvancedSearchResources.Strings.QuoteShippingLot, FieldName.QSALot, "QuoteShippingAddress", string.Empty, true, true, true);
                            fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
                            m_oSearch.Add(fd);
						}
					}

					if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey(FieldName.ShippingCustomField1))
					{
						ApplicationConfiguration.BaseQuoteHeaderField shippingCustomField1Title = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues[FieldName.ShippingCustomField1];
						if (shippingCustomField1Title != null)
						{
                            fd = new Field(!string.IsNullOrEmpty(shippingCustomField1Title.Name) ? shippingCustomField1Title.Name : BaseAdvancedSearchResources.Strings.QuoteShippingCustomField1, FieldName.QSACustomField1, "QuoteShippingAddress", string.Empty, true, true, true);
                            fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
                            m_oSearch.Add(fd);
						}
					}

					if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey(FieldName.ShippingCustomField2))
					{
						ApplicationConfiguration.BaseQuoteHeaderField shippingCustomField2Title = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues[FieldName.ShippingCustomField2];
						if (shippingCustomField2Title != null)
						{
                            fd = new Field(!string.IsNullOrEmpty(shippingCustomField2Title.Name) ? shippingCustomField2Title.Name : BaseAdvancedSearchResources.Strings.QuoteShippingCustomField2, FieldName.QSACustomField2, "QuoteShippingAddress", string.Empty, true, true, true);
                            fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
                            m_oSearch.Add(fd);
						}
					}

					if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey(FieldName.ShippingCustomField3))
					{
						ApplicationConfiguration.BaseQuoteHeaderField shippingCustomField3Title = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues[FieldName.ShippingCustomField3];
						if (shippingCustomField3Title != null)
						{
							// The same fallback as the fields above, split into a separate title
							// variable: an empty or null configured name uses the resource string.
							string title = System.String.IsNullOrEmpty(shippingCustomField3Title.Name) ? BaseAdvancedSearchResources.Strings.QuoteShippingCustomField3 : shippingCustomField3Title.Name;
                            fd = new Field(title, FieldName.QSACustomField3, "QuoteShippingAddress", string.Empty, true, true, true);
                            fd.FilterTab = QuoteSearchFilterTabs.ShippingTab;
                            m_oSearch.Add(fd);
						}
					}
				}

				// Billing fields repeat the fixed shipping pattern under the billing filter tab.
				// Here the last argument is always true, with no archive-list check.
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingName, FieldName.QBAName, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingAddress1, FieldName.QBAAddress1, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingAddress2, FieldName.QBAAddress2, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingAddress3, FieldName.QBAAddress3, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingCity, FieldName.QBACity, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingCounty, FieldName.QBACounty, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingState, FieldName.QBAState, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingCountry, FieldName.QBACountry, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingZip, FieldName.QBAPostalCode, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingPhone, FieldName.QBAPhone, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				Field tmpMobileBillingField = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingMobilePhone, FieldName.QBAMobile, "QuoteBillingAddress", string.Empty, true, true, true);
				tmpMobileBillingField.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(tmpMobileBillingField);
				fd = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingFax, FieldName.QBAFax, "QuoteBillingAddress", string.Empty, true, true, true);
				fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(fd);
				Field tmpEmailBillingField = new Field(BaseAdvancedSearchResources.Strings.QuoteBillingEmail, FieldName.QBAEmail, "QuoteBillingAddress", string.Empty, true, true, true);
				tmpEmailBillingField.FilterTab = QuoteSearchFilterTabs.BillingTab;
				m_oSearch.Add(tmpEmailBillingField);

				// Billing has only three optional custom fields and no lot entry. They follow the
				// same rule: present key, non-null entry, configured name or resource fallback.
				if (m_oAppConfig.baseQuoteHeaderConfiguration != null)
				{
					if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey(FieldName.BillingCustomField1))
					{
						ApplicationConfiguration.BaseQuoteHeaderField billingCustomField1Title = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues[FieldName.BillingCustomField1];
						if (billingCustomField1Title != null)
						{
                            fd = new Field(!string.IsNullOrEmpty(billingCustomField1Title.Name) ? billingCustomField1Title.Name : BaseAdvancedSearchResources.Strings.QuoteBillingCustomField1, FieldName.QBACustomField1, "QuoteBillingAddress", string.Empty, true, true, true);
                            fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
                            m_oSearch.Add(fd);
						}
					}

					if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey(FieldName.BillingCustomField2))
					{
						ApplicationConfiguration.BaseQuoteHeaderField billingCustomField2Title = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues[FieldName.BillingCustomField2];
						if (billingCustomField2Title != null)
						{
                            fd = new Field(!string.IsNullOrEmpty(billingCustomField2Title.Name) ? billingCustomField2Title.Name : BaseAdvancedSearchResources.Strings.QuoteBillingCustomField2, FieldName.QBACustomField2, "QuoteBillingAddress", string.Empty, true, true, true);
                            fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
                            m_oSearch.Add(fd);
						}
					}

					if (m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey(FieldName.BillingCustomField3))
					{
						ApplicationConfiguration.BaseQuoteHeaderField billingCustomField3Title = m_oAppConfig.baseQuoteHeaderConfiguration.ConfigValues[FieldName.BillingCustomField3];
						if (billingCustomField3Title != null)
						{
                            fd = new Field(!string.IsNullOrEmpty(billingCustomField3Title.Name) ? billingCustomField3Title.Name : BaseAdvancedSearchResources.Strings.QuoteBillingCustomField3, FieldName.QBACustomField3, "QuoteBillingAddress", string.Empty, true, true, true);
                            fd.FilterTab = QuoteSearchFilterTabs.BillingTab;
                            m_oSearch.Add(fd);
						}
					}
				}
 			}
			// With sold-to search enabled, AddAddressSearchFields returns the field lists for five
			// address tables, each paired with its field prefix. This path does not depend on
			// SwitchToLatestDBSchemaVersion.
			if (!m_bSearchArchive && m_oAppConfig != null && m_oAppConfig.EnableSoldToSearch.Count > 0)
			{
				m_oSearch.AddRange(AddAddressSearchFields("QuoteBillingAddress", "QBA"));
				// Only the shipping table passes the extra true argument. The billing and the
				// three sold-to tables use the default for that argument.
				m_oSearch.AddRange(AddAddressSearchFields("QuoteShippingAddress", "QSA", true));
				m_oSearch.AddRange(AddAddressSearchFields("QuoteSoldToBillingAddress", "QSBA"));
				m_oSearch.AddRange(AddAddressSearchFields("QuoteSoldToShippingAddress", "QSSA"));
				m_oSearch.AddRange(AddAddressSearchFields("QuoteSoldToJobInfoAddress", "QSJIA"));
			}
			
			// Sorting happens after every add, so the order in which the two branches add fields
			// only matters for whatever SortFields does not reorder.
			m_oSearch.SortFields();

			// The rename runs over the sorted list, so it also changes labels that came from
			// configuration or from FieldName constants, whenever they contain "Quote".
			foreach (Field field in m_oSearch.FieldsList)
			{
				// swap labels to use correct config system name for quote
                string TempText = field.DisplayText;
                if (TempText != null)
                {
                 // string.Replace is case-sensitive and replaces every occurrence. With a system
                 // name of "Order", "Quote Name" becomes "Order Name" and "QuoteShell" becomes
                 // "OrderShell", while a lowercase "quote" is left as it is. With no application
                 // object, labels stay unchanged.
                 if (m_AppObject != null)
	                   field.DisplayText = TempText.Replace("Quote", m_AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                }
            }
        }
    }

}
