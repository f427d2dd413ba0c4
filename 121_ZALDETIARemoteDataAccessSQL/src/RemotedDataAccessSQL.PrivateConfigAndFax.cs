/*
 * These helpers wrap calls on the m_oDataAccess field, which exchanges byte arrays, and turn its
 * results into the typed objects that callers use. Most readers follow one pattern: they create an
 * empty result, call the matching m_oDataAccess method, load the bytes into the result only when
 * the array is non-null and non-empty, and return the result, so "no data" reaches the caller as
 * an empty object. LoadLineItemP, LoadLineItemMasterP and GetBrandsAllowedP differ: they return
 * null when nothing comes back. Writers go the other way and pass GetBinarySerialization() output.
 * Dates are rebuilt with DateTime.FromBinary, and enums are cast from ints or converted to ints.
 */
using System;
using System.Collections.Generic;
using System.Web;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.UserManagement;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemotedDataAccessSQL
		:ARemoteDataAccessSQL
		, IUserManagementDataAccess
	{
		#region IUserManagementDataAccess members
		/// <summary>
		/// Returns a new empty list when no bytes arrive. Otherwise the list is replaced wholesale
		/// by the one that BaseSerializationHelper deserializes as Guid values.
		/// </summary>
		private List<Guid> GetUsersToSalesRepIDsP()
		{
			List<Guid> list = new List<Guid>();

			byte[] bytes = m_oDataAccess.GetUsersToSalesRepIDs();

			// A null array and a zero-length array both count as "no data", so the deserializer is
			// never handed an empty buffer and the caller never gets null.
			if (bytes != null && bytes.Length > 0)
			{
				list = BaseSerializationHelper.LoadBinarySerialization<Guid>(bytes);
			}

			return list;
		}

		/// <summary>
		/// Unlike the Guid list above, NameGUIDList loads into its own instance, so the object
		/// created here is the one returned in both cases.
		/// </summary>
		private NameGUIDList GetUsersToSalesRepIDsAndNamesP()
		{
			NameGUIDList list = new NameGUIDList();
			byte[] bytes = m_oDataAccess.GetUsersToSalesRepIDsAndNames();

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;
		}

		/// <summary>
		/// String lists are read through a SerializationReader opened on the bytes, and the helper
		/// returns a fresh list that replaces the empty default.
		/// </summary>
		private List<string> GetUsersToSalesRepCodesP()
		{
			List<string> list = new List<string>();
			byte[] bytes = m_oDataAccess.GetUsersToSalesRepCodes();
			

			if (bytes != null && bytes.Length > 0)
			{
				SerializationReader reader = new SerializationReader(bytes);
				list = BaseSerializationHelper.LoadBinarySerialization(reader);
				// Closes the reader once the list has been built from it.
				reader.Close();
			}

			return list;
		}

		/// <summary>
		/// Plain pass-through: the string comes back from the data layer unconverted, so a null
		/// result reaches the caller as null.
		/// </summary>
		private string GetClientExtraFieldP(Guid ClientID, int Field)
		{
			return this.m_oDataAccess.GetClientExtraField(ClientID, Field);
		}

		private NameGUIDList GetChildClientsP()
		{
			NameGUIDList list = new NameGUIDList();
			byte[] bytes = m_oDataAccess.GetChildClients();

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;
		}

		private NameGUIDList GetParentClientsP()
		{
			NameGUIDList list = new NameGUIDList();
			byte[] bytes = m_oDataAccess.GetParentClients();

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;
		}

		/// <summary>
		/// ParentClientID is forwarded as the only filter, and the result is an empty list, not
		/// null, when the parent has no children or no bytes are returned.
		/// </summary>
		private List<Guid> GetChildClientIDsP(Guid ParentClientID)
		{
			List<Guid> list = new List<Guid>();
			byte[] bytes = m_oDataAccess.GetChildClientIDs(ParentClientID);

			if (bytes != null && bytes.Length > 0)
			{
				list = BaseSerializationHelper.LoadBinarySerialization<Guid>(bytes);
			}

			return list;
		}

		/// <summary>
		/// Despite the variable name, this returns a single Clients object filled from the billing
		/// bytes, or an empty Clients when there are none.
		/// </summary>
		private Clients GetClientBillingP(Guid ClientID)
		{
			Clients list = new Clients();
			byte[] bytes = m_oDataAccess.GetClientBilling(ClientID);

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;
		}

		private NameGUIDList GetClientsIntegrationIDForUserP(Guid UserID)
		{
			NameGUIDList narget = new NameGUIDList();

			byte[] bytes = m_oDataAccess.GetClientsIntegrationIDForUser(UserID);

			if (bytes != null && bytes.Length > 0)
			{
				narget.LoadBinarySerialization(bytes);
			}

			return narget;
		}

		/// <summary>
		/// FastSerializableDataSet loads through LoadSerialization, not LoadBinarySerialization, so
		/// it expects whatever format GetShippingZones produces for data sets.
		/// </summary>
		private FastSerializableDataSet GetShippingZonesP()
		{
			FastSerializableDataSet dsret = new FastSerializableDataSet();

			byte[] bytes = m_oDataAccess.GetShippingZones();

			if (bytes != null && bytes.Length > 0)
			{
				dsret.LoadSerialization(bytes);
			}

			return dsret;
		}

		/// <summary>
		/// Passes a null LCID so this overload reaches the two-argument reader below with no locale
		/// filter.
		/// </summary>
		private ConfiguratorStructList GetAllConfiguratorsP(bool IncludeTestPK)
		{
			return GetAllConfiguratorsP(IncludeTestPK, null);
		}

		/// <summary>
		/// Both IncludeTestPK and the nullable LCID go through unchanged. A null LCID is sent as
		/// null, not as a default number.
		/// </summary>
		private ConfiguratorStructList GetAllConfiguratorsP(bool IncludeTestPK, int? LCID)
		{
			ConfiguratorStructList d = new ConfiguratorStructList();

			byte[] bytes = m_oDataAccess.GetAllConfigurators(IncludeTestPK, LCID);

			if (bytes != null && bytes.Length > 0)
			{
				d.LoadBinarySerialization(bytes);
			}

			return d;
		}

		/// <summary>
		/// The null literal cannot convert to bool, so this call binds to the int? overload below
		/// and not to the bool overload above. It therefore uses the data-layer overload that takes
		/// no IncludeTestPK flag.
		/// </summary>
		private ConfiguratorStructList GetAllConfiguratorsP()
		{
			return GetAllConfiguratorsP(null);
		}

		private ConfiguratorStructList GetAllConfiguratorsP(int? LCID)
		{
			ConfiguratorStructList d = new ConfiguratorStructList();

			byte[] bytes = m_oDataAccess.GetAllConfigurators(LCID);

			if (bytes != null && bytes.Length > 0)
			{
				d.LoadBinarySerialization(bytes);
			}

			return d;
		}

		/// <summary>
		/// The bool comes straight from the data layer with no conversion.
		/// </summary>
		private bool CheckForPKVersionP(Guid VersionID)
		{
			return this.m_oDataAccess.CheckForPKVersion(VersionID);
		}

		private clsMessageOfTheDayList GetAllMessageOfTheDayP()
		{
			clsMessageOfTheDayList list = new clsMessageOfTheDayList();
			byte[] bytes = m_oDataAccess.GetAllMessageOfTheDay();

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;
		}

		/// <summary>
		/// Sends the serialized MOTDList and returns nothing, so nothing is read back into MOTDList
		/// here. A null MOTDList throws when GetBinarySerialization is called on it.
		/// </summary>
		private void GetMessageOfTheDayToApplicationsP(clsMessageOfTheDayList MOTDList)
		{
			this.m_oDataAccess.GetMessageOfTheDayToApplications(MOTDList.GetBinarySerialization());
		}

		/// <summary>
		/// Returns the data layer's count for userID unchanged.
		/// </summary>
		private int MessageOfTheDayCountP(Guid userID)
		{
			return this.m_oDataAccess.MessageOfTheDayCount(userID);
		}

		/// <summary>
		/// The whole message object is serialized and sent as one array, and the data layer decides
		/// between add and edit.
		/// </summary>
		private void AddEditMessageOfTheDayP(clsMessageOfTheDay MOTD)
		{
			this.m_oDataAccess.AddEditMessageOfTheDay(MOTD.GetBinarySerialization());
		}

		private int GetUserFavoriteCountP(Guid userID)
		{
			return this.m_oDataAccess.GetUserFavoriteCount(userID);
		}

		/// <summary>
		/// Both the favorite ID and the user ID are forwarded, and the returned bool is passed
		/// straight back.
		/// </summary>
		private bool DeleteFavoriteP(int favoriteID, Guid userID)
		{
			return this.m_oDataAccess.DeleteFavorite( favoriteID, userID );
		}

		private bool IsFavoriteNameUniqueP(Guid userID, string favoriteName)
		{
			return this.m_oDataAccess.IsFavoriteNameUnique(userID, favoriteName);
		}
		
		private void DeleteMessageOfTheDayP(Guid MessageID)
		{
			this.m_oDataAccess.DeleteMessageOfTheDay(MessageID);
		}

		private void UpdateLastMsgOfTheDayUpdatedP()
		{
			this.m_oDataAccess.UpdateLastMsgOfTheDayUpdated();
		}

		/// <summary>
		/// The data layer returns a long in DateTime.ToBinary form, and FromBinary restores both
		/// the ticks and the DateTimeKind encoded in it.
		/// </summary>
		private DateTime GetShipDateP(Guid QuoteID)
		{
			return DateTime.FromBinary(m_oDataAccess.GetShipDate(QuoteID));
		}

		/// <summary>
		/// Decoded the same way as GetShipDateP, so the stored value must be a ToBinary encoding,
		/// not plain ticks.
		/// </summary>
		private DateTime GetDateRequestedP(Guid QuoteID)
		{
			return DateTime.FromBinary(this.m_oDataAccess.GetDateRequested(QuoteID));
		}

		private DateTime GetOrderDateP(Guid QuoteID)
		{
			return DateTime.FromBinary(this.m_oDataAccess.GetOrderDate(QuoteID));
		}

		/// <summary>
		/// Gives an empty ClientShippingInfo, not null, when the ShippingID yields no bytes.
		/// </summary>
		private ClientShippingInfo GetConfiguratorClientShippingInfoP(Guid ShippingID)
		{
			ClientShippingInfo CSI = new ClientShippingInfo();
			byte[] bytes = m_oDataAccess.GetConfiguratorClientShippingInfo(ShippingID);

			if (bytes != null && bytes.Length > 0)
				CSI.LoadBinarySerialization(bytes);

			return CSI;
		}

		private string GetUserNameP(Guid UserID)
		{
			return this.m_oDataAccess.GetUserName(UserID);
		}

		/// <summary>
		/// Same empty-object fallback: a missing company returns a default TwoStepCompanyData.
		/// </summary>
		private TwoStepCompanyData GetCompanyP(Guid CompanyID)
		{
			TwoStepCompanyData comp = new TwoStepCompanyData();
			byte[] bytes = m_oDataAccess.GetCompany(CompanyID);

			if (bytes != null && bytes.Length > 0)
				comp.LoadBinarySerialization(bytes);

			return comp;
		}

		/// <summary>
		/// Builds the per-master hash-code list for one quote, and the list stays empty when the
		/// quote returns no bytes.
		/// </summary>
		private LineItemMasterHashCodeList GetHashCodesForLineItemMastersP(Guid QuoteID)
		{
			LineItemMasterHashCodeList hc = new LineItemMasterHashCodeList();
			byte[] bytes = m_oDataAccess.GetHashCodesForLineItemMasters(QuoteID);

			if (bytes != null && bytes.Length > 0)
			{
				hc.LoadBinarySerialization(bytes);
			}

			return hc;
		}

		private DayOfWeek GetShipDayP(Guid ShippingID)
		{
			// The int is cast to DayOfWeek (0 is Sunday through 6 is Saturday). The cast does no
			// range check, so for example 7 would give an undefined DayOfWeek value.
			return (DayOfWeek)m_oDataAccess.GetShipDay(ShippingID);
		}

		/// <summary>
		/// Reports from the data layer whether the shipping ID has a ship day. It is a separate
		/// call from GetShipDayP.
		/// </summary>
		private bool HasShippingDayP(Guid ShippingID)
		{
			return m_oDataAccess.HasShippingDay(ShippingID);
		}

		/// <summary>
		/// Unlike most readers here, this returns null when no bytes come back, so callers must
		/// test for null rather than for an empty item.
		/// </summary>
		private clsLineItem LoadLineItemP(System.Guid lineItemId, QuoteRowSchemaVersions quoteRowSchemaVersion)
		{
			byte[] oLI;
			// The schema-version enum goes to the data layer as its int value, and the serialized
			// line item comes back through the out array.
			this.m_oDataAccess.LoadLineItem(out oLI, Convert.ToInt32(quoteRowSchemaVersion), lineItemId);
			if (oLI != null && oLI.Length > 0)
			{
				clsLineItem li = null;
				li = new clsLineItem();
				li.LoadBinarySerialization(oLI);
				return li;
			}
			return null;
		}

		private clsLineItemMaster LoadLineItemMasterP(System.Guid lineItemMasterId, LineLoadingOptions loadingOptions)
		{
			byte[] boLIM = null;
			// A null loadingOptions is sent as a null array rather than being serialized, so
			// GetBinarySerialization is only called on a real object.
			m_oDataAccess.LoadLineItemMaster(out boLIM, (loadingOptions == null ? null : loadingOptions.GetBinarySerialization()), lineItemMasterId);
			if (boLIM != null && boLIM.Length > 0)
			{
				clsLineItemMaster li = null;
				li = new clsLineItemMaster();
				li.LoadBinarySerialization(boLIM);
				return li;
			}
			// As with LoadLineItemP, a missing master returns null, not an empty object.
			return null;
		}


		/// <summary>
		/// Returns the raw bytes without decoding, so turning them into a configuration is left to
		/// the caller.
		/// </summary>
		private byte[] LoadUnitConfigHashP(string hashCode, int checkDigit)
		{
			return this.m_oDataAccess.LoadUnitConfigHash(hashCode, checkDigit);
		}

		private bool FaxSentForQuoteP(Guid QuoteID)
		{
			return this.m_oDataAccess.FaxSentForQuote(QuoteID);
		}

		private string GetClientFaxNumberP(Guid ClientID)
		{
			return m_oDataAccess.GetClientFaxNumber(ClientID);
		}

		/// <summary>
		/// DefaultFaxNumberOption is an EmailAddressOptions value sent as its int. Both the client
		/// ID and the ship-address ID go through unchanged.
		/// </summary>
		private FaxNumberForFaxFormList GetClientFaxNumbersP( Guid gClientID, Guid gClientShipAddressID, EmailAddressOptions DefaultFaxNumberOption)
		{
			FaxNumberForFaxFormList list = new FaxNumberForFaxFormList();

			byte[] bytes = m_oDataAccess.GetClientFaxNumbers(gClientID, gClientShipAddressID, Convert.ToInt32(DefaultFaxNumberOption));

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;

		}

		private FaxDataTypes GetFaxDataTypeP()
		{
			// The int from the data layer is cast to FaxDataTypes without validation.
			return (FaxDataTypes)this.m_oDataAccess.GetFaxDataType();
		}

		/// <summary>
		/// IncludeFaxData is forwarded so the data layer decides whether to include the fax
		/// payload. An empty FaxQueueData comes back when there are no bytes.
		/// </summary>
		private FaxQueueData GetFaxQueueDataP(Guid ID, bool IncludeFaxData)
		{
			FaxQueueData data = new FaxQueueData();
			byte[] bytes = m_oDataAccess.GetFaxQueueData( ID, IncludeFaxData);

			if (bytes != null && bytes.Length > 0)
				data.LoadBinarySerialization(bytes);

			return data;
		}

		private bool SaveFaxDataToDatabaseP()
		{
			return this.m_oDataAccess.SaveFaxDataToDatabase();
		}

		private void SaveFaxQueueDataP(FaxQueueData data)
		{
			// The queue entry is serialized whole, so a null data argument throws before the data
			// layer is reached.
			this.m_oDataAccess.SaveFaxQueueData(data.GetBinarySerialization());
		}

		/// <summary>
		/// Value is forwarded as an int, not a bool, so the flag can hold more than two states as
		/// far as this wrapper is concerned.
		/// </summary>
		private bool SetFaxSentFlagForQuoteP(Guid QuoteID,  int Value)
		{
			return m_oDataAccess.SetFaxSentFlagForQuote( QuoteID, Value);
		}


		/// <summary>
		/// An empty ShippingBranch is returned when the ID yields no bytes.
		/// </summary>
		private ShippingBranch GetShippingBranchP(Guid ID)
		{
			ShippingBranch SB = new ShippingBranch();
			byte[] bytes = m_oDataAccess.GetShippingBranch(ID);

			if (bytes != null && bytes.Length > 0)
				SB.LoadBinarySerialization(bytes);

			return SB;
		}

		/// <summary>
		/// The search object is serialized as the request, and the result is a display list that
		/// stays empty when nothing matches.
		/// </summary>
		private ExceptionRemotingMessageLogDisplayList GetExceptionRemotingMessageLogForDisplayP(BaseRemotingMessageLogSearch search)
		{
			ExceptionRemotingMessageLogDisplayList displayList = new ExceptionRemotingMessageLogDisplayList();
			byte[] bytes = this.m_oDataAccess.GetExceptionRemotingMessageLogForDisplay(search.GetBinarySerialization());

			if (bytes != null && bytes.Length > 0)
				displayList.LoadBinarySerialization(bytes);

			return displayList;
		}

		/// <summary>
		/// Same shape as the exception log reader, but it deserializes token log rows from a
		/// different data-layer method.
		/// </summary>
		private TokenRemotingMessageLogDisplayList GetTokenRemotingMessageLogForDisplayP(BaseRemotingMessageLogSearch search)
		{
			TokenRemotingMessageLogDisplayList displayList = new TokenRemotingMessageLogDisplayList();
			byte[] bytes = this.m_oDataAccess.GetTokenRemotingMessageLogForDisplay(search.GetBinarySerialization());

			if (bytes != null && bytes.Length > 0)
				displayList.LoadBinarySerialization(bytes);

			return displayList;
		}
	
		/// <summary>
		/// bIncludeDeleted is the only filter, and the result is an empty list when nothing comes
		/// back.
		/// </summary>
		private ZALDETIA.CommonLibrary.CustomSetupChargeList GetCustomSetupChargesP(bool bIncludeDeleted)
		{
			ZALDETIA.CommonLibrary.CustomSetupChargeList list = new ZALDETIA.CommonLibrary.CustomSetupChargeList();

			byte[] bytes = m_oDataAccess.GetCustomSetupCharges(bIncludeDeleted);

			if (bytes != null && bytes.Length > 0)
				list.LoadBinarySerialization(bytes);

			return list;
		}

		private ZALDETIA.CommonLibrary.CustomSetupChargeList GetCustomSetupChargesP(bool bIncludeDeleted, bool bIncludeInactive, List<CustomSetupChargeType> listCustomSetupChargeTypes)
		{
			ZALDETIA.CommonLibrary.CustomSetupChargeList list = new ZALDETIA.CommonLibrary.CustomSetupChargeList();

			// Each CustomSetupChargeType is mapped to its int through CustomSetupChargeTypeToInt
			// and packed with GetIntBinarySerialization. For example, two enum values with
			// underlying ints 1 and 3 are sent as an int list holding 1 and 3. A null type list
			// throws at ConvertAll.
			byte[] bytes = m_oDataAccess.GetCustomSetupCharges(bIncludeDeleted, bIncludeInactive,
				BaseSerializationHelper.GetIntBinarySerialization(listCustomSetupChargeTypes.ConvertAll<int>(new Converter<CustomSetupChargeType, int>(CustomSetupChargeTypeToInt)), true));

			if (bytes != null && bytes.Length > 0)
				list.LoadBinarySerialization(bytes);

			return list;
		}

		private ZALDETIA.CommonLibrary.CustomSetupCharge GetCustomSetupChargeP(int CustomSetupChargeID)
		{
			ZALDETIA.CommonLibrary.CustomSetupCharge customSetupCharge = new ZALDETIA.CommonLibrary.CustomSetupCharge();

			byte[] bytes = m_oDataAccess.GetCustomSetupCharge(CustomSetupChargeID);

			if (bytes != null && bytes.Length > 0)
				customSetupCharge.LoadBinarySerialization(bytes);

			return customSetupCharge;
		}
		
		/// <summary>
		/// Returns the int the data layer produces for the saved charge.
		/// </summary>
		private int SaveCustomSetupChargeP(ZALDETIA.CommonLibrary.CustomSetupCharge customSetupCharge)
		{
			return this.m_oDataAccess.SaveCustomSetupCharge(customSetupCharge.GetBinarySerialization());
		}
		/// <summary>
		/// Used as the Converter delegate above. Convert.ToInt32 returns the enum's underlying
		/// integer value.
		/// </summary>
		private int CustomSetupChargeTypeToInt(ZALDETIA.CommonLibrary.Quotation.CustomSetupChargeType pf)
		{
			return Convert.ToInt32(pf);
		}

		private void SaveTouchQuoteProductCategoriesP(Guid quoteID, ZALDETIA.CommonLibrary.Quotation.TouchQuoteProductCategories categories)
		{
			
			// The categories object is serialized and stored against quoteID, and nothing is
			// returned.
			this.m_oDataAccess.SaveTouchQuoteProductCategories(quoteID, categories.GetBinarySerialization());
		}

		private MessageList GetDisplayMessagesP()
		{
			MessageList list = new MessageList();

			byte[] bytes = m_oDataAccess.GetDisplayMessages();

			if (bytes != null && bytes.Length > 0)
				list.LoadBinarySerialization(bytes);

			return list;
		}

		private void UpdateReadOnlyFlagP(Guid QuoteID, bool ReadOnly)
		{
			this.m_oDataAccess.UpdateReadOnlyFlag(QuoteID, ReadOnly);
		}

		/// <summary>
		/// SpecialUnitStatus, the search text and the date array are forwarded as given, so the
		/// meaning of each DateParameters entry is set by the data layer.
		/// </summary>
		private SpecialOrderDisplayList GetSpecialOrderLinesP(int SpecialUnitStatus, string SearchCriteria, DateTime[] DateParameters)
		{
			SpecialOrderDisplayList list = new SpecialOrderDisplayList();

			byte[] bytes = m_oDataAccess.GetSpecialOrderLines(SpecialUnitStatus, SearchCriteria, DateParameters);

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;
		}

		#region Special Order Dynamic

		private SpecialOrderDisplayList GetSpecialOrderLinesDynamicP(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria, DateTime[] DateParameters)
		{
			SpecialOrderDisplayList list = new SpecialOrderDisplayList();

			byte[] bytes = m_oDataAccess.GetSpecialOrderLinesDynamic(SpecialUnitStatus, QuoteNumber, SearchCriteria, DateParameters);

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;
		}

		/// <summary>
		/// Adds IncludeClientsTable and ColumnsFromClientsTable to the overload above and forwards
		/// both unchanged.
		/// </summary>
		private SpecialOrderDisplayList GetSpecialOrderLinesDynamicP(int SpecialUnitStatus, string QuoteNumber, string SearchCriteria, bool IncludeClientsTable, string ColumnsFromClientsTable, DateTime[] DateParameters)
		{
			SpecialOrderDisplayList list = new SpecialOrderDisplayList();

			byte[] bytes = m_oDataAccess.GetSpecialOrderLinesDynamic(SpecialUnitStatus, QuoteNumber, SearchCriteria, IncludeClientsTable, ColumnsFromClientsTable, DateParameters);

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;
		}

		/// <summary>
		/// Narrows by status and quote number only, and reuses SpecialOrderDisplayList for
		/// quote-level rows.
		/// </summary>
		private SpecialOrderDisplayList GetSpecialOrderQuotesDynamicP(int SpecialUnitStatus, string QuoteNumber)
		{
			SpecialOrderDisplayList list = new SpecialOrderDisplayList();

			byte[] bytes = m_oDataAccess.GetSpecialOrderQuotesDynamic(SpecialUnitStatus, QuoteNumber);

			if (bytes != null && bytes.Length > 0)
			{
				list.LoadBinarySerialization(bytes);
			}

			return list;
		}
		#endregion

		/// <summary>
		/// Returns the Guid from the data layer unchanged for the quote and status pair.
		/// </summary>
		private Guid GetSpecialOrderStatusAssignmentP(Guid QuoteID, int Status)
		{
			return this.m_oDataAccess.GetSpecialOrderStatusAssignment(QuoteID, Status);
		}
		
		private SpecialOrderStatusList GetSpecialOrderStatusesP()
		{
			SpecialOrderStatusList tfs = new SpecialOrderStatusList();
			byte[] bytes = m_oDataAccess.GetSpecialOrderStatuses();

			if (bytes != null && bytes.Length > 0)
				tfs.LoadBinarySerialization(bytes);

			return tfs;
		}

		private void SaveClientToPriceBooksP(Guid ClientID, Dictionary<int, int> PriceBooks)
		{
			// The dictionary is passed by reference to the data layer and is not serialized here.
			this.m_oDataAccess.SaveClientToPriceBooks(ClientID, PriceBooks);
		}

		private void GetClientPriceBooksP(Guid ClientID, out clsPriceBookList ClientAssociatedPriceBooks, out clsPriceBookList RestrictedByClientPriceBooks, out clsPriceBookList AllClientPriceBooks)
		{
			// All three out lists are created before the call, so each out parameter holds a list
			// even when its bytes are missing.
			ClientAssociatedPriceBooks = new clsPriceBookList();
			RestrictedByClientPriceBooks = new clsPriceBookList();
			AllClientPriceBooks = new clsPriceBookList();

			byte[] bytesCAPB;
			byte[] bytesRBCPB;
			byte[] bytesACPB;

			this.m_oDataAccess.GetClientPriceBooks(ClientID, out bytesCAPB, out bytesRBCPB, out bytesACPB);
			// Only null is checked here, not length, so a zero-length array is still passed to
			// LoadBinarySerialization, unlike the other readers.
			if (bytesCAPB != null)
				ClientAssociatedPriceBooks.LoadBinarySerialization(bytesCAPB);
			if (bytesRBCPB != null)
				RestrictedByClientPriceBooks.LoadBinarySerialization(bytesRBCPB);
			if (bytesACPB != null)
				AllClientPriceBooks.LoadBinarySerialization(bytesACPB);

		}

		private clsPriceBookList GetPriceBooksP(bool ShowAll, Guid ClientID, DateTime effectiveDate)
		{
			clsPriceBookList list = new clsPriceBookList();

			// ShowAll, ClientID and effectiveDate go through unchanged, and the result is an empty
			// list when no books match.
			byte[] bytes = m_oDataAccess.GetPriceBooks(ShowAll, ClientID, effectiveDate);

			if (bytes != null && bytes.Length > 0)
				list.LoadBinarySerialization(bytes);

			return list;
		}

		/// <summary>
		/// An unknown ID returns an empty clsPriceBook, not null.
		/// </summary>
		private clsPriceBook GetPriceBookObjectP(int ID)
		{
			clsPriceBook pricebook = new clsPriceBook();

			byte[] bytes = m_oDataAccess.GetPriceBookObject(ID);

			if (bytes != null && bytes.Length > 0)
				pricebook.LoadBinarySerialization(bytes);

			return pricebook;
		}

		private void UpdateSpecialOrderEmailP(Guid LineItemID, DateTime timestamp)
		{
			this.m_oDataAccess.UpdateSpecialOrderEmail(LineItemID, timestamp);
		}

		private void UpdateSpecialOrderOpenedP(Guid LineItemID, bool status)
		{
			this.m_oDataAccess.UpdateSpecialOrderOpened(LineItemID, status);
		}

		private List<int> GetUsersToBrandsP(Guid UserID)
		{
			List<int> brands = new List<int>();
			byte[] bytes = m_oDataAccess.GetUsersToBrands(UserID);

			// Int lists are decoded with the same true flag that GetCustomSetupChargesP uses when
			// encoding them.
			if (bytes != null && bytes.Length > 0)
				brands = BaseSerializationHelper.LoadIntBinarySerialization(bytes, true);

			return brands;
		}

		private List<int> GetClientsToBrandsP(Guid ClientID)
		{
			List<int> brands = new List<int>();
			byte[] bytes = m_oDataAccess.GetClientsToBrands(ClientID);

			if (bytes != null && bytes.Length > 0)
				brands = BaseSerializationHelper.LoadIntBinarySerialization(bytes, true);

			return brands;
		}
		
		private List<int> GetBrandsAllowedP(BrandFilterType BrandFilter, Guid UserID, Guid? ClientID, bool ActiveBrandsOnly)
		{
			// Starts as null, not as an empty list, so callers get null when no brands come back,
			// while the sibling brand readers give an empty list.
			List<int> brands = null;
			byte[] bytes = m_oDataAccess.GetBrandsAllowed(Convert.ToInt32(BrandFilter), UserID, ClientID, ActiveBrandsOnly);

			if (bytes != null && bytes.Length > 0)
				brands = BaseSerializationHelper.LoadIntBinarySerialization(bytes, true);

			return brands;

		}

		/// <summary>
		/// Reads a string list through SerializationReader in the same way as
		/// GetUsersToSalesRepCodesP.
		/// </summary>
		private List<string> GetUserAllowedApplicationsP()
		{
			List<string> apps = new List<string>();
			byte[] bytes = m_oDataAccess.GetUserAllowedApplications();

			if (bytes != null && bytes.Length > 0)
			{
				SerializationReader reader = new SerializationReader(bytes);
				apps = BaseSerializationHelper.LoadBinarySerialization(reader);
				reader.Close();
			}

			return apps;

		}
		private List<string> GetUsersToAppsP(Guid UserID)
		{
			List<string> apps = new List<string>();
			byte[] bytes = m_oDataAccess.GetUsersToApps(UserID);

			if (bytes != null && bytes.Length > 0)
			{
				SerializationReader reader = new SerializationReader(bytes);
				apps = BaseSerializationHelper.LoadBinarySerialization(reader);
				reader.Close();
			}

			return apps;

		}

		private List<string> GetGroupsToAppsP(Guid GroupID)
		{
			List<string> apps = new List<string>();
			byte[] bytes = m_oDataAccess.GetGroupsToApps(GroupID);

			if (bytes != null && bytes.Length > 0)
			{
				SerializationReader reader = new SerializationReader(bytes);
				apps = BaseSerializationHelper.LoadBinarySerialization(reader);
				reader.Close();
			}

			return apps;

		}

		private void SaveUsersToAppsP(Guid UserID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
		{
			// All six flags are bools passed by position, so swapping two arguments would compile
			// and silently store the wrong permission.
			this.m_oDataAccess.SaveUsersToApps(UserID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
		}

		private void SaveGroupsToAppsP(Guid GroupID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
		{
			this.m_oDataAccess.SaveGroupsToApps(GroupID, CenterPoint, CalnoVio, PKTools, CreateNewPK, EMU, CacheManager);
		}

				#region UseCustomerListPriceCodesForUser
		/// <summary>
		/// Public, unlike the other wrappers here, so code outside the class can call it directly.
		/// It returns the data layer's bool unchanged.
		/// </summary>
		public bool UseCustomerListPriceCodesForUserP(Guid UserID, bool Manufacturer)
		{
			return this.m_oDataAccess.UseCustomerListPriceCodesForUser(UserID, Manufacturer);
		}
		#endregion
		#endregion
	}
}
