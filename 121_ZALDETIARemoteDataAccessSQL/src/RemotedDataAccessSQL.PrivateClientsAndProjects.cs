/*
 * Wraps calls on m_oDataAccess for clients, shipping addresses, discounts, quotes, projects and
 * related lookups, giving each call a private method whose name ends in P. Most methods first
 * build an empty result object, then ask m_oDataAccess for a byte array, and fill the object from
 * that array only when it is non-null and non-empty, so callers get an empty object rather than
 * null. Enum arguments go out as Int32 through Convert.ToInt32 and come back by a cast, while
 * project and server times cross as longs through DateTime.ToBinary and FromBinary. The LoadQuoteP
 * overloads break the pattern by returning null when no quote data comes back.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL, ZALDETIA.UserManagement.IUserManagementDataAccess
    {

		/// <summary>
		/// Establishes the loading pattern most methods below repeat: the list is constructed
		/// first, so a null or zero-length blob leaves it as constructed, and the caller never gets
		/// null. For example, a zero-length array skips LoadBinarySerialization, and an empty
		/// SecuritySettingsList is returned.
		/// </summary>
		private CommonLibrary.SecuritySettingsList GetSecuritySettingsP()
		{
            CommonLibrary.SecuritySettingsList Data = new CommonLibrary.SecuritySettingsList();
            byte[] SerializedBlob = m_oDataAccess.GetSecuritySettings();
            // The null test has to stay outside the Length test, because reading Length on a null
            // array throws NullReferenceException.
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// Passes straight through, returning whatever string m_oDataAccess produces without
		/// checking or changing it.
		/// </summary>
		private string GetNewClientIntegrationIDP()
		{
			return m_oDataAccess.GetNewClientIntegrationID();
		}

		
		/// <summary>
		/// This method and the ID2 and ID3 variants below differ only in which m_oDataAccess method
		/// they call; each passes ClientID unchanged and makes no check for Guid.Empty.
		/// </summary>
		private string GetClientIntegrationIDP(Guid ClientID)
		{
			return m_oDataAccess.GetClientIntegrationID(ClientID);
		}

		
		private string GetClientIntegrationID2P(Guid ClientID)
		{
			return m_oDataAccess.GetClientIntegrationID2(ClientID);
		}

		
		private string GetClientIntegrationID3P(Guid ClientID)
		{
			return m_oDataAccess.GetClientIntegrationID3(ClientID);
		}

		
		/// <summary>
		/// When no data comes back, the result is an empty TwoStepCompanyDataList and not null, so
		/// callers can iterate it without a null check.
		/// </summary>
		private WeltaRia.WebCommon.TwoStepCompanyDataList GetCompanyListP(Guid ClientID)
		{
            WeltaRia.WebCommon.TwoStepCompanyDataList Data = new WeltaRia.WebCommon.TwoStepCompanyDataList();
            byte[] SerializedBlob = m_oDataAccess.GetCompanyList(ClientID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// Convert.ToInt32 sends the enum's underlying numeric value, so the count depends on
		/// ClientNoteTypes keeping the numbering that m_oDataAccess expects.
		/// </summary>
		private Int32 ClientNoteCountP(Guid ClientID, ClientNoteTypes NoteType)
		{
			return m_oDataAccess.ClientNoteCount(ClientID, Convert.ToInt32(NoteType));
		}

		
		/// <summary>
		/// This overload passes no note type and calls the one-argument ClientNoteCount, so it
		/// never filters by ClientNoteTypes.
		/// </summary>
		private Int32 ClientNoteCountP(Guid ClientID)
		{
			return m_oDataAccess.ClientNoteCount(ClientID);
		}

		
		/// <summary>
		/// The quote history is keyed by QuoteID alone; a missing or empty blob yields an empty
		/// HistoryEntryList.
		/// </summary>
		private CommonLibrary.Quotation.HistoryEntryList LoadQuoteHistoryP(Guid QuoteID)
		{
            CommonLibrary.Quotation.HistoryEntryList Data = new CommonLibrary.Quotation.HistoryEntryList();
            byte[] SerializedBlob = m_oDataAccess.LoadQuoteHistory(QuoteID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		private string GetMachineNameP(Guid MachineID)
		{
			return m_oDataAccess.GetMachineName(MachineID);
		}

		
		/// <summary>
		/// A line item is addressed by QuoteID plus majorNumber and minorNumber, all passed
		/// unchanged; compare LoadLineItemMasterHistoryP, which takes only the major number.
		/// </summary>
		private CommonLibrary.Quotation.HistoryEntryList LoadLineItemHistoryP(Guid QuoteID, Int32 majorNumber, Int32 minorNumber)
		{
            CommonLibrary.Quotation.HistoryEntryList Data = new CommonLibrary.Quotation.HistoryEntryList();
            byte[] SerializedBlob = m_oDataAccess.LoadLineItemHistory(QuoteID, majorNumber, minorNumber);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// This is the same as LoadLineItemHistoryP but keyed only by quoteID and majorNumber, and
		/// it still returns a HistoryEntryList.
		/// </summary>
		private CommonLibrary.Quotation.HistoryEntryList LoadLineItemMasterHistoryP(Guid quoteID, Int32 majorNumber)
		{
            CommonLibrary.Quotation.HistoryEntryList Data = new CommonLibrary.Quotation.HistoryEntryList();
            byte[] SerializedBlob = m_oDataAccess.LoadLineItemMasterHistory(quoteID, majorNumber);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// The line numbers come back as one serialized LineItemMasterLineNumbers object, and it is
		/// left as constructed when the blob is null or empty.
		/// </summary>
		private CommonLibrary.LineItemMasterLineNumbers GetLineItemHistoryLineNumbersP(Guid QuoteID)
		{
            CommonLibrary.LineItemMasterLineNumbers Data = new CommonLibrary.LineItemMasterLineNumbers();
            byte[] SerializedBlob = m_oDataAccess.GetLineItemHistoryLineNumbers(QuoteID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// EffectiveDate is passed as a DateTime here, unlike the project methods, which convert
		/// dates to longs with ToBinary before sending them.
		/// </summary>
		private CommonLibrary.DiscountInfoList GetDiscountsForClientP(Guid ClientID, DateTime EffectiveDate)
		{
            CommonLibrary.DiscountInfoList Data = new CommonLibrary.DiscountInfoList();
            byte[] SerializedBlob = m_oDataAccess.GetDiscountsForClient(ClientID, EffectiveDate);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// This call takes no arguments, so it fetches the whole discount list in one blob.
		/// </summary>
		private CommonLibrary.DiscountsList GetAllDiscountsP()
		{
            CommonLibrary.DiscountsList Data = new CommonLibrary.DiscountsList();
            byte[] SerializedBlob = m_oDataAccess.GetAllDiscounts();
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		private string GetQuoteNumberP(Guid QuoteID)
		{
			return m_oDataAccess.GetQuoteNumber(QuoteID);
		}

		
		/// <summary>
		/// The FaxStatuses value is sent as its underlying integer; ParentID goes through
		/// unchanged.
		/// </summary>
		private CommonLibrary.FaxQueueDataList GetFaxQueueForDisplayP(Guid ParentID, FaxStatuses status)
		{
            CommonLibrary.FaxQueueDataList Data = new CommonLibrary.FaxQueueDataList();
            byte[] SerializedBlob = m_oDataAccess.GetFaxQueueForDisplay(ParentID, Convert.ToInt32(status));
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// The two Boolean flags pass through as they are, while the ClientFilter enum is converted
		/// to Int32. The result is a NameGUIDList, empty when nothing comes back.
		/// </summary>
		private CommonLibrary.NameValue.NameGUIDList GetClientsForUserP(Guid UserID, Boolean Manufacturer, Boolean DisplayIntegrationID, ClientFilter filter)
		{
            CommonLibrary.NameValue.NameGUIDList Data = new CommonLibrary.NameValue.NameGUIDList();
            byte[] SerializedBlob = m_oDataAccess.GetClientsForUser(UserID, Manufacturer, DisplayIntegrationID, Convert.ToInt32(filter));
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// The Guid comes directly from m_oDataAccess, with no deserialization step.
		/// </summary>
		private Guid GetClientForUserP(Guid UserID)
		{
			return m_oDataAccess.GetClientForUser(UserID);
		}

		
		private CommonLibrary.NameValue.GuidNameList GetLimitedUserListP()
		{
            CommonLibrary.NameValue.GuidNameList Data = new CommonLibrary.NameValue.GuidNameList();
            byte[] SerializedBlob = m_oDataAccess.GetLimitedUserList();
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// When nothing comes back, this returns a default-constructed ClientTaxCode and not null,
		/// so a missing ID cannot be told apart by a null check.
		/// </summary>
		private CommonLibrary.ClientTaxCode GetClientTaxCodeP(Int32 ID)
		{
            CommonLibrary.ClientTaxCode Data = new CommonLibrary.ClientTaxCode();
            byte[] SerializedBlob = m_oDataAccess.GetClientTaxCode(ID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }
            return Data;
		}

		
		/// <summary>
		/// This follows the same empty-list-on-no-data rule, for the full set of tax codes.
		/// </summary>
		private CommonLibrary.ClientTaxCodeList GetClientTaxCodesP()
		{
            CommonLibrary.ClientTaxCodeList Data = new CommonLibrary.ClientTaxCodeList();
            byte[] SerializedBlob = m_oDataAccess.GetClientTaxCodes();
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }
            return Data;
		}

		
		/// <summary>
		/// All installers arrive in one blob and fill an InstallerList.
		/// </summary>
		private CommonLibrary.InstallerList GetAllInstallersP()
		{
            CommonLibrary.InstallerList Data = new CommonLibrary.InstallerList();
            byte[] SerializedBlob = m_oDataAccess.GetAllInstallers();
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		
		/// <summary>
		/// Templates are filtered by ClientID on the m_oDataAccess side; an empty clsTemplateList
		/// means nothing came back.
		/// </summary>
		private CommonLibrary.clsTemplateList GetAllTemplatesForClientIDP(Guid ClientID)
		{
            CommonLibrary.clsTemplateList Data = new CommonLibrary.clsTemplateList();
            byte[] SerializedBlob = m_oDataAccess.GetAllTemplatesForClientID(ClientID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}

		/// <summary>
		/// The integer from m_oDataAccess is cast to MarkupTypes. A C# enum cast does not check its
		/// range, so a number with no matching member still yields a value and throws nothing.
		/// </summary>
		private ZALDETIA.CommonLibrary.Quotation.MarkupTypes GetClientMarkupTypeP(System.Guid ClientID)
        {
            return (ZALDETIA.CommonLibrary.Quotation.MarkupTypes)m_oDataAccess.GetClientMarkupType(ClientID);
        }

        /// <summary>
        /// The same unchecked integer-to-enum cast applies here, to StatusTypes.
        /// </summary>
        private ZALDETIA.CommonLibrary.StatusTypes GetClientStatusP(System.Guid ClientID)
        {
            return (ZALDETIA.CommonLibrary.StatusTypes)m_oDataAccess.GetClientStatus(ClientID);
        }

        private String GetUserClientSecurityP(System.Guid ClientID)
        {
            return m_oDataAccess.GetUserClientSecurity(ClientID);
        }

        /// <summary>
        /// The lock state comes back as an integer and is cast to LockReason without a range check.
        /// </summary>
        private ZALDETIA.IDataAccess.LockReason QuoteLockedP(System.Guid QuoteID)
        {
            return (ZALDETIA.IDataAccess.LockReason)m_oDataAccess.QuoteLocked(QuoteID);
        }

		private System.Guid GetIDForDefaultShippingAddressP(System.Guid clientID)
		{
			return m_oDataAccess.GetIDForDefaultShippingAddress(clientID);
		}

		/// <summary>
		/// The Guid.Empty guard skips m_oDataAccess entirely. Filled datasets are read with
		/// LoadSerialization, not LoadBinarySerialization, because this type is a
		/// FastSerializableDataSet.
		/// </summary>
		private WeltaRia.WebCommon.FastSerializableDataSet GetClientShippingDefaultP(Guid ClientID)
		{
			//if they passed us an empty ClientID, we cant do anything, so just return an empty dataset with
			//predefined table name.
			if (ClientID == Guid.Empty)
			{
				// The table name "ClientsShipAddresses" is the same one the other shipping and
				// address methods use for their empty result, so callers can look up that table
				// either way.
				return WeltaRia.WebCommon.FastSerializableDataSet.GetEmptyDataSetWithTable("ClientsShipAddresses");
			}

			//create our data to fill and call our datalayer method
			WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
			byte[] SerializedBlob = m_oDataAccess.GetClientShippingDefault(ClientID);

			//if we get a good result, fill the dataset from our serialized dataset.
			if (SerializedBlob != null)
			{
				if (SerializedBlob.Length > 0)
				{
					Data.LoadSerialization(SerializedBlob);		
				}
			}
			return Data;
		}

        /// <summary>
        /// This has no guard on ParentClientID, so Guid.Empty is passed to m_oDataAccess like any
        /// other ID. The filter is sent as its integer value.
        /// </summary>
        private WeltaRia.WebCommon.FastSerializableDataSet GetAllClientsP(Boolean IsManufacturer, ClientFilter filter, Guid ParentClientID)
        {
            WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
            byte[] SerializedBlob = m_oDataAccess.GetAllClients(IsManufacturer, Convert.ToInt32(filter), ParentClientID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadSerialization(SerializedBlob);
                }
            }

            return Data;
        }

        /// <summary>
        /// This overload adds ExcludeParent and passes it through; it otherwise matches the
        /// three-argument version.
        /// </summary>
        private WeltaRia.WebCommon.FastSerializableDataSet GetAllClientsP(Boolean IsManufacturer, ClientFilter filter, Guid ParentClientID, Boolean ExcludeParent)
        {
            WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
            byte[] SerializedBlob = m_oDataAccess.GetAllClients(IsManufacturer, Convert.ToInt32(filter), ParentClientID,ExcludeParent);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadSerialization(SerializedBlob);
                }
            }

            return Data;
        }

		/// <summary>
		/// Every customer price item arrives in one blob; an empty list is returned when none comes
		/// back.
		/// </summary>
		private CommonLibrary.CustomerPriceItemList GetAllCustomerPriceItemsP()
		{
            CommonLibrary.CustomerPriceItemList Data = new CommonLibrary.CustomerPriceItemList();
            byte[] SerializedBlob = m_oDataAccess.GetAllCustomerPriceItems();
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}
		/// <summary>
		/// An item ID that yields no data still returns a new CustomerPriceItem and not null.
		/// </summary>
		private CommonLibrary.CustomerPriceItem GetCustomerPriceItemP(int itemID)
		{
            CommonLibrary.CustomerPriceItem Data = new CommonLibrary.CustomerPriceItem();
            byte[] SerializedBlob = m_oDataAccess.GetCustomerPriceItem(itemID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
		}
		/// <summary>
		/// The item is serialized before the save, and a null or zero-length serialization returns
		/// false without calling m_oDataAccess. A null item throws NullReferenceException at
		/// GetBinarySerialization.
		/// </summary>
		private Boolean SaveCustomerPriceItemP(CommonLibrary.CustomerPriceItem item)
		{
			Boolean ReturnValue = false;

			byte[] SerializedItem = item.GetBinarySerialization();
			if (SerializedItem != null)
			{
				if (SerializedItem.Length > 0)
				{
					// The Boolean from SaveCustomerPriceItem becomes the result, so false can mean
					// either that nothing was sent or that the save reported failure.
					ReturnValue = m_oDataAccess.SaveCustomerPriceItem(SerializedItem);
				}
			}

			return ReturnValue;
		}
        /// <summary>
        /// Nothing is returned, so the caller gets no sign of whether a row matched itemToDelete.
        /// </summary>
        private void DeleteCustomerPriceItemP(int itemToDelete)
        {
             m_oDataAccess.DeleteCustomerPriceItem(itemToDelete);
        }

        /// <summary>
        /// This overload is keyed by the integration ID string. Only null or zero length
        /// short-circuits, so a whitespace-only string such as " " has Length 1 and is still sent
        /// to m_oDataAccess.
        /// </summary>
        private WeltaRia.WebCommon.FastSerializableDataSet GetClientShippingP(String IntegrationID)
		{
			if (IntegrationID == null || IntegrationID.Length ==0)
			{
				return WeltaRia.WebCommon.FastSerializableDataSet.GetEmptyDataSetWithTable("ClientsShipAddresses");
			}
            WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
            byte[] SerializedBlob = m_oDataAccess.GetClientShipping(IntegrationID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadSerialization(SerializedBlob);
                }
            }

            return Data;
		}

        /// <summary>
        /// This is the Guid-keyed twin of the string overload above; Guid.Empty returns the empty
        /// ClientsShipAddresses dataset without a call.
        /// </summary>
        private WeltaRia.WebCommon.FastSerializableDataSet GetClientShippingP(Guid ClientID)
		{
			if (ClientID == Guid.Empty)
			{
				return WeltaRia.WebCommon.FastSerializableDataSet.GetEmptyDataSetWithTable("ClientsShipAddresses");
			}
            WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
            byte[] SerializedBlob = m_oDataAccess.GetClientShipping(ClientID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadSerialization(SerializedBlob);
                }
            }

            return Data;
		}

        /// <summary>
        /// This short-circuits only when both keys are missing. For example, (Guid.Empty, "")
        /// returns the empty dataset, while (Guid.Empty, "A1") or (a real Guid, null) both go to
        /// m_oDataAccess with the two arguments unchanged.
        /// </summary>
        private WeltaRia.WebCommon.FastSerializableDataSet GetClientShippingP(Guid ClientID, String IntegrationID)
		{
			if (ClientID == Guid.Empty)
			{
				if (IntegrationID == null || IntegrationID.Length ==0)
				{
					return WeltaRia.WebCommon.FastSerializableDataSet.GetEmptyDataSetWithTable("ClientsShipAddresses");
				}
			}
            WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
            byte[] SerializedBlob = m_oDataAccess.GetClientShipping(ClientID, IntegrationID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadSerialization(SerializedBlob);
                }
            }

            return Data;
		}

		/// <summary>
		/// This calls GetClientShipping2 with a single ID; Guid.Empty is guarded like the other
		/// shipping lookups.
		/// </summary>
		private WeltaRia.WebCommon.FastSerializableDataSet GetClientShipping2P(System.Guid ID)
		{
			if(ID == System.Guid.Empty)
			{
				return WeltaRia.WebCommon.FastSerializableDataSet.GetEmptyDataSetWithTable("ClientsShipAddresses");
			}
			WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
			byte[] SerializedBlob = m_oDataAccess.GetClientShipping2(ID);
			if (SerializedBlob != null)
			{
				if (SerializedBlob.Length > 0)
				{
					Data.LoadSerialization(SerializedBlob);
				}
			}

			return Data;
		}

        /// <summary>
        /// Even though this is an address list, the empty result uses the "ClientsShipAddresses"
        /// table name, the same as the shipping lookups.
        /// </summary>
        private WeltaRia.WebCommon.FastSerializableDataSet GetClientAddressListP(Guid ClientID)
		{
			if (ClientID == Guid.Empty)
			{
				return WeltaRia.WebCommon.FastSerializableDataSet.GetEmptyDataSetWithTable("ClientsShipAddresses");
			}
            WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
            byte[] SerializedBlob = m_oDataAccess.GetClientAddressList(ClientID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadSerialization(SerializedBlob);
                }
            }

            return Data;
		}

        /// <summary>
        /// The billing lookup differs from the shipping ones by returning an empty dataset with a
        /// "Clients" table when ClientID is Guid.Empty.
        /// </summary>
        private WeltaRia.WebCommon.FastSerializableDataSet GetClientBilling2P(Guid ClientID)
        {
            if (ClientID == Guid.Empty)
            {
                return WeltaRia.WebCommon.FastSerializableDataSet.GetEmptyDataSetWithTable("Clients");
            }
            WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
            byte[] SerializedBlob = m_oDataAccess.GetClientBilling2(ClientID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadSerialization(SerializedBlob);
                }
            }

            return Data;
        }

        /// <summary>
        /// This has no empty-Guid guard, so a Guid.Empty UserID reaches m_oDataAccess, and with no
        /// data the result is a dataset with no tables.
        /// </summary>
        private WeltaRia.WebCommon.FastSerializableDataSet GetClientShippingForUserP(Guid UserID)
        {
            WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
            byte[] SerializedBlob = m_oDataAccess.GetClientShippingForUser(UserID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadSerialization(SerializedBlob);
                }
            }

            return Data;
        }
        /// <summary>
        /// SortField passes through unchanged and is not checked for null or empty before the call.
        /// </summary>
        private WeltaRia.WebCommon.FastSerializableDataSet GetClientShippingForUserP(Guid UserID, String SortField)
        {
            WeltaRia.WebCommon.FastSerializableDataSet Data = new WeltaRia.WebCommon.FastSerializableDataSet();
            byte[] SerializedBlob = m_oDataAccess.GetClientShippingForUser(UserID, SortField);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadSerialization(SerializedBlob);
                }
            }

            return Data;
        }

        /// <summary>
        /// The Int32 from m_oDataAccess is returned as is, with no mapping.
        /// </summary>
        private Int32 GetSalesRepWindowStoreP(Guid SalesRepID)
        {
            return m_oDataAccess.GetSalesRepWindowStore(SalesRepID);
        }
		
		/// <summary>
		/// This uses the same load-if-present pattern; a missing blob leaves a default ClientInfo.
		/// </summary>
		private CommonLibrary.ClientInfo GetConfiguratorClientInfoP(Guid ClientID)
		{
            CommonLibrary.ClientInfo _ret = new CommonLibrary.ClientInfo();
            byte[] SerializedBlob = m_oDataAccess.GetConfiguratorClientInfo(ClientID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     _ret.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return _ret;
            
		}

		/// <summary>
		/// Unlike most loaders, this one serializes an input as well: the forcedPromotions list
		/// goes out as a byte array written by SerializationWriter.
		/// </summary>
		private CommonLibrary.ClientInformationPassedToConfigurator GetClientInformationPassedToConfiguratorP(Guid ClientID, Guid ClientShippingID, Boolean GetClientShippingInfo, DateTime EffectiveDate, Boolean LoadWarranties, List<int> forcedPromotions)
		{
			 CommonLibrary.ClientInformationPassedToConfigurator _ret = new CommonLibrary.ClientInformationPassedToConfigurator();

             //serialize forcedPromotions to a blob we can send down the pipe.
             SerializationWriter writer=new SerializationWriter();
             writer.Write<int>(forcedPromotions);
             byte[] forcedPromoBytes = SerializationWriter.ReturnData(writer, false);


            // EffectiveDate stays a DateTime here, while the promotions travel as
            // forcedPromoBytes; the other arguments pass through unchanged.
            byte[] SerializedBlob = m_oDataAccess.GetClientInformationPassedToConfigurator(ClientID, ClientShippingID, GetClientShippingInfo, EffectiveDate, LoadWarranties, forcedPromoBytes);
            // Both a null response and a zero-length response end in CreateEmptyData, so the
            // returned object is always either deserialized or explicitly emptied, never left as
            // merely constructed.
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     _ret.LoadBinarySerialization(SerializedBlob);		
	            }
                else
                {
                    //must have made a mistake with our serialization.
                    _ret.CreateEmptyData();
                }
            }
            else
                //must have made a mistake with our serialization.
                _ret.CreateEmptyData();

            return _ret;
		}

		/// <summary>
		/// Both out values are filled by m_oDataAccess and handed back unchanged; the range is
		/// scoped by the client and the two-step company.
		/// </summary>
		private void GetMarginAmtRangeP(Guid ClientID, Guid twoStepCompanyID, out double dMinAmt, out double dMaxAmt)
		{
			m_oDataAccess.GetMarginAmtRange(ClientID, twoStepCompanyID, out dMinAmt, out dMaxAmt);
		}

		/// <summary>
		/// This mirrors GetMarginAmtRangeP, but for percentage bounds instead of amounts.
		/// </summary>
		private void GetMarginPctRangeP(Guid ClientID, Guid twoStepCompanyID, out double dMinPct, out double dMaxPct)
		{
			m_oDataAccess.GetMarginPctRange(ClientID, twoStepCompanyID, out dMinPct, out dMaxPct);
		}

		/// <summary>
		/// This reads the system-wide margins through four out parameters, in the order min
		/// percent, max percent, min amount, max amount.
		/// </summary>
		private void GetSystemMarginSettingsP(out double dMinPct, out double dMaxPct, out double dMinAmt, out double dMaxAmt)
		{
			m_oDataAccess.GetSystemMarginSettings(out dMinPct, out dMaxPct, out dMinAmt, out dMaxAmt);
		}

		/// <summary>
		/// The four values are sent in the same order GetSystemMarginSettingsP reads them, and the
		/// Boolean from m_oDataAccess is returned.
		/// </summary>
		private Boolean SaveSystemMarginSettingsP(double dMinPct, double dMaxPct, double dMinAmt, double dMaxAmt)
		{
			return m_oDataAccess.SaveSystemMarginSettings(dMinPct, dMaxPct, dMinAmt, dMaxAmt);
		}

		/// <summary>
		/// The configurator type is sent as its integer value, and the matching ID comes back as a
		/// Guid.
		/// </summary>
		private System.Guid GetConfiguratorIDP(ConfiguratorTypes type)
		{
			return m_oDataAccess.GetConfiguratorID(Convert.ToInt32(type));
		}

		/// <summary>
		/// Both PKTypeP overloads cast the returned integer to PKTypes; this one looks it up by
		/// PKVersion and ConfiguratorID.
		/// </summary>
		private ZALDETIA.CommonLibrary.PKTypes GetPKTypeP(Int32 PKVersion, System.Guid ConfiguratorID)
		{
			return (PKTypes)m_oDataAccess.GetPKType(PKVersion, ConfiguratorID);
		}

		/// <summary>
		/// This overload looks up the type from a single VersionID.
		/// </summary>
		private ZALDETIA.CommonLibrary.PKTypes GetPKTypeP(System.Guid VersionID)
		{
			return (PKTypes)m_oDataAccess.GetPKType(VersionID);
		}

        /// <summary>
        /// All excluded dates arrive in one blob; an empty ExcludedDatesList means none came back.
        /// </summary>
        private ZALDETIA.CommonLibrary.ExcludedDatesList GetAllExcludedDatesP()
        {
            CommonLibrary.ExcludedDatesList Data = new CommonLibrary.ExcludedDatesList();
            byte[] SerializedBlob = m_oDataAccess.GetAllExcludedDates();
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
	            {
                     Data.LoadBinarySerialization(SerializedBlob);		
	            }
            }

            return Data;
        }

        #region Projects
        /// <summary>
        /// The new name is passed unchanged, and the Boolean from m_oDataAccess is the result.
        /// </summary>
        private bool UpdateProjectNameP(int projectID, string projectName)
        {
            return m_oDataAccess.UpdateProjectName(projectID, projectName);
        }

        /// <summary>
        /// The combined null-and-length test has the same effect as the nested checks above,
        /// leaving an empty list when there is no data.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.ProjectConfigQuestionList LoadProjectQuestionsConfigP()
        {
            ZALDETIA.CommonLibrary.Quotation.ProjectConfigQuestionList retVal = new CommonLibrary.Quotation.ProjectConfigQuestionList();
            byte[] blob = m_oDataAccess.LoadProjectQuestionsConfig();
            if (blob != null && blob.Length > 0)
                retVal.LoadBinarySerialization(blob);
            return retVal;
        }

        /// <summary>
        /// The project is serialized before sending, and lastUpdated goes out as a long from
        /// ToBinary. projectID is assigned by m_oDataAccess through the out parameter, and a null
        /// project throws NullReferenceException here.
        /// </summary>
        private bool AddOrSaveProjectP(CommonLibrary.Quotation.ProjectData project, out int projectID, DateTime lastUpdated)
        {
            return m_oDataAccess.AddOrSaveProject(project.GetBinarySerialization(), out projectID, lastUpdated.ToBinary());
        }

        /// <summary>
        /// An unknown projectID yields a new, empty ProjectData, not null.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.ProjectData LoadProjectP(int projectID)
        {
            ZALDETIA.CommonLibrary.Quotation.ProjectData retVal = new CommonLibrary.Quotation.ProjectData();
            byte[] blob = m_oDataAccess.LoadProject(projectID);
            if (blob != null && blob.Length > 0)
                retVal.LoadBinarySerialization(blob);
            return retVal;
        }

        /// <summary>
        /// The date arrives as a long and is decoded with FromBinary, the reverse of the ToBinary
        /// encoding AddOrSaveProjectP uses. lastUpdated and hashCode are assigned even when the
        /// returned Boolean is false.
        /// </summary>
        private Boolean GetProjectLastServerUpdateAndHashcodeP(int projectID, out DateTime lastUpdated, out int hashCode)
        {
            long rawDate;
            bool rval = m_oDataAccess.GetProjectLastServerUpdateAndHashcode(projectID, out rawDate, out hashCode);
            lastUpdated = DateTime.FromBinary(rawDate);
            return rval;
        }

        /// <summary>
        /// The name, the opportunity ID and the flag choosing between them are passed unchanged;
        /// the integer ID comes back directly.
        /// </summary>
        private int GetProjectIDP(string projectName, string opportunityID, bool UseOpportunityIDForProjects)
        {
            return m_oDataAccess.GetProjectID(projectName, opportunityID, UseOpportunityIDForProjects);
        }

        private string GetProjectNameP(int projectID)
        {
            return m_oDataAccess.GetProjectName(projectID);
        }

        /// <summary>
        /// This releases the lock by projectID alone, with no user argument, and returns the
        /// Boolean from m_oDataAccess.
        /// </summary>
        private bool UnlockProjectP(int projectID)
        {
            return m_oDataAccess.UnlockProject(projectID);
        }

        private ZALDETIA.IDataAccess.LockReason GetProjectLockP(int projectID, System.Guid userID, bool stealLock, out ZALDETIA.IDataAccess.LockReason prevLock)
        {
            // The service hands the previous lock back as an int; it is cast to LockReason.
            int tempPrevLock = -1;
            // stealLock passes through, and both the returned lock and the previous lock come back
            // as integers that are cast to LockReason without a range check.
            int retVal = m_oDataAccess.GetProjectLock(projectID, userID, stealLock, out tempPrevLock);
            prevLock = (ZALDETIA.IDataAccess.LockReason)tempPrevLock;
            return (ZALDETIA.IDataAccess.LockReason)retVal;
        }


        #endregion
        /// <summary>
        /// The server time arrives as a long in DateTime.ToBinary form and is decoded with
        /// FromBinary, so the DateTimeKind encoded in it is kept.
        /// </summary>
        private System.DateTime GetServerTimeP()
        {
            return DateTime.FromBinary(m_oDataAccess.GetServerTime());
        }

        private void AddSmartQuoteP(CommonLibrary.Quotation.clsQuotation oQD, CommonLibrary.Quotation.HistoryAction? overrideHistoryAction, out Guid quoteHistoryID, out bool wasLikelyFirstSave, out DateTime quoteLastModified, out DateTime existingQuoteLastModified)
        {
            byte[] changedObject;
            // A null overrideHistoryAction stays null; otherwise the enum's underlying value is
            // sent as a nullable int.
            int? overRideHistoryActionNullable = overrideHistoryAction == null ? (int?)null : (int?)overrideHistoryAction;
            // Every out value except changedObject goes straight back to the caller; changedObject
            // is handled below.
            m_oDataAccess.AddSmartQuote(oQD.GetBinarySerialization(), overRideHistoryActionNullable, out quoteHistoryID, out wasLikelyFirstSave, out quoteLastModified, out changedObject, out existingQuoteLastModified);
            // When the server sends back a change set, RemotedQuoteSave deserializes it and
            // UpdateQuote applies it to the same oQD instance the caller passed in, so the
            // caller's object is changed in place.
            if (changedObject != null)
            {
                RemotedQuoteSave changes = new RemotedQuoteSave();
                changes.LoadBinarySerialization(changedObject);
                changes.UpdateQuote(oQD);
            }
        }

        private void PostDownloadQuoteMessageP(System.Guid QuoteID)
        {
            m_oDataAccess.PostDownloadQuoteMessage(QuoteID);
        }

        /// <summary>
        /// The Changed flag is passed unchanged, and nothing is returned.
        /// </summary>
        private void SetQuoteChangedFlagP(Guid QuoteID, bool Changed)
		{
			m_oDataAccess.SetQuoteChangedFlag(QuoteID, Changed);
		}

        /// <summary>
        /// With a single QuoteID, the result is one QuoteLimitedInfo; loadChildren is passed
        /// through to m_oDataAccess.
        /// </summary>
        private ZALDETIA.IDataAccess.QuoteLimitedInfo BuildQuoteTreeP(System.Guid QuoteID, bool loadChildren)
        {
            ZALDETIA.IDataAccess.QuoteLimitedInfo Data = new ZALDETIA.IDataAccess.QuoteLimitedInfo();
            byte[] SerializedBlob = m_oDataAccess.BuildQuoteTree(QuoteID, loadChildren);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadBinarySerialization(SerializedBlob);
                }
            }

            return Data;
        }

        private ZALDETIA.IDataAccess.QuoteLimitedInfoList BuildQuoteTreeP(List<System.Guid> QuoteIDs, bool loadChildren)
        {
            ZALDETIA.IDataAccess.QuoteLimitedInfoList Data = new ZALDETIA.IDataAccess.QuoteLimitedInfoList();
            // The list of IDs is serialized with BaseSerializationHelper so that many quotes
            // travel in one call, and they come back as a QuoteLimitedInfoList.
            byte[] SerializedBlob = m_oDataAccess.BuildQuoteTree(CommonLibrary.BaseSerializationHelper.GetBinarySerialization(QuoteIDs), loadChildren);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    Data.LoadBinarySerialization(SerializedBlob);
                }
            }

            return Data;
        }

        /// <summary>
        /// Unlike the loaders above, this returns null when no quote data comes back, so callers
        /// must null-check before using the quote.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteP(Guid quoteId)
        {
            byte[] binaryData;
            m_oDataAccess.LoadQuote(out binaryData, quoteId);
            if (binaryData != null && binaryData.Length > 0)
            {
                CommonLibrary.Quotation.clsQuotation deserializedQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
                deserializedQuote.LoadBinarySerialization(binaryData);
                return deserializedQuote;
            }
            else
                return null;
        }


        private ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteP(Guid quoteId, CommonLibrary.Quotation.QuoteRowSchemaVersions Version)
        {
            byte[] binaryData;
            // The schema version is sent as an integer before quoteId, an argument order that
            // differs from the one-argument overload.
            m_oDataAccess.LoadQuote(out binaryData, Convert.ToInt32(Version), quoteId);
            if (binaryData != null && binaryData.Length > 0)
            {
                CommonLibrary.Quotation.clsQuotation deserializedQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
                deserializedQuote.LoadBinarySerialization(binaryData);
                return deserializedQuote;
            }
            else
                return null;
        }
        /// <summary>
        /// This finds the quote by its number string instead of by ID, with the same
        /// null-on-no-data result.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation LoadQuoteP(System.String QuoteNumber)
        {
            byte[] binaryData;
            m_oDataAccess.LoadQuote(out binaryData, QuoteNumber);
            if (binaryData != null && binaryData.Length > 0)
            {
                CommonLibrary.Quotation.clsQuotation deserializedQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
                deserializedQuote.LoadBinarySerialization(binaryData);
                return deserializedQuote;
            }
            else
                return null;
        }

        private CommonLibrary.Quotation.LineItemMasterList GetAllLineItemMastersP(System.Guid quoteID, IDataAccess.LineLoadingOptions loadingOptions)
        {
            // A new LoadLineItemMasters is built on every call, given this object, AppConfig and
            // the loading options, and the work is handed to it.
            LoadLineItemMasters loader = new LoadLineItemMasters(this, AppConfig, loadingOptions);
            return loader.GetLineItemMasters(quoteID);
        }

        private List<System.Guid> GetAllLineItemMasterIDsP(System.Guid QuoteID)
        {
            List<Guid> Data = new List<Guid>();
            byte[] SerializedBlob = m_oDataAccess.GetAllLineItemMasterIDs(QuoteID);
            if (SerializedBlob != null)
            {
                if (SerializedBlob.Length > 0)
                {
                    // The deserialized list replaces the initial empty one, so with no data the
                    // caller gets an empty list and not null.
                    Data = CommonLibrary.BaseSerializationHelper.LoadBinarySerialization(SerializedBlob);
                }
            }

            return Data;
        }
    }
}
