using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;
using System.Globalization;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;
using ZALDETIA.RemoteDataAccess.sQuote;

namespace ZALDETIA.RemoteDataAccess
{
	/// <summary>
	/// This class implements all the DataAccess classes and has them call the appropriate methods
	/// in the Web Service.
	/// </summary>
	public partial class RemoteDataAccess: IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
	{
        /// <summary>
        /// Uses the Paradigm+ component of the web service to implement,
        /// <i>GetWorkflowUnavailableDates</i> of the <see cref="IWorkflowDataAccess"/> interface 
        /// </summary>
        /// <param name="licenseID">licenseID for which to get the unavailable dates</param>
        /// <param name="alDates">List of <see cref="DateTime"/> dates processed and unavailable for workflow processing</param>
        /// <returns>The <see cref="ReturnCodes"/> of the service call</returns>
        private ReturnCodes GetWorkflowUnavailableDatesP(int licenseID, ref List<DateTime> alDates)
		{
			string XMLSerializedOutput = string.Empty;
			// The list is replaced before the call, so the caller gets an empty list and never
			// null when the service fails.
			alDates = new List<DateTime>(); 
			ReturnCodes returnCode;
			SecureServices secureServices;
			int? DatabaseSchemaVersion;
			// use message compression

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{
				returnCode = secureServices.GetWorkflowUnavailableDates(licenseID, ref XMLSerializedOutput);
				if(returnCode == ReturnCodes.Success)
				{
					// The reply is decompressed only on success. Failure codes return before any
					// parsing is done.
					XMLSerializedOutput = DecompressData(XMLSerializedOutput);

					XmlDocument doc = new XmlDocument();
					doc.LoadXml(XMLSerializedOutput);
					// Only the direct UnavailableDate children of the root element are read. An
					// empty root yields an empty list.
					foreach (XmlNode node in doc.DocumentElement.SelectNodes("UnavailableDate"))
					{
						// The invariant culture makes the date text parse the same way whatever
						// the culture of the client machine.
						DateTime date = Convert.ToDateTime(node.InnerText, CultureInfo.InvariantCulture);
						alDates.Add(date);
					}
				}
			}
			return returnCode;
		}

		/// <summary>
		/// Retrieves the license IDs the user has access to
		/// </summary>
		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes GetLicenseIDsForUser(Guid userID, String applicationName, ref List<int> alLicenseIDs)
		{
			// Holding the lock across the call, the login and the retry stops another thread from
			// logging in or calling between them on this instance.
			lock (this)
			{
				ReturnCodes rc = GetLicenseIDsForUserP(userID, applicationName, ref alLicenseIDs);
				if(rc == ReturnCodes.InvalidSessionID)
				{
					// Only one retry is made. If the second call also reports InvalidSessionID, that
					// code is returned to the caller as it is.
					rc = LoginUser();
					if(rc == ReturnCodes.Success)
						rc = GetLicenseIDsForUserP(userID, applicationName, ref alLicenseIDs);
				}
				return rc;
			}
		}

		private ReturnCodes GetLicenseIDsForUserP(Guid userID, String applicationName, ref List<int> alLicenseIDs)
		{		
			ReturnCodes returnCode;
			SecureServices secureServices;
			int? DatabaseSchemaVersion;

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{	
				string xmlString = "";
				returnCode = secureServices.GetLicenseIDsForUser(userID, applicationName, ref xmlString);
        // This runs whatever code the service returned, so the reply is decompressed and parsed
        // even when the call failed.
        xmlString = DecompressData(xmlString);
        alLicenseIDs = BaseSerializationHelper.LoadListIntSerialization(xmlString);

			}

			return returnCode;
		}
		
		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes GetLicenseIDForClient(Guid clientID, String applicationName, ref int licenseID)
		{
			lock (this)
			{
				ReturnCodes rc = GetLicenseIDForClientP(clientID, applicationName, ref licenseID);
				if(rc == ReturnCodes.InvalidSessionID)
				{
					rc = LoginUser();
					if(rc == ReturnCodes.Success)
						rc = GetLicenseIDForClientP(clientID, applicationName, ref licenseID);
				}
				return rc;
			}
		}

		private ReturnCodes GetLicenseIDForClientP(Guid clientID, String applicationName, ref int licenseID)
		{		
			ReturnCodes returnCode;
			SecureServices secureServices;
			int? DatabaseSchemaVersion;

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{	
				// The license id is written directly through the ref parameter. On failure it
				// holds whatever value the service left in it.
				returnCode = secureServices.GetLicenseIDForClient(clientID, applicationName, ref licenseID);
			}
            return returnCode;
        }

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes GetLicensedApplications(ref NameGUIDList alApplications)
		{
			lock (this)
			{
				ReturnCodes rc = GetLicensedApplicationsP(ref alApplications);
				if(rc == ReturnCodes.InvalidSessionID)
				{
					rc = LoginUser();
					if(rc == ReturnCodes.Success)
						rc = GetLicensedApplicationsP(ref alApplications);
				}
				return rc;
			}
		}

		private ReturnCodes GetLicensedApplicationsP(ref NameGUIDList alApplications)
		{		
			ReturnCodes returnCode;
			SecureServices secureServices;
			int? DatabaseSchemaVersion;

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{	
				string xmlString = "";
				returnCode = secureServices.GetLicensedApplications(ref xmlString);
        xmlString = DecompressData(xmlString);
        // LoadSerialization fills the caller's existing instance, so alApplications must not be
        // null when it is passed in.
        alApplications.LoadSerialization(xmlString);
			}
            return returnCode;
        }

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes GetLicenses(ref GuidIntList alLicenses)
		{
			lock (this)
			{
				ReturnCodes rc = GetLicensesP(ref alLicenses);
				if(rc == ReturnCodes.InvalidSessionID)
				{
					rc = LoginUser();
					if(rc == ReturnCodes.Success)
						rc = GetLicensesP(ref alLicenses);
				}
				return rc;
			}
		}

		private ReturnCodes GetLicensesP(ref GuidIntList alLicenses)
		{		
			ReturnCodes returnCode;
			SecureServices secureServices;
			int? DatabaseSchemaVersion;

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{	
				string xmlString = "";
				returnCode = secureServices.GetLicenses(ref xmlString);
        xmlString = DecompressData(xmlString);
        // This fills the caller's existing list, so alLicenses must already be allocated.
        alLicenses.LoadSerialization(xmlString);
			}
			return returnCode;
		}

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes GetClientsToLicenses(Guid userID, ref GuidIntList alClientsToLicenses)
		{
			lock (this)
			{
				ReturnCodes rc = GetClientsToLicensesP(userID, ref alClientsToLicenses);
				if(rc == ReturnCodes.InvalidSessionID)
				{
					rc = LoginUser();
					if(rc == ReturnCodes.Success)
						rc = GetClientsToLicensesP(userID, ref alClientsToLicenses);
				}
				return rc;
			}
		}

		private ReturnCodes GetClientsToLicensesP(Guid userID, ref GuidIntList alClientsToLicenses)
		{		
			ReturnCodes returnCode;
			SecureServices secureServices;
			int? DatabaseSchemaVersion;

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{	
				string xmlString = "";
				returnCode = secureServices.GetClientsToLicenses(userID, ref xmlString);
        xmlString = DecompressData(xmlString);
        // This fills the caller's existing list, so alClientsToLicenses must already be allocated.
        alClientsToLicenses.LoadSerialization(xmlString);
			}
			return returnCode;
		}

		#region Quote Service Methods


		/// <summary>
		/// Uses the Quote service component of the web service to update the name of the project in db, 
		/// wrapper around the real function that controls the count on login retry
		/// </summary>
		/// <param name="projectID"></param>
		/// <param name="projectName"></param>
		/// <param name="success"></param>
		/// <returns></returns>
		public ReturnCodes UpdateProjectName(int projectID, string projectName, ref bool success)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					// The retry reuses the same service proxy, so the new login session is
					// expected to apply to this proxy as well.
					returnCode = quoteService.UpdateProjectName(projectID, projectName, out success);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.UpdateProjectName(projectID, projectName, out success);
					}
				}

				return returnCode;
			}
			
		}

		/// <summary>
		/// Uses the QuoteServices component of the web service to load project questions config
		/// </summary>
		/// <param name="projConfigQ"></param>
		/// <returns></returns>
		public ReturnCodes LoadProjectQuestionsConfig(ref ProjectConfigQuestionList projConfigQ)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService = null;
				int? DatabaseSchemaVersion;
				string psXMLSerialization = null;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					returnCode = quoteService.LoadProjectQuestionsConfig(out psXMLSerialization);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.LoadProjectQuestionsConfig(out psXMLSerialization);
					}

					// The serialization is parsed only on Success, so projConfigQ
					// keeps its previous contents on any failure.
					if(returnCode == ReturnCodes.Success)
						projConfigQ.LoadSerialization(psXMLSerialization);
				}

				return returnCode;
			}
			
		}

		/// <summary>
		/// Uses the Quote service component of the web service to save/addproject in db, 
		/// wrapper around the real function that controls the count on login retry
		/// </summary>
		/// <param name="project"></param>
		/// <param name="success"></param>
		/// <returns></returns>
		public ReturnCodes AddOrSaveProject(ref ProjectData project, ref bool success)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					int projectID;
					DateTime lastServerUpdate;

					// The project is serialized again for each attempt, so the retry sends its
					// current state.
					returnCode = quoteService.AddOrSaveProject(project.GetSerialization(), out projectID, out lastServerUpdate, out success);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.AddOrSaveProject(project.GetSerialization(), out projectID, out lastServerUpdate, out success);
					}

					// The id and timestamp that the server assigned are written back into the
					// caller's object so that later saves refer to the same row.
					project.ProjectID = projectID;
					project.LastServerUpdate = lastServerUpdate;
				}

				return returnCode;
			}
		}

		/// <summary>
		/// Uses the Quote service component of the web service to load project in db, 
		/// wrapper around the real function that controls the count on login retry
		/// </summary>
		/// <param name="projectID"></param>
		/// <param name="project"></param>
		/// <returns></returns>
		public ReturnCodes LoadProject(int projectID, ref ProjectData project)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					string psXMLSerialization;

					returnCode = quoteService.LoadProject(projectID, out psXMLSerialization);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.LoadProject(projectID, out psXMLSerialization);
					}

					// The project is parsed only after a successful load, so on failure the
					// caller's object is left untouched.
					if(returnCode == ReturnCodes.Success)
						project.LoadSerialization(psXMLSerialization);
				}

				return returnCode;
			}
		}

		/// <summary>
		/// Gets the last time the project was updated in the DB and its hash code (which will be the same if the whole projects is the same).
		/// This is used to check to see if a download/conversion is necessary
		/// </summary>
		/// <param name="projectID"></param>
		/// <param name="lastUpdated"></param>
		/// <param name="hashCode"></param>
		/// <param name="success"></param>
		/// <returns></returns>
		public ReturnCodes GetProjectLastServerUpdateAndHashCode(int projectID, out DateTime lastUpdated, out int hashCode, out bool success)
		{
			lock (this)
			{
				// The defaults are set before the call so the out values are defined when the
				// service cannot be obtained, which is a compile-time requirement for out
				// parameters. The value -1 stands for a hash that was not loaded.
				lastUpdated = DateTime.MinValue;
				hashCode = -1;
				success = false;

				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{					
					returnCode = quoteService.GetProjectLastServerUpdateAndHashcode(projectID, out lastUpdated, out hashCode, out success);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.GetProjectLastServerUpdateAndHashcode(projectID, out lastUpdated, out hashCode, out success);
					}
				}

				return returnCode;
			}
		}

		/// <summary>
		/// Uses the Quote service component of the web service get project id by name, 
		/// wrapper around the real function that controls the count on login retry.
		/// Uses different server call if the server can handle "versioned" message or not.
		/// </summary>
		/// <param name="projectName">Name of the project</param>
		/// <param name="opportunityID">Opportunity ID</param>
		/// <param name="projectID">output param: project Id</param>
		/// <returns></returns>
		public ReturnCodes GetProjectID(string projectName, string opportunityID, ref int projectID)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;
				
				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					// A null DatabaseSchemaVersion makes this lifted comparison false, so an
					// unknown schema version takes the versioned branch below, not the legacy
					// call.
					if(DatabaseSchemaVersion < 2) // if first version only does not take opportinityID filter
					{
						returnCode = quoteService.GetProjectID(projectName, out projectID);
						if(returnCode == ReturnCodes.InvalidSessionID)
						{
							returnCode = LoginUser();
							if(returnCode == ReturnCodes.Success)
								returnCode = quoteService.GetProjectID(projectName, out projectID);
						}
					}
					else // if above version 2 uses the new versioned functions
					{
						string xmlOutput = string.Empty;

						GetProjectIDInputParams inputParam = new GetProjectIDInputParams();
						inputParam.ProjectName = projectName;
						inputParam.OpportunityID = opportunityID;
						// The server uses this configuration flag to decide whether opportunityID
						// filters the project lookup.
						inputParam.UseOpportunityIDForProjects = appConfig.ProjectLevelDataForOpportunities;

						// The input object is serialized again for the retry, so the retry sends
						// the same values. The reply is read only when data was loaded, so
						// projectID keeps its incoming value on failure.
						returnCode = quoteService.GetProjectIDVersioned(inputParam.GetSerialization(), out xmlOutput);
						if(returnCode == ReturnCodes.InvalidSessionID)
						{
							returnCode = LoginUser();
							if(returnCode == ReturnCodes.Success)
								returnCode = quoteService.GetProjectIDVersioned(inputParam.GetSerialization(), out xmlOutput);
						}

						if(returnCode == ReturnCodes.Success)
						{
							GetProjectIDOutputParams outputParam = new GetProjectIDOutputParams();
							outputParam.LoadSerialization(xmlOutput);

							projectID = outputParam.ProjectID;
						}
					}
				}

				return returnCode;
			}
		}

        
        
		public ReturnCodes GetProjectName(int projectID, ref string projectName)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					returnCode = quoteService.GetProjectName(projectID, out projectName);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.GetProjectName(projectID, out projectName);
					}
				}
				return returnCode;
			}
		}

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes UnlockProject(int projectID, ref bool success)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					returnCode = quoteService.UnlockProject(projectID, out success);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.UnlockProject(projectID, out success);
					}
				}

				return returnCode;
			}
		}

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes GetProjectLock(int projectID, Guid userID, bool stealLock, ref LockReason reason, ref LockReason prevReason)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					int tmpReason, tmpPrevReason;
					// With stealLock set, the same arguments are sent again on the retry, so a
					// retry after a login can take the lock again.
					returnCode = quoteService.GetProjectLock(projectID, userID, stealLock, out tmpReason, out tmpPrevReason);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.GetProjectLock(projectID, userID, stealLock, out tmpReason, out tmpPrevReason);
					}

					// The service returns the reasons as raw ints. They are cast without range
					// checks, so a value unknown to LockReason passes through unchanged.
					prevReason = (LockReason) tmpPrevReason;
					reason = (LockReason) tmpReason;
				}

				return returnCode;
			}
		}

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes GetQuoteLock(Guid QuoteID, Guid UserID, ref string Reason)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					// Reason is passed by ref, so the retry starts from whatever text the first
					// call left in it.
					returnCode = quoteService.GetQuoteLock(QuoteID, UserID, ref Reason);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.GetQuoteLock(QuoteID, UserID, ref Reason);
					}
				}
				return returnCode;
			}
		}

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes GetQuoteUnLock(Guid QuoteID, ref bool Success)
		{
			lock (this)
			{
				ReturnCodes returnCode;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					returnCode = quoteService.GetQuoteUnLock(QuoteID, ref Success);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.GetQuoteUnLock(QuoteID, ref Success);
					}
				}

				return returnCode;
			}
		}

		public Boolean UpdateQuoteWorkflowStatus(Guid QuoteID, int WorkflowStatus, Boolean AddHistory, bool isUndo)
		{
			lock (this)
			{
				// This initial value is always overwritten by GetQuoteService's out parameter.
				// Only Success counts as true, so the caller loses the specific
				// failure code.
				ReturnCodes returnCode = ReturnCodes.SystemError;
				QuoteService quoteService;
				int? DatabaseSchemaVersion;

				if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
				{
					// The retry repeats AddHistory and isUndo as they are, so a history entry can
					// be written twice only if the first call actually ran on the server.
					returnCode = quoteService.UpdateQuoteWorkflowStatus(QuoteID, WorkflowStatus, AddHistory, isUndo);
					if(returnCode == ReturnCodes.InvalidSessionID)
					{
						returnCode = LoginUser();
						if(returnCode == ReturnCodes.Success)
							returnCode = quoteService.UpdateQuoteWorkflowStatus(QuoteID, WorkflowStatus, AddHistory, isUndo);
					}
				}

				return (returnCode == ReturnCodes.Success);
			}
		}

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes FillWorkflowInfo(ref WorkflowInfoList list, string StatusIDs)
		{
			// This wrapper takes no lock, unlike the licensing and project wrappers, so its calls
			// are not serialized with them.
			ReturnCodes returnCode = FillWorkflowInfoP(ref list, StatusIDs);
			if(returnCode == ReturnCodes.InvalidSessionID)
			{
				returnCode = LoginUser();
				if (returnCode == ReturnCodes.Success)
					returnCode = FillWorkflowInfoP(ref list, StatusIDs);
			}
			return returnCode;
		}

		private ReturnCodes FillWorkflowInfoP(ref WorkflowInfoList list, string statusIDs)
		{		
			string XMLSerializedOutput = "";
			list = new WorkflowInfoList();
			ReturnCodes returnCode;
			QuoteService quoteService;
			int? DatabaseSchemaVersion;

			if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
			{
				returnCode = quoteService.LoadWorkflowInfo(ref XMLSerializedOutput, statusIDs);

				// This method already logs in and retries once by itself, and FillWorkflowInfo
				// retries again around it. A logged-out reply can therefore lead to up to two
				// logins and three service calls.
				if(returnCode == ReturnCodes.InvalidSessionID)
				{
					returnCode = LoginUser();
					if(returnCode == ReturnCodes.Success)
						returnCode = quoteService.LoadWorkflowInfo(ref XMLSerializedOutput, statusIDs);
				}

				if (returnCode == ReturnCodes.Success)
				{
					XMLSerializedOutput = DecompressData(XMLSerializedOutput);
					list.LoadSerialization(XMLSerializedOutput);
				}
			}
            return returnCode;
        }

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes GetDealerVendorPOData(bool GeneratePOs, Guid QuoteID, ref DealerVendorPOList DealerPOs)
		{
			// The caller's list is replaced even when the service cannot be reached or the call
			// fails.
			DealerPOs = new DealerVendorPOList();
			ReturnCodes returnCode;

			QuoteService quoteService;
			int? DatabaseSchemaVersion;

			// There is no lock here, and the reply is parsed only after Success, so
			// on failure DealerPOs stays empty.
			if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
			{
				// The list was just recreated, so this sends the serialization of an empty list.
				// Results come back only through the ref parameter.
				string dealerPOsSerialization = DealerPOs.GetSerialization();

				// The outgoing payload is compressed according to the service and schema version
				// found above. The reply is always passed through DecompressData before it is
				// parsed.
				dealerPOsSerialization = CompressData(dealerPOsSerialization, ServiceType.QuoteService, DatabaseSchemaVersion);

				returnCode = quoteService.GetDealerVendorPOData(GeneratePOs, QuoteID, ref dealerPOsSerialization);
				if(returnCode == ReturnCodes.InvalidSessionID)
				{
					returnCode = LoginUser();
					if(returnCode == ReturnCodes.Success)
						returnCode = quoteService.GetDealerVendorPOData(GeneratePOs, QuoteID, ref dealerPOsSerialization);
				}

				if(returnCode == ReturnCodes.Success)
				{
					dealerPOsSerialization = DecompressData(dealerPOsSerialization);

					DealerPOs.LoadSerialization(dealerPOsSerialization);
				}

			}
			return returnCode;
		}

		public ReturnCodes GetDeferredConversionData(ref DeferredConversionDataList deferredConversionData)
		{
			// An out parameter is passed to a ref argument, so the caller's list is always
			// replaced, even when the call fails.
			ReturnCodes returnCode = GetDeferredConversionDataP(out deferredConversionData);
			if(returnCode == ReturnCodes.InvalidSessionID)
			{
				returnCode = LoginUser();
				if (returnCode == ReturnCodes.Success)
					returnCode = GetDeferredConversionDataP(out deferredConversionData);
			}
			return returnCode;
		}

		private ReturnCodes GetDeferredConversionDataP(out DeferredConversionDataList deferredConversionData)
		{		
			DeferredConversionDataList dcDataList = new DeferredConversionDataList();
			deferredConversionData = new DeferredConversionDataList();
			ReturnCodes returnCode;
			QuoteService quoteService;
			int? DatabaseSchemaVersion;

			if(GetQuoteService(out quoteService, out DatabaseSchemaVersion, out returnCode))
			{
				string XMLSerializedOutput = null;
				returnCode = quoteService.GetDeferredConversionData(ref XMLSerializedOutput);

				// The reply is loaded as it comes, without DecompressData, unlike the other list
				// loads in this class.
				if (returnCode == ReturnCodes.Success)
				{
					dcDataList.LoadSerialization(XMLSerializedOutput);
					// The items are copied into the fresh out list, so a failed retry still leaves
					// an empty list and never null.
					foreach(DeferredConversionData data in dcDataList as IEnumerable<DeferredConversionData>)
						deferredConversionData.Add(data);
				}
			}
            return returnCode;
        }

		#region Dealer Callback Info
		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes DealerCallBackNeedsQuestion(int DealerVendorID, ref bool bRequired, int DealerCallBackQuestionFrequency) 
		{
			// This wrapper takes no lock. The retry calls the private method again after the
			// login.
			ReturnCodes returnCode = DealerCallBackNeedsQuestionP(DealerVendorID, ref bRequired, DealerCallBackQuestionFrequency);
			if(returnCode == ReturnCodes.InvalidSessionID)
			{
				returnCode = LoginUser();
				if(returnCode == ReturnCodes.Success)
					returnCode = DealerCallBackNeedsQuestionP(DealerVendorID, ref bRequired, DealerCallBackQuestionFrequency);
			}
			return returnCode;
		}

		private ReturnCodes DealerCallBackNeedsQuestionP(int DealerVendorID, ref bool bRequired, int DealerCallBackQuestionFrequency) 
		{
			ReturnCodes returnCode;
			SecureServices secureServices;
			int? DatabaseSchemaVersion;

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{	
				returnCode = secureServices.DealerCallBackNeedsQuestion(DealerVendorID, ref bRequired, DealerCallBackQuestionFrequency);
			}
			return returnCode;
		}

		//just a wrapper around the real function that controls the count on login retry
		public ReturnCodes DealerCallBackSaveResponse(int DealerVendorID, bool Response)
		{
			ReturnCodes returnCode = DealerCallBackSaveResponseP(DealerVendorID, Response);
			if(returnCode == ReturnCodes.InvalidSessionID)
			{
				returnCode = LoginUser();
				if(returnCode == ReturnCodes.Success)
					returnCode = DealerCallBackSaveResponseP(DealerVendorID, Response);
			}
			return returnCode;
		}

		private ReturnCodes DealerCallBackSaveResponseP(int DealerVendorID, bool Response)
		{
			ReturnCodes returnCode;
			SecureServices secureServices;
			int? DatabaseSchemaVersion;

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{	
				returnCode = secureServices.DealerCallBackSaveResponse(DealerVendorID, Response);
			}
			return returnCode;
		}
		#endregion
		#endregion //Quote Service Methods
		
		#region Construction Resource Methods

		#region Installation Charges

		public ReturnCodes GetInstallationChargesAll(ref InstallationChargeList installCharges, int licenseID, bool useLicenseFiltering, Guid? clientID, string chargeName)
		{
			// The list is recreated here and again inside the private method, so the caller never
			// gets back the list it passed in.
			installCharges = new InstallationChargeList();
			ReturnCodes returnCode = GetInstallationChargesAllP(ref installCharges, licenseID, useLicenseFiltering, clientID, chargeName);
			if (returnCode == ReturnCodes.InvalidSessionID)
			{
				returnCode = LoginUser ();
				if (returnCode == ReturnCodes.Success)
					returnCode = GetInstallationChargesAllP(ref installCharges, licenseID, useLicenseFiltering, clientID, chargeName);
			}
			return returnCode;
		}

		private ReturnCodes GetInstallationChargesAllP(ref InstallationChargeList installCharges, int licenseID, bool useLicenseFiltering, Guid? clientID, string chargeName)
		{		
			string xmlSerializedOutput = string.Empty;
			
			installCharges = new InstallationChargeList();	

			ReturnCodes returnCode;
			SecureServices secureServices;
			int? DatabaseSchemaVersion;

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{
				// A null DatabaseSchemaVersion makes this comparison false, so an unknown version
				// uses the versioned call with license filtering.
				if(DatabaseSchemaVersion < 2)  // if first version only does not take license ID 
				{
					returnCode = secureServices.GetInstallationChargesAll(ref xmlSerializedOutput);
				}
				else // if above version 2 uses the new versioned function
				{
					GetInstallationChargesAllInputParams inputParam = new GetInstallationChargesAllInputParams();
					inputParam.LicenseID = licenseID;
					inputParam.UseLicenseFiltering = useLicenseFiltering;
					inputParam.ClientID = clientID;
					inputParam.ChargeName = chargeName;
					
					string outputParam;
					returnCode = secureServices.GetInstallationChargesAllVersioned(inputParam.GetSerialization(), out outputParam);
					if(returnCode == ReturnCodes.Success)
					{
						GetInstallationChargesAllOutputParams outputParamObj = new GetInstallationChargesAllOutputParams();
						outputParamObj.LoadSerialization(outputParam);
						// The versioned reply wraps the charge list as a compressed string inside
						// the output parameters. It is decompressed below, in the same way as the
						// legacy reply.
						xmlSerializedOutput = outputParamObj.InstallChargesCompressed;
					}
				}

				// An empty payload with a success code is skipped, because decompressing or
				// parsing it would fail. The list stays empty.
				if (returnCode == ReturnCodes.Success && ! string.IsNullOrEmpty(xmlSerializedOutput))
				{
					xmlSerializedOutput = DecompressData(xmlSerializedOutput);
					installCharges.LoadSerialization(xmlSerializedOutput);
				}
			}
			return returnCode;
		}

		public ReturnCodes GetInstallationCategories(ref InstallationCategoryList List, bool loadCharges, int licenseID, bool useLicenseFiltering, List<Guid> clientIDFilters, string categoryName)
		{
			// Each attempt writes into this new list, so the caller's original instance is never
			// filled.
			List = new InstallationCategoryList();
			ReturnCodes returnCode = GetInstallationCategoriesP(ref List, loadCharges, licenseID, useLicenseFiltering, clientIDFilters, categoryName);
			if (returnCode == ReturnCodes.InvalidSessionID)
			{
				returnCode = LoginUser ();
				if (returnCode == ReturnCodes.Success)
					returnCode = GetInstallationCategoriesP(ref List, loadCharges, licenseID, useLicenseFiltering, clientIDFilters, categoryName);
			}
			return returnCode;
		}

		private ReturnCodes GetInstallationCategoriesP(ref InstallationCategoryList List, bool loadCharges, int licenseID, bool useLicenseFiltering, List<Guid> clientIDFilters, string categoryName)
		{			
			string XMLSerializedOutput = string.Empty;
			ReturnCodes returnCode;
			SecureServices secureServices;			
			int? DatabaseSchemaVersion;

			if(GetSecureServices(out secureServices, out DatabaseSchemaVersion, out returnCode))
			{	
				// A null DatabaseSchemaVersion makes this comparison false, so an unknown version
				// uses the versioned call that takes the license and client filters.
				if(DatabaseSchemaVersion < 2)  // if first version only does not take license ID 
				{
					returnCode = secureServices.GetInstallationCategories(ref XMLSerializedOutput, loadCharges);
				}
				else // if above version 2 uses the new versioned function
				{
					GetInstallationCategoriesInputParams inputParam = new GetInstallationCategoriesInputParams();
					inputParam.LoadCharges = loadCharges;
					inputParam.LicenseID = licenseID;
					inputParam.UseLicenseFiltering = useLicenseFiltering;
					inputParam.ClientIDFilters = clientIDFilters;
					inputParam.CategoryName = categoryName;

					string outputParam;
					returnCode = secureServices.GetInstallationCategoriesVersioned(inputParam.GetSerialization(), out outputParam);
					if(returnCode == ReturnCodes.Success)
					{
						GetInstallationCategoriesOutputParams outputParamObj = new GetInstallationCategoriesOutputParams();
						outputParamObj.LoadSerialization(outputParam);
						// The categories arrive compressed inside the versioned output object and
						// are decompressed by the shared step below.
						XMLSerializedOutput = outputParamObj.CategoriesCompressed;
					}
				}

				if (returnCode == ReturnCodes.Success  && ! string.IsNullOrEmpty(XMLSerializedOutput))
				{
					XMLSerializedOutput = DecompressData(XMLSerializedOutput);
					List.LoadSerialization(XMLSerializedOutput);
				}
			}
			return returnCode;
		}
		#endregion
		#endregion //Construction Resource Methods
	}
}
