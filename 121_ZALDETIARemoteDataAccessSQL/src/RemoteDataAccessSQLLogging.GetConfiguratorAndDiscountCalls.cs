/*
 * Forwards each data-access query in this group straight to the wrapped m_oRemoteDataAccessSQL
 * instance, and wraps every call in a LogMethod scope. Each override builds a LogMethod from the
 * inner instance's MachineID, UserID and ConnectionString plus a literal method name. It then
 * calls the same-named method on the inner instance with the arguments unchanged and returns that
 * result as is. None of these methods writes any field; the only ordering they impose is that the
 * LogMethod exists before the inner call starts and is disposed after it ends, whether that call
 * returns or throws.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;

using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
	internal partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
	{
		#region common functions
		/// <summary>
		/// GetClientTaxCode shows the pattern every method below repeats. The override adds no
		/// checks of its own, so ID is passed through whatever its value, and any validation,
		/// not-found result or exception comes from the inner GetClientTaxCode.
		/// </summary>
		public override ClientTaxCode GetClientTaxCode(Int32 ID)
		{
			// The three constructor arguments are read from the inner instance at this moment,
			// before the delegated call runs. LogMethod therefore receives the machine, user and
			// connection string as they were when the call began, even if the call itself changes
			// them.
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetClientTaxCode")) {
				// Returning from inside the using block still runs LogMethod's Dispose. The inner
				// result is computed first, then the scope is disposed, then the value reaches the
				// caller. If the inner call throws, Dispose also runs and the exception propagates
				// unchanged, because nothing here catches it.
				return m_oRemoteDataAccessSQL.GetClientTaxCode(ID);
			}
		}

		/// <summary>
		/// The name literal is kept in step with the method by hand. Renaming the override does not
		/// change the string, so a mismatched literal would pass LogMethod a name other than the
		/// method actually called.
		/// </summary>
		public override ClientTaxCodeList GetClientTaxCodes()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetClientTaxCodes")) {
				return m_oRemoteDataAccessSQL.GetClientTaxCodes();
			}
		}

		/// <summary>
		/// Both GetClientTaxCodes overloads pass the same literal, so the name given to LogMethod
		/// does not show whether the County overload was used; County itself is not given to
		/// LogMethod either.
		/// </summary>
		public override ClientTaxCodeList GetClientTaxCodes(String County)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetClientTaxCodes")) {
				return m_oRemoteDataAccessSQL.GetClientTaxCodes(County);
			}
		}

		/// <summary>
		/// The string comes straight from the inner method and is not formatted or checked here, so
		/// a null or empty report reaches the caller exactly as the inner call produced it.
		/// </summary>
		public override string GetClientToMPInvoiceReport(Guid clientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetClientToMPInvoiceReport")) {
				return m_oRemoteDataAccessSQL.GetClientToMPInvoiceReport(clientID);
			}
		}

		public override ClientToPKVendorClientDataList GetClientToPKVendorClientData(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetClientToPKVendorClientData")) {
				return m_oRemoteDataAccessSQL.GetClientToPKVendorClientData(ClientID);
			}
		}

		public override ClientGroupingVersion GetClientVersion(int versionID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetClientVersion")) {
				return m_oRemoteDataAccessSQL.GetClientVersion(versionID);
			}
		}

		public override ColorCodeList GetColorCodes(string ColorCodeType, string Field, string SearchString)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetColorCodes")) {
				return m_oRemoteDataAccessSQL.GetColorCodes(ColorCodeType, Field, SearchString);
			}
		}

		public override TwoStepCompanyData GetCompany(Guid CompanyID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCompany")) {
				return m_oRemoteDataAccessSQL.GetCompany(CompanyID);
			}
		}

		public override TwoStepCompanyDataList GetCompanyList(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCompanyList")) {
				return m_oRemoteDataAccessSQL.GetCompanyList(ClientID);
			}
		}

		public override ClientInfo GetConfiguratorClientInfo(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetConfiguratorClientInfo")) {
				return m_oRemoteDataAccessSQL.GetConfiguratorClientInfo(ClientID);
			}
		}

		public override ClientShippingInfo GetConfiguratorClientShippingInfo(Guid ShippingID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetConfiguratorClientShippingInfo")) {
				return m_oRemoteDataAccessSQL.GetConfiguratorClientShippingInfo(ShippingID);
			}
		}

		/// <summary>
		/// GetConfiguratorID and GetConfiguratorType below convert in opposite directions between
		/// ConfiguratorTypes and a Guid. Each delegates separately, so converting a type to an ID
		/// and back makes two inner calls inside two separate LogMethod scopes.
		/// </summary>
		public override Guid GetConfiguratorID(ConfiguratorTypes type)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetConfiguratorID")) {
				return m_oRemoteDataAccessSQL.GetConfiguratorID(type);
			}
		}

		public override ConfiguratorTypes GetConfiguratorType(Guid ConfiguratorID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetConfiguratorType")) {
				return m_oRemoteDataAccessSQL.GetConfiguratorType(ConfiguratorID);
			}
		}

		public override ClientsStruct GetContact(Guid contactID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetContact")) {
				return m_oRemoteDataAccessSQL.GetContact(contactID);
			}
		}

		/// <summary>
		/// DateTime is a value type, so the caller cannot receive null here; how a contact without
		/// a stored update time is represented is up to the inner method.
		/// </summary>
		public override DateTime GetContactLastUpdated(Guid contactID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetContactLastUpdated")) {
				return m_oRemoteDataAccessSQL.GetContactLastUpdated(contactID);
			}
		}

		/// <summary>
		/// This wrapper hands back the inner method's list reference without copying it, so the
		/// caller works on the very object the inner GetContactsForResourceGroup returned.
		/// </summary>
		public override List<ResourceSchedulingClassLibrary.ContactObject> GetContactsForResourceGroup(Int32 iResourceGroupID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetContactsForResourceGroup")) {
				return m_oRemoteDataAccessSQL.GetContactsForResourceGroup(iResourceGroupID);
			}
		}

		/// <summary>
		/// The count is returned as an int with no range check here, so zero or any other value
		/// passes through untouched.
		/// </summary>
		public override int GetCountTasksWithTaskID(int taskID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCountTasksWithTaskID")) {
				return m_oRemoteDataAccessSQL.GetCountTasksWithTaskID(taskID);
			}
		}

		public override int GetCountTasksWithWorkflowGroup(int groupID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCountTasksWithWorkflowGroup")) {
				return m_oRemoteDataAccessSQL.GetCountTasksWithWorkflowGroup(groupID);
			}
		}

		public override CPBrandList GetCPBrands(bool ActiveBrandsOnly)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCPBrands")) {
				return m_oRemoteDataAccessSQL.GetCPBrands(ActiveBrandsOnly);
			}
		}

		/// <summary>
		/// ID is forwarded as given; an empty Guid gets no special handling in this layer and
		/// reaches the inner GetCreditMemo like any other value.
		/// </summary>
		public override CreditMemo GetCreditMemo(Guid ID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCreditMemo")) {
				return m_oRemoteDataAccessSQL.GetCreditMemo(ID);
			}
		}

		/// <summary>
		/// The parameterless and ClientID overloads of GetCreditMemosForDisplay share one LogMethod
		/// name. Which inner overload runs is decided only by C# overload resolution on the
		/// argument list.
		/// </summary>
		public override DataSet GetCreditMemosForDisplay()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCreditMemosForDisplay")) {
				return m_oRemoteDataAccessSQL.GetCreditMemosForDisplay();
			}
		}

		public override DataSet GetCreditMemosForDisplay(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCreditMemosForDisplay")) {
				return m_oRemoteDataAccessSQL.GetCreditMemosForDisplay(ClientID);
			}
		}

		public override CreditMemoType GetCreditMemoType(Guid CreditMemoTypeID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCreditMemoType")) {
				return m_oRemoteDataAccessSQL.GetCreditMemoType(CreditMemoTypeID);
			}
		}

		/// <summary>
		/// defaultCurrencyID is passed by ref into the inner call. The value the caller supplies is
		/// visible to the inner GetCurrencies, and any value it assigns reaches the caller's
		/// variable; that write completes before LogMethod is disposed.
		/// </summary>
		public override Dictionary<int, string> GetCurrencies(ref int defaultCurrencyID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCurrencies")) {
				return m_oRemoteDataAccessSQL.GetCurrencies(ref defaultCurrencyID);
			}
		}

		public override ClientGroupingVersion GetCurrentClientVersion(Guid groupID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCurrentClientVersion")) {
				return m_oRemoteDataAccessSQL.GetCurrentClientVersion(groupID);
			}
		}

		public override Dictionary<Guid, string> GetCustomClientGroups()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCustomClientGroups")) {
				return m_oRemoteDataAccessSQL.GetCustomClientGroups();
			}
		}

		public override CustomerPriceItem GetCustomerPriceItem(int itemID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCustomerPriceItem")) {
				return m_oRemoteDataAccessSQL.GetCustomerPriceItem(itemID);
			}
		}

		/// <summary>
		/// The three lists are forwarded as the same references, not copies. A null or empty list
		/// reaches the inner method unchanged, and any change the inner method makes to a list is
		/// seen through the caller's reference.
		/// </summary>
		public override QuoteTaskList GetCustomProcessQuoteTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs, List<int> brandIDs, List<int> salesTerritories)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCustomProcessQuoteTasksForUser")) {
				return m_oRemoteDataAccessSQL.GetCustomProcessQuoteTasksForUser(userID, manufacturer, groupIDs, brandIDs, salesTerritories);
			}
		}

		public override WorkflowTaskList GetCustomProcessTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCustomProcessTasksForUser")) {
				return m_oRemoteDataAccessSQL.GetCustomProcessTasksForUser(userID, manufacturer, groupIDs);
			}
		}

		public override CustomSetupCharge GetCustomSetupCharge(int CustomSetupChargeID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCustomSetupCharge")) {
				return m_oRemoteDataAccessSQL.GetCustomSetupCharge(CustomSetupChargeID);
			}
		}

		/// <summary>
		/// Both GetCustomSetupCharges overloads pass the same name to LogMethod; the flags and the
		/// charge-type list are forwarded but never given to LogMethod.
		/// </summary>
		public override CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCustomSetupCharges")) {
				return m_oRemoteDataAccessSQL.GetCustomSetupCharges(bIncludeDeleted);
			}
		}

		public override CustomSetupChargeList GetCustomSetupCharges(bool bIncludeDeleted, bool bIncludeInactive, List<CustomSetupChargeType> listCustomSetupChargeTypes)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCustomSetupCharges")) {
				return m_oRemoteDataAccessSQL.GetCustomSetupCharges(bIncludeDeleted, bIncludeInactive, listCustomSetupChargeTypes);
			}
		}

		/// <summary>
		/// The float result is returned without rounding or conversion.
		/// </summary>
		public override float GetCustomUpchargeForClient(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetCustomUpchargeForClient")) {
				return m_oRemoteDataAccessSQL.GetCustomUpchargeForClient(ClientID);
			}
		}

		/// <summary>
		/// procedure and iLicenseID travel to the inner call in the same order; neither is checked
		/// here.
		/// </summary>
		public override DataSet GetDataSetFromLicensedProcedure(String procedure, Int32 iLicenseID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDataSetFromLicensedProcedure")) {
				return m_oRemoteDataAccessSQL.GetDataSetFromLicensedProcedure(procedure, iLicenseID);
			}
		}

		/// <summary>
		/// SqlQuery is forwarded as given. This layer neither inspects nor alters the text, so
		/// whatever the inner GetDataSetFromQuery does with it applies directly.
		/// </summary>
		public override DataSet GetDataSetFromQuery(string SqlQuery)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDataSetFromQuery")) {
				return m_oRemoteDataAccessSQL.GetDataSetFromQuery(SqlQuery);
			}
		}

		/// <summary>
		/// This overload passes eType through, letting the caller pick the System.Data command
		/// kind, such as Text or StoredProcedure; the overload above leaves that choice to the
		/// inner method.
		/// </summary>
		public override DataSet GetDataSetFromQuery(string SqlQuery, CommandType eType)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDataSetFromQuery")) {
				return m_oRemoteDataAccessSQL.GetDataSetFromQuery(SqlQuery, eType);
			}
		}

		/// <summary>
		/// The table name, both column lists and the CultureInfo all pass through unchanged, with
		/// the lists handed over by reference.
		/// </summary>
		public override DataTable GetDataTableFromSQL(string Table, List<string> KeyColumns, List<string> TranslationColumns, CultureInfo culture)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDataTableFromSQL")) {
				return m_oRemoteDataAccessSQL.GetDataTableFromSQL(Table, KeyColumns, TranslationColumns, culture);
			}
		}

		public override DateTime GetDateRequested(Guid QuoteID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDateRequested")) {
				return m_oRemoteDataAccessSQL.GetDateRequested(QuoteID);
			}
		}

		/// <summary>
		/// The signature spans two lines but is a plain pass-through. The three Guids keep the
		/// order ClientID, ShippingBranchID, ManufacturingBranchID in the inner call, and swapping
		/// any two would still compile because all three share one type.
		/// </summary>
		public override List<ShippingCalendarRow> GetDatesForLineItemsFromShippingCalendar(Guid ClientID,
			Guid ShippingBranchID, Guid ManufacturingBranchID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDatesForLineItemsFromShippingCalendar")) {
				return m_oRemoteDataAccessSQL.GetDatesForLineItemsFromShippingCalendar(
					ClientID, ShippingBranchID, ManufacturingBranchID);
			}
		}

		public override DealerCustomerPaymentTerm GetDealerCustomerPaymentTerm(int paymentTermID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDealerCustomerPaymentTerm")) {
				return m_oRemoteDataAccessSQL.GetDealerCustomerPaymentTerm(paymentTermID);
			}
		}

		public override DealerCustomerPaymentTermList GetDealerCustomerPaymentTerms(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDealerCustomerPaymentTerms")) {
				return m_oRemoteDataAccessSQL.GetDealerCustomerPaymentTerms(ClientID);
			}
		}

		public override string GetDealerVendorName(int VendorID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDealerVendorName")) {
				return m_oRemoteDataAccessSQL.GetDealerVendorName(VendorID);
			}
		}

		/// <summary>
		/// GeneratePOs, QuoteID and ids are passed in the same order. The flag is not acted on
		/// here, so any work it selects happens in the inner method, inside the LogMethod scope.
		/// </summary>
		public override DealerVendorPOList GetDealerVendorPOData(bool GeneratePOs, Guid QuoteID, List<int> ids)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDealerVendorPOData")) {
				return m_oRemoteDataAccessSQL.GetDealerVendorPOData(GeneratePOs, QuoteID, ids);
			}
		}

		public override CenterpointView GetDefaultCenterpointView(CenterpointViewTypes type, int userDefaultView)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDefaultCenterpointView")) {
				return m_oRemoteDataAccessSQL.GetDefaultCenterpointView(type, userDefaultView);
			}
		}

		public override int GetDefaultClientTaxCodeID(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDefaultClientTaxCodeID")) {
				return m_oRemoteDataAccessSQL.GetDefaultClientTaxCodeID(ClientID);
			}
		}

		public override int GetDefaultDisclaimerForClient(Guid clientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDefaultDisclaimerForClient")) {
				return m_oRemoteDataAccessSQL.GetDefaultDisclaimerForClient(clientID);
			}
		}

		public override Guid GetDefaultPayTerms(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDefaultPayTerms")) {
				return m_oRemoteDataAccessSQL.GetDefaultPayTerms(ClientID);
			}
		}

		public override QuotePrintHeader GetDefaultQuotePrintHeaderForUser(Guid userID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDefaultQuotePrintHeaderForUser")) {
				return m_oRemoteDataAccessSQL.GetDefaultQuotePrintHeaderForUser(userID);
			}
		}

		public override float GetDefaultRetentionPct(Guid gClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDefaultRetentionPct")) {
				return m_oRemoteDataAccessSQL.GetDefaultRetentionPct(gClientID);
			}
		}

		/// <summary>
		/// GetDefaultShippingMethod takes a shipping ID and GetDefaultShippingMethods below takes a
		/// client ID, yet both return one Guid. Calling the wrong one still compiles because both
		/// parameters are Guid, so the name decides which inner method answers.
		/// </summary>
		public override Guid GetDefaultShippingMethod(Guid ShippingID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDefaultShippingMethod")) {
				return m_oRemoteDataAccessSQL.GetDefaultShippingMethod(ShippingID);
			}
		}

		public override Guid GetDefaultShippingMethods(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDefaultShippingMethods")) {
				return m_oRemoteDataAccessSQL.GetDefaultShippingMethods(ClientID);
			}
		}

		public override DeferredConversionDataList GetDeferredConversionData()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDeferredConversionData")) {
				return m_oRemoteDataAccessSQL.GetDeferredConversionData();
			}
		}

		public override string GetDisclaimer()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDisclaimer")) {
				return m_oRemoteDataAccessSQL.GetDisclaimer();
			}
		}

		/// <summary>
		/// The return type is written with its full namespace, ParadigmPlus.WebCommon, instead of
		/// being imported by a using directive, so the name resolves to that namespace's
		/// ClientDisclaimerList.
		/// </summary>
		public override ParadigmPlus.WebCommon.ClientDisclaimerList GetDisclaimersForClient(Guid clientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDisclaimersForClient")) {
				return m_oRemoteDataAccessSQL.GetDisclaimersForClient(clientID);
			}
		}

		public override NameIDList GetDisclaimersForClientLimitedInfo(Guid clientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDisclaimersForClientLimitedInfo")) {
				return m_oRemoteDataAccessSQL.GetDisclaimersForClientLimitedInfo(clientID);
			}
		}

		public override string GetDiscountCodeDescription(string Name, int BrandID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDiscountCodeDescription")) {
				return m_oRemoteDataAccessSQL.GetDiscountCodeDescription(Name, BrandID);
			}
		}

		public override DiscountCodeList GetDiscountCodes()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDiscountCodes")) {
				return m_oRemoteDataAccessSQL.GetDiscountCodes();
			}
		}

		public override DiscountCodeList GetDiscountCodes(int brandID, DiscountCode.AutoGeneratedTypes autoGeneratedType)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDiscountCodes")) {
				return m_oRemoteDataAccessSQL.GetDiscountCodes(brandID, autoGeneratedType);
			}
		}

		public override DiscountCodeList GetDiscountCodesForBrand(int BrandID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDiscountCodesForBrand")) {
				return m_oRemoteDataAccessSQL.GetDiscountCodesForBrand(BrandID);
			}
		}

		public override DiscountEffectiveDateList GetDiscountEffectiveDates(Guid discountID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDiscountEffectiveDates")) {
				return m_oRemoteDataAccessSQL.GetDiscountEffectiveDates(discountID);
			}
		}

		/// <summary>
		/// GetDiscountInfoForClient and GetDiscountInfoForClientShipAddr below both return a
		/// DataSet, one keyed by client and one by ship ID. Each simply forwards to its own inner
		/// method.
		/// </summary>
		public override DataSet GetDiscountInfoForClient(Guid ClientID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDiscountInfoForClient")) {
				return m_oRemoteDataAccessSQL.GetDiscountInfoForClient(ClientID);
			}
		}

		public override DataSet GetDiscountInfoForClientShipAddr(Guid ShipID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDiscountInfoForClientShipAddr")) {
				return m_oRemoteDataAccessSQL.GetDiscountInfoForClientShipAddr(ShipID);
			}
		}

		/// <summary>
		/// EffectiveDate is passed as a DateTime value, so its Kind and time of day reach the inner
		/// method exactly as the caller set them.
		/// </summary>
		public override DiscountInfoList GetDiscountsForClient(Guid ClientID, DateTime EffectiveDate)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDiscountsForClient")) {
				return m_oRemoteDataAccessSQL.GetDiscountsForClient(ClientID, EffectiveDate);
			}
		}

		public override MessageList GetDisplayMessages()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetDisplayMessages")) {
				return m_oRemoteDataAccessSQL.GetDisplayMessages();
			}
		}

		public override PresetDiscountEffectiveDateList GetEffectiveDatesForPresetDiscount(Guid presetId)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetEffectiveDatesForPresetDiscount")) {
				return m_oRemoteDataAccessSQL.GetEffectiveDatesForPresetDiscount(presetId);
			}
		}

		/// <summary>
		/// The HashSet reference from the inner call is returned as is, with no copy or filtering
		/// in this layer.
		/// </summary>
		public override HashSet<string> GetEmailFromPKVendorTable()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetEmailFromPKVendorTable")) {
				return m_oRemoteDataAccessSQL.GetEmailFromPKVendorTable();
			}
		}

		/// <summary>
		/// search is handed to the inner method by reference and none of its fields is read here,
		/// so any change the inner method makes to it is visible to the caller.
		/// </summary>
		public override ExceptionRemotingMessageLogDisplayList GetExceptionRemotingMessageLogForDisplay(
			BaseRemotingMessageLogSearch search)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetExceptionRemotingMessageLogForDisplay")) {
				return m_oRemoteDataAccessSQL.GetExceptionRemotingMessageLogForDisplay(search);
			}
		}

		public override string GetExternalQuoteData(Guid QuoteID)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetExternalQuoteData")) {
				return m_oRemoteDataAccessSQL.GetExternalQuoteData(QuoteID);
			}
		}

		public override FaxDataTypes GetFaxDataType()
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetFaxDataType")) {
				return m_oRemoteDataAccessSQL.GetFaxDataType();
			}
		}

		/// <summary>
		/// IncludeFaxData is forwarded as is; any difference between the true and false results
		/// comes from the inner GetFaxQueueData.
		/// </summary>
		public override FaxQueueData GetFaxQueueData(Guid ID, bool IncludeFaxData)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetFaxQueueData")) {
				return m_oRemoteDataAccessSQL.GetFaxQueueData(ID, IncludeFaxData);
			}
		}

		public override FaxQueueDataList GetFaxQueueForDisplay(System.Guid ParentID, FaxStatuses status)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetFaxQueueForDisplay")) {
				return m_oRemoteDataAccessSQL.GetFaxQueueForDisplay(ParentID, status);
			}
		}

		/// <summary>
		/// settingName goes through untouched, so whatever lookup rules apply, such as handling of
		/// an unknown name, are those of the inner GetGlobalSetting.
		/// </summary>
		public override string GetGlobalSetting(string settingName)
		{
			using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString,
			"GetGlobalSetting")) {
				return m_oRemoteDataAccessSQL.GetGlobalSetting(settingName);
			}
		}
		#endregion

	}
}
