using ZALDETIA.ApplicationObject;
using WeltaRia.TalbeNor;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;

namespace WeltaRia
{
	internal class VendorMessageProcessing
	{
		private clsApplicationObject m_oAppObject;
		private List<string> m_alErrorMessages;
		private AProgrammingPoints m_oProgrammingPoints;

		public VendorMessageProcessing(clsApplicationObject AppObject, AProgrammingPoints programmingPoints)
		{
			m_oAppObject = AppObject;
			m_alErrorMessages = new List<string>();
			m_oProgrammingPoints = programmingPoints;
		}

		public List<string> ErrorMessages
		{
			get
			{
				return m_alErrorMessages;
			}
		}
		/// <summary>
		/// This tells you if you need to download a quote if you are going to also run messages for this quote
		/// </summary>
		/// <param name="quoteID"></param>
		/// <returns></returns>
		public bool QuoteDownloadNeeded(Guid quoteID)
		{
			if (!m_oAppObject.LocalDataAccess.QuoteExists(quoteID))
			{
				//The quote doesn't exist locally!
				if (m_oAppObject.NetworkIsAvailable)
				{
					return true;
				}
				else
				{
                    m_alErrorMessages.Add("The quote does not exist on the local machine and cannot be downloaded without a network connection.");
				}
			}
			return false;
		}
		/// <summary>
		/// this tells you if you need to upload a quote
		/// </summary>
		/// <param name="quoteID"></param>
		/// <returns></returns>
		public bool QuoteUploadNeeded(Guid quoteID)
		{
			return m_oAppObject.LocalDataAccess.GetQuoteDirtyBit(quoteID) == 1;
		}
		/// <summary>
		/// This tells you the server does not match what the dealer has
		/// </summary>
		/// <param name="quoteID"></param>
		/// <returns></returns>
		private bool QuoteTimeStampDoesNotMatch(Guid quoteID)
		{
			bool retval = false;
			DateTime dealerTimeStamp = m_oAppObject.LocalDataAccess.GetLastUpdateTime(quoteID);
			DateTime serverTimeStamp = new DateTime();
			ReturnCodes code = m_oAppObject.RemoteDataAccess.GetQuoteLastUpdated(quoteID, ref serverTimeStamp);
			if (code == ReturnCodes.Success && serverTimeStamp > dealerTimeStamp)
			{
				retval = true;
			}
			return retval;
		}
		/// <summary>
		/// this uploads the quote
		/// </summary>
		/// <param name="quoteID"></param>
		/// <returns></returns>
		public bool UploadQuote(Guid quoteID)
		{
			WeltaRia.TalbeNor.UploadQuoteThread uploadQuote =
				new WeltaRia.TalbeNor.UploadQuoteThread(m_oAppObject, m_oProgrammingPoints, true);
			try
			{
				if (!uploadQuote.DoProcessQuote(quoteID, true))
				{
					m_alErrorMessages.AddRange(uploadQuote.ErrorMessages);
					return false;
				}
				else
				{
					return true;
				}
			}
			finally
			{
				uploadQuote.Dispose();
			}
		}
		/// <summary>
		/// this will download and process any related messages for the quote
		/// </summary>
		/// <param name="quoteID"></param>
		/// <param name="DealerTimeStamp"></param>
		/// <returns></returns>
		public bool ProcessMessagesForQuote(Guid quoteID, DateTime DealerTimeStamp)
		{
			bool retval = false;

			DownloadMessagesForQuote dmfq = new DownloadMessagesForQuote(quoteID, m_oAppObject);
			if (dmfq.DownloadMessages())
			{
				ProcessMessagesForQuote pmfq = new ProcessMessagesForQuote(quoteID, m_oAppObject);
				if (pmfq.ProcessMessages())
				{
					retval = true;
				}
				else
				{
					m_alErrorMessages.AddRange(pmfq.ErrorMessages);
				}
			}
			else
			{
				m_alErrorMessages.AddRange(dmfq.ErrorMessages);
			}
            if (m_oAppObject.LocalDataAccess.GetLastUpdateTime(quoteID) > DealerTimeStamp)
            {
                retval = true;
            }
			return retval;
		}
	}
}
