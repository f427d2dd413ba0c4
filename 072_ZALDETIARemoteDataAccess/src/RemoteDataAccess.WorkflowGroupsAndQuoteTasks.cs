/*
 * Part of the RemoteDataAccess class that reaches the secure web service for workflow groups,
 * workflow tasks, quote workflow records, notifications, line item details and unavailable dates.
 * Each public method locks the instance and calls a private counterpart with the same name plus a
 * "P" suffix. If that call returns InvalidSessionID, the public method calls LoginUser and tries
 * once more. Each private counterpart first gets the service proxy and its version from
 * GetSecureServices. It serializes outgoing objects and compresses them for that version, and on
 * Success it decompresses the reply and loads it into the caller's objects. Failures come back as
 * ReturnCodes, not as exceptions, and any out or ref data is left as it was.
 */
using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;
using System.Xml;
using System.Globalization;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// The RemoteDataAccess class exposes methods that make web service calls to all remote web services that the application uses to
    /// obtain data.
    /// </summary>
    /// 
    public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
    {
        #region New
        /// <summary>
        /// Gets every workflow group into alGroups. The caller always receives a new list object,
        /// even when the returned code is a failure.
        /// </summary>
        public ReturnCodes GetAllWorkflowGroups(ref WorkflowGroupList alGroups)
        {
            // Locking on the instance serializes every public call in this class. A session
            // refresh by LoginUser and the retry that follows therefore cannot interleave with
            // another thread's call on the same object.
            lock (this)
            {
                // The list is created here, before the first attempt. The private method loads it
                // only on Success, so after any failure the caller holds an empty list rather than
                // null or stale data.
                alGroups = new WorkflowGroupList();
                ReturnCodes code = GetAllWorkflowGroupsP(ref alGroups);
                // Only InvalidSessionID triggers a retry, and only once. Any other failure code,
                // or a failed login, is returned as is. The same pattern repeats in every public
                // method below.
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetAllWorkflowGroupsP(ref alGroups);
                }
                return code;
            }
        }

        private ReturnCodes GetAllWorkflowGroupsP(ref WorkflowGroupList alGroups)
        {
            // The service fills this string through ref. It stays empty unless the call succeeds.
            string sGroups = string.Empty;
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            // When this returns false, code already holds the failure from obtaining the service.
            // It is returned without any web call, and an InvalidSessionID code there also leads to
            // the login retry.
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // The reply is a compressed serialization. It is only usable after DecompressData,
                // so it is decoded only when the code is Success.
                code = ss.GetAllWorkflowGroups(ref sGroups);
                if (code == ReturnCodes.Success)
                {
                    sGroups = DecompressData(sGroups);
                    // Loads the decompressed text into the list created by the public method.
                    alGroups.LoadSerialization(sGroups);
                }
            }
            return code;
        }

        /// <summary>
        /// Fetches one workflow group by ID into oGroup. oGroup is replaced by a new object on
        /// every attempt, whatever the caller passed in.
        /// </summary>
        public ReturnCodes GetWorkflowGroup(int groupID, ref WorkflowGroup oGroup)
        {
            lock (this)
            {
                ReturnCodes code = GetWorkflowGroupP(groupID, ref oGroup);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetWorkflowGroupP(groupID, ref oGroup);
                }
                return code;
            }
        }

        private ReturnCodes GetWorkflowGroupP(int groupID, ref WorkflowGroup oGroup)
        {
            string sGroup = string.Empty;
            // oGroup is replaced before the service is reached, so the caller loses its old
            // reference even when the call fails. On failure it gets an unloaded WorkflowGroup.
            oGroup = new WorkflowGroup();
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // sGroup is sent empty and returned filled by the service.
                code = ss.GetWorkflowGroup(groupID, ref sGroup);
                if (code == ReturnCodes.Success)
                {
                    sGroup = DecompressData(sGroup);
                    oGroup.LoadSerialization(sGroup);
                }
            }
            return code;
        }

        /// <summary>
        /// Sends oGroup to the service. groupID is passed by ref so the service can hand back the
        /// ID it stored the group under.
        /// </summary>
        public ReturnCodes SaveWorkflowGroup(WorkflowGroup oGroup, ref int groupID)
        {
            lock (this)
            {
                ReturnCodes code = SaveWorkflowGroupP(oGroup, ref groupID);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = SaveWorkflowGroupP(oGroup, ref groupID);
                }
                return code;
            }
        }

        private ReturnCodes SaveWorkflowGroupP(WorkflowGroup oGroup, ref int groupID)
        {
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            // The version from GetSecureServices is needed before serializing, because
            // CompressData takes it. Building the payload therefore has to come after this call.
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // The group is serialized, then compressed for the secure service at the version
                // just obtained. The same pair of arguments is used for every outgoing payload in
                // this file.
                string sGroup = CompressData(oGroup.GetSerialization(), ServiceType.SecureService, siWSVersion10);
                // groupID goes to the service by ref, so its value after the call is whatever the
                // service leaves there.
                code = ss.SaveWorkflowGroup(sGroup, ref groupID);
            }
            return code;
        }

        /// <summary>
        /// Asks the service how many tasks use the given workflow group. count is passed straight
        /// through by ref.
        /// </summary>
        public ReturnCodes GetCountTasksWithWorkflowGroup(int groupID, ref int count)
        {
            lock (this)
            {
                ReturnCodes code = GetCountTasksWithWorkflowGroupP(groupID, ref count);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetCountTasksWithWorkflowGroupP(groupID, ref count);
                }
                return code;
            }
        }

        private ReturnCodes GetCountTasksWithWorkflowGroupP(int groupID, ref int count)
        {
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // count is set only if the service call is reached. If GetSecureServices fails,
                // the caller's value stays as it was.
                code = ss.GetCountTasksWithWorkflowGroup(groupID, ref count);
            }
            return code;
        }

        /// <summary>
        /// Asks the service for a task count keyed by taskID. As with the group count, count passes
        /// through by ref.
        /// </summary>
        public ReturnCodes GetCountTasksWithTaskID(int taskID, ref int count)
        {
            lock (this)
            {
                ReturnCodes code = GetCountTasksWithTaskIDP(taskID, ref count);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetCountTasksWithTaskIDP(taskID, ref count);
                }
                return code;
            }
        }

        private ReturnCodes GetCountTasksWithTaskIDP(int taskID, ref int count)
        {
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // No payload is built here: the ID and the ref count go to the service directly,
                // and the reply needs no decompression.
                code = ss.GetCountTasksWithTaskID(taskID, ref count);
            }
            return code;
        }

        /// <summary>
        /// Deletes a workflow group by ID on the service side. Only a ReturnCodes value comes back.
        /// </summary>
        public ReturnCodes DeleteWorkflowGroup(int groupID)
        {
            lock (this)
            {
                ReturnCodes code = DeleteWorkflowGroupP(groupID);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = DeleteWorkflowGroupP(groupID);
                }

                return code;
            }
        }

        /// <summary>
        /// The delete is a single service call with the raw ID. No data is serialized in either
        /// direction.
        /// </summary>
        private ReturnCodes DeleteWorkflowGroupP(int groupID)
        {
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                code = ss.DeleteWorkflowGroup(groupID);
            }
            return code;
        }

        /// <summary>
        /// Deletes a task by ID through the same lock-and-retry pattern.
        /// </summary>
        public ReturnCodes DeleteTask(int taskID)
        {
            lock (this)
            {
                ReturnCodes code = DeleteTaskP(taskID);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = DeleteTaskP(taskID);
                }
                return code;
            }
        }

        private ReturnCodes DeleteTaskP(int taskID)
        {
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                code = ss.DeleteTask(taskID);
            }
            return code;
        }

        /// <summary>
        /// Sends the quote data in oQuote and receives the matching Workflow in oWorkflow. One
        /// string carries the request out and the reply back.
        /// </summary>
        public ReturnCodes FindWorkflow(QuoteWFInfo oQuote, ref Workflow oWorkflow)
        {
            lock (this)
            {
                ReturnCodes code = FindWorkflowP(oQuote, ref oWorkflow);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = FindWorkflowP(oQuote, ref oWorkflow);
                }
                return code;
            }
        }

        private ReturnCodes FindWorkflowP(QuoteWFInfo oQuote, ref Workflow oWorkflow)
        {
            // oWorkflow is replaced on every attempt, so after a failure the caller holds an empty
            // Workflow.
            oWorkflow = new Workflow();
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // sQuote starts as the compressed serialization of the quote. Because it is passed
                // by ref, the service overwrites it with the serialized workflow.
                string sQuote = CompressData(oQuote.GetSerialization(), ServiceType.SecureService, siWSVersion10);
                code = ss.FindWorkflow(ref sQuote);
                if (code == ReturnCodes.Success)
                {
                    // After a successful call, sQuote no longer holds the quote. It holds the
                    // compressed workflow, which is decompressed and loaded into oWorkflow.
                    sQuote = DecompressData(sQuote);
                    oWorkflow.LoadSerialization(sQuote);
                }
            }
            return code;
        }

        /// <summary>
        /// Saves quote workflow data and updates the caller's quote object with the tasks and task
        /// links the service returns.
        /// </summary>
        public ReturnCodes SaveQuoteWFInfo(QuoteWFInfo quote)
        {
            lock (this)
            {
                ReturnCodes code = SaveQuoteWFInfoP(quote);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = SaveQuoteWFInfoP(quote);
                }
                return code;
            }
        }

        private ReturnCodes SaveQuoteWFInfoP(QuoteWFInfo oQuote)
        {
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // The outgoing quote is compressed. The same string variable is then reused by ref
                // for the service's reply.
                string sQuote = CompressData(oQuote.GetSerialization(), ServiceType.SecureService, siWSVersion10);
                code = ss.SaveQuoteWFInfo(ref sQuote);
                if (code == ReturnCodes.Success)
                {
                    // The reply is loaded into a separate object so that only its Tasks and
                    // TaskLinks are taken. All other fields of the caller's oQuote keep their
                    // local values.
                    QuoteWFInfo q = new QuoteWFInfo();
                    sQuote = DecompressData(sQuote);
                    q.LoadSerialization(sQuote);
                    // Both collections are cleared before AddRange, so they end up as exact copies
                    // of the service's result. They do not gain duplicates of the tasks already
                    // held locally.
                    oQuote.Tasks.Clear();
                    oQuote.TaskLinks.Clear();
                    oQuote.Tasks.AddRange(q.Tasks);
                    oQuote.TaskLinks.AddRange(q.TaskLinks);
                }
            }
            return code;
        }

        /// <summary>
        /// Deletes the stored quote workflow data for one quote ID.
        /// </summary>
        public ReturnCodes DeleteQuoteWFInfo(Guid quoteID)
        {
            lock (this)
            {
                ReturnCodes code = DeleteQuoteWFInfoP(quoteID);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = DeleteQuoteWFInfoP(quoteID);
                }
                return code;
            }
        }

        /// <summary>
        /// Only the Guid is sent, with no serialization. The method returns what the service
        /// reports.
        /// </summary>
        private ReturnCodes DeleteQuoteWFInfoP(Guid quoteID)
        {
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                code = ss.DeleteQuoteWFInfo(quoteID);
            }
            return code;
        }

        /// <summary>
        /// Gets all quote workflow records. As with GetAllWorkflowGroups, the list is created
        /// before the first attempt and stays empty on failure.
        /// </summary>
        public ReturnCodes GetAllQuoteWFInfos(ref QuoteWFInfoList alQuotes)
        {
            lock (this)
            {
                alQuotes = new QuoteWFInfoList();
                ReturnCodes code = GetAllQuoteWFInfosP(ref alQuotes);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetAllQuoteWFInfosP(ref alQuotes);
                }
                return code;
            }
        }

        private ReturnCodes GetAllQuoteWFInfosP(ref QuoteWFInfoList alQuotes)
        {
            string sQuotes = string.Empty;
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // The service fills sQuotes by ref. It is decompressed and loaded only when the
                // code is Success.
                code = ss.GetAllQuoteWFInfos(ref sQuotes);
                if (code == ReturnCodes.Success)
                {
                    sQuotes = DecompressData(sQuotes);
                    alQuotes.LoadSerialization(sQuotes);
                }
            }
            return code;
        }

        /// <summary>
        /// Gets one page of a user's quote workflow records, sorted by eOption. iStartIndex and
        /// iPageLength go to the service unchanged, so any paging rules are applied there.
        /// </summary>
        public ReturnCodes GetQuoteWFInfosForUser(Guid userID, bool manufacturer, int iStartIndex, int iPageLength, QuoteWFInfoSortOptions eOption, ref QuoteWFInfoList alQuotes)
        {
            lock (this)
            {
                alQuotes = new QuoteWFInfoList();
                ReturnCodes code = GetQuoteWFInfosForUserP(userID, manufacturer, iStartIndex, iPageLength, eOption, ref alQuotes);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetQuoteWFInfosForUserP(userID, manufacturer, iStartIndex, iPageLength, eOption, ref alQuotes);
                }
                return code;
            }
        }

        private ReturnCodes GetQuoteWFInfosForUserP(Guid userID, bool manufacturer, int iStartIndex, int iPageLength, QuoteWFInfoSortOptions eOption, ref QuoteWFInfoList alQuotes)
        {
            string sQuotes = string.Empty;
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // The sort option travels as its underlying integer value. The enum's numeric
                // values must therefore match what the service expects.
                code = ss.GetQuoteWFInfosForUser(userID, manufacturer, iStartIndex, iPageLength, (int)eOption, ref sQuotes);
                if (code == ReturnCodes.Success)
                {
                    sQuotes = DecompressData(sQuotes);
                    alQuotes.LoadSerialization(sQuotes);
                }
            }
            return code;
        }

        /// <summary>
        /// Gets one page of quote tasks for a user, limited to the given workflow group IDs. Unlike
        /// the other list getters, the list is created in the private method, so each attempt
        /// starts with a new one.
        /// </summary>
        public ReturnCodes GetQuoteTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, QuoteTaskSortOptions eOption, ref QuoteTaskList alTasks)
        {
            lock (this)
            {
                ReturnCodes code = GetQuoteTasksForUserP(userID, manufacturer, groupIDs, bShowInactive, bShowFinished, iStartIndex, iPageLength, eOption, ref alTasks);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetQuoteTasksForUserP(userID, manufacturer, groupIDs, bShowInactive, bShowFinished, iStartIndex, iPageLength, eOption, ref alTasks);
                }
                return code;
            }
        }

        private ReturnCodes GetQuoteTasksForUserP(Guid userID, bool manufacturer, List<int> groupIDs, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, QuoteTaskSortOptions eOption, ref QuoteTaskList alTasks)
        {
            string sTasks = string.Empty;
            // alTasks is replaced at the start of every attempt, before the service is reached.
            // The caller gets an empty list when the call fails.
            alTasks = new QuoteTaskList();
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // The group ID filter is not a separate argument. It is serialized, compressed and
                // sent in sTasks, the same ref string through which the service returns the task
                // list.
                sTasks = CompressData(BaseSerializationHelper.GetSerialization(groupIDs), ServiceType.SecureService, siWSVersion10);
                // eOption is sent as its integer value. After a successful call, sTasks holds the
                // compressed task list instead of the group IDs.
                code = ss.GetQuoteTasksForUser(userID, manufacturer, bShowInactive, bShowFinished, iStartIndex, iPageLength, (int)eOption, ref sTasks);
                if (code == ReturnCodes.Success)
                {
                    sTasks = DecompressData(sTasks);
                    alTasks.LoadSerialization(sTasks);
                }
            }
            return code;
        }

        /// <summary>
        /// Gets a user's custom process quote tasks, filtered by workflow groups, brands and sales
        /// territories.
        /// </summary>
        public ReturnCodes GetCustomProcessQuoteTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs, List<int> brandIDs, List<int> salesTerritories, ref QuoteTaskList alTasks)
        {
            lock (this)
            {
                alTasks = new QuoteTaskList();
                ReturnCodes code = GetCustomProcessQuoteTasksForUserP(userID, manufacturer, groupIDs, brandIDs, salesTerritories, ref alTasks);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetCustomProcessQuoteTasksForUserP(userID,
                            manufacturer, groupIDs, brandIDs, salesTerritories, ref alTasks);
                }
                return code;
            }
        }

        private ReturnCodes GetCustomProcessQuoteTasksForUserP(Guid userID, bool manufacturer, List<int> groupIDs,
            List<int> brandIDs, List<int> salesTerritories, ref QuoteTaskList alTasks)
        {
            string sTasks = string.Empty;
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // Only the group IDs are compressed, and they ride in the ref string that also
                // carries the reply. The brand and territory lists go as plain serialized strings
                // in their own arguments.
                sTasks = CompressData(BaseSerializationHelper.GetSerialization(groupIDs), ServiceType.SecureService, siWSVersion10);
                string brandXML = BaseSerializationHelper.GetSerialization(brandIDs);
                string salesXML = BaseSerializationHelper.GetSerialization(salesTerritories);
                // sTasks is sent with the compressed group IDs and, on success, comes back as the
                // compressed task list decoded just below.
                code = ss.GetCustomProcessQuoteTasksForUser(userID, manufacturer, brandXML, salesXML, ref sTasks);
                if (code == ReturnCodes.Success)
                {
                    sTasks = DecompressData(sTasks);
                    alTasks.LoadSerialization(sTasks);
                }
            }
            return code;
        }

        /// <summary>
        /// Gets a user's custom process workflow tasks into a WorkflowTaskList created before the
        /// first attempt.
        /// </summary>
        public ReturnCodes GetCustomProcessTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs, ref WorkflowTaskList alTasks)
        {
            lock(this)
            {
                alTasks = new WorkflowTaskList();
                ReturnCodes code = GetCustomProcessTasksForUserP(userID, manufacturer, groupIDs, ref alTasks);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetCustomProcessTasksForUserP(userID, manufacturer, groupIDs, ref alTasks);
                }
                return code;
            }
        }

        private ReturnCodes GetCustomProcessTasksForUserP(Guid userID, bool manufacturer, List<int> groupIDs, ref WorkflowTaskList alTasks)
        {
            string sTasks = string.Empty;
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // As in the other task queries, the serialized group IDs are compressed into the
                // same ref string the service replies through.
                sTasks = CompressData(BaseSerializationHelper.GetSerialization(groupIDs), ServiceType.SecureService, siWSVersion10);
                code = ss.GetCustomProcessTasksForUser(userID, manufacturer, ref sTasks);
                if (code == ReturnCodes.Success)
                {
                    sTasks = DecompressData(sTasks);
                    alTasks.LoadSerialization(sTasks);
                }
            }
            return code;
        }

        /// <summary>
        /// Gets the number, description and child-line flag of one line item. Which service method
        /// is used depends on the version returned by GetSecureServices.
        /// </summary>
        public ReturnCodes GetLineItemInfo(Guid gLineItemID, ref string sLineItemNumber, ref string sLineItemDesc, ref bool isLineItemChildLine)
        {
            lock (this)
            {
                ReturnCodes code = GetLineItemInfoP(gLineItemID, ref sLineItemNumber, ref sLineItemDesc, ref isLineItemChildLine);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetLineItemInfoP(gLineItemID, ref sLineItemNumber, ref sLineItemDesc, ref isLineItemChildLine);

                }
                return code;
            }
        }

        private ReturnCodes GetLineItemInfoP(Guid gLineItemID, ref string sLineItemNumber, ref string sLineItemDesc, ref bool isLineItemChildLine)
        {
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // siWSVersion10 is a nullable int. A null version makes this comparison false in
                // C#, so null takes the versioned path below, the same as version 2 or later.
                if (siWSVersion10 < 2) 
                {
                    // The older service method returns only the number and description.
                    // isLineItemChildLine is not touched on this path and keeps whatever value the
                    // caller passed in.
                    code = ss.GetLineItemInfo(gLineItemID, ref sLineItemNumber, ref sLineItemDesc);
                    return code;
                }

                // Versioned web service method for web service version 2 and later.

                GetLineItemInfoInputParams input = new GetLineItemInfoInputParams
                {
                    LineItemID = gLineItemID
                };

                string outputXml;
                // The input is sent as a serialized parameter object, and the result comes back as
                // plain XML through an out parameter. Unlike the other replies in this file, it is
                // not passed through DecompressData.
                code = ss.GetLineItemInfoVersioned(input.GetSerialization(), out outputXml);

                if (code == ReturnCodes.Success)
                {
                    GetLineItemInfoOutputParams output = new GetLineItemInfoOutputParams();
                    output.LoadSerialization(outputXml);
                    // Missing values in the reply are turned into empty strings, so on success the
                    // caller never receives null for the number or description.
                    sLineItemNumber = output.LineNumber ?? string.Empty;
                    sLineItemDesc = output.LineDescription ?? string.Empty;
                    isLineItemChildLine = output.IsChildLine;
                }
            }
            return code;
        }

        /// <summary>
        /// Gets the notification count for the current session's user. No user ID is passed.
        /// </summary>
        public ReturnCodes GetNotificationsCountForUser(out int count)
        {
            lock (this)
            {
                ReturnCodes code = GetNotificationsCountForUserP(out count);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetNotificationsCountForUserP(out count);
                }
                return code;
            }
        }

        /// <summary>
        /// Gets a user's notifications into a list created before the first attempt, which stays
        /// empty on failure.
        /// </summary>
        public ReturnCodes GetNotificationsForUser(Guid userID, bool manufacturer, ref NotificationList alNotes)
        {
            lock (this)
            {
                alNotes = new NotificationList();
                ReturnCodes code = GetNotificationsForUserP(userID, manufacturer, ref alNotes);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetNotificationsForUserP(userID, manufacturer, ref alNotes);
                }
                return code;
            }
        }

        private ReturnCodes GetNotificationsCountForUserP(out int count)
        {
            // count is set to zero first because an out parameter must be assigned on every path.
            // When GetSecureServices fails, the caller therefore sees zero.
            count = 0;

            ReturnCodes code;
            SecureServices ss;
            // No initializer is needed here: the out argument of GetSecureServices assigns it.
            int? siWSVersion10;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                code = ss.GetNotificationsCountForUser(out count);
            }
            return code;
        }
        private ReturnCodes GetNotificationsForUserP(Guid userID, bool manufacturer, ref NotificationList alNotes)
        {
            string sNotes = string.Empty;
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // sNotes is filled by ref and, on Success, decompressed into alNotes.
                code = ss.GetNotificationsForUser(userID, manufacturer, ref sNotes);
                if (code == ReturnCodes.Success)
                {
                    sNotes = DecompressData(sNotes);
                    alNotes.LoadSerialization(sNotes);
                }
            }
            return code;
        }

        /// <summary>
        /// Gets the quote workflow record for one quote ID. oQuote is replaced with a new object
        /// before the first attempt, so a failed call leaves the caller with an empty record.
        /// </summary>
        public ReturnCodes GetQuoteWFInfo(Guid quoteID, ref QuoteWFInfo oQuote)
        {
            lock (this)
            {
                oQuote = new QuoteWFInfo();
                ReturnCodes code = GetQuoteWFInfoP(quoteID, ref oQuote);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetQuoteWFInfoP(quoteID, ref oQuote);
                }
                return code;
            }
        }

        private ReturnCodes GetQuoteWFInfoP(Guid quoteID, ref QuoteWFInfo oQuote)
        {
            string sQuote = string.Empty;
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // The reply string is decompressed and loaded into the object created by the
                // public method only when the code is Success.
                code = ss.GetQuoteWFInfo(quoteID, ref sQuote);
                if (code == ReturnCodes.Success)
                {
                    sQuote = DecompressData(sQuote);
                    oQuote.LoadSerialization(sQuote);
                }
            }
            return code;
        }

        /// <summary>
        /// Stores a list of unavailable dates for the given license ID through the same
        /// lock-and-retry pattern.
        /// </summary>
        public ReturnCodes SaveWorkflowUnavailableDates(List<DateTime> alDates, int licenseID)
        {
            lock (this)
            {
                ReturnCodes code = SaveWorkflowUnavailableDatesP(alDates, licenseID);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = SaveWorkflowUnavailableDatesP(alDates, licenseID);
                }
                return code;
            }
        }
        private ReturnCodes SaveWorkflowUnavailableDatesP(List<DateTime> alDates, int licenseID)
        {
            string sDateTimeSet = string.Empty;
            ReturnCodes code;
            SecureServices ss;
            int? siWSVersion10 = null;
            if (GetSecureServices(out ss, out siWSVersion10, out code))
            {
                // The dates are written as XML: a root UnavailableDates element holding one
                // UnavailableDate element per entry, in list order. An empty list produces just
                // the root element with no children.
                StringBuilder sb = new StringBuilder();
                System.Xml.XmlWriter xmlW = System.Xml.XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
                xmlW.WriteStartElement("UnavailableDates");
                foreach (DateTime dt in alDates)
                {
                    xmlW.WriteStartElement("UnavailableDate");
                    // Each date is formatted with the invariant culture, whose general format is
                    // month/day/year followed by 24-hour time. The text therefore does not depend
                    // on the client machine's regional settings.
                    xmlW.WriteString(dt.ToString(CultureInfo.InvariantCulture));
                    xmlW.WriteEndElement();
                }

                xmlW.WriteEndElement();
                // The writer must be flushed and closed before sb.ToString(). Otherwise buffered
                // output, including the root element's closing tag, could be missing from the
                // string.
                xmlW.Flush();
                xmlW.Close();

                // The finished XML is compressed for the secure service version, like the other
                // outgoing payloads, and sent with the license ID.
                sDateTimeSet = CompressData(sb.ToString(), ServiceType.SecureService, siWSVersion10);
                code = ss.SaveWorkflowUnavailableDates(sDateTimeSet, licenseID);
            }
            return code;
        }

        /// <summary>
        /// Reads the unavailable dates for a license into alDates. Unlike the list-loading getters
        /// above, this method does not create a new list before calling, so the caller's list
        /// reference is passed on as is.
        /// </summary>
        public ReturnCodes GetWorkflowUnavailableDates(int licenseID, ref List<DateTime> alDates)
        {
            lock (this)
            {
                ReturnCodes code = GetWorkflowUnavailableDatesP(licenseID, ref alDates);
                if (code == ReturnCodes.InvalidSessionID)
                {
                    code = LoginUser();
                    if (code == ReturnCodes.Success)
                        code = GetWorkflowUnavailableDatesP(licenseID, ref alDates);
                }
                return code;
            }
        }

        #endregion
    }
}
