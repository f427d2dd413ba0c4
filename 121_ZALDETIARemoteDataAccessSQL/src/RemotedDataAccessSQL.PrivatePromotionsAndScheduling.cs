/*
 * Wraps the remote data-access object held in m_oDataAccess, the only state these methods share,
 * for promotions, client pricing preferences and discount codes, brands, conformance rules, an
 * email queue and resource scheduling. Most readers fetch a byte array and decode it only when it
 * is non-null and non-empty. The result is loaded into a new object, a DataTable or DataSet
 * through AdoNetHelper, or a list read item by item from a SerializationReader. Otherwise a
 * default empty object comes back. Writers serialize their arguments into bytes and pass them
 * straight through. No method here depends on another having been called first.
 */
using System;
using System.Collections.Generic;
using System.Data;
using WeltaRia.WebCommon;
using MindFusion.Drawing;
using MindFusion.Scheduling;
using MindFusion.Scheduling.WinForms;
using ResourceSchedulingClassLibrary;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using ZALDETIA.IDataAccess;
using ZALDETIA.UserManagement;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {
        /// <summary>
        /// Returns an empty PromotionList rather than null when the remote call yields null or zero
        /// bytes, so callers can iterate the result without a null check.
        /// </summary>
        private PromotionList GetAllPromotionsP()
        {
            PromotionList Promotions = new PromotionList();
            byte[] data = m_oDataAccess.GetAllPromotions();
            if (null != data && data.Length > 0)
            {
                Promotions.LoadBinarySerialization(data);
            }
            return Promotions;
        }

        /// <summary>
        /// Unlike the list readers, this returns null when no bytes come back, so callers must
        /// handle a missing promotion. A Promotion instance is created only once there is data to
        /// load into it.
        /// </summary>
        private Promotion GetPromotionP(int PromotionID)
        {
            Promotion oPromotion = null;
            byte[] data = m_oDataAccess.GetPromotion(PromotionID);
            if (null != data && data.Length > 0)
            {
                oPromotion = new Promotion();
                oPromotion.LoadBinarySerialization(data);
            }
            return oPromotion;
        }

        /// <summary>
        /// Follows the list-reader pattern: a null or empty payload gives an empty
        /// PromotionClientList, never null.
        /// </summary>
        private PromotionClientList GetPromotionClientsP(int PromotionID)
        {
            PromotionClientList Clients = new PromotionClientList();
            byte[] data = m_oDataAccess.GetPromotionClients(PromotionID);
            if (null != data && data.Length > 0)
            {
                Clients.LoadBinarySerialization(data);
            }
            return Clients;
        }

        /// <summary>
        /// Same pattern as the client list: an empty PromotionDiscountList stands in for a null or
        /// empty payload.
        /// </summary>
        private PromotionDiscountList GetPromotionDiscountsP(int PromotionID)
        {
            PromotionDiscountList Discounts = new PromotionDiscountList();
            byte[] data = m_oDataAccess.GetPromotionDiscounts(PromotionID);
            if (null != data && data.Length > 0)
            {
                Discounts.LoadBinarySerialization(data);
            }
            return Discounts;
        }

        /// <summary>
        /// The overrides list is fetched separately from the plain discounts and defaults to empty
        /// in the same way.
        /// </summary>
        private PromotionClientDiscountOverrideList GetPromotionDiscountOverridesP(int PromotionID)
        {
            PromotionClientDiscountOverrideList Overrides = new PromotionClientDiscountOverrideList();
            byte[] data = m_oDataAccess.GetPromotionDiscountOverrides(PromotionID);
            if (null != data && data.Length > 0)
            {
                Overrides.LoadBinarySerialization(data);
            }
            return Overrides;
        }

        /// <summary>
        /// The serialized promotion is passed by ref, so the remote side can hand back a different
        /// buffer. Only when the save reports success are those returned bytes reloaded into the
        /// caller's Promotion, which then reflects what the remote side wrote. On failure the
        /// object keeps its pre-save contents. CopyPromotionID is forwarded untouched and is not
        /// interpreted here.
        /// </summary>
        private bool SavePromotionP(Promotion Promotion, int CopyPromotionID)
        {
            byte[] data = Promotion.GetBinarySerialization();
            bool saved = m_oDataAccess.SavePromotion(ref data, CopyPromotionID);
            if (saved)
            {
                Promotion.LoadBinarySerialization(data);
            }
            return saved;
        }

        /// <summary>
        /// Each child-list save sends the entire list in one call keyed by the promotion ID. The
        /// bool from the remote call is returned unchanged.
        /// </summary>
        private bool SavePromotionClientsP(int PromotionID, PromotionClientList PromotionClients)
        {
            return m_oDataAccess.SavePromotionClients(PromotionID, PromotionClients.GetBinarySerialization());
        }

        private bool SavePromotionDiscountsP(int PromotionID, PromotionDiscountList PromotionDiscounts)
        {
            return m_oDataAccess.SavePromotionDiscounts(PromotionID, PromotionDiscounts.GetBinarySerialization());
        }

        /// <summary>
        /// The override list is serialized whole, like the discount and client lists, and saved
        /// under the given promotion ID.
        /// </summary>
        private bool SavePromotionOverrideDiscountsP(int PromotionID, PromotionClientDiscountOverrideList PromotionClientDiscountOverrides)
        {
            return m_oDataAccess.SavePromotionOverrideDiscounts(PromotionID, PromotionClientDiscountOverrides.GetBinarySerialization());
        }

        private bool DeletePromotionP(int PromotionID)
        {
            return m_oDataAccess.DeletePromotion(PromotionID);
        }

        /// <summary>
        /// The WhereClause string is forwarded as given, with no checking or rewriting here. An
        /// empty ClientDataLimitedList is returned when nothing comes back.
        /// </summary>
        private ClientDataLimitedList GetClientsNamesAndIntegrationIDsP(string WhereClause)
        {
            ClientDataLimitedList Clients = new ClientDataLimitedList();
            byte[] data = m_oDataAccess.GetClientsNamesAndIntegrationIDs(WhereClause);
            if (null != data && data.Length > 0)
            {
                Clients.LoadBinarySerialization(data);
            }
            return Clients;
        }

        /// <summary>
        /// A null SpecifiedClients sends null bytes, so the remote side receives no client list at
        /// all. A non-null but empty list is still serialized and sent, which is a different
        /// payload from null.
        /// </summary>
        private void UpdateClientLastPricingUpdateP(int PromotionID, List<Guid> SpecifiedClients)
        {
            byte[] data = null;
            if (null != SpecifiedClients)
            {
                data = BaseSerializationHelper.GetBinarySerialization(SpecifiedClients);
            }
            m_oDataAccess.UpdateClientLastPricingUpdate(PromotionID, data);
        }

        private bool PromotionsOutOfDateP(Guid ClientID, DateTime LastCheckedDate, DateTime CurrentDate)
        {
            return m_oDataAccess.PromotionsOutOfDate(ClientID, LastCheckedDate, CurrentDate);
        }

        /// <summary>
        /// Option is passed through as a plain int. The quote list defaults to empty when the
        /// payload is null or empty.
        /// </summary>
        private QuoteWithReleasableScreensList GetQuotesWithReleasableScreensP(int Option)
        {
            QuoteWithReleasableScreensList Quotes = new QuoteWithReleasableScreensList();
            byte[] data = m_oDataAccess.GetQuotesWithReleasableScreens(Option);
            if (null != data && data.Length > 0)
            {
                Quotes.LoadBinarySerialization(data);
            }
            return Quotes;
        }

        /// <summary>
        /// Same null handling as UpdateClientLastPricingUpdateP: a null QuoteIDs list becomes null
        /// bytes rather than a serialized empty list. The remaining arguments go across unchanged,
        /// and the remote bool is returned.
        /// </summary>
        private bool ReleaseDelayedReleaseScreenLinesForQuotesP(List<Guid> QuoteIDs, bool MarkAsReadyForRelease, DateTime ShipDate, Guid UserID, string ShippingInstructions)
        {
            byte[] data = null == QuoteIDs ? null : BaseSerializationHelper.GetBinarySerialization(QuoteIDs);
            return m_oDataAccess.ReleaseDelayedReleaseScreenLinesForQuotes(data, MarkAsReadyForRelease, ShipDate, UserID, ShippingInstructions);
        }

        /// <summary>
        /// The preferences object is serialized in full and nothing is returned to the caller.
        /// </summary>
        private void SaveClientPreferencesP(Guid ClientID, QuotingPreferences oPreferences)
        {
            byte[] data = oPreferences.GetBinarySerialization();
            m_oDataAccess.SaveClientPreferences(ClientID, data);
        }

        /// <summary>
        /// The enum is converted with Convert.ToInt32 before the call. The delete and get methods
        /// for discount codes use the same conversion, so all three agree on the numeric value sent
        /// for each DiscountCodesContext.
        /// </summary>
        private void SaveClientDiscountCodesP(Guid ClientID, DiscountCodeList lCodes, DiscountCodesContext eDiscountType)
        {
            byte[] data = lCodes.GetBinarySerialization();
            m_oDataAccess.SaveClientDiscountCodes(ClientID, data, Convert.ToInt32(eDiscountType));
        }

        private void DeleteClientPreferencesP(Guid ClientID)
        {
            m_oDataAccess.DeleteClientPreferences(ClientID);
        }

        private void DeleteClientDiscountCodesP(Guid ClientID, DiscountCodesContext eDiscountType)
        {
            m_oDataAccess.DeleteClientDiscountCodes(ClientID, Convert.ToInt32(eDiscountType));
        }

        /// <summary>
        /// Builds on GetClientPreferencesP, so a client with no stored preferences yields the
        /// serialization of a default QuotingPreferences instead of null or an empty string.
        /// </summary>
        private string GetClientPreferencesSerializedP(Guid ClientID)
        {
            return GetClientPreferencesP(ClientID).GetSerialization();
        }

        /// <summary>
        /// A freshly constructed QuotingPreferences is returned when nothing is stored, so callers
        /// always get an object with default settings.
        /// </summary>
        private QuotingPreferences GetClientPreferencesP(Guid ClientID)
        {
            QuotingPreferences Preferences = new QuotingPreferences();
            byte[] data = m_oDataAccess.GetClientPreferences(ClientID);
            if (null != data && data.Length > 0)
            {
                Preferences.LoadBinarySerialization(data);
            }
            return Preferences;
        }

        /// <summary>
        /// Discount codes are read per client and per context. The enum is converted exactly as in
        /// SaveClientDiscountCodesP so reads match what was saved.
        /// </summary>
        private DiscountCodeList GetClientDiscountCodesP(Guid ClientID, DiscountCodesContext eDiscountType)
        {
            DiscountCodeList Codes = new DiscountCodeList();
            byte[] data = m_oDataAccess.GetClientDiscountCodes(ClientID, Convert.ToInt32(eDiscountType));
            if (null != data && data.Length > 0)
            {
                Codes.LoadBinarySerialization(data);
            }
            return Codes;
        }

        /// <summary>
        /// The ActiveBrandsOnly flag is applied by the remote call. An empty CPBrandList is
        /// returned when the payload is null or empty.
        /// </summary>
        private CPBrandList GetCPBrandsP(bool ActiveBrandsOnly)
        {
            CPBrandList BrandList = new CPBrandList();
            byte[] BrandSerialization = m_oDataAccess.GetCPBrands(ActiveBrandsOnly);
            if (null != BrandSerialization && BrandSerialization.Length > 0)
            {
                BrandList.LoadBinarySerialization(BrandSerialization);
            }
        	return BrandList;
        }

        private bool ClientHasUserWithTwoStepSecurityP(Guid clientID)
        {
            return m_oDataAccess.ClientHasUserWithTwoStepSecurity(clientID);
        }

        /// <summary>
        /// Here the context enum is passed as the enum itself, not converted to an int as the
        /// discount-code methods do. The rule list defaults to empty.
        /// </summary>
        private PKConformanceRuleList GetPKConformanceRulesP(bool activeOnly, AvailableRuleContexts context)
        {
            PKConformanceRuleList Rules = new PKConformanceRuleList();
            byte[] data = m_oDataAccess.GetPKConformanceRules(activeOnly, context);
            if (null != data && data.Length > 0)
            {
                Rules.LoadBinarySerialization(data);
            }
            return Rules;
        }

        /// <summary>
        /// Every argument is forwarded unchanged to queue the message against the given line item.
        /// </summary>
        private void AddToEmailQueueP(Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText)
        {
            m_oDataAccess.AddToEmailQueue(lineItemID, fromAddress, toAddresses, body, subject, calendarText);
        }

        private bool CheckUserAccessToResourceSchedulesP(Guid UserID)
        {
            return m_oDataAccess.CheckUserAccessToResourceSchedules(UserID);
        }

        /// <summary>
        /// The whole requested list is written with SerializationWriter.Write and sent as one
        /// buffer. The reply is decoded with ReadList&lt;DateTime&gt;, which must match how the
        /// remote side wrote it. With no reply bytes the method returns an empty list. For example,
        /// sending three date-times and getting back nothing yields a list of zero entries.
        /// </summary>
        private List<DateTime> CheckUserAvailabilityP(Guid userID, List<DateTime> dateTimes)
        {
            List<DateTime> unavailableDateTimes = new List<DateTime>();
            SerializationWriter sw = new SerializationWriter();
            sw.Write(dateTimes);
            byte[] data = m_oDataAccess.CheckUserAvailability(userID, sw.ReturnData(false));
            if (null != data && data.Length > 0)
            {
                unavailableDateTimes = new SerializationReader(data).ReadList<DateTime>();
            }
            return unavailableDateTimes;
        }

        private void DeleteAppointmentP(String AppointmentID)
        {
            m_oDataAccess.DeleteAppointment(AppointmentID);
        }

        /// <summary>
        /// The group is serialized whole and sent for deletion. Nothing is returned, so the caller
        /// gets no confirmation.
        /// </summary>
        private void DeleteResouceGroupP(ResourceGroup oGroup)
        {
            ResourceGroup dummy = new ResourceGroup(); //this makes sure that scheduling has been loaded
            m_oDataAccess.DeleteResourceGroup(oGroup.GetBinarySerialization());
        }

        /// <summary>
        /// The data buffer starts as null and is filled by ref from the remote call. HistoricalInfo
        /// is replaced only when bytes arrive. Otherwise the caller's table is left exactly as
        /// passed in. GetHistoricalServiceTableP instead always returns a new table.
        /// </summary>
        private void FillHistoricalServiceTableP(Guid QuoteID, ref DataTable HistoricalInfo)
        {
            byte[] data = null;
            m_oDataAccess.FillHistoricalServiceTable(QuoteID, ref data);
            if (data != null && data.Length > 0)
            {
                HistoricalInfo = AdoNetHelper.DeserializeDataTable(data);
            }
        }

        /// <summary>
        /// The fallback is an unnamed empty DataTable. A deserialized table replaces it completely,
        /// including whatever name and columns it carries.
        /// </summary>
        private DataTable GetAllUsersP(int resourceGroupID, bool allowExternalUsers, int licenseID)
        {
            DataTable Users = new DataTable();
            byte[] data = m_oDataAccess.GetAllUsers(resourceGroupID, allowExternalUsers, licenseID);
            if (data != null && data.Length > 0)
            {
                Users = AdoNetHelper.DeserializeDataTable(data);
            }
            return Users;
        }

        private DataTable GetAppointmentCancellationReasonsP(int licenseID)
        {
            // The name "Reasons" applies only to the empty fallback table. When data arrives, the
            // deserialized table is returned in its place.
            DataTable ReasonTable = new DataTable("Reasons");
            byte[] data = m_oDataAccess.GetAppointmentCancellationReasons(licenseID);
            if (data != null && data.Length > 0)
            {
                ReasonTable = AdoNetHelper.DeserializeDataTable(data);
            }
            return ReasonTable;
        }

        /// <summary>
        /// The reply is count-prefixed: an optimized Int32 count, then for each entry two DateTime
        /// values and a brush string. With a count of 2, the loop reads two date-times and one
        /// string twice, six reads in all. Any change to the remote writer's order must be mirrored
        /// here.
        /// </summary>
        private List<DateStyle> GetAvailableSchedulePercentagesP(DateTime dtStart, DateTime dtEnd, int iResourceGroupID)
        {
            List<DateStyle> percentages = new List<DateStyle>();
            byte[] data = m_oDataAccess.GetAvailableSchedulePercentages(dtStart, dtEnd, iResourceGroupID);

            if (null != data && data.Length > 0)
            {
                SerializationReader reader = new SerializationReader(data);
                int count = reader.ReadOptimizedInt32();
                for (int i = 0; i < count; i++)
                {
                    // Activator.CreateInstance on the type is equivalent to calling DateStyle's
                    // parameterless constructor.
                    DateStyle style = (DateStyle)Activator.CreateInstance(typeof(DateStyle));

                    // To is read before From because that is the order in the stream. Swapping
                    // these two reads would silently reverse each date range.
                    style.To = reader.ReadDateTime();
                    style.From = reader.ReadDateTime();
                    // The brush travels as a string and is rebuilt with Brush.Deserialize before
                    // being set on the style.
                    style.Style.Brush = Brush.Deserialize(reader.ReadString());

                    percentages.Add(style);
                }
            }

            return percentages;
        }

        private DataTable GetClientInformationP(Guid UserID, bool manufacturer, int userContext)
        {
            DataTable ClientInformation = new DataTable("ClientInformation");

            byte[] data = m_oDataAccess.GetClientInformation(UserID, manufacturer, userContext);
            if (data != null && data.Length > 0)
            {
                ClientInformation = AdoNetHelper.DeserializeDataTable(data);
            }

            return ClientInformation;
        }

        /// <summary>
        /// The contacts share one reader and each one consumes its own fields in sequence. A record
        /// that reads more or fewer values than were written shifts every following record. An
        /// empty payload returns an empty list.
        /// </summary>
        private List<ContactObject> GetContactsForResourceGroupP(int iResourceGroupID)
        {
            List<ContactObject> contacts = new List<ContactObject>();

            SerializationReader reader = null;
            byte[] data = m_oDataAccess.GetContactsForResourceGroup(iResourceGroupID);
            if (data != null && data.Length > 0)
            {
                reader = new SerializationReader(data);
                int count = reader.ReadOptimizedInt32();
                for (int i = 0; i < count; i++)
                {
                    ContactObject contact = (ContactObject)Activator.CreateInstance(typeof(ContactObject));
                    contact.LoadBinarySerialization(reader);
                    contacts.Add(contact);
                }
            }

            return contacts;
        }

        private DataTable GetHistoricalServiceTableP(Guid QuoteID)
        {
            DataTable HistoricalInfo = new DataTable();
            byte[] data = m_oDataAccess.GetHistoricalServiceTable(QuoteID);
            if (data != null && data.Length > 0)
            {
                HistoricalInfo = AdoNetHelper.DeserializeDataTable(data);
            }
            return HistoricalInfo;
        }

        /// <summary>
        /// Despite the variable names, each item is a LineItemInformation read from the shared
        /// reader after the optimized Int32 count.
        /// </summary>
        private List<LineItemInformation> GetLineItemsForQuoteP(Guid QuoteID, int UserContext)
        {
            List<LineItemInformation> quotes = new List<LineItemInformation>();
            byte[] data = m_oDataAccess.GetLineItemsForQuote(QuoteID, UserContext);
            if (null != data && data.Length > 0)
            {
                SerializationReader reader = new SerializationReader(data);
                Int32 count = reader.ReadOptimizedInt32();
                for (Int32 i = 0; i < count; i++)
                {
                    LineItemInformation invoice =
                        (LineItemInformation)Activator.CreateInstance(typeof(LineItemInformation));
                    invoice.LoadBinarySerialization(reader);
                    quotes.Add(invoice);
                }
            }
            return quotes;
        }

        private DataTable GetScheduleInfoForGroupByDateP(DateTime dtDate, int iResourceGroupID)
        {
            DataTable ScheduleInfo = new DataTable("ScheduleInfo");
            byte[] data = m_oDataAccess.GetScheduleInfoForGroupByDate(dtDate, iResourceGroupID);
            if (data != null && data.Length > 0)
            {
                ScheduleInfo = AdoNetHelper.DeserializeDataTable(data);
            }
            return ScheduleInfo;
        }

        /// <summary>
        /// Uses the same count-prefixed ContactObject format as GetContactsForResourceGroupP, keyed
        /// by license instead of resource group.
        /// </summary>
        private List<ContactObject> GetSchedulableUsersP(int licenseID)
        {
            List<ContactObject> contacts = new List<ContactObject>();
            byte[] data = m_oDataAccess.GetSchedulableUsers(licenseID);
            if (data != null && data.Length > 0)
            {
                SerializationReader serial = new SerializationReader(data);
                Int32 count = serial.ReadOptimizedInt32();
                for (int i = 0; i < count; i++)
                {
                    ContactObject contact = (ContactObject)Activator.CreateInstance(typeof(ContactObject));
                    contact.LoadBinarySerialization(serial);
                    contacts.Add(contact);
                }
            }
            return contacts;
        }
        
        /// <summary>
        /// The full appointment is serialized and sent as the lookup key. A default
        /// ServiceInformation is returned when nothing comes back, never null.
        /// </summary>
        private ServiceInformation GetServiceInfoForAppointmentP(AppointmentObject Appointment, int userContext)
        {
            ServiceInformation Quote = new ServiceInformation();
            byte[] data = m_oDataAccess.GetServiceInfoForAppointment(Appointment.GetBinarySerialization(), userContext);
            if (data != null && data.Length > 0)
            {
                Quote.LoadBinarySerialization(data);
            }
            return Quote;
        }

        /// <summary>
        /// Same as the appointment lookup, but keyed by quote ID. The default object is returned on
        /// an empty payload.
        /// </summary>
        private ServiceInformation GetServiceInfoForQuoteP(Guid QuoteID, int userContext)
        {
            ServiceInformation Quote = new ServiceInformation();
            byte[] data = m_oDataAccess.GetServiceInfoForQuote(QuoteID, userContext);
            if (data != null && data.Length > 0)
            {
                Quote.LoadBinarySerialization(data);
            }
            return Quote;
        }

        /// <summary>
        /// The filter object is serialized whole. The result table is named "SearchResults" only
        /// when no data is returned.
        /// </summary>
        private DataTable GetServiceQuoteSearchResultsP(AppointmentSearchFilter SearchParamaters)
        {
            DataTable SearchResults = new DataTable("SearchResults");
            byte[] data = m_oDataAccess.GetServiceQuoteSearchResults(SearchParamaters.GetBinarySerialization());
            if (data != null && data.Length > 0)
            {
                SearchResults = AdoNetHelper.DeserializeDataTable(data);
            }
            return SearchResults;
        }

        /// <summary>
        /// This is the one reader here that decodes a whole DataSet, through
        /// AdoNetHelper.DeserializeDataSet, rather than a single table.
        /// </summary>
        private DataSet GetTouchTimeDataP(int licenseID)
        {
            DataSet TouchTimeData = new DataSet("TouchTimeData");
            byte[] data = m_oDataAccess.GetTouchTimeData(licenseID);
            if (data != null && data.Length > 0)
            {
                TouchTimeData = AdoNetHelper.DeserializeDataSet(data);
            }
            return TouchTimeData;
        }

        /// <summary>
        /// The entire QuoteInformation is serialized to identify the quote, not just its ID.
        /// </summary>
        private DataTable GetTouchTimeInfoForQuoteP(QuoteInformation Quote)
        {
            DataTable TouchTimeInfo = new DataTable("TouchTimeInfo");
            byte[] data = m_oDataAccess.GetTouchTimeInfoForQuote(Quote.GetBinarySerialization());
            if (data != null && data.Length > 0)
            {
                TouchTimeInfo = AdoNetHelper.DeserializeDataTable(data);
            }
            return TouchTimeInfo;
        }

        /// <summary>
        /// The reply is a single serialized DateTime list read with ReadList, not a count-prefixed
        /// loop. It is empty when no bytes arrive.
        /// </summary>
        private List<DateTime> GetUnavailableDatesForResourceGroupP(int resourceGroupID, bool recentOnly)
        {
            List<DateTime> unavailableDateTimes = new List<DateTime>();
            byte[] data = m_oDataAccess.GetUnavailableDatesForResourceGroup(resourceGroupID, recentOnly);
            if (null != data && data.Length > 0)
            {
                unavailableDateTimes = new SerializationReader(data).ReadList<DateTime>();
            }
            return unavailableDateTimes;
        }

        /// <summary>
        /// This mirrors the resource-group version, keyed by user ID.
        /// </summary>
        private List<DateTime> GetUnavailableDatesForUserP(Guid userID, bool recentOnly)
        {
            List<DateTime> unavailableDateTimes = new List<DateTime>();
            byte[] data = m_oDataAccess.GetUnavailableDatesForUser(userID, recentOnly);
            if (null != data && data.Length > 0)
            {
                unavailableDateTimes = new SerializationReader(data).ReadList<DateTime>();
            }
            return unavailableDateTimes;
        }

        /// <summary>
        /// The request is built by hand: an optimized Int32 count followed by each contact's Id, so
        /// three contacts give a count of 3 and three Ids. The contacts list must not be null,
        /// because its Count is read unconditionally. The reply uses the count-prefixed
        /// AppointmentObject format.
        /// </summary>
        private List<AppointmentObject> LoadAppointmentsForContactsP(List<Contact> contacts, DateTime startDate, DateTime endDate, int userContext)
        {
            List<AppointmentObject> appointments = new List<AppointmentObject>();
            SerializationReader reader = null;
            SerializationWriter contactIds = new SerializationWriter();
            contactIds.WriteOptimized((Int32)contacts.Count);
            foreach (Contact contact in contacts)
            {
                contactIds.Write(contact.Id);
                contactIds.ReturnData(true);
            }
            byte[] data = m_oDataAccess.LoadAppointmentsForContacts(contactIds.ReturnData(false), startDate, endDate, userContext);
            if (data != null && data.Length > 0)
            {
                reader = new SerializationReader(data);
                int count = reader.ReadOptimizedInt32();
                for (int i = 0; i < count; i++)
                {
                    AppointmentObject appointment = (AppointmentObject)Activator.CreateInstance(typeof(AppointmentObject));
                    appointment.LoadBinarySerialization(reader);
                    appointments.Add(appointment);
                }
            }
            return appointments;
        }

        /// <summary>
        /// Groups are read from one shared reader after an optimized Int32 count, in the same way
        /// as the contact and appointment lists.
        /// </summary>
        private List<ResourceGroup> LoadResourceGroupsP(Guid UserID, int licenseID)
        {
            List<ResourceGroup> groups = new List<ResourceGroup>();
            byte[] data = m_oDataAccess.LoadResourceGroups(UserID, licenseID);
            if (data != null && data.Length > 0)
            {
                SerializationReader reader = new SerializationReader(data);
                int count = reader.ReadOptimizedInt32();
                for (int i = 0; i < count; i++)
                {
                    ResourceGroup group = (ResourceGroup)Activator.CreateInstance(typeof(ResourceGroup));
                    group.LoadBinarySerialization(reader);
                    groups.Add(group);
                }
            }
            return groups;
        }

        /// <summary>
        /// The string produced by the remote save is returned as is, without any interpretation
        /// here.
        /// </summary>
        private string SaveAppointmentP(AppointmentObject Appointment, int UserContext)
        {
            return m_oDataAccess.SaveAppointment(Appointment.GetBinarySerialization(), UserContext);
        }

        /// <summary>
        /// The DataTable is serialized with AdoNetHelper, the counterpart of the
        /// DeserializeDataTable calls used by the readers.
        /// </summary>
        private void SaveAppointmentCancellationReasonsP(DataTable reasons)
        {
            m_oDataAccess.SaveAppointmentCancellationReasons(
                    AdoNetHelper.SerializeDataTable(reasons));
        }

        /// <summary>
        /// The group is serialized whole and saved under the given license ID.
        /// </summary>
        private void SaveResourceGroupP(ResourceGroup Group, int licenseID)
        {
            m_oDataAccess.SaveResourceGroup(Group.GetBinarySerialization(), licenseID);
        }

        private void SaveTouchTimeInfoForQuoteP(DataTable LineItemTouchTimes)
        {
            m_oDataAccess.SaveTouchTimeInfoForQuote(
                    AdoNetHelper.SerializeDataTable(LineItemTouchTimes));
        }

        private void SaveUsersP(DataTable Users)
        {
            m_oDataAccess.SaveUsers(
                    AdoNetHelper.SerializeDataTable(Users));
        }

        /// <summary>
        /// The whole list is written with SerializationWriter.Write, matching the ReadList format
        /// used by the unavailable-date readers.
        /// </summary>
        private void SaveUnavailableDatesForUserP(Guid userID, List<DateTime> modifiedDateTimes)
        {
            SerializationWriter sw = new SerializationWriter();
            sw.Write(modifiedDateTimes);
            m_oDataAccess.SaveUnavailableDatesForUser(userID, sw.ReturnData(false));
        }

        private void SaveUnavailableDatesForResourceGroupP(int resourceGroupID, List<DateTime> modifiedDateTimes)
        {
            SerializationWriter sw = new SerializationWriter();
            sw.Write(modifiedDateTimes);
            m_oDataAccess.SaveUnavailableDatesForResourceGroup(resourceGroupID, sw.ReturnData(false));
        }

        /// <summary>
        /// The ContactType enum is sent as its int value.
        /// </summary>
        private void SaveUserContactTypeP(Guid userID, ContactType type)
        {
            m_oDataAccess.SaveUserContactType(userID, (int) type);
        }

        /// <summary>
        /// This is the write-side mirror of the count-prefixed readers: an optimized Int32 count,
        /// then each item writes itself into the same writer. The count must equal the number of
        /// items written or the reader on the other side misaligns. A null list throws at Count.
        /// </summary>
        private void UpdateLineItemDescriptionsP(List<LineItemInformation> LineItems)
        {
            SerializationWriter writer = new SerializationWriter();
            writer.WriteOptimized((Int32)LineItems.Count);
            foreach (LineItemInformation item in LineItems)
            {
                item.GetBinarySerialization(writer);
            }

            m_oDataAccess.UpdateLineItemDescriptions(writer.ReturnData(false));
        }

        /// <summary>
        /// This overload sends only the quote ID. The overload below also supplies an explicit
        /// date.
        /// </summary>
        private void UpdatePlannedShipDatesP(Guid QuoteID)
        {
            m_oDataAccess.UpdatePlannedShipDates(QuoteID);
        }

        private void UpdatePlannedShipDatesP(Guid QuoteID, DateTime Date)
        {
            m_oDataAccess.UpdatePlannedShipDates(QuoteID, Date);
        }

        /// <summary>
        /// The full QuoteInformation is serialized rather than just its ID.
        /// </summary>
        private void UpdateQuoteToScheduledStatusP(QuoteInformation oQuote)
        {
            m_oDataAccess.UpdateQuoteToScheduledStatus(oQuote.GetBinarySerialization());
        }

        /// <summary>
        /// The UserContexts enum is cast to Int32. The empty fallback table is named
        /// "InstallationCharges".
        /// </summary>
        private DataTable GetLineItemInstallationChargesForQuoteP(Guid QuoteID, UserContexts userContext)
        {
            DataTable chargeInfo = new DataTable("InstallationCharges");
            byte[] data = m_oDataAccess.GetLineItemInstallationChargesForQuote(QuoteID, (Int32)userContext);
            if (data != null && data.Length > 0)
            {
                chargeInfo = AdoNetHelper.DeserializeDataTable(data);
            }
            return chargeInfo;
        }

        private void SaveQuoteNotesP(Guid quoteID, string quoteNotes)
        {
            m_oDataAccess.SaveQuoteNotes(quoteID, quoteNotes);
        }

        /// <summary>
        /// The result table is named "QuoteInfo" only when no data is returned.
        /// </summary>
        private DataTable GetResourceSchedulingSearchResultInfoForQuoteP(Guid quoteID)
        {
            DataTable searchResults = new DataTable("QuoteInfo");
            byte[] data = m_oDataAccess.GetResourceSchedulingSearchResultInfoForQuote(quoteID);
            if (data != null && data.Length > 0)
            {
                searchResults = AdoNetHelper.DeserializeDataTable(data);
            }
            return searchResults;
        }
        /// <summary>
        /// The remote call already returns a dictionary, so no byte decoding happens here.
        /// </summary>
        private Dictionary<Guid, string> GetQuoteNotesForQuotesP(List<Guid> quoteIDs)
        {
            return m_oDataAccess.GetQuoteNotesForQuotes(quoteIDs);
        }

        /// <summary>
        /// A default TouchTime is returned when nothing is found, unlike GetPromotionP, which
        /// returns null.
        /// </summary>
        private TouchTime GetTouchTimeP(Int32 ID)
        {
            TouchTime TouchTime = new TouchTime();
            byte[] data = m_oDataAccess.GetTouchTime(ID);
            if (data != null && data.Length > 0)
            {
                TouchTime.LoadBinarySerialization(data);
            }
            return TouchTime;
        }
    }
}
