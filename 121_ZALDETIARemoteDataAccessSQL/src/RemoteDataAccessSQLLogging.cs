/*
 * Wraps another ARemoteDataAccessSQL and forwards each member in this part of the class to it, so
 * the wrapper can stand in wherever the abstract type is expected. Each method except
 * ClearQuoteError first creates a LogMethod from the wrapped object's current MachineID, UserID
 * and ConnectionString plus a fixed method-name string, then makes the identical call inside a
 * using block. Because of the using block, the LogMethod is disposed after the inner call returns
 * or throws. Return values and out parameters come straight from the wrapped object; nothing is
 * changed, cached or retried here. Properties forward with no LogMethod scope, and the only field
 * here is the wrapped object, which must be supplied to the constructor.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Data;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.WebCommon;
using LineItemMasterStruct = System.Collections.Generic.KeyValuePair<System.Guid, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster>;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IntegrationLog;
using System.Runtime.Caching;
using System.Data.Common;
using System.Data.SqlClient;
using System.IO.Compression;
using System.Collections.Concurrent;
using ResourceSchedulingClassLibrary;
using HistoryAction = ZALDETIA.CommonLibrary.Quotation.HistoryAction;
using System.Timers;
using ResourceSchedulingDataAccess;
using System.Web;

namespace ZALDETIA.RemoteDataAccessSQL
{
    partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
    {
        /// <summary>
        /// The wrapped data access object that every member below forwards to. It is assigned in
        /// the constructor, and it holds the machine, user, connection and error state that this
        /// wrapper reads rather than keeping its own copies.
        /// </summary>
        private ARemoteDataAccessSQL m_oRemoteDataAccessSQL;

        /// <summary>
        /// Takes the object to wrap. A null argument is not checked, so construction succeeds and
        /// the first member call then throws when it dereferences the field.
        /// </summary>
        public RemoteDataAccessSQLLogging(ARemoteDataAccessSQL remoteDataAccessSQL)
        {
            // The is test also matches any subclass of this wrapper, so wrapping a logging wrapper
            // is rejected with InvalidOperationException; without it, a wrapper around a wrapper
            // would open two LogMethod scopes for every single inner call.
            if (remoteDataAccessSQL is RemoteDataAccessSQLLogging)
            {
                throw new InvalidOperationException("Cannot pass an instance of this class to itself");
            }

            m_oRemoteDataAccessSQL = remoteDataAccessSQL;
        }

        /// <summary>
        /// Forwards both get and set to the wrapped object with no logging scope. Since no copy is
        /// kept, a value set here is exactly what the next logged method hands to its LogMethod as
        /// the machine ID.
        /// </summary>
        public override Guid MachineID
        {
            get
            {
                return m_oRemoteDataAccessSQL.MachineID;
            }
            set
            {
                m_oRemoteDataAccessSQL.MachineID = value;
            }
        }

        /// <summary>
        /// Returns whatever list the wrapped object returns, making no copy, so errors added during
        /// forwarded calls show up here; clearing them goes through ClearOutputErrors below, which
        /// is logged.
        /// </summary>
        public override OutputErrorList OutputErrors
        {
            get { return m_oRemoteDataAccessSQL.OutputErrors; }
        }

        /// <summary>
        /// Plain pass-through in both directions with no logging scope, like the other properties.
        /// </summary>
        public override bool RunningFromApplication
        {
            get
            {
                return m_oRemoteDataAccessSQL.RunningFromApplication;
            }
            set
            {
                m_oRemoteDataAccessSQL.RunningFromApplication = value;
            }
        }

        /// <summary>
        /// Hands out the wrapped object's stock unit accessor directly, so calls made on that
        /// accessor do not pass through this class and get no LogMethod scope.
        /// </summary>
        public override StockUnitDataAccess.IStockUnitDataAccess StockUnitDataAccess
        {
            get
            {
                return m_oRemoteDataAccessSQL.StockUnitDataAccess;
            }
        }

        /// <summary>
        /// This property is read from the wrapped object at the start of every logged method;
        /// methods below that take their own user ID parameter pass it on but still give the
        /// LogMethod this value.
        /// </summary>
        public override Guid UserID
        {
            get
            {
                return m_oRemoteDataAccessSQL.UserID;
            }
            set
            {
                m_oRemoteDataAccessSQL.UserID = value;
            }
        }

        /// <summary>
        /// Pattern shared by the methods below: the LogMethod gets the wrapped object's MachineID,
        /// UserID and ConnectionString as they are at entry plus a fixed name; the call runs inside
        /// the using, so the scope is disposed whether it returns or throws, and the bool comes
        /// back unchanged.
        /// </summary>
        public override bool ActivePKVendorsExist(bool OnlyUsingClientDB)
        {
            // Guid is a value type, so the IDs are copied into the LogMethod at this point; a
            // change the inner call makes to UserID does not alter what this scope was given.
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ActivePKVendorsExist"))
            {
                return m_oRemoteDataAccessSQL.ActivePKVendorsExist(OnlyUsingClientDB);
            }
        }

        /// <summary>
        /// This overload and the next pass the same name string, so the LogMethod alone cannot tell
        /// whether the VersionID form was used.
        /// </summary>
        public override void AddClientGroupingToCustomGroup(List<Guid> ChildIDs, Guid ParentID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddClientGroupingToCustomGroup"))
            {
                m_oRemoteDataAccessSQL.AddClientGroupingToCustomGroup(ChildIDs, ParentID);
            }
        }

        /// <summary>
        /// Same as the two-argument form with VersionID handed through untouched; the ChildIDs list
        /// is passed as the caller's reference, not copied.
        /// </summary>
        public override void AddClientGroupingToCustomGroup(List<Guid> ChildIDs, Guid ParentID, int VersionID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddClientGroupingToCustomGroup"))
            {
                m_oRemoteDataAccessSQL.AddClientGroupingToCustomGroup(ChildIDs, ParentID, VersionID);
            }
        }

        /// <summary>
        /// The brand list goes to the wrapped object as the caller's own reference; an empty or
        /// null list is not checked here and is left to the wrapped implementation.
        /// </summary>
        public override void AddClientsToBrands(Guid ClientID, List<int> lBrands)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddClientsToBrands"))
            {
                m_oRemoteDataAccessSQL.AddClientsToBrands(ClientID, lBrands);
            }
        }

        /// <summary>
        /// The parameter named UserID hides the property inside this method, but the LogMethod line
        /// names m_oRemoteDataAccessSQL.UserID explicitly, so the scope gets the wrapped object's
        /// current user, not the user being added to brands.
        /// </summary>
        public override void AddUsersToBrands(Guid UserID, List<int> lBrands)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddUsersToBrands"))
            {
                m_oRemoteDataAccessSQL.AddUsersToBrands(UserID, lBrands);
            }
        }

        /// <summary>
        /// Both AddClientToCustomGroup overloads share one logged name; the VersionID form differs
        /// only in the extra argument, which it hands through.
        /// </summary>
        public override void AddClientToCustomGroup(List<Guid> ClientIDs, Guid GroupID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddClientToCustomGroup"))
            {
                m_oRemoteDataAccessSQL.AddClientToCustomGroup(ClientIDs, GroupID);
            }
        }

        public override void AddClientToCustomGroup(List<Guid> ClientIDs, Guid GroupID, int VersionID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddClientToCustomGroup"))
            {
                m_oRemoteDataAccessSQL.AddClientToCustomGroup(ClientIDs, GroupID, VersionID);
            }
        }

        /// <summary>
        /// userID goes only to the call; the LogMethod receives the wrapped object's UserID
        /// property, which need not equal this argument.
        /// </summary>
        public override void AddContact(ClientsStruct oCD, Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddContact"))
            {
                m_oRemoteDataAccessSQL.AddContact(oCD, userID);
            }
        }

        /// <summary>
        /// All seven arguments go through in their declared order and the bool from the wrapped
        /// object is returned as is; the two integration ID strings may be null and are not checked
        /// here.
        /// </summary>
        public override bool AddCustomGroupToClientGroupings(Guid GroupID, string GroupBackendName, string GroupType, bool ExcludeFromVendorExport, int GroupHierarchyID, string IntegrationID, string IntegrationID2)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddCustomGroupToClientGroupings"))
            {
                return m_oRemoteDataAccessSQL.AddCustomGroupToClientGroupings(GroupID, GroupBackendName, GroupType, ExcludeFromVendorExport, GroupHierarchyID, IntegrationID, IntegrationID2);
            }
        }

        public override void AddEditDiscountCode(CommonLibrary.NameValue.DiscountCode DiscountCode)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddEditDiscountCode"))
            {
                m_oRemoteDataAccessSQL.AddEditDiscountCode(DiscountCode);
            }
        }

        /// <summary>
        /// The message object is passed by reference; this method adds only the logging scope
        /// around the call and makes no choice of its own.
        /// </summary>
        public override void AddEditMessageOfTheDay(clsMessageOfTheDay MOTD)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddEditMessageOfTheDay"))
            {
                m_oRemoteDataAccessSQL.AddEditMessageOfTheDay(MOTD);
            }
        }

        /// <summary>
        /// This method and the next are separate entry points with distinct logged names, one
        /// taking a preferences list and the other a byte array; neither converts into the other
        /// here.
        /// </summary>
        public override void AddEditPKTestGroupAttributes(int groupID, clsPreferencesList attributes)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddEditPKTestGroupAttributes"))
            {
                m_oRemoteDataAccessSQL.AddEditPKTestGroupAttributes(groupID, attributes);
            }
        }

        /// <summary>
        /// The byte array reference is passed on, not copied, so the wrapped call sees the caller's
        /// buffer.
        /// </summary>
        public override void AddEditPKTestGroupAttributesComp(int groupID, byte[] attributes)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddEditPKTestGroupAttributesComp"))
            {
                m_oRemoteDataAccessSQL.AddEditPKTestGroupAttributesComp(groupID, attributes);
            }
        }

        /// <summary>
        /// The date and ID are value types copied into the call; no range check on either is made
        /// at this layer.
        /// </summary>
        public override void AddExclusionDate(DateTime date, int ID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddExclusionDate"))
            {
                m_oRemoteDataAccessSQL.AddExclusionDate(date, ID);
            }
        }

        /// <summary>
        /// This overload and the next share the logged name AddHashCodeAuditRecord; the one with
        /// Note forwards to the wrapped four-argument overload, not to the three-argument one.
        /// </summary>
        public override void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddHashCodeAuditRecord"))
            {
                m_oRemoteDataAccessSQL.AddHashCodeAuditRecord(LineItemMasterID, HashCode, XML);
            }
        }

        public override void AddHashCodeAuditRecord(Guid LineItemMasterID, string HashCode, string XML, string Note)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddHashCodeAuditRecord"))
            {
                m_oRemoteDataAccessSQL.AddHashCodeAuditRecord(LineItemMasterID, HashCode, XML, Note);
            }
        }

        /// <summary>
        /// The log object is handed to the wrapped object unchanged; nothing from the LogMethod
        /// scope is added to it here.
        /// </summary>
        public override void AddIntegrationLog(ZALDETIA.IntegrationLog.IntegrationLog log)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddIntegrationLog"))
            {
                m_oRemoteDataAccessSQL.AddIntegrationLog(log);
            }
        }

        /// <summary>
        /// userID is passed on as data for the history entry; the LogMethod still takes its user
        /// from the wrapped object's UserID.
        /// </summary>
        public override void AddLineItemMasterBomUpdateHistory(Guid QuoteID, Guid LineItemID, Guid userID, int MasterNumber, int MinorNumber, int pkVersion)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddLineItemMasterBomUpdateHistory"))
            {
                m_oRemoteDataAccessSQL.AddLineItemMasterBomUpdateHistory(QuoteID, LineItemID, userID, MasterNumber, MinorNumber, pkVersion);
            }
        }

        /// <summary>
        /// MasterNumber and MinorNumber pass through unvalidated; unlike the method above, this one
        /// has no pkVersion argument to forward.
        /// </summary>
        public override void AddLineItemMasterVerificationHoldHistory(Guid QuoteID, Guid LineItemID, Guid userID, int MasterNumber, int MinorNumber)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddLineItemMasterVerificationHoldHistory"))
            {
                m_oRemoteDataAccessSQL.AddLineItemMasterVerificationHoldHistory(QuoteID, LineItemID, userID, MasterNumber, MinorNumber);
            }
        }

        /// <summary>
        /// Whatever LockResult the wrapped call produces reaches the caller as is; this class adds
        /// no retry or conflict handling of its own.
        /// </summary>
        public override LockResult AddLock(Lock oLock)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddLock"))
            {
                return m_oRemoteDataAccessSQL.AddLock(oLock);
            }
        }

        /// <summary>
        /// The int produced by the wrapped object is passed back without change.
        /// </summary>
        public override int AddNewClientGroupVersion(Guid GroupID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddNewClientGroupVersion"))
            {
                return m_oRemoteDataAccessSQL.AddNewClientGroupVersion(GroupID);
            }
        }     
        
        /// <summary>
        /// projectID is an out parameter, so the wrapped call must assign it; the LogMethod is
        /// disposed after the call completes and before the bool and ID reach the caller.
        /// </summary>
        public override bool AddOrSaveProject(ProjectData project, out int projectID, System.DateTime lastServerUpdate)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddOrSaveProject"))
            {
                return m_oRemoteDataAccessSQL.AddOrSaveProject(project, out projectID, lastServerUpdate);
            }
        }

        /// <summary>
        /// Sits among the Add methods but logs under its own name SaveSetupCharges; the list and
        /// quote ID go through unchanged.
        /// </summary>
        public override void SaveSetupCharges(ZALDETIA.CommonLibrary.Quotation.SetupChargeList alList, Guid QuoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveSetupCharges"))
            {
                m_oRemoteDataAccessSQL.SaveSetupCharges(alList, QuoteID);
            }
        }

        /// <summary>
        /// Returns the int produced by the wrapped object; no value is computed here, and the same
        /// holds for the two methods that follow.
        /// </summary>
        public override int AddPKTest(PKTest Test)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddPKTest"))
            {
                return m_oRemoteDataAccessSQL.AddPKTest(Test);
            }
        }

        public override int AddPKTestGroup(PKTestGroup Group)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddPKTestGroup"))
            {
                return m_oRemoteDataAccessSQL.AddPKTestGroup(Group);
            }
        }

        /// <summary>
        /// Same forwarding as AddPKTest; the pricing profile object is passed by reference.
        /// </summary>
        public override int AddPricingProfile(PricingProfile pricingProfile)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddPricingProfile"))
            {
                return m_oRemoteDataAccessSQL.AddPricingProfile(pricingProfile);
            }
        }

        public override bool AddQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddQuote"))
            {
                return m_oRemoteDataAccessSQL.AddQuote(oQD);
            }
        }

        /// <summary>
        /// Both AddQuote overloads log under one name; this one also forwards the out
        /// quoteHistoryID, which the wrapped call assigns before this method returns.
        /// </summary>
        public override bool AddQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, out Guid quoteHistoryID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddQuote"))
            {
                return m_oRemoteDataAccessSQL.AddQuote(oQD, out quoteHistoryID);
            }
        }

        /// <summary>
        /// The expandable field list is passed on whole, so any per-item work happens in the
        /// wrapped object.
        /// </summary>
        public override bool AddQuoteHeaderExpandableFields(ZALDETIA.CommonLibrary.QuoteHeaderExpandableFieldList oList)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddQuoteHeaderExpandableFields"))
            {
                return m_oRemoteDataAccessSQL.AddQuoteHeaderExpandableFields(oList);
            }
        }

        /// <summary>
        /// machineID and userID here are data for the call; the LogMethod still uses the wrapped
        /// object's own MachineID and UserID, so the two pairs can differ.
        /// </summary>
        public override void AddQuoteToUserAndMachine(Guid quoteID, DateTime quoteLastModified, Guid machineID, Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddQuoteToUserAndMachine"))
            {
                m_oRemoteDataAccessSQL.AddQuoteToUserAndMachine(quoteID, quoteLastModified, machineID, userID);
            }
        }
        /// <summary>
        /// Three overloads share the AddSmartLineItemMaster name; each forwards to the wrapped
        /// overload with the same parameter list rather than to a shorter one.
        /// </summary>
        public override bool AddSmartLineItemMaster(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddSmartLineItemMaster"))
            {
                return m_oRemoteDataAccessSQL.AddSmartLineItemMaster(QuoteID, oIM);
            }
        }

        public override bool AddSmartLineItemMaster(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, Guid quoteHistoryID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddSmartLineItemMaster"))
            {
                return m_oRemoteDataAccessSQL.AddSmartLineItemMaster(QuoteID, oIM, quoteHistoryID);
            }
        }

       /// <summary>
       /// The three Nullable arguments are passed on as given, so null reaches the wrapped object
       /// as null and no default is chosen at this layer.
       /// </summary>
       public override bool AddSmartLineItemMaster(Guid QuoteID, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, Guid quoteHistoryID, 
           bool ForceSaveAllLines, Nullable<DateTime> quoteLastModified, Nullable<HistoryAction> overrideHistoryAction,
           Nullable<QuoteHashCodeTypeVersion> quoteHashCodeTypeVersion)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddSmartLineItemMaster"))
            {
                return m_oRemoteDataAccessSQL.AddSmartLineItemMaster(QuoteID, oIM, quoteHistoryID, ForceSaveAllLines, 
                    quoteLastModified, overrideHistoryAction, quoteHashCodeTypeVersion);
            }
        }

        public override bool AddSmartQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, Guid gUserID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddSmartQuote"))
            {
                return m_oRemoteDataAccessSQL.AddSmartQuote(oQD, gUserID);
            }
        }

        /// <summary>
        /// Both bool-returning AddSmartQuote overloads log under the same name; this one
        /// additionally passes back the out history ID set by the wrapped call.
        /// </summary>
        public override bool AddSmartQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, Guid gUserID, out Guid quoteHistoryID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddSmartQuote"))
            {
                return m_oRemoteDataAccessSQL.AddSmartQuote(oQD, gUserID, out quoteHistoryID);
            }
        }

        /// <summary>
        /// Returns void and fills four out values; all four are assigned by the wrapped call inside
        /// the using, and if that call throws the LogMethod is still disposed.
        /// </summary>
        public override void AddSmartQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQD, Nullable<HistoryAction> historyAction, out Guid quoteHistoryID, out bool wasLikelyFirstSave, 
            out DateTime quoteLastModified, out DateTime existingQuoteLastModified)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddSmartQuote"))
            {
                m_oRemoteDataAccessSQL.AddSmartQuote(oQD, historyAction, out quoteHistoryID, out wasLikelyFirstSave, out quoteLastModified, out existingQuoteLastModified);
            }
        }

        /// <summary>
        /// The template list goes through by reference and the wrapped bool is returned unchanged.
        /// </summary>
        public override bool AddTemplates(ZALDETIA.CommonLibrary.clsTemplateList oList)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddTemplates"))
            {
                return m_oRemoteDataAccessSQL.AddTemplates(oList);
            }
        }

        /// <summary>
        /// The address, body, subject and calendar strings are passed on unchanged; no address
        /// parsing or empty-string check happens at this layer.
        /// </summary>
        public override void AddToEmailQueue(Guid lineItemID, string fromAddress, string toAddresses, string body, string subject, string calendarText)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AddToEmailQueue"))
            {
                m_oRemoteDataAccessSQL.AddToEmailQueue(lineItemID, fromAddress, toAddresses, body, subject, calendarText);
            }
        }

        /// <summary>
        /// Takes no arguments, so the machine, user and connection values given to the LogMethod
        /// are the only context attached to this call.
        /// </summary>
        public override bool AllBandsHasPKDLLListFile()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AllBandsHasPKDLLListFile"))
            {
                return m_oRemoteDataAccessSQL.AllBandsHasPKDLLListFile();
            }
        }

        public override bool AreParentChildClientRelationshipsUsed()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "AreParentChildClientRelationshipsUsed"))
            {
                return m_oRemoteDataAccessSQL.AreParentChildClientRelationshipsUsed();
            }
        }

        /// <summary>
        /// Single-quote and list forms share the name BuildQuoteTree, and loadChildren is passed
        /// through in both.
        /// </summary>
        public override QuoteLimitedInfo BuildQuoteTree(Guid QuoteID, bool loadChildren)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "BuildQuoteTree"))
            {
                return m_oRemoteDataAccessSQL.BuildQuoteTree(QuoteID, loadChildren);
            }
        }

        /// <summary>
        /// The list form returns the wrapped object's QuoteLimitedInfoList; an empty ID list is not
        /// special-cased here.
        /// </summary>
        public override QuoteLimitedInfoList BuildQuoteTree(List<Guid> QuoteIDs, bool loadChildren)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "BuildQuoteTree"))
            {
                return m_oRemoteDataAccessSQL.BuildQuoteTree(QuoteIDs, loadChildren);
            }
        }

        /// <summary>
        /// UserContext is an int passed through as is, and the appointment object is the caller's
        /// reference.
        /// </summary>
        public override void CancelAppointment(AppointmentObject oAppointment, int UserContext)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CancelAppointment"))
            {
                m_oRemoteDataAccessSQL.CancelAppointment(oAppointment, UserContext);
            }
        }

        /// <summary>
        /// Cancel and complete verification hold are separate forwards with separate logged names;
        /// this one needs only the quote ID.
        /// </summary>
        public override void CancelQuoteVerificationHold(Guid QuoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CancelQuoteVerificationHold"))
            {
                m_oRemoteDataAccessSQL.CancelQuoteVerificationHold(QuoteID);
            }
        }

        /// <summary>
        /// The DuplicateClientList comes straight from the wrapped object without filtering.
        /// </summary>
        public override DuplicateClientList CheckForDuplicateClients(ClientData client)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CheckForDuplicateClients"))
            {
                return m_oRemoteDataAccessSQL.CheckForDuplicateClients(client);
            }
        }

        public override bool CheckForPKVersion(Guid VersionID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CheckForPKVersion"))
            {
                return m_oRemoteDataAccessSQL.CheckForPKVersion(VersionID);
            }
        }

        /// <summary>
        /// The hash code data object is passed on and the wrapped result list is returned without
        /// inspection.
        /// </summary>
        public override LineItemMasterHashCodeReturnDataList CheckLineItemMasterUnitHashCodes(LineItemMasterHashCodeData data)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CheckLineItemMasterUnitHashCodes"))
            {
                return m_oRemoteDataAccessSQL.CheckLineItemMasterUnitHashCodes(data);
            }
        }

        public override bool CheckUserAccessToResourceSchedules(Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CheckUserAccessToResourceSchedules"))
            {
                return m_oRemoteDataAccessSQL.CheckUserAccessToResourceSchedules(userID);
            }
        }

        /// <summary>
        /// The date list goes in and the wrapped object's list comes back; this layer neither
        /// filters nor sorts either one.
        /// </summary>
        public override List<DateTime> CheckUserAvailability(Guid userID, List<DateTime> dateTimes)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CheckUserAvailability"))
            {
                return m_oRemoteDataAccessSQL.CheckUserAvailability(userID, dateTimes);
            }
        }

        /// <summary>
        /// Parameterless maintenance call whose whole effect lies in the wrapped object; this
        /// method only opens and closes the scope around it, as does the next one.
        /// </summary>
        public override void CleanUpDuplicateSecuritySettings()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CleanUpDuplicateSecuritySettings"))
            {
                m_oRemoteDataAccessSQL.CleanUpDuplicateSecuritySettings();
            }
        }

        public override void CleanupUnusedImagePaths()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CleanupUnusedImagePaths"))
            {
                m_oRemoteDataAccessSQL.CleanupUnusedImagePaths();
            }
        }

        /// <summary>
        /// Forwards only ClearCache; it does not also call ClearPKCache, which has its own method
        /// and logged name below.
        /// </summary>
        public override void ClearCache()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClearCache"))
            {
                m_oRemoteDataAccessSQL.ClearCache();
            }
        }

        /// <summary>
        /// Unlike reading OutputErrors, which has no scope, clearing the errors runs inside a
        /// LogMethod.
        /// </summary>
        public override void ClearOutputErrors()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClearOutputErrors"))
            {
                m_oRemoteDataAccessSQL.ClearOutputErrors();
            }
        }

        public override void ClearPKCache()
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClearPKCache"))
            {
                m_oRemoteDataAccessSQL.ClearPKCache();
            }
        }

        /// <summary>
        /// Has no logging scope of its own. It goes through this class's
        /// UpdateQuoteErrorStatusAndMessage with None and a null message rather than calling the
        /// inner layer directly, so clearing an error is the same as writing a no-error status.
        /// </summary>
        public override void ClearQuoteError(Guid QuoteID)
        {
            UpdateQuoteErrorStatusAndMessage(QuoteID, QuoteErrors.None, null);
        }

        /// <summary>
        /// Unlike ClearQuoteError above, which routes through UpdateQuoteErrorStatusAndMessage,
        /// this goes straight to the wrapped ClearQuoteFlag under its own scope.
        /// </summary>
        public override void ClearQuoteFlag(Guid QuoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClearQuoteFlag"))
            {
                m_oRemoteDataAccessSQL.ClearQuoteFlag(QuoteID);
            }
        }

        /// <summary>
        /// The grouping object is passed by reference and the existence check runs in the wrapped
        /// object.
        /// </summary>
        public override bool ClientGroupingVersionExists(ClientGroupingForAdmin ClientGroup)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClientGroupingVersionExists"))
            {
                return m_oRemoteDataAccessSQL.ClientGroupingVersionExists(ClientGroup);
            }
        }

        public override bool ClientHasUserWithTwoStepSecurity(Guid clientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClientHasUserWithTwoStepSecurity"))
            {
                return m_oRemoteDataAccessSQL.ClientHasUserWithTwoStepSecurity(clientID);
            }
        }

        public override int ClientNoteCount(Guid ClientID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClientNoteCount"))
            {
                return m_oRemoteDataAccessSQL.ClientNoteCount(ClientID);
            }
        }

        /// <summary>
        /// The NoteType overload forwards to the wrapped two-argument overload; both overloads log
        /// as ClientNoteCount.
        /// </summary>
        public override int ClientNoteCount(Guid ClientID, ClientNoteTypes NoteType)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClientNoteCount"))
            {
                return m_oRemoteDataAccessSQL.ClientNoteCount(ClientID, NoteType);
            }
        }

        /// <summary>
        /// Both flags pass through unchanged; this method does not reject any combination of them.
        /// </summary>
        public override bool ClientRelationshipExists(Guid clientID, bool checkForParent, bool checkForChildren)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClientRelationshipExists"))
            {
                return m_oRemoteDataAccessSQL.ClientRelationshipExists(clientID, checkForParent, checkForChildren);
            }
        }

        public override void CompleteAppointment(AppointmentObject oAppointment, int UserContext)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CompleteAppointment"))
            {
                m_oRemoteDataAccessSQL.CompleteAppointment(oAppointment, UserContext);
            }
        }

        /// <summary>
        /// Also passes a userID for the hold completion, which is not the user given to the
        /// LogMethod.
        /// </summary>
        public override void CompleteQuoteVerificationHold(Guid QuoteID, Guid userID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CompleteQuoteVerificationHold"))
            {
                m_oRemoteDataAccessSQL.CompleteQuoteVerificationHold(QuoteID, userID);
            }
        }

        /// <summary>
        /// The DataTable built by the wrapped object is returned as is, and the destination IDs go
        /// through as the caller's list.
        /// </summary>
        public override DataTable CopyBrandVersionRulesForClient(Guid clientID, List<Guid> destinationClientIDs, VersionType RuleType, bool includeInactiveRules)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CopyBrandVersionRulesForClient"))
            {
                return m_oRemoteDataAccessSQL.CopyBrandVersionRulesForClient(clientID, destinationClientIDs, RuleType, includeInactiveRules);
            }
        }

        public override DataTable CopyCentralizedProductFilterRulesForClient(Guid clientID, List<Guid> destinationClientIDs)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CopyCentralizedProductFilterRulesForClient"))
            {
                return m_oRemoteDataAccessSQL.CopyCentralizedProductFilterRulesForClient(clientID, destinationClientIDs);
            }
        }

        /// <summary>
        /// This count and the next differ only in which wrapped method they reach; each returns the
        /// wrapped int unchanged.
        /// </summary>
        public override int CountWorkflowStatusUsedByGroup(int StatusID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CountWorkflowStatusUsedByGroup"))
            {
                return m_oRemoteDataAccessSQL.CountWorkflowStatusUsedByGroup(StatusID);
            }
        }

        public override int CountWorkflowStatusUsedByQuote(int StatusID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CountWorkflowStatusUsedByQuote"))
            {
                return m_oRemoteDataAccessSQL.CountWorkflowStatusUsedByQuote(StatusID);
            }
        }
    }
}
