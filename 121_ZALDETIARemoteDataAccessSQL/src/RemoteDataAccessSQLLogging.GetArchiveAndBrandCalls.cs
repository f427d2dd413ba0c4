/*
 * Forwards each data-access call to the inner m_oRemoteDataAccessSQL object and wraps that call in
 * a LogMethod scope. Every override here follows the same steps. It builds a LogMethod from the
 * inner object's MachineID, UserID and ConnectionString plus a literal method name. It then calls
 * the inner member of the same name with the same arguments and returns the result unchanged. The
 * using block disposes the scope after the inner call ends, whether that call returns or throws.
 * This wrapper never checks, copies or converts arguments or results, so nulls and empty results
 * reach the caller exactly as the inner object produced them.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;
using MindFusion.Scheduling.WinForms;
using ResourceSchedulingClassLibrary;

namespace ZALDETIA.RemoteDataAccessSQL
{
	internal partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
	{
		/// <summary>
		/// ParentID is passed on untouched. Any check of whether it refers to an existing parent is
		/// left to the inner implementation, because this override adds no guard of its own.
		/// </summary>
		public override ZALDETIA.IntegrationLog.ServerProcessingAuditMessageList GetAllServerProcessingAuditMessages(System.Guid ParentID)
		{
			// The three identity values are read from the inner object on every call, not cached
			// in this wrapper. A change to the inner object's MachineID, UserID or
			// ConnectionString between calls therefore shows up in the next scope. The constructor
			// receives only the method name and none of the argument values.
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllServerProcessingAuditMessages"))
			{
				// The result is stored in a local so that the return happens inside the using
				// block. C# evaluates the return value first and then disposes oLog before control
				// reaches the caller, so the scope covers the full inner call.
				ZALDETIA.IntegrationLog.ServerProcessingAuditMessageList objTemp = this.m_oRemoteDataAccessSQL.GetAllServerProcessingAuditMessages(ParentID);
				// If the inner call throws, this line is never reached. The using block still
				// disposes oLog as the exception leaves the method. There is no catch, so the
				// caller receives the original exception unchanged.
				return objTemp;
			}
		}
		/// <summary>
		/// customProcess is forwarded as given. Calls with true and with false both use the name
		/// "GetAllTasks", so the scope name alone cannot tell the two cases apart.
		/// </summary>
		public override ZALDETIA.CommonLibrary.TaskList GetAllTasks(System.Boolean customProcess)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllTasks"))
			{
				ZALDETIA.CommonLibrary.TaskList objTemp = this.m_oRemoteDataAccessSQL.GetAllTasks(customProcess);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.clsTemplateList GetAllTemplatesForClientID(System.Guid ClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllTemplatesForClientID"))
			{
				ZALDETIA.CommonLibrary.clsTemplateList objTemp = this.m_oRemoteDataAccessSQL.GetAllTemplatesForClientID(ClientID);
				return objTemp;
			}
		}
		/// <summary>
		/// eContext is forwarded without validation. C# enums can hold values outside their
		/// declared members, and such a value would reach the inner call as well.
		/// </summary>
		public override ZALDETIA.CommonLibrary.TouchTimeDataList GetAllTouchTimeData(ZALDETIA.CommonLibrary.TouchTimesContext eContext, System.Int32 licenseID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllTouchTimeData"))
			{
				ZALDETIA.CommonLibrary.TouchTimeDataList objTemp = this.m_oRemoteDataAccessSQL.GetAllTouchTimeData(eContext, licenseID);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.TouchTimeList GetAllTouchTimes(System.Int32 licenseID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllTouchTimes"))
			{
				ZALDETIA.CommonLibrary.TouchTimeList objTemp = this.m_oRemoteDataAccessSQL.GetAllTouchTimes(licenseID);
				return objTemp;
			}
		}
		/// <summary>
		/// This method and GetAllSubReports below return the same list type. They differ only in
		/// the inner member called and the name string, so a copy-paste edit must change both the
		/// string and the call together.
		/// </summary>
		public override ZALDETIA.CommonLibrary.ActiveReportList GetAllUnitTestActiveReports()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllUnitTestActiveReports"))
			{
				ZALDETIA.CommonLibrary.ActiveReportList objTemp = this.m_oRemoteDataAccessSQL.GetAllUnitTestActiveReports();
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.ActiveReportList GetAllSubReports()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllSubReports"))
			{
				ZALDETIA.CommonLibrary.ActiveReportList objTemp = this.m_oRemoteDataAccessSQL.GetAllSubReports();
				return objTemp;
			}
		}
		/// <summary>
		/// Whatever the inner lookup returns for reportID, including null, goes back to the caller.
		/// Callers must handle the case where no report was found, because this wrapper supplies no
		/// default.
		/// </summary>
		public override ZALDETIA.CommonLibrary.ActiveReport GetReport(System.Guid reportID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetReport"))
			{
				ZALDETIA.CommonLibrary.ActiveReport objTemp = this.m_oRemoteDataAccessSQL.GetReport(reportID);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.Favorites GetAllUserFavorites(System.Guid userID, System.Boolean loandUnitConfiguration, System.Boolean LoadUnitDrawing)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllUserFavorites"))
			{
				ZALDETIA.CommonLibrary.Favorites objTemp = this.m_oRemoteDataAccessSQL.GetAllUserFavorites(userID, loandUnitConfiguration, LoadUnitDrawing);
				return objTemp;
			}
		}
		/// <summary>
		/// Both GetAllUsers overloads pass the same name string "GetAllUsers" to LogMethod, so
		/// scopes from the two cannot be told apart by name. This overload returns a clsUserList;
		/// the one below returns a DataTable.
		/// </summary>
		public override ZALDETIA.User.clsUserList GetAllUsers()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllUsers"))
			{
				ZALDETIA.User.clsUserList objTemp = this.m_oRemoteDataAccessSQL.GetAllUsers();
				return objTemp;
			}
		}
		public override System.Data.DataTable GetAllUsers(System.Int32 resourceGroupID, System.Boolean allowExternalUsers, System.Int32 licenseID)
		{
			// The arguments must stay in the declared order. The two ints sit on either side of
			// the bool, and swapping resourceGroupID with licenseID would still compile while
			// querying with the wrong values.
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllUsers"))
			{
				DataTable objTemp = this.m_oRemoteDataAccessSQL.GetAllUsers(resourceGroupID, allowExternalUsers, licenseID);
				return objTemp;
			}
		}
		/// <summary>
		/// The declared return type is an interface, so the inner object may hand back a lazily
		/// evaluated sequence. If it does, the real work runs when the caller iterates, which
		/// happens after oLog has been disposed. In that case the scope covers only the creation of
		/// the sequence, not its enumeration.
		/// </summary>
		public override IEnumerable<ZALDETIA.User.clsUser> GetAllUsersForSync()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllUsersForSync"))
			{
				IEnumerable<ZALDETIA.User.clsUser> objTemp = this.m_oRemoteDataAccessSQL.GetAllUsersForSync();
				return objTemp;
			}
		}
		public override System.Data.DataSet GetAllValidClientsLockup()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllValidClientsLockup"))
			{
				// The DataSet reference is returned exactly as received; no copy is made here.
				// Anything the caller changes in it affects the same instance the inner call
				// produced.
				System.Data.DataSet objTemp = this.m_oRemoteDataAccessSQL.GetAllValidClientsLockup();
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.Inventory.VendorLimitedInfoList GetAllVendorsLimitedInfo()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllVendorsLimitedInfo"))
			{
				ZALDETIA.CommonLibrary.Inventory.VendorLimitedInfoList objTemp = this.m_oRemoteDataAccessSQL.GetAllVendorsLimitedInfo();
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.WarrantyList GetAllWarranties()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllWarranties"))
			{
				ZALDETIA.CommonLibrary.WarrantyList objTemp = this.m_oRemoteDataAccessSQL.GetAllWarranties();
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.WarrantyLengthList GetAllWarrantyLengths()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllWarrantyLengths"))
			{
				ZALDETIA.CommonLibrary.WarrantyLengthList objTemp = this.m_oRemoteDataAccessSQL.GetAllWarrantyLengths();
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.WorkflowGroupList GetAllWorkflowGroups()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllWorkflowGroups"))
			{
				ZALDETIA.CommonLibrary.WorkflowGroupList objTemp = this.m_oRemoteDataAccessSQL.GetAllWorkflowGroups();
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.WorkflowList GetAllWorkflows(System.Boolean bCustomProcess)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAllWorkflows"))
			{
				ZALDETIA.CommonLibrary.WorkflowList objTemp = this.m_oRemoteDataAccessSQL.GetAllWorkflows(bCustomProcess);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.ApplicationsList GetApplications()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetApplications"))
			{
				ZALDETIA.CommonLibrary.ApplicationsList objTemp = this.m_oRemoteDataAccessSQL.GetApplications();
				return objTemp;
			}
		}
		/// <summary>
		/// licenseID scopes the query on the inner side. The DataTable comes back as is, and its
		/// columns are whatever the inner implementation defines.
		/// </summary>
		public override System.Data.DataTable GetAppointmentCancellationReasons(System.Int32 licenseID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAppointmentCancellationReasons"))
			{
				DataTable objTemp = this.m_oRemoteDataAccessSQL.GetAppointmentCancellationReasons(licenseID);
				return objTemp;
			}
		}
		public override System.Collections.Generic.List<AppointmentObject> GetAppointmentsForQuote(System.Guid gQuoteID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAppointmentsForQuote"))
			{
				List<AppointmentObject> objTemp = this.m_oRemoteDataAccessSQL.GetAppointmentsForQuote(gQuoteID);
				return objTemp;
			}
		}
		/// <summary>
		/// GetArchiveApplicationErrors and GetArchiveDMOAutomationErrors below take the same search
		/// and source arguments. They differ only in the inner member called, the name string and
		/// the list type returned.
		/// </summary>
		public override ZALDETIA.CommonLibrary.ArchiveApplicationErrorList GetArchiveApplicationErrors(ZALDETIA.CommonLibrary.ArchiveLogSearch search, ZALDETIA.CommonLibrary.ArchiveLogViewSource source)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetArchiveApplicationErrors"))
			{
				ZALDETIA.CommonLibrary.ArchiveApplicationErrorList objTemp = this.m_oRemoteDataAccessSQL.GetArchiveApplicationErrors(search, source);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.ArchiveDMOAutomationErrorList GetArchiveDMOAutomationErrors(ZALDETIA.CommonLibrary.ArchiveLogSearch search, ZALDETIA.CommonLibrary.ArchiveLogViewSource source)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetArchiveDMOAutomationErrors"))
			{
				ZALDETIA.CommonLibrary.ArchiveDMOAutomationErrorList objTemp = this.m_oRemoteDataAccessSQL.GetArchiveDMOAutomationErrors(search, source);
				return objTemp;
			}
		}
		public override System.String GetArchiveQuoteNumber(System.Guid QuoteID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetArchiveQuoteNumber"))
			{
				string objTemp = this.m_oRemoteDataAccessSQL.GetArchiveQuoteNumber(QuoteID);
				return objTemp;
			}
		}
		/// <summary>
		/// Unlike the two archive error queries above, this one takes only the source and no search
		/// criteria. The users it lists are therefore not narrowed by any ArchiveLogSearch.
		/// </summary>
		public override System.Collections.Generic.List<System.String> GetArchiveUsers(ZALDETIA.CommonLibrary.ArchiveLogViewSource source)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetArchiveUsers"))
			{
				System.Collections.Generic.List<System.String> objTemp = this.m_oRemoteDataAccessSQL.GetArchiveUsers(source);
				return objTemp;
			}
		}
		public override System.String GetAttributeSignOffDisclaimer()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAttributeSignOffDisclaimer"))
			{
				string objTemp = this.m_oRemoteDataAccessSQL.GetAttributeSignOffDisclaimer();
				return objTemp;
			}
		}
		/// <summary>
		/// The inner call returns an Int32 value type, which is copied out of objTemp. This method
		/// has no null case, so a failed lookup can only appear as whatever int the inner object
		/// chooses or as an exception.
		/// </summary>
		public override System.Int32 GetAutoProcessStatus()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAutoProcessStatus"))
			{
				System.Int32 objTemp = this.m_oRemoteDataAccessSQL.GetAutoProcessStatus();
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.VersionFilterRuleList GetAvailableBrandVersionsByClient(System.Guid clientID, System.Int32 brandID, System.Int32 PKVersion)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAvailableBrandVersionsByClient"))
			{
				ZALDETIA.CommonLibrary.VersionFilterRuleList objTemp = this.m_oRemoteDataAccessSQL.GetAvailableBrandVersionsByClient(clientID, brandID, PKVersion);
				return objTemp;
			}
		}
		/// <summary>
		/// dtStart and dtEnd go straight to the inner call. This wrapper makes no check that the
		/// start precedes the end, so a reversed range is passed on as given.
		/// </summary>
		public override System.Collections.Generic.List<DateStyle> GetAvailableSchedulePercentages(System.DateTime dtStart, System.DateTime dtEnd, System.Int32 iResourceGroupID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetAvailableSchedulePercentages"))
			{
				List<DateStyle> objTemp = this.m_oRemoteDataAccessSQL.GetAvailableSchedulePercentages(dtStart, dtEnd, iResourceGroupID);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.BaseLineDataList GetBaseLineSessionInfo()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBaseLineSessionInfo"))
			{
				ZALDETIA.CommonLibrary.BaseLineDataList objTemp = this.m_oRemoteDataAccessSQL.GetBaseLineSessionInfo();
				return objTemp;
			}
		}
		/// <summary>
		/// All six arguments are positional and forwarded in declared order. Two are Guids and two
		/// are bools, so swapping a same-typed pair here would compile silently. Keep this call
		/// aligned with the parameter list when editing either one.
		/// </summary>
		public override ZALDETIA.CommonLibrary.BaseQuoteHeaderAvailableData GetBaseQuoteHeaderAvailableData(System.Guid ClientID, System.Guid ClientShippingAddressID, System.Boolean IsManufacturer, System.Boolean HaveQuote, System.DateTime discountDate, System.Int32 QuotePromotionID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBaseQuoteHeaderAvailableData"))
			{
				ZALDETIA.CommonLibrary.BaseQuoteHeaderAvailableData objTemp = this.m_oRemoteDataAccessSQL.GetBaseQuoteHeaderAvailableData(ClientID, ClientShippingAddressID, IsManufacturer, HaveQuote, discountDate, QuotePromotionID);
				return objTemp;
			}
		}
		public override System.String GetBomXML(System.Guid lineItemID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBomXML"))
			{
				string objTemp = this.m_oRemoteDataAccessSQL.GetBomXML(lineItemID);
				return objTemp;
			}
		}
		/// <summary>
		/// brandIDs is passed by reference as the same list instance. An empty or null list reaches
		/// the inner call unchanged, and numberOfBrands is forwarded with no range check.
		/// </summary>
		public override System.Collections.Generic.Dictionary<System.Int32, System.Int32> GetBrandByHighestPKVersion(System.Collections.Generic.List<System.Int32> brandIDs, System.Int32 numberOfBrands)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandByHighestPKVersion"))
			{
				System.Collections.Generic.Dictionary<System.Int32, System.Int32> objTemp = this.m_oRemoteDataAccessSQL.GetBrandByHighestPKVersion(brandIDs, numberOfBrands);
				return objTemp;
			}
		}
		/// <summary>
		/// This overload and the one below share the name string "GetBrandIDs". The parameterless
		/// form takes no ConfiguratorType or PKVersion filter, while the two-argument form forwards
		/// both ints in order.
		/// </summary>
		public override System.Collections.Generic.List<System.Int32> GetBrandIDs()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandIDs"))
			{
				System.Collections.Generic.List<System.Int32> objTemp = this.m_oRemoteDataAccessSQL.GetBrandIDs();
				return objTemp;
			}
		}
		public override System.Collections.Generic.List<System.Int32> GetBrandIDs(System.Int32 ConfiguratorType, System.Int32 PKVersion)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandIDs"))
			{
				System.Collections.Generic.List<System.Int32> objTemp = this.m_oRemoteDataAccessSQL.GetBrandIDs(ConfiguratorType, PKVersion);
				return objTemp;
			}
		}
		public override System.Collections.Generic.List<System.Int32> GetBrandIDsHasPKDLLListFile()
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandIDsHasPKDLLListFile"))
			{
				System.Collections.Generic.List<System.Int32> objTemp = this.m_oRemoteDataAccessSQL.GetBrandIDsHasPKDLLListFile();
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.Brands.CPBrandList GetBrandLimitedInfo(System.Int32 ConfiguratorType, System.Int32 PKVersion)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandLimitedInfo"))
			{
				ZALDETIA.CommonLibrary.Brands.CPBrandList objTemp = this.m_oRemoteDataAccessSQL.GetBrandLimitedInfo(ConfiguratorType, PKVersion);
				return objTemp;
			}
		}
		public override System.String GetBrandName(System.Int32 ConfiguratorType, System.Int32 PKVersion, System.Int32 BrandID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandName"))
			{
				string objTemp = this.m_oRemoteDataAccessSQL.GetBrandName(ConfiguratorType, PKVersion, BrandID);
				return objTemp;
			}
		}
		public override System.Collections.Generic.Dictionary<System.Int32, System.Int32> GetBrandPKVersions(System.Int32 ConfiguratorType, System.Int32 PKVersion)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandPKVersions"))
			{
				System.Collections.Generic.Dictionary<System.Int32, System.Int32> objTemp = this.m_oRemoteDataAccessSQL.GetBrandPKVersions(ConfiguratorType, PKVersion);
				return objTemp;
			}
		}
		/// <summary>
		/// ClientID is a Nullable Guid and is forwarded without unwrapping. A call made without a
		/// client reaches the inner method as null, not as a default Guid, so the inner side
		/// decides what a missing client means.
		/// </summary>
		public override System.Collections.Generic.List<System.Int32> GetBrandsAllowed(ZALDETIA.CommonLibrary.Brands.BrandFilterType BrandFilter, System.Guid userID, System.Nullable<System.Guid> ClientID, System.Boolean ActiveBrandsOnly)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandsAllowed"))
			{
				System.Collections.Generic.List<System.Int32> objTemp = this.m_oRemoteDataAccessSQL.GetBrandsAllowed(BrandFilter, userID, ClientID, ActiveBrandsOnly);
				return objTemp;
			}
		}
		/// <summary>
		/// Each pair in the result ties an int key to a WinForms CheckState. CheckState can be
		/// Checked, Unchecked or Indeterminate, so each entry carries a three-way state rather than
		/// a plain bool.
		/// </summary>
		public override System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<System.Int32, System.Windows.Forms.CheckState>> GetBrandsAllowedForClientGrouping(System.Guid clientGroupingID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandsAllowedForClientGrouping"))
			{
				System.Collections.Generic.List<System.Collections.Generic.KeyValuePair<System.Int32, System.Windows.Forms.CheckState>> objTemp = this.m_oRemoteDataAccessSQL.GetBrandsAllowedForClientGrouping(clientGroupingID);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.Brands.CPBrandList GetBrandsAndVersionsForClient(System.Guid clientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandsAndVersionsForClient"))
			{
				ZALDETIA.CommonLibrary.Brands.CPBrandList objTemp = this.m_oRemoteDataAccessSQL.GetBrandsAndVersionsForClient(clientID);
				return objTemp;
			}
		}
		/// <summary>
		/// This is the only override in the file that returns nothing; its results come back
		/// through three ref parameters. Passing them with ref lets the inner method read the
		/// caller's current values and assign new ones directly to the caller's variables.
		/// </summary>
		public override void GetBrandsToClientsAndGroupings(System.Int32 brandID, ref ZALDETIA.CommonLibrary.ClientsList clients, ref ZALDETIA.CommonLibrary.ClientGroupingForAdminList groupings, ref System.Nullable<System.Int32> hierarchyID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandsToClientsAndGroupings"))
			{
				// With no objTemp and no return, the using block ends right after this call and
				// disposes oLog. By then the inner method has already written any new values into
				// clients, groupings and hierarchyID.
				this.m_oRemoteDataAccessSQL.GetBrandsToClientsAndGroupings(brandID, ref clients, ref groupings, ref hierarchyID);
			}
		}
		public override ZALDETIA.CommonLibrary.VersionFilterRuleList GetBrandVersionFilteringRules(System.Guid ClientID, ZALDETIA.CommonLibrary.VersionType RuleType)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandVersionFilteringRules"))
			{
				ZALDETIA.CommonLibrary.VersionFilterRuleList objTemp = this.m_oRemoteDataAccessSQL.GetBrandVersionFilteringRules(ClientID, RuleType);
				return objTemp;
			}
		}
		/// <summary>
		/// The result maps a client Guid to that client's rule list, so one integration ID can
		/// yield rules for several clients. IntegrationID is a string, and null or empty values are
		/// forwarded without checks.
		/// </summary>
		public override System.Collections.Generic.Dictionary<System.Guid, System.Collections.Generic.List<ZALDETIA.CommonLibrary.VersionFilterRule>> GetBrandVersionFilteringRulesByClientIntegrationID(System.String IntegrationID, ZALDETIA.CommonLibrary.VersionType RuleType)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandVersionFilteringRulesByClientIntegrationID"))
			{
				System.Collections.Generic.Dictionary<System.Guid, System.Collections.Generic.List<ZALDETIA.CommonLibrary.VersionFilterRule>> objTemp = this.m_oRemoteDataAccessSQL.GetBrandVersionFilteringRulesByClientIntegrationID(IntegrationID, RuleType);
				return objTemp;
			}
		}
		public override System.Collections.Generic.List<System.Guid> GetBrandVersionFilterRuleClientGroupings(System.Int32 RuleID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandVersionFilterRuleClientGroupings"))
			{
				System.Collections.Generic.List<System.Guid> objTemp = this.m_oRemoteDataAccessSQL.GetBrandVersionFilterRuleClientGroupings(RuleID);
				return objTemp;
			}
		}
		/// <summary>
		/// This method and GetBrandVersionFilterRuleClientGroupings above take the same RuleID.
		/// They return separate Guid lists, one for clients and one for client groupings, so a
		/// caller needing both must make two calls, each with its own scope.
		/// </summary>
		public override System.Collections.Generic.List<System.Guid> GetBrandVersionFilterRuleClients(System.Int32 RuleID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBrandVersionFilterRuleClients"))
			{
				System.Collections.Generic.List<System.Guid> objTemp = this.m_oRemoteDataAccessSQL.GetBrandVersionFilterRuleClients(RuleID);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.BusinessSegmentList GetBusinessSegments(System.String Code)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBusinessSegments"))
			{
				ZALDETIA.CommonLibrary.BusinessSegmentList objTemp = this.m_oRemoteDataAccessSQL.GetBusinessSegments(Code);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.BusinessSegmentList GetBusinessSegmentsForUser(System.Guid userID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetBusinessSegmentsForUser"))
			{
				ZALDETIA.CommonLibrary.BusinessSegmentList objTemp = this.m_oRemoteDataAccessSQL.GetBusinessSegmentsForUser(userID);
				return objTemp;
			}
		}
		/// <summary>
		/// id is a plain int forwarded as is. The returned CenterpointViewDB may be null if the
		/// inner lookup finds nothing; this wrapper supplies no default.
		/// </summary>
		public override ZALDETIA.CommonLibrary.CenterpointViewDB GetCenterpointView(System.Int32 id)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetCenterpointView"))
			{
				ZALDETIA.CommonLibrary.CenterpointViewDB objTemp = this.m_oRemoteDataAccessSQL.GetCenterpointView(id);
				return objTemp;
			}
		}
		public override System.Collections.Generic.Dictionary<System.Int32, System.Int32> GetCentralizedProductFilterRuleVersions(System.Guid userID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetCentralizedProductFilterRuleVersions"))
			{
				System.Collections.Generic.Dictionary<System.Int32, System.Int32> objTemp = this.m_oRemoteDataAccessSQL.GetCentralizedProductFilterRuleVersions(userID);
				return objTemp;
			}
		}
		public override System.Collections.Generic.List<System.Guid> GetChildClientIDs(System.Guid ParentClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetChildClientIDs"))
			{
				System.Collections.Generic.List<System.Guid> objTemp = this.m_oRemoteDataAccessSQL.GetChildClientIDs(ParentClientID);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.NameValue.NameGUIDList GetChildClients(System.Boolean IsManufacturer)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetChildClients"))
			{
				ZALDETIA.CommonLibrary.NameValue.NameGUIDList objTemp = this.m_oRemoteDataAccessSQL.GetChildClients(IsManufacturer);
				return objTemp;
			}
		}
		public override System.Data.DataSet GetClientAddressList(System.Guid ClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientAddressList"))
			{
				System.Data.DataSet objTemp = this.m_oRemoteDataAccessSQL.GetClientAddressList(ClientID);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.Clients GetClientBasicInfo(System.Guid clientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientBasicInfo"))
			{
				ZALDETIA.CommonLibrary.Clients objTemp = this.m_oRemoteDataAccessSQL.GetClientBasicInfo(clientID);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.Clients GetClientBilling(System.Guid ClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientBilling"))
			{
				ZALDETIA.CommonLibrary.Clients objTemp = this.m_oRemoteDataAccessSQL.GetClientBilling(ClientID);
				return objTemp;
			}
		}
		/// <summary>
		/// GetClientBilling above returns a Clients object, while this variant returns a raw
		/// DataSet for the same ClientID. Each has its own name string, so their scopes stay
		/// distinct.
		/// </summary>
		public override System.Data.DataSet GetClientBilling2(System.Guid ClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientBilling2"))
			{
				System.Data.DataSet objTemp = this.m_oRemoteDataAccessSQL.GetClientBilling2(ClientID);
				return objTemp;
			}
		}
		/// <summary>
		/// The return type is a list, not a single Guid, so callers must expect zero, one or
		/// several clients for one IntegrationID.
		/// </summary>
		public override System.Collections.Generic.List<System.Guid> GetClientByClientIntegrationID(System.String IntegrationID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientByClientIntegrationID"))
			{
				System.Collections.Generic.List<System.Guid> objTemp = this.m_oRemoteDataAccessSQL.GetClientByClientIntegrationID(IntegrationID);
				return objTemp;
			}
		}
		/// <summary>
		/// The result is a bool value type copied out of objTemp. There is no third state, so the
		/// caller cannot tell a client lacking the setting from a false value through this method
		/// alone.
		/// </summary>
		public override System.Boolean GetClientContractAdjustments(System.Guid ClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientContractAdjustments"))
			{
				System.Boolean objTemp = this.m_oRemoteDataAccessSQL.GetClientContractAdjustments(ClientID);
				return objTemp;
			}
		}
		public override WeltaRia.WebCommon.ClientData GetClientData(System.Guid ClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientData"))
			{
				WeltaRia.WebCommon.ClientData objTemp = this.m_oRemoteDataAccessSQL.GetClientData(ClientID);
				return objTemp;
			}
		}
		public override WeltaRia.WebCommon.ClientShipCalenderData GetClientDefaultShipCalendarData(System.Guid ClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientDefaultShipCalendarData"))
			{
				WeltaRia.WebCommon.ClientShipCalenderData objTemp = this.m_oRemoteDataAccessSQL.GetClientDefaultShipCalendarData(ClientID);
				return objTemp;
			}
		}
		public override System.String GetClientDisclaimer(System.Int32 id)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientDisclaimer"))
			{
				string objTemp = this.m_oRemoteDataAccessSQL.GetClientDisclaimer(id);
				return objTemp;
			}
		}
		public override ZALDETIA.CommonLibrary.NameValue.DiscountCodeList GetClientDiscountCodes(System.Guid ClientID, ZALDETIA.CommonLibrary.DiscountCodesContext eDiscountType)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientDiscountCodes"))
			{
				ZALDETIA.CommonLibrary.NameValue.DiscountCodeList objTemp = this.m_oRemoteDataAccessSQL.GetClientDiscountCodes(ClientID, eDiscountType);
				return objTemp;
			}
		}
		public override System.Collections.Generic.Dictionary<System.String, System.Collections.Generic.List<ZALDETIA.CommonLibrary.ClientDiscountEffectiveDate>> GetClientDiscountEffectiveDates(System.Guid clientId)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientDiscountEffectiveDates"))
			{
				System.Collections.Generic.Dictionary<System.String, System.Collections.Generic.List<ZALDETIA.CommonLibrary.ClientDiscountEffectiveDate>> objTemp = this.m_oRemoteDataAccessSQL.GetClientDiscountEffectiveDates(clientId);
				return objTemp;
			}
		}
		/// <summary>
		/// This is the second of three GetClientDiscountEffectiveDates overloads, and all three
		/// pass the same name string to LogMethod. The single-discount form returns one
		/// ClientDiscountEffectiveDateList instead of a dictionary.
		/// </summary>
		public override ZALDETIA.CommonLibrary.ClientDiscountEffectiveDateList GetClientDiscountEffectiveDates(System.Guid clientID, System.Guid discountID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientDiscountEffectiveDates"))
			{
				ZALDETIA.CommonLibrary.ClientDiscountEffectiveDateList objTemp = this.m_oRemoteDataAccessSQL.GetClientDiscountEffectiveDates(clientID, discountID);
				return objTemp;
			}
		}
		public override System.Int32 GetClientDistributorVersion(System.String backendName)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientDistributorVersion"))
			{
				System.Int32 objTemp = this.m_oRemoteDataAccessSQL.GetClientDistributorVersion(backendName);
				return objTemp;
			}
		}
		/// <summary>
		/// This is the batch overload. It takes a list of discount IDs and returns a dictionary
		/// keyed by discount Guid, and the list instance is passed through unchanged. It shares the
		/// name string with the other two overloads, so scopes from all three look alike by name.
		/// </summary>
		public override System.Collections.Generic.Dictionary<System.Guid, ZALDETIA.CommonLibrary.ClientDiscountEffectiveDateList> GetClientDiscountEffectiveDates(System.Guid clientID, System.Collections.Generic.List<System.Guid> discountIDs)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientDiscountEffectiveDates"))
			{
				System.Collections.Generic.Dictionary<System.Guid, ZALDETIA.CommonLibrary.ClientDiscountEffectiveDateList> objTemp = this.m_oRemoteDataAccessSQL.GetClientDiscountEffectiveDates(clientID, discountIDs);
				return objTemp;
			}
		}
		public override System.String GetClientEmail(System.Guid ClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientEmail"))
			{
				string objTemp = this.m_oRemoteDataAccessSQL.GetClientEmail(ClientID);
				return objTemp;
			}
		}
		/// <summary>
		/// Field is an int selecting which extra field to read, and it is forwarded with no range
		/// check. Any out-of-range value is handled, or rejected, by the inner implementation.
		/// </summary>
		public override System.String GetClientExtraField(System.Guid ClientID, System.Int32 Field)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientExtraField"))
			{
				string objTemp = this.m_oRemoteDataAccessSQL.GetClientExtraField(ClientID, Field);
				return objTemp;
			}
		}
		/// <summary>
		/// The string result is returned as the inner object produced it, which may be null or
		/// empty. Nothing here substitutes a default, so callers must check before using it as a
		/// fax number.
		/// </summary>
		public override System.String GetClientFaxNumber(System.Guid ClientID)
		{
			using (LogMethod oLog = new LogMethod(this.m_oRemoteDataAccessSQL.MachineID, this.m_oRemoteDataAccessSQL.UserID, this.m_oRemoteDataAccessSQL.ConnectionString, "GetClientFaxNumber"))
			{
				string objTemp = this.m_oRemoteDataAccessSQL.GetClientFaxNumber(ClientID);
				return objTemp;
			}
		}
	}
}
