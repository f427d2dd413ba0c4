using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Text;
using System.Xml;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.Authenticate;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.IDataAccess;

using WeltaRia;
using WeltaRia.WebCommon;
using WeltaRia.DaltaRix;
using WeltaRia.ProgrammingPoints;

using ZALDETIA.User;
using ConfiguratorStruct = ZALDETIA.CommonLibrary.ConfiguratorStruct;
using DaltaRix = WeltaRia.DaltaRix;
using Encryption = WeltaRia.WebCommon.Encryption;

namespace ZALDETIA.Tools.Testing
{
	/// <summary>
	/// Wrapper class for Paradigm+ functions used for load testing. This wrapper supports limited authentication,
	/// and SimpleQuoteOperations provides a layer of abstraction from the Paradigm+ objects and pages.
	/// </summary>
	public class ParadigmLoadTestingWrapper
	{
		private bool m_bUserAuthenticated;
		private string m_sAppPath;
		private string m_sLastError;
		private int m_iExitCode;
		private string m_sXmlMessage;
		
		private LineItemMasterHashCodeList m_alHashCodes;
		
		private clsApplicationObject m_oAppObject;
		private clsAuthenticate m_oAuthenticate;
		private clsUser m_oUser;
		private ReturnCodes m_rcStatus;
		
		private SimpleQuoteOperations m_oSQO;
		private string m_sPKOverridePath;

		/// <summary>
		/// Used to skip the save to the local database. Used when the client does not know a quote is too big to save
		/// until it has already been run.  This will save some time with large quotes.
		/// </summary>
		private bool m_bSkipSaveLocal;


		private ConfiguratorStructList m_alConfigurators;

		private string m_sQuoteSearchList;

		private const string BOOK_ERROR = "Error booking quote:";
		private const string NULL_QUOTE_ERROR = "Quote is null";
		private const string CONTRACT_USER_ERROR = "Quote cannot be contracted until the user has been authenticated";
		private const string BOOK_USER_ERROR = "Quote cannot be booked until the user has been authenticated";
		private const string UPDATE_PK_USER_ERROR = "Quote PK cannot be updated until the user has been authenticated";
		private const string QUOTE_NUM_ERROR = "Quote number is invalid";
		private const string QUOTE_IMPORT_USER_ERROR = "Quote cannot be imported until the user has been authenticate";
		private const string QUOTE_IMPORT_ERROR = "Error importing quote:";
		private const string QUOTE_ID_ERROR = "Quote ID is invalid";
		private const string QUOTE_ID_NOT_FOUND_ERROR = "Quote ID could not be found.";
		private const string QUOTE_IMPORT_FAIL_ERROR = "Quote failed to import: ";
		private const string QUOTE_LOCKED_ERROR = "IsQuoteLocked failed";
		private const string QUOTE_LOCKED_USER_ERROR = "Cannot check for locked quote until user has been authenticated";
		private const string QUOTE_UNLOCK_ERROR = "UnlockQuote failed";
		private const string QUOTE_UNLOCK_USER_ERROR = "Cannot unlock quote until user has been autheticated";

		public ParadigmLoadTestingWrapper(string AppPath, bool SkipSaveLocal)
		{
			m_bUserAuthenticated = false;

			m_sXmlMessage = "";
			m_sLastError = "";
			// -1 means the autoloader process has not run yet.
			m_iExitCode = -1;

			m_bSkipSaveLocal = SkipSaveLocal;

			//add this agian to get the app path value
			if (AppPath != null && AppPath.Length > 0)
			{
				m_sAppPath = AppPath;
			}
			else
			{
				// With no path given, the folder of this assembly is used.
				// "C:\Tools\ParadigmLoadTest.dll" becomes "C:\Tools".
				m_sAppPath = typeof(ParadigmLoadTestingWrapper).Assembly.Location;
				m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);
			}

			//Define all the base so we don't have to have 100's of functions in this class for each one.
			m_oAppObject = new clsApplicationObject(m_sAppPath);
			AProgrammingPoints programmingPoints = ProgrammingPointsHelper.CreateProgrammingPoints(m_oAppObject.AppConfig, 
				m_sAppPath + "\\");
			m_oAuthenticate = new clsAuthenticate(m_oAppObject.RemoteDataAccess, m_oAppObject.LocalDataAccess, (ILoginConfiguration)m_oAppObject.AppConfig, m_oAppObject.RemoteDataAccessSQL, m_oAppObject, programmingPoints);
			m_oUser = m_oAppObject.User;

			//also get these in the same place
			clsQuotation.LineNumberSeed = m_oAppObject.AppConfig.LineNumberSeed;
			clsQuotation.UniqueMinorLineNumber = m_oAppObject.AppConfig.UniqueMinorLineNumber;
			clsQuotation.LineNumberStart = m_oAppObject.AppConfig.LineItemStartNumber;
			clsQuotation.EnablePOFunctionality = m_oAppObject.AppConfig.EnablePOFunctionality;

			m_rcStatus = ReturnCodes.Success;
		}

		/// <summary>
		/// Return the authentication status of this wrapper.
		/// </summary>
		public bool IsUserAuthenticated
		{
			get
			{
				return m_bUserAuthenticated;
			}
		}

		public string LastErrorMessage
		{
			get
			{
				return m_sLastError;
			}
		}

		/// <summary>
		/// Exit code returned by the autoloader process, in case your implementation needs to take specific actions depending on the response.
		/// </summary>
		public int ExitCode
		{
			get
			{
				return m_iExitCode;
			}
		}

		/// <summary>
		/// Return the current configuration info.
		/// </summary>
		public string AppConfigSerialized
		{
			get
			{
				if (m_oAppObject != null && m_oAppObject.AppConfig != null)
				{
					return m_oAppObject.AppConfig.GetSerialization();
				}
				return "";
			}
		}

		/// <summary>
		/// Return a reference to the application configuration.
		/// </summary>
		public clsApplicationConfiguration AppConfig
		{
			get
			{
				if (m_oAppObject != null)
				{
					return m_oAppObject.AppConfig;
				}

				return null;
			}
		}
		
		public clsApplicationObject AppObject
		{
			get
			{
				return m_oAppObject;
			}
		}

		/// <summary>
		/// Attempt to authenticate a user on the server.
		/// </summary>
		/// <param name="Username">Username credentials</param>
		/// <param name="Password">Password credentials</param>
		/// <returns>True if authenticated successfully.</returns>
		public bool AuthenticateUser(string Username, string Password)
		{
			m_sLastError = string.Empty;
			try
			{	//Set these 
				// Credentials are escaped the same way as SQL text before authentication.
				m_oUser.UserName = SQLHelper.MakeSQLStatementSafeNoQuotes(Username);
				m_oUser.Password = SQLHelper.MakeSQLStatementSafeNoQuotes(Password);

				//shouldn't have to do this
				m_oUser.LocalMode = false;

				//attempt authentication
				LoginStatus status = m_oAuthenticate.AuthenticateUser(m_oUser, null, AuthApplications.CenterPoint); //remote authentication

				// A login that goes through (also with the password about to expire) counts as
				// authenticated. Initialize runs before the flag is set, so a throw there leaves the
				// user unauthenticated.
				if (status == LoginStatus.Success || status == LoginStatus.SuccessButPasswordAboutToExpire)
				{
					Initialize();
					m_bUserAuthenticated = true;
				}
				else
				{
					m_bUserAuthenticated = false;
					m_sLastError = "Authentication failed: " + status.ToString();
				}
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error authenticating and initializing user:");
			}

			return m_bUserAuthenticated;
		}

		private void Initialize()
		{
			// Initialize runs only after login, because the data access to use depends on whether
			// the user is a manufacturer.
			m_oAppObject.VersionIDNoAppDomain = 
				m_oAppObject.LocalDataAccess.GetCurrentVersionID(
				m_oAppObject.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor));


			//Deal with permission to view all Quotes.
			if (UserSecurityParser.ValidateSecurity(m_oAppObject.User.SecurityXML, "ImportAllQuotes"))
				m_oAppObject.LocalDataAccess.ViewAllQuotesForClient = true;


			//do this again cause we are not using an app domain so the initialize we did earlier didn't help
			m_oAppObject.LocalDataAccess.OverridePathForLoadTesting(m_sAppPath);

			// Manufacturers work directly against the remote SQL access and remote unit
			// configuration storage. Dealers use the local database.
			if (m_oUser.Manufacturer)
			{
				m_oAppObject.CreateRemoteDataAccessSQL(true);
				m_oAppObject.DataAccess = m_oAppObject.RemoteDataAccessSQL;
				
				FENMERO.UnitConfigurationDataAccess.RemoteUnitConfigurationDataAccess unitConfigurationDataAccess = 
					new FENMERO.UnitConfigurationDataAccess.RemoteUnitConfigurationDataAccess(
					m_oAppObject.AppConfig.GetUnitConfigurationBlobStorageOnDemandConfiguration());
				clsLineItemMaster.UnitConfigurationDataAccess = unitConfigurationDataAccess as ZALDETIA.CommonLibrary.IUnitConfigurationDataAccess;
			}
			else
			{
				m_oAppObject.DataAccess = m_oAppObject.LocalDataAccess;

				FENMERO.UnitConfigurationDataAccess.LocalUnitConfigurationDataAccess unitConfigurationDataAccess = 
					new FENMERO.UnitConfigurationDataAccess.LocalUnitConfigurationDataAccess(
					new LocalUnitConfigurationDataAccessConfiguration(
					m_oAppObject.AppConfig.LocalUserDatabase, m_oAppObject.AppConfig.EnablePOFunctionality));
				clsLineItemMaster.UnitConfigurationDataAccess = unitConfigurationDataAccess as ZALDETIA.CommonLibrary.IUnitConfigurationDataAccess;
			}
			m_oSQO = new SimpleQuoteOperations(m_oAppObject);
			// Pop-ups are disabled so operations never wait on a dialog during unattended runs.
			m_oSQO.DisablePopUps = true;
		}

		/// <summary>
		/// Load a quote.
		/// </summary>
		/// <param name="QuoteNumber">Quote to load.</param>
		/// <returns>An instance of an opened clsQuotation. </returns>
		public clsQuotation LoadQuote(string QuoteNumber)
		{
			m_sLastError = string.Empty;
			if (!m_bUserAuthenticated)
			{
				m_sLastError = "Quote cannot be loaded until the user has been authenticated.";
				return null;
			}

			if (QuoteNumber == null || QuoteNumber.Trim().Length < 1)
			{
				m_sLastError = "Quote number is not valid.";
				return null;
			}

			try
			{
				// Get the quote id.
				System.Guid Quote_ID = m_oAppObject.DataAccess.GetQuoteID(QuoteNumber);

				if (Quote_ID != System.Guid.Empty)
				{
					return (this.LoadQuote(Quote_ID));
				}
				else
				{
					m_sLastError = QUOTE_ID_NOT_FOUND_ERROR;
					return (null);
				}
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error searching for quote:");
				return null;
			}
		}

		/// <summary>
		/// Load a quote.
		/// </summary>
		/// <param name="QuoteID">Quote to load.</param>
		/// <returns>An instance of an opened clsQuotation. </returns>
		public clsQuotation LoadQuote(System.Guid QuoteID)
		{
			m_sLastError = string.Empty;
			if (!m_bUserAuthenticated)
			{
				m_sLastError = "Quote cannot be loaded until the user has been authenticated.";
				return null;
			}

			System.Guid emptyGuid = System.Guid.Empty;
			if (emptyGuid.Equals(QuoteID))
			{
				m_sLastError = "QuoteID is not valid.";
				return null;
			}

			try
			{
				clsQuotation quote = m_oSQO.LoadQuote(QuoteID, true, false, m_oAppObject.AppConfig.ApplicationName, true);
				if (quote != null)
				{
					return quote;
				}
				else
				{
					m_sLastError = m_oSQO.LastErrorMessage;
					return null;
				}
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error loading quote:");
				return null;
			}
		}

		public clsQuotation CopyQuote(clsQuotation OriginalQuote)
		{
			m_sLastError = string.Empty;
			try
			{
				if (OriginalQuote != null)
				{
					clsQuotation newQuote = new clsQuotation();
					// SmartClone returns the new quote. The object created on the line above is
					// discarded.
					newQuote = OriginalQuote.SmartClone(true, false, null, null, true, true, true, true);
					newQuote.ResetFieldsForCopy();

					// Reset Work Orders also.					
					foreach (Object o in newQuote.LineItemMasters)
						foreach (clsLineItem LI in ((clsLineItemMaster)o).GetAllLineItems())
						{
							// Work order numbers and PO line IDs are regenerated on every nested
							// line so the copy shares none with the original.
							LI.ResetWorkOrderNumber();
							SetLineItemPOID(LI);
						}

					return newQuote;
				}
				else
				{
					m_sLastError = "This quote cannot be copied because it has not been initialized.";
				}
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error copying quote:");
			}

			return null;
		}

		/// <summary>
		/// Save the quote as is.
		/// </summary>
		/// <returns></returns>
		public bool SaveQuote(clsQuotation QuoteToSave, bool SkipLocalSave)
		{
			m_sLastError = "";
			m_sXmlMessage = "";
			if (!m_bUserAuthenticated)
			{
				m_sLastError = "This quote cannot be saved until a user has been authenticated.";
				return false;
			}

			if (QuoteToSave == null)
			{
				m_sLastError = "This quote cannot be saved because it has not been initialized.";
				return false;
			}

			return SaveQuote(true, QuoteToSave, SkipLocalSave);
		}

		/// <summary>
		/// Inner call for both saves to the local DB or server.
		/// </summary>
		/// <param name="SaveToServer">Save to the server as well.</param>
		/// <returns>Success or not.</returns>
		private bool SaveQuote(bool SaveToServer, clsQuotation QuoteToSave, bool SkipLocalSave)
		{
			// Save the quote locally.
			try
			{
				bool bResult = true;
					
				// The full local save runs unless skipping was requested. A manufacturer saving to
				// the server always takes the full save, even when SkipLocalSave is true. Every
				// other skipped case only refreshes prices.
				if (!SkipLocalSave || (m_oUser.Manufacturer && SaveToServer))
				{
					bResult = m_oSQO.SaveQuote(QuoteToSave, false, true, true);
				}
				else
				{
					// When skipping the save, we still need to update prices.
					SimpleQuoteOperations.UpdatePricesBeforeSave(QuoteToSave, m_oAppObject);
				}

					
				if (bResult && SaveToServer)
				{	//dealers don't download but just get what they have available.  
						
					// Dealers save to the server through RemoteDataAccess and only when a
					// connection exists. Without a connection the method still returns true after
					// the local save.
					if (!m_oUser.Manufacturer)
					{
						if (m_oAppObject.RemoteDataAccess.HaveServerConnection(m_oAppObject.AppConfig.SecureService))
						{
							// Save to the server.
							if (SaveQuoteToServer(QuoteToSave))
							{	// Even if we skip the local save, we should change the dirty bit
								// to false only after we know it was saved successfully to the server.
								if (!SkipLocalSave)
								{
									m_oAppObject.LocalDataAccess.UpdateQuoteDirtyBit(
										QuoteToSave.QuotationID, LocalQuoteDirtyBit.None);
								}
							}
							else
							{
								return (false);								
							}
						}
					}

					//if the remotedataaccesssql is not null then we should have a connection and the user is manufacturer.
					//we no longer want to check if the user is a manufacturer or not when they save since this could cause
					//the quote to open up as view for their own account.  This can be confusing if the person doesn't realize they
					//are actually editing an account they are logged into.  This is most important when you allow the account to sit 
					//without logging out for long periods of time. So, always add the quote to the user and machine from now on.
					if (m_oUser.Manufacturer && m_oAppObject.RemoteDataAccessSQL != null)
					{
						m_oAppObject.RemoteDataAccessSQL.AddQuoteToUserAndMachine(QuoteToSave.QuotationID, DateTime.Now, m_oAppObject.User.MachineID, m_oAppObject.User.UserID);
					}
					return true;
				}
				else if (!bResult)
				{
					m_sLastError = "Error saving quote: ";
					if (m_oSQO != null && !string.IsNullOrEmpty(m_oSQO.LastErrorMessage))
					{
						m_sLastError += m_oSQO.LastErrorMessage;
					}
					m_sLastError += Environment.NewLine;
					return false;
				}
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error saving quote:");
				return false;
			}

			return true;
		}

		/// <summary>
		/// Local function to save the quote to the server.
		/// </summary>
		/// <returns></returns>
		private bool SaveQuoteToServer(clsQuotation QuoteToSave)
		{
			bool bSuccess = true;

			m_rcStatus = ReturnCodes.InternalServerError;

			GetServerInfo(QuoteToSave);

			// Only try to save it if we successfully retrieved the server info.
			if (m_rcStatus != ReturnCodes.InternalError)
			{
				// Save the quote to the server.
				try
				{
					m_rcStatus = m_oAppObject.RemoteDataAccess.SaveQuote(QuoteToSave, ref m_sXmlMessage, m_alHashCodes, false);
				}
				catch (Exception e)
				{
					bSuccess = false;
					m_rcStatus = ReturnCodes.InternalError;
					// Handle internal errors when they don't provide a message.
					if (m_sXmlMessage == null || m_sXmlMessage.Length == 0)
					{
						m_sLastError = CreateErrorMessage(e, "Error saving quote to the server:");
					}
				}

				if (m_rcStatus == ReturnCodes.Success)
				{
					try
					{
						// A success code with an empty display message is still treated as a
						// failed save.
						string sResultMsg = Messages.ProcessMessageDisplay(m_sXmlMessage);

						if (sResultMsg != null && sResultMsg.Length > 0)
						{
							QuoteData resultData = Messages.FillQuoteData(m_sXmlMessage);
							// The server's quote number and last update time are adopted only when
							// the reply carries a non-empty number.
							if (resultData.UserQuoteNumber != null && resultData.UserQuoteNumber.Length > 0)
							{
								QuoteToSave.UserQuoteNumber = resultData.UserQuoteNumber;
								// Set the last server update flag.
								QuoteToSave.LastServerUpdate = resultData.LastServerUpdate;
							}
							bSuccess = true;
						}
						else
						{
							bSuccess = false;
							m_sLastError = "Error saving quote to the server. Please ensure your network is operating properly.";
							// A message from the server takes the place of the generic network
							// error text.
							if (m_sXmlMessage != null && m_sXmlMessage.Length > 0)
							{
								m_sLastError = Messages.ProcessMessageDisplay(m_sXmlMessage);
							}
						}
					}
					catch (Exception e)
					{
						bSuccess = false;
						m_sLastError = CreateErrorMessage(e, "Error saving quote to the server:");
					}
				}
				else
				{
					bSuccess = false;
					if (m_sXmlMessage != null && m_sXmlMessage.Length > 0)
					{
						m_sLastError = Messages.ProcessMessageDisplay(m_sXmlMessage);
					}
				}
			}
			else
			{
				bSuccess = false;
			}

			return bSuccess;
		}

		/// <summary>
		/// This function sends an email message to a specific email.
		/// </summary>
		/// <returns></returns>
		public bool SendEmailMessage(clsQuotation quote, string toEmailAddress, string fromEmailAddress)
		{
			m_sLastError = "";
			m_sXmlMessage = "";
			
			if (!m_bUserAuthenticated)
			{
				m_sLastError = "This quote cannot be ordered until a user has been authenticated.";
				return false;
			}

			if (quote == null)
			{
				m_sLastError = "This quote cannot be put onto the email queue because it has not been initialized.";
				return false;
			}

			//We need to send an email report.
			try
			{
				string sErrorMessage = string.Empty;
				if (m_oAppObject.RemoteDataAccess.SendReportEmail(quote.QuotationID, "Load Test", toEmailAddress, fromEmailAddress,	"Load Test Content", "report", "", m_oUser.UserID, ref sErrorMessage) == ReturnCodes.Success)
				{
					return true;
				}
				else
				{
					m_sLastError = sErrorMessage;
					return false;
				}
			}
			catch (Exception e)
			{
				m_sLastError = e.Message + e.Source;
				return false;
			}
		}

		/// <summary>
		/// This function orders a quote.
		/// </summary>
		/// <param name="QuoteToOrder"></param>
		/// <returns></returns>
		public bool OrderQuote(clsQuotation QuoteToOrder)
		{
			m_sLastError = "";
			m_sXmlMessage = "";
			
			if (!m_bUserAuthenticated)
			{
				m_sLastError = "This quote cannot be ordered until a user has been authenticated.";
				return false;
			}

			if (QuoteToOrder == null)
			{
				m_sLastError = "This quote cannot be ordered because it has not been initialized.";
				return false;
			}


			//order is pretty much the same as contract, except you need the expiration date and xmlcertificate populated.  The orderdate needs
			//to be set during purchase ordering section. This can be done automatically or by user.
			//Expiration date
			QuoteToOrder.ExpirationDate = DateTime.Today.AddDays(360);

			// The certificate has the form <QuoteStatus><NameValues><NameValue><Name>Quote
			// Expiration Date</Name><Value>short
			// date</Value></NameValue></NameValues></QuoteStatus>.
			QuoteToOrder.XMLCertificate = GenerateXMLCertificate(QuoteToOrder);

			QuoteToOrder.OrderDate = DateTime.Today;

			// The quote is saved locally only (SaveToServer is false), and the order call then
			// submits it to the server. The order is never sent if the local save fails.
			bool bReturn = SaveQuote(false, QuoteToOrder, m_bSkipSaveLocal);

			return bReturn && OrderQuoteToServer(QuoteToOrder);
		}

		/// <summary>
		/// Local function to order the quote on the server.
		/// </summary>
		/// <returns></returns>
		private bool OrderQuoteToServer(clsQuotation QuoteToOrder)
		{
			bool bSuccess = true;

			m_rcStatus = ReturnCodes.InternalServerError;

			GetServerInfo(QuoteToOrder);

			// Only try to save it if we successfully retrieved the server info.
			if (m_rcStatus != ReturnCodes.InternalError)
			{
				// Save the quote to the server.
				try
				{
					m_rcStatus = m_oAppObject.RemoteDataAccess.DoOrder(QuoteToOrder, ref m_sXmlMessage, m_alHashCodes, System.Guid.Empty, false);
				}
				catch (Exception e)
				{
					bSuccess = false;
					m_rcStatus = ReturnCodes.InternalError;
					// Handle internal errors when they don't provide a message.
					if (m_sXmlMessage == null || m_sXmlMessage.Length == 0)
					{
						m_sLastError = CreateErrorMessage(e, "Error saving quote to the server:");
					}
				}

				if (m_rcStatus == ReturnCodes.Success)
				{
					try
					{
						Messages msgWrapper = new Messages(m_oAppObject.LocalDataAccess, m_oAppObject.ThreadDataAccess, QuoteToOrder, m_oAppObject.AppConfig, m_oAppObject.User);
						Message m = new Message();
						m.MessageText = m_sXmlMessage;
						bool bRefreshLine = false;
						// The reply is run through the full message processor before the display
						// text is checked. Both steps must succeed for the order to count.
						bSuccess = msgWrapper.ProcessMessage(m, ref bRefreshLine);

						if (bSuccess)
						{
							string sResultMsg = Messages.ProcessMessageDisplay(m_sXmlMessage);

							if (sResultMsg != null && sResultMsg.Length > 0)
							{
								// Only manufacturers update the quote status directly on the
								// server SQL access.
								if (m_oAppObject.User.Manufacturer)
								{
									m_oAppObject.RemoteDataAccessSQL.UpdateQuoteStatus(QuoteToOrder.QuotationID, QuoteStatus.Ordered);
								}
								bSuccess = true;
							}
							else
							{
								bSuccess = false;
								m_sLastError = "General error ordering quote. Please ensure your network is operating properly.";
								if (m_sXmlMessage != null && m_sXmlMessage.Length > 0)
								{
									m_sLastError = Messages.ProcessMessageDisplay(m_sXmlMessage);
								}
							} 
						}
						else
						{
							bSuccess = false;
							m_sLastError = "General error ordering quote. Please ensure your network is operating properly.";
							if (m_sXmlMessage != null && m_sXmlMessage.Length > 0)
							{
								m_sLastError = Messages.ProcessMessageDisplay(m_sXmlMessage);
							}
						}
						msgWrapper.Dispose();
					}
					catch (Exception e)
					{
						bSuccess = false;
						m_rcStatus = ReturnCodes.InternalError;
						m_sLastError = CreateErrorMessage(e, "Error ordering quote:");
					}
				}
				else
				{
					bSuccess = false;
					m_sLastError = "General error ordering quote. Please ensure your network is operating properly.";
					if (m_sXmlMessage != null && m_sXmlMessage.Length > 0)
					{
						m_sLastError = Messages.ProcessMessageDisplay(m_sXmlMessage);
					}
				}
			}
			else
			{
				return false;
			}
			
			return bSuccess;
		}

		/// <summary>
		/// Change the line item master hashcode to a new value based on the unit configuration.
		/// Can return a null hashcode if the hasher doesn't recognize the configurator or something bad happens.
		/// </summary>
		/// <param name="QuoteToAlter">Quote to work with for this operation.</param>
		/// <returns>Succcess or failure.</returns>
		public bool ChangeHashCode(clsQuotation QuoteToAlter)
		{
			bool bReturn = true;

			m_sLastError = string.Empty;
			if (QuoteToAlter != null)
			{
				foreach (clsLineItemMaster LIM in QuoteToAlter)
				{
					// A null line, or one that fails, stops the loop. Later lines keep their old
					// hash.
					if (LIM == null || !ChangeHashCode(LIM, QuoteToAlter))
					{
						bReturn = false;
						break;
					}
				}
			}
			else
			{
				m_sLastError = "The hash code cannot be altered because the current quote has not been initialized.";
				bReturn = false;
			}

			return bReturn;
		}

		/// <summary>
		/// Change the line item master hashcode to a new value based on the unit configuration.
		/// Can return a null hashcode if the hasher doesn't recognize the configurator or something bad happens.
		/// </summary>
		/// <param name="LIMToAlter">LineItemMaster who's hashcode we want to alter for this iteration.</param>
		/// <returns>Succcess or failure.</returns>
		public bool ChangeHashCode(clsLineItemMaster LIMToAlter, clsQuotation QuoteToAlter)
		{
			bool bReturn = true;
			
			m_sLastError = string.Empty;
			try
			{
				UpdateUnitConfiguration(LIMToAlter, QuoteToAlter);
			}
			catch (Exception e)
			{
				bReturn = false;
				m_sLastError = CreateErrorMessage(e, "Error altering the line item master hash code:");
			}

			return bReturn;
		}

		private void UpdateUnitConfiguration(clsLineItemMaster oLIM, clsQuotation QuoteToAlter)
		{
			m_sLastError = string.Empty;
			// Unit configuration needs to be loaded.
			if ((oLIM != null) && (oLIM.UnitConfiguration != null) &&
				(oLIM.UnitConfiguration.Length > 0))
			{
				//We need to change the configuration slightly, so append a test element
				//with a random attribute value

				string sConfig = oLIM.UnitConfiguration;

				XmlDocument xmlDC = new XmlDocument();
				xmlDC.LoadXml(sConfig);

				XmlElement xmlElement = xmlDC.CreateElement("TestElement");
				// A new GUID is added on every call, so the configuration text always differs from
				// before and the recomputed hash always changes. This forces the server to accept
				// the quote as edited.
				xmlElement.SetAttribute("TestAttribute", System.Guid.NewGuid().ToString());
				xmlDC.DocumentElement.AppendChild(xmlElement);

				sConfig = xmlDC.InnerXml;
				oLIM.UnitConfiguration = sConfig;

				//Change the new hashcode with the new configuration
				oLIM.UnitConfigurationHashCode = Encryption.Hash.CalculateQuoteHashAsText(oLIM.UnitConfiguration, QuoteHashCodeType.UnitConfiguration, QuoteToAlter.HashCodeTypeVersion);
				// The check digit is the character length of the new configuration text.
				oLIM.UnitConfigurationHashCheckDigit = oLIM.UnitConfiguration.Length;
			}
		}

		/// <summary>
		/// Update the line item master with a quote number.
		/// </summary>
		/// <param name="QuoteNumber"></param>
		/// <returns></returns>
		public bool UpdateLineItemsPK(string QuoteNumber)
		{
			m_sLastError = string.Empty;
			if (!m_bUserAuthenticated)
			{
				m_sLastError = UPDATE_PK_USER_ERROR;
				return false;
			}
			if (QuoteNumber == null || QuoteNumber == string.Empty)
			{
				m_sLastError = QUOTE_NUM_ERROR;
				return false;
			}

			clsQuotation quote = this.LoadQuote(QuoteNumber);
			return (this.UpdateLineItemsPK(quote));
		}

		/// <summary>
		/// Update the line item master with the quote syntax.
		/// </summary>
		/// <param name="Quote"></param>
		/// <returns></returns>
		public bool UpdateLineItemsPK(clsQuotation Quote)
		{
			ConfiguratorStruct config;
			CallConfigurator callConfig;
			clsLineItemMaster LIM;
			string sVersionPath = string.Empty;
			m_sLastError = string.Empty;
            AppDomain currentDomain = null;

			//first check all the simple stuff
			if (!m_bUserAuthenticated)
			{
				m_sLastError = UPDATE_PK_USER_ERROR;
				return false;
			}
			if (Quote == null)
			{
				m_sLastError = NULL_QUOTE_ERROR;
				return false;
			}

			try
			{
				//get the right PK version configurator path - all of them should be the same
				ConfiguratorStructList configList = m_oAppObject.LocalDataAccess.GetAllConfigurators(true);
				// The first configurator's working path is used for every line. Only lines whose
				// ConfiguratorID matches it are repriced.
				config = configList[0];

				// if this is not existing then it will get the current working directory instead of our path which is wrong.
				currentDomain = AppDomain.CurrentDomain;
				// The resolver points assembly loads at the PK working folder. It must be attached
				// before CallConfigurator is built and is detached in finally, so later loads fall
				// back to normal resolution.
				currentDomain.AssemblyResolve += new ResolveEventHandler(MyResolveEventHandler);

				callConfig = new CallConfigurator(config, m_oAppObject, Quote, null);
				sVersionPath = m_sAppPath;
				// A backslash is added only when missing. For example, "C:\App" with working path
				// "PK1" gives "C:\App\PK1".
				if (m_sAppPath[m_sAppPath.Length - 1] != '\\')
				{
					sVersionPath += @"\";
				}
				sVersionPath += config.WorkingPath;
				// The resolve handler reads this field, so it must be set before any configurator
				// assembly is requested.
				m_sPKOverridePath = sVersionPath;

				callConfig.CenterPointOverridePath = m_sAppPath;
				for (int i = 0; i < Quote.LineItemMasters.Count; i++)
				{
					LIM = Quote.LineItemMasters[i];
					if (LIM.ConfiguratorID == config.ConfiguratorID)
					{
						string sUserMessage = null;
						// UpdatePrice may replace the LIM reference, so the updated object is
						// written back into the quote.
						callConfig.UpdatePrice(ref LIM, true, true, true, ref sUserMessage, false);
						Quote.EditLineItemMaster(LIM);
					}
				}

				// Line master numbers are renumbered once all lines have been edited.
				Quote.ResetLineItemMasterNumber();
			}
			catch (Exception ex)
			{
				m_sLastError = CreateErrorMessage(ex, "Exception in UpdateLineItemsPK: ");
				return false;
			}
            finally
            {
                if (currentDomain != null)
                {
                    currentDomain.AssemblyResolve -= new ResolveEventHandler(MyResolveEventHandler);
                }
            }

			return true;
		}

		/// <summary>
		/// Book a quote, usually used after an order.
		/// </summary>
		/// <param name="QuoteNumber">The quote number to book.</param>
		/// <returns></returns>
		public bool BookQuote(string QuoteNumber)
		{
			m_sLastError = string.Empty;
			if (!m_bUserAuthenticated)
			{
				m_sLastError = BOOK_USER_ERROR;
				return false;
			}
			if (QuoteNumber == null || QuoteNumber == string.Empty)
			{
				m_sLastError = QUOTE_NUM_ERROR;
				return false;
			}

			// Load the quote before booking it.
			clsQuotation quote = this.LoadQuote(QuoteNumber);
			return (this.BookQuote(quote));
		}

		/// <summary>
		/// Book a quote, usually used after an order.
		/// </summary>
		/// <param name="Quote">The quote to book.</param>
		/// <returns></returns>
		public bool BookQuote(clsQuotation Quote)
		{
			m_sXmlMessage = string.Empty;
			m_sLastError = string.Empty;
			if (!m_bUserAuthenticated)
			{
				m_sLastError = BOOK_USER_ERROR;
				return false;
			}
			if (Quote == null)
			{
				m_sLastError = NULL_QUOTE_ERROR;
				return false;
			}

			ReturnCodes status;
			try
			{
				this.GetServerInfo(Quote);
				status = m_oAppObject.RemoteDataAccess.DoBooking(Quote, ref m_sXmlMessage, m_alHashCodes, false);
			}
			catch (Exception ex)
			{
				this.m_sLastError = CreateErrorMessage(ex, BOOK_ERROR);
				// Any server XML reply is added after the exception details.
				if (this.m_sXmlMessage.Length > 0)
				{
					this.m_sLastError += Environment.NewLine + this.m_sXmlMessage;
				}
				return false;
			}
			if (status != ReturnCodes.Success)
			{
				this.m_sLastError = "Error booking quote: " + status.ToString();
				if (this.m_sXmlMessage.Length > 0)
				{
					this.m_sLastError += Environment.NewLine + this.m_sXmlMessage;
				}
				return false;
			}
			return true;
		}

		/// <summary>
		/// Contract a quote as per the intricate configurations.
		/// </summary>
		/// <param name="QuoteNumber">Quote number to contract.</param>
		/// <returns>True if everything goes well.</returns>
		public bool ContractQuote(string QuoteNumber)
		{
			m_sLastError = string.Empty;
			if (!m_bUserAuthenticated)
			{
				m_sLastError = CONTRACT_USER_ERROR;
				return false;
			}

			if (QuoteNumber == null || QuoteNumber == string.Empty)
			{
				m_sLastError = QUOTE_NUM_ERROR;
				return false;
			}

			// Load the quote before contracting it.
			clsQuotation quote = this.LoadQuote(QuoteNumber);
			return (this.ContractQuote(quote));
		}

		/// <summary>
		/// Contract a quote as per the intricate configurations.
		/// </summary>
		/// <param name="Quote">Quote to contract.</param>
		/// <returns>True if everything goes well.</returns>
		public bool ContractQuote(clsQuotation Quote)
		{
			m_sLastError = string.Empty;
			if (!m_bUserAuthenticated)
			{
				m_sLastError = CONTRACT_USER_ERROR;
				return false;
			}

			if (Quote == null)
			{
				m_sLastError = NULL_QUOTE_ERROR;
				return false;
			}

			// First, we must change the status on the Quote before saving.
			Quote.Status = QuoteStatus.Contract;
			
			// Now, we must fill in the contract date.
			Quote.ContractDate = DateTime.Today;

			// Contract the Quote.
			return SaveQuote(Quote, m_bSkipSaveLocal);
		}

		/// <summary>
		/// Import a quote from the server.
		/// </summary>
		/// <param name="QuoteNumber">Quote number to import</param>
		/// <returns>Instance of an opened clsQuotation.</returns>
		public clsQuotation ImportQuote(string QuoteNumber)
		{
			clsQuotation quote = null;
			m_sLastError = string.Empty;
			if (!m_bUserAuthenticated)
			{
				m_sLastError = QUOTE_IMPORT_USER_ERROR;
				return null;
			}
			if (QuoteNumber == null || QuoteNumber.Trim().Length < 1)
			{
				m_sLastError = QUOTE_NUM_ERROR;
				return null;
			}

			try
			{
				// Get the quote id.
				System.Guid quoteID = m_oAppObject.DataAccess.GetQuoteID(QuoteNumber);
				if (quoteID != Guid.Empty)
				{
					bool bSuccess;
					quote = ImportQuote(quoteID, out bSuccess);
				}
				else
				{
					m_sLastError = QUOTE_ID_NOT_FOUND_ERROR;
					return null;
				}
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, QUOTE_IMPORT_ERROR);
				return null;
			}
			return (quote);
		}

		/// <summary>
		/// Import a quote from the server.
		/// </summary>
		/// <param name="QuoteID">Guid of the quote to import.</param>
		/// <param name="Success"></param>
		/// <returns></returns>
		public clsQuotation ImportQuote(System.Guid QuoteID, out bool Success)
		{
			Success = false;

			// The quote shell carries the ID into the download and is filled in place by
			// reference.
			clsQuotation quote = new clsQuotation();
			quote.QuotationID = QuoteID;

			ReturnCodes status = ReturnCodes.InternalError;
			string sResultMsg = string.Empty;

			m_sLastError = string.Empty;
			if (!m_bUserAuthenticated)
			{
				m_sLastError = QUOTE_IMPORT_USER_ERROR;
				return null;
			}
			if (QuoteID == Guid.Empty)
			{
				m_sLastError = QUOTE_ID_ERROR;
				return null;
			}
			try
			{	
				DaltaRix.QuoteDownloadBusinessLogic dl = new DaltaRix.QuoteDownloadBusinessLogic(m_oAppObject.AppConfig, m_oAppObject.User, m_oAppObject.LocalDataAccess, m_oAppObject.User.UserID);
				status = dl.LoadTestDownloadQuote(QuoteID, false, out quote, out sResultMsg);
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, QUOTE_IMPORT_ERROR);
				return null;
			}
			// On failure, null is returned and Success stays false.
			if (status != ReturnCodes.Success)
			{
				m_sLastError = "Quote failed to import: " + " | " + sResultMsg; 
				return null;
			}

			Success = true;
			return quote;
		}

		/// <summary>
		/// Check if a quote is locked.
		/// </summary>
		/// <param name="QuoteID">Quote ID.</param>
		/// <param name="LockStatus">Return enum containing the current locked status of the quote.</param>
		/// <returns></returns>
		public bool IsQuoteLocked(System.Guid QuoteID, ref LockReason LockStatus)
		{
			m_sLastError = string.Empty;
			int iStatus = 0;

			if (!m_bUserAuthenticated)
			{
				m_sLastError = QUOTE_LOCKED_USER_ERROR;
				return false;
			}

			if (QuoteID == System.Guid.Empty)
			{
				m_sLastError = QUOTE_ID_ERROR;
				return false;
			}
			try
			{
				ReturnCodes retVal = m_oAppObject.RemoteDataAccess.IsQuoteLocked(QuoteID, ref iStatus);
				if (retVal == ReturnCodes.Success)
				{
					// The server's integer status is cast to LockReason. LockStatus is changed
					// only on success.
					LockStatus = (LockReason)Enum.ToObject(typeof(LockReason), iStatus);
					return true;
				}
				else
				{
					m_sLastError = "IsQuoteLocked failed: " + retVal.ToString();
					return false;
				}
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, QUOTE_LOCKED_ERROR);
				return false;
			}
		}

		/// <summary>
		/// Unlock a quote.
		/// </summary>
		/// <param name="Quote">Quote to unlock.</param>
		/// <returns></returns>
		public bool UnlockQuote(clsQuotation Quote)
		{
			if (Quote == null)
			{
				m_sLastError = NULL_QUOTE_ERROR;
				return false;
			}
			return (this.UnlockQuote(Quote.QuotationID));
		}

		/// <summary>
		/// Unlock a quote.
		/// </summary>
		/// <param name="QuoteID">Quote's guid.</param>
		/// <returns></returns>
		public bool UnlockQuote(System.Guid QuoteID)
		{
			m_sLastError = string.Empty;
			bool bUnlockSuccess = false;

			if (!m_bUserAuthenticated)
			{
				m_sLastError = QUOTE_UNLOCK_USER_ERROR;
				return bUnlockSuccess;
			}

			if (QuoteID == System.Guid.Empty)
			{
				m_sLastError = QUOTE_ID_ERROR;
				return bUnlockSuccess;
			}
			try
			{
				// The unlock goes through whichever DataAccess Initialize selected, either local
				// or remote SQL.
				m_oAppObject.DataAccess.UnlockQuote(QuoteID, m_oAppObject.DataAccess.UserID);
				bUnlockSuccess = true;				
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, QUOTE_UNLOCK_ERROR);
				bUnlockSuccess = false;
			}
			return bUnlockSuccess;
		}

		public bool ApplicationLaunch()
		{
			try
			{
				if (m_oAppObject != null)
				{
					AProgrammingPoints programmingPoints = ProgrammingPointsHelper.CreateProgrammingPoints(m_oAppObject.AppConfig, 
						m_sAppPath + "\\");
					clsAuthenticate auth = new clsAuthenticate(m_oAppObject.RemoteDataAccess, m_oAppObject.LocalDataAccess, 
						(ILoginConfiguration)m_oAppObject.AppConfig, m_oAppObject.RemoteDataAccessSQL, m_oAppObject, programmingPoints);
					clsUser user = m_oAppObject.User;
					auth.SyncronizeUser(user, null, false, true);
				}
				else
				{
					m_sLastError = "AppObject is null";
					return false;
				}
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error with Application Launch:");
				return false;
			}
			return true;
		}

		public bool AutoloaderTesting(string Username, string Password, bool bLaunchApp)
		{
			try
			{
				//launchApp or execute the load process and grab all of the exit codes that are produced from it.
				if (bLaunchApp)
				{	//execute with the module to circumvent enablelaunch and useuser check in program. 
					if (File.Exists(m_sAppPath + @"\Autoloader.exe"))
					{
						ProcessStartInfo start = new ProcessStartInfo();
						start.FileName = m_sAppPath + @"\Autoloader.exe";
						// Arguments are passed as username, password, "None", "1" and
						// "--scheduledtask", separated by spaces. Values that contain spaces would
						// split into extra arguments.
						start.Arguments = " " + Username + " " + Password + " None 1 --scheduledtask";
						start.WorkingDirectory = m_sAppPath;
					
						using(Process p = Process.Start(start))
						{
							// The loop polls once a second until the process ends. ExitCode can
							// only be read after exit.
							while(!p.WaitForExit(1000))
							{
								//allow this to wait for autoloader to finish otherwise playback will munk
							}
							m_iExitCode = p.ExitCode;
						}
					}
					else
					{
						m_sLastError = m_sAppPath + @"\Autoloader.exe does not exist";
						return false;
					}
				}
				else
				{	//this will bypass the process on the directory settings too
					//Normal authentication
					AutoloaderLib.AutoloaderLib autoLib = new AutoloaderLib.AutoloaderLib(m_sAppPath);
					bool bResult = true;
					//The result is not used
					autoLib.ParseConfigFile(m_sAppPath, ref bResult);

					AutoloaderLib.IAutoloaderDataAccess dataAccess = autoLib.DataAccessModule;
					System.Guid userid = System.Guid.Empty;
					string session_id = string.Empty;
					DateTime ulastlogin = default(DateTime);
					if (dataAccess.AuthenticateUserSimple(Username, Password, ref userid, ref session_id, autoLib.WebAuthenticationKey, ref ulastlogin))
					{
						//The manifest result is not used
						string sResult = string.Empty;

						autoLib.SessionID = session_id;
						bool isAutoloaderDisabled = false;
						if(!autoLib.GetServerManifest(ref sResult, userid, ref isAutoloaderDisabled))
						{
							this.m_sLastError = "GetServerManifest Failed:";
						}
					}
					else
					{
						this.m_sLastError = "Authentication Failed:";
					}
				}
			}
			catch(Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error with Autoloader Testing:");
				return false;
			}
			return true;
		}

		private void GetServerInfo(clsQuotation CurrentQuote)
		{
			try
			{
				// The list is replaced on each call, so the hash codes always belong to the quote
				// passed in. If the server call throws, the fresh list is left in place and the
				// error is recorded, but nothing is rethrown.
				m_alHashCodes = new LineItemMasterHashCodeList();
				
				m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref m_alHashCodes, m_oAppObject.User.MachineID, m_oAppObject.User.UserID, CurrentQuote.QuotationID);
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error retrieving server info:");
			}
		}

		private string GenerateXMLCertificate(clsQuotation oQuote)
		{
			StringBuilder sb = new StringBuilder();

			XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
			xw.WriteStartElement("QuoteStatus");

			xw.WriteStartElement("NameValues");
			xw.WriteStartElement("NameValue");
			xw.WriteStartElement("Name");
			xw.WriteString("Quote Expiration Date");
			xw.WriteEndElement();

			xw.WriteStartElement("Value");
			xw.WriteString(oQuote.ExpirationDate.ToShortDateString());
			xw.WriteEndElement();
			xw.WriteEndElement();
			xw.WriteEndElement();

			xw.WriteEndElement();
			xw.Flush();
			xw.Close();
			return sb.ToString();
		}

		private string CreateErrorMessage(Exception e, string Header)
		{
			// The error text is the header, message, source and stack trace, each on its own line.
			return Header + Environment.NewLine + e.Message + Environment.NewLine + e.Source + Environment.NewLine + e.StackTrace;
		}

		private Assembly MyResolveEventHandler(object sender, ResolveEventArgs args)
		{
			// The lock is taken on the path string object.
			lock (m_sPKOverridePath)
			{
				string sDLLCheck = m_sPKOverridePath + @"\" + args.Name.Substring(0, args.Name.IndexOf(",")) + ".dll";
				if (File.Exists(sDLLCheck))
				{
					return Assembly.LoadFrom(sDLLCheck);
				}
				else
				{
					//maybe permissions is what is keeping us out of the file
					try
					{
						FileStream fsTest = File.OpenRead(sDLLCheck);
						fsTest.Close();

						return Assembly.LoadFrom(sDLLCheck);
					}
					catch (Exception ex)
					{
						throw new Exception("ERROR - file not found or do not have permission to read: " + sDLLCheck + Environment.NewLine +
							m_sPKOverridePath + Environment.NewLine + 
							ex.Message);
					}
				}
			}
		}

		private void SetLineItemPOID(clsLineItem LI)
		{
			// The recursion walks all child lines, giving each PO line a new ID.
			if (LI.POLineItem != null)
				LI.POLineItem.POLineItemID = System.Guid.NewGuid();
			foreach (clsLineItem child in LI.LineItems)
			{
				SetLineItemPOID(child);
			}
		}

		/// <summary>
		/// This function will copy the first line.
		/// </summary>
		/// <returns></returns>
		public bool CopyQuoteFirstLine(clsQuotation quote)
		{
			bool bReturn = true;
			m_sLastError = string.Empty;
			try
			{
				if (quote == null)
				{
					m_sLastError = "This first line on the quote cannot be copied because the quote has not been loaded.";
					bReturn = false;
				}
				else if (quote.LineItemMasters.Count == 0)
				{
					m_sLastError = "There are no lines on this quote to copy.";
					bReturn = false;
				}

				if (bReturn)
				{
					clsLineItemMaster limToCopy = quote.LineItemMasters[0];
					// Validate that we have the correct PK version locally.
					ConfiguratorStruct config = m_oAppObject.LocalDataAccess.GetVersionInfo(limToCopy.ConfiguratorVersion);
					// The copy needs the line's PK version installed locally. An empty version
					// GUID counts as missing.
					if (config == null || config.Version == Guid.Empty)
					{                  
						m_sLastError = "The line could not be copied because the PK Version " + limToCopy.ProductKnowledgeVer + " did not exist locally." + Environment.NewLine;
						m_sLastError += "Try updating PK on the quote first or downloading the missing version.";
						bReturn = false;
					}

					if (bReturn)
					{
						// Set the patterns for the line to copy.
						clsLineItemMaster newLim = limToCopy.SmartClone(quote.NextLineItemMasterNumber);

						// Adjust fields that need to be cleared for a copy and clear the integration data.
						foreach (clsLineItem li in newLim.LineItems)
						{
							li.ResetFieldsForCopy(true, true, true);
							li.IntegrationData = null;
						}

						// Connect with the old school, because prices are cleared.
						UpdateLineForCopy(quote, ref newLim);

						// The copy has already been handed to the configurator, so the local
						// reference is dropped and a collection is forced to limit memory growth
						// during load runs.
						newLim = null;
						GC.Collect();
					}
				}
			}
			catch (Exception ex)
			{
				m_sLastError = CreateErrorMessage(ex, "Error copying line:");
				bReturn = false;
			}
			
			return bReturn;
		}

		/// <summary>
		/// Copies the line without creating an open dialog.
		/// </summary>
		/// <param name="quote"></param>
		/// <param name="limToCopy"></param>
		private void UpdateLineForCopy(clsQuotation quote, ref clsLineItemMaster limToCopy)
		{
			//Load all configurators if we don't have it.
			if (m_alConfigurators == null || m_alConfigurators.Count == 0)
				m_alConfigurators = m_oAppObject.LocalDataAccess.GetAllConfigurators(true);

			ConfiguratorStruct config = m_alConfigurators[0];

			AppDomain currentDomain = AppDomain.CurrentDomain;
			// The same resolver is used as in UpdateLineItemsPK. m_sPKOverridePath is set below,
			// before the configurator loads assemblies.
			currentDomain.AssemblyResolve += new ResolveEventHandler(MyResolveEventHandler);

			CallConfigurator callConfig;
			callConfig = new CallConfigurator(config, m_oAppObject, quote, null);
			callConfig.UseLatestPK = true;

			string sVersionPath = m_sAppPath;
			if (m_sAppPath[m_sAppPath.Length - 1] != '\\')
			{
				sVersionPath += '\\';
			}
			sVersionPath += config.WorkingPath;
			m_sPKOverridePath = sVersionPath;

			callConfig.CenterPointOverridePath = m_sAppPath;
			CallConfiguratorCopyParams ccp = new CallConfiguratorCopyParams();
			ccp.LineItemMaster = limToCopy;
			ccp.KeepPrices = true;
			ccp.KeepCustomerPrices = true;
			ccp.UseThreadedDialog = false;

			callConfig.UpdateLIMForCopy(ccp);
			//fixes issue with rounding
			limToCopy = ccp.LineItemMaster;

			currentDomain.AssemblyResolve -= new ResolveEventHandler(MyResolveEventHandler);
		}

		public Guid? GetQuoteIDByQuoteNumber(string quoteNumber)
		{
			if (!m_bUserAuthenticated)
			{
				m_sLastError = "Quote search cannot be performed until the user has been authenticated.";
				 return null;
			}

			try
			{
				SqlSearchParameters ssp = new SqlSearchParameters();
				ssp.MaxNumberOfResults = 1;
				// The quote number is escaped and wrapped in single quotes. At most one match is
				// taken.
				ssp.WhereClauses.Add(@"Quotes.QuoteNumber = '" + SQLHelper.MakeSQLStatementSafeNoQuotes(quoteNumber) + @"'");
				ssp.UserID = this.m_oAppObject.User.UserID;

				//make sure we have the RemoteDataAccessSQL
				if (m_oAppObject != null)
				{
					if (m_oAppObject.RemoteDataAccessSQL == null)
						this.m_oAppObject.CreateRemoteDataAccessSQL();

					if (m_oAppObject.RemoteDataAccessSQL != null)
					{
						QuoteSearchResultList quoteList = m_oAppObject.RemoteDataAccessSQL.SearchForQuote(ssp);

						if (quoteList != null && quoteList.Count > 0 && quoteList[0].QuotationID != Guid.Empty)
						{
							return quoteList[0].QuotationID;
						}
					}
				}
				return null;
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error searching for quotes:");
				// An exception returns Guid.Empty. Not authenticated or not found returns null.
				return Guid.Empty;
			}
		}

		/// <summary>
		/// This function will search for a quote.  Since this is a load test it will not keep searching for
		/// the same quote to load, which could cause the same quote to be wroked on over and over.
		/// </summary>
		/// <returns></returns>
		public Guid QuoteSearch()
		{
			if (!m_bUserAuthenticated)
			{
				m_sLastError = "Quote search cannot be performed until the user has been authenticated.";
				return Guid.Empty;
			}

			try
			{
				SqlSearchParameters ssp = new SqlSearchParameters();
				DateTime dtToday = DateTime.Today;
				// Both dates are built from DateTime.Today, so the cutoff falls at midnight rather
				// than at the current time of day.
				DateTime dtOneDayAgo = dtToday.AddDays(-1);
				ssp.MaxNumberOfResults = 1;
				// Only quotes not updated on the server within the last day qualify. With today at
				// midnight, the cutoff is midnight yesterday. The date is put into the SQL text in
				// the current culture's default format.
				ssp.WhereClauses.Add(@"Quotes.LastServerUpdate < '" + dtOneDayAgo.ToString() + @"'");
				if (!string.IsNullOrEmpty(this.m_sQuoteSearchList))
				{
					// This excludes every quote already returned by earlier calls on this wrapper,
					// so repeated searches hand out a different quote each time until none are
					// left.
					ssp.WhereClauses.Add(@"Quotes.QuoteID not in " + this.m_sQuoteSearchList + @")");
				}
				ssp.UserID = this.m_oAppObject.User.UserID;

				//make sure we have the RemoteDataAccessSQL
				if (m_oAppObject != null)
				{
					if (m_oAppObject.RemoteDataAccessSQL == null)
						this.m_oAppObject.CreateRemoteDataAccessSQL();
				
					if (m_oAppObject.RemoteDataAccessSQL != null)
					{
						QuoteSearchResultList quoteList = m_oAppObject.RemoteDataAccessSQL.SearchForQuote(ssp);
				
						if (quoteList != null && quoteList.Count > 0 && quoteList[0].QuotationID != Guid.Empty)
						{
							if (string.IsNullOrEmpty(this.m_sQuoteSearchList))
							{
								// The search list is kept as "('id1','id2'" with no closing
								// parenthesis. The not-in clause at line 1571 appends the ")" each
								// time it is used. With two IDs found, the clause reads
								// Quotes.QuoteID not in ('id1','id2'). Adding the closing
								// parenthesis here would double it.
								this.m_sQuoteSearchList = @"('" + quoteList[0].QuotationID.ToString() + @"'";
							}
							else
							{
								// Each new ID is appended after a comma so the list stays a valid
								// SQL value list once line 1571 closes it.
								this.m_sQuoteSearchList += @",'" + quoteList[0].QuotationID.ToString() + @"'";
							}
							return quoteList[0].QuotationID;
						}
					}
				}
				return Guid.Empty;
			}
			catch (Exception e)
			{
				m_sLastError = CreateErrorMessage(e, "Error searching for quotes:");
				return Guid.Empty;
			}

		}

		/// <summary>
		/// This function will search for and edit a quote.
		/// </summary>
		/// <returns></returns>
		public string EditQuote()
		{
			//search for the id of the quote we want
			Guid quoteID = QuoteSearch();
			//if we get a change hash code it will force a save
			if (quoteID != Guid.Empty)
			{
				bool bSuccess;
				clsQuotation quote = ImportQuote(quoteID, out bSuccess);

				if (bSuccess)
				{
					if (ChangeHashCode(quote))
					{
						// The edited quote is saved with the local save skipped.
						if (SaveQuote(quote, true))
						{
							return "Edited quote saved: " + quoteID;
						}
						else
						{
							return "Unable to save the edited quote: " + quoteID;	
						}
					}
					else
					{
						return "Unable to update the hash code for quote: " + quoteID;
					}
				}
				else
				{
					return "Unable to import the quote: " + quoteID;
				}
			}
			else
			{
				return "Unable to lookup a Quote.";
			}
		}
	}
}
