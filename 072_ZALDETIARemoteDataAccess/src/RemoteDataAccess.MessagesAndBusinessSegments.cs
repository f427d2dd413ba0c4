using System;
using System.Collections;
using System.Security.Cryptography;
using System.Web;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Xml;
using System.Xml.Serialization;

using ZALDETIA.User;
using WeltaRia.WebCommon;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccess.sQuote;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using System.Threading;

namespace ZALDETIA.RemoteDataAccess
{
	/// <summary>
	/// Summary description for RemoteDataAccess.
	/// </summary>
	public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
	{
		#region implemented methods from IRemoteDataAccess


		/// <summary>
		/// Sets the dealer integration status of a quote
		/// </summary>
		/// <param name="quoteID"></param>
		/// <param name="status"></param>
		/// <param name="integrationDate"></param>
		/// <returns></returns>
	    public ReturnCodes UpdateDealerIntegrationStatus( System.Guid quoteID , int status , string integrationDate , string clientFormat )
		{
			// The lock serializes calls on this instance, so a re-login triggered by one call
			// cannot interleave with another call's request or retry.
			lock(this)
			{
				ReturnCodes ReturnCode;
				ReturnCode = UpdateDealerIntegrationStatusP(quoteID , status , integrationDate , clientFormat);
				// BadUserNameOrPassword means the session has lapsed. Log in again and retry exactly once.
				// If the login fails, its code is returned instead of the original BadUserNameOrPassword.
				if(ReturnCode==ReturnCodes.BadUserNameOrPassword)
				{
					ReturnCode = LoginUser();
					if(ReturnCode==ReturnCodes.Success)
					{
						ReturnCode = UpdateDealerIntegrationStatusP(quoteID , status , integrationDate , clientFormat);
					}
				}
				return ReturnCode;
			}
		}
		/// <summary>
		/// Does a single attempt with no re-login. The public wrapper handles the retry.
		/// </summary>
		private ReturnCodes UpdateDealerIntegrationStatusP(Guid QuoteID , int Status , string IntegrationDate , string clientFormat)
		{
			ReturnCodes oReturnCodes = ReturnCodes.Failure;
			QuoteService oQuoteService;
			int? Version;
			
			// When no service can be obtained, GetQuoteService sets the code that is returned, and
			// no request is sent.
			if(this.GetQuoteService(out oQuoteService , out Version , out oReturnCodes))
			{
				oReturnCodes = oQuoteService.UpdateDealerIntegrationStatus(QuoteID , Status , IntegrationDate , clientFormat);
			}
			return oReturnCodes;
		}

		/// <summary>
		/// <para>Authenticates the user.  The authenticated user is stored on this class
		/// so it doesn't need to be saved on the dataset.</para>
		/// </summary>
		/// <param name="progress">IASIProgressCallback2 empty</param>
		/// <param name="AuthenticationKey">string empty</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes AuthenticateUser(IASIProgressCallback2 progress , string AuthenticationKey)
		{
			lock(this)
			{
				ReturnCodes retVal = AuthUser(progress , AuthenticationKey);
				// AlreadyLoggedIn is reported as Success here, so callers of this overload only
				// ever see Success for a usable session.
				if(retVal == ReturnCodes.AlreadyLoggedIn) retVal = ReturnCodes.Success;
				return retVal;
			}
		} // AuthenticateUser

		/// <summary>
		/// <para>Authenticates the user.  The authenticated user is stored on this class
		/// so it doesn't need to be saved on the dataset.</para>
		/// </summary>
		/// <param name="progress">IASIProgressCallback2 empty</param>
		/// <param name="AuthenticationKey">string empty</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes AuthenticateUser(IASIProgressCallback2 progress , string AuthenticationKey, AuthApplications Appl)
		{
			// Unlike the overload above, AlreadyLoggedIn is passed through unchanged to the
			// caller.
			lock(this)
			{
				return AuthUser(progress , AuthenticationKey, Appl);
			}
		} // AuthenticateUser

		/// <summary>
		/// Gets the message
		/// </summary>
		/// <param name="gMessageID">Guid</param>
		/// <param name="Message">string</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes DoGetMessage(Guid gMessageID , ref string Message)
		{
			lock(this)
			{
				ReturnCodes retVal = GetMessage(gMessageID , ref Message);
				if(retVal == ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal == ReturnCodes.Success)
					{
						retVal = GetMessage(gMessageID , ref Message);
					}
				}
				return retVal;
			}
		} // DoGetMessage

        /// <summary>
        /// Gets the reports
        /// </summary>
        /// <param name="ReportsXML">string</param>
        /// <returns>ReturnCodes</returns>
        public ReturnCodes DoGetReports(ref string ReportsXML)
        {
            lock (this)
            {
                ReturnCodes retVal = GetReports(ref ReportsXML);
                if (retVal == ReturnCodes.BadUserNameOrPassword)
                {
                    retVal = LoginUser();
                    if (retVal == ReturnCodes.Success)
                    {
                        retVal = GetReports(ref ReportsXML);
                    }
                }
                return retVal;
            }
        }

        /// <summary>
        /// Gets the report clients assocation settings
        /// </summary>
        /// <param name="reportAssociations">reportAssociations</param>
        /// <returns>ReturnCodes</returns>
        public ReturnCodes DoGetClientsToReportsAssociationSetting(out ReportAssociations reportAssociations)
        {
            lock (this)
            {   
                // The out parameter must be assigned before the call, so it starts as null. If
                // both attempts fail, it holds whatever the last attempt left.
                reportAssociations = null;
                ReturnCodes retVal = GetClientsToReportsAssociationSetting(out reportAssociations);
                if (retVal == ReturnCodes.BadUserNameOrPassword)
                {
                    retVal = LoginUser();
                    if (retVal == ReturnCodes.Success)
                    {
                        retVal = GetClientsToReportsAssociationSetting(out reportAssociations);
                    }
                }
                return retVal;
            }
        }

		/// <summary>
		/// Authenticate the machine id 
		/// </summary>
		/// <param name="machineIDFromClient">Guid - The machine id of the client</param>
		/// <param name="machineIDServerStored"> Guid - The machine id that is found on teh server.</param>
		/// <param name="callback"></param>
		/// <returns></returns>
		public ReturnCodes DoAuthenticateMachineID(System.Guid machineIDFromClient , string machineName,  int mdbPathHash, out System.Guid machineIDServerStored, IASIProgressCallback2 callback)
		{
			lock(this)
			{
				ReturnCodes retVal = AuthenticateMachineID(machineIDFromClient , machineName, mdbPathHash, out machineIDServerStored, callback);
				if(retVal==ReturnCodes.BadUserNameOrPassword)
				{
					retVal=LoginUser();
					if(retVal==ReturnCodes.Success)
					{
						retVal=AuthenticateMachineID(machineIDFromClient , machineName, mdbPathHash, out machineIDServerStored , callback);
					}
				}
				return retVal;
			}
		}

		/// <summary>
		/// Gets the clients to reports
		/// </summary>
        /// <param name="ReportsXML">string</param>
		/// <param name="ClientID">Guid</param>
		/// <returns></returns>
        public ReturnCodes DoGetClientsToReports(ref string ReportsXML,Guid ClientID)
		{
			lock(this)
			{
                ReturnCodes retVal = GetClientsToReports(ref ReportsXML,ClientID);
				if(retVal==ReturnCodes.BadUserNameOrPassword)
				{
					retVal=LoginUser();
					if(retVal==ReturnCodes.Success)
					{
                        retVal = GetClientsToReports(ref ReportsXML,ClientID);
					}
				}
				return retVal;
			}
		}

		/// <summary>
		/// Checks the server unit drawing hash codes
		/// </summary>
		/// <param name="alList">DrawingHashCodeList</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes DoCheckServerUnitDrawingHashCodes(ref UnitDrawingHashCodeList alList, Guid MachineID, Guid UserID)
		{
			lock(this)
			{
				ReturnCodes retVal = CheckServerUnitDrawingHashCodes(ref alList, MachineID, UserID);
				if(retVal==ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal==ReturnCodes.Success)
					{
						retVal = CheckServerUnitDrawingHashCodes(ref alList, MachineID, UserID);
					}
				}
				return retVal;
			}
		}

		/// <summary>
		/// Checks the server unit config hash codes
		/// </summary>
		/// <param name="alList">UnitConfigurationHashCodeList</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes DoCheckServerUnitConfigHashCodes(ref UnitConfigurationHashCodeList alList, Guid MachineID, Guid UserID)
		{
			lock(this)
			{
				ReturnCodes retVal = CheckServerUnitConfigHashCodes(ref alList, MachineID, UserID);
				if(retVal==ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal==ReturnCodes.Success)
					{
						retVal = CheckServerUnitConfigHashCodes(ref alList, MachineID, UserID);
					}
				}
				return retVal;
			}
		}

		/// <summary>
		/// Gets the hash codes for line item masters
		/// </summary>
		/// <param name="alLines">LineItemMasterHashCodeList</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes DoGetHashCodesForLineItemMasters(ref LineItemMasterHashCodeList alLines, Guid MachineID, Guid UserID, Guid QuoteID)
		{
			lock(this)
			{
				ReturnCodes retVal = GetHashCodesForLineItemMasters(ref alLines , MachineID , UserID , QuoteID);
				if(retVal==ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal == ReturnCodes.Success)
					{
						retVal = GetHashCodesForLineItemMasters(ref alLines , MachineID, UserID ,QuoteID);
					}
				}
				return retVal;
			}
		}

		/// <summary>
		/// Gets user markups
		/// </summary>
		/// <param name="UserID"></param>
		/// <param name="MinMarkupPct"></param>
		/// <param name="MaxMarkupPct"></param>
		/// <param name="MinMarkupAmt"></param>
		/// <param name="MaxMarkupAmt"></param>
		/// <returns></returns>
		public ReturnCodes DoGetUserMinMaxMarkups(Guid UserID, ref float MinMarkupPct, ref float MaxMarkupPct, ref float MinMarkupAmt, ref float MaxMarkupAmt)
		{
			lock(this)
			{
				ReturnCodes retVal = GetUserMinMaxMarkups(UserID, ref MinMarkupPct, ref MaxMarkupPct, ref MinMarkupAmt, ref MaxMarkupAmt);
				if(retVal==ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal==ReturnCodes.Success)
					{
						retVal = GetUserMinMaxMarkups(UserID, ref MinMarkupPct, ref MaxMarkupPct, ref MinMarkupAmt, ref MaxMarkupAmt);
					}
				}
				return retVal;
			}
		}

		/// <summary>
		/// Gets all the messages for a User and Machine
		/// </summary>
		/// <param name="gMachineID"></param>
		/// <param name="gUserID"></param>
		/// <param name="alList"></param>
		/// <returns></returns>
		public ReturnCodes DoGetAllMessages(Guid gMachineID, Guid gUserID, ref NameGUIDList alList)
		{
			lock(this)
			{
				ReturnCodes retVal = GetAllMessages(gMachineID, gUserID, ref alList);
				if(retVal==ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal==ReturnCodes.Success)
					{
						retVal = GetAllMessages(gMachineID, gUserID, ref alList);
					}
				}
				return retVal;
			}
		}

		/// <summary>
		/// Orders the quote
		/// </summary>
		/// <param name="oQuote">clsQuotation</param>
		/// <param name="order">string serialization/error</param>
		/// <param name="alHashCodes">LineItemMasterHashCodeList</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes DoOrder(clsQuotation oQuote, ref string order,  LineItemMasterHashCodeList alHashCodes, Guid UserID, bool UpdateQuoteStatus)
		{
			lock(this)
			{
				// An empty UserID means "the logged-in user". It is replaced before the first
				// attempt, so the retry uses the same user.
				if(UserID == Guid.Empty)
				{
					 UserID = oUser.UserID;
				}

				ReturnCodes retVal;
				try
				{
					retVal = Order(oQuote, ref order,  alHashCodes, UserID, UpdateQuoteStatus);
					if(retVal==ReturnCodes.BadUserNameOrPassword)
					{
						retVal = LoginUser();
						if(retVal == ReturnCodes.Success)
						{
							retVal = Order(oQuote, ref order,  alHashCodes, UserID, UpdateQuoteStatus);
						}
					}
				}
				catch(System.Threading.ThreadAbortException)
				{
					retVal = ReturnCodes.Canceled;
				}
				catch(Exception ex)
				{
					// On any other exception the error text replaces the order string, so callers
					// must check the return code before treating order as a serialization.
					order=CreateErrorMessage(ex,oQuote.QuotationID); 
					retVal=ReturnCodes.SystemError;
				}
				return retVal;
			}
		}

		/// <summary>
		/// Creates the booking on the remote database
		/// </summary>
		/// <param name="oQuote">clsQuotation</param>
		/// <param name="booking">string serialization/error</param>
		/// <param name="alHashCodes">LineItemMasterHashCodeList</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes DoBooking(clsQuotation oQuote, ref string booking, LineItemMasterHashCodeList alHashCodes, bool UpdateQuoteStatus)
		{
			lock(this)
			{
				ReturnCodes retVal;
				try
				{
					retVal = Booking(oQuote, ref booking, alHashCodes, UpdateQuoteStatus);
					if(retVal==ReturnCodes.BadUserNameOrPassword)
					{
						retVal = LoginUser();
						if(retVal == ReturnCodes.Success)
						{
							retVal = Booking(oQuote, ref booking, alHashCodes, UpdateQuoteStatus);
						}
					}
				}
				catch(System.Threading.ThreadAbortException)
				{
					retVal = ReturnCodes.Canceled;
				}
				catch(Exception ex)
				{
					// As in DoOrder, the booking string carries the error text when
					// SystemError is returned.
					booking=CreateErrorMessage(ex,oQuote.QuotationID); 
					retVal=ReturnCodes.SystemError;
				}
				return retVal;
			}
		}


		/// <summary>
		/// Requests a certify booking the quote
		/// </summary>
		/// <param name="oQuote">clsQuotation</param>
		/// <param name="certify">string serialization/error</param>
		/// <param name="alHashCodes">LineItemMasterHashCodeList</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes DoCertify(clsQuotation oQuote, ref string certify, LineItemMasterHashCodeList alHashCodes, bool UpdateQuoteStatus)
		{
			lock(this)
			{
				ReturnCodes retVal;
				try
				{
					retVal = Certify(oQuote, ref certify, alHashCodes, UpdateQuoteStatus);
					if(retVal==ReturnCodes.BadUserNameOrPassword)
					{
						retVal = LoginUser();
						if(retVal == ReturnCodes.Success)
						{
							retVal = Certify(oQuote, ref certify, alHashCodes, UpdateQuoteStatus);
						}
					}
				}
				catch(System.Threading.ThreadAbortException)
				{
					retVal = ReturnCodes.Canceled;
				}
				catch(Exception ex)
				{
					// As in DoOrder, the certify string carries the error text when
					// SystemError is returned.
					certify=CreateErrorMessage(ex,oQuote.QuotationID); 
					retVal=ReturnCodes.SystemError;
				}
				return retVal;
			}
		}

		/// <summary>
		/// gets the cost and lead time of the given quote
		/// </summary>
		/// <param name="oQuote">clsQuotation</param>
		/// <param name="leadtime">string</param>
		/// <param name="alHashCodes">LineItemMasterHashCodeList</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes DoLeadTime(clsQuotation oQuote, ref string leadtime, LineItemMasterHashCodeList alHashCodes)
		{
			lock(this)
			{
				ReturnCodes retVal;
				try
				{
					retVal = LeadTime(oQuote, ref leadtime, alHashCodes);
					if(retVal==ReturnCodes.BadUserNameOrPassword)
					{
						retVal = LoginUser();
						if(retVal == ReturnCodes.Success)
						{
							retVal = LeadTime(oQuote, ref leadtime, alHashCodes);
						}
					}
				}
				catch(System.Threading.ThreadAbortException)
				{
					retVal = ReturnCodes.Canceled;
				}
				catch
				{
					retVal=ReturnCodes.SystemError;
				}
				return retVal;
			}
		}


		/// <summary>
		/// Gets the quote list for the given list of clients
		/// </summary>
		/// <param name="alClients">ArrayList</param>
		/// <param name="QuoteNumber">string</param>
		/// <param name="UserID">Guid</param>
		/// <param name="MachineID">Guid ( created on the remote db)</param>
		/// <param name="alQuotes">ArrayList returned</param>
		/// <param name="AllQuotes">bool</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes GetClientQuotes(ArrayList alClients, string QuoteNumber, Guid UserID, Guid MachineID , ref ArrayList alQuotes, bool AllQuotes )
		{
			lock(this)
			{
				ReturnCodes retVal = ClientQuotes(alClients, QuoteNumber, UserID, MachineID, ref alQuotes, AllQuotes);
				if(retVal==ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal==ReturnCodes.Success)
					{
						retVal = ClientQuotes(alClients, QuoteNumber, UserID, MachineID, ref alQuotes, AllQuotes);
					}
				}
				return retVal;
			}
		}

		/// <summary>
		/// Imports the given quote
		/// </summary>
		/// <param name="QuoteID">Guid</param>
		/// <param name="UserID">Guid</param>
		/// <param name="MachineID">Guid (clients id)</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes DoImportQuote(Guid QuoteID , Guid UserID, Guid MachineID)
		{
			lock(this)
			{
				ReturnCodes retVal = ImportQuote(QuoteID ,  UserID, MachineID);
				if(retVal==ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal==ReturnCodes.Success)
					{
						retVal = ImportQuote(QuoteID ,  UserID, MachineID);
					}
				}
				return retVal;
			}
		}


		/// <summary>
		/// Gets the messages of the day for the application
		/// </summary>
		/// <param name="oMOTD">clsMessageOfTheDayList</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes FillMessageOfTheDayToApplications(ref clsMessageOfTheDayList oMOTD)
		{
			// This method runs without lock(this), unlike the wrappers above.
			ReturnCodes retVal = FillMessageOfTheDayToApplicationsP(ref oMOTD);
			if(retVal==ReturnCodes.BadUserNameOrPassword)
			{
				retVal = LoginUser();
				if(retVal==ReturnCodes.Success)
				{
					retVal = FillMessageOfTheDayToApplicationsP(ref oMOTD);
				}
			}
			return retVal;
		}
		private ReturnCodes FillMessageOfTheDayToApplicationsP(ref clsMessageOfTheDayList oMOTD)
		{
			// A fresh list is created on every attempt, so a retry never appends to entries from
			// the first attempt, and the caller's list is always replaced.
			oMOTD = new clsMessageOfTheDayList();
			ReturnCodes oReturnCodes = ReturnCodes.Failure;

			string msgStream = "";
			int? Version;
			SecureServices oPPSSecureServices;

			if(this.GetSecureServices(out oPPSSecureServices , out Version , out oReturnCodes))
			{
				oReturnCodes = oPPSSecureServices.GetMessageOfTheDayToApplications(ref msgStream);
				if(oReturnCodes == ReturnCodes.Success)
				{
					// A successful call with an empty stream is turned into DataNotFoundInDatabase. The list stays
					// empty in that case.
					if(msgStream.Length>0)
					{
						oMOTD.LoadSerialization(msgStream);
					}
					else
					{
						oReturnCodes=ReturnCodes.DataNotFoundInDatabase;
					}
				}
			}
			else
			{
				// Any failure to obtain the service is reported as plain Failure, whatever code
				// GetSecureServices produced.
				oReturnCodes = ReturnCodes.Failure;
			}
			return oReturnCodes;
		}

		/// <summary>
		/// Gets the message of the day
		/// </summary>
		/// <param name="oMOTD">clsMessageOfTheDayList</param>
		/// <returns>ReturnCodes</returns>
		public ReturnCodes FillMessageOfTheDay(ref clsMessageOfTheDayList oMOTD)
		{
			ReturnCodes retVal = FillMessageOfTheDayP(ref oMOTD);
			if(retVal==ReturnCodes.BadUserNameOrPassword)
			{
				retVal = LoginUser();
				if(retVal==ReturnCodes.Success)
				{
					retVal = FillMessageOfTheDayP(ref oMOTD);
				}
			}
			return retVal;
		}
		private ReturnCodes FillMessageOfTheDayP(ref clsMessageOfTheDayList oMOTD)
		{
			// A fresh list is created on every attempt, as in FillMessageOfTheDayToApplicationsP.
			oMOTD = new clsMessageOfTheDayList();
			ReturnCodes oReturnCodes = ReturnCodes.Failure;
			string msgStream = "";
			int? Version;
			SecureServices oPPSSecureServices;

			if(this.GetSecureServices(out oPPSSecureServices , out Version , out oReturnCodes))
			{
				oReturnCodes = oPPSSecureServices.GetAllMessageOfTheDay(ref msgStream);
				if(oReturnCodes == ReturnCodes.Success)
				{
					if(msgStream.Length>0)
					{
						oMOTD.LoadSerialization(msgStream);
					}
					else
					{
						// A successful call with an empty stream is reported as DataNotFoundInDatabase, and the
						// list stays empty.
						oReturnCodes=ReturnCodes.DataNotFoundInDatabase;
					}
				}
			}
			else
			{
				oReturnCodes = ReturnCodes.Failure;
			}
			return oReturnCodes;
		}

		/// <summary>
		/// Gets the last message of the day updated from the remote database
		/// </summary>
		/// <returns>DateTime</returns>
		public DateTime GetLastMsgOfTheDayUpdated(Guid UserID)
		{
			// DateTime.MinValue is returned when both attempts fail. The ReturnCodes value is not
			// passed on, so callers can only detect failure by this value.
			DateTime dtReturnValue = DateTime.MinValue;
			ReturnCodes retVal = this.GetLastMsgOfTheDayUpdatedP(UserID, ref dtReturnValue);
			if(retVal==ReturnCodes.BadUserNameOrPassword)
			{
				retVal = LoginUser();
				if(retVal==ReturnCodes.Success)
				{
					retVal = GetLastMsgOfTheDayUpdatedP(UserID, ref dtReturnValue);
				}
			}
			return dtReturnValue;
		}
		private ReturnCodes GetLastMsgOfTheDayUpdatedP(Guid UserID, ref DateTime dtLastMsgOfTheDayUpdated)
		{
			
			ReturnCodes oReturnCodes = ReturnCodes.Failure;
			int? Version;
			SecureServices oPPSSecureServices;

			if(this.GetSecureServices(out oPPSSecureServices , out Version , out oReturnCodes))
			{
				// The service writes the date straight into the ref parameter.
				oReturnCodes = oPPSSecureServices.GetLastMsgOfTheDayUpdated(UserID, ref dtLastMsgOfTheDayUpdated);
			}
			return oReturnCodes;
		}

	
		/// <summary>
		/// Checks all of the local resources with the server and returns a serilaized string containing inserts that should be made to the local
		/// resource table based on the results of the resource comparisons
		/// </summary>
		/// <param name="SerializedInputData">string  -  serialized input</param>
		/// <param name="SerializedOuputData">string  -  serialized output</param>
		/// <returns>ReturnCodes - the value should only be success or DataNotFoundInDatabase since this could be
		/// valid results for incremental changes to the local db</returns>
		public ReturnCodes GetDataForLocalSync(string SerializedInputData, out string SerializedOuputData)
		{
			ReturnCodes oReturnCodes = GetDataForLocalSyncP(SerializedInputData, out SerializedOuputData);
			if(oReturnCodes==ReturnCodes.BadUserNameOrPassword)
			{
				oReturnCodes = LoginUser();
				if(oReturnCodes==ReturnCodes.Success)
				{
					oReturnCodes = GetDataForLocalSyncP(SerializedInputData, out SerializedOuputData);
				}
			}
			return oReturnCodes;
		}
		private ReturnCodes GetDataForLocalSyncP(string SerializedInputData, out string SerializedOuputData)
		{
			// The output is set to empty first so that failure paths still leave it assigned.
			SerializedOuputData = string.Empty;

			//1. Open up connection to the Remote Web Service

			SecureServices oPPSSecureServices;
			ReturnCodes oReturnCodes;
			int? Version;
			
			if(this.GetSecureServices(out oPPSSecureServices , out Version , out oReturnCodes))
			{
				oReturnCodes = oPPSSecureServices.GetDataForLocalSync(SerializedInputData, out SerializedOuputData);
				if(oReturnCodes==ReturnCodes.Success)
				{
					// The payload is decompressed only when the call succeeds. On any other code,
					// the output is passed back exactly as the service returned it.
					SerializedOuputData = DecompressData(SerializedOuputData);
				}
			}

			return oReturnCodes;
		}

		private ReturnCodes FillBusinessSegments(ref BusinessSegmentList oA, Guid UserID, string Password)
		{
			string tmp = "";
			oA = new BusinessSegmentList();

			SecureServices oPPSSecureServices;
			ReturnCodes oReturnCodes;
			int? Version;
			
			if(this.GetSecureServices(out oPPSSecureServices , out Version , out oReturnCodes))
			{
				// The list is rebuilt on every attempt. The service is called with an empty Guid
				// and a null password.
				oReturnCodes = oPPSSecureServices.GetBusinessSegments(ref tmp, Guid.Empty, null);
				if(oReturnCodes==ReturnCodes.Success)
				{
					// The payload arrives compressed and must be decompressed before
					// LoadSerialization can read it.
					tmp=DecompressData(tmp);
					oA.LoadSerialization(tmp);
				}
			}
			return oReturnCodes;
		}

		public ReturnCodes FillBusinessSegmentsClass(ref BusinessSegmentList oA, Guid UserID, string Password)
		{
			lock(this)
			{
				ReturnCodes retVal = FillBusinessSegments(ref oA, UserID, Password);
				if(retVal == ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal == ReturnCodes.Success)
					{
						retVal = FillBusinessSegments(ref oA, UserID, Password);
					}
				}
				return retVal;
			}
		}


		/// <summary>
		/// Fills in user to business segment from .net web service
		/// </summary>
		/// <param name="oA">ArrayList to store the values</param>
		/// <param name="UserID">User ID</param>
		/// <param name="Password">User password</param>
		/// <returns>return value</returns>
		private ReturnCodes FillUserToBusinessSegments(ref ArrayList oA , Guid UserID , string Password)
		{

			XmlNode TDataItem;
			string xmlBusSegs = "";
			int ID;
			ReturnCodes retCode = ReturnCodes.Success;

			SecureServices oPPSSecureServices;
			int? Version;
			
			if(this.GetSecureServices(out oPPSSecureServices , out Version , out retCode))
			{
				// Services older than version 8 use the legacy XML call. If Version is null, the
				// comparison is false and the versioned call below is used.
				if(Version<8)
				{
					retCode = oPPSSecureServices.GetUserBusinessSegments( ref xmlBusSegs , UserID , Password );
				
					if( retCode == ReturnCodes.Success )
					{
						xmlBusSegs = DecompressData(xmlBusSegs);
						XmlDocument oDoc=new XmlDocument();
						oDoc.LoadXml(xmlBusSegs);
						// Each child of the root element is one segment. Children with no
						// BusinessSegmentID node are skipped. A non-integer ID makes int.Parse
						// throw, and the exception propagates.
						foreach( XmlNode oBusSeg in oDoc.DocumentElement )
						{
							TDataItem = oBusSeg.SelectSingleNode("BusinessSegmentID");
							if(TDataItem != null)
							{
								ID = int.Parse(TDataItem.InnerText);
								// IDs are appended to the caller's list, which is not cleared
								// first.
								oA.Add(ID);
							}
						}
					}
				}
				else
				{
					string Response = "";
					retCode = oPPSSecureServices.GetUserBusinessSegmentsVersioned("", out Response);
					// The versioned call has its own re-login and retry. Together with the
					// wrapper's retry, this can mean up to two logins per public call.
					if(retCode == ReturnCodes.BadUserNameOrPassword)
					{
						retCode = LoginUser();
						if(retCode == ReturnCodes.Success)
						{
							retCode = oPPSSecureServices.GetUserBusinessSegmentsVersioned("", out Response);
						}
					}
					if(retCode == ReturnCodes.Success)
					{
						// The versioned response is parsed as it arrives, without DecompressData.
						GetUserBusinessSegmentsOutput oOut = new GetUserBusinessSegmentsOutput(Response);
						// A null or empty ID collection adds nothing and still returns Success.
						if(oOut.BusinessSegmentIDs != null && oOut.BusinessSegmentIDs.Count>0)
						{
							foreach(int iBusSegID in oOut.BusinessSegmentIDs)
							{
								oA.Add(iBusSegID);
							}
						}
					}
				}
			}
			return retCode;
		}

		public ReturnCodes FillUserToBusinessSegmentsClass(ref ArrayList oA, Guid UserID, string Password)
		{
			lock(this)
			{
				ReturnCodes retVal = FillUserToBusinessSegments(ref oA, UserID, Password);
				if(retVal == ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal == ReturnCodes.Success)
					{
						retVal = FillUserToBusinessSegments(ref oA, UserID, Password);
					}
				}
				return retVal;
			}
		}

		/// <summary>
		/// Fills in order types for the package dialog
		/// </summary>
		/// <param name="alOrderTypes">OrderTypeList to store the values</param>
		/// <returns>return value</returns>
		public ReturnCodes FillOrderTypes( ref OrderTypeList alOrderTypes )
		{
			ReturnCodes retVal = FillOrderTypesP(ref alOrderTypes);
			if(retVal==ReturnCodes.BadUserNameOrPassword)
			{
				retVal = LoginUser();
				if(retVal==ReturnCodes.Success)
				{
					retVal = FillOrderTypesP(ref alOrderTypes);
				}
			}
			return retVal;
		}
		private ReturnCodes FillOrderTypesP(ref OrderTypeList alOrderTypes)
		{
			string xmlOrderTypes = "";
			alOrderTypes = new OrderTypeList();
			SecureServices oPPSSecureServices;
			ReturnCodes oReturnCodes;
			int? Version;
			
			if(this.GetSecureServices(out oPPSSecureServices , out Version , out oReturnCodes))
			{
				oReturnCodes = oPPSSecureServices.GetOrderTypes(ref xmlOrderTypes);
				if(oReturnCodes==ReturnCodes.Success)
				{
					xmlOrderTypes= DecompressData(xmlOrderTypes);
					alOrderTypes.LoadSerialization(xmlOrderTypes);
				}
			}
			return oReturnCodes;
		}

		/// <summary>
		/// Fills in security settings values
		/// </summary>
		/// <param name="alSecuritySettings">SecuritySettingsList to store the values</param>
		/// <returns>return value</returns>
		public ReturnCodes GetSecuritySettings(ref SecuritySettingsList alSecuritySettings)
		{
			ReturnCodes retVal = GetSecuritySettingsP(ref alSecuritySettings);
			if(retVal==ReturnCodes.BadUserNameOrPassword)
			{
				retVal = LoginUser();
				if(retVal==ReturnCodes.Success)
				{
					retVal = GetSecuritySettingsP(ref alSecuritySettings);
				}
			}
			return retVal;
		}
		private ReturnCodes GetSecuritySettingsP(ref SecuritySettingsList alSecuritySettings)
		{
			string xmlSecuritySetting = "";
			alSecuritySettings = new SecuritySettingsList();
			SecureServices oPPSSecureServices;
			ReturnCodes oReturnCodes;
			int? Version;
			
			if(this.GetSecureServices(out oPPSSecureServices , out Version , out oReturnCodes))
			{
				oReturnCodes = oPPSSecureServices.GetSecuritySettings2(ref xmlSecuritySetting);
				if(oReturnCodes==ReturnCodes.Success)
				{
					xmlSecuritySetting= DecompressData(xmlSecuritySetting);
					alSecuritySettings.LoadSerialization(xmlSecuritySetting);
				}
			}
			return oReturnCodes;
		}

		/// <summary>
		/// Fills in custom line type values
		/// </summary>
		/// <param name="oA">ArrayList to store the values</param>
		/// <param name="UserID">User ID</param>
		/// <param name="Password">User password</param>
		/// <returns>return value</returns>
		private ReturnCodes FillCustomLineTypes(ref ArrayList oA , Guid UserID , string Password)
		{
			XmlNode TDataItem;
			string xmlCusLineTypes = "";
			CustomLineTypes cltTemp;
			ReturnCodes retCode = ReturnCodes.Success;

			SecureServices oPPSSecureServices;
			int? Version;
			
			if(this.GetSecureServices(out oPPSSecureServices , out Version , out retCode))
			{
				// As with business segments, a null Version selects the versioned path.
				if(Version < 8)
				{
					retCode = oPPSSecureServices.GetCustomLineTypes(ref xmlCusLineTypes , UserID , Password);
					if(retCode == ReturnCodes.Success)
					{
						xmlCusLineTypes= DecompressData(xmlCusLineTypes);
						XmlDocument oDoc=new XmlDocument();
						oDoc.LoadXml(xmlCusLineTypes);

						foreach( XmlNode oLineType in oDoc.DocumentElement )
						{
							cltTemp = new CustomLineTypes();
							// ID and Name are required on each line type. If the ID node is
							// missing, reading InnerText fails. A non-integer ID makes int.Parse
							// throw.
							TDataItem = oLineType.SelectSingleNode("ID");
							cltTemp.ID = int.Parse(TDataItem.InnerText);
							TDataItem = oLineType.SelectSingleNode("Name");
							cltTemp.Name = TDataItem.InnerText;
							// AllowNegative is true only for a positive integer, for example "1"
							// or "2". "0", a negative number, unparsable text or a missing node
							// all give false.
							TDataItem = oLineType.SelectSingleNode("AllowNegative");
							if( TDataItem != null )
							{
								try
								{
									int n = int.Parse(TDataItem.InnerText);
									cltTemp.AllowNegative = n > 0;
								}
								catch{	cltTemp.AllowNegative = false; }
							}
							else
								cltTemp.AllowNegative = false;

							// Line types are appended to the caller's list, which is not cleared
							// first.
							oA.Add(cltTemp);
						}
					}
				}
				else
				{
					string Response = "";
					retCode = oPPSSecureServices.GetCustomLineTypesVersioned("", out Response);
					// The versioned call has its own re-login and retry, on top of the one in
					// FillCustomLineTypesClass.
					if(retCode == ReturnCodes.BadUserNameOrPassword)
					{
						retCode = LoginUser();
						if(retCode == ReturnCodes.Success)
						{
							retCode = oPPSSecureServices.GetCustomLineTypesVersioned("", out Response);
						}
					}
					if(retCode == ReturnCodes.Success)
					{
						// Unlike the versioned business segment call, this response is
						// decompressed before it is parsed.
						Response = DecompressData(Response);
						GetCustomLineTypesOutput oOut = new GetCustomLineTypesOutput(Response);
						// A null result or an empty collection adds nothing and still returns
						// Success.
						if(oOut != null && oOut.CustomLineTypes != null && oOut.CustomLineTypes.Count>0)
						{
							foreach(CustomLineType oCustomLineType in oOut.CustomLineTypes)
							{
								cltTemp = new CustomLineTypes();
								cltTemp.ID = oCustomLineType.ID;
								cltTemp.Name = oCustomLineType.Name;
								cltTemp.AllowNegative = oCustomLineType.AllowNegative;
								oA.Add(cltTemp);
							}
						}
					}
				}
			}
			return retCode;
		}

		public ReturnCodes FillCustomLineTypesClass(ref ArrayList oA, Guid UserID, string Password)
		{
			lock(this)
			{
				ReturnCodes retVal = FillCustomLineTypes(ref oA, UserID, Password);
				if(retVal == ReturnCodes.BadUserNameOrPassword)
				{
					retVal = LoginUser();
					if(retVal == ReturnCodes.Success)
					{
						retVal = FillCustomLineTypes(ref oA, UserID, Password);
					}
				}
				return retVal;
			}
		}
		#endregion
	}
}
