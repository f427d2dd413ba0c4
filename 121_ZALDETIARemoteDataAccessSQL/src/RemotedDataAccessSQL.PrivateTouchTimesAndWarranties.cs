/*
 * Wraps remote data-access calls on m_oDataAccess in private methods with typed parameters and
 * results. The calls cover touch times with their relationships and pricing, warranties and
 * warranty lengths, product types, archive logs and archived quotes, client disclaimers, client
 * searches, payments, held items, appointments and localizations. Collection and entity reads come
 * back as a byte array, sometimes typed as object and cast here. Each array is loaded into a
 * freshly created result only when it is non-null and non-empty, so a missing payload yields an
 * empty list or a default object instead of null. Writes send entities as their
 * GetBinarySerialization output, and enum arguments go across as integers. The methods share no
 * state beyond m_oDataAccess and never call one another.
 */
using System;
using System.Data;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.UserManagement;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.StockUnits;


namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemotedDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL, IUserManagementDataAccess
	{
		#region IRemotedDataAccess Members

		/// <summary>
		/// The result is created before the call, so a null or zero-length payload returns an empty
		/// TouchTimeList. licenseID is passed through unchanged.
		/// </summary>
		private TouchTimeList GetAllTouchTimesP(int licenseID)
		{
			TouchTimeList result = new TouchTimeList();
			Object oReturnedValue = this.m_oDataAccess.GetAllTouchTimes(licenseID);

			// Casting a null object to Byte[] yields null rather than throwing, and the check
			// below relies on that. A non-null value of any other type would throw
			// InvalidCastException here.
			byte[] serialList = ((Byte[])(oReturnedValue));

			// Both conditions matter: null means nothing came back, and an empty array is treated
			// the same way instead of being handed to the loader.
			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}

			return result;
		}

		/// <summary>
		/// Returns whatever integer the remote UpdateTouchTime reports. No checks are made here on
		/// ID or Time.
		/// </summary>
		private int UpdateTouchTimeP(int ID, int Time, int licenseID)
		{
			return this.m_oDataAccess.UpdateTouchTime(ID, Time, licenseID);
		}
		
		/// <summary>
		/// The context enum is sent as its underlying integer, so its numeric values must line up
		/// with what the remote call receives. The argument order here is context then ID.
		/// </summary>
		private void DeleteTouchTimeP(TouchTimesContext eContext, int ID)
		{
			this.m_oDataAccess.DeleteTouchTime((int)eContext, ID);
		}

		/// <summary>
		/// Takes ID before context, the reverse of the neighbouring context-first methods, and
		/// forwards them in the remote call's own order. A missing payload gives a new
		/// TouchTimeData with default field values.
		/// </summary>
		private TouchTimeData GetTouchTimeDataP(int ID, TouchTimesContext eContext)
		{
			TouchTimeData result = new TouchTimeData();
			Object oReturnedValue = this.m_oDataAccess.GetTouchTimeData(ID, (int)eContext);

			byte[] serialData = ((Byte[])(oReturnedValue));

			if (serialData != null && serialData.Length > 0)
			{
				result.LoadBinarySerialization(serialData);
			}

			return result;
		}

		private TouchTimeDataList GetAllTouchTimeDataP(TouchTimesContext eContext, int licenseID)
		{
			TouchTimeDataList result = new TouchTimeDataList();
			Object oReturnedValue = this.m_oDataAccess.GetAllTouchTimeData((int)eContext, licenseID);

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}		
	
			return result;
		}

		/// <summary>
		/// Code, name and description are forwarded exactly as given, null strings included, and
		/// the remote integer result is returned.
		/// </summary>
		private int UpdateTouchTimeDataP(TouchTimesContext eContext, int ID, string Code, string Name, string Description, int licenseID)
		{
			return this.m_oDataAccess.UpdateTouchTimeData((int)eContext, ID, Code, Name, Description, licenseID);
		}

		/// <summary>
		/// Checks one touch time within a context. TouchTimeDataInUseP below instead checks a
		/// component, service and problem triple. Both relay the remote boolean unchanged.
		/// </summary>
		private bool TouchTimeInUseP(TouchTimesContext eContext, int ID)
		{
			return this.m_oDataAccess.TouchTimeInUse((int)eContext, ID);
		}

		private bool TouchTimeDataInUseP(int ComponentID, int ServiceID, int ProblemID)
		{
			return this.m_oDataAccess.TouchTimeDataInUse(ComponentID, ServiceID, ProblemID);
		}

		/// <summary>
		/// The four IDs go out in the same order that UpdateTouchTimeRelationshipP and
		/// DeleteTouchTimeRelationshipsP use. An empty list comes back when no payload arrives.
		/// </summary>
		private TouchTimeRelationshipList GetTouchTimeRelationshipsP(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
		{
			TouchTimeRelationshipList result = new TouchTimeRelationshipList();
			Object oReturnedValue = this.m_oDataAccess.GetTouchTimeRelationships(ComponentID, ServiceID, ProblemID, TouchTimeID);

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}

			return result;
		}

		/// <summary>
		/// This method and the next two each fix two of component, service and problem, and return
		/// a list of integer IDs decoded by BaseSerializationHelper. Their parameter orders differ:
		/// problem then component here, service then component next, service then problem last.
		/// </summary>
		private List<int> GetTouchTimeServiceRelationshipsP(int problemID, int componentID)
		{
			List<int> result = new List<int>();
			Object oReturnedValue = this.m_oDataAccess.GetTouchTimeServiceRelationships(problemID, componentID);

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				// Replaces the empty list with the decoded one. The same true flag is passed in
				// every integer-list decode in this file.
				result = BaseSerializationHelper.LoadIntBinarySerialization(serialList, true);
			}

			return result;
		}

		private List<int> GetTouchTimeProblemRelationshipsP(int serviceID, int componentID)
		{
			List<int> result = new List<int>();
			Object oReturnedValue = this.m_oDataAccess.GetTouchTimeProblemRelationships(serviceID, componentID);

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result = BaseSerializationHelper.LoadIntBinarySerialization(serialList, true);
			}

			return result;
		}

		private List<int> GetTouchTimeComponentRelationshipsP(int serviceID, int problemID)
		{
			List<int> result = new List<int>();
			Object oReturnedValue = this.m_oDataAccess.GetTouchTimeComponentRelationships(serviceID, problemID);

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result = BaseSerializationHelper.LoadIntBinarySerialization(serialList, true);
			}

			return result;
		}

		private void UpdateTouchTimeRelationshipP(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
		{
			this.m_oDataAccess.UpdateTouchTimeRelationship(ComponentID, ServiceID, ProblemID, TouchTimeID);
		}

		private void DeleteTouchTimeRelationshipsP(int ComponentID, int ServiceID, int ProblemID, int TouchTimeID)
		{
			this.m_oDataAccess.DeleteTouchTimeRelationships(ComponentID, ServiceID, ProblemID, TouchTimeID);
		}

		/// <summary>
		/// CrewSize and RateType are nullable and forwarded as is, so null values reach the remote
		/// query. DeleteTouchTimePricingP takes the same pair.
		/// </summary>
		private TouchTimePricingList GetTouchTimePricingP(int? CrewSize, int? RateType, int licenseID)
		{
			TouchTimePricingList result = new TouchTimePricingList();
			Object oReturnedValue = this.m_oDataAccess.GetTouchTimePricing(CrewSize, RateType, licenseID);

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}

			return result;
		}

		/// <summary>
		/// The pricing object is serialized locally and sent as bytes with licenseID. Because
		/// GetBinarySerialization is called on TTPricing, a null argument throws
		/// NullReferenceException.
		/// </summary>
		private void UpdateTouchTimePricingP(TouchTimePricing TTPricing, int licenseID)
		{
			this.m_oDataAccess.UpdateTouchTimePricing(TTPricing.GetBinarySerialization(), licenseID);
		}

		private void DeleteTouchTimePricingP(int? CrewSize, int? RateType, int licenseID)
		{
			this.m_oDataAccess.DeleteTouchTimePricing(CrewSize, RateType, licenseID);
		}
		
		/// <summary>
		/// An unknown or missing warranty comes back as a new Warranty with default values, not
		/// null. A null check therefore cannot detect absence.
		/// </summary>
		private Warranty GetWarrantyP(int WarrantyID)
		{
			Warranty oWarranty = new Warranty();
			Object oReturnedValue = this.m_oDataAccess.GetWarranty(WarrantyID);

			byte[] serialData = ((Byte[])(oReturnedValue));

			if (serialData != null && serialData.Length > 0)
			{
				oWarranty.LoadBinarySerialization(serialData);
			}

			return oWarranty;
		}

		private WarrantyList GetAllWarrantiesP()
		{
			WarrantyList result = new WarrantyList();
			Object oReturnedValue = this.m_oDataAccess.GetAllWarranties();

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}

			return result;
		}
		
		private WarrantyLength GetWarrantyLengthP(int WarrantyLengthID)
		{
			WarrantyLength oWarrantyLength = new WarrantyLength();
			Object oReturnedValue = this.m_oDataAccess.GetWarrantyLength(WarrantyLengthID);

			byte[] serialData = ((Byte[])(oReturnedValue));

			if (serialData != null && serialData.Length > 0)
			{
				oWarrantyLength.LoadBinarySerialization(serialData);
			}

			return oWarrantyLength;
		}

		/// <summary>
		/// This overload picks a length by warranty and date instead of by the length's own ID. The
		/// remote overload makes the selection, and the empty case behaves as in the ID-based
		/// version.
		/// </summary>
		private WarrantyLength GetWarrantyLengthP(int WarrantyID, DateTime WarrantyDate)
		{
			WarrantyLength oWarrantyLength = new WarrantyLength();
			Object oReturnedValue = this.m_oDataAccess.GetWarrantyLength(WarrantyID, WarrantyDate);

			byte[] serialData = ((Byte[])(oReturnedValue));

			if (serialData != null && serialData.Length > 0)
			{
				oWarrantyLength.LoadBinarySerialization(serialData);
			}

			return oWarrantyLength;
		}

		private WarrantyLengthList GetAllWarrantyLengthsP()
		{
			WarrantyLengthList result = new WarrantyLengthList();
			Object oReturnedValue = this.m_oDataAccess.GetAllWarrantyLengths();

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}

			return result;
		}

		private WarrantyLengthList GetWarrantyLengthsForWarrantyP(int WarrantyID)
		{
			WarrantyLengthList result = new WarrantyLengthList();
			Object oReturnedValue = this.m_oDataAccess.GetWarrantyLengthsForWarranty(WarrantyID);

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}

			return result;
		}

		/// <summary>
		/// Sends the serialized warranty and returns the remote integer result.
		/// UpdateWarrantyLengthP follows the same pattern for a single length.
		/// </summary>
		private int UpdateWarrantyP(Warranty warranty)
		{
			return this.m_oDataAccess.UpdateWarranty(warranty.GetBinarySerialization());
		}

		private int UpdateWarrantyLengthP(WarrantyLength warrantyLength)
		{
			return this.m_oDataAccess.UpdateWarrantyLength(warrantyLength.GetBinarySerialization());
		}

		private void DeleteWarrantyP(int WarrantyID)
		{
			this.m_oDataAccess.DeleteWarranty(WarrantyID);
		}

		private void DeleteWarrantyLengthP(int WarrantyLengthID)
		{
			this.m_oDataAccess.DeleteWarrantyLength(WarrantyLengthID);
		}

		/// <summary>
		/// Returns the integer IDs the remote call lists for the client, or an empty list when the
		/// payload is null or empty.
		/// </summary>
		private List<int> GetClientsToWarrantiesP(Guid ClientID)
		{
			List<int> result = new List<int>();
			Object oReturnedValue = this.m_oDataAccess.GetClientsToWarranties(ClientID);

			byte[] serialList = ((Byte[])(oReturnedValue));
			
			if (serialList != null && serialList.Length > 0)
			{
				result = BaseSerializationHelper.LoadIntBinarySerialization(serialList, true);
			}

			return result;
		}
		
		private ProductTypeList GetProductTypesP()
		{
			ProductTypeList result = new ProductTypeList();
			Object oReturnedValue = this.m_oDataAccess.GetProductTypes();

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}		
	
			return result;
		}

		private void DeleteProductTypeP(int ProductTypeID)
		{
			this.m_oDataAccess.DeleteProductType(ProductTypeID);
		}

		private void SaveProductTypeP(ProductType ProductType)
		{
			this.m_oDataAccess.SaveProductType(ProductType.GetBinarySerialization());
		}

		/// <summary>
		/// All ten arguments are forwarded unchanged and in the same order. None of the flags are
		/// evaluated here, so the whole decision comes from the remote
		/// WillQuoteExceedClientCreditLimit.
		/// </summary>
		private bool WillQuoteExceedClientCreditLimitP(Guid ClientID, Guid QuoteID, double QuotePrice, decimal CashDeposits,
		   bool CalculateQuoteInfoOnServer, bool CheckOutstandingQuotes, bool DeductCashDeposits, bool DeductCreditMemos,
		   bool PackingChargeInHandling, bool PackingChargeUseQuantity)
		{
			return m_oDataAccess.WillQuoteExceedClientCreditLimit(ClientID, QuoteID, QuotePrice, CashDeposits,
		   CalculateQuoteInfoOnServer, CheckOutstandingQuotes, DeductCashDeposits, DeductCreditMemos,
		   PackingChargeInHandling, PackingChargeUseQuantity);
		}

		/// <summary>
		/// The search criteria are serialized to bytes, and the view-source enum is converted to
		/// its integer value with Convert.ToInt32. GetArchiveDMOAutomationErrorsP applies the same
		/// two conversions.
		/// </summary>
		private ArchiveApplicationErrorList GetArchiveApplicationErrorsP(ArchiveLogSearch search, ArchiveLogViewSource source)
		{
			ArchiveApplicationErrorList result = new ArchiveApplicationErrorList();

			Object oReturnedValue = this.m_oDataAccess.GetArchiveApplicationErrors(search.GetBinarySerialization(), Convert.ToInt32(source));

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}		
	
			return result;
		}

		private ArchiveDMOAutomationErrorList GetArchiveDMOAutomationErrorsP(ArchiveLogSearch search, ArchiveLogViewSource source)
		{
			ArchiveDMOAutomationErrorList result = new ArchiveDMOAutomationErrorList();

			Object oReturnedValue = this.m_oDataAccess.GetArchiveDMOAutomationErrors(search.GetBinarySerialization(), Convert.ToInt32(source));

			byte[] serialList = ((Byte[])(oReturnedValue));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}				
	
			return result;
		}
		
		/// <summary>
		/// Decodes a list of strings through a SerializationReader and BaseSerializationHelper
		/// instead of a list class's own loader. An empty payload leaves the empty list in place.
		/// </summary>
		private List<String> GetArchiveUsersP(ArchiveLogViewSource source)
		{
			List<String> result = new List<String>();

			Object oReturnedValue = this.m_oDataAccess.GetArchiveUsers(Convert.ToInt32(source));

			byte[] serialData = ((Byte[])(oReturnedValue));

			if (serialData != null && serialData.Length > 0)
			{
				SerializationReader reader = new SerializationReader(serialData);
				result = BaseSerializationHelper.LoadBinarySerialization(reader);
				reader.Close();
			}

			return result;
		}
		
		private bool QuoteExistsInArchiveP(Guid quoteID)
		{
			return this.m_oDataAccess.QuoteExistsInArchive(quoteID);
		}

		private DateTime GetQuoteArchiveDateP(Guid quoteID)
		{
			return this.m_oDataAccess.GetQuoteArchiveDate(quoteID);
		}

		private bool RestoreQuoteFromArchiveP(string QuoteNumber)
		{
			return this.m_oDataAccess.RestoreQuoteFromArchive(QuoteNumber);
		}

		private string GetArchiveQuoteNumberP(Guid QuoteID)
		{
			return this.m_oDataAccess.GetArchiveQuoteNumber(QuoteID);
		}

		/// <summary>
		/// The lock key comes back through LockKey from the remote call. UnlockRestoreQuoteP takes
		/// an int LockKey, so a caller keeps this value to pair the two calls.
		/// </summary>
		private bool LockRestoreQuoteP(string QuoteNumber, int serverProcessingID, out int LockKey)
		{
			return this.m_oDataAccess.LockRestoreQuote(QuoteNumber, serverProcessingID, out LockKey);
		}

		private string GetRestoreQuoteUserP()
		{
			return this.m_oDataAccess.GetRestoreQuoteUser();
		}

		private void UnlockRestoreQuoteP(int LockKey)
		{
			this.m_oDataAccess.UnlockRestoreQuote(LockKey);
		}

		private string GetClientSecurityXMLP(Guid ParentClientID, Guid ClientID)
		{
			return this.m_oDataAccess.GetClientSecurityXML(ParentClientID, ClientID);
		}

		private string GetPKVersionCommentP(Guid VersionID)
		{
			return this.m_oDataAccess.GetPKVersionComment(VersionID);
		}
		
		private void AddLineItemMasterBomUpdateHistoryP(Guid QuoteID, Guid LineItemID, Guid UserID, int MasterNumber, int MinorNumber, int pkVersion)
		{
			this.m_oDataAccess.AddLineItemMasterBomUpdateHistory(QuoteID, LineItemID, UserID, MasterNumber, MinorNumber, pkVersion);
		}

		/// <summary>
		/// Here the remote call is typed to return byte[] directly, so no cast is needed. The
		/// null-or-empty check still leaves a default TemplateInfo when nothing comes back.
		/// </summary>
		private TemplateInfo GetTemplateInfoP(int templateID)
		{
			TemplateInfo result = new TemplateInfo();

			byte[] value = this.m_oDataAccess.GetTemplateInfo(templateID);
			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		private void UpdateChildQuoteFlagP(Guid quotationID, int childQuotesCount)
		{
			this.m_oDataAccess.UpdateChildQuoteFlag(quotationID, childQuotesCount);
		}

		/// <summary>
		/// The type is written fully qualified to pick the QuoteLimitedInfoList from
		/// ZALDETIA.IDataAccess.
		/// </summary>
		private ZALDETIA.IDataAccess.QuoteLimitedInfoList GetQuoteChildrenP(Guid QuoteID)
		{
			ZALDETIA.IDataAccess.QuoteLimitedInfoList result = new ZALDETIA.IDataAccess.QuoteLimitedInfoList();
			object value = this.m_oDataAccess.GetQuoteChildren(QuoteID);
			byte[] serialList = ((Byte[])(value));

			if (serialList != null && serialList.Length > 0)
			{
				result.LoadBinarySerialization(serialList);
			}

			return result;
		}

		private string GetTwoStepCompanyNameP(Guid companyID)
		{
			return this.m_oDataAccess.GetTwoStepCompanyName(companyID);
		}

		/// <summary>
		/// The remote integer is cast straight to the enum. C# accepts such a cast for any integer,
		/// so a value with no named member passes through without error.
		/// GetTwoStepCompanyMarkupTypeP does the same with its own enum.
		/// </summary>
		private TwoStepCompanyMarkupPriceTypes GetTwoStepCompanyMarkupPriceTypeP(Guid companyID)
		{
			return (TwoStepCompanyMarkupPriceTypes)this.m_oDataAccess.GetTwoStepCompanyMarkupPriceType(companyID);
		}

		private TwoStepCompanyMarkupTypes GetTwoStepCompanyMarkupTypeP(Guid companyID)
		{
			return (TwoStepCompanyMarkupTypes)this.m_oDataAccess.GetTwoStepCompanyMarkupType(companyID);
		}

		private TwoStepCompanyDiscountList GetTwoStepCompanyDiscountsP(Guid twoStepCompanyID)
		{
			TwoStepCompanyDiscountList result = new TwoStepCompanyDiscountList();

			byte[] value = this.m_oDataAccess.GetTwoStepCompanyDiscounts(twoStepCompanyID);

			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		private string GetShippingMethodNameP(Guid shippingMethodID)
		{
			return this.m_oDataAccess.GetShippingMethodName(shippingMethodID);
		}

		private string GetShippingZoneNameP(Guid shippingZoneID)
		{
			return this.m_oDataAccess.GetShippingZoneName(shippingZoneID);
		}

		private LineItemMasterHashCode GetHashCodeEntryForLineItemMasterP(Guid LineItemMasterID)
		{
			LineItemMasterHashCode result = new LineItemMasterHashCode();

			byte[] value = this.m_oDataAccess.GetHashCodeEntryForLineItemMaster(LineItemMasterID);
			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		/// <summary>
		/// Relays the remote answer for this disclaimer ID and client pair. No local lookup is
		/// made.
		/// </summary>
		private bool ValidClientDisclaimerForClientP(int id, Guid clientID)
		{
			return this.m_oDataAccess.ValidClientDisclaimerForClient(id, clientID);
		}

		private ClientDisclaimerList GetDisclaimersForClientP(Guid clientID)
		{
			ClientDisclaimerList result = new ClientDisclaimerList();

			byte[] value = this.m_oDataAccess.GetDisclaimersForClient(clientID);

			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		private void DeleteClientDisclaimerP(int id)
		{
			this.m_oDataAccess.DeleteClientDisclaimer(id);
		}

		private void SaveClientDisclaimerP(ClientDisclaimer disclaimer)
		{
			this.m_oDataAccess.SaveClientDisclaimer(disclaimer.GetBinarySerialization());
		}

		private void SetClientDisclaimerAsDefaultP(int ID, int value)
		{
			this.m_oDataAccess.SetClientDisclaimerAsDefault(ID, value);
		}

		/// <summary>
		/// The two search strings, the parent-only flag and the parent restriction are forwarded
		/// unchanged. No filtering happens locally.
		/// </summary>
		private ClientSearchInformationList GetAllClientIDsNamesIIDsP(string IntegrationIDSearchString, string NameSearchString, bool OnlyParentClients, Guid RestrictByParentClient)
		{
			ClientSearchInformationList result = new ClientSearchInformationList();

			byte[] value = this.m_oDataAccess.GetAllClientIDsNamesIIDs(IntegrationIDSearchString, NameSearchString, OnlyParentClients, RestrictByParentClient);
			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		/// <summary>
		/// The options travel as one serialized payload instead of separate arguments. The result
		/// type is the same ClientSearchInformationList as in GetAllClientIDsNamesIIDsP.
		/// </summary>
		private ClientSearchInformationList GetClientSearchResultsP(ClientSearchOptions oCSO)
		{
			ClientSearchInformationList result = new ClientSearchInformationList();

			byte[] value = this.m_oDataAccess.GetClientSearchResults(oCSO.GetBinarySerialization());
			
			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		private bool AreParentChildClientRelationshipsUsedP()
		{
			return this.m_oDataAccess.AreParentChildClientRelationshipsUsed();
		}

		/// <summary>
		/// Unlike its neighbours this wrapper is public, so code outside the class can call it too.
		/// Both flags are forwarded unchanged.
		/// </summary>
		public bool ClientRelationshipExistsP(Guid clientID, bool checkForParent, bool checkForChildren)
		{
			return this.m_oDataAccess.ClientRelationshipExists(clientID, checkForParent, checkForChildren);
		}

		/// <summary>
		/// Uses the same string-list decoding as GetArchiveUsersP, keyed by a shipping ID instead
		/// of an archive source.
		/// </summary>
		private List<String> GetClientShippingExtraFieldsP(Guid shippingID)
		{
			List<String> result = new List<String>();

			Object oReturnedValue = this.m_oDataAccess.GetClientShippingExtraFields(shippingID);

			byte[] serialData = ((Byte[])(oReturnedValue));

			if (serialData != null && serialData.Length > 0)
			{
				SerializationReader reader = new SerializationReader(serialData);
				result = BaseSerializationHelper.LoadBinarySerialization(reader);
				reader.Close();
			}

			return result;
		}

		/// <summary>
		/// Serializes the payment and returns the remote integer result for the given quote.
		/// </summary>
		private int SaveQuotePaymentP(Guid gQuoteID, QuotePayment oPayment)
		{
			return this.m_oDataAccess.SaveQuotePayment(gQuoteID, oPayment.GetBinarySerialization());
		}

		private QuotePaymentList GetQuotePaymentsToRefundForClientP(Guid clientID)
		{
			QuotePaymentList result = new QuotePaymentList();

			byte[] value = this.m_oDataAccess.GetQuotePaymentsToRefundForClient(clientID);
			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		private QBMSAccountList GetQBMSAccountsP()
		{
			QBMSAccountList result = new QBMSAccountList();

			byte[] value = this.m_oDataAccess.GetQBMSAccounts();
			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		private void SaveQBMSAccountP(QBMSAccount oAccount)
		{
			this.m_oDataAccess.SaveQBMSAccount(oAccount.GetBinarySerialization());
		}

		private string GetQBMSConnectionTicketForClientP(Guid gClientID)
		{
			return this.m_oDataAccess.GetQBMSConnectionTicketForClient(gClientID);
		}

		private string GetClientDisclaimerP(int id)
		{
			return this.m_oDataAccess.GetClientDisclaimer(id);
		}

		private NameIDList GetDisclaimersForClientLimitedInfoP(Guid clientID)
		{
			NameIDList result = new NameIDList();

			byte[] value = this.m_oDataAccess.GetDisclaimersForClientLimitedInfo(clientID);

			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		private int GetDefaultDisclaimerForClientP(Guid clientID)
		{
			return this.m_oDataAccess.GetDefaultDisclaimerForClient(clientID);
		}

		private HeldItemTypeList GetHeldItemTypesP()
		{
			HeldItemTypeList result = new HeldItemTypeList();

			byte[] value = this.m_oDataAccess.GetHeldItemTypes();
			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		private bool SaveHeldItemTypesP(HeldItemTypeList lHeldItems)
		{
			return this.m_oDataAccess.SaveHeldItemTypes(lHeldItems.GetBinarySerialization());
		}

		/// <summary>
		/// Starts with an empty DataTable, so a missing payload gives a table with no rows instead
		/// of null. When data arrives, the empty table is replaced by the one AdoNetHelper rebuilds
		/// from the bytes.
		/// </summary>
		private DataTable GetSchedulableHeldItemsForQuoteP(Guid gQuoteID)
		{
			DataTable result = new DataTable();

			byte[] value = this.m_oDataAccess.GetSchedulableHeldItemsForQuote(gQuoteID);
			if (value != null && value.Length > 0)
			{
				result = AdoNetHelper.DeserializeDataTable(value);
			}
			return result;
		}

		/// <summary>
		/// The reverse of the read above: AdoNetHelper serializes the whole table, which is sent in
		/// one call.
		/// </summary>
		private void UpdateSchedulableHeldItemsForQuoteP(DataTable oData)
		{
			this.m_oDataAccess.UpdateSchedulableHeldItemsForQuote(AdoNetHelper.SerializeDataTable(oData));
		}

		/// <summary>
		/// The appointment is serialized and sent with UserContext. CancelAppointmentP has the same
		/// shape and differs only in the remote method it calls.
		/// </summary>
		private void CompleteAppointmentP(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext)
		{
			this.m_oDataAccess.CompleteAppointment(oAppointment.GetBinarySerialization(), UserContext);
		}

		private void CancelAppointmentP(ResourceSchedulingClassLibrary.AppointmentObject oAppointment, int UserContext)
		{
			this.m_oDataAccess.CancelAppointment(oAppointment.GetBinarySerialization(), UserContext);
		}

		/// <summary>
		/// Both outputs are filled directly by the remote call's out parameters. No defaults are
		/// applied here.
		/// </summary>
		private void GetClientRetentionDefaultsP(Guid gClientID, out int iRetentionBillDateTimespan, out HeldItemDeliveryMethods eDeliveryMethod)
		{
			this.m_oDataAccess.GetClientRetentionDefaults(gClientID, out iRetentionBillDateTimespan, out eDeliveryMethod);
		}

		private float GetDefaultRetentionPctP(Guid gClientID)
		{
			return this.m_oDataAccess.GetDefaultRetentionPct(gClientID);
		}

		private bool DoesClientRequireRetentionP(Guid gClientID)
		{
			return this.m_oDataAccess.DoesClientRequireRetention(gClientID);
		}

		private bool DoesOrderTypeRequireRetentionP(int iOrderTypeID)
		{
			return this.m_oDataAccess.DoesOrderTypeRequireRetention(iOrderTypeID);
		}

		private bool UnitHashExistsP(string hashCode, int checkDigit, bool checkAttributeXML)
		{
			return this.m_oDataAccess.UnitHashExists(hashCode, checkDigit, checkAttributeXML);
		}

		/// <summary>
		/// The serialized charges are sent together with UpdateLIMHashCode, LineItemMasterID,
		/// HashCode and QuoteID in a single remote call.
		/// </summary>
		private bool SaveLineLevelInstallationChargesP(Guid LineItemID, ChargeList InstallationCharges, bool UpdateLIMHashCode,
			Guid LineItemMasterID, string HashCode, Guid QuoteID)
		{
			bool result = this.m_oDataAccess.SaveLineLevelInstallationCharges(LineItemID, InstallationCharges.GetBinarySerialization(),
				UpdateLIMHashCode, LineItemMasterID, HashCode, QuoteID);

			// Dirty flags are cleared only after the remote save reports true. A save that returns
			// false leaves the charges marked as changed.
			if (result)
			{
				InstallationCharges.RemoveDirtyFlags();
			}
			return result;
		}

		private FENMEROCultureList GetLocalizationsP()
		{
			FENMEROCultureList result = new FENMEROCultureList();

			byte[] value = this.m_oDataAccess.GetLocalizations();
			if (value != null && value.Length > 0)
			{
				result.LoadBinarySerialization(value);
			}
			return result;
		}

		private bool QuoteTaskHasAppointmentsP(int taskID)
		{
			return this.m_oDataAccess.QuoteTaskHasAppointments(taskID);
		}

		/// <summary>
		/// The search list is serialized, and the paging and ordering values are forwarded
		/// unchanged. maxPage is passed by reference, so the caller's variable holds whatever the
		/// remote call writes to it.
		/// </summary>
		private ClientsStructSearchResultList PerformContactSearchP(SqlSearchList search, int currentPage, int contactsPerPage, string orderBy, bool ascending, ref int maxPage)
		{
			ClientsStructSearchResultList result = new ClientsStructSearchResultList();

			object value = this.m_oDataAccess.PerformContactSearch(search.GetBinarySerialization(), currentPage,
							contactsPerPage, orderBy, ascending, ref maxPage);
			// This method checks the payload for null only and casts it to Byte[] at the point of
			// loading.
			if (value != null)
			{
				result.LoadBinarySerialization(((Byte[])value));
			}
			return result;
		}

		#endregion
	}
}
