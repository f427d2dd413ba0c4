/*
 * Applies the stored messages of one quote in the order `GetMessagesForQuote` returns them. The
 * constructor chooses the data access: a manufacturer user uses the remote SQL access for both
 * interfaces, and any other user uses local access. For each message, `ProcessMessages` creates a
 * fresh `Messages` processor, runs it and disposes it. It stops at the first failed message, null
 * entry or repeated ID. Failure texts collect in `ErrorMessages`, and the return value is false
 * only when an exception was thrown.
 */
using System;
using System.Collections.Generic;
using System.Xml.XPath;

namespace WeltaRia.TalbeNor
{
	public class ProcessMessagesForQuote
	{
		#region Variables
		#region Private Variables
		private List<string> m_alErrorMessages;
		private System.Guid m_gQuoteID;
		private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
		private WeltaRia.Log.LogUtility m_oLU;
        private ZALDETIA.IDataAccess.IMessagesDataAccess m_oDA;
		private ZALDETIA.IDataAccess.IDataAccess m_oCDA;
		private WeltaRia.DaltaRix.RemoteDataAccess m_oMRDA;
		#endregion Private Variables
		#endregion Variables
		#region Constructors
		/// <summary>
		/// The log file is opened here, and the remote access for messages is created in every
		/// case.
		/// </summary>
		public ProcessMessagesForQuote(System.Guid QuoteID, ZALDETIA.ApplicationObject.clsApplicationObject AppObject)
		{
			m_gQuoteID = QuoteID;
			m_alErrorMessages = new List<string>();
			m_oAppObject = AppObject;
            m_oLU = new WeltaRia.Log.LogUtility(m_oAppObject.AppPath, "MessagesPMT.log", false, 14); 
			if (m_oAppObject.User.Manufacturer)
			{
				m_oCDA = m_oAppObject.RemoteDataAccessSQL;
				m_oDA = m_oAppObject.RemoteDataAccessSQL;
			}
			else
			{
				m_oCDA = m_oAppObject.CreateLocalDataAccess();
				m_oDA = new WeltaRia.DaltaRix.LocalDataAccess(m_oAppObject.LocalDataAccess);
			}
			m_oMRDA = new WeltaRia.DaltaRix.RemoteDataAccess(m_oAppObject.AppConfig, m_oAppObject.User);
		}
		#endregion Constructors
		#region Public Methods
		/// <summary>
		/// The same list is used for the object's lifetime and is never cleared, so repeated calls
		/// add to it.
		/// </summary>
		public List<string> ErrorMessages
		{
			get{return m_alErrorMessages;}
		}
		/// <summary>
		/// A message that fails processing stops the loop but still returns true. Callers find that
		/// failure only in `ErrorMessages`.
		/// </summary>
		public bool ProcessMessages()
		{
			bool Success = true;
			System.Guid LastMessageID = System.Guid.Empty;
			WeltaRia.DaltaRix.Messages MessageProcessor = null;
			bool Continue = true;
			try
			{
				List<ZALDETIA.CommonLibrary.Message> oMessageList = m_oDA.GetMessagesForQuote(m_gQuoteID);

				foreach (ZALDETIA.CommonLibrary.Message tMessage in oMessageList)
				{
					// Only a repeat of the immediately previous `MessageID` is caught; it ends
					// processing along with a null entry.
					if (tMessage == null || tMessage.MessageID == LastMessageID)
					{
						Continue = false;
						break;
					}
					LastMessageID = tMessage.MessageID;
					WriteMessage("Processing Message " + tMessage.MessageID.ToString());
					// A new processor is built for each message and disposed after it, so no
					// processor state carries over between messages.
					MessageProcessor = new WeltaRia.DaltaRix.Messages(
						m_oCDA
						, m_oDA
						, m_oMRDA
						, null
						, m_oAppObject.User.UserID
                        , m_oAppObject.User.Manufacturer
						, m_oLU
						, m_oAppObject.LocalDataAccess
						, m_oAppObject.ThreadDataAccess
						, null
						, null);
					bool QuotationsChanged = false;
					if (!MessageProcessor.ProcessMessage(tMessage, ref QuotationsChanged))
					{
						WriteMessage("Message Processing for Message " + tMessage.MessageID.ToString() + " failed");
						Continue = false;
						m_alErrorMessages.Add("Message Processing for Message " + tMessage.MessageID.ToString() + " failed");
					}
					else
					{
						WriteMessage("Message Processing for Message " + tMessage.MessageID.ToString() + " succeeded");
					}

					MessageProcessor.Dispose();
					MessageProcessor = null;

					if (!Continue)
					{
						break;
					}
				}
			}
			catch (System.Exception ex)
			{
				// The exception text is added to `ErrorMessages`, and a processor left open by the
				// failure is disposed before returning false.
				WriteMessage(ex.Message, ex.Source, ex.StackTrace);
				m_alErrorMessages.Add(ex.Message);
				if (MessageProcessor != null)
				{
					MessageProcessor.Dispose();
					MessageProcessor = null;
				}
				Success = false;
			}
			return Success;
		}
		#endregion Public Methods
		
		#region Private Methods

		/// <summary>
		/// Discards logging failures so logging can't interrupt message processing.
		/// </summary>
		private void WriteMessage(string Message)
		{
			if (m_oLU != null)
			{
				try
				{
					m_oLU.PostMessage("[PMT]" + Message);
				}
				catch
				{}
			}
		}

		private void WriteMessage(string Message, string ErrorSource, string StackTrace)
		{
			if (m_oLU != null)
			{
				try
				{
					m_oLU.PostMessage("[PMT]" + Message, ErrorSource, StackTrace);
				}
				catch
				{}
			}
		}
		#endregion Private Methods
	}
}
