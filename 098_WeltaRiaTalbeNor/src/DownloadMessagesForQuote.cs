/*
 * Pulls the pending messages for the current machine and user from the remote service, stores them
 * in the local database, then deletes them from the server. The constructor builds a log and the
 * remote and local data access wrappers from the application object. DownloadMessages then runs
 * the whole exchange and collects any failure text in ErrorMessages.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using WeltaRia.DaltaRix;
using WeltaRia.WebCommon;
using WeltaRia.Log;

namespace WeltaRia.TalbeNor
{
	public class DownloadMessagesForQuote
	{
		private List<string> m_alErrorMessages;
		private Guid m_gQuoteID;

		// Reference to application object
		private clsApplicationObject m_oAppObject;
		
		// Reference to utility log
		private LogUtility m_oLU;

		// Reference to remote data access
		private DaltaRix.RemoteDataAccess m_oRDA;

		// Reference to local data access
		private DaltaRix.LocalDataAccess m_oLDA;
		
		/// <summary>
		/// Constructor
		/// </summary>
		public DownloadMessagesForQuote(Guid QuoteID, clsApplicationObject AppObject)
		{
			m_oAppObject = AppObject;
			m_oLU = new LogUtility(m_oAppObject.AppPath, "MessagesDMT.log", false, 14);
			m_alErrorMessages = new List<string>();
			m_gQuoteID = QuoteID;
			m_oRDA = new DaltaRix.RemoteDataAccess(m_oAppObject.AppConfig, m_oAppObject.User);
			m_oLDA = new DaltaRix.LocalDataAccess(m_oAppObject.LocalDataAccess);
		}

		/// <summary>
		/// The list is never cleared, so errors from repeated calls on one instance accumulate.
		/// </summary>
		public List<string> ErrorMessages
		{
			get
			{
				return m_alErrorMessages;
			}
		}

		/// <summary>
		/// Returns true without doing anything when NewApplicationVersion is true. Returns false
		/// only when the server call returns something other than Success or an exception is
		/// thrown, and adds the reason to ErrorMessages.
		/// </summary>
		public bool DownloadMessages()
		{
			bool lbRet = true;
			
			try
			{
				if (m_oAppObject.NewApplicationVersion == false)
				{
					WriteMessage("Downloading messages for quote " + m_gQuoteID.ToString());
					string xmlmessages = "";		

					// The request is keyed by machine and user, and the quote ID appears only in
					// the log line above.
					ReturnCodes lrc = this.m_oRDA.GetAllMessages(m_oAppObject.User.MachineID, m_oAppObject.User.UserID, ref xmlmessages);
					if (lrc == ReturnCodes.Success)
					{
						List<Message> alMessages = HelperFunctions.ConvertMessageXMLToObjects(xmlmessages);
						if (alMessages.Count > 0)
						{
							//Save the messages
							WriteMessage("Saving messages to local DB");
							// Server copies are deleted only after the local save succeeds, so a
							// failed save leaves them on the server for a later call.
							if (m_oLDA.SaveMessages(alMessages))
							{
								//Delete the messages off of the server
								WriteMessage("Deleting messages from server");
								foreach (Message m in alMessages)
								{
									this.m_oRDA.DeleteMessage(m.MessageID);
								}
							}
						}
					}
					else
					{
						m_alErrorMessages.Add("Error Downloading Messages.  Return Code is: " + lrc.ToString());
						lbRet = false;
					}
				}
			}
			catch (Exception ex)
			{
				WriteMessage(ex.Message, ex.Source, ex.StackTrace);
				m_alErrorMessages.Add(ex.Message);
				lbRet = false;
			}
			
			return lbRet;
		}

		/// <summary>
		/// This subroutine writes a message to the appropriate log
		/// </summary>
		private void WriteMessage(string Message)
		{
			if (m_oLU != null)
			{
				try
				{
					// Logging failures are swallowed so they never change the download's result.
					m_oLU.PostMessage("[DMT]" +Message);
				}
				catch {}
			}
		}

		private void WriteMessage(string Message, string ErrorSource, string StackTrace)
		{
			if (m_oLU != null)
			{
				try
				{
					m_oLU.PostMessage("[DMT]" + Message, ErrorSource, StackTrace);
				}
				catch {}
			}
		}
	}
}
