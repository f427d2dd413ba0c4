/*
 * Builds a configuration object through a chain of constructors that all end in the four-argument
 * one, filling omitted arguments with null or false. That constructor stores its flags and
 * override connection string, runs Initialize on the optional path, derives the special-order TBD
 * display setting when needed, then drops the helper array. The field initializers below run
 * before any constructor body, so they hold the starting values.
 */
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationConfiguration
{
	public partial class clsApplicationConfiguration : ILoginConfiguration
	{
		public clsApplicationConfiguration() : this(null)
		{
			
		}
		
		public clsApplicationConfiguration(string OverRidePath) : this(OverRidePath, false)
		{
			
		}
		
		public clsApplicationConfiguration(string OverRidePath, bool DefaultsOnly) : this(OverRidePath, DefaultsOnly, false)
		{
			
		}
		
		public clsApplicationConfiguration(string OverRidePath, bool DefaultsOnly, bool AllowUseAppConfigFlatFile) : this(OverRidePath, DefaultsOnly, AllowUseAppConfigFlatFile, null)
		{
			
		}
		
		public clsApplicationConfiguration(string OverRidePath, bool DefaultsOnly, bool AllowUseAppConfigFlatFile, string OverrideCenterPointConnectionString)
		{
			// Set before Initialize so these values are already in place while it runs.
			m_bAllowUseAppConfigFlatFile = AllowUseAppConfigFlatFile;
			m_bDefaultsOnly = DefaultsOnly;
			_overrideCPDBConnectionString = OverrideCenterPointConnectionString;
			this.Initialize(OverRidePath);
			// The array must be non-null after Initialize. When index 0 is false, the setting
			// follows m_bPKSetsSpecialOrderPrice: true gives DisplayAsTBD, false gives
			// FillWithPriceZero.
			if (!m_FieldsDefaultingToOtherFieldsFoundArray[0])
			{
				if (m_bPKSetsSpecialOrderPrice)
				{
					m_eSpecialOrderBeforePricingSetDisplayTBD = SpecialOrderBeforePricingSetDisplayTBD.DisplayAsTBD;
				}
				else
				{
					m_eSpecialOrderBeforePricingSetDisplayTBD = SpecialOrderBeforePricingSetDisplayTBD.FillWithPriceZero;
				}
			}
			// Discarded after this check, so any read of the array after construction meets null.
			m_FieldsDefaultingToOtherFieldsFoundArray = null;
			this.SetOverrideCenterPointDatabaseConnectionString();
        }

		private bool m_bPackingChargeIncludedInHandling = true;

		private string m_sCustomStoredProcedureToExecuteOnOrder = string.Empty;

		private string m_sCapacityCompareType = "";

		private bool m_ExcludeCancelledLineItemsInInvoiceReport = true;

		private bool m_CopyDealerPriceToCustomerPriceForManualLines = true;

		private bool m_DisplayFindQuoteAddressFilters = true;

		private int m_iOrderAckMessageCountdown = 5;

		private int m_iPendingBookingMessageCountdown = 5;

		private NewQuoteRecordSortingEnum m_eNewQuoteRecordSorting = NewQuoteRecordSortingEnum.NameDescending;

		private bool m_EnablePKConformanceTesting = true;

		private bool m_StoreProjectGridExpansion = true;

		private bool m_bKeepShowPricingSummarySettingInPreferences = true;
	}
}
