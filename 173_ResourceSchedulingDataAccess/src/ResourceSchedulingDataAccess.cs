/*
 * Reads and writes resource-scheduling data in SQL Server: schedulable users and contacts,
 * resource groups, appointments, unavailable dates, service and quote details, touch times,
 * installers, held items and quote notes. Most public methods pass their database work as a lambda
 * to the retry helper built in the constructor, which hands the lambda a connection, and for
 * writes a transaction too, and the lambda builds its result from scratch each time it runs. The
 * shared state is the configuration, which supplies command timeouts and feature flags that decide
 * optional parameters and columns, plus a cached Calnovio flag. Several reads build on others:
 * appointments pull in service information, which fills line items and, for subcontracted items,
 * their install-line modifications, and groups and contacts pull in unavailable dates. Multi-step
 * writes, such as saving a group with its dates or an appointment with its quote follow-ups, pass
 * the same connection and transaction to private overloads.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;
using MindFusion.Scheduling;
using MindFusion.Scheduling.WinForms;
using ResourceSchedulingClassLibrary;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ResourceSchedulingDataAccess
{
    /// <summary>
    /// Implements the scheduling data-access interface over a single configuration and retry
    /// helper. The Calnovio flag is cached per instance, so a new instance repeats the schema check
    /// once.
    /// </summary>
    public class ResourceSchedulingDataAccess : ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
    {
        /// <summary>
        /// Set once in the constructor. Nearly every command reads CommandTimeout from it, and
        /// several methods read its feature flags to choose optional parameters, columns or
        /// follow-up statements.
        /// </summary>
        private ResourceSchedulingConfiguration m_oConfig;

        /// <summary>
        /// Created once in the constructor from the configured connection string. Most methods pass
        /// a lambda to its ExecuteWithRetry, and the lambda's signature picks the overload:
        /// connection only for reads, connection plus transaction for writes.
        /// </summary>
        private FENMERO.ParadigmSqlRetry.SqlServer.SqlServerRetry m_retry;
        /// <summary>
        /// Null until the first Calnovio check, then holds the cached result for the life of
        /// this instance.
        /// </summary>
        private bool? m_IsCalnovioEnvironment = null;

        /// <summary>
        /// Stores the configuration and builds the retry helper. The optional arguments have
        /// defaults (retry all exceptions, 8 retries, chaos off), so callers that pass only the
        /// configuration get that behaviour.
        /// </summary>
        public ResourceSchedulingDataAccess(ResourceSchedulingConfiguration oConfig, 
                                            bool retryAllExceptions = true, 
                                            int retryCount = 8, bool enableChaos = false, 
                                            double chaosRate = 0.0, bool chaosfailAtMostOnce = false)
        {
            m_oConfig = oConfig;
            // CenterPointConnectionString is the only connection source for the helper. The retry
            // and chaos arguments are forwarded unchanged in the order they were received.
            m_retry = new FENMERO.ParadigmSqlRetry.SqlServer.SqlServerRetry(oConfig.CenterPointConnectionString, null, retryAllExceptions, retryCount, enableChaos, chaosRate, chaosfailAtMostOnce);
        }

        /// <summary>
        /// Returns one ContactObject per row of GetSchedulableUsers for the license. Only name and
        /// id columns are mapped; the contact-type, email and unavailable-date loading done by
        /// GetContactsForResourceGroup is not done here.
        /// </summary>
        public List<ContactObject> GetSchedulableUsers(int licenseID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetSchedulableUsers";

                    // Declared inside the lambda, so every invocation by the retry helper starts
                    // from an empty list and a repeated run does not add duplicate contacts.
                    List<ContactObject> returnList = new List<ContactObject>();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.Parameters.AddWithValue("@LicenseID", licenseID);
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;

                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                ContactObject oContact = new ContactObject();
                                // Each column is copied only when it is not DBNull. A NULL column
                                // leaves that ContactObject property at whatever the constructor
                                // set.
                                if (oReader["userFirstName"] != DBNull.Value)
                                {
                                    oContact.FirstName = oReader["userFirstName"].ToString();
                                }

                                if (oReader["userLastName"] != DBNull.Value)
                                {
                                    oContact.LastName = oReader["userLastName"].ToString();
                                }

                                if (oReader["Name"] != DBNull.Value)
                                {
                                    oContact.Name = oReader["Name"].ToString();
                                }

                                if (oReader["userid"] != DBNull.Value)
                                {
                                    // The user id is kept as its string form, because the Id
                                    // property this code assigns takes a string.
                                    oContact.Id = oReader["userid"].ToString();
                                }

                                returnList.Add(oContact);
                            }
                        }
                    }

                    return returnList;
                }
                );
        }

        /// <summary>
        /// Fills a DataTable from GetAllUsersForScheduling for the license, optionally narrowed to
        /// one resource group, with external users included or not as the flag says.
        /// </summary>
        public DataTable GetAllUsers(int resourceGroupID, bool allowExternalUsers, int licenseID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetAllUsersForScheduling";

                    DataTable dtUserInfo = new DataTable();
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.Parameters.AddWithValue("@LicenseID", licenseID);
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        // The group parameter is added only for positive ids. For example,
                        // resourceGroupID 0 or -1 sends no @ResourceGroupID, leaving the
                        // procedure's own default for that parameter, while 4 sends 4.
                        if (resourceGroupID > 0)
                        {
                            oCmd.Parameters.AddWithValue("@ResourceGroupID", resourceGroupID);
                        }

                        // Sent for every call. True and false both reach the procedure, unlike the
                        // group id, which can be omitted.
                        oCmd.Parameters.AddWithValue("@IncludeExternalUsers", allowExternalUsers);

                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                        oAdapter.Fill(dtUserInfo);
                    }

                    return dtUserInfo;
                }
                );
        }

        /// <summary>
        /// Writes the changed rows of dtUsers back through a SqlDataAdapter. The select command
        /// gives the adapter a source to derive commands from, and the rows' RowState decides which
        /// ones are inserted, updated or deleted.
        /// </summary>
        public void SaveUsers(DataTable dtUsers)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("GetAllUsersForScheduling", conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        // Calls the same procedure GetAllUsers reads from, with @ReturnData set to
                        // false, and without @LicenseID or the other parameters that method sends.
                        oCmd.Parameters.Add("@ReturnData", SqlDbType.Bit);
                        oCmd.Parameters["@ReturnData"].Value = false;
                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                        // The builder registers with the adapter, so Update can use commands it
                        // generates from the select command. The variable itself is not read
                        // again.
                        SqlCommandBuilder oBuilder = new SqlCommandBuilder(oAdapter);
                        oAdapter.Update(dtUsers);
                    }
                }
                );
        }

        /// <summary>
        /// Loads appointments for the given contacts in a date range. The procedure must return two
        /// result sets: appointments first, then links from appointment to user. Each appointment's
        /// contacts are taken from alUsers rather than rebuilt, and its service information is
        /// loaded per appointment.
        /// </summary>
        public List<AppointmentObject> LoadAppointmentsForContacts(List<MindFusion.Scheduling.Contact> alUsers, DateTime dtStartDate, DateTime dtEndDate, int userContext)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    List<AppointmentObject> apptList = new List<AppointmentObject>();

                    string strSQL = "LoadAppointmentsForContacts";
                    DataSet dtAppointments = new DataSet();

                    string strUserIDs = "";
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        // Joins the contact ids with commas and no spaces. For example, contacts
                        // with Ids 7, 9 and 12 give "7,9,12". An empty alUsers gives an empty
                        // string.
                        foreach (MindFusion.Scheduling.Contact oUser in alUsers)
                        {
                            if (strUserIDs.Length > 0)
                                strUserIDs += ",";
                            strUserIDs += oUser.Id;
                        }

                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@UserIDs", SqlDbType.VarChar);
                        oCmd.Parameters["@UserIDs"].Value = strUserIDs;
                        // Both bounds are typed as smalldatetime, which stores whole minutes, so
                        // seconds in dtStartDate and dtEndDate are not kept on the server side.
                        oCmd.Parameters.Add("@StartDate", SqlDbType.SmallDateTime);
                        oCmd.Parameters["@StartDate"].Value = dtStartDate;
                        oCmd.Parameters.Add("@EndDate", SqlDbType.SmallDateTime);
                        oCmd.Parameters["@EndDate"].Value = dtEndDate;

                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                        oAdapter.Fill(dtAppointments);

                        // Only the first table is walked for appointments. Tables[1] is read
                        // further down for contact links, so a result with a single table reaches
                        // that line with no second table to read.
                        if (dtAppointments != null && dtAppointments.Tables.Count > 0)
                        {
                            foreach (DataRow oRow in dtAppointments.Tables[0].Rows)
                            {
                                AppointmentObject oApptObject = new AppointmentObject();
                                if (oRow["AppointmentID"] != DBNull.Value)
                                {
                                    oApptObject.Id = oRow["AppointmentID"].ToString();
                                }

                                if (oRow["StartTime"] != DBNull.Value)
                                {
                                    // Times are converted through their string form back to
                                    // DateTime.
                                    oApptObject.StartTime = Convert.ToDateTime(oRow["StartTime"].ToString());
                                }

                                if (oRow["EndTime"] != DBNull.Value)
                                {
                                    oApptObject.EndTime = Convert.ToDateTime(oRow["EndTime"].ToString());
                                }

                                if (oRow["Subject"] != DBNull.Value)
                                    oApptObject.Subject = oRow["Subject"].ToString();
                                if (oRow["Details"] != DBNull.Value)
                                    oApptObject.Details = oRow["Details"].ToString();
                                if (oRow["Status"] != DBNull.Value)
                                    oApptObject.Status = (AppointmentStatus)Convert.ToInt32(oRow["Status"]);
                                if (oRow["AppointmentType"] != DBNull.Value)
                                    oApptObject.Type = (AppointmentType)Convert.ToInt32(oRow["AppointmentType"]);
                                
                                // ConfirmedBy, CompletedBy and CreatedBy are unboxed directly as
                                // Guid, so these columns must be uniqueidentifier typed when they
                                // are not NULL.
                                if (oRow["ConfirmedBy"] != DBNull.Value)
                                    oApptObject.ConfirmedByUserID = (Guid)oRow["ConfirmedBy"];
                                if (oRow["ConfirmationDate"] != DBNull.Value)
                                    oApptObject.ConfirmationDate = Convert.ToDateTime(oRow["ConfirmationDate"]);
                                if (oRow["CompletedBy"] != DBNull.Value)
                                    oApptObject.CompletedByUserID = (Guid)oRow["CompletedBy"];
                                if (oRow["CompletionDate"] != DBNull.Value)
                                    oApptObject.CompletionDate = Convert.ToDateTime(oRow["CompletionDate"]);

                                if (oRow["CreatedBy"] != DBNull.Value)
                                    oApptObject.CreatedByUserID = (Guid)oRow["CreatedBy"];
                                if (oRow["CreationDate"] != DBNull.Value)
                                    oApptObject.CreationDate = Convert.ToDateTime(oRow["CreationDate"]);

                                // Cancellation data is optional. The column-existence check lets a
                                // procedure that does not return AppointmentCancellationReasonID
                                // still load, and the other cancellation columns are read only
                                // when a reason id is present.
                                if (dtAppointments.Tables[0].Columns.Contains("AppointmentCancellationReasonID") && oRow["AppointmentCancellationReasonID"] != DBNull.Value)
                                {
                                    CancellationInformation oCancellationInfo = new CancellationInformation();
                                    oCancellationInfo.ReasonID = Convert.ToInt32(oRow["AppointmentCancellationReasonID"]);
                                    if (oRow["CancellingUser"] != DBNull.Value)
                                        oCancellationInfo.UserName = oRow["CancellingUser"].ToString();
                                    if (oRow["CancellationReason"] != DBNull.Value)
                                        oCancellationInfo.Reason = oRow["CancellationReason"].ToString();
                                    if (oRow["CancellationNotes"] != DBNull.Value)
                                        oCancellationInfo.Notes = oRow["CancellationNotes"].ToString();
                                    if (oRow["CancellationDate"] != DBNull.Value)
                                        oCancellationInfo.Date = Convert.ToDateTime(oRow["CancellationDate"]);
                                    // The cancelling user's id is parsed from its text form, so
                                    // UserID must hold a GUID string whenever it is not NULL.
                                    if (oRow["UserID"] != DBNull.Value)
                                        oCancellationInfo.UserID = new Guid(oRow["UserID"].ToString());
                                    oApptObject.CancellationInformation = oCancellationInfo;
                                }

                                // Picks this appointment's rows from the second table with a
                                // DataTable.Select filter built from the Id string. For example,
                                // Id "42" gives the filter "AppointmentID = 42".
                                foreach (DataRow oUserRow in dtAppointments.Tables[1].Select("AppointmentID = " + oApptObject.Id))
                                {
                                    string userID = oUserRow["UserID"].ToString();
                                    // Each linked user id is matched to the caller's contacts by
                                    // string equality, and the first match is added. A linked user
                                    // not found in alUsers is skipped, so contacts never come from
                                    // outside the list passed in.
                                    foreach (MindFusion.Scheduling.Contact oContactObject in alUsers)
                                    {
                                        if (oContactObject.Id == userID)
                                        {
                                            oApptObject.Contacts.Add(oContactObject);
                                            break;
                                        }
                                    }
                                }

                                // One extra GetServiceInfoForAppointment call per appointment,
                                // each through its own ExecuteWithRetry call. Ad hoc appointments
                                // and non-numeric ids return an empty ServiceInformation without
                                // querying.
                                oApptObject.Service = GetServiceInfoForAppointment(oApptObject, userContext);

                                apptList.Add(oApptObject);
                            }
                        }
                    }

                    return apptList;
                }
                );
        }

        /// <summary>
        /// Saves an appointment with its contacts, optional quote, cancellation, completion and
        /// confirmation data, then writes the id the procedure returns back into oAppointment.Id
        /// and returns it. When a quote is attached it also updates ship dates and quote scheduling
        /// data in the same transaction.
        /// </summary>
        public string SaveAppointment(AppointmentObject oAppointment, Int32 UserContext)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    string strSQL = "SaveAppointment";
                    string strUserIDs = "";
                    Guid transactionGuid = Guid.Empty;

                    QuoteInformation oQuote = null;

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
                    {
                        // Contact ids are joined with commas, as in LoadAppointmentsForContacts.
                        // For example, contacts 3 and 8 give "3,8".
                        foreach (MindFusion.Scheduling.Contact oUser in oAppointment.Contacts)
                        {
                            if (strUserIDs.Length > 0)
                                strUserIDs += ",";
                            strUserIDs += oUser.Id;
                        }


                        // The quote is taken only through Service. A null Service means no
                        // @QuoteID and none of the quote follow-ups after the save.
                        if (oAppointment.Service != null)
                        {
                            oQuote = oAppointment.Service.Quote;
                        }

                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@AppointmentID", SqlDbType.Int);
                        // Convert.ToInt32 on the string id turns a null Id into 0 and throws
                        // FormatException for any text that is not an integer.
                        oCmd.Parameters["@AppointmentID"].Value = Convert.ToInt32(oAppointment.Id);
                        oCmd.Parameters.Add("@UserIDs", SqlDbType.VarChar);
                        oCmd.Parameters["@UserIDs"].Value = strUserIDs;
                        oCmd.Parameters.Add("@StartTime", SqlDbType.SmallDateTime);
                        oCmd.Parameters["@StartTime"].Value = oAppointment.StartTime;
                        oCmd.Parameters.Add("@EndTime", SqlDbType.SmallDateTime);
                        oCmd.Parameters["@EndTime"].Value = oAppointment.EndTime;
                        oCmd.Parameters.Add("@Subject", SqlDbType.VarChar);
                        oCmd.Parameters["@Subject"].Value = oAppointment.Subject;
                        oCmd.Parameters.Add("@Details", SqlDbType.VarChar);
                        oCmd.Parameters["@Details"].Value = oAppointment.Details;
                        oCmd.Parameters.Add("@AppointmentType", SqlDbType.TinyInt);
                        // Type and Status go through Convert.ToByte into TinyInt, so their
                        // underlying values must lie between 0 and 255 or the conversion throws
                        // OverflowException.
                        oCmd.Parameters["@AppointmentType"].Value = Convert.ToByte(oAppointment.Type);
                        oCmd.Parameters.Add("@Status", SqlDbType.TinyInt);
                        oCmd.Parameters["@Status"].Value = Convert.ToByte(oAppointment.Status);
                        oCmd.Parameters.Add("@UserContext", SqlDbType.TinyInt);
                        oCmd.Parameters["@UserContext"].Value = UserContext;

                        // @QuoteID is added only when a quote is attached. Otherwise the parameter
                        // is absent and the procedure's default applies.
                        if (oQuote != null)
                        {
                            oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                            oCmd.Parameters["@QuoteID"].Value = oQuote.QuoteID;
                        }

                        // All four cancellation parameters are sent together whenever
                        // CancellationInformation is set, even if some of its fields are unset.
                        if (oAppointment.CancellationInformation != null)
                        {
                            oCmd.Parameters.Add("@CancellationReasonID", SqlDbType.Int);
                            oCmd.Parameters["@CancellationReasonID"].Value = oAppointment.CancellationInformation.ReasonID;
                            oCmd.Parameters.Add("@CancellationNotes", SqlDbType.VarChar);
                            oCmd.Parameters["@CancellationNotes"].Value = oAppointment.CancellationInformation.Notes;
                            oCmd.Parameters.Add("@CancellationDate", SqlDbType.SmallDateTime);
                            oCmd.Parameters["@CancellationDate"].Value = oAppointment.CancellationInformation.Date;
                            oCmd.Parameters.Add("@CancellingUserID", SqlDbType.UniqueIdentifier);
                            oCmd.Parameters["@CancellingUserID"].Value = oAppointment.CancellationInformation.UserID;
                        }

                        // Completion data is sent only for Completed appointments. CompletedBy is
                        // always included in that case, while CompletionDate also depends on the
                        // minimum-date check below.
                        if (oAppointment.Status == AppointmentStatus.Completed)
                        {
                            oCmd.Parameters.Add("@CompletedBy", SqlDbType.UniqueIdentifier);
                            oCmd.Parameters["@CompletedBy"].Value = oAppointment.CompletedByUserID;
                            // Any date not later than SQLHelper.GetMinSmallDateTime() is left out.
                            // An unset DateTime (DateTime.MinValue) can never be later than that,
                            // so it is never sent. The same check guards the confirmation and
                            // creation dates.
                            if (oAppointment.CompletionDate > SQLHelper.GetMinSmallDateTime())
                            {
                                oCmd.Parameters.AddWithValue("@CompletionDate", oAppointment.CompletionDate);
                            }
                        }

                        // Guid.Empty stands for "no confirming user", so @ConfirmedBy is added
                        // only for a real user id. @CreatedBy below uses the same rule.
                        if (oAppointment.ConfirmedByUserID != Guid.Empty)
                        {
                            oCmd.Parameters.Add("@ConfirmedBy", SqlDbType.UniqueIdentifier);
                            oCmd.Parameters["@ConfirmedBy"].Value = oAppointment.ConfirmedByUserID;
                        }

                        // QuoteWFTaskID is sent on every save, whatever its value.
                        oCmd.Parameters.Add("@TaskID", SqlDbType.Int);
                        oCmd.Parameters["@TaskID"].Value = oAppointment.QuoteWFTaskID;

                        if (oAppointment.ConfirmationDate > SQLHelper.GetMinSmallDateTime())
                        {
                            oCmd.Parameters.AddWithValue("@ConfirmationDate", oAppointment.ConfirmationDate);
                        }

                        if (oAppointment.CreationDate > SQLHelper.GetMinSmallDateTime())
                        {
                            oCmd.Parameters.AddWithValue("@CreationDate", oAppointment.CreationDate);
                        }

                        if (oAppointment.CreatedByUserID != Guid.Empty)
                        {
                            oCmd.Parameters.AddWithValue("@CreatedBy", oAppointment.CreatedByUserID);
                        }

                        // The procedure's scalar result becomes the appointment's id, so a new
                        // appointment leaves here with the id the database gave it. ExecuteScalar
                        // must return a value, because ToString is called on it directly.
                        oAppointment.Id = oCmd.ExecuteScalar().ToString();

                        // Both follow-ups run only when a quote is attached, and they run on the
                        // same connection and transaction as the save.
                        if (oQuote != null)
                        {
                            //Update the planned ship date if we are on the proper side of the fence to be doing so.
                            if ((m_oConfig.ConfirmationProcess == false && m_oConfig.UpdateShipDatesOnAppointmentConfirm == true) ||
                                (m_oConfig.ConfirmationProcess == true && m_oConfig.UpdateShipDatesOnAppointmentConfirm == false))
                            {
                                //If this is a real appointment, then alter the ship date
                                if (oAppointment.Type != AppointmentType.AdHoc)
                                {
                                    // The private overload takes conn and trans, so the
                                    // earliest-appointment lookup and the ship-date writes join
                                    // this transaction.
                                    UpdatePlannedShipDates(oQuote.QuoteID, conn, trans);
                                }
                            }


                            // Runs for every save that has a quote, whether or not ship dates
                            // changed, passing four configuration flags that decide which quote
                            // data the procedure includes.
                            using (SqlCommand oCmdxxx = new SqlCommand("UpdateResourceSchedulingDataForQuote", conn, trans))
                            {
                                oCmdxxx.CommandType = CommandType.StoredProcedure;
                                oCmdxxx.Parameters.AddWithValue("@QuoteID", oQuote.QuoteID);
                                oCmdxxx.Parameters.AddWithValue("@IncludeInstallationCharges", m_oConfig.ShowInstallationCharges);
                                oCmdxxx.Parameters.AddWithValue("@IncludeReturns", m_oConfig.ReturnsAvailable);
                                oCmdxxx.Parameters.AddWithValue("@IncludeHeldItems", m_oConfig.RetentionEnabled);
                                oCmdxxx.Parameters.AddWithValue("@IncludePurchasedParts", m_oConfig.ShowPurchasedPartsColumn);
                                oCmdxxx.ExecuteNonQuery();
                            }
                        }
                    }

                    return oAppointment.Id;
                }
                );
        }

        #region Resource Groups

        /// <summary>
        /// Loads resource groups for the license, filtered by user when one is given. Each group
        /// also gets its recent unavailable dates.
        /// </summary>
        public List<ResourceGroup> LoadResourceGroups(Guid UserID, int licenseID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "LoadResourceGroups";
                    List<ResourceGroup> returnList = new List<ResourceGroup>();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        // Guid.Empty means "no user filter", so @UserID is sent only for a real
                        // user.
                        if (UserID != Guid.Empty)
                        {
                            oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                            oCmd.Parameters["@UserID"].Value = UserID;
                        }
                        oCmd.Parameters.AddWithValue("@LicenseID", licenseID);
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                ResourceGroup oGroup = new ResourceGroup();
                                if (oReader["ResourceGroupID"] != DBNull.Value)
                                {
                                    // ResourceGroupID must be read before the unavailable-date
                                    // lookup at the end of this row, because that call passes it
                                    // as its key.
                                    oGroup.ResourceGroupID = Convert.ToInt32(oReader["ResourceGroupID"]);
                                }

                                if (oReader["GroupName"] != DBNull.Value)
                                {
                                    oGroup.GroupName = oReader["GroupName"].ToString();
                                }

                                if (oReader["OperationHoursStart"] != DBNull.Value)
                                {
                                    oGroup.OperationHoursStart = Convert.ToDateTime(oReader["OperationHoursStart"]);
                                }

                                if (oReader["OperationHoursEnd"] != DBNull.Value)
                                {
                                    oGroup.OperationHoursEnd = Convert.ToDateTime(oReader["OperationHoursEnd"]);
                                }

                                if (oReader["MinApptDuration"] != DBNull.Value)
                                {
                                    oGroup.MinApptDuration = Convert.ToInt32(oReader["MinApptDuration"]);
                                }

                                if (oReader["MaxApptDuration"] != DBNull.Value)
                                {
                                    oGroup.MaxApptDuration = Convert.ToInt32(oReader["MaxApptDuration"]);
                                }

                                // When TimeSlotSize is NULL the group falls back to its minimum
                                // appointment duration, so MinApptDuration must be read first. For
                                // example, MinApptDuration 30 with a NULL TimeSlotSize gives a
                                // slot size of 30.
                                if (oReader["TimeSlotSize"] != DBNull.Value)
                                {
                                    oGroup.TimeSlotSize = Convert.ToInt32(oReader["TimeSlotSize"]);
                                }
                                else
                                {
                                    oGroup.TimeSlotSize = oGroup.MinApptDuration;
                                }

                                if (oReader["SkillLevel"] != DBNull.Value)
                                {
                                    oGroup.SkillLevel = Convert.ToInt32(oReader["SkillLevel"]);
                                }

                                // A separate GetUnavailableDatesForResourceGroup call per group,
                                // with recentOnly true, made while this reader is still open on
                                // the outer connection.
                                oGroup.UnavailableDates = GetUnavailableDatesForResourceGroup(oGroup.ResourceGroupID, true);

                                returnList.Add(oGroup);
                            }
                        }
                    }

                    return returnList;
                }
                );
        }

        /// <summary>
        /// Returns the contacts of one resource group, with email and contact type, plus each
        /// contact's recent unavailable dates, which merge personal dates with dates from the
        /// contact's groups.
        /// </summary>
        public List<ContactObject> GetContactsForResourceGroup(int iResourceGroupID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetContactsForResourceGroup";

                    List<ContactObject> returnList = new List<ContactObject>();
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@ResourceGroupID", SqlDbType.Int);
                        oCmd.Parameters["@ResourceGroupID"].Value = iResourceGroupID;
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                ContactObject oContact = new ContactObject();
                                if (oReader["userFirstName"] != DBNull.Value)
                                {
                                    oContact.FirstName = oReader["userFirstName"].ToString();
                                }

                                if (oReader["userLastName"] != DBNull.Value)
                                {
                                    oContact.LastName = oReader["userLastName"].ToString();
                                }

                                if (oReader["Name"] != DBNull.Value)
                                {
                                    oContact.Name = oReader["Name"].ToString();
                                }

                                if (oReader["userid"] != DBNull.Value)
                                {
                                    oContact.Id = oReader["userid"].ToString();
                                }

                                if (oReader["Email"] != DBNull.Value)
                                {
                                    oContact.Email = oReader["Email"].ToString();
                                }

                                if (oReader["ContactType"] != DBNull.Value)
                                {
                                    // ContactType is converted through a byte, so the stored value
                                    // must fit in 0 to 255.
                                    oContact.ContactType = (ContactType)Convert.ToByte(oReader["ContactType"]);
                                }

                                // Parses the contact's Id as a GUID, so every row must carry a
                                // userid in GUID form. The lookup also pulls in group-level dates
                                // for that user.
                                oContact.UnavailableDates = this.GetUnavailableDatesForUser(new Guid(oContact.Id), true);

                                returnList.Add(oContact);
                            }
                        }
                    }

                    return returnList;
                }
                );
        }

        /// <summary>
        /// Saves a group's settings, members and security users, writes the resulting id back into
        /// oGroup, and then saves its unavailable dates in the same transaction.
        /// </summary>
        public void SaveResourceGroup(ResourceGroup oGroup, int licenseID)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    string strSQL = "SaveResourceGroup";
                    StringBuilder strUserIDs = new StringBuilder();
                    StringBuilder strSecurityUsers = new StringBuilder();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
                    {
                        // Member ids are joined with commas. For example, two contacts with Ids A
                        // and B give "A,B". Security users are joined the same way from their GUID
                        // strings.
                        foreach (MindFusion.Scheduling.Contact oUser in oGroup.Contacts)
                        {
                            if (strUserIDs.Length > 0)
                            {
                                strUserIDs.Append(",");
                            }

                            strUserIDs.Append(oUser.Id);
                        }

                        foreach (Guid oUser in oGroup.SecurityUsers)
                        {
                            if (strSecurityUsers.Length > 0)
                            {
                                strSecurityUsers.Append(",");
                            }

                            strSecurityUsers.Append(oUser.ToString());
                        }

                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@ResourceGroupID", SqlDbType.Int);
                        oCmd.Parameters["@ResourceGroupID"].Value = Convert.ToInt32(oGroup.ResourceGroupID);
                        oCmd.Parameters.Add("@GroupName", SqlDbType.VarChar);
                        oCmd.Parameters["@GroupName"].Value = oGroup.GroupName;
                        oCmd.Parameters.Add("@OperationHoursStart", SqlDbType.SmallDateTime);
                        oCmd.Parameters["@OperationHoursStart"].Value = oGroup.OperationHoursStart;
                        oCmd.Parameters.Add("@OperationHoursEnd", SqlDbType.SmallDateTime);
                        oCmd.Parameters["@OperationHoursEnd"].Value = oGroup.OperationHoursEnd;
                        oCmd.Parameters.Add("@MinApptDuration", SqlDbType.Int);
                        oCmd.Parameters["@MinApptDuration"].Value = oGroup.MinApptDuration;
                        oCmd.Parameters.Add("@MaxApptDuration", SqlDbType.Int);
                        oCmd.Parameters["@MaxApptDuration"].Value = oGroup.MaxApptDuration;
                        oCmd.Parameters.Add("@TimeSlotSize", SqlDbType.Int);
                        oCmd.Parameters["@TimeSlotSize"].Value = oGroup.TimeSlotSize;
                        oCmd.Parameters.Add("@SkillLevel", SqlDbType.Int);
                        oCmd.Parameters["@SkillLevel"].Value = oGroup.SkillLevel;
                        // Empty member or security lists leave their parameters out entirely
                        // rather than sending an empty string.
                        if (strUserIDs.Length > 0)
                        {
                            oCmd.Parameters.Add("@UserIDs", SqlDbType.VarChar);
                            oCmd.Parameters["@UserIDs"].Value = strUserIDs.ToString();
                        }

                        if (strSecurityUsers.Length > 0)
                        {
                            oCmd.Parameters.Add("@SecurityUserIDs", SqlDbType.VarChar);
                            oCmd.Parameters["@SecurityUserIDs"].Value = strSecurityUsers.ToString();
                        }

                        oCmd.Parameters.AddWithValue("@LicenseID", licenseID);
                        // The id the procedure returns replaces oGroup.ResourceGroupID before the
                        // dates are saved, so the dates attach to that returned id and not to the
                        // id passed in.
                        oGroup.ResourceGroupID = Convert.ToInt32(oCmd.ExecuteScalar().ToString());

                        // Runs inside this transaction. The private overload returns at once when
                        // the date list is empty, so no date statement is sent in that case.
                        this.SaveUnavailableDatesForResourceGroup(oGroup.ResourceGroupID, oGroup.UnavailableDates, conn, trans);
                    }
                }
                );
        }

        /// <summary>
        /// Only the group's id is passed. Whatever else is removed along with the group is left to
        /// the DeleteResourceGroup procedure.
        /// </summary>
        public void DeleteResourceGroup(ResourceGroup oGroup)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("DeleteResourceGroup", conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@ResourceGroupID", SqlDbType.Int);
                        oCmd.Parameters["@ResourceGroupID"].Value = Convert.ToInt32(oGroup.ResourceGroupID);
                        oCmd.ExecuteNonQuery();
                    }
                }
                );
        }

        #endregion

        public void DeleteAppointment(string AppointmentID)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("DeleteAppointment", conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@AppointmentID", SqlDbType.Int);
                        // Convert.ToInt32 turns a null id into 0 and throws FormatException for
                        // text that is not an integer, before any statement runs.
                        oCmd.Parameters["@AppointmentID"].Value = Convert.ToInt32(AppointmentID);
                        oCmd.ExecuteNonQuery();
                    }
                }
                );
        }

        /// <summary>
        /// Returns true when the procedure's scalar result is a number above zero.
        /// </summary>
        public bool CheckUserAccessToResourceSchedules(Guid UserID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "CheckUserAccessToResourceSchedules";
                    bool returnValue = false;

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@UserID"].Value = UserID;
                        // Convert.ToInt32 maps a null result (no rows) to 0, so that case returns
                        // false. A DBNull result makes the conversion throw.
                        returnValue = Convert.ToInt32(oCmd.ExecuteScalar()) > 0;
                    }

                    return returnValue;
                }
                );
        }

        /// <summary>
        /// Turns per-day booking percentages for a group and date range into one-day DateStyle
        /// entries for the calendar, coloured by how full each day is.
        /// </summary>
        public List<DateStyle> GetAvailableSchedulePercentages(DateTime dtStart, DateTime dtEnd, int iResourceGroupID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetAvailableSchedulePercentages";
                    DateStyle oStyle = null;
                    List<DateStyle> styleList = new List<DateStyle>();
                    decimal decPercent = new decimal();
                    DateTime dtDate = new DateTime();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@StartDate", SqlDbType.SmallDateTime);
                        oCmd.Parameters["@StartDate"].Value = dtStart;
                        oCmd.Parameters.Add("@EndDate", SqlDbType.SmallDateTime);
                        oCmd.Parameters["@EndDate"].Value = dtEnd;
                        oCmd.Parameters.Add("@ResourceGroupID", SqlDbType.Int);
                        oCmd.Parameters["@ResourceGroupID"].Value = iResourceGroupID;
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                // Percentage is unboxed as decimal and Date as DateTime with no
                                // DBNull check, so every row must carry both, with those exact
                                // types.
                                decPercent = (decimal)oReader["Percentage"];
                                dtDate = (DateTime)oReader["Date"];
                                // Up to 50 is green, above 50 up to 75 is yellow, above 75 is red.
                                // For example, 50 is green, 60 is yellow and 80 is red.
                                if (decPercent <= 50)
                                {
                                    oStyle = AppointmentStyle.GreenDate();
                                }
                                else if (decPercent <= 75)
                                {
                                    oStyle = AppointmentStyle.YellowDate();
                                }
                                else
                                {
                                    oStyle = AppointmentStyle.RedDate();
                                }

                                // From and To are the same date, so each style covers exactly the
                                // one day the row describes.
                                oStyle.From = dtDate;
                                oStyle.To = dtDate;

                                styleList.Add(oStyle);
                            }
                        }
                    }

                    return styleList;
                }
                );
        }

        /// <summary>
        /// Fills a DataTable with the group's schedule details for one date. The columns are
        /// whatever the procedure returns.
        /// </summary>
        public DataTable GetScheduleInfoForGroupByDate(DateTime dtDate, int iResourceGroupID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetScheduleInfoForGroupByDate";
                    DataTable dtScheduleInfo = new DataTable();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@Date", SqlDbType.SmallDateTime);
                        oCmd.Parameters["@Date"].Value = dtDate;
                        oCmd.Parameters.Add("@ResourceGroupID", SqlDbType.Int);
                        oCmd.Parameters["@ResourceGroupID"].Value = iResourceGroupID;

                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                        oAdapter.Fill(dtScheduleInfo);
                    }

                    return dtScheduleInfo;
                }
                );
        }

        #region Cancellation Reasons

        /// <summary>
        /// Returns the cancellation reasons for a license in a table named "Reasons".
        /// </summary>
        public DataTable GetAppointmentCancellationReasons(int licenseID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetAppointmentCancellationReasons";
                    DataTable dtReasons = new DataTable("Reasons");

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.Parameters.AddWithValue("@LicenseID", licenseID);
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;

                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                        oAdapter.Fill(dtReasons);
                    }

                    return dtReasons;
                }
                );
        }

        public void SaveAppointmentCancellationReasons(DataTable reasons)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("GetAppointmentCancellationReasons", conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@ReturnData", SqlDbType.Bit);
                        oCmd.Parameters["@ReturnData"].Value = false;

                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                        SqlCommandBuilder oBuilder = new SqlCommandBuilder(oAdapter);

                        oAdapter.Update(reasons);
                    }
                }
                );
        }

        /// <summary>
        /// Merges a user's own unavailable dates with the dates of every resource group the user
        /// belongs to, dropping duplicates.
        /// </summary>
        public List<DateTime> GetUnavailableDatesForUser(Guid userID, bool recentOnly)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetUnavailableDatesForUser";
                    List<DateTime> returnList = new List<DateTime>();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@UserID"].Value = userID;
                        oCmd.Parameters.Add("@RecentOnly", SqlDbType.Bit);
                        oCmd.Parameters["@RecentOnly"].Value = recentOnly;

                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                if (oReader["DateOut"] != DBNull.Value)
                                {
                                    returnList.Add(Convert.ToDateTime(oReader["DateOut"]));
                                }
                            }
                        }

                        List<DateTime> listTemp;

                        // A second ExecuteWithRetry call for the group dates, made after the first
                        // reader is closed and before this lambda returns.
                        listTemp = GetUnavailableDatesForUserBasedOnResourceGroup(userID, recentOnly);

                        // Sorting happens only when group dates exist. For example, own dates {day
                        // 5, day 2} with group dates {day 2, day 7} become {day 2, day 5, day 7}.
                        // With no group dates the own dates keep the procedure's order.
                        if (listTemp.Count > 0)
                        {
                            foreach (DateTime temp in listTemp)
                            {
                                // List.Contains compares whole DateTime values, so a group date
                                // differing from an own date only by time of day is added as a
                                // second entry.
                                if (!returnList.Contains(temp))
                                {
                                    returnList.Add(temp);
                                }
                            }

                            returnList.Sort();
                        }
                    }

                    return returnList;
                }
                );
        }

        /// <summary>
        /// Runs inline SQL for the DateOut values of all groups the user belongs to, with DISTINCT
        /// and ORDER BY, so the list comes back unique and ascending.
        /// </summary>
        private List<DateTime> GetUnavailableDatesForUserBasedOnResourceGroup(Guid userID, bool recentOnly)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "";

                    List<DateTime> dateTimes = new List<DateTime>();

                    // The command is created with empty text. The real statement is chosen below
                    // and set through CommandText before it runs.
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        // recentOnly limits the dates to a window of 30 days either side of
                        // GETDATE(). Both comparisons are strict, so dates exactly on a window
                        // edge are left out.
                        if (recentOnly == true)
                        {
                            strSQL = @"SELECT DISTINCT DateOut
                            FROM ResourceGroupUnavailableDates WHERE ResourceGroupID IN (SELECT ResourceGroupID FROM ResourceGroupToUsers WHERE UserID=@UserID )
                            AND DateOut > CONVERT(DATETIME,CONVERT(VARCHAR,DATEADD(day,-30, GETDATE()),101)) AND DateOut < CONVERT(DATETIME,CONVERT(VARCHAR,DATEADD(day,30, GETDATE()),101)) 
                            ORDER BY DateOut";
                        }
                        else
                        {
                            strSQL = @"SELECT DISTINCT DateOut
                            FROM ResourceGroupUnavailableDates WHERE ResourceGroupID IN (SELECT ResourceGroupID FROM ResourceGroupToUsers WHERE UserID=@UserID )
                            ORDER BY DateOut";
                        }

                        oCmd.CommandText = strSQL;
                        oCmd.CommandType = CommandType.Text;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@UserID"].Value = userID;

                        // The reader is read straight through. Its rows come from the DISTINCT
                        // query, so no duplicate check is needed here.
                        SqlDataReader oReader = oCmd.ExecuteReader();

                        while (oReader.Read())
                        {
                            if (oReader["DateOut"] != DBNull.Value)
                            {
                                dateTimes.Add(Convert.ToDateTime(oReader["DateOut"]));
                            }
                        }
                    }

                    return dateTimes;
                }
                );
        }

        #endregion

        /// <summary>
        /// Sends the user's full date list through a temporary table and lets the
        /// SaveUnavailableDatesForUser procedure apply it. Unlike the group version there is no
        /// early return, so an empty list still runs the procedure, against an empty table.
        /// </summary>
        public void SaveUnavailableDatesForUser(Guid userID, List<DateTime> modifiedDateTimes)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    // #DateTimes is created in the same batch as the EXEC. A temp table made in a
                    // session is visible to procedures that session calls, so this is how the
                    // dates reach the procedure.
                    string strSQL = @"CREATE TABLE #DateTimes (ID INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Date SMALLDATETIME NOT NULL) 
 ";

                    foreach (DateTime date in modifiedDateTimes)
                    {
                        // Only the date part is sent, written with the invariant culture, so the
                        // text does not depend on the machine's regional settings. Each date gets
                        // its own INSERT line.
                        strSQL += "INSERT INTO #DateTimes (Date) VALUES (CONVERT(DATETIME, '" + date.Date.ToString(System.Globalization.CultureInfo.InvariantCulture) + "', 101)) \r\n";
                    }

                    // The user id is written into the statement as a quoted GUID string and passed
                    // to the procedure as its only argument.
                    strSQL += "EXEC SaveUnavailableDatesForUser '" + userID.ToString() + "' \r\n";
                    // The temp table is dropped at the end of the batch, so the session holds no
                    // leftover #DateTimes once this command has run.
                    strSQL += "DROP TABLE #DateTimes ";

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
                    {
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.ExecuteNonQuery();
                    }
                }
                );
        }

        /// <summary>
        /// Public entry point that opens a retry transaction and delegates to the private overload,
        /// which SaveResourceGroup also uses inside its own transaction.
        /// </summary>
        public void SaveUnavailableDatesForResourceGroup(int resourceGroupID, List<DateTime> modifiedDateTimes)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    this.SaveUnavailableDatesForResourceGroup(resourceGroupID, modifiedDateTimes, conn, trans);
                }
                );
        }

        /// <summary>
        /// Builds the same temp-table batch as the user version for one group and runs it on the
        /// caller's connection and transaction.
        /// </summary>
        private void SaveUnavailableDatesForResourceGroup(int resourceGroupID, List<DateTime> modifiedDateTimes, SqlConnection conn, SqlTransaction trans)
        {
            // An empty list sends nothing at all, so the group's existing dates stay as they are.
            // Clearing every date therefore cannot be done through this path.
            if (modifiedDateTimes.Count == 0)
            {
                return;
            }

            string strSQL = "CREATE TABLE #DateTimes (ID INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Date SMALLDATETIME NOT NULL) \r\n";

            foreach (DateTime date in modifiedDateTimes)
            {
                strSQL += "INSERT INTO #DateTimes (Date) VALUES (CONVERT(DATETIME, '" + date.Date.ToString(System.Globalization.CultureInfo.InvariantCulture) + "', 101)) \r\n";
            }

            strSQL += "EXEC SaveUnavailableDatesForResourceGroup '" + resourceGroupID.ToString() + "' \r\n";
            strSQL += "DROP TABLE #DateTimes ";

            using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
            {
                oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                oCmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Sends candidate dates for a user through the #DateTimes temp table and returns the dates
        /// the CheckUserAvailability procedure reports as conflicts.
        /// </summary>
        public List<DateTime> CheckUserAvailability(Guid userID, List<DateTime> dateTimes)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = @"CREATE TABLE #DateTimes (ID INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Date SMALLDATETIME NOT NULL) 
 ";

                    List<DateTime> returnList = new List<DateTime>();

                    foreach (DateTime date in dateTimes)
                    {
                        // As when saving, only the date part of each candidate is sent, so two
                        // times on the same day become two rows with the same date.
                        strSQL += "INSERT INTO #DateTimes (Date) VALUES (CONVERT(DATETIME, '" + date.Date.ToString(System.Globalization.CultureInfo.InvariantCulture) + "', 101)) \r\n";
                    }

                    strSQL += "EXEC CheckUserAvailability '" + userID.ToString() + "' \r\n";
                    strSQL += "DROP TABLE #DateTimes ";

                    // Read-only, so the connection-only overload is used and no transaction is
                    // attached to the command.
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                // Only non-null ConflictedDate values are returned. An empty list
                                // means the procedure reported no conflicts.
                                if (oReader["ConflictedDate"] != DBNull.Value)
                                {
                                    returnList.Add(Convert.ToDateTime(oReader["ConflictedDate"]));
                                }
                            }
                        }
                    }

                    return returnList;
                }
            );
        }

        /// <summary>
        /// Queues one email row for a line item through AddToEmailQueue. The body and calendar text
        /// are sent as Text parameters.
        /// </summary>
        public void AddToEmailQueue(Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("AddToEmailQueue", conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@LineItemID"].Value = lineItemID;
                        oCmd.Parameters.Add("@MessageFrom", SqlDbType.VarChar);
                        oCmd.Parameters["@MessageFrom"].Value = fromAddress;
                        oCmd.Parameters.Add("@Message", SqlDbType.Text);
                        oCmd.Parameters["@Message"].Value = body;
                        oCmd.Parameters.Add("@MessageSubject", SqlDbType.VarChar);
                        oCmd.Parameters["@MessageSubject"].Value = subject;
                        oCmd.Parameters.Add("@MessageTo", SqlDbType.VarChar);
                        oCmd.Parameters["@MessageTo"].Value = toAddresses;
                        // An empty or null calendar text leaves @ICalendar out, so the message is
                        // queued without a calendar part.
                        if (!string.IsNullOrEmpty(calendarText))
                        {
                            oCmd.Parameters.Add("@ICalendar", SqlDbType.Text);
                            oCmd.Parameters["@ICalendar"].Value = calendarText;
                        }

                        oCmd.ExecuteNonQuery();
                    }
                }
            );
        }

        /// <summary>
        /// Stores the user's contact type as a TinyInt, so the enum's underlying value must fit in
        /// a byte.
        /// </summary>
        public void SaveUserContactType(Guid userID, ContactType type)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("SaveUserResourceSchedulingContactType", conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@UserID"].Value = userID;
                        oCmd.Parameters.Add("@ContactType", SqlDbType.TinyInt);
                        oCmd.Parameters["@ContactType"].Value = (byte)type;

                        oCmd.ExecuteNonQuery();
                    }
                }
            );
        }

        /// <summary>
        /// Returns a group's unavailable dates from its procedure, limited to recent ones when
        /// recentOnly is true. NULL DateOut rows are skipped.
        /// </summary>
        public List<DateTime> GetUnavailableDatesForResourceGroup(int resourceGroupID, bool recentOnly)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) => 
                {
                    string strSQL = "GetUnavailableDatesForResourceGroup";
                    List<DateTime> returnList = new List<DateTime>();
                    
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@ResourceGroupID", SqlDbType.Int);
                        oCmd.Parameters["@ResourceGroupID"].Value = resourceGroupID;
                        oCmd.Parameters.Add("@RecentOnly", SqlDbType.Bit);
                        oCmd.Parameters["@RecentOnly"].Value = recentOnly;

                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                if (oReader["DateOut"] != DBNull.Value)
                                {
                                    returnList.Add(Convert.ToDateTime(oReader["DateOut"]));
                                }
                            }
                        }
                    }

                    return returnList;
                }
            );
        }

        /// <summary>
        /// Loads quote and line-item details for a saved, non-ad-hoc appointment. The procedure
        /// must return the quote row in the first table and line items in the second.
        /// </summary>
        public ServiceInformation GetServiceInfoForAppointment(AppointmentObject Appointment, Int32 userContext)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) => 
                {
                    string strSQL = "GetCompleteServiceInfoForQuote";

                    int appointmentID = 0;

                    ServiceInformation ServiceInfo = new ServiceInformation();

                    // Ad hoc appointments and ids that are not integers (for example an empty or
                    // GUID-like Id) return an empty ServiceInformation without any database call.
                    if ((Appointment.Type == AppointmentType.AdHoc) || !int.TryParse(Appointment.Id, out appointmentID))
                    {
                        return ServiceInfo;
                    }

                    DataSet dsServiceData = new DataSet();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@AppointmentID", SqlDbType.Int);
                        oCmd.Parameters["@AppointmentID"].Value = appointmentID;
                        oCmd.Parameters.Add("@UserContext", SqlDbType.TinyInt);
                        oCmd.Parameters["@UserContext"].Value = userContext;
                        oCmd.Parameters.Add("@IncludeReturns", SqlDbType.Bit);
                        oCmd.Parameters["@IncludeReturns"].Value = m_oConfig.ReturnsAvailable;
                        oCmd.Parameters.AddWithValue("@IncludeQuoteNotes", SqlDbType.Bit);

                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(dsServiceData);
                        }

                        // Details are filled only when at least two tables came back and the first
                        // has a row. Otherwise the empty ServiceInformation made above is
                        // returned.
                        if (dsServiceData.Tables.Count > 1 && dsServiceData.Tables[0].Rows.Count > 0)
                        {
                            // Only the first row of the first table is used, so extra quote rows
                            // are ignored.
                            ServiceInfo = FillServiceInfo(dsServiceData.Tables[0].Rows[0]);

                            List<Guid> lineItemIDs = new List<Guid>();

                            foreach (DataRow LineItemRow in dsServiceData.Tables[1].Rows)
                            {
                                Guid lineItemID;

                                // The first column must hold the line item id. Rows whose id is
                                // not a GUID, or whose id was already seen, are skipped. For
                                // example, ids A, A, B give two line items, A and B.
                                if (Guid.TryParse(LineItemRow.ItemArray[0].ToString(), out lineItemID) && lineItemIDs.IndexOf(lineItemID) == -1)
                                {
                                    lineItemIDs.Add(lineItemID);
                                    ServiceInfo.Quote.LineItems.Add(FillLineItemInfo(LineItemRow));
                                }
                            }
                        }
                    }

                    return ServiceInfo;
                }
                );
        }

        /// <summary>
        /// Loads a quote's details and all its line items through SearchServiceForQuote. Which
        /// optional data comes back depends on configuration flags.
        /// </summary>
        public ServiceInformation GetServiceInfoForQuote(Guid QuoteID, Int32 userContext)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "SearchServiceForQuote";
                    ServiceInformation ServiceInfo = new ServiceInformation();
                    DataSet dsServiceData = new DataSet();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@QuoteID"].Value = QuoteID;
                        oCmd.Parameters.Add("@IncludeLineItems", SqlDbType.Bit);
                        oCmd.Parameters["@IncludeLineItems"].Value = true;
                        oCmd.Parameters.Add("@IncludeInstallationCharges", SqlDbType.Bit);
                        oCmd.Parameters["@IncludeInstallationCharges"].Value = m_oConfig.ShowInstallationCharges;
                        oCmd.Parameters.Add("@UserContext", SqlDbType.TinyInt);
                        oCmd.Parameters["@UserContext"].Value = userContext;
                        SqlParameter oParam = new SqlParameter("@IncludeReturns", SqlDbType.Bit);
                        oParam.Value = m_oConfig.ReturnsAvailable;
                        oCmd.Parameters.Add(oParam);
                        // Notes are requested when appointment quote-note fields are not None, or
                        // when any quote note config is visible at quote level. The null check
                        // lets an absent config list count as "none visible".
                        oCmd.Parameters.AddWithValue("@IncludeQuoteNotes", m_oConfig.QuoteNoteFieldsForAppointments != ResourceSchedulingAppointmentNoteFields.None || (m_oConfig.QuoteNoteConfigs != null && m_oConfig.QuoteNoteConfigs.Any(NoteConfig => NoteConfig.VisibleAtQuoteLevel)));
                        // The line-note setting is cast to uint and compared with zero, so any set
                        // value asks for line notes.
                        oCmd.Parameters.AddWithValue("@IncludeLineNotes", ((uint)m_oConfig.LineNoteFieldsForAppointments) != 0);

                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(dsServiceData);
                        }

                        if (dsServiceData.Tables.Count > 1 && dsServiceData.Tables[0].Rows.Count > 0)
                        {
                            ServiceInfo = FillServiceInfo(dsServiceData.Tables[0].Rows[0]);

                            // Unlike the appointment lookup, no duplicate check is made here, so
                            // every row of the second table becomes a line item.
                            foreach (DataRow LineItemRow in dsServiceData.Tables[1].Rows)
                            {
                                ServiceInfo.Quote.LineItems.Add(FillLineItemInfo(LineItemRow));
                            }
                        }
                    }

                    return ServiceInfo;
                }
                );
        }

        /// <summary>
        /// Builds and runs an ad hoc search over quote scheduling data. SELECT, FROM and WHERE text
        /// are kept in three builders so filters can add joins or conditions in any order, and
        /// every user value is bound as a parameter.
        /// </summary>
        public DataTable GetServiceQuoteSearchResults(AppointmentSearchFilter searchParameters)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "";

                    DataTable dtSearchResults = null;

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        // Purchased parts and quote-note columns are added to this builder only
                        // when configured, so the result's column set varies with configuration.
                        StringBuilder strSelect = new StringBuilder();
                        // ShipDate falls back from the line-level value to the quote-level one
                        // when the line has none.
                        strSelect.AppendLine("SELECT ISNULL(LD.ShipDate, RD.ShipDate) AS ShipDate, RD.QuoteID, RD.QuoteStatus, ");
                        strSelect.AppendLine("RD.QuoteNumber, RD.RushTiny, RD.ShippingName, RD.ShippingPhone, RD.ShippingFax, RD.ShippingCustom3 ");
                        strSelect.AppendLine(",RD.ShippingAddress1, RD.ShippingAddress2, RD.ShippingAddress3, RD.ShippingCity, RD.ShippingState, RD.DateRequested, ");
                        strSelect.AppendLine("RD.ShippingZip, RD.ClientName, RD.ClientIntegrationID, RD.ShippingBranch, RD.ShippingZone, ");
                        if(m_oConfig.ShowPurchasedPartsColumn)
                            strSelect.AppendLine("RD.HasPurchasedParts, ");
                        strSelect.AppendLine("LD.ServiceType, LD.AppointmentDate, LD.UserName, LD.Quantity, LD.MaxCrew, LD.MaxSkill, ");
                        strSelect.AppendLine("LD.TouchTime, LD.ScheduledTime, LD.CompletedTime, LD.CompletedTouchTime, LD.TimeRemaining, ");
						strSelect.AppendLine("LD.HasCancelled, LD.UnscheduledHeldItems, LD.NeedsConfirmation, LD.HasActiveAppointment, CASE WHEN LD.Weight = 0 THEN NULL ELSE LD.Weight END AS Weight, ");
						// AppendLine ends each piece with a newline, which keeps the subquery's
						// clauses apart where the literals themselves end without a space.
						strSelect.AppendLine("(SELECT MIN(LineItems.ManufacturingStatus) FROM Quotes INNER JOIN LineItemMaster ON Quotes.QuoteID = LineItemMaster.QuoteID INNER JOIN LineItems ON LineItemMaster.LineItemMasterID = LineItems.LineItemMasterID");
						strSelect.AppendLine("WHERE Quotes.QuoteID = RD.QuoteID AND ISNULL(LineItemMaster.CanceledTiny, 0) = 0 AND ISNULL(LineItems.CanceledTiny, 0) = 0 AND ISNULL(LineItemMaster.Deleted, 0) = 0 AND ISNULL(LineItems.Deleted, 0) = 0");
						strSelect.AppendLine(") AS ManufacturingStatus");

                        StringBuilder strFrom = new StringBuilder();
                        strFrom.AppendLine("FROM dbo.ResourceSchedulingData RD ");
                        strFrom.AppendLine("INNER JOIN dbo.ResourceSchedulingLineData LD ON LD.ResourceSchedulingDataID = RD.ResourceSchedulingDataID ");


                        // WHERE 1=1 matches every row and lets each filter below start with AND,
                        // whichever filters end up used.
                        StringBuilder strWhere = new StringBuilder();
                        strWhere.AppendLine("WHERE 1=1 ");

                        if (searchParameters.ClientName != null && searchParameters.ClientName != string.Empty)
                        {
                            strWhere.AppendLine("AND RD.ClientName = @ClientName ");
                            oCmd.Parameters.AddWithValue("@ClientName", searchParameters.ClientName);
                        }

                        if (searchParameters.ClientIntegration != null && searchParameters.ClientIntegration != string.Empty)
                        {
                            strWhere.AppendLine("AND RD.ClientIntegrationID = @ClientIntegrationID ");
                            oCmd.Parameters.AddWithValue("@ClientIntegrationID", searchParameters.ClientIntegration);
                        }

                        // Without a chosen type the query still filters, on the fixed value -1, so
                        // the type condition is present in every search.
                        if (searchParameters.AppointmentType != null)
                        {
                            strWhere.AppendLine("AND LD.FilterServiceType = @ServiceType ");
                            oCmd.Parameters.AddWithValue("@ServiceType", searchParameters.AppointmentType.Value);
                        }
                        else
                        {
                            strWhere.AppendLine("AND LD.FilterServiceType = -1 ");
                        }

                        // Each status choice maps to one condition on scheduled and completed time
                        // or the confirmation flag. For example, HasOnlyCompletedAppointments
                        // needs CompletedTime above 0 with ScheduledTime at 0. A status with no
                        // branch adds nothing.
                        if (searchParameters.QuoteApptStatus != null)
                        {
                            if (searchParameters.QuoteApptStatus.Value == ResourceSchedulingClassLibrary.AppointmentSearchFilter.QuoteAppointmentStatus.HasAnyCompletedAppointments)
                            {

                                strWhere.AppendLine("AND LD.CompletedTime > 0 ");
                            }
                            else if (searchParameters.QuoteApptStatus.Value == ResourceSchedulingClassLibrary.AppointmentSearchFilter.QuoteAppointmentStatus.HasAppointmentsRemaining)
                            {
                                strWhere.AppendLine("AND (LD.CompletedTime = 0 OR LD.ScheduledTime > 0) ");
                            }
                            else if (searchParameters.QuoteApptStatus.Value == ResourceSchedulingClassLibrary.AppointmentSearchFilter.QuoteAppointmentStatus.HasNoCompletedAppointments)
                            {
                                strWhere.AppendLine("AND LD.CompletedTime = 0 ");
                            }
                            else if (searchParameters.QuoteApptStatus.Value == ResourceSchedulingClassLibrary.AppointmentSearchFilter.QuoteAppointmentStatus.HasOnlyCompletedAppointments)
                            {
                                strWhere.AppendLine("AND LD.CompletedTime > 0 AND LD.ScheduledTime = 0 ");
                            }
                            else if (searchParameters.QuoteApptStatus.Value == ResourceSchedulingClassLibrary.AppointmentSearchFilter.QuoteAppointmentStatus.HasUnscheduledAppointments)
                            {
                                // Also matches lines that still have unscheduled held items, even
                                // when time is already scheduled or completed.
                                strWhere.AppendLine("AND ((LD.ScheduledTime + LD.CompletedTime <= 0) OR UnscheduledHeldItems > 0) ");
                            }
                            else if (searchParameters.QuoteApptStatus.Value == ResourceSchedulingClassLibrary.AppointmentSearchFilter.QuoteAppointmentStatus.NoAppointmentsScheduled)
                            {
                                strWhere.AppendLine("AND ScheduledTime = 0 AND CompletedTime = 0 ");
                            }
                            else if (searchParameters.QuoteApptStatus.Value == ResourceSchedulingClassLibrary.AppointmentSearchFilter.QuoteAppointmentStatus.UnconfirmedAppointments)
                            {
                                strWhere.AppendLine("AND LD.NeedsConfirmation = 1 ");
                            }
                        }

                        // The lower ship bound is moved one day earlier. For example, ShipFrom at
                        // midnight on day 10 keeps lines shipping from midnight on day 9. The
                        // condition uses LD.ShipDate, so lines with only a quote-level ship date
                        // do not pass it.
                        if (searchParameters.ShipFrom != null)
                        {
                            strWhere.AppendLine("AND LD.ShipDate >= DATEADD(DAY,-1,@ShipFrom)");
                            oCmd.Parameters.AddWithValue("@ShipFrom", searchParameters.ShipFrom.Value);
                        }

                        if (searchParameters.ShipTo != null)
                        {
                            strWhere.AppendLine("AND LD.ShipDate <= @ShipTo");
                            oCmd.Parameters.AddWithValue("@ShipTo", searchParameters.ShipTo.Value);
                        }

                        // Restricting to a user's clients needs a join, so it goes into the FROM
                        // builder. Those lines are still placed before WHERE because the three
                        // builders are joined only at the end.
                        if (searchParameters.UserID != null)
                        {
                            strFrom.AppendLine("INNER JOIN dbo.UsersToClients UC ON UC.ClientID = RD.ClientID AND UC.UserID = @UserID ");
                            oCmd.Parameters.AddWithValue("@UserID", searchParameters.UserID.Value);
                        }

                        // Without a chosen context, only lines with a positive UserContext are
                        // returned.
                        if (searchParameters.UserContext != null)
                        {
                            strWhere.AppendLine("AND LD.UserContext = @UserContext");
                            oCmd.Parameters.AddWithValue("@UserContext", searchParameters.UserContext.Value);
                        }
                        else
                        {
                            strWhere.AppendLine("AND LD.UserContext > 0");
                        }

                        if (searchParameters.AppointmentFrom != null)
                        {
                            strWhere.AppendLine("AND LD.AppointmentDate >= @AppointmentFrom");
                            oCmd.Parameters.AddWithValue("@AppointmentFrom", searchParameters.AppointmentFrom.Value);
                        }
                        // For example, AppointmentTo at midnight on day 10 keeps appointments
                        // before midnight on day 11, which includes all of day 10.
                        if (searchParameters.AppointmentTo != null)
                        {
                            //need to add 1 day because it will be rounded down by proc.
                            strWhere.AppendLine("AND LD.AppointmentDate < DATEADD(DAY,1,@AppointmentTo)");
                            oCmd.Parameters.AddWithValue("@AppointmentTo", searchParameters.AppointmentTo.Value);
                        }

                        // Guid.Empty stands for "no branch" and "no zone" filter.
                        if (searchParameters.ShippingBranchID != Guid.Empty)
                        {
                            strWhere.AppendLine("AND RD.ShippingBranchID = @ShippingBranchID ");
                            oCmd.Parameters.AddWithValue("@ShippingBranchID", searchParameters.ShippingBranchID);
                        }

                        if (searchParameters.ShippingZoneID != Guid.Empty)
                        {
                            strWhere.AppendLine("AND RD.ShippingZoneID = @ShippingZoneID ");
                            oCmd.Parameters.AddWithValue("@ShippingZoneID", searchParameters.ShippingZoneID);
                        }

                        // The quote number is bound as a LIKE pattern produced by
                        // SQLHelper.MakeSQLStatementForWildCardSearch.
                        if (!string.IsNullOrEmpty(searchParameters.QuoteNumber))
                        {
                            strWhere.AppendLine("AND RD.QuoteNumber LIKE @QuoteNumber ");
                            oCmd.Parameters.AddWithValue("@QuoteNumber", SQLHelper.MakeSQLStatementForWildCardSearch(searchParameters.QuoteNumber));
                        }

                        // Touch-time filters become one EXISTS subquery over the quote's line-item
                        // touch times, added only when at least one of the four ids is set. Each
                        // id that is set adds its own condition inside it.
                        if (searchParameters.TouchTimeComponentID != null
                        || searchParameters.TouchTimeProblemID != null
                        || searchParameters.TouchTimeRateTypeID != null
                        || searchParameters.TouchTimeServiceID != null)
                        {
                            StringBuilder strBuild = new StringBuilder();

                            strBuild.AppendLine("AND EXISTS(SELECT 1 FROM dbo.LineItemTouchTimes LITT INNER JOIN dbo.LineItems LI ON LI.LineItemID = LITT.LineItemID ");
                            strBuild.AppendLine("INNER JOIN dbo.LineItemMaster LIM ON LIM.LineItemMasterID = LI.LineItemMasterID ");
                            strBuild.AppendLine("WHERE LIM.QuoteID = RD.QuoteID ");

                            if (searchParameters.TouchTimeComponentID != null)
                            {
                                strBuild.AppendLine("AND LITT.TouchTimeComponentID = @TouchTimeComponentID ");
                                oCmd.Parameters.AddWithValue("@TouchTimeComponentID", searchParameters.TouchTimeComponentID);
                            }
                            if (searchParameters.TouchTimeProblemID != null)
                            {
                                strBuild.AppendLine("AND LITT.TouchTimeProblemID = @TouchTimeProblemID ");
                                oCmd.Parameters.AddWithValue("@TouchTimeProblemID", searchParameters.TouchTimeProblemID);
                            }
                            if (searchParameters.TouchTimeServiceID != null)
                            {
                                strBuild.AppendLine("AND LITT.TouchTimeServiceID = @TouchTimeServiceID ");
                                oCmd.Parameters.AddWithValue("@TouchTimeServiceID", searchParameters.TouchTimeServiceID);
                            }
                            if (searchParameters.TouchTimeRateTypeID != null)
                            {
                                strBuild.AppendLine("AND LITT.Type = @TouchTimeRateTypeID ");
                                oCmd.Parameters.AddWithValue("@TouchTimeRateTypeID", searchParameters.TouchTimeRateTypeID);
                            }

                            // Closes the EXISTS subquery before it joins the WHERE text.
                            strBuild.Append(")");
                            strWhere.Append(strBuild);
                        }

                        // Each configured quote-note search column is added as the placeholder
                        // '...', aliased QuoteNote1 to QuoteNote6, so the grid gets the column
                        // without loading note text. Other search columns add nothing here.
                        if ((this.m_oConfig != null) && (this.m_oConfig.ViewSetupSettings != null))
                        {
                            foreach (ResourceSchedulingViewSetup setup in this.m_oConfig.ViewSetupSettings)
                            {
                                ResourceSchedulingSearchColumn searchColumn = (ResourceSchedulingSearchColumn)setup.SearchColumn.Value;
                                if (searchColumn == ResourceSchedulingSearchColumn.QuoteNote1)
                                {
                                    strSelect.AppendLine(",'...' AS QuoteNote1 ");
                                }
                                else if (searchColumn == ResourceSchedulingSearchColumn.QuoteNote2)
                                {
                                    strSelect.AppendLine(",'...' AS QuoteNote2 ");
                                }
                                else if (searchColumn == ResourceSchedulingSearchColumn.QuoteNote3)
                                {
                                    strSelect.AppendLine(",'...' AS QuoteNote3 ");
                                }
                                else if (searchColumn == ResourceSchedulingSearchColumn.QuoteNote4)
                                {
                                    strSelect.AppendLine(",'...' AS QuoteNote4 ");
                                }
                                else if (searchColumn == ResourceSchedulingSearchColumn.QuoteNote5)
                                {
                                    strSelect.AppendLine(",'...' AS QuoteNote5 ");
                                }
                                else if (searchColumn == ResourceSchedulingSearchColumn.QuoteNote6)
                                {
                                    strSelect.AppendLine(",'...' AS QuoteNote6 ");
                                }
                            }
                        }

                        oCmd.CommandType = CommandType.Text;
                        // The three builders are joined in SELECT, FROM, WHERE order only now,
                        // which is why filters above could still add joins and select columns
                        // after WHERE text began.
                        strSQL = strSelect.ToString() + strFrom.ToString() + strWhere.ToString();
                        oCmd.CommandText = strSQL;

                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;

                        dtSearchResults = new DataTable();

                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(dtSearchResults);
                        }
                    }

                    return dtSearchResults;
                }
                );
        }


        /// <summary>
        /// Maps one quote row into a new ServiceInformation and QuoteInformation. It is static and
        /// makes no database call, so the appointment, quote and task lookups all reuse it on rows
        /// from different procedures.
        /// </summary>
        public static ServiceInformation FillServiceInfo(DataRow oQuoteSearchRow)
        {
            ServiceInformation ServiceInfo = new ServiceInformation();

            ServiceInfo.Quote = new QuoteInformation();
            // QuoteID and the shipping, client, time and ship-date columns are read without a
            // column-existence check, so every caller's row must contain them, or the DataRow
            // indexer throws ArgumentException.
            if (oQuoteSearchRow["QuoteID"] != DBNull.Value)
            {
                ServiceInfo.Quote.QuoteID = (Guid)oQuoteSearchRow["QuoteID"];
            }
            if (oQuoteSearchRow["QuoteNumber"] != DBNull.Value)
            {
                ServiceInfo.Quote.QuoteNumber = (string)oQuoteSearchRow["QuoteNumber"];
            }
            // TaskID and the later Status, ManufacturingStatus, QuoteNotesComp and
            // CompletedTouchTime columns are optional. Each is read only when the table has it and
            // the value is not NULL.
            if (oQuoteSearchRow.Table.Columns.Contains("TaskID") && oQuoteSearchRow["TaskID"] != DBNull.Value) ServiceInfo.QuoteWFTaskID = Convert.ToInt32(oQuoteSearchRow["TaskID"]);
            if (oQuoteSearchRow["ShippingName"] != DBNull.Value)
            {
                ServiceInfo.Quote.ShipName = (string)oQuoteSearchRow["ShippingName"];
            }
            if (oQuoteSearchRow["ShippingAddress1"] != DBNull.Value)
            {
                ServiceInfo.Quote.ShipAddress1 = (string)oQuoteSearchRow["ShippingAddress1"];
            }
            if (oQuoteSearchRow["ShippingAddress2"] != DBNull.Value)
            {
                ServiceInfo.Quote.ShipAddress2 = (string)oQuoteSearchRow["ShippingAddress2"];
            }
            if (oQuoteSearchRow["ShippingAddress3"] != DBNull.Value)
            {
                ServiceInfo.Quote.ShipAddress3 = (string)oQuoteSearchRow["ShippingAddress3"];
            }
            if (oQuoteSearchRow["ShippingCity"] != DBNull.Value)
            {
                ServiceInfo.Quote.ShipCity = (string)oQuoteSearchRow["ShippingCity"];
            }
            if (oQuoteSearchRow["ShippingState"] != DBNull.Value)
            {
                ServiceInfo.Quote.ShipState = (string)oQuoteSearchRow["ShippingState"];
            }
            if (oQuoteSearchRow["ShippingPhone"] != DBNull.Value)
            {
                ServiceInfo.Quote.ShipPhone = (string)oQuoteSearchRow["ShippingPhone"];
            }
            if (oQuoteSearchRow["ShippingZip"] != DBNull.Value)
            {
                ServiceInfo.Quote.ShipZip = (string)oQuoteSearchRow["ShippingZip"];
            }
            if (oQuoteSearchRow["ServiceType"] != DBNull.Value)
            {
                // ServiceType is converted to int and cast to the enum, so any stored number
                // becomes an AppointmentType even without a named member.
                ServiceInfo.ServiceType = (AppointmentType)Convert.ToInt32(oQuoteSearchRow["ServiceType"]);
            }
            if (oQuoteSearchRow["ClientName"] != DBNull.Value)
            {
                ServiceInfo.ClientName = Convert.ToString(oQuoteSearchRow["ClientName"]);
            }
            if (oQuoteSearchRow["ClientIntegrationID"] != DBNull.Value)
            {
                ServiceInfo.ClientID = Convert.ToString(oQuoteSearchRow["ClientIntegrationID"]);
            }
            if (oQuoteSearchRow["TouchTime"] != DBNull.Value)
            {
                ServiceInfo.TouchTime = Convert.ToInt32(oQuoteSearchRow["TouchTime"]);
            }
            if (oQuoteSearchRow["MaxCrew"] != DBNull.Value)
            {
                ServiceInfo.MaxCrew = Convert.ToInt32(oQuoteSearchRow["MaxCrew"]);
            }
            if (oQuoteSearchRow["MaxSkill"] != DBNull.Value)
            {
                ServiceInfo.MaxSkill = Convert.ToInt32(oQuoteSearchRow["MaxSkill"]);
            }
            if (oQuoteSearchRow["ScheduledTime"] != DBNull.Value)
            {
                ServiceInfo.ScheduledTime = Convert.ToInt32(oQuoteSearchRow["ScheduledTime"]);
            }
            if (oQuoteSearchRow["CompletedTime"] != DBNull.Value)
            {
                ServiceInfo.CompletedTime = Convert.ToInt32(oQuoteSearchRow["CompletedTime"]);
            }
            if (oQuoteSearchRow["ShipDate"] != DBNull.Value)
            {
                ServiceInfo.ShipDate = Convert.ToDateTime(oQuoteSearchRow["ShipDate"]);
            }
            // Runs after ClientName has been read, so the quote copy gets that value. A NULL
            // ClientName leaves both at their defaults.
            ServiceInfo.Quote.ClientName = ServiceInfo.ClientName;

            if (oQuoteSearchRow.Table.Columns.Contains("Status") && oQuoteSearchRow["Status"] != DBNull.Value)
            {
                ServiceInfo.Quote.QuoteStatus = (ZALDETIA.CommonLibrary.Quotation.QuoteStatus)Convert.ToInt32(oQuoteSearchRow["Status"]);
            }
			
            if (oQuoteSearchRow.Table.Columns.Contains("ManufacturingStatus") && oQuoteSearchRow["ManufacturingStatus"] != DBNull.Value)
            {
                ServiceInfo.Quote.ManufacturingStatus = (ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus)Convert.ToInt32(oQuoteSearchRow["ManufacturingStatus"]);
            }
            if (oQuoteSearchRow.Table.Columns.Contains("QuoteNotesComp") && oQuoteSearchRow["QuoteNotesComp"] != DBNull.Value)
            {
                // Quote notes are stored compressed and unpacked with the shared Zip helper.
                ServiceInfo.Quote.QuoteNotes = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])oQuoteSearchRow["QuoteNotesComp"]);
            }
            if (oQuoteSearchRow.Table.Columns.Contains("CompletedTouchTime") && oQuoteSearchRow["CompletedTouchTime"] != DBNull.Value)
            {
                ServiceInfo.CompletedTouchTime = Convert.ToInt32(oQuoteSearchRow["CompletedTouchTime"]);
            }

            return ServiceInfo;
        }

        /// <summary>
        /// Returns one quote's search-result row through a procedure. Note and purchased-parts data
        /// are requested only when the configuration needs them.
        /// </summary>
        public DataTable GetResourceSchedulingSearchResultInfoForQuote(Guid quoteID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "dbo.GetResourceSchedulingSearchResultInfoForQuote";
                    DataTable dtResults = new DataTable("QuoteInfo");

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.AddWithValue("@QuoteID", quoteID);

                        if (m_oConfig.ViewSetupSettings != null)
                        {
                            // Notes are requested only when some view setup column is one of
                            // QuoteNote1 to QuoteNote6. Otherwise @IncludeNotes is left out and
                            // the procedure's default applies.
                            bool includeQuoteNotes = m_oConfig.ViewSetupSettings.Any(ViewSetupSetting => ViewSetupSetting.SearchColumn.Value == (int)ResourceSchedulingSearchColumn.QuoteNote1
                                                                                                         || ViewSetupSetting.SearchColumn.Value == (int)ResourceSchedulingSearchColumn.QuoteNote2
                                                                                                         || ViewSetupSetting.SearchColumn.Value == (int)ResourceSchedulingSearchColumn.QuoteNote3
                                                                                                         || ViewSetupSetting.SearchColumn.Value == (int)ResourceSchedulingSearchColumn.QuoteNote4
                                                                                                         || ViewSetupSetting.SearchColumn.Value == (int)ResourceSchedulingSearchColumn.QuoteNote5
                                                                                                         || ViewSetupSetting.SearchColumn.Value == (int)ResourceSchedulingSearchColumn.QuoteNote6);

                            if (includeQuoteNotes)
                            {
                                oCmd.Parameters.AddWithValue("@IncludeNotes", true);
                            }
                        }

                        // Purchased parts are requested when the column is switched on in
                        // configuration, or when any view setup column is HasPurchasedParts. In
                        // all other cases the parameter is omitted.
                        if (m_oConfig.ShowPurchasedPartsColumn)
                        {
                            oCmd.Parameters.AddWithValue("@IncludeHasPurchasedParts", true);
                        }
                        else
                        {
                            if (m_oConfig.ViewSetupSettings != null)
                            {
                                bool includePurchasedParts = m_oConfig.ViewSetupSettings.Any(ViewSetupSetting => ViewSetupSetting.SearchColumn.Value == (int)ResourceSchedulingSearchColumn.HasPurchasedParts);

                                if (includePurchasedParts)
                                {
                                    oCmd.Parameters.AddWithValue("@IncludeHasPurchasedParts", true);
                                }
                            }
                        }

                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                        oAdapter.Fill(dtResults);
                    }

                    return dtResults;
                });	
	}

        /// <summary>
        /// Reads a quote's line items from a table-valued function and maps each row with
        /// FillLineItemInfo. Notes are never requested here.
        /// </summary>
        public List<LineItemInformation> GetLineItemsForQuote(Guid QuoteID, int UserContext)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "SELECT * FROM ServiceModuleGetLineItemsForQuote(@QuoteID, @UserContext, @IncludeReturns, @IncludeInstallLines, @IncludeNotes)";
                    DataTable dtLineItems = new DataTable();
                    List<LineItemInformation> returnList = new List<LineItemInformation>();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@QuoteID"].Value = QuoteID;

                        SqlParameter oParam = new SqlParameter("@UserContext", SqlDbType.TinyInt);
                        oParam.Value = UserContext;
                        oCmd.Parameters.Add(oParam);

                        oParam = new SqlParameter("@IncludeReturns", SqlDbType.Bit);
                        oParam.Value = m_oConfig.ReturnsAvailable;
                        oCmd.Parameters.Add(oParam);

                        oParam = new SqlParameter("@IncludeInstallLines", SqlDbType.Bit);
                        // Whether install lines are included follows the configuration flag.
                        oParam.Value = m_oConfig.ShowInstallLines;
                        oCmd.Parameters.Add(oParam);

                        oParam = new SqlParameter("@IncludeNotes", SqlDbType.Bit);
                        // Notes are turned off, so FillLineItemInfo finds no LineNotesComp column
                        // to unpack.
                        oParam.Value = false;
                        oCmd.Parameters.Add(oParam);

                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(dtLineItems);
                        }

                        
                        foreach (DataRow LineItemRow in dtLineItems.Rows)
                        {
                            returnList.Add(FillLineItemInfo(LineItemRow));
                        }
                    }

                    return returnList;
                }
            );
        }

        /// <summary>
        /// Maps one line-item row into a LineItemInformation. Instance method because subcontracted
        /// items also load their install-line modifications from the database, one call per such
        /// item.
        /// </summary>
        public LineItemInformation FillLineItemInfo(DataRow LineItemRow)
        {
            LineItemInformation oLineItem = new LineItemInformation();
            // LineItemID, ServiceType and Number are read without checks. LineItemID must be a
            // uniqueidentifier, ServiceType a non-null int, and Number a non-null string.
            oLineItem.LineItemID = (Guid)LineItemRow["LineItemID"];
            // A ServiceType of 0 or less means no service type. For example, 0 gives null and 2
            // gives (AppointmentType)2.
            oLineItem.ServiceType = ((int)LineItemRow["ServiceType"] > 0) ? (AppointmentType?)(int)LineItemRow["ServiceType"] : null;
            oLineItem.LineItemNumber = (string)LineItemRow["Number"];
            // The compressed description wins when present. The plain Description column is used
            // only when no compressed value exists.
            if (LineItemRow.Table.Columns.Contains("DescriptionComp") && LineItemRow["DescriptionComp"] != DBNull.Value)
            {
                oLineItem.Description = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])LineItemRow["DescriptionComp"]);
            }
            else if (LineItemRow.Table.Columns.Contains("Description") && LineItemRow["Description"] != DBNull.Value)
            {
                oLineItem.Description = (string)LineItemRow["Description"];
            }
            // The remaining columns are optional. Each is copied only when the table has it and
            // the value is not NULL, so the same mapper serves functions and procedures with
            // different column sets.
            if (LineItemRow.Table.Columns.Contains("UserContext") && LineItemRow["UserContext"] != DBNull.Value) oLineItem.UserContext = Convert.ToInt32(LineItemRow["UserContext"]);
            if (LineItemRow.Table.Columns.Contains("Quantity") && LineItemRow["Quantity"] != DBNull.Value) oLineItem.Quantity = Convert.ToDecimal(LineItemRow["Quantity"]);
            if (LineItemRow.Table.Columns.Contains("ProductCode") && LineItemRow["ProductCode"] != DBNull.Value) oLineItem.ProductCode = (string)LineItemRow["ProductCode"];
            if (LineItemRow.Table.Columns.Contains("ProductCodeLocked") && LineItemRow["ProductCodeLocked"] != DBNull.Value) oLineItem.ProductCodeLocked = Convert.ToBoolean(LineItemRow["ProductCodeLocked"]);
            if (LineItemRow.Table.Columns.Contains("Installable") && LineItemRow["Installable"] != DBNull.Value) oLineItem.Installable = (Installable)Convert.ToInt32(LineItemRow["Installable"]);
            // DealerPrice is unboxed directly, so the column must be decimal typed.
            if (LineItemRow.Table.Columns.Contains("DealerPrice") && LineItemRow["DealerPrice"] != DBNull.Value) oLineItem.DealerPrice = (decimal)LineItemRow["DealerPrice"];
            if (LineItemRow.Table.Columns.Contains("PlannedInstallerID") && LineItemRow["PlannedInstallerID"] != DBNull.Value) oLineItem.PlannedInstallerID = new Guid(LineItemRow["PlannedInstallerID"].ToString());
            if (LineItemRow.Table.Columns.Contains("PlannedInstallerName") && LineItemRow["PlannedInstallerName"] != DBNull.Value) oLineItem.PlannedInstallerName = LineItemRow["PlannedInstallerName"].ToString();
			if (LineItemRow.Table.Columns.Contains("ManufacturingStatus") && LineItemRow["ManufacturingStatus"] != DBNull.Value) oLineItem.ManufacturingStatus = (ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus)Convert.ToInt32(LineItemRow["ManufacturingStatus"].ToString());
            if (LineItemRow.Table.Columns.Contains("Weight") && LineItemRow["Weight"] != DBNull.Value) oLineItem.Weight = Convert.ToDouble(LineItemRow["Weight"]);

            // Runs after Installable has been read. Only Subcontract items get their modification
            // list, and every other item gets null, which callers can use to tell the two apart.
            if (oLineItem.Installable == Installable.Subcontract)
            {
                List<LineItemInstallLineModification> lineItemInstallLineModificationList;

                lineItemInstallLineModificationList = GetLineItemInstallLineModification(oLineItem.LineItemID);
                oLineItem.LineItemInstallLineModificationList = lineItemInstallLineModificationList;
            }
            else
            {
                oLineItem.LineItemInstallLineModificationList = null;
            }

            // Line notes are unpacked only when the source returned the compressed column.
            if (LineItemRow.Table.Columns.Contains("LineNotesComp") && LineItemRow["LineNotesComp"] != DBNull.Value)
            {
                oLineItem.LineNotes = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])LineItemRow["LineNotesComp"]);
            }

            return oLineItem;
        }

        /// <summary>
        /// Returns a new table filled with the quote's service history, through
        /// FillHistoricalServiceTable.
        /// </summary>
        public DataTable GetHistoricalServiceTable(Guid QuoteID)
        {
            DataTable HistoricalData = new DataTable();

            FillHistoricalServiceTable(QuoteID, ref HistoricalData);
           
            return HistoricalData;
        }

        /// <summary>
        /// Refills the caller's table with the rows of GetHistoricalServiceInfo for the quote,
        /// replacing any rows it already had.
        /// </summary>
        public void FillHistoricalServiceTable(Guid QuoteID, ref DataTable HistoricalInfo)
        {
            // A lambda cannot use a ref parameter, so the table is copied to a local first. The
            // local and the parameter point at the same DataTable.
            DataTable tempHistoricalInfo = HistoricalInfo;

            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    string strSQL = "SELECT * FROM GetHistoricalServiceInfo(@QuoteID)";

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
                    {
                        oCmd.CommandType = CommandType.Text;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@QuoteID"].Value = QuoteID;
                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            // BeginLoadData suspends notifications, index upkeep and constraints
                            // during the load, and EndLoadData turns them back on. Clear inside
                            // the lambda means a repeated run replaces rows instead of adding to
                            // them.
                            tempHistoricalInfo.BeginLoadData();

                            tempHistoricalInfo.Clear();
                            oAdapter.Fill(tempHistoricalInfo);

                            tempHistoricalInfo.EndLoadData();
                        }
                    }
                }
                );

            // Assigns the same table back, so the caller's reference is unchanged.
            HistoricalInfo = tempHistoricalInfo;
        }

        #region Touch Time

        /// <summary>
        /// Loads the touch-time lookup tables for a license into one DataSet and links TouchTimes
        /// to TouchTimeRelationships by TouchTimeID.
        /// </summary>
        public DataSet GetTouchTimeData(int licenseID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = @"SELECT TouchTimeRelationships.* FROM TouchTimeRelationships ";
                    DataSet dsTouchTime = new DataSet();
                    dsTouchTime.Tables.Add("TouchTimeRelationships");
                    dsTouchTime.Tables.Add("TouchTimes");

                    string setWhere;

                    // License 0 selects rows with no license. For example, 0 gives "LicenseID IS
                    // NULL " and 7 gives "LicenseID = '7'". Every query below uses the same
                    // condition.
                    if (licenseID == 0)
                    {
                        setWhere = "IS NULL ";
                    }
                    else
                    {
                        setWhere = "= '" + licenseID.ToString() + "'";
                    }

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        // The relationship query joins TouchTimes under the same license
                        // condition, so each relationship row returned has its parent TouchTime in
                        // the TouchTimes table loaded next.
                        strSQL += "JOIN TouchTimes ON TouchTimeRelationships.TouchTimeID = TouchTimes.TouchTimeID ";
                        strSQL += "WHERE TouchTimes.LicenseID " + setWhere;
                        oCmd.CommandText = strSQL;
                        oCmd.CommandType = CommandType.Text;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(dsTouchTime.Tables["TouchTimeRelationships"]);
                        }

                        // One command object is reused. Only CommandText changes between the five
                        // queries.
                        oCmd.CommandText = "SELECT * FROM TouchTimes WHERE LicenseID " + setWhere;
                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(dsTouchTime.Tables["TouchTimes"]);
                        }
                        
                        
                        oCmd.CommandText = "SELECT * FROM TouchTimeProblems WHERE LicenseID " + setWhere;
                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            // The last three tables are added just before their fill, while the
                            // first two were added up front. In both cases the table exists before
                            // the adapter fills it by name.
                            dsTouchTime.Tables.Add("TouchTimeProblems");
                            oAdapter.Fill(dsTouchTime.Tables["TouchTimeProblems"]);
                        }
                        oCmd.CommandText = "SELECT * FROM TouchTimeServices WHERE LicenseID " + setWhere;
                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            dsTouchTime.Tables.Add("TouchTimeServices");
                            oAdapter.Fill(dsTouchTime.Tables["TouchTimeServices"]);
                        }
                        oCmd.CommandText = "SELECT * FROM TouchTimeComponents WHERE LicenseID " + setWhere;
                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            dsTouchTime.Tables.Add("TouchTimeComponents");
                            oAdapter.Fill(dsTouchTime.Tables["TouchTimeComponents"]);
                        }
                    }

                    // The relation is added after every table is filled, and by default it also
                    // adds constraints. A relationship row whose TouchTimeID has no TouchTimes row
                    // would make this line throw.
                    dsTouchTime.Relations.Add(new DataRelation("fk_TouchTimeID", dsTouchTime.Tables["TouchTimes"].Columns["TouchTimeID"], dsTouchTime.Tables["TouchTimeRelationships"].Columns["TouchTimeID"]));

                    return dsTouchTime;
                }
            );
        }

        /// <summary>
        /// Reads the touch-time rows for every line item of the quote, using an IN list of quoted
        /// GUID strings.
        /// </summary>
        public DataTable GetTouchTimeInfoForQuote(QuoteInformation Quote)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    DataTable TouchTimeTable = new DataTable();

                    StringBuilder sbCommand = new StringBuilder();

                    sbCommand.AppendLine("SELECT * FROM LineItemTouchTimes");
                    sbCommand.AppendLine("WHERE LineItemID IN (");
                    // Each id is written with a trailing comma, and the Replace below removes the
                    // last one. For example, ids A and B give "('A','B',)" and then "('A','B')".
                    // Quote.LineItems must not be empty, or the list becomes "()".
                    Quote.LineItems.ForEach(li => sbCommand.Append("'" + li.LineItemID.ToString() + "',"));
                    sbCommand.Append(")");
                    sbCommand.Replace(",)", ")");

                    using (SqlCommand cmd = new SqlCommand(sbCommand.ToString(), conn))
                    {
                        cmd.CommandType = CommandType.Text;
                        cmd.CommandTimeout = m_oConfig.CommandTimeout;
                        using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                        {
                            adapter.Fill(TouchTimeTable);
                        }
                    }

                    return TouchTimeTable;
                }
            );
        }

        /// <summary>
        /// Applies the rows' pending inserts, updates and deletes to LineItemTouchTimes.
        /// </summary>
        public void SaveTouchTimeInfoForQuote(DataTable LineItemTouchTimes)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    // WHERE 1=0 returns no rows but does return the table's schema, which the
                    // command builder uses to generate the write commands.
                    using (SqlCommand cmd = new SqlCommand("SELECT * FROM LineItemTouchTimes WHERE 1=0", conn, trans))
                    {
                        cmd.CommandTimeout = m_oConfig.CommandTimeout;
                        using (SqlDataAdapter adapter = new SqlDataAdapter(cmd))
                        {
                            using (SqlCommandBuilder build = new SqlCommandBuilder(adapter))
                            {
                                // AddWithKey brings primary-key information along with the schema,
                                // which the generated update and delete commands need to find
                                // rows.
                                adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                                adapter.Update(LineItemTouchTimes);
                            }
                        }
                    }
                }
            );
        }

        #endregion


        /// <summary>
        /// Writes description and product code for each line item, storing the description both
        /// plain and compressed, in one transaction.
        /// </summary>
        public void UpdateLineItemDescriptions(List<LineItemInformation> LineItems)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    string strSQL = "UPDATE LineItems SET Description = @Description, DescriptionComp = @DescriptionComp, ProductCode = @ProductCode WHERE LineItemID = @LineItemID";

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
                    {
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        // Four parameters are created once and reused. Each item overwrites their
                        // values before its own ExecuteNonQuery.
                        oCmd.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters.Add("@Description", SqlDbType.VarChar);
                        oCmd.Parameters.Add("@DescriptionComp", SqlDbType.Image);
                        oCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar);
                        LineItems.ForEach(li =>
                                          {
                                              oCmd.Parameters["@LineItemID"].Value = li.LineItemID;
                                              // A null description clears both the plain and
                                              // compressed columns, so the two never disagree.
                                              if (li.Description != null)
                                              {
                                                  oCmd.Parameters["@Description"].Value = li.Description;
                                                  oCmd.Parameters["@DescriptionComp"].Value = ZALDETIA.CommonLibrary.Zip.ZipData(li.Description);
                                              }
                                              else
                                              {
                                                  oCmd.Parameters["@Description"].Value = DBNull.Value;
                                                  oCmd.Parameters["@DescriptionComp"].Value = DBNull.Value;
                                              }
                                              // A null product code is written as NULL instead of
                                              // keeping the old value.
                                              if (li.ProductCode != null)
                                              {
                                                  oCmd.Parameters["@ProductCode"].Value = li.ProductCode;
                                              }
                                              else
                                              {
                                                  oCmd.Parameters["@ProductCode"].Value = DBNull.Value;
                                              }

                                              oCmd.ExecuteNonQuery();
                                          }
                            );
                    }
                }
            );
        }

        /// <summary>
        /// Writes the planned ship date to the quote's line items. In a Calnovio environment it
        /// also writes it to the matching work orders.
        /// </summary>
        public void UpdatePlannedShipDates(Guid QuoteID, System.DateTime Date)
        {
            // Opens a retry transaction and runs the private overload, which updates line items
            // and, in a Calnovio environment, work orders.
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    UpdatePlannedShipDates(QuoteID, Date, conn, trans);
                }
                );
        }

        /// <summary>
        /// Sets the planned ship date on the quote's line items. When the cached Calnovio check is
        /// true, it reads the line item ids that procedure returns and sends them with the date to
        /// the work-order procedure.
        /// </summary>
        private void UpdatePlannedShipDates(Guid QuoteID, System.DateTime Date, SqlConnection conn, SqlTransaction trans)
        {
            string strSQL = "UpdateLIPlannedShipDate";
            string strSQL2 = "UpdateWOPlannedShipDate";
            bool isCalnovio = false;
            StringBuilder strLineItems = new StringBuilder();
            DateTime dtPlannedShipDate = Date;


            using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
            {
                oCmd.CommandType = CommandType.StoredProcedure;
                oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                oCmd.Parameters["@QuoteID"].Value = QuoteID;
                oCmd.Parameters.Add("@PlannedShipDate", SqlDbType.SmallDateTime);
                // Only the date part is sent. For example, 2:30 PM on day 10 becomes midnight on
                // day 10, and the work-order update uses the same value.
                oCmd.Parameters["@PlannedShipDate"].Value = dtPlannedShipDate.Date;

                // The Calnovio check is cached in m_IsCalnovioEnvironment through
                // the ref argument, so the schema lookup happens only once per instance.
                // In a Calnovio environment the procedure's result rows are read to
                // collect line item IDs for the work order update; otherwise it runs as a
                // plain non-query.
                if (ZALDETIA.CommonLibrary.ApplicationDatabaseSchema.IsCalnovioEnvironment(m_oConfig.CenterPointConnectionString, ref m_IsCalnovioEnvironment))
                {
                    isCalnovio = true;
                    // The reader's using block closes it before oCmd2 runs. Without multiple
                    // active result sets, a connection cannot run a second command while a reader
                    // is still open on it.
                    using (SqlDataReader oReader = oCmd.ExecuteReader())
                    {
                        bool first = true;

                        while (oReader.Read())
                        {
                            // Rows whose LineItemID is empty or NULL are skipped, so they never
                            // reach the work-order list.
                            if (oReader["LineItemID"].ToString() != string.Empty)
                            {
                                if (first == true)
                                {
                                    strLineItems.Append(oReader["LineItemID"]);
                                    first = false;
                                }

                                strLineItems.Append(",");
                                strLineItems.Append(oReader["LineItemID"]);
                            }
                        }
                    }
                }
                else
                {
                    oCmd.ExecuteNonQuery();
                }
            }

            // The flag set in the Calnovio branch decides whether the work-order step runs.
            // Outside that environment only line items change.
            if (isCalnovio == true)
            {
                using (SqlCommand oCmd2 = new SqlCommand(strSQL2, conn, trans))
                {
                    oCmd2.CommandType = CommandType.StoredProcedure;
                    oCmd2.CommandTimeout = m_oConfig.CommandTimeout;
                    oCmd2.Parameters.Add("@LineItems", SqlDbType.VarChar);
                    oCmd2.Parameters["@LineItems"].Value = strLineItems.ToString();
                    oCmd2.Parameters.Add("@PlannedShipDate", SqlDbType.SmallDateTime);
                    oCmd2.Parameters["@PlannedShipDate"].Value = dtPlannedShipDate.Date;
                    oCmd2.ExecuteNonQuery();
                }
            }
        }

        /// <summary>
        /// Finds the quote's earliest appointment date and, when there is one, writes it as the
        /// planned ship date.
        /// </summary>
        public void UpdatePlannedShipDates(Guid QuoteID)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    // The quote id is written into the statement as a quoted GUID string. The
                    // private overload below binds it as a parameter instead.
                    string strSQL = "Select FirstAppointment From dbo.FindEarliestAppointmentDateForQuote('" + QuoteID.ToString() + "')";

                    DateTime? dtPlannedShipDate = null;

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
                    {
                        oCmd.CommandType = CommandType.Text;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;

                        object firstAppt = oCmd.ExecuteScalar();
                        // A DBNull result means the quote has no appointment date, so nothing is
                        // written.
                        if (firstAppt != DBNull.Value)
                        {
                            dtPlannedShipDate = Convert.ToDateTime(firstAppt);
                        }

                        if (dtPlannedShipDate != null)
                        {
                            // Goes through the public date overload, which makes its own
                            // ExecuteWithRetry call.
                            UpdatePlannedShipDates(QuoteID, dtPlannedShipDate.Value);
                        }
                    }
                }
                );
        }

        /// <summary>
        /// The transaction-bound version used by SaveAppointment. It finds the earliest appointment
        /// date and updates ship dates on the caller's connection and transaction.
        /// </summary>
        private void UpdatePlannedShipDates(Guid QuoteID, SqlConnection conn, SqlTransaction trans)
        {
            object firstAppt;
            using (SqlCommand oCmd = new SqlCommand("Select FirstAppointment From dbo.FindEarliestAppointmentDateForQuote(@QuoteID)", conn, trans))
            {
                oCmd.CommandType = CommandType.Text;
                oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                oCmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                firstAppt = oCmd.ExecuteScalar();
            }

            // No earliest appointment means the ship dates are left unchanged.
            if (firstAppt == DBNull.Value)
            {
                return;
            }

            UpdatePlannedShipDates(QuoteID, Convert.ToDateTime(firstAppt), conn, trans);
        }

        /// <summary>
        /// Returns client names and integration ids, sorted by name. When manufacturer is false the
        /// list is limited to the user's clients.
        /// </summary>
        public DataTable GetClientInformation(Guid UserID, bool manufacturer, int userContext)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                    {
                        StringBuilder strSQL = new StringBuilder();
                        DataTable dtClientInfo = new DataTable();

                        strSQL.AppendLine("SELECT Clients.ClientName, Clients.IntegrationID As ClientIntegrationID ");
                        strSQL.AppendLine("FROM dbo.Clients ");

                        // The join and the user condition are added together, so @UserID is bound
                        // only when the query refers to it.
                        if (!manufacturer)
                        {
                            strSQL.AppendLine("INNER JOIN dbo.UsersToClients ON UsersToClients.ClientID = Clients.ClientID ");
                        }

                        // Only clients whose Status is 0 are returned, with or without the user
                        // filter.
                        strSQL.AppendLine("WHERE Clients.Status = 0");

                        if (!manufacturer)
                        {
                            strSQL.AppendLine("    AND UsersToClients.UserID = @UserID");
                        }

                        using (SqlCommand oCmd = new SqlCommand(strSQL.ToString(), conn))
                        {
                            oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                            if (!manufacturer)
                            {
                                oCmd.Parameters.AddWithValue("@UserID", UserID);
                            }

                            using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                            {
                                oAdapter.Fill(dtClientInfo);
                            }

                            // Sorting happens in memory through DefaultView. ToTable then copies
                            // the rows into a new table in that order.
                            DataView oView = dtClientInfo.DefaultView;
                            oView.Sort = "ClientName ASC";
                            dtClientInfo = oView.ToTable();
                        }

                        return dtClientInfo;
                    }
                );
        }

        /// <summary>
        /// Reuses the per-instance Calnovio cache, so the schema check runs at most once for this
        /// instance across this method and the ship-date update.
        /// </summary>
        public void UpdateQuoteToScheduledStatus(QuoteInformation oQuote)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("UpdateQuoteToScheduledStatus", conn, trans))
                    {
                        // Outside a Calnovio environment the command is built but never run, so
                        // the quote status does not change.
                        bool isCalnovio = ZALDETIA.CommonLibrary.ApplicationDatabaseSchema.IsCalnovioEnvironment(m_oConfig.CenterPointConnectionString, ref m_IsCalnovioEnvironment);

                        if (isCalnovio == true)
                        {
                            oCmd.CommandType = CommandType.StoredProcedure;
                            oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                            oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                            oCmd.Parameters["@QuoteID"].Value = oQuote.QuoteID;
                            oCmd.ExecuteNonQuery();
                        }
                    }
                }
            );
        }

        /// <summary>
        /// Returns a quote's install charges for one user context. The enum is sent through its int
        /// value as a TinyInt.
        /// </summary>
        public DataTable GetLineItemInstallationChargesForQuote(Guid QuoteID, UserContexts userContext)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) => 
                {
                    string strSQL = "GetLineItemInstallationChargesForQuote";
                    DataTable dtInstallCharges = new DataTable("InstallCharges");

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@QuoteID"].Value = QuoteID;
                        oCmd.Parameters.Add("@UserContext", SqlDbType.TinyInt);
                        oCmd.Parameters["@UserContext"].Value = (int)userContext;

                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);

                        oAdapter.Fill(dtInstallCharges);
                    }

                    return dtInstallCharges;
                }
            );
        }

        /// <summary>
        /// Marks the listed appointments confirmed by the user. appointmentIDs is passed to the
        /// procedure as given.
        /// </summary>
        public void UpdateConfirmedByForAppointments(string appointmentIDs, Guid userID)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("UpdateConfirmedByForAppointments", conn, trans))
                    {
                        // With a null or empty connection string the command is built but not run.
                        if (m_oConfig.CenterPointConnectionString != null && m_oConfig.CenterPointConnectionString != string.Empty)
                        {
                            oCmd.CommandType = CommandType.StoredProcedure;
                            oCmd.Parameters.Add("@AppointmentIDs", SqlDbType.VarChar);
                            oCmd.Parameters["@AppointmentIDs"].Value = appointmentIDs;
                            oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                            oCmd.Parameters["@UserID"].Value = userID;
                            oCmd.Parameters.Add("@UpdateShipDatesOnAppointmentConfirm", SqlDbType.Bit);
                            // The ship-date and work-calendar flags come from configuration, so
                            // the procedure decides whether confirming moves ship dates.
                            oCmd.Parameters["@UpdateShipDatesOnAppointmentConfirm"].Value = m_oConfig.UpdateShipDatesOnAppointmentConfirm;
                            oCmd.Parameters.Add("@UseWorkCalendar", SqlDbType.Bit);
                            oCmd.Parameters["@UseWorkCalendar"].Value = m_oConfig.UseWorkCalendar;
                            oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                            oCmd.ExecuteNonQuery();
                        }
                    }
                }
                );
        }

        /// <summary>
        /// Same as the appointment version but keyed by quote ids, and without the work-calendar
        /// flag.
        /// </summary>
        public void UpdateConfirmedByForQuotes(string quoteIDs, Guid userID)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("UpdateConfirmedByForQuotes", conn, trans))
                    {
                        if (m_oConfig.CenterPointConnectionString != null && m_oConfig.CenterPointConnectionString != string.Empty)
                        {
                            oCmd.CommandType = CommandType.StoredProcedure;
                            oCmd.Parameters.Add("@QuoteIDs", SqlDbType.VarChar);
                            oCmd.Parameters["@QuoteIDs"].Value = quoteIDs;
                            oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                            oCmd.Parameters["@UserID"].Value = userID;
                            oCmd.Parameters.Add("@UpdateShipDatesOnAppointmentConfirm", SqlDbType.Bit);
                            oCmd.Parameters["@UpdateShipDatesOnAppointmentConfirm"].Value = m_oConfig.UpdateShipDatesOnAppointmentConfirm;
                            oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                            oCmd.ExecuteNonQuery();
                        }
                    }
                }
                );
        }

        /// <summary>
        /// Returns reason codes allowed on service, ordered by Code.
        /// </summary>
        public ReasonCodeList GetServiceReasonCodes()
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "";
                    ReasonCodeList oCodeList = new ReasonCodeList();

                    strSQL = strSQL + "SELECT ReasonCodes.* FROM ReasonCodes ";
                    strSQL = strSQL + "WHERE  AllowOnService = 1 ";
                    strSQL = strSQL + "ORDER BY Code ASC";

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.Text;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                ReasonCode oCode = new ReasonCode();

                                // ID is parsed without a NULL check, so every row must have an
                                // integer ID.
                                oCode.ID = int.Parse(oReader["ID"].ToString());

                                if (oReader["Code"] != DBNull.Value)
                                {
                                    oCode.Code = oReader["Code"].ToString();
                                }
                                if (oReader["Description"] != DBNull.Value)
                                {
                                    oCode.Description = oReader["Description"].ToString();
                                }
                                if (oReader["StartDate"] != DBNull.Value)
                                {
                                    // Dates are parsed from their string form with DateTime.Parse,
                                    // using the current culture.
                                    oCode.StartDate = DateTime.Parse(oReader["StartDate"].ToString());
                                }
                                if (oReader["EndDate"] != DBNull.Value)
                                {
                                    oCode.EndDate = DateTime.Parse(oReader["EndDate"].ToString());
                                }
                                if (oReader["AllowOnCreditMemo"] != DBNull.Value)
                                {
                                    // Convert.ToBoolean on text accepts only "True" or "False",
                                    // which is what a bit value gives as a string. A column that
                                    // returned 1 or 0 as numbers would throw here.
                                    oCode.AllowOnCreditMemo = Convert.ToBoolean(oReader["AllowOnCreditMemo"].ToString());
                                }
                                if (oReader["AllowOnReturns"] != DBNull.Value)
                                {
                                    oCode.AllowOnReturns = Convert.ToBoolean(oReader["AllowOnReturns"].ToString());
                                }
                                if (oReader["AllowOnOrderEntry"] != DBNull.Value)
                                {
                                    oCode.AllowOnOrderEntry = Convert.ToBoolean(oReader["AllowOnOrderEntry"].ToString());
                                }
                                if (oReader["AllowOnService"] != DBNull.Value)
                                {
                                    oCode.AllowOnService = Convert.ToBoolean(oReader["AllowOnService"].ToString());
                                }
                                if (oReader["DiscountPct"] != DBNull.Value)
                                {
                                    // DiscountPct is parsed from its string form with
                                    // Double.Parse, using the current culture.
                                    oCode.DiscountPct = Double.Parse(oReader["DiscountPct"].ToString());
                                }
                                if (oReader["DiscountType"] != DBNull.Value)
                                {
                                    oCode.DiscountType = oReader["DiscountType"].ToString();
                                }
                                if (oReader["MfgDateRequired"] != DBNull.Value)
                                {
                                    oCode.MfgDateRequired = Convert.ToBoolean(oReader["MfgDateRequired"].ToString());
                                }
                                if (oReader["ReferenceRequired"] != DBNull.Value)
                                {
                                    oCode.ReferenceRequired = Convert.ToBoolean(oReader["ReferenceRequired"].ToString());
                                }
                                if (oReader["GLCode"] != DBNull.Value)
                                {
                                    oCode.GLCode = oReader["GLCode"].ToString();
                                }
                                if (oReader["CommentRequired"] != DBNull.Value)
                                {
                                    // CommentRequired is numeric, so it is parsed as an int first.
                                    // Zero gives false and any other number gives true; for
                                    // example, "0" gives false and "2" gives true.
                                    oCode.CommentRequired = Convert.ToBoolean(int.Parse(oReader["CommentRequired"].ToString()));
                                }
                                if (oReader["IsActive"] != DBNull.Value)
                                {
                                    oCode.IsActive = Convert.ToBoolean(oReader["IsActive"].ToString());
                                }
                                if (oReader["Deleted"] != DBNull.Value)
                                {
                                    oCode.Deleted = Convert.ToBoolean(oReader["Deleted"].ToString());
                                }

                                oCodeList.Add(oCode);
                            }
                        }
                    }

                    return oCodeList;
                }
                );
        }

        /// <summary>
        /// Returns every installer from GetAllInstallers with address and contact fields.
        /// </summary>
        public InstallerList GetAllInstallers()
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) => 
                {
                    string strSQL = "GetAllInstallers";
                    InstallerList oInstallerList = null;

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        SqlDataReader oReader = oCmd.ExecuteReader();
                        oInstallerList = new InstallerList();
                        while (oReader.Read())
                        {
                            // InstallerID is unboxed without a NULL check, so every row must carry
                            // a uniqueidentifier.
                            Installer oInstaller = new Installer((Guid)oReader["InstallerID"]);
                            if (oReader["InstallerName"] != DBNull.Value)
                            {
                                oInstaller.Name = oReader["InstallerName"].ToString();
                            }
                            else
                            {
                                // A missing name becomes an empty string, while the other missing
                                // fields keep the Installer defaults.
                                oInstaller.Name = "";
                            }
                            if (oReader["Address1"] != DBNull.Value)
                            {
                                oInstaller.Address1 = oReader["Address1"].ToString();
                            }
                            if (oReader["Address2"] != DBNull.Value)
                            {
                                oInstaller.Address2 = oReader["Address2"].ToString();
                            }
                            if (oReader["City"] != DBNull.Value)
                            {
                                oInstaller.City = oReader["City"].ToString();
                            }
                            if (oReader["State"] != DBNull.Value)
                            {
                                oInstaller.State = oReader["State"].ToString();
                            }
                            if (oReader["Zip"] != DBNull.Value)
                            {
                                oInstaller.Zip = oReader["Zip"].ToString();
                            }
                            if (oReader["Phone"] != DBNull.Value)
                            {
                                oInstaller.Phone = oReader["Phone"].ToString();
                            }
                            if (oReader["Fax"] != DBNull.Value)
                            {
                                oInstaller.Fax = oReader["Fax"].ToString();
                            }
                            if (oReader["Email"] != DBNull.Value)
                            {
                                oInstaller.Email = oReader["Email"].ToString();
                            }

                            oInstallerList.Add(oInstaller);
                        }
                    }

                    return oInstallerList;
                }
                );
        }

        /// <summary>
        /// Returns the quote's additional line-item charges in a table named
        /// "LineItemAdditionalCharges".
        /// </summary>
        public DataTable GetLineItemAdditionalCharges(Guid gQuoteID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    String strSQL = "GetLineItemAdditionalCharges";
                    DataTable dtAdditionalCharges = new DataTable("LineItemAdditionalCharges");

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@QuoteID"].Value = gQuoteID;

                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                        oAdapter.Fill(dtAdditionalCharges);
                    }

                    return dtAdditionalCharges;
                }
                );
        }

        /// <summary>
        /// Applies pending changes in dtCharges to LineItemAdditionalCharges. The WHERE 1=0 select
        /// gives the builder the schema without reading rows.
        /// </summary>
        public void SaveLineItemAdditionalCharges(DataTable dtCharges)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("SELECT * FROM LineItemAdditionalCharges WHERE 1=0", conn, trans))
                    {
                        oCmd.CommandType = System.Data.CommandType.Text;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd);
                        SqlCommandBuilder oBuilder = new SqlCommandBuilder(oAdapter);
                        oAdapter.Update(dtCharges);
                    }
                }
                );
        }

        /// <summary>
        /// Returns the recorded install-line changes for one line item. FillLineItemInfo calls it
        /// for each subcontracted item.
        /// </summary>
        public List<LineItemInstallLineModification> GetLineItemInstallLineModification(Guid gLineItemID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    String strSQL = "GetLineItemInstallLineModification";
                    List<LineItemInstallLineModification> returnList = new List<LineItemInstallLineModification>();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@LineItemID"].Value = gLineItemID;

                        SqlDataReader oReader = oCmd.ExecuteReader();

                        while (oReader.Read())
                        {
                            LineItemInstallLineModification oInstallLine = new LineItemInstallLineModification();

                            // An Installer is built only when the row names an actual installer.
                            // Otherwise the modification's Installer keeps its default.
                            if (oReader["ActualInstallerID"] != DBNull.Value)
                            {
                                Installer oInstaller = new Installer();
                                oInstaller.ID = new Guid(oReader["ActualInstallerID"].ToString());
                                if (oReader["ActualInstallerName"] != DBNull.Value)
                                {
                                    oInstaller.Name = oReader["ActualInstallerName"].ToString();
                                }

                                if (oReader["InstallerAddress1"] != DBNull.Value)
                                {
                                    oInstaller.Address1 = oReader["InstallerAddress1"].ToString();
                                }
                                if (oReader["InstallerAddress2"] != DBNull.Value)
                                {
                                    oInstaller.Address2 = oReader["InstallerAddress2"].ToString();
                                }
                                if (oReader["InstallerCity"] != DBNull.Value)
                                {
                                    oInstaller.City = oReader["InstallerCity"].ToString();
                                }
                                if (oReader["InstallerState"] != DBNull.Value)
                                {
                                    oInstaller.State = oReader["InstallerState"].ToString();
                                }
                                if (oReader["InstallerZip"] != DBNull.Value)
                                {
                                    oInstaller.Zip = oReader["InstallerZip"].ToString();
                                }
                                if (oReader["InstallerPhone"] != DBNull.Value)
                                {
                                    oInstaller.Phone = oReader["InstallerPhone"].ToString();
                                }
                                if (oReader["InstallerFax"] != DBNull.Value)
                                {
                                    oInstaller.Fax = oReader["InstallerFax"].ToString();
                                }
                                if (oReader["InstallerEmail"] != DBNull.Value)
                                {
                                    oInstaller.Email = oReader["InstallerEmail"].ToString();
                                }

                                oInstallLine.Installer = oInstaller;
                            }
                            if (oReader["InstallationComment"] != DBNull.Value)
                            {
                                oInstallLine.Comment = oReader["InstallationComment"].ToString();
                            }
                            if (oReader["ActualInstallQuantity"] != DBNull.Value)
                            {
                                oInstallLine.Quantity = Convert.ToDecimal(oReader["ActualInstallQuantity"]);
                            }
                            if (oReader["ActualInstallCharge"] != DBNull.Value)
                            {
                                oInstallLine.Charge = Convert.ToDecimal(oReader["ActualInstallCharge"]);
                            }
                            if (oReader["AppointmentID"] != DBNull.Value)
                            {
                                // AppointmentID and LineItemID are parsed from their text, so
                                // non-null values must be an integer and a GUID string.
                                oInstallLine.AppointmentID = Convert.ToInt32(oReader["AppointmentID"].ToString());
                            }
                            if (oReader["LineItemID"] != DBNull.Value)
                            {
                                oInstallLine.LineItemID = new Guid(oReader["LineItemID"].ToString());
                            }

                            if (oReader["AppointmentDisplayName"] != DBNull.Value)
                            {
                                oInstallLine.AppointmentDisplayName = oReader["AppointmentDisplayName"].ToString();
                            }

                            returnList.Add(oInstallLine);
                        }
                    }

                    return returnList;
                }
                );
        }

        /// <summary>
        /// Returns all appointments on a quote, mapped like LoadAppointmentsForContacts but without
        /// contacts or service information.
        /// </summary>
        public List<AppointmentObject> GetAppointmentsForQuote(Guid gQuoteID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "[dbo].GetAppointmentsForQuote";
                    List<AppointmentObject> apptList = new List<AppointmentObject>();

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@QuoteID"].Value = gQuoteID;

                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                AppointmentObject oObject = new AppointmentObject();
                                if (oReader["AppointmentID"] != DBNull.Value)
                                    oObject.Id = oReader["AppointmentID"].ToString();
                                if (oReader["StartTime"] != DBNull.Value)
                                    oObject.StartTime = Convert.ToDateTime(oReader["StartTime"].ToString());
                                if (oReader["EndTime"] != DBNull.Value)
                                    oObject.EndTime = Convert.ToDateTime(oReader["EndTime"].ToString());
                                if (oReader["Subject"] != DBNull.Value)
                                    oObject.Subject = oReader["Subject"].ToString();
                                if (oReader["Details"] != DBNull.Value)
                                    oObject.Details = oReader["Details"].ToString();
                                if (oReader["Status"] != DBNull.Value)
                                    oObject.Status = (AppointmentStatus)Convert.ToInt32(oReader["Status"]);
                                if (oReader["AppointmentType"] != DBNull.Value)
                                    oObject.Type = (AppointmentType)Convert.ToInt32(oReader["AppointmentType"]);

                                if (oReader["ConfirmedBy"] != DBNull.Value)
                                    oObject.ConfirmedByUserID = (Guid)oReader["ConfirmedBy"];
                                if (oReader["ConfirmationDate"] != DBNull.Value)
                                    oObject.ConfirmationDate = Convert.ToDateTime(oReader["ConfirmationDate"]);
                                if (oReader["CompletedBy"] != DBNull.Value)
                                    oObject.CompletedByUserID = (Guid)oReader["CompletedBy"];
                                if (oReader["CompletionDate"] != DBNull.Value)
                                    oObject.CompletionDate = Convert.ToDateTime(oReader["CompletionDate"]);

                                if (oReader["CreatedBy"] != DBNull.Value)
                                    oObject.CreatedByUserID = (Guid)oReader["CreatedBy"];
                                if (oReader["CreationDate"] != DBNull.Value)
                                    oObject.CreationDate = Convert.ToDateTime(oReader["CreationDate"]);

                                // Unlike LoadAppointmentsForContacts, the cancellation columns are
                                // read without a column-existence check, so the procedure must
                                // always return them.
                                if (oReader["AppointmentCancellationReasonID"] != DBNull.Value)
                                {
                                    CancellationInformation oCancellationInfo = new CancellationInformation();
                                    oCancellationInfo.ReasonID = Convert.ToInt32(oReader["AppointmentCancellationReasonID"]);
                                    if (oReader["CancellingUser"] != DBNull.Value)
                                        oCancellationInfo.UserName = oReader["CancellingUser"].ToString();
                                    if (oReader["CancellationReason"] != DBNull.Value)
                                        oCancellationInfo.Reason = oReader["CancellationReason"].ToString();
                                    if (oReader["CancellationNotes"] != DBNull.Value)
                                        oCancellationInfo.Notes = oReader["CancellationNotes"].ToString();
                                    if (oReader["CancellationDate"] != DBNull.Value)
                                        oCancellationInfo.Date = Convert.ToDateTime(oReader["CancellationDate"]);
                                    if (oReader["UserID"] != DBNull.Value)
                                        oCancellationInfo.UserID = new Guid(oReader["UserID"].ToString());
                                    oObject.CancellationInformation = oCancellationInfo;
                                }
                                apptList.Add(oObject);
                            }
                        }
                    }

                    return apptList;
                }
            );
        }

        /// <summary>
        /// Saves one install-line change. Every field is sent, including the installer id.
        /// </summary>
        public void SaveLineItemInstallLineModification(LineItemInstallLineModification oLineItemInstallLineModification)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    using (SqlCommand oCmd = new SqlCommand("SaveLineItemInstallLineModification", conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@AppointmentID", SqlDbType.Int);
                        oCmd.Parameters["@AppointmentID"].Value = oLineItemInstallLineModification.AppointmentID;
                        oCmd.Parameters.Add("@LineItemID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@LineItemID"].Value = oLineItemInstallLineModification.LineItemID;
                        oCmd.Parameters.Add("@ActualInstallQuantity", SqlDbType.Decimal);
                        oCmd.Parameters["@ActualInstallQuantity"].Value = oLineItemInstallLineModification.Quantity;
                        oCmd.Parameters.Add("@ActualInstallCharge", SqlDbType.Money);
                        oCmd.Parameters["@ActualInstallCharge"].Value = oLineItemInstallLineModification.Charge;
                        oCmd.Parameters.Add("@ActualInstallerID", SqlDbType.UniqueIdentifier);
                        // Installer must be set, because its ID is read here with no null check.
                        oCmd.Parameters["@ActualInstallerID"].Value = oLineItemInstallLineModification.Installer.ID;
                        oCmd.Parameters.Add("@InstallationComment", SqlDbType.VarChar);
                        oCmd.Parameters["@InstallationComment"].Value = oLineItemInstallLineModification.Comment;

                        oCmd.ExecuteNonQuery();
                    }
                }
                );
        }

        /// <summary>
        /// Loads the quote's schedulable held items and fills each row's StatusName from its
        /// numeric Status.
        /// </summary>
        public DataTable GetSchedulableHeldItemsForQuote(Guid gQuoteID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetSchedulableHeldItemsForQuote";
                    DataTable oHeldItemTable = new DataTable("HeldItems");

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                        oCmd.Parameters["@QuoteID"].Value = gQuoteID;

                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(oHeldItemTable);

                            foreach (DataRow oRow in oHeldItemTable.Rows)
                            {
                                // The status number is cast to HeldItemStatuses and its name
                                // written to StatusName. A number with no named member gives its
                                // digits as text. The procedure must return a StatusName column
                                // for this assignment to work.
                                oRow["StatusName"] = ((HeldItemStatuses)Convert.ToInt32(oRow["Status"])).ToString();
                            }
                        }
                    }

                    return oHeldItemTable;
                }
                );
        }

        /// <summary>
        /// Calls UpdateAppointmentsToHeldItems once per row, reusing one command with three
        /// parameters.
        /// </summary>
        public void UpdateSchedulableHeldItemsForQuote(DataTable oData)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    string strSQL = "[dbo].[UpdateAppointmentsToHeldItems]";
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@AppointmentID", SqlDbType.Int);
                        oCmd.Parameters.Add("@Status", SqlDbType.TinyInt);
                        oCmd.Parameters.Add("@LineItemHeldItemID", SqlDbType.Int);

                        foreach (DataRow oRow in oData.Rows)
                        {
                            // NULL or non-positive ids go to the procedure as NULL. For example,
                            // AppointmentID 0 sends NULL and 12 sends 12. Status follows the same
                            // rule.
                            if (oRow["AppointmentID"] != DBNull.Value && Convert.ToInt32(oRow["AppointmentID"]) > 0)
                            {
                                oCmd.Parameters["@AppointmentID"].Value = oRow["AppointmentID"];
                            }
                            else
                            {
                                oCmd.Parameters["@AppointmentID"].Value = DBNull.Value;
                            }

                            if (oRow["Status"] != DBNull.Value && Convert.ToInt32(oRow["Status"]) > 0)
                            {
                                oCmd.Parameters["@Status"].Value = oRow["Status"];
                            }
                            else
                            {
                                oCmd.Parameters["@Status"].Value = DBNull.Value;
                            }

                            // LineItemHeldItemID is passed as stored, with no conversion.
                            oCmd.Parameters["@LineItemHeldItemID"].Value = oRow["LineItemHeldItemID"];

                            oCmd.ExecuteNonQuery();
                        }

                    }
                }
            );
        }

        /// <summary>
        /// Marks the appointment Completed, saves it, and then sets the held items linked to it to
        /// COMPLETED.
        /// </summary>
        public void CompleteAppointment(AppointmentObject oAppointment, Int32 UserContext)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    string strSQL = "[dbo].[UpdateLineItemHeldItemsStatus]";

                    // The status is set on the caller's object before saving, so SaveAppointment
                    // sends the completion fields and the caller's object keeps the new status.
                    oAppointment.Status = AppointmentStatus.Completed;
                    SaveAppointment(oAppointment, UserContext);

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@AppointmentID", SqlDbType.Int);
                        // Reads the Id after SaveAppointment, which writes the saved id back, so a
                        // newly created appointment's held items are found too.
                        oCmd.Parameters["@AppointmentID"].Value = oAppointment.Id;
                        oCmd.Parameters.Add("@Status", SqlDbType.TinyInt);
                        oCmd.Parameters["@Status"].Value = (int)HeldItemStatuses.COMPLETED;

                        oCmd.ExecuteNonQuery();
                    }
                }
                );
        }

        /// <summary>
        /// Marks the appointment Cancelled, saves it, and then sets the status of its held items to
        /// NULL.
        /// </summary>
        public void CancelAppointment(AppointmentObject oAppointment, Int32 UserContext)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    string strSQL = "[dbo].[UpdateLineItemHeldItemsStatus]";

                    oAppointment.Status = AppointmentStatus.Cancelled;
                    SaveAppointment(oAppointment, UserContext);

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn, trans))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@AppointmentID", SqlDbType.Int);
                        oCmd.Parameters["@AppointmentID"].Value = oAppointment.Id;
                        oCmd.Parameters.Add("@Status", SqlDbType.TinyInt);
                        // A NULL status goes to UpdateLineItemHeldItemsStatus for cancellation,
                        // where completion sends COMPLETED.
                        oCmd.Parameters["@Status"].Value = DBNull.Value;

                        oCmd.ExecuteNonQuery();
                    }
                }
                );
        }

        /// <summary>
        /// Returns the touch-time service ids linked to a problem and component. Only the first
        /// column is read and NULLs are skipped.
        /// </summary>
        public List<int> GetTouchTimeServiceRelationships(int problemID, int componentID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetTouchTimeServiceRelationships";
                    List<int> returnList = new List<int>();
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.AddWithValue("@ProblemID", problemID);
                        oCmd.Parameters.AddWithValue("@ComponentID", componentID);
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                if (!oReader.IsDBNull(0))
                                {
                                    returnList.Add(Convert.ToInt32(oReader[0]));
                                }
                            }
                        }
                    }
                    return returnList;
                }
                );
        }

        /// <summary>
        /// Returns the problem ids linked to a service and component, in the same first-column
        /// form.
        /// </summary>
        public List<int> GetTouchTimeProblemRelationships(int serviceID, int componentID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "GetTouchTimeProblemRelationships";
                    List<int> returnList = new List<int>();
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.AddWithValue("@ServiceID", serviceID);
                        oCmd.Parameters.AddWithValue("@ComponentID", componentID);
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                if (!oReader.IsDBNull(0))
                                {
                                    returnList.Add(Convert.ToInt32(oReader[0]));
                                }
                            }
                        }
                    }
                    return returnList;
                }
                );
        }

        /// <summary>
        /// Returns the component ids linked to a service and problem, in the same first-column
        /// form.
        /// </summary>
        public List<int> GetTouchTimeComponentRelationships(int serviceID, int problemID)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) => 
                {
                    string strSQL = "GetTouchTimeComponentRelationships";
                    List<int> returnList = new List<int>();
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.AddWithValue("@ProblemID", problemID);
                        oCmd.Parameters.AddWithValue("@ServiceID", serviceID);
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                if (!oReader.IsDBNull(0))
                                {
                                    returnList.Add(Convert.ToInt32(oReader[0]));
                                }
                            }
                        }
                    }

                    return returnList;
                }
                );
        }

        #region Quote Task Appointment Related code

        /// <summary>
        /// Searches scheduled quote tasks through a procedure. Each filter that is set becomes a
        /// parameter, and the shipping city is then taken from each row's quote header.
        /// </summary>
        public DataTable GetQuoteTaskSearchResults(AppointmentSearchFilter SearchParameters)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) => 
                {
                 
                    string strSQL = "dbo.GetScheduledQuoteTasks"; 
                    DataTable dtSearchResults = null;

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;

                        if (SearchParameters.ClientName != null && SearchParameters.ClientName != string.Empty)
                        {
                            oCmd.Parameters.Add("@ClientName", SqlDbType.VarChar);
                            oCmd.Parameters["@ClientName"].Value = SearchParameters.ClientName;
                        }

                        if (SearchParameters.ClientIntegration != null && SearchParameters.ClientIntegration != string.Empty)
                        {
                            oCmd.Parameters.Add("@ClientID", SqlDbType.VarChar);
                            oCmd.Parameters["@ClientID"].Value = SearchParameters.ClientIntegration;
                        }

                        // Type and task status are sent as their int values. Filters left unset
                        // are omitted rather than sent as NULL.
                        if (SearchParameters.AppointmentType.HasValue)
                        {
                            oCmd.Parameters.Add("@Type", SqlDbType.SmallInt);
                            oCmd.Parameters["@Type"].Value = (int)SearchParameters.AppointmentType.Value; 
                        }

                        if (SearchParameters.QuoteTaskStatus.HasValue)
                        {
                            oCmd.Parameters.Add("@TaskStatus", SqlDbType.Int);
                            oCmd.Parameters["@TaskStatus"].Value = (int)SearchParameters.QuoteTaskStatus.Value;
                        }

                        if (SearchParameters.UserID != null)
                        {
                            oCmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier);
                            oCmd.Parameters["@UserID"].Value = SearchParameters.UserID.Value;
                        }

                        if (SearchParameters.UserContext != null)
                        {
                            oCmd.Parameters.Add("@UserContext", SqlDbType.TinyInt);
                            oCmd.Parameters["@UserContext"].Value = SearchParameters.UserContext.Value;
                        }

                        if (SearchParameters.AppointmentFrom != null)
                        {
                            oCmd.Parameters.Add("@AppointmentFrom", SqlDbType.SmallDateTime);
                            // Both appointment bounds are cut to midnight before sending, so the
                            // time of day the caller chose is dropped.
                            oCmd.Parameters["@AppointmentFrom"].Value = SearchParameters.AppointmentFrom.Value.Date;
                        }

                        if (SearchParameters.AppointmentTo != null)
                        {
                            oCmd.Parameters.Add("@AppointmentTo", SqlDbType.SmallDateTime);
                            oCmd.Parameters["@AppointmentTo"].Value = SearchParameters.AppointmentTo.Value.Date;
                        }
                        
                        oCmd.Parameters.Add("@IncludeInstallLines", SqlDbType.Bit);
                        oCmd.Parameters["@IncludeInstallLines"].Value = m_oConfig.ShowInstallLines;

                        SqlParameter oParam = new SqlParameter("@IncludeReturns", SqlDbType.Bit);
                        oParam.Value = m_oConfig.ReturnsAvailable;
                        oCmd.Parameters.Add(oParam);

                        dtSearchResults = new DataTable();
                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(dtSearchResults);
                            // Adds the empty "Shipping City" column that
                            // ParseQuoteHeaderInformation fills from each row's header XML.
                            dtSearchResults.Columns.Add("Shipping City");
                            ParseQuoteHeaderInformation(dtSearchResults);
                        }
                    }
                    
                    return dtSearchResults;
                }
            );
        }

        /// <summary>
        /// Returns the clients that have scheduled quote tasks, as the procedure provides them.
        /// </summary>
        public DataTable GetClientsForScheduledQuoteTasks()
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "dbo.GetClientsForScheduledQuoteTasks";

                    DataTable dtClientIDs = new DataTable();
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;

                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(dtClientIDs);
                        }
                    }

                    return dtClientIDs;
                }
            );
            
        }

        /// <summary>
        /// Loads a task's quote and line items through GetScheduledTaskQuoteDetails, using the same
        /// two-table layout as the quote lookup.
        /// </summary>
        public ServiceInformation GetScheduledTaskQuoteDetails(int quoteWFTaskID, Int32 userContext)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    string strSQL = "dbo.GetScheduledTaskQuoteDetails";

                    ServiceInformation ServiceInfo = new ServiceInformation();
                    DataSet dsServiceData = new DataSet();
                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                        oCmd.Parameters.Add("@TaskID", SqlDbType.Int);
                        oCmd.Parameters["@TaskID"].Value = quoteWFTaskID;
                        oCmd.Parameters.Add("@UserContext", SqlDbType.TinyInt);
                        oCmd.Parameters["@UserContext"].Value = userContext;
                        SqlParameter oParam = new SqlParameter("@IncludeReturns", SqlDbType.Bit);
                        oParam.Value = m_oConfig.ReturnsAvailable;
                        oCmd.Parameters.Add(oParam);

                        using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                        {
                            oAdapter.Fill(dsServiceData);
                        }

                        // The ServiceInformation made above stays empty unless a second table
                        // exists and the first has at least one row.
                        if (dsServiceData.Tables.Count > 1 && dsServiceData.Tables[0].Rows.Count > 0)
                        {
                            ServiceInfo = FillServiceInfo(dsServiceData.Tables[0].Rows[0]);

                            foreach (DataRow LineItemRow in dsServiceData.Tables[1].Rows)
                            {
                                ServiceInfo.Quote.LineItems.Add(FillLineItemInfo(LineItemRow));
                            }
                        }
                    }

                    return ServiceInfo;
                }
            );
        }

        /// <summary>
        /// Refills the caller's table with the task's history, replacing its rows.
        /// </summary>
        public void GetScheduledQuoteTaskHistory(int quoteTaskID, ref DataTable historicalInfo)
        {
            // Copied to a local because a lambda cannot use a ref parameter. Both refer to the
            // same DataTable.
            DataTable tempHistoricalInfo = historicalInfo;
            m_retry.ExecuteWithRetry(
               (SqlConnection conn) =>
               {
                   using (SqlCommand oCmd = new SqlCommand("dbo.GetScheduledQuoteTaskHistory", conn))
                   {
                       oCmd.CommandType = CommandType.StoredProcedure;
                       oCmd.CommandTimeout = m_oConfig.CommandTimeout;
                       oCmd.Parameters.Add("@TaskID", SqlDbType.Int);
                       oCmd.Parameters["@TaskID"].Value = quoteTaskID;

                       using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCmd))
                       {
                           tempHistoricalInfo.BeginLoadData();

                           tempHistoricalInfo.Clear();
                           oAdapter.Fill(tempHistoricalInfo);

                           tempHistoricalInfo.EndLoadData();
                       }
                   }
               }
            );

            historicalInfo = tempHistoricalInfo;
        }

        #endregion Quote Task Appointment Related code 

        #region Quote Note Related Code

        /// <summary>
        /// Saves compressed quote notes through SaveQuoteNotes, adding the quote's last-modified
        /// time when one is given.
        /// </summary>
        private void SaveQuoteNotes(Guid quoteID, string quoteNotes, SqlConnection connection, DateTime? quoteLastModified, SqlTransaction transaction)
        {
                m_retry.ExecuteWithRetry(
                    (SqlConnection conn, SqlTransaction trans) =>
                    {
                        using (SqlCommand oCmd = new SqlCommand("dbo.SaveQuoteNotes", conn, trans))
                        {
                            // Null or empty notes run nothing, so existing notes stay as they are.
                            if (!string.IsNullOrEmpty(quoteNotes))
                            {
                                oCmd.CommandType = CommandType.StoredProcedure;
                                oCmd.Parameters.AddWithValue("@QuoteID", quoteID);
                                // The note text is compressed with the shared Zip helper before
                                // being stored.
                                oCmd.Parameters.AddWithValue("@Note", ZALDETIA.CommonLibrary.Zip.ZipData(quoteNotes));

                                // @QuoteLastModified is sent only when a value is given. The
                                // public overload passes null, so it never sends it.
                                if (quoteLastModified.HasValue)
                                {
                                    oCmd.Parameters.AddWithValue("@QuoteLastModified", quoteLastModified.Value);
                                }

                                oCmd.ExecuteNonQuery();
                            }
                        }
                    }
                );
        }

        /// <summary>
        /// Saves notes for a quote without a last-modified value.
        /// </summary>
        public void SaveQuoteNotes(Guid quoteID, string quoteNotes)
        {
            m_retry.ExecuteWithRetry(
                (SqlConnection conn, SqlTransaction trans) =>
                {
                    SaveQuoteNotes(quoteID, quoteNotes, conn, null, trans);
                }
            );
        }

        /// <summary>
        /// Returns unpacked notes by quote id for the given quotes, using an IN list of quoted GUID
        /// strings.
        /// </summary>
        public Dictionary<Guid, string> GetQuoteNotesForQuotes(List<Guid> quoteIDs)
        {
            return m_retry.ExecuteWithRetry(
                (SqlConnection conn) =>
                {
                    Dictionary<Guid, string> quoteNotes = new Dictionary<Guid, string>();
                    string strSQL = "SELECT QuoteID, note FROM dbo.QuoteNotes WHERE QuoteID IN (";
                    string tempQuoteIDs = "";
                    // Ids are joined as quoted strings. For example, A and B give "'A','B'". An
                    // empty list leaves "IN ()".
                    foreach (Guid quoteID in quoteIDs)
                    {
                        if (!string.IsNullOrEmpty(tempQuoteIDs))
                        {
                            tempQuoteIDs += ",";
                        }
                        tempQuoteIDs += "'" + quoteID.ToString() + "'";
                    }
                    strSQL += tempQuoteIDs + ")";

                    using (SqlCommand oCmd = new SqlCommand(strSQL, conn))
                    {
                        using (SqlDataReader oReader = oCmd.ExecuteReader())
                        {
                            while (oReader.Read())
                            {
                                // Rows with a NULL note are skipped, so those quotes have no key
                                // in the result.
                                if (oReader["Note"] != DBNull.Value)
                                {
                                    Guid quoteID = (Guid)oReader["QuoteID"];
                                    string uncompressedNote = ZALDETIA.CommonLibrary.Zip.UnZipData((Byte[])oReader["Note"]);
                                    // Dictionary.Add throws if two rows share a QuoteID, so the
                                    // query must return at most one note per quote.
                                    quoteNotes.Add(quoteID, uncompressedNote);
                                }
                            }
                        }
                    }

                    return quoteNotes;
                }
            );
        }

        #endregion Quote Note Related Code

        #region Private Area

        #region Quote Header Parsing

        /// <summary>
        /// Copies shipping name, address, city, state, zip and phone from quote header XML into the
        /// quote. Fields whose node is missing keep their old values.
        /// </summary>
        public static void ParseShippingFromQuoteHeader(string sXML, QuoteInformation oQuote)
        {
            System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
            // A null XmlResolver stops the document from loading external DTDs or entities while
            // it parses.
            oDoc.XmlResolver = null;

            oDoc.LoadXml(sXML);

            System.Xml.XmlNode oRootNode;

            oRootNode = oDoc.DocumentElement;

            System.Xml.XmlNode oNode, oShippingNode, oAddressNode;

            if (oRootNode != null)
            {
                // Follows the root, then Shipping, then ShippingAddress. A missing level anywhere
                // leaves every shipping field unchanged.
                oShippingNode = oRootNode.SelectSingleNode("Shipping");

                if (oShippingNode != null)
                {
                    oAddressNode = oShippingNode.SelectSingleNode("ShippingAddress");

                    if (oAddressNode != null)
                    {
                        oNode = oAddressNode.SelectSingleNode("name");
                        if (oNode != null)
                        {
                            // Each field's value is the first attribute of its node, whatever that
                            // attribute is called. A node with no attributes sets the field to
                            // null.
                            oQuote.ShipName = GetAttrValue(oNode, 0);
                        }

                        oNode = oAddressNode.SelectSingleNode("address1");
                        if (oNode != null)
                        {
                            oQuote.ShipAddress1 = GetAttrValue(oNode, 0);
                        }
                        oNode = oAddressNode.SelectSingleNode("address2");
                        if (oNode != null)
                        {
                            oQuote.ShipAddress2 = GetAttrValue(oNode, 0);
                        }
                        oNode = oAddressNode.SelectSingleNode("address3");
                        if (oNode != null)
                        {
                            oQuote.ShipAddress3 = GetAttrValue(oNode, 0);
                        }

                        oNode = oAddressNode.SelectSingleNode("city");
                        if (oNode != null)
                        {
                            oQuote.ShipCity = GetAttrValue(oNode, 0);
                        }
                        oNode = oAddressNode.SelectSingleNode("state");
                        if (oNode != null)
                        {
                            oQuote.ShipState = GetAttrValue(oNode, 0);
                        }

                        oNode = oAddressNode.SelectSingleNode("zip");
                        if (oNode != null)
                        {
                            oQuote.ShipZip = GetAttrValue(oNode, 0);
                        }

                        oNode = oAddressNode.SelectSingleNode("phone");
                        if (oNode != null)
                        {
                            oQuote.ShipPhone = GetAttrValue(oNode, 0);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the value of the attribute at position Count, or null when the node has no
        /// attributes. For example, for a city node with one value attribute holding "X", Count 0
        /// returns "X".
        /// </summary>
        private static string GetAttrValue(System.Xml.XmlNode node, int Count)
        {
            System.Xml.XmlNamedNodeMap attributeMap;

            attributeMap = node.Attributes;
            // Only checks that some attribute exists, so callers use index 0, which is then always
            // in range.
            if ((attributeMap.Count > 0))
            {
                return attributeMap.Item(Count).Value;
            }
            return null;
        }

        /// <summary>
        /// Fills the shipping columns of each search row from its quote header XML, taking the
        /// plain header when present and the compressed one otherwise.
        /// </summary>
        private void ParseQuoteHeaderInformation(DataTable oSearchResults)
        {
            System.Xml.XmlDocument oDoc;
            string strHeader;
            string strCell;

            foreach (DataRow oRow in oSearchResults.Rows)
            {
                strHeader = "";
                // The header is optional. A row with neither column, or with only NULLs, keeps
                // empty shipping cells.
                if (oSearchResults.Columns.Contains("QuoteHeader") && oRow["QuoteHeader"] != DBNull.Value)
                {
                    strHeader = oRow["QuoteHeader"].ToString();
                }
                else if (oSearchResults.Columns.Contains("QuoteHeaderComp") && oRow["QuoteHeaderComp"] != DBNull.Value)
                {
                    strHeader = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])oRow["QuoteHeaderComp"]);
                }

                if ((strHeader != null && strHeader.Length > 0))
                {
                    oDoc = new System.Xml.XmlDocument();
                    oDoc.XmlResolver = null;
                    // Each row gets a new document with no resolver. LoadXml throws on a header
                    // that is not well-formed, which stops the loop.
                    oDoc.LoadXml(strHeader);
                    System.Xml.XmlNode oRootNode;
                    System.Xml.XmlNode oNode, oShippingNode, oAddressNode;

                    oRootNode = oDoc.DocumentElement;

                    if (oRootNode != null)
                    {
                        oShippingNode = oRootNode.SelectSingleNode("Shipping");
                        if (oShippingNode != null)
                        {
                            oAddressNode = oShippingNode.SelectSingleNode("ShippingAddress");
                            if (oAddressNode != null)
                            {
                                oNode = oAddressNode.SelectSingleNode("city");
                                if (oNode != null)
                                {
                                    strCell = GetAttrValue(oNode, 0);
                                    // "Shipping City" is added by the caller. "Shipping Name" and
                                    // "Shipping Address 1" are not added here, so they must
                                    // already be in the table when a header has those nodes.
                                    oRow["Shipping City"] = strCell;
                                }

                                oNode = oAddressNode.SelectSingleNode("name");
                                if (oNode != null)
                                {
                                    strCell = GetAttrValue(oNode, 0);
                                    oRow["Shipping Name"] = strCell;
                                }

                                oNode = oAddressNode.SelectSingleNode("address1");
                                if (oNode != null)
                                {
                                    strCell = GetAttrValue(oNode, 0);
                                    oRow["Shipping Address 1"] = strCell;
                                }
                            }
                        }
                    }
                }
            }
        }

        #endregion

        #endregion
    }
}
