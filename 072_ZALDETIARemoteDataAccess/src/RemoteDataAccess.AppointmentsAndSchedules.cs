using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using ResourceSchedulingClassLibrary;
using ZALDETIA.CommonLibrary;
using MindFusion.Scheduling;
using System.Data;
using System.IO;



namespace ZALDETIA.RemoteDataAccess
{
    public partial class RemoteDataAccess
    {

        /// <summary>
        /// This method returns a list of users that have schedulable contact types.
        /// This list of users is used to create MindFusion Scheduler Contacts in the
        /// Track Resources page for each resource scheduler.
        /// </summary>
        /// <param name="licenseID">The currently licensed and active workflow station.</param>
        /// <returns></returns>
        public List<ResourceSchedulingClassLibrary.ContactObject> GetSchedulableUsers(int licenseID)
        {
            // Every public method locks on this instance, so only one remote call per instance
            // runs at a time. The login and the retry happen inside that lock.
            lock (this)
            {
                List<ContactObject> contacts = new List<ContactObject>();

                // Only InvalidSessionID, which is treated as an expired session, leads to a new login
                // and a second attempt. Any other failure returns the list as it stands. A second
                // failure is not reported to the caller, who then gets an empty or partly filled
                // list.
                if (GetSchedulableUsersP(licenseID, ref contacts) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    // The same list is passed to the retry. Contacts added by the first call stay
                    // in it, but the first call only adds items when it returns Success, so a
                    // InvalidSessionID attempt leaves the list empty.
                    GetSchedulableUsersP(licenseID, ref contacts);
                }
                return contacts;
            }
        }
        /// <summary>
        /// Fills alContacts from the compressed XML that the secure service returns. It only adds
        /// items when the call returns Success. If GetSecureServices fails, its own return code is
        /// passed back unchanged, so an InvalidSessionID from it also leads to a re-login.
        /// </summary>
        private ReturnCodes GetSchedulableUsersP(int licenseID, ref List<ContactObject> alContacts)
        {
            var sXmlStr = string.Empty;
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                // The service writes its result into sXmlStr by reference. Any code other than
                // Success leaves the string unused.
                eRet = ss.GetSchedulableUsers(ref sXmlStr, licenseID);

                if (eRet == ReturnCodes.Success)
                {
                    // Decompress the User pieces.
                    sXmlStr = DecompressData(sXmlStr);

                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(sXmlStr);
                    // Only direct children of the root named ContactObject are read. A root with
                    // no such children gives an empty list.
                    var userNodes = doc.DocumentElement.SelectNodes("ContactObject");

                    foreach (XmlNode node in userNodes)
                    {
                        ContactObject oContact = new ContactObject();

                        // Each contact rebuilds itself from its own XML node.
                        oContact.LoadSerialization(node);

                        alContacts.Add(oContact);
                    }
                }
            }
            return eRet;
        }


        /// <summary>
        /// This method uses the data passed in to retrieve a collection of schedule
        /// information from the database on a per-user, per-day basis.  It also
        /// gives addition information on unavailable dates for each user as well.
        /// This method is used in creating the availability grids shown in the 
        /// Appointment wizard after a user searches for available time in the 
        /// TrackResources page.
        /// </summary>
        /// <param name="dtDate">The date to use when searching for available time.</param>
        /// <param name="iResourceGroupID">The ID of the currently selected resource group.</param>
        /// <returns></returns>
        public DataTable GetScheduleInfoForGroupByDate(DateTime dtDate, int iResourceGroupID)
        {
            lock (this)
            {
                DataTable info = new DataTable();

                // The table is passed again on retry, so rows that were read before the failure
                // would stay. In practice the first attempt only reads rows on Success.
                if (GetScheduleInfoForGroupByDateP(dtDate, iResourceGroupID, ref info) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    GetScheduleInfoForGroupByDateP(dtDate, iResourceGroupID, ref info);
                }
                return info;
            }

        }
        private ReturnCodes GetScheduleInfoForGroupByDateP(DateTime dtDate, int iResourceGroupID, ref DataTable info)
        {
            var sXmlStr = string.Empty;
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.GetScheduleInfoForGroupByDate(ref sXmlStr, dtDate, iResourceGroupID);

                if (eRet == ReturnCodes.Success)
                {
                    // Decompress the Schedule pieces.
                    sXmlStr = DecompressData(sXmlStr);

                    // The decompressed XML is written into a memory stream so it can be read back
                    // by DataTable.ReadXml.
                    using (var stream = new MemoryStream())
                    {
                        using (StreamWriter writer = new StreamWriter(stream))
                        {
                            writer.Write(sXmlStr);
                            // Flush pushes the StreamWriter buffer into the stream before it is
                            // read. Without it the stream could still be empty when ReadXml runs.
                            writer.Flush();
                            try
                            {
                                // The write leaves the position at the end. It is moved back to
                                // the start so ReadXml reads from the first byte.
                                stream.Position = 0;
                                // Errors while reading, such as a missing schema or bad XML, are
                                // swallowed. The caller then gets a table that is empty or partly
                                // filled, while the method still returns Success.
                                info.ReadXml(stream);
                            }
                            catch { }
                        }
                    }
                }
            }
            return eRet;
        }



        /// <summary>
        /// This method retrieves a set of information used in creating the global availability
        /// grids, used to schedule appointments and track updated appointments.  It is based
        /// on which workflow station is selected.
        /// </summary>
        /// <param name="licenseID">The currently licensed and active workflow station that the user has selected.</param>
        /// <returns></returns>
        public DataSet GetTouchTimeData(int licenseID)
        {
            lock (this)
            {
                DataSet data = new DataSet();

                // On InvalidSessionID the program logs in once and asks again. The DataSet that was
                // already created is reused and filled on the second call.
                if (GetTouchTimeDataP(licenseID, ref data) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    GetTouchTimeDataP(licenseID, ref data);
                }
                return data;
            }
        }
        private ReturnCodes GetTouchTimeDataP(int licenseID, ref DataSet data)
        {
            var sXmlStr = string.Empty;
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.GetTouchTimeDataSet(ref sXmlStr, licenseID);

                if (eRet == ReturnCodes.Success)
                {
                    // Decompress the Touch Time pieces.
                    sXmlStr = DecompressData(sXmlStr);

                    using (var stream = new MemoryStream())
                    {
                        using (StreamWriter writer = new StreamWriter(stream))
                        {
                            writer.Write(sXmlStr);
                            writer.Flush();
                            try
                            {
                                stream.Position = 0;
                                // Any read error is ignored, just as in the schedule table case.
                                // An unreadable result comes back as an empty DataSet with a
                                // Success code.
                                data.ReadXml(stream);
                            }
                            catch { }
                        }
                    }
                }
            }
            return eRet;
        }


        /// <summary>
        /// This method retrieves touch time information used in setting up
        /// the scheduled hours for an appointment based on the quote information
        /// for each quote line item.
        /// </summary>
        /// <param name="Quote">The QuoteInformation object for the currently selected appointment.</param>
        /// <returns></returns>
        public DataTable GetTouchTimeInfoForQuote(QuoteInformation Quote)
        {
            lock (this)
            {
                DataTable data = new DataTable();
                // The table is given a name before it goes to the service. The service fills this
                // table by reference.
                data.TableName = "LineItemInfo";

                if (GetTouchTimeInfoForQuoteP(Quote, ref data) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    GetTouchTimeInfoForQuoteP(Quote, ref data);
                }
                return data;
            }
        }
        private ReturnCodes GetTouchTimeInfoForQuoteP(QuoteInformation Quote, ref DataTable data)
        {
            var sXmlStr = string.Empty;
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                // The quote is serialized and loaded into oNQI, but oNQI is never used afterwards.
                // The service call serializes the quote again on its own.
                string sSerializedQuote = Quote.GetSerialization();
                QuoteInformation oNQI = new QuoteInformation();
                oNQI.LoadSerialization(sSerializedQuote);
                // Unlike the other loads, this result is not decompressed. The service fills the
                // DataTable directly by reference.
                eRet = ss.GetTouchTimeInfoForQuote(Quote.GetSerialization(), ref data);
            }

            return eRet;
        }

        /// <summary>
        /// This method retrieves a list of dates for which a given resource group does not have a user
        /// with a schedulable contact type and is therefore unavailable during those
        /// periods.  This method is used in the availability grid to show unavailable 
        /// time.
        /// </summary>
        /// <param name="resourceGroupID">The id of the resource group being retrieved.</param>
        /// <param name="recentOnly">Whether only recent dates are retrieved.</param>
        /// <returns></returns>
        public List<DateTime> GetUnavailableDatesForResourceGroup(int resourceGroupID, bool recentOnly)
        {
            lock (this)
            {
                // Each call gets a new list, so dates from an earlier call never carry over.
                List<DateTime> alDates = new List<DateTime>();

                if (GetUnavailableDatesForResourceGroupP(resourceGroupID, recentOnly, ref alDates) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    GetUnavailableDatesForResourceGroupP(resourceGroupID, recentOnly, ref alDates);
                }
                return alDates;
            }
        }
        private ReturnCodes GetUnavailableDatesForResourceGroupP(int resourceGroupID, bool recentOnly, ref List<DateTime> alDates)
        {
            var sXmlStr = string.Empty;
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.GetUnavailableDatesForResourceGroup(ref sXmlStr, resourceGroupID, recentOnly);

                if (eRet == ReturnCodes.Success)
                {
                    // Decompress the Date pieces.
                    sXmlStr = DecompressData(sXmlStr);

                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(sXmlStr);
                    var dateNodes = doc.DocumentElement.SelectNodes("UnavailableDate");

                    foreach (XmlNode node in dateNodes)
                    {
                        // Dates are parsed with the invariant culture, so the text is read the
                        // same way whatever the client's locale. A node that cannot be parsed
                        // throws, and the exception is not caught here.
                        DateTime dt = Convert.ToDateTime(node.InnerText, System.Globalization.CultureInfo.InvariantCulture);
                        alDates.Add(dt);
                    }
                }
            }
            return eRet;
        }

        /// <summary>
        /// This method retrieves a list of dates for which a given user does not have a schedulable
        /// contact type and is therefore unavailable during those periods.  This method is
        /// used in the availability grid to show unavailable time.
        /// </summary>
        /// <param name="userID">The ID of the user being retrieved.</param>
        /// <param name="recentOnly">Whether only recent dates are retrieved.</param>
        /// <returns></returns>
        public List<DateTime> GetUnavailableDatesForUser(Guid userID, bool recentOnly)
        {
            lock (this)
            {
                List<DateTime> datesList = new List<DateTime>();

                if (GetUnavailableDatesForUserP(userID, recentOnly, ref datesList) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    GetUnavailableDatesForUserP(userID, recentOnly, ref datesList);
                }
                return datesList;
            }
        }
        private ReturnCodes GetUnavailableDatesForUserP(Guid userID, bool recentOnly, ref List<DateTime> alDates)
        {
            // This is the same lock that the public caller already holds. C# monitors are
            // reentrant, so taking it again on the same thread does not block.
            lock (this)
            {
                var sXmlStr = string.Empty;
                ReturnCodes eRet;
                sParadigmPlus.SecureServices ss;
                int? iBalRetCode;

                if (GetSecureServices(out ss, out iBalRetCode, out eRet))
                {
                    eRet = ss.GetUnavailableDatesForUser(ref sXmlStr, userID, recentOnly);

                    if (eRet == ReturnCodes.Success)
                    {
                        // Decompress the Date pieces
                        sXmlStr = DecompressData(sXmlStr);

                        XmlDocument doc = new XmlDocument();
                        doc.LoadXml(sXmlStr);
                        // As with the group version, only direct children named UnavailableDate
                        // are read.
                        var dateNodes = doc.DocumentElement.SelectNodes("UnavailableDate");

                        foreach (XmlNode node in dateNodes)
                        {
                            DateTime dt = Convert.ToDateTime(node.InnerText, System.Globalization.CultureInfo.InvariantCulture);
                            alDates.Add(dt);
                        }
                    }
                }
                return eRet;
            }
        }


        /// <summary>
        /// This method will populate a list of AppointmentObjects using the values passed
        /// into the method.
        /// </summary>
        /// <param name="alUsers">A list of users used to load appointments.</param>
        /// <param name="dtStartDate">The starting date of the range of appointments to load.</param>
        /// <param name="dtEndDate">The ending date of the range of appointments to load.</param>
        /// <returns></returns>
        public List<AppointmentObject> LoadAppointmentsForContacts(List<Contact> alUsers, DateTime dtStartDate, DateTime dtEndDate, int userContext)
        {
            lock (this)
            {
                List<AppointmentObject> alAppts = new List<AppointmentObject>();

                if (LoadAppointmentsForContactsP(alUsers, dtStartDate, dtEndDate, userContext, ref alAppts) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    LoadAppointmentsForContactsP(alUsers, dtStartDate, dtEndDate, userContext, ref alAppts);
                }
                return alAppts;
            }
        }
        /// <summary>
        /// Builds a Contacts XML document by joining the raw serialization of each contact. It
        /// sends this with the date range and the user context, then adds every returned
        /// AppointmentObject to alAppts.
        /// </summary>
        private ReturnCodes LoadAppointmentsForContactsP(List<Contact> alUsers, DateTime dtStartDate, DateTime dtEndDate, int userContext, ref List<AppointmentObject> alAppts)
        {
            lock (this)
            {
                var sXmlStr = string.Empty;
                ReturnCodes eRet;
                sParadigmPlus.SecureServices ss;
                int? iBalRetCode;

                if (GetSecureServices(out ss, out iBalRetCode, out eRet))
                {
                    StringBuilder sb = new StringBuilder();
                    XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
                    w.WriteStartElement("Contacts");
                    foreach (Contact user in alUsers)
                    {
                        // Each Contact must actually be a ContactObject. Any other Contact subtype
                        // throws InvalidCastException here.
                        ContactObject oUser = (ContactObject)user;
                        // WriteRaw inserts the contact's serialization as is, without escaping or
                        // checking. The XML stays well formed only if each serialization is a well
                        // formed element.
                        w.WriteRaw(oUser.GetSerialization());
                    }
                    w.WriteEndElement();
                    w.Flush();
                    // Close must run before sb.ToString(). If it does not, buffered output may be
                    // missing from the string that is sent.
                    w.Close();
                    // An empty alUsers still sends an empty Contacts element.
                    eRet = ss.LoadAppointmentsForContacts(ref sXmlStr, sb.ToString(), dtStartDate, dtEndDate, userContext);

                    if (eRet == ReturnCodes.Success)
                    {
                        // Decompress the Appointment pieces.
                        sXmlStr = DecompressData(sXmlStr);

                        XmlDocument doc = new XmlDocument();
                        doc.LoadXml(sXmlStr);
                        var applicationNodes = doc.DocumentElement.SelectNodes("AppointmentObject");

                        foreach (XmlNode node in applicationNodes)
                        {
                            AppointmentObject oApp = new AppointmentObject();

                            oApp.LoadSerialization(node);

                            alAppts.Add(oApp);
                        }
                    }
                }
                return eRet;
            }
        }

        /// <summary>
        /// This method will populate a list of ResourceGroup objects to use in the TrackResources page.
        /// </summary>
        /// <param name="UserID">The ID of the user including whether or not the user
        /// is a system administrator.</param>
        /// <returns></returns>
        public List<ResourceGroup> LoadResourceGroups(Guid UserID, int licenseID)
        {
            lock (this)
            {
                List<ResourceGroup> alGroups = new List<ResourceGroup>();

                if (LoadResourceGroupsP(UserID, licenseID, ref alGroups) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    LoadResourceGroupsP(UserID, licenseID, ref alGroups);
                }
                return alGroups;
            }
        }
        private ReturnCodes LoadResourceGroupsP(Guid UserID, int licenseID, ref List<ResourceGroup> alGroups)
        {
            var sXmlStr = string.Empty;
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.LoadResourceGroups(ref sXmlStr, UserID, licenseID);

                if (eRet == ReturnCodes.Success)
                {
                    // Decompress the Group pieces.
                    sXmlStr = DecompressData(sXmlStr);

                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(sXmlStr);
                    var groupNodes = doc.DocumentElement.SelectNodes("ResourceGroup");

                    foreach (XmlNode node in groupNodes)
                    {
                        ResourceGroup oGroup = new ResourceGroup();

                        oGroup.LoadSerialization(node);

                        alGroups.Add(oGroup);
                    }
                }
            }
            return eRet;
        }

        /// <summary>
        /// This method saves an appointment to the database.  It is used in saving all
        /// appointments changes from creation to moving to resizing and everything in 
        /// between.
        /// </summary>
        /// <param name="oAppointment">An AppointmentObject representing the MindFusion appointment being saved.</param>
        /// <param name="UserContext">Describes whether the current user interacts with appointments daily.</param>
        public string SaveAppointment(AppointmentObject oAppointment, int UserContext)
        {
            lock (this)
            {
                // The appointment's current Id is the starting value. The service can replace it
                // by reference, for example when a new appointment is first saved, and the updated
                // value is what the caller gets back.
                string id = oAppointment.Id;

                if (SaveAppointmentP(oAppointment, UserContext, ref id) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    SaveAppointmentP(oAppointment, UserContext, ref id);
                }
                return id;
            }
        }
        private ReturnCodes SaveAppointmentP(AppointmentObject oAppointment, int UserContext, ref string id)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                // The service's return code is discarded here, so eRet only reflects
                // GetSecureServices. A failed save therefore never starts the re-login and retry
                // path, and the id is returned whether or not the save succeeded.
                ss.SaveAppointment(oAppointment.GetSerialization(), ref id, UserContext);
            }
            return eRet;
        }

        /// <summary>
        /// This method saves a list of reasons for canceling an appointment.  The list is
        /// stored in the "AppointmentCancellationReasons" table and if a reason is deleted
        /// from the list it is not saved.
        /// </summary>
        /// <param name="reasons">A DataTable of reasons for cancellation.</param>
        public void SaveAppointmentCancellationReasons(DataTable reasons)
        {
            lock (this)
            {
                // Save methods return nothing to the caller. A failure other than InvalidSessionID, or a
                // failed retry, cannot be seen from the outside.
                if (SaveAppointmentCancellationReasonsP(reasons) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    SaveAppointmentCancellationReasonsP(reasons);
                }
            }
        }
        private ReturnCodes SaveAppointmentCancellationReasonsP(DataTable reasons)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.SaveAppointmentCancellationReasons(reasons);
            }
            return eRet;

        }

        /// <summary>
        /// This method saves a single resource group as well as any unavailability
        /// for the resource group as well.
        /// </summary>
        /// <param name="group">The group as well as all of the unavailability.</param>
        public void SaveResourceGroup(ResourceGroup group, int licenseID)
        {
            lock (this)
            {
                if (SaveResourceGroupP(group, licenseID) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    SaveResourceGroupP(group, licenseID);
                }
            }
        }
        private ReturnCodes SaveResourceGroupP(ResourceGroup oGroup, int licenseID)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.SaveResourceGroup(oGroup.GetSerialization(), licenseID);
            }
            return eRet;
        }

        /// <summary>
        /// This method saves the touch times within the LineItemTouchTime table based on
        /// the datatable passed into this method.
        /// </summary>
        /// <param name="lineItemTouchTimes">A DataTable containing touch time information for each line item.</param>
        public void SaveTouchTimeInfoForQuote(DataTable lineItemTouchTimes)
        {
            lock (this)
            {
                if (SaveTouchTimeInfoForQuoteP(lineItemTouchTimes) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    SaveTouchTimeInfoForQuoteP(lineItemTouchTimes);
                }
            }
        }
        private ReturnCodes SaveTouchTimeInfoForQuoteP(DataTable LineItemTouchTimes)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.SaveTouchTimeInfoForQuote(LineItemTouchTimes);
            }
            return eRet;
        }

        /// <summary>
        /// This method is called to retrieve a list of touch time ServiceIDs for the Problem
        /// and Component provided.
        /// </summary>
        /// <param name="problemID">The currently selected Problem.</param>
        /// <param name="componentID">The currently selected Component.</param>
        /// <returns>A list of service IDs.</returns>
        public List<int> GetTouchTimeServiceRelationships(int problemID, int componentID)
        {
            lock (this)
            {
                List<int> touchTimeServiceRelationShips = new List<int>();

                if (GetTouchTimeServiceRelationshipsP(problemID, componentID, ref touchTimeServiceRelationShips) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    GetTouchTimeServiceRelationshipsP(problemID, componentID, ref touchTimeServiceRelationShips);
                }
                return touchTimeServiceRelationShips;
            }

        }
        private ReturnCodes GetTouchTimeServiceRelationshipsP(int problemID, int componentID, ref List<int> touchTimeServiceRelationShips)
        {
            var sXmlStr = string.Empty;
            ReturnCodes eRet;
            sQuote.QuoteService qs;
            int? iBalRetCode;

            // Relationship lookups use the quote service, not the secure services, but they follow
            // the same pattern of checking the return code and decompressing the result.
            if (GetQuoteService(out qs, out iBalRetCode, out eRet))
            {
                eRet = qs.GetTouchTimeServiceRelationships(problemID, componentID, out sXmlStr);

                if (eRet == ReturnCodes.Success)
                {
                    // Decompress the Service pieces.
                    sXmlStr = DecompressData(sXmlStr);

                    // The list variable is replaced by a new list from the helper, not added to.
                    // Because it is passed by ref, the caller's variable points at the new list.
                    touchTimeServiceRelationShips = BaseSerializationHelper.LoadListIntSerialization(sXmlStr);

                }
            }
            return eRet;
        }

        /// <summary>
        /// This method is called to retrieve a list of touch time ProblemIDs for the Service
        /// and Component provided.
        /// </summary>
        /// <param name="serviceID">The currently selected Service.</param>
        /// <param name="componentID">The currently selected component.</param>
        /// <returns>A list of problem IDs.</returns>
        public List<int> GetTouchTimeProblemRelationships(int serviceID, int componentID)
        {
            lock (this)
            {
                List<int> touchTimeProblemRelationships = new List<int>();

                if (GetTouchTimeProblemRelationshipsP(serviceID, componentID, ref touchTimeProblemRelationships) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    GetTouchTimeProblemRelationshipsP(serviceID, componentID, ref touchTimeProblemRelationships);
                }
                return touchTimeProblemRelationships;
            }

        }
        private ReturnCodes GetTouchTimeProblemRelationshipsP(int serviceID, int componentID, ref List<int> touchTimeProblemRelationships)
        {
            var sXmlStr = string.Empty;
            ReturnCodes eRet;
            sQuote.QuoteService qs;
            int? iBalRetCode;

            if (GetQuoteService(out qs, out iBalRetCode, out eRet))
            {
                eRet = qs.GetTouchTimeProblemRelationships(serviceID, componentID, out sXmlStr);

                if (eRet == ReturnCodes.Success)
                {
                    // Decompress the Problem pieces.
                    sXmlStr = DecompressData(sXmlStr);

                    touchTimeProblemRelationships = BaseSerializationHelper.LoadListIntSerialization(sXmlStr);

                }
            }
            return eRet;
        }

        /// <summary>
        /// This method is called to retrieve a list of touch time ComponentIDs for the Service
        /// and Problem provided.
        /// </summary>
        /// <param name="serviceID">The currently selected Service.</param>
        /// <param name="problemID">The currently selected Problem.</param>
        /// <returns>A list of component IDs.</returns>
        public List<int> GetTouchTimeComponentRelationships(int serviceID, int problemID)
        {
            lock (this)
            {
                List<int> touchTimeComponentRelationships = new List<int>();

                if (GetTouchTimeComponentRelationshipsP(serviceID, problemID, ref touchTimeComponentRelationships) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    GetTouchTimeComponentRelationshipsP(serviceID, problemID, ref touchTimeComponentRelationships);
                }
                return touchTimeComponentRelationships;
            }

        }
        private ReturnCodes GetTouchTimeComponentRelationshipsP(int serviceID, int problemID, ref List<int> touchTimeComponentRelationships)
        {
            var sXmlStr = string.Empty;
            ReturnCodes eRet;
            sQuote.QuoteService qs;
            int? iBalRetCode;

            if (GetQuoteService(out qs, out iBalRetCode, out eRet))
            {
                eRet = qs.GetTouchTimeComponentRelationships(serviceID, problemID, out sXmlStr);

                if (eRet == ReturnCodes.Success)
                {
                    // Decompress the Component pieces.
                    sXmlStr = DecompressData(sXmlStr);

                    touchTimeComponentRelationships = BaseSerializationHelper.LoadListIntSerialization(sXmlStr);

                }
            }
            return eRet;
        }

        /// <summary>
        /// This method saves information that relates to the unavailability of the given
        /// resource group.
        /// </summary>
        /// <param name="resourceGroupID">The ID of the resource group.</param>
        /// <param name="modifiedDateTimes">All of the unavailable dates for the given resource group.</param>
        public void SaveUnavailableDatesForResourceGroup(int resourceGroupID, List<DateTime> modifiedDateTimes)
        {
            lock (this)
            {
                if (SaveUnavailableDatesForResourceGroupP(resourceGroupID, modifiedDateTimes) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    SaveUnavailableDatesForResourceGroupP(resourceGroupID, modifiedDateTimes);
                }
            }
        }
        private ReturnCodes SaveUnavailableDatesForResourceGroupP(int resourceGroupID, List<DateTime> modifiedDateTimes)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                // The list is copied to an array for the web service call. A null list throws
                // here, before any call is made.
                eRet = ss.SaveUnavailableDatesForResourceGroup(resourceGroupID, modifiedDateTimes.ToArray());
            }
            return eRet;
        }
        /// <summary>
        /// This method saves information that relates to the unavailability of the given
        /// user.
        /// </summary>
        /// <param name="userID">The ID of the user.</param>
        /// <param name="modifiedDateTimes">A list of DateTimes representing the dates
        /// the user will be unavailable for.</param>
        public void SaveUnavailableDatesForUser(Guid userID, List<DateTime> modifiedDateTimes)
        {
            lock (this)
            {
                if (SaveUnavailableDatesForUserP(userID, modifiedDateTimes) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    SaveUnavailableDatesForUserP(userID, modifiedDateTimes);
                }
            }
        }
        private ReturnCodes SaveUnavailableDatesForUserP(Guid userID, List<DateTime> modifiedDateTimes)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.SaveUnavailableDatesForUser(userID, modifiedDateTimes.ToArray());
            }
            return eRet;
        }

        /// <summary>
        /// This method saves the schedulable contact type for a user given the user
        /// ID and the contact type to save.
        /// </summary>
        /// <param name="userID">The ID of the user being saved.</param>
        /// <param name="type">The contact type to save to the database.</param>
        public void SaveUserContactType(Guid userID, ContactType type)
        {
            lock (this)
            {
                if (SaveUserContactTypeP(userID, type) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    SaveUserContactTypeP(userID, type);
                }
            }
        }
        private ReturnCodes SaveUserContactTypeP(Guid userID, ContactType type)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.SaveUserContactType(userID, type);
            }
            return eRet;
        }


        /// <summary>
        /// This method is called from the ManageContacts page and updates all of the users.
        /// </summary>
        /// <param name="dtUsers">The DataTable to update.</param>
        public void SaveUsers(DataTable dtUsers)
        {
            lock (this)
            {
                if (SaveUsersP(dtUsers) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    SaveUsersP(dtUsers);
                }
            }
        }
        private ReturnCodes SaveUsersP(DataTable dtUsers)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.SaveUsers(dtUsers);
            }
            return eRet;
        }

        /// <summary>
        /// This method is used to update all of the line item descriptions, as well as
        /// values in the LineItem.FldXX fields for specific order flow work.
        /// </summary>
        /// <param name="lineItems">The list of LineItemInformation to update.</param>
        public void UpdateLineItemDescriptions(List<LineItemInformation> lineItems)
        {
            lock (this)
            {
                if (UpdateLineItemDescriptionsP(lineItems) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    UpdateLineItemDescriptionsP(lineItems);
                }
            }
        }
        private ReturnCodes UpdateLineItemDescriptionsP(List<LineItemInformation> LineItems)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                StringBuilder sb = new StringBuilder();
                // The using block disposes the writer, which flushes all output into sb before it
                // is read.
                using (XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
                {
                    w.WriteStartElement("LineItems");
                    foreach (LineItemInformation oLines in LineItems)
                    {
                        // As with contacts, each line item's serialization is inserted without
                        // checks, so it must be a complete element.
                        w.WriteRaw(oLines.GetSerialization());
                    }
                    w.WriteEndElement();
                    w.Flush();
                }

                eRet = ss.UpdateLineItemDescriptions(sb.ToString());
            }
            return eRet;
        }

        /// <summary>
        /// This method updates all line items of a given quote to put the start dates of
        /// all lines to tomorrow's date to make sure we get the sidedrop color working.
        /// </summary>
        /// <param name="quoteID">The ID of the quote.</param>
        public void UpdatePlannedShipDates(Guid quoteID)
        {
            lock (this)
            {
                if (UpdatePlannedShipDatesP(quoteID) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    UpdatePlannedShipDatesP(quoteID);
                }
            }
        }
        private ReturnCodes UpdatePlannedShipDatesP(Guid QuoteID)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.UpdatePlannedShipDates(QuoteID);
            }
            return eRet;
        }
        /// <summary>
        /// This overload does not go through the InvalidSessionID check or the re-login. It ignores the
        /// service's return code, so an expired session makes the update fail without any error.
        /// </summary>
        public void UpdatePlannedShipDates(Guid QuoteID, DateTime Date)
        {
            lock (this)
            {
                ReturnCodes eRet;
                sParadigmPlus.SecureServices ss;
                int? iBalRetCode;

                if (GetSecureServices(out ss, out iBalRetCode, out eRet))
                {
                    ss.UpdatePlannedShipDates(QuoteID, Date);
                }
            }
        }

        /// <summary>
        /// This method takes the given quote information and performs tasks for the given
        /// quote to set the status to scheduled for work flow tasks.
        /// </summary>
        /// <param name="oQuote">The QuoteInformation object to objectify the process.</param>
        public void UpdateQuoteToScheduledStatus(QuoteInformation oQuote)
        {
            lock (this)
            {
                if (UpdateQuoteToScheduledStatusP(oQuote) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    UpdateQuoteToScheduledStatusP(oQuote);
                }
            }
        }
        private ReturnCodes UpdateQuoteToScheduledStatusP(QuoteInformation oQuote)
        {
            ReturnCodes eRet;
            sParadigmPlus.SecureServices ss;
            int? iBalRetCode;

            if (GetSecureServices(out ss, out iBalRetCode, out eRet))
            {
                eRet = ss.UpdateQuoteToScheduledStatus(oQuote.GetSerialization());
            }
            return eRet;
        }

        /// <summary>
        /// This method retrieves data from the LWLineItemInstallationCharge table.
        /// </summary>
        /// <param name="QuoteID">The ID of the quote.</param>
        /// <param name="userContext">Whether the user interacts with appointments daily or not.</param>
        /// <returns>All records of data from the LWLineItemInstallationCharge table for the given quote.</returns>
        public DataTable GetLineItemInstallationChargesForQuote(Guid QuoteID, UserContexts userContext)
        {
            lock (this)
            {
                DataTable dt = new DataTable();

                if (GetLineItemInstallationChargesForQuoteP(QuoteID, userContext, ref dt) == ReturnCodes.InvalidSessionID && LoginUser() == ReturnCodes.Success)
                {
                    GetLineItemInstallationChargesForQuoteP(QuoteID, userContext, ref dt);
                }
                // The table is filled by GetLineItemInstallationChargesForQuoteP. On InvalidSessionID
                // there is one login and one retry, and then whatever the table holds is returned.
                return dt;
            }
        }
    }
}
