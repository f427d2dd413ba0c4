/*
 * Passes quote, message and user requests through to an inner ZALDETIA.RemoteDataAccess built from
 * the application configuration and user, returning its ReturnCodes unchanged. The two quote
 * retrieval methods connect the inner object's chunk events to a caller's progress callback for
 * the length of one call. The callback sits in a shared field that the private chunk handlers
 * read. The events are unhooked again in a finally block.
 */
using System;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.DaltaRix
{
	public class RemoteDataAccess
	{
		# region Private Data Members
		private const string CompressionLicense = "XXXXX-XXXXX-XXXXX-XXXX";
		private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
		private ZALDETIA.User.clsUser m_oUser;
		private ZALDETIA.RemoteDataAccess.RemoteDataAccess oRDA;
		/// <summary>
		/// Holds a callback only while a quote retrieval that was given a non-null callback is
		/// running, and is null at all other times.
		/// </summary>
		private IASIProgressCallback4 m_oCurrentCallback;
		#endregion Private Data Members
		
		/// <summary>
		/// The user must not be null, because its Manufacturer flag is read here before the inner
		/// accessor is created.
		/// </summary>
		public RemoteDataAccess(ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration appConfig, ZALDETIA.User.clsUser user)
		{
			m_oAppConfig = appConfig;
			m_oUser = user;
			if(m_oUser.Manufacturer)
			{
				oRDA = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(m_oAppConfig, m_oUser);
			}
			else
			{
				oRDA = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(m_oAppConfig, m_oUser);
			}
		}

		public ReturnCodes SendUploadQuoteLoggingInfoToServer(ZALDETIA.IDataAccess.UploadQuoteErrorLoggingInfo info, ref string error)
		{
			return oRDA.SendUploadQuoteLoggingInfo(info, ref error);
		}

		#region AsciMessageOff Methods

		public ReturnCodes GetAllMessages(Guid gMachineID, Guid gUserID, ref string messages)
		{
			return oRDA.GetAllMessages(gMachineID, gUserID, ref messages);
		}

		public ReturnCodes PostData(string xmlData )
		{
			return oRDA.PostData(xmlData);
		}

        /// <summary>
        /// The list is passed by ref, so the inner call can fill it or replace it and the caller
        /// sees the result.
        /// </summary>
        public ReturnCodes DoGetHashCodesForLineItemMasters(ref LineItemMasterHashCodeList alLines, Guid MachineID, Guid UserID, Guid QuoteID)
        {
            return oRDA.DoGetHashCodesForLineItemMasters(ref alLines, MachineID, UserID, QuoteID);
        }

		public ReturnCodes DeleteMessage(Guid messageID)
		{
			return oRDA.DeleteMessage(messageID);
		}

		#endregion AsciMessageOff Methods

		#region Progress Callback Management
		/// <summary>
		/// These three handlers receive the inner object's chunk events. Each one does nothing
		/// while no callback is active, so events raised outside a retrieval are dropped.
		/// </summary>
		private void SetChunkCount(int newValue)
		{
			if(m_oCurrentCallback != null)
				ZALDETIAProgressCallback4Invoker.SetCurrentValue(m_oCurrentCallback, newValue);
		}
		private void SetChunkMax(int newValue)
		{
			if(m_oCurrentCallback != null)
				ZALDETIAProgressCallback4Invoker.SetMax(m_oCurrentCallback, newValue);
		}
		private void SetCancelButtonEnable(bool enabled)
		{
			if(m_oCurrentCallback != null)
				ZALDETIAProgressCallback4Invoker.CancelButtonEnable(m_oCurrentCallback, enabled);
		}
		#endregion Progress Callback Management

		#region Quote Server Retrieval
		public ReturnCodes GetQuoteFromServerUdatesOnly(Guid quoteID, ref clsQuotation quote, ref string errorXML, Guid[] lineItemIDs, string quoteDrawingSerialization, string unitConfigurationSerialization, IASIProgressCallback4 progressCallback, AttachmentHashCodeList attachmentHashes)
		{
			// Records whether handlers were attached, so that finally detaches only what this call
			// added.
			bool bInitializedCancelCallback = false;
			if(progressCallback != null)
			{
				bInitializedCancelCallback = true;
				ZALDETIAProgressCallback4Invoker.InitializeByDelegateOnly(progressCallback);
				m_oCurrentCallback = progressCallback;
				// Progress events while the quote downloads in chunks now update the callback's
				// current value and maximum and turn its cancel button on or off.
				oRDA.ChunkCount += new ZALDETIA.RemoteDataAccess.OnChunkCountHandler(SetChunkCount);
				oRDA.ChunkMaxCount += new ZALDETIA.RemoteDataAccess.OnChunkMaxCountHandler(SetChunkMax);
				oRDA.ChunkDisableCancel += new ZALDETIA.RemoteDataAccess.OnChunkDisableCancelHandler(SetCancelButtonEnable);
			}
			try
			{
				// Because the return sits inside try, finally runs whether this call returns or
				// throws, so the handlers and callback never outlive the call.
				return oRDA.GetQuoteFromServerUpdatesOnly(quoteID, ref quote, ref errorXML, false, lineItemIDs, quoteDrawingSerialization, unitConfigurationSerialization, attachmentHashes);
			}
			finally
			{
				if(bInitializedCancelCallback)
				{
					m_oCurrentCallback = null;
					// Removing a newly created delegate works because delegates compare equal by
					// target and method, so this matches the one added above.
					oRDA.ChunkCount -= new ZALDETIA.RemoteDataAccess.OnChunkCountHandler(SetChunkCount);
					oRDA.ChunkMaxCount -= new ZALDETIA.RemoteDataAccess.OnChunkMaxCountHandler(SetChunkMax);
					oRDA.ChunkDisableCancel -= new ZALDETIA.RemoteDataAccess.OnChunkDisableCancelHandler(SetCancelButtonEnable);
				}
			}
		}

		/// <summary>
		/// Uses the same attach, call and detach pattern as the method above, but requests the
		/// quote without its lines.
		/// </summary>
		public ReturnCodes GetQuoteFromServerNoLines(Guid QuoteID, ref clsQuotation oQuote, ref string sErrorXML, IASIProgressCallback4 progressCallback)
		{
			bool bInitializedCancelCallback = false;
			if(progressCallback != null)
			{
				bInitializedCancelCallback = true;
				ZALDETIAProgressCallback4Invoker.InitializeByDelegateOnly(progressCallback);
				m_oCurrentCallback = progressCallback;
				oRDA.ChunkCount += new ZALDETIA.RemoteDataAccess.OnChunkCountHandler(SetChunkCount);
				oRDA.ChunkMaxCount += new ZALDETIA.RemoteDataAccess.OnChunkMaxCountHandler(SetChunkMax);
				oRDA.ChunkDisableCancel += new ZALDETIA.RemoteDataAccess.OnChunkDisableCancelHandler(SetCancelButtonEnable);
			}
			try
			{
				return oRDA.GetQuoteFromServerNoLines(QuoteID, ref oQuote, ref sErrorXML);
			}
			finally
			{
				if(bInitializedCancelCallback)
				{
					m_oCurrentCallback = null;
					oRDA.ChunkCount -= new ZALDETIA.RemoteDataAccess.OnChunkCountHandler(SetChunkCount);
					oRDA.ChunkMaxCount -= new ZALDETIA.RemoteDataAccess.OnChunkMaxCountHandler(SetChunkMax);
					oRDA.ChunkDisableCancel -= new ZALDETIA.RemoteDataAccess.OnChunkDisableCancelHandler(SetCancelButtonEnable);
				}
			}
		}
		#endregion Quote Server Retrieval

		/// <summary>
		/// The user is passed by ref, so the inner call can fill it in or replace it.
		/// </summary>
		public ReturnCodes GetUser(ref ZALDETIA.User.clsUser oUser)
		{
			return oRDA.GetUser(ref oUser);
		}

		public ReturnCodes DoImportQuote(Guid quoteID, Guid userID, Guid machineID)
		{
			return oRDA.DoImportQuote(quoteID, userID, machineID);
		}
}
}
