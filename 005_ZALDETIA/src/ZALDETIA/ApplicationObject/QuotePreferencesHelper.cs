/*
 * Builds and rewrites the Preferences XML held on a quote. SetQuotePreferences runs the full path:
 * it loads client preferences and pricing profile, sets the two-step company, merges company and
 * two-step markups, merges the user's stored preferences, writes the XML, and then filters it down
 * to the preference groups the user and client may use. The other methods rebuild the XML from the
 * quote's own properties, clear its pricing profile, or write a disclaimer node straight into the
 * XML. A static lock guards the user-preference copy when the application runs in vendor mode.
 */
using System.Collections.Generic;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;

namespace ZALDETIA.ApplicationObject
{
	public static class QuotePreferencesHelper
	{
		/// <summary>
		/// Held only by CopyUserPreferencesToQuote, and only when VendorMode is on.
		/// </summary>
		private static object m_oLockObject = new object();

		/// <summary>
		/// TwoStepCompanyID must be set on the quote before GetCompanyAndTwoStepPreferences reads
		/// it. The final filter runs with includeUserSecurityCheck true, so each secured group is
		/// checked against the user.
		/// </summary>
		public static void SetQuotePreferences(clsQuotation quote, clsApplicationObject appObject)
		{
			QuotingPreferences prefs = GetClientPreferences(quote, appObject);
			// Either of the two permissions counts as a two-step user.
			bool validateTwoStep = appObject.User.ValidateSecurity("TwoStepUser") || appObject.User.ValidateSecurity("TwoStep");
			quote.TwoStepCompanyID = appObject.DataAccess.GetDefaultTwoStepCompanyID(
				appObject.User.UserID, validateTwoStep, quote.ClientID
			);
			prefs.Merge(GetCompanyAndTwoStepPreferences(quote, appObject));
			// The two-step values are passed on their own because CopyUserPreferencesToQuote
			// writes them back after merging the stored user preferences.
			CopyUserPreferencesToQuote(
				quote, prefs.TwoStepMarkupAmt, prefs.TwoStepMarkupPct, prefs, appObject
			);
			FilterQuotePreferences(quote, true, appObject);
		}

		/// <summary>
		/// Get the client preferences from the database and set the client's pricing profile on the quote
		/// </summary>
		public static QuotingPreferences GetClientPreferences(clsQuotation quote, clsApplicationObject appObject)
		{
			QuotingPreferences prefs = appObject.DataAccess.GetClientPreferences(quote.ClientID);
			// PricingProfileID is nullable; a null or zero ID fails the comparison and leaves the
			// quote's pricing profile unchanged.
			if (prefs.PricingProfileID > 0) {
				quote.PricingProfile = appObject.DataAccess.GetPricingProfile(prefs.PricingProfileID.Value);
			}
			return prefs;
		}

		public static QuotingPreferences GetCompanyAndTwoStepPreferences(clsQuotation quote, clsApplicationObject appObject)
		{
			// Two-step markups are layered: the user's values first, then the company's where set,
			// then the user-to-company link's where set. Example: user pct 10, company pct 15,
			// link pct unset gives 15.
			QuotingPreferences results = new QuotingPreferences();
			if (appObject != null) {
				if (appObject.User != null) {
					results.TwoStepMarkupAmt = appObject.User.TwoStepMarkupAmt;
					results.TwoStepMarkupPct = appObject.User.TwoStepMarkupPct;
				}
				if (quote.TwoStepCompanyID != System.Guid.Empty) {
					List<UserToTwoStepCompany> oUserToTwoStepCompanies = null;
					ParadigmPlus.WebCommon.TwoStepCompanyData oCompany = null;
					// With no local data access, the company and links come from the remote SQL
					// access.
					if (appObject.LocalDataAccess == null) {
						oCompany = appObject.RemoteDataAccessSQL.GetCompany(quote.TwoStepCompanyID);
						oUserToTwoStepCompanies = appObject.RemoteDataAccessSQL.GetTwoStepCompaniesForUser(appObject.User.UserID, quote.ClientID);
					}
					else {
						oCompany = appObject.DataAccess.GetCompany(quote.TwoStepCompanyID);
						oUserToTwoStepCompanies = appObject.DataAccess.GetTwoStepCompaniesForUser(appObject.User.UserID, quote.ClientID);
					}

					if (oCompany != null) {
						if (oCompany.TwoStepMarkupAmt.HasValue)
							results.TwoStepMarkupAmt = decimal.ToSingle(oCompany.TwoStepMarkupAmt.Value);
						if (oCompany.TwoStepMarkupPct.HasValue)
							results.TwoStepMarkupPct = decimal.ToSingle(oCompany.TwoStepMarkupPct.Value);

						UserToTwoStepCompany oTwoStepCompanyUser = null;
						// The first link whose TwoStepCompanyID matches the company is used.
						foreach (UserToTwoStepCompany user in oUserToTwoStepCompanies) {
							if (user.TwoStepCompanyID == oCompany.CompanyID) {
								oTwoStepCompanyUser = user;
								break;
							}
						}

						if (oTwoStepCompanyUser != null) {
							if (oTwoStepCompanyUser.TwoStepMarkupAmt.HasValue)
								results.TwoStepMarkupAmt = decimal.ToSingle(oTwoStepCompanyUser.TwoStepMarkupAmt.Value);
							if (oTwoStepCompanyUser.TwoStepMarkupPct.HasValue)
								results.TwoStepMarkupPct = decimal.ToSingle(oTwoStepCompanyUser.TwoStepMarkupPct.Value);
						}

						// Apply the company's preset margins where they differ from the defaults
						if (appObject.AppConfig != null
							&& appObject.AppConfig.EnableTwoStepCompanyPricingFields
							&& oCompany.MarkupType != ParadigmPlus.WebCommon.TwoStepCompanyMarkupTypes.NoMarkup) {
							// A preset equal to the default margin leaves the result's margin
							// untouched; only differing presets are copied. For example, a preset
							// equal to defaultPrefs.MarginPct does not set MarginPct.
							QuotingPreferences defaultPrefs = new QuotingPreferences();

							if (1 == 1) {
								float Value = decimal.ToSingle(oCompany.PresetMarkupAmount);
								if (Value != defaultPrefs.MarginAmt)
									results.MarginAmt = Value;
							}

							if (1 == 1) {
								float Value = decimal.ToSingle(oCompany.PresetMarkupPercentage);
								if (Value != defaultPrefs.MarginPct)
									results.MarginPct = Value;
							}
						}
					}
				}
			}

			return results;
		}

		/// <summary>
		/// Copy the current user prefs to a quote ASSUMING there is no quote defined, thus the
		/// quote user preference will overWrite the old.
		/// </summary>
		public static void CopyUserPreferencesToQuote(clsQuotation quote, float twoStepMarkupAmt, float twoStepMarkupPct, QuotingPreferences currentPreferences, clsApplicationObject appObject)
		{
			// The lock is taken before the try, and the finally releases it under the same
			// VendorMode check.
			if (appObject.VendorMode)
				System.Threading.Monitor.Enter(m_oLockObject);

			try {
				// A null argument starts from fresh preferences, so the stored user preferences
				// are still merged in.
				if (currentPreferences == null)
					currentPreferences = new QuotingPreferences();
				if (appObject.LocalDataAccess == null)
					currentPreferences.Merge(appObject.RemoteDataAccessSQL.GetUserPreferences());
				else
					currentPreferences.Merge(appObject.LocalDataAccess.GetUserPreferences());

				// don't repopulate markup type if we overrode it
				if (currentPreferences.MarkupType != MarkupTypes.Neither)
					quote.MarkupType = currentPreferences.MarkupType;

				// Overwrites whatever the merge brought in with the two-step values the caller
				// passed.
				currentPreferences.TwoStepMarkupAmt = twoStepMarkupAmt;
				currentPreferences.TwoStepMarkupPct = twoStepMarkupPct;

				// Uses the pricing profile already on the quote.
				SetQuotePreferencesXml(quote, currentPreferences, quote.PricingProfile);
			} finally {
				if (appObject.VendorMode)
					System.Threading.Monitor.Exit(m_oLockObject);
			}
		}

		/// <summary>
		/// Gathers the upper-cased names of the groups this quote may use, then rebuilds the XML
		/// with the configurator preferences cut down to those names. If groups are off, filtering
		/// is skipped, or the XML has no groups, the names stay null and Preferences is not
		/// touched.
		/// </summary>
		public static void FilterQuotePreferences(clsQuotation quote, bool includeUserSecurityCheck, clsApplicationObject appObject)
		{
			List<string> oPreferenceGroupNames = null;

			if (appObject.AppConfig.UsePreferenceGroups) {
				// With the user check off and filtering limited to user security, nothing is
				// filtered.
				if (includeUserSecurityCheck || !appObject.AppConfig.OnlyFilterPreferenceGroupsByUserSecurity) {
					string clientSecXML = string.Empty;
					string PreferencesXML = "";
					if (appObject.LocalDataAccess == null)
						PreferencesXML = appObject.RemoteDataAccessSQL.GetNewestVersion(appObject.RemoteDataAccessSQL.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor)).Preferences;
					else
						PreferencesXML = appObject.LocalDataAccess.GetNewestVersion(appObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor)).Preferences;

					// Groups come from the newest version of the WindowAndDoor configurator.
					List<PreferenceGroup> oPreferenceGroups = PreferenceGroupHelper.LoadGroupLevelDataFromXml(PreferencesXML);
					// The list exists only when there are groups, which is what lets the later
					// null check skip regenerating.
					if (oPreferenceGroups.Count > 0)
						oPreferenceGroupNames = new List<string>();

					foreach (PreferenceGroup oPreferenceGroup in oPreferenceGroups) {
						// A group with no security string is always kept.
						if (string.IsNullOrEmpty(oPreferenceGroup.Security) == false) {
							if (includeUserSecurityCheck && appObject.User.ValidateSecurity(oPreferenceGroup.Security) == false) {
								continue;
							}
							else if (appObject.AppConfig.OnlyFilterPreferenceGroupsByUserSecurity == false) {
								// The client security XML is fetched at most once, when the first
								// group reaches the client check.
								if (string.IsNullOrEmpty(clientSecXML))
									if (appObject.LocalDataAccess == null)
										clientSecXML = appObject.RemoteDataAccessSQL.GetClientSecurityXML(quote.ParentClientID, quote.ClientID);
									else
										clientSecXML = appObject.DataAccess.GetClientSecurityXML(quote.ParentClientID, quote.ClientID);

								if (ZALDETIA.User.UserSecurityParser.ValidateSecurity(clientSecXML, oPreferenceGroup.Security) == false) {
									continue;
								}
							}
						}

						// Upper-casing merges names that differ only in case: "Std" and "STD" give
						// one entry, "STD".
						if (!oPreferenceGroupNames.Contains(oPreferenceGroup.GroupName.ToUpper()))
							oPreferenceGroupNames.Add(oPreferenceGroup.GroupName.ToUpper());
					}
				}
			}

			// regenerate preferences xml field
			if (oPreferenceGroupNames != null) {
				// Only the configurator preferences change; every other value is taken from the
				// quote's current properties.
				CommonLibrary.Preferences.clsPreferencesList NewGroupedPreferenceData = quote.ConfiguratorPreferences.FilterMe(oPreferenceGroupNames);
				quote.Preferences = clsQuotation.GeneratePreferencesXML(NewGroupedPreferenceData, quote.MarginAmtPreference, quote.MarginPctPreference, quote.Tax1Preference, quote.Tax2Preference, quote.FreightPctPreference, quote.FreightAmtPreference, quote.LaborAmtPreference, quote.LaborPctPreference, quote.FreightTaxablePreference, quote.LaborTaxablePreference, quote.DisclaimerPreference, quote.TwoStepMarginAmtPreference, quote.TwoStepMarginPctPreference, quote.DiscountCodePreferences, quote.CustomerListPriceCodePreferences, quote.CPCMarginAmtPreference, quote.CPCMarginPctPreference, quote.TouchTimePreferences, quote.MarkupTypeFromDealerPoint, quote.PricingProfile);
			}
		}

		/// <summary>
		/// Set the preferences xml on the quote.
		/// </summary>
		public static void SetQuotePreferencesXml(clsQuotation quote, QuotingPreferences quotePreferences, PricingProfile pricingProfile = null)
		{
			// A null quote is left alone.
			if (quote != null) {
				quote.Preferences = clsQuotation.GeneratePreferencesXML(quotePreferences.ConfiguratorPreferences, quotePreferences.MarginAmt, quotePreferences.MarginPct, quotePreferences.Tax1, quotePreferences.Tax2, quotePreferences.FreightPct, quotePreferences.FreightAmt, quotePreferences.LaborAmt, quotePreferences.LaborPct, quotePreferences.FreightTaxable, quotePreferences.LaborTaxable, quotePreferences.Disclaimer, quotePreferences.TwoStepMarkupAmt, quotePreferences.TwoStepMarkupPct, quotePreferences.DiscountCodes, quotePreferences.CustomerListPriceCodes, quotePreferences.CPCMarkupAmt, quotePreferences.CPCMarkupPct, quotePreferences.TouchTimes, quotePreferences.MarkupTypeFromDealerPoint, pricingProfile);
			}
		}

		/// <summary>
		/// Regenerate the quote.Preferences xml value based on other quote Preferences properties.
		/// </summary>
		public static void RegenerateQuotePreferencesXml(clsQuotation quote)
		{
			if (quote != null) {
				quote.Preferences = clsQuotation.GeneratePreferencesXML(quote.ConfiguratorPreferences, quote.MarginAmtPreference, quote.MarginPctPreference, quote.Tax1Preference, quote.Tax2Preference, quote.FreightPctPreference, quote.FreightAmtPreference, quote.LaborAmtPreference, quote.LaborPctPreference, quote.FreightTaxablePreference, quote.LaborTaxablePreference, quote.DisclaimerPreference, quote.TwoStepMarginAmtPreference, quote.TwoStepMarginPctPreference, quote.DiscountCodePreferences, quote.CustomerListPriceCodePreferences, quote.CPCMarginAmtPreference, quote.CPCMarginPctPreference, quote.TouchTimePreferences, quote.MarkupTypeFromDealerPoint, quote.PricingProfile);
			}
		}

		/// <summary>
		/// Retrieve the current preferences from the quote object
		/// </summary>
		public static QuotingPreferences GetCurrentQuotePreferences(clsQuotation quote)
		{
			// A null quote gives default preferences.
			QuotingPreferences result = new QuotingPreferences();

			if (quote != null) {
				// The result is replaced by the quote's pricing preferences, and then the
				// non-pricing fields are copied onto it.
				result = quote.GetPricingPreferences();
				result.ConfiguratorPreferences = quote.ConfiguratorPreferences;
				result.Disclaimer = quote.DisclaimerPreference;
				result.CustomerListPriceCodes = quote.CustomerListPriceCodePreferences;
				result.TouchTimes = quote.TouchTimePreferences;
				result.MarkupType = quote.MarkupType;
			}

			return result;
		}

		/// <summary>
		/// Reset the pricing profile on the quote to null, and regenerate the preferenecs XML
		/// </summary>
		public static void RemovePricingProfileFromQuotePreferencesXml(clsQuotation quote)
		{
			if (quote != null) {
				// The profile is cleared on the quote, and the XML is rebuilt without a pricing
				// profile, since the call leaves that argument at its null default.
				quote.PricingProfile = null;
				SetQuotePreferencesXml(quote, GetCurrentQuotePreferences(quote));
			}
		}

		/// <summary>
		/// Copy contact disclaimer custom preference to quote's 'disclaimer' preference
		/// </summary>
		public static clsQuotation CopyContactDisclaimerPreferenceToQuote(clsQuotation oQuote, string contactDisclaimerPreference)
		{
			var oXMLDoc = new XmlDocument();
			// oQuote.Preferences must hold well-formed XML, or LoadXml throws.
			oXMLDoc.LoadXml(oQuote.Preferences);
			var disclaimerNode = oXMLDoc.SelectSingleNode("/preferences/centerpointpreferences/disclaimer");

			// if disclaimer node does not exist, create it
			if (disclaimerNode == null) {
				// Missing ancestors are created from the top down, so that
				// /preferences/centerpointpreferences/disclaimer exists afterward.
				var parentNode = oXMLDoc.SelectSingleNode("/preferences/centerpointpreferences");
				if (parentNode == null) {
					var prefNode = oXMLDoc.SelectSingleNode("/preferences");
					if (prefNode == null) {
						prefNode = oXMLDoc.CreateNode(XmlNodeType.Element, "preferences", "");
						oXMLDoc.AppendChild(prefNode);
					}
					parentNode = oXMLDoc.CreateNode(XmlNodeType.Element, "centerpointpreferences", "");
					prefNode.AppendChild(parentNode);
				}

				disclaimerNode = oXMLDoc.CreateNode(XmlNodeType.Element, "disclaimer", "");
				parentNode.AppendChild(disclaimerNode);
			}

			// InnerText escapes markup characters, so the disclaimer is stored as literal text.
			disclaimerNode.InnerText = contactDisclaimerPreference;
			// The whole document is written back to the same quote, which is changed in place and
			// also returned.
			using (var writer = new System.IO.StringWriter()) {
				using (var xmlWriter = new XmlTextWriter(writer)) {
					oXMLDoc.WriteTo(xmlWriter);
					oQuote.Preferences = writer.ToString();
				}
			}

			return oQuote;
		}
	}
}
