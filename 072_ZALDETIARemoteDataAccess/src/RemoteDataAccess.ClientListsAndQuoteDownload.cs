using System;
using System.Collections.Generic;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using System.Timers;

namespace ZALDETIA.RemoteDataAccess
{
	/// <summary>
	/// Summary description for RemoteDataAccess.
	/// </summary>
	public partial class RemoteDataAccess : IRemoteDataAccess, ZALDETIA.IDataAccess.IPKTestDataAccess, ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
	{
		#region Working with Client Installers
		#region Client Installer

		private WeltaRia.WebCommon.ReturnCodes FillClientInstallersP(ClientsList alClients, ref ClientInstallersList alClientInstallers)
		{
			string sXML = "";
			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out retCode))
			{
				// Each client contributes its ClientID in list order. An empty list sends a
				// zero-length array.
				Guid[] arClientIDs = new Guid[alClients.Count];
				for (int i = 0; i < alClients.Count; i++)
				{
					arClientIDs[i] = alClients[i].ClientID;
				}

				retCode = secureService.GetClientInstallers(arClientIDs, ref sXML);
				if (retCode == ReturnCodes.Success)
				{
					// The service sends compressed text. It must be decompressed before it can be
					// deserialized.
					sXML = DecompressData(sXML);
					// The installers are loaded into the list the caller supplied, not into a new
					// instance.
					alClientInstallers.LoadSerialization(sXML);
				}
			}

			return retCode;
		}

		#endregion
		#endregion

		#region Working with Client Notes
		#region Client Types
		/// <summary>
        /// This function will retrieve all Client Note Types.
		/// </summary>
		/// <param name="alTypes">Return value</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillClientNoteTypes(ref ClientNoteTypeList alTypes)
		{
			WeltaRia.WebCommon.ReturnCodes currentStatus = FillClientNoteTypesP(ref alTypes);
			// A stale service version gets one re-login and one retry. A failed login is returned
			// as is.
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = FillClientNoteTypesP(ref alTypes);
				}
			}
			return currentStatus;
		}
		private WeltaRia.WebCommon.ReturnCodes FillClientNoteTypesP(ref ClientNoteTypeList alTypes)
		{
			string sXML = "";
			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out retCode))
			{
				retCode = secureService.GetClientNoteTypes(ref sXML);
				if (retCode == ReturnCodes.Success)
				{
					sXML = DecompressData(sXML);
					// On failure the caller's list is left untouched.
					alTypes.LoadSerialization(sXML);
				}
			}

			return retCode;
		}
		#endregion
		#region Client Notes
		/// <summary>
		/// This function will retrieve all Client Notes related to a particular user.
		/// </summary>
		/// <param name="userID">The user id</param>
		/// <param name="alNotes">All notes related to a particular user</param>
		/// <param name="ClientID">The client id</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillClientNotes(ref ClientNoteList alNotes, Guid userID, Guid ClientID)
		{
			WeltaRia.WebCommon.ReturnCodes currentStatus = FillClientNotesP(ref alNotes, userID, ClientID);
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = FillClientNotesP(ref alNotes, userID, ClientID);
				}
			}
			return currentStatus;
		}
		/// <summary>
		/// This function will retrieve all Client Notes.
		/// </summary>
		/// <param name="userID">The selected User's ID</param>
		/// <param name="alNotes">The list of clientnotes for the selected user</param>
		/// <param name="ClientID">The Client's ID</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was successful</returns>
		private WeltaRia.WebCommon.ReturnCodes FillClientNotesP(ref ClientNoteList alNotes, Guid userID,Guid ClientID)
		{
			string sXML = "";
			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out retCode))
			{
				// The argument order differs from the public method: the XML comes between the
				// user and client IDs.
				retCode = secureService.GetClientNotes(userID,ref sXML,ClientID);
				if (retCode == ReturnCodes.Success)
				{
					sXML = DecompressData(sXML);
					alNotes.LoadSerialization(sXML);
				}
			}

			return retCode;
		}

		#endregion
		#endregion

		#region Lineitem Expandable Fields

		/// <summary>
		/// This function will retrieve all Quote Header Expandable Fields.
		/// </summary>
		/// <param name="oList">The list of Quote Header Expandable Fields.</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillQuoteHeaderExpandableFields(ref QuoteHeaderExpandableFieldList oList)
		{
			WeltaRia.WebCommon.ReturnCodes currentStatus = FillQuoteHeaderExpandableFieldsP(ref oList);
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = FillQuoteHeaderExpandableFieldsP(ref oList);
				}
			}
			return currentStatus;
		}
		/// <summary>
		/// This function will retrieve all Quote Header Expandable Fields.
		/// </summary>
		/// <param name="oList">The list of Quote Header Expandable Fields.</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		private WeltaRia.WebCommon.ReturnCodes FillQuoteHeaderExpandableFieldsP(ref QuoteHeaderExpandableFieldList oList)
		{
			string sXML = "";
			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out retCode))
			{
				retCode = secureService.GetQuoteHeaderExpandableFields(ref sXML);
				// On success oList is replaced by a newly deserialized list. On failure it is left
				// unchanged.
				if (retCode == ReturnCodes.Success) oList = QuoteHeaderExpandableFieldsHelper.Deserialize(DecompressData(sXML));
			}
			return retCode;
		}

		#endregion

		#region Working with Price Books

		/// <summary>
		/// This function will retrieve all Price Books.
		/// </summary>
		/// <param name="oList">The list of price books.</param>
		/// <param name="oClients">The list of clients that we need to get multi-client price books for. If we do not care, this could be null.</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillPriceBooks(ref ZALDETIA.CommonLibrary.clsPriceBookList oList, ClientsList oClients, ref PriceBookClientAssociationList PriceBookClientAssociations)
		{
			WeltaRia.WebCommon.ReturnCodes currentStatus = FillPriceBooksP(ref oList, oClients, ref PriceBookClientAssociations);
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = FillPriceBooksP(ref oList, oClients, ref PriceBookClientAssociations);
				}
			}
			return currentStatus;
		}
		/// <summary>
		/// This function will retrieve all Price Books.
		/// </summary>
		/// <param name="oList">The list of price books.</param>
		/// <param name="oClients">The list of clients that we need to get multi-client price books for. If we do not care, this could be null.</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		private WeltaRia.WebCommon.ReturnCodes FillPriceBooksP(ref ZALDETIA.CommonLibrary.clsPriceBookList oList, ClientsList oClients, ref PriceBookClientAssociationList PriceBookClientAssociations)
		{
			string sXML = string.Empty;
			string sPriceBookClientAssociationsXml = string.Empty;

			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out retCode))
			{
				Guid[] arClientIDs = null;

				// A null client list is sent as a null array. An empty list is sent as a
				// zero-length array. The service may treat these two cases differently.
				if (oClients != null)
				{
					arClientIDs = new Guid[oClients.Count];
					for (int i = 0; i < oClients.Count; i++)
					{
						arClientIDs[i] = oClients[i].ClientID;
					}
				}

				retCode = secureService.GetPriceBooks(ref sXML, arClientIDs, ref sPriceBookClientAssociationsXml);
				if (retCode == ReturnCodes.Success)
				{
					// On success the caller's list is replaced by a new instance, not merged into.
					oList = PriceBookHelper.Deserialize(DecompressData(sXML));

					// Associations are replaced only when the service returned some. Otherwise the
					// caller's existing object stays as it was.
					if (!string.IsNullOrEmpty(sPriceBookClientAssociationsXml))
					{
						PriceBookClientAssociations = new PriceBookClientAssociationList();
						PriceBookClientAssociations.LoadSerialization(DecompressData(sPriceBookClientAssociationsXml));
					}
				}
			}

			return retCode;
		}
		
		#endregion

		#region Working with Templates


		/// <summary>
		/// This function will retrieve all available templates.
		/// </summary>
		/// <param name="oList">The list of available templates</param>
		/// <param name="oClients">The list of clients associated with users</param>
		/// <param name="dtLastSync">The last syncronization date of the user. Used to determine if the user 
		/// should have the ability to sync templates</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillTemplates(ref ZALDETIA.CommonLibrary.clsTemplateList oList, ClientsList oClients, DateTime dtLastSync)
		{
			// oClients must not be null here, unlike in FillPriceBooks. Only the client IDs are
			// forwarded.
			Guid[] arClientIDs = new Guid[oClients.Count];
			for (int i = 0; i < oClients.Count; i++)
			{
				arClientIDs[i] = oClients[i].ClientID;
			}
			return FillTemplates(ref oList, arClientIDs, dtLastSync);
		}

		/// <summary>
		/// This function will retrieve all available templates.		
		/// </summary>
		/// <param name="oList">The list of available templates</param>
		/// <param name="arClientIDs">Array of client Guid IDs</param>
		/// <param name="dtLastSync">The last syncronization date of the user. Used to determine if the user 
		/// should have the ability to sync templates</param>
		/// <returns>a return code indicating whether or not the call to the underlying service
		/// component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillTemplates(ref ZALDETIA.CommonLibrary.clsTemplateList oList, Guid[] arClientIDs, DateTime dtLastSync)
		{
			WeltaRia.WebCommon.ReturnCodes currentStatus = FillTemplatesP(ref oList, arClientIDs, dtLastSync);
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = FillTemplatesP(ref oList, arClientIDs, dtLastSync);
				}
			}
			return currentStatus;
		}

		/// <summary>
		/// This function will retrieve all available templates.		
		/// </summary>
		/// <param name="oList">The list of available templates</param>
		/// <param name="arClientIDs">Array of client Guid IDs</param>		
		/// <param name="dtLastSync">The last syncronization date of the user. Used to determine if the user 
		/// should have the ability to sync templates</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		private WeltaRia.WebCommon.ReturnCodes FillTemplatesP(ref ZALDETIA.CommonLibrary.clsTemplateList oList, Guid[] arClientIDs, DateTime dtLastSync)
		{
			string sXML = "";
			
			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out retCode))
			{
				retCode = secureService.GetQuoteTemplates(ref sXML, arClientIDs, dtLastSync);
				// On success the caller's template list is replaced. On failure it is left
				// unchanged.
				if (retCode == ReturnCodes.Success) oList = clsTemplateHelper.Deserialize(DecompressData(sXML));
			}

			return retCode;
		}

		#endregion


		#region Working with Clients terms

		/// <summary>
        /// This function will retrieve all ClientsPayTerm.
		/// </summary>
		/// <param name="sClientsPayTermsXml">Return value</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillClientsPayTerms(ref string sClientsPayTermsXml, ClientsList alClients)
		{
			WeltaRia.WebCommon.ReturnCodes currentStatus = FillClientsPayTermsP(ref sClientsPayTermsXml, alClients);
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = FillClientsPayTermsP(ref sClientsPayTermsXml, alClients);
				}
			}
			return currentStatus;
		}
		private WeltaRia.WebCommon.ReturnCodes FillClientsPayTermsP(ref string sClientsPayTermsXml, ClientsList alClients)
		{
			string sXML = "";
			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out retCode))
			{
				Guid[] arClientIDs = new Guid[alClients.Count];
				for (int i = 0; i < alClients.Count; i++)
				{
					arClientIDs[i] = alClients[i].ClientID;
				}

				retCode = secureService.GetClientsPayTerms(arClientIDs, ref sXML);
				if (retCode == ReturnCodes.Success)
				{
					// The pay terms are returned as decompressed XML text. The caller does the
					// parsing.
					sClientsPayTermsXml = DecompressData(sXML);                    
				}
			}

			return retCode;
		}
	


		#endregion

		#region Server Package Info
		/// <summary>
		/// This function will retrieve an array from available paradigm package versions.
		/// </summary>
		/// <param name="alList">List containing info about each version of each paradigm file.</param>
		/// <param name="ConfiguratorID">The configurator we are trying to open quotes from.</param>
		/// <param name="UserID">The user we are trying to open quotes as.</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillServerPKInfo(ref PKVersionInfoList alList, System.Guid ConfiguratorID, System.Guid UserID)
		{
			ParadigmPlus.WebCommon.ReturnCodes currentStatus = FillServerPKInfoP(ref alList, ConfiguratorID, UserID);
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = FillServerPKInfoP(ref alList, ConfiguratorID, UserID);
				}
			}
			return currentStatus;
		}
		/// <summary>
		/// This function will retrieve an array from available paradigm package versions.
		/// </summary>
		/// <param name="alList">List containing info about each version of each paradigm file.</param>
		/// <param name="ConfiguratorID">The configurator we are trying to open quotes from.</param>
		/// <param name="UserID">The user we are trying to open quotes as.</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		private WeltaRia.WebCommon.ReturnCodes FillServerPKInfoP(ref PKVersionInfoList alList, System.Guid ConfiguratorID, System.Guid UserID)
		{
			string sXML = "";
			// The list is replaced before the call, so any failure leaves the caller with an empty
			// list rather than the previous contents.
			alList = new PKVersionInfoList();

			ParadigmPlus.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sQuote.QuoteService secureService;
			int? remoteAPIVersion;

			if (GetQuoteService(out secureService, out remoteAPIVersion, out retCode))
			{				
				// This uses the quote service rather than the secure services. Package versions
				// are looked up per configurator and user.
				retCode = secureService.GetServerPKInfo(ref sXML, ConfiguratorID, UserID);
				if (retCode == ReturnCodes.Success) 
				{
					sXML = DecompressData(sXML);
					alList.LoadSerialization(sXML);
				}
			}

			return retCode;
		}
		#endregion

		#region Working with SalesRep

		/// <summary>
		/// This function gets the sales rels from database
		/// </summary>
		/// <param name="alSalesRep">The lis of sales rep</param>
		/// <param name="alClients">List of clients for which we need the sales reps</param>
		/// <returns>a return code indicating whether or not the call to the underlying service 
		/// component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillSalesRep(ref ZALDETIA.CommonLibrary.SalesRepList alSalesRep, ZALDETIA.CommonLibrary.ClientsList alClients)
		{
			WeltaRia.WebCommon.ReturnCodes currentStatus = FillSalesRepP(ref alSalesRep, alClients);
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = FillSalesRepP(ref alSalesRep, alClients);
				}
			}
			return currentStatus;
		}
		/// <summary>
		/// This function gets the sales rels from database
		/// </summary>
		/// <param name="alSalesRep">The lis of sales rep</param>
		/// <param name="alClients">List of clients for which we need the sales reps</param>
		/// <returns>a return code indicating whether or not the call to the underlying service 
		/// component was succesfull</returns>
		private WeltaRia.WebCommon.ReturnCodes FillSalesRepP(ref ZALDETIA.CommonLibrary.SalesRepList alSalesRep, ZALDETIA.CommonLibrary.ClientsList alClients)
		{
			string sXML = "";
			// The list is reset before the call, so any failure returns an empty sales rep list.
			alSalesRep = new SalesRepList();

			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out retCode))
			{
				Guid[] arClientIDs = new Guid[alClients.Count];
				for (int i = 0; i < alClients.Count; i++)
				{
					arClientIDs[i] = alClients[i].ClientID;
				}

				retCode = secureService.GetSalesRep(arClientIDs, ref sXML);
				if (retCode == ReturnCodes.Success) 
				{
					sXML = DecompressData(sXML);
					alSalesRep.LoadSerialization(sXML);
				}
			}

			return retCode;
		}

		#endregion
		#region Working with ClientsSalesRep

		/// <summary>
		/// This function will retrieve all ClientsSalesRep.
		/// </summary>
		/// <param name="sClientsSalesRepXml">Return value</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes FillClientsSalesRep(ref string sClientsSalesRepXml, ClientsList alClients)
		{
			WeltaRia.WebCommon.ReturnCodes currentStatus = FillClientsSalesRepP(ref sClientsSalesRepXml, alClients);
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = FillClientsSalesRepP(ref sClientsSalesRepXml, alClients);
				}
			}
			return currentStatus;
		}
		private WeltaRia.WebCommon.ReturnCodes FillClientsSalesRepP(ref string sClientsSalesRepXml, ClientsList alClients)
		{
			string sXML = "";
			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out retCode))
			{
				Guid[] arClientIDs = new Guid[alClients.Count];
				for (int i = 0; i < alClients.Count; i++)
				{
					arClientIDs[i] = alClients[i].ClientID;
				}

				retCode = secureService.GetClientsSalesRep(arClientIDs, ref sXML);
				if (retCode == ReturnCodes.Success)
				{
					// The caller receives raw decompressed XML. On failure the string passed in is
					// left unchanged.
					sClientsSalesRepXml = DecompressData(sXML);
				}
			}

			return retCode;
		}
		#endregion


		#region Working with User Information

		/// <summary>
		/// This private function will check with the Remote Data Access Web Service to see if there
		/// have been any updates since the LastUpdate passed in.
		/// </summary>
		/// <param name="lastupdate">The last time the client machine was updated</param>
		/// <param name="progress">A delegate method to pass status information back to the user.</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		private WeltaRia.WebCommon.ReturnCodes UserLastUpdate(ref System.DateTime lastupdate, ZALDETIA.CommonLibrary.IASIProgressCallback2 progress)
		{
			ParadigmPlus.WebCommon.ReturnCodes currentStatus;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;

			// progress is passed on so that connecting to the service can report status to the
			// user.
			if(GetSecureServices(out secureService, out remoteAPIVersion, out currentStatus, progress))
			{
				// The lookup is always for the logged-in user held in oUser. lastupdate is passed
				// in and overwritten by the service.
				currentStatus = secureService.GetUserLastUpdate(oUser.UserID, ref lastupdate);
			}

			return currentStatus;
		}

		private WeltaRia.WebCommon.ReturnCodes UserQuotePrintHeaderLastUpdate(ref System.DateTime printHeaderLastUpdateDate)
		{
			// This starts as an unknown error and stays that way when GetSecureServices fails. In
			// that case the status it produced in currentStatus is not what is returned.
			ReturnCodes retCode = ReturnCodes.SystemError;

			ParadigmPlus.WebCommon.ReturnCodes currentStatus;
			ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices secureService;
			int? remoteAPIVersion;
			WeltaRia.WebCommon.ReturnCodes serviceReturnCode;

			if (GetSecureServices(out secureService, out remoteAPIVersion, out currentStatus, null))
			{
				// When remoteAPIVersion is null, the lifted comparison is false and the newer call
				// is still attempted. Services below version 5 are never asked for this value.
				if (remoteAPIVersion < 5)
				{
					//The old web service doesn't have this service so we will send back a return code saying it is not supported.
					retCode = ReturnCodes.DATA_ACCESS_NOT_SUPPORTED;
				}
				else
				{
					serviceReturnCode = secureService.GetUserQuotePrintHeaderLastUpdate(oUser.UserID, ref printHeaderLastUpdateDate);
					try
					{
						// The service defines its own ReturnCodes enum. Values are mapped by name,
						// ignoring case, so a service code with no local counterpart becomes
						// SystemError.
						retCode = (WeltaRia.WebCommon.ReturnCodes)System.Enum.Parse(typeof(WeltaRia.WebCommon.ReturnCodes), serviceReturnCode.ToString(), true);
					}
					catch (Exception ex)
					{
						retCode = ReturnCodes.SystemError;
					}
				}
			}

			return retCode;
		}
		

		#endregion

		#region Work with Quote

		/// <summary>
		/// This function will retrieve a specific quote.
		/// </summary>
		/// <param name="QuoteID">The ID of the quote that should be retrieved</param>
		/// <param name="oQuote">The retrieved quote</param>
		/// <param name="sErrorXML">Error information returned by the service</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes GetQuoteFromServer(System.Guid QuoteID, ref ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ref string sErrorXML)
		{
			// The lock is taken here and again inside GetQuoteFromServerP on the same object.
			// Monitor locks are re-entrant, so the nested lock does not deadlock. Holding it
			// across the whole retry keeps another quote download on this instance from running
			// between the failed attempt, the re-login and the second attempt.
			lock (this)
			{
				// The last argument is false, so the full quote with its line items is requested.
				WeltaRia.WebCommon.ReturnCodes currentStatus = GetQuoteFromServerP(QuoteID, ref oQuote, ref sErrorXML, false);
				// This is the same pattern as the other public wrappers. A stale service version
				// gets one re-login and exactly one retry. Any other failure, or a failed login,
				// is returned unchanged.
				if (currentStatus == ReturnCodes.IncompatibleVersion)
				{
					currentStatus = LoginUser();
					if (currentStatus == ReturnCodes.Success)
					{
						currentStatus = GetQuoteFromServerP(QuoteID, ref oQuote, ref sErrorXML, false);
					}
				}
				return currentStatus;
			}
		}
		/// <summary>
		/// This function will retrieve a ClientQuote info only from the database.
		/// </summary>
		/// <param name="QuoteID">The ID of the quote that should be retrieved</param>
		/// <param name="oQuote">The retrieved quote</param>
		/// <param name="sErrorXML">Error information returned by the service</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes GetQuoteFromServerNoLines(System.Guid QuoteID, ref ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ref string sErrorXML)
		{
			lock (this)
			{
				// Passing true asks the service for the quote header information only.
				// GetQuoteFromServerP then marks the result with PartialDataOnly.
				WeltaRia.WebCommon.ReturnCodes currentStatus = GetQuoteFromServerP(QuoteID, ref oQuote, ref sErrorXML, true);
				if (currentStatus == ReturnCodes.IncompatibleVersion)
				{
					currentStatus = LoginUser();
					if (currentStatus == ReturnCodes.Success)
					{
						currentStatus = GetQuoteFromServerP(QuoteID, ref oQuote, ref sErrorXML, true);
					}
				}
				return currentStatus;
			}
		}

		/// <summary>
		/// This function will compare the LineItemMasterID specified to determine if it still exists in the database
		/// </summary>
		/// <param name="QuoteID">The ID of the quote that should be retrieved</param>
		/// <param name="LineItemMasterIDS">The IDs of the LineItemMasters</param>
		/// <param name="Valid">Whether the IDs still exist</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes ValidLineItemMasterIDS(System.Guid QuoteID, System.Collections.Generic.List<System.Guid> LineItemMasterIDS, out bool Valid)
		{
			WeltaRia.WebCommon.ReturnCodes currentStatus = ValidLineItemMasterIDSP(QuoteID, LineItemMasterIDS, out Valid);
			if (currentStatus == ReturnCodes.IncompatibleVersion)
			{
				currentStatus = LoginUser();
				if (currentStatus == ReturnCodes.Success)
				{
					currentStatus = ValidLineItemMasterIDSP(QuoteID, LineItemMasterIDS, out Valid);
				}
			}
			return currentStatus;
		}
		/// <summary>
		/// This function will compare the LineItemMasterID specified to determine if it still exists in the database
		/// </summary>
		/// <param name="QuoteID">The ID of the quote that should be retrieved</param>
		/// <param name="LineItemMasterIDS">The IDs of the LineItemMasters</param>
		/// <param name="Valid">Whether the IDs still exist</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		private WeltaRia.WebCommon.ReturnCodes ValidLineItemMasterIDSP(System.Guid QuoteID, System.Collections.Generic.List<System.Guid> LineItemMasterIDS, out bool Valid)
		{
			// Valid defaults to false, so a failed service call never reports the IDs as still
			// existing.
			Valid = false;
			WeltaRia.WebCommon.ReturnCodes retCode;
			ZALDETIA.RemoteDataAccess.sQuote.QuoteService secureQuoteService;
			int? remoteAPIVersion;

			if (GetQuoteService(out secureQuoteService, out remoteAPIVersion, out retCode))
			{
				// The list is copied to an array for the service proxy. A null list throws here.
				retCode = secureQuoteService.ValidateLineItemMasterIDs(QuoteID, LineItemMasterIDS.ToArray(), out Valid);
			}
			return retCode;
		}
		/// <summary>
		/// This function will retrieve all updates of a specific quote.
		/// </summary>
		/// <param name="quoteID">The ID of the quote that should be retrieved</param>
		/// <param name="quote">The quote to update</param>
		/// <param name="errorXML">Error information returned by the service</param>
		/// <returns>a return code indicating whether or not the call to the underlying service component was succesfull</returns>
		public WeltaRia.WebCommon.ReturnCodes GetQuoteFromServerUpdatesOnly(Guid quoteID, ref ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ref string errorXML, Boolean LoadAllLines, Guid[] lineItems, string quoteDrawingSerialization, string unitConfigurationSerialization, ZALDETIA.CommonLibrary.Quotation.AttachmentHashCodeList attachmentHashes)
		{
			// This shares the instance lock with the other quote download methods, so only one
			// quote transfer runs at a time on this object.
			lock (this)
			{
				WeltaRia.WebCommon.ReturnCodes currentStatus;
				try
				{
					currentStatus = GetQuoteFromServerUdatesOnlyP(quoteID, ref quote, ref errorXML, LoadAllLines, lineItems, quoteDrawingSerialization, unitConfigurationSerialization, attachmentHashes);
					if (currentStatus == ReturnCodes.IncompatibleVersion)
					{
						currentStatus = LoginUser();
						if (currentStatus == ReturnCodes.Success)
						{
							currentStatus = GetQuoteFromServerUdatesOnlyP(quoteID, ref quote, ref errorXML, LoadAllLines, lineItems, quoteDrawingSerialization, unitConfigurationSerialization, attachmentHashes);
						}
					}
				}
				catch(System.Threading.ThreadAbortException ex)
				{
					// An aborted download thread is reported as a distinct return code, so callers
					// can tell cancellation apart from a failure.
					currentStatus= ReturnCodes.Canceled;
				}
				catch
				{
					// Every other exception is turned into a generic error code, so this method
					// reports failures through its return value and does not throw.
					currentStatus= ReturnCodes.SystemError;
				}

				return currentStatus;
			}
		}
		/// <summary>
		/// This runs on a worker thread, one call per line item master. The result goes into the
		/// shared ResultingLIMs list and the status into pLMP.ReturnCode, because a thread callback
		/// cannot return a value.
		/// </summary>
		private void ThreadedDownloadLineItemMasterData(object threadedLIMDownloadParameter)
        {
			ThreadedLIMDownloadParameter pLMP = (ThreadedLIMDownloadParameter)threadedLIMDownloadParameter;
			System.Guid[] chunkid = null;
			string chunk = "";
			System.IO.MemoryStream ms = new System.IO.MemoryStream();
			
			try
            {
				ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster LineItemMaster;

				ZALDETIA.CommonLibrary.LineItemMasterUnitConifgurationComparison lineItemMasterUnitConfigurationComparison=
					pLMP.QUCC.FindLIMUnitConfigurationComparison(pLMP.LimID);

				ZALDETIA.CommonLibrary.LineItemMasterUnitDrawingComparison lineItemMasterUnitDrawingComparison=
					pLMP.QUDC.FindLIMUnitDrawingComparison(pLMP.LimID);


				// Each comparison is sent as its serialization, or as an empty string when none
				// exists for this line item master. The service also receives the rounding
				// settings from appConfig, so the package it prepares already reflects them. On
				// success, chunkid lists the pieces to fetch.
				pLMP.ReturnCode = pLMP.QS.InitializeLineitemMasterPackage3(ref chunkid, oUser.UserID, oUser.MachineID, pLMP.LimID, pLMP.QuoteID, ref chunk, lineItemMasterUnitDrawingComparison==null? string.Empty : lineItemMasterUnitDrawingComparison.GetSerialization(),
					lineItemMasterUnitConfigurationComparison==null? string.Empty : lineItemMasterUnitConfigurationComparison.GetSerialization(), this.appConfig.RoundPricesBeforeStoring, this.appConfig.PercentRoundingPrecision);
				if (pLMP.ReturnCode == WeltaRia.WebCommon.ReturnCodes.Success) 
				{
					// A null or empty chunk list with a successful code adds nothing to
					// ResultingLIMs. ReturnCode still reads Success in that case.
					if (chunkid != null)
					{
						if (chunkid.Length > 0)
						{
							string sBase64;
							int i;
							for (i = 0; i < chunkid.Length; i++)
							{
								sBase64 = "";
								// The lock is on the QuoteService proxy, not on this instance.
								// Worker threads that share the same proxy take turns on it, one
								// chunk request at a time.
								lock (pLMP.QS)
								{
									// ReturnCode is checked again inside the lock before each
									// request. Once a chunk fails, no further requests are sent
									// and the stream is not used.
									if (pLMP.ReturnCode == WeltaRia.WebCommon.ReturnCodes.Success)
									{
										pLMP.ReturnCode = pLMP.QS.GetCompressedQuotePackage(chunkid[i], oUser.UserID, oUser.MachineID, pLMP.LimID, ref sBase64);
										if (pLMP.ReturnCode != WeltaRia.WebCommon.ReturnCodes.Success) break;

										// Each chunk arrives as base64 text. The decoded bytes are
										// appended in chunk order, because only the complete
										// concatenation forms one valid compressed payload.
										byte[] bchunk = System.Convert.FromBase64String(sBase64);
										ms.Write(bchunk, 0, bchunk.Length);
									}
								}
							}
							if (pLMP.ReturnCode == WeltaRia.WebCommon.ReturnCodes.Success)
							{
							
								LineItemMaster = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
								// The data is unzipped only after every chunk has been appended,
								// since a partial archive cannot be decompressed. The bytes are
								// read as UTF-8 with a BOM, or else the default encoding.
								LineItemMaster.LoadSerialization(ZALDETIA.CommonLibrary.Zip.GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(ZALDETIA.CommonLibrary.Zip.UnZipDataByte(ms.ToArray())));

								// This is applied to each downloaded line item master before it
								// becomes visible to other code through ResultingLIMs.
								LineItemMaster.EnsureUnitConfigurationFixed();

								// Several download threads add to the same list, so each Add is
								// done under that list's lock.
								lock(pLMP.ResultingLIMs)pLMP.ResultingLIMs.Add(LineItemMaster);
							}
						}
					}
				}
				
			}
			catch (System.Exception ex) 
			{
				// The original exception is kept as InnerException. Because this runs on a worker
				// thread, whatever starts the thread must observe the exception, or it ends the
				// thread unhandled.
				throw new System.Exception("Error during threaded line item master download.", ex);
			}
			finally
			{
				// The buffer is released on every path, including when the stream was never
				// written to.
				ms.Close();
			}
		}


		/// <summary>
		/// The returned quote is built only after every chunk has been downloaded and decompressed.
		/// On any failure, oQuote is left as the caller passed it.
		/// </summary>
		private WeltaRia.WebCommon.ReturnCodes GetQuoteFromServerP(System.Guid QuoteID, ref ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ref string sErrorXML, Boolean LoadQuoteInfoOnly)
		{
			lock (this)
			{
				WeltaRia.WebCommon.ReturnCodes retCode;
				ZALDETIA.RemoteDataAccess.sQuote.QuoteService secureQuoteService;
				int? remoteAPIVersion;

				if (GetQuoteService(out secureQuoteService, out remoteAPIVersion, out retCode))
				{
					string sQuoteXml = "";

					System.Guid[] chunkid = null;
					System.IO.MemoryStream ms = new System.IO.MemoryStream();

					// The service prepares the quote package and returns the ids of its chunks.
					// Error details come back through sErrorXML, which is passed by reference.
					retCode = secureQuoteService.InitializeQuotePackage6(ref chunkid, oUser.UserID, oUser.MachineID, QuoteID, ref sErrorXML, LoadQuoteInfoOnly);
					// A successful call with no chunks falls through. It returns Success
					// without replacing oQuote.
					if (retCode == ReturnCodes.Success && chunkid != null && chunkid.Length > 0)
					{
						// Progress events are optional. The maximum is raised once with the total
						// chunk count, for example 4.
						if (ChunkMaxCount != null)
						{
							ChunkMaxCount(chunkid.Length);
						}


						string strChunk = "";
						for (int i = 0; i < chunkid.Length; i++)
						{
							strChunk = "";
							// Chunks are fetched strictly in id order, because their bytes are
							// concatenated into a single archive.
							retCode = secureQuoteService.GetCompressedQuotePackage(chunkid[i], oUser.UserID, oUser.MachineID, QuoteID, ref strChunk);

							// On the first failed chunk the loop stops. The error code is returned
							// and the partial stream is discarded.
							if (retCode != ReturnCodes.Success) break;

							byte[] bChunk = System.Convert.FromBase64String(strChunk);
							ms.Write(bChunk, 0, bChunk.Length);

							if (ChunkCount != null)
							{
								// The index passed is zero-based. With 4 chunks the event reports
								// 0, 1, 2 and 3, so the last value is one less than the maximum.
								ChunkCount(i);
							}
						}

						if (retCode == ReturnCodes.Success)
						{
							sQuoteXml = ZALDETIA.CommonLibrary.Zip.GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(ZALDETIA.CommonLibrary.Zip.UnZipDataByte(ms.ToArray()));

							oQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
							oQuote.LoadSerialization(sQuoteXml);
							// This records whether only header data was loaded, so later code can
							// tell it from a full quote.
							oQuote.PartialDataOnly = LoadQuoteInfoOnly;
						}
					}
				}
				return retCode;
			}
        }
		#endregion
	}
}
