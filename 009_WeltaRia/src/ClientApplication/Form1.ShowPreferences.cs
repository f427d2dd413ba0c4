/*
 * Lets the user edit user-level default pricing preferences for one configurator. Only
 * configurators whose Preferences string is not empty are offered. A single candidate is used
 * directly; several are offered in a chooser dialog. The chosen configurator is then opened in a
 * QuotePrefs dialog with no quote attached.
 */
using System;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.Contacts;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.QuotePreferences;


namespace WeltaRia.ClientApplication {
	partial class Form1 {
		
		private void ShowPreferences() {
			ConfiguratorStruct configStruct = new ConfiguratorStruct();
			
			ConfiguratorStructList configList = AppObject.LocalDataAccess.GetAllConfigurators(false, true);

			ConfiguratorStructList prefConfigs = new ConfiguratorStructList();
			foreach(ConfiguratorStruct config in configList) {
				if(config.Preferences != "") {
					prefConfigs.Add(config);
				}
			}

			// With no configurator carrying preferences the method does nothing and shows no
			// message.
			if(prefConfigs.Count > 0) {
			
				if(prefConfigs.Count == 1) {
					configStruct = prefConfigs[0];
				}else {
					ZALDETIA.CenterpointUI.ChooseConfigurator choose = new ZALDETIA.CenterpointUI.ChooseConfigurator(prefConfigs,
						AppObject.User,
						AppObject.AppConfig,
						AppObject,
						m_oProgrammingPoints,
						null,
						false, false);

					if(choose.ShowDialog(this) == DialogResult.OK) {
						configStruct = choose.Configurator;
					}
				}
				// If the chooser is cancelled, configStruct is still the instance created at the
				// top of the method, and an empty ConfiguratorID here skips the preferences
				// dialog.
				if(configStruct.ConfiguratorID != Guid.Empty) {

					ZALDETIA.QuotePreferences.QuotePrefs quotePreferences = new ZALDETIA.QuotePreferences.QuotePrefs(
						AppObject.LocalDataAccess,
						configStruct,
						PreferenceTypes.DefaultPricing,
						null, //no quote because thhis is user level prefs
						AppObject.User,
						AppObject.AppConfig.DiscountCodesVisible,
						AppObject.UseCustomerListPriceCodes(Guid.Empty), //need to know if we are using customer list price codes so we get the right "List" column in lineitems
						AppObject.AppConfig.EnableGCCustomerTaxes,
						AppObject.AppConfig.UseProductGroupDates,
						AppObject.AppConfig.ShowPricingTabOnPreferencesForm,
						AppObject.AppConfig,
						AppObject,
						m_oProgrammingPoints);

					quotePreferences.ShowDialog(this);
					// A form shown with ShowDialog is not disposed when it closes, so it is
					// released here.
					quotePreferences.Dispose();
				}
			}
		}
	}
}
