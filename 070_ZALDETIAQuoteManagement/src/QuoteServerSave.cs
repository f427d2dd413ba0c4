using System;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml;

using ZALDETIA.ApplicationObject;


using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using WeltaRia.DaltaRix;

namespace ZALDETIA.QuoteManagement
{
    /// <summary>
    /// A class to conduct a save of a quote in its entirety to the server.
    /// </summary>
    public partial class QuoteServerSave
    {
        #region Data

        private clsQuotation m_oQuote;
        private ApplicationObject.clsApplicationObject m_oAppObject;
        private bool m_bUpdateQuoteStatus;

        private DateTime dah_QuoteLastUpdated = DateTime.MinValue;
        /// <summary>
        /// State data for threaded functions
        /// </summary>
        private string dah_sXMLMessage;
        private string dah_sXMLQuotePackage;
        private ReturnCodes dah_oRDARC;
        private Guid dah_gQuoteID;
        private QuoteStatus dah_Status;
        private ZALDETIAThreadBox4 dah_TB;
        private LineItemMasterHashCodeList dah_alHashCodes;
        private ManualResetEvent dah_SaveDone = new ManualResetEvent(true);

        #endregion

        #region Delegates

        public delegate void OnChunkDisableCancelHandler(bool b);
        public event OnChunkDisableCancelHandler ChunkDisableCancel;

        #endregion

        #region CTor

        public QuoteServerSave(ApplicationObject.clsApplicationObject AppObject)
        {
            m_oAppObject = AppObject;
            m_bUpdateQuoteStatus = false;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Runs on a thread-pool worker. o must be the ZALDETIAThreadBox4 dialog that DoServerSave
        /// is showing. Results come back only through the dah_ fields.
        /// </summary>
        private void PerformThreadedServerClientCommunicationForServerSave(object o)
        {

            IASIProgressCallback4 progressCallback = o as IASIProgressCallback4;
            ZALDETIAThreadBox4 progress = (ZALDETIAThreadBox4)progressCallback;

            ZALDETIAThreadBox4.NoParameterDelegate initializeDelegate = new ZALDETIAThreadBox4.NoParameterDelegate(progress.InitializeByDelegateOnly);
            ZALDETIAThreadBox4.NoParameterDelegate terminateDelegate = new ZALDETIAThreadBox4.NoParameterDelegate(progress.TerminateByDelegateOnly);

            // The worker runs on a pool thread, so the application culture is set here for the
            // formatting and resources used during the save.
            System.Threading.Thread.CurrentThread.CurrentCulture = this.m_oAppObject.AppConfig.ApplicationCulture;
            System.Threading.Thread.CurrentThread.CurrentUICulture = this.m_oAppObject.AppConfig.ApplicationCulture;

            //wait for the thread to set the callback flag, wait no more than 2 seconds (UICreated should be changed to have some sort of event for this)
            for (int i = 0; i < 20; i++)
            {
                if (progressCallback.UICreated)
                    break;
                System.Threading.Thread.Sleep(100);
                System.Windows.Forms.Application.DoEvents();
            }

            RunDelegateOnThreadedUI(progress, initializeDelegate, null);

            // These handlers attach to the shared RemoteDataAccess and are removed in the finally
            // block. Otherwise handlers would pile up with each save. Removing works with a new
            // delegate because delegates compare equal by target and method.
            this.m_oAppObject.RemoteDataAccess.ChunkCount += new RemoteDataAccess.OnChunkCountHandler(OnChunkCount);
            this.m_oAppObject.RemoteDataAccess.ChunkMaxCount += new RemoteDataAccess.OnChunkMaxCountHandler(OnChunkMaxCount);
            this.m_oAppObject.RemoteDataAccess.ChunkDisableCancel += new RemoteDataAccess.OnChunkDisableCancelHandler(OnChunkDisableCancel);
            this.m_oAppObject.RemoteDataAccess.SetText += new RemoteDataAccess.OnTextUpdatedHandler(OnSetText);

            try
            {
                ////////////////////////////////////
                // Create blank quote payment list. We can't save payments if there isn't a quote number set.
                ////////////////////////////////////
                QuotePaymentList quotePaymentList = new QuotePaymentList();
                // Payments are held back when the quote has no number yet. They are put back
                // after SaveQuote, whether it returns or throws.
                if (String.IsNullOrEmpty(m_oQuote.QuoteNumber) == true)
                {
                    // Move payments out of quote and into this temp list.

                    while (m_oQuote.QuotePayments.Count > 0)
                    {
                        // Taking index 0 each time keeps the payments in their original order in
                        // the temporary list.
                        quotePaymentList.Add(m_oQuote.QuotePayments[0]);
                        m_oQuote.QuotePayments.RemoveAt(0);
                    }
                }

                //Note:  bool m_UpdateQuote was removed.  m_bUpdateQuoteStatus is temporary
                try
                {
                    dah_oRDARC = m_oAppObject.RemoteDataAccess.SaveQuote(m_oQuote, ref dah_sXMLMessage, dah_alHashCodes, m_bUpdateQuoteStatus);
                }
                finally
                {
                    // Put the payments back into the quote once the save has finished.
                    while (quotePaymentList.Count > 0)
                    {
                        // The payments are re-added in their original order, after any payments
                        // the save left in the quote.
                        m_oQuote.QuotePayments.Add(quotePaymentList[0]);
                        quotePaymentList.RemoveAt(0);
                    }
                }
            }
            catch (System.Exception e)
            {
                dah_oRDARC = ReturnCodes.ServerError;

                // A server message that arrived before the exception is kept. Otherwise one is
                // built in the message XML format, so DoServerSave can pass it through
                // ProcessMessageDisplay like a server reply.
                if (dah_sXMLMessage == null || dah_sXMLMessage.Length == 0)
                    dah_sXMLMessage = CreateErrorMessage(e, dah_gQuoteID);
            }
            finally
            {
                m_oAppObject.RemoteDataAccess.ChunkCount -= new RemoteDataAccess.OnChunkCountHandler(OnChunkCount);
                m_oAppObject.RemoteDataAccess.ChunkMaxCount -= new RemoteDataAccess.OnChunkMaxCountHandler(OnChunkMaxCount);
                m_oAppObject.RemoteDataAccess.ChunkDisableCancel -= new RemoteDataAccess.OnChunkDisableCancelHandler(OnChunkDisableCancel);
                m_oAppObject.RemoteDataAccess.SetText -= new RemoteDataAccess.OnTextUpdatedHandler(OnSetText);

                // This runs on every path, including exceptions, so the dialog the UI thread is
                // blocked on in DoServerSave is always told to terminate.
                RunDelegateOnThreadedUI(progress, terminateDelegate, null);

                if (m_oQuote != null)
                {
                    //have to do this where cannot be canceled or don't save
                    m_oQuote.ResetUnitConfigurationSerialize();
                    m_oQuote.ResetUnitDrawingSerialize();
                }

                dah_SaveDone.Set();
            }
        }

        /// <summary>
        /// Forwards the RemoteDataAccess cancel-state change to this class's own ChunkDisableCancel
        /// subscribers.
        /// </summary>
        private void OnChunkDisableCancel2(bool b)
        {
            if (ChunkDisableCancel != null)
            {
                ChunkDisableCancel(b);
            }
        }

        /// <summary>
        /// Performs a threaded save of a quote's entire data set 
        /// to the server.
        /// </summary>
        public bool DoServerSave(clsQuotation oQuote,bool Silent, ref ReturnCodes oReturnCode, bool UpdateQuoteStatus)
        {
            bool retVal = false;
            m_bUpdateQuoteStatus = UpdateQuoteStatus;
            m_oQuote = oQuote;
            // Cleared so text from an earlier save cannot show up as this save's error.
            dah_sXMLMessage = "";
            
            String title = String.Format(QuoteManagementResources.Strings.PackagingQuote,this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
            String actionText = String.Format(QuoteManagementResources.Strings.SaveQuote,this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

            //Get Hash Codes from Server
            ZALDETIAThreadBox5 tb2 = new ZALDETIAThreadBox5(title, actionText);
            ThreadPool.QueueUserWorkItem(new WaitCallback(GetServerInfoThreaded), tb2);
            tb2.ShowDialog();
            tb2.Dispose();
            tb2 = null;

            // The save phase runs only when the server check in RunGetServerInfoThreadedBizLogic
            // reported Success. Every path of that method assigns dah_oRDARC, so this reads the
            // check's own result.
            if (dah_oRDARC == ReturnCodes.Success)
            {
                string qNum = oQuote.QuotationID.ToString();
                dah_sXMLMessage = "";
                //decalre return value
                dah_oRDARC = ReturnCodes.ServerError;
                // The worker's catch block reads this when it builds an error message.
                dah_gQuoteID = oQuote.QuotationID;
                dah_QuoteLastUpdated = oQuote.LastServerUpdate;
                dah_Status = oQuote.Status;

                string title2 = String.Format(QuoteManagementResources.Strings.SavingQuoteOnServer, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                actionText = String.Format(QuoteManagementResources.Strings.SaveQuote, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                ZALDETIAThreadBox4 tb = new ZALDETIAThreadBox4(title2, actionText);
                dah_TB = tb;
                // The timing covers the whole dialog, including any time the user leaves it open.
                DateTime dtStartStamp = DateTime.Now;

                dah_SaveDone.Reset();
                ThreadPool.QueueUserWorkItem(new WaitCallback(PerformThreadedServerClientCommunicationForServerSave), tb);
                DialogResult dialogResult = tb.ShowDialog();
                while (!dah_SaveDone.WaitOne(100, false))
                {
                    System.Windows.Forms.Application.DoEvents();
                }
                tb.Dispose();
                tb = null;

                if ((object)ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(dtStartStamp, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.QuoteSaveProcessing, false, ConfiguratorTypes.NoConfigurator, false);
                }
                
                // Local copies are taken after the dialog has closed and the worker is done
                // writing the shared fields.
                ReturnCodes oRDARC = dah_oRDARC;
                string sXMLMessage = dah_sXMLMessage;

                // Cancel counts as failure even if the server finished the save. oReturnCode is
                // still copied from dah_oRDARC below, so a caller can get Success back together
                // with a false result.
                if (oRDARC == ReturnCodes.Success && dialogResult != DialogResult.Cancel)
                {
                    // There were no errors saving the quote
                    string ReceivedMessage = WeltaRia.DaltaRix.Messages.ProcessMessageDisplay(sXMLMessage);
                    // A Success code with no displayable message is still treated as a failure.
                    // The user sees the parsed server message, or the general network error if
                    // nothing came back.
                    if ((ReceivedMessage != null) && (ReceivedMessage.Length > 0))
                    {
                        // Check to see if there was an update to the Quote from the Server
                        WeltaRia.DaltaRix.QuoteData oQuoteData = WeltaRia.DaltaRix.Messages.FillQuoteData(sXMLMessage);
                        // Number and timestamp are taken from the server only when it returned a
                        // user quote number. The project's timestamp is updated only for a quote
                        // with a named project.
                        if ((oQuoteData.UserQuoteNumber != null) && (oQuoteData.UserQuoteNumber.Length > 0))
                        {
                            oQuote.UserQuoteNumber = oQuoteData.UserQuoteNumber;
                            oQuote.LastServerUpdate = oQuoteData.LastServerUpdate;
                            if ((oQuote.ProjectInfo != null) && (String.IsNullOrEmpty(oQuote.ProjectInfo.ProjectName) == false))
                            {
                                oQuote.ProjectInfo.LastServerUpdate = oQuoteData.LastServerUpdate;
                            }
                        }

                        // Engineered quotes replace the server text with the configured message.
                        // #QuoteNumber# is filled with the number copied just above.
                        if (oQuote.Status == QuoteStatus.Engineered)
                        {
                            // Use engineering specific message.
                            ReceivedMessage = m_oAppObject.AppConfig.CreateEngineeringQuoteSavedMessage;
                            ReceivedMessage = ReceivedMessage.Replace("#QuoteNumber#", oQuote.UserQuoteNumber);
                        }

                        //If it is silent, don't show dialog
                        if (!Silent)
                        {
                            // Replace is case-sensitive and matches inside words, so "quote" and
                            // "Quote" need separate calls. "quotes", for example, becomes the
                            // configured name plus "s".
                            ReceivedMessage = ReceivedMessage.Replace("quote", this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingular); //this is because DaltaRix getMessageText method doesn't use config value
                            ReceivedMessage = ReceivedMessage.Replace("Quote", this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps);

                            ZALDETIATimedMessageBox.Show(ReceivedMessage, String.Format(QuoteManagementResources.Strings.SaveQuote, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps), this.m_oAppObject.AppConfig.QuoteServerSaveCountdown);
                        }

                        retVal = true;
                    }
                    else
                    {
                        string errorMessage = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                        if (sXMLMessage != null && sXMLMessage.Length > 0)
                        {
                            errorMessage = WeltaRia.DaltaRix.Messages.ProcessMessageDisplay(sXMLMessage);
                            errorMessage = errorMessage.Replace("quote", this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingular); //this is because DaltaRix getMessageText method doesn't use config value
                        }

                        //If it is silent, don't show dialog
                        if (!Silent)
                        {
                            FormViewError formError = new FormViewError(errorMessage);
                            formError.ShowDialog();
                        }

                        retVal = false;
                    }
                }
                else if (oRDARC == ReturnCodes.SaveMergeRequiredReturnShortMessage || dialogResult == DialogResult.Cancel)
                {
                    //Don't throw up any messages, it was just cancelled from the user
                    retVal = false;
                }
                else
                {
                    // Error saving quote on server.
                    string errorMessage = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                    if (sXMLMessage != null && sXMLMessage.Length > 0)
                    {
                        errorMessage = WeltaRia.DaltaRix.Messages.ProcessMessageDisplay(sXMLMessage);
                        errorMessage = errorMessage.Replace("quote", this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingular); //this is because DaltaRix getMessageText method doesn't use config value
                    }

                    //If it is silent, don't show dialog
                    if (!Silent)
                    {
                        FormViewError formError = new FormViewError(errorMessage);
                        formError.ShowDialog();
                    }

                    retVal = false;
                }

            }
            else
            {
                // The server check failed. This box is shown even when Silent is true. The text is
                // shown as stored, without ProcessMessageDisplay: plain text from the check, or
                // the XML from CreateErrorMessage if the check threw.
                string errorMessage = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                if(dah_sXMLMessage != null && dah_sXMLMessage.Length > 0)
                {
                    errorMessage = dah_sXMLMessage;
                    errorMessage = errorMessage.Replace("quote", this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingular); //this is because DaltaRix getMessageText method doesn't use config value
                }
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(errorMessage, oQuote.QuotationName);
                  
                retVal = false;
            }

            // The quote reference is dropped so the object does not hold on to it between saves.
            m_oQuote = null;
        
            //return value for dialog results


            oReturnCode = dah_oRDARC;

            return retVal;
        }

        /// <summary>
        /// Runs quote save and returns any error message.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <param name="ErrorMessage"></param>
        /// <returns></returns>
        public bool DoServerSave(clsQuotation oQuote, ref string ErrorMessage)
        {
            return DoServerSave(oQuote, ref ErrorMessage, false);
        }

        /// <summary>
        /// Phase one uses a dialog only when NoUI is false. The save itself always runs on the
        /// calling thread.
        /// </summary>
        public bool DoServerSave(clsQuotation oQuote, ref string ErrorMessage, bool NoUI)
        {
            bool retVal = false;
            m_oQuote = oQuote;
            dah_sXMLMessage = "";

            if (NoUI == true)
            {
                RunGetServerInfoThreadedBizLogic();
            }
            else
            {
                ZALDETIAThreadBox5 threadedDialog = new ZALDETIAThreadBox5(
                    String.Format(QuoteManagementResources.Strings.PackagingQuote, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps),
                    String.Format(QuoteManagementResources.Strings.SaveQuote, this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps));
                ThreadPool.QueueUserWorkItem(new WaitCallback(GetServerInfoThreaded), threadedDialog);
                threadedDialog.ShowDialog();
                threadedDialog.Dispose();
                threadedDialog = null;
            }

            if (dah_oRDARC != ReturnCodes.Success)
            {
                ErrorMessage = String.IsNullOrEmpty(dah_sXMLMessage) ? QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly : dah_sXMLMessage;
                ErrorMessage = ErrorMessage.Replace("quote", this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingular); //this is because DaltaRix getMessageText method doesn't use config value
                return false;
            }

            string qNum = oQuote.QuotationID.ToString();

            //decalre return value
            ReturnCodes oRDARC;

            // detect changes on the server for this Quote
            string XmlString = "";

            if (!NoUI)
            {
                // Cancel-state changes are forwarded through this object's ChunkDisableCancel
                // event only when there is UI.
                m_oAppObject.RemoteDataAccess.ChunkDisableCancel += new RemoteDataAccess.OnChunkDisableCancelHandler(OnChunkDisableCancel2);
            }
            try
            {
                oRDARC = m_oAppObject.RemoteDataAccess.SaveQuote(oQuote, ref XmlString, dah_alHashCodes, false);
            }
            catch
            {
                // Exceptions are swallowed. The error text then comes from whatever SaveQuote left
                // in XmlString, or falls back to the general network error.
                oRDARC = ReturnCodes.ServerError;
            }
            finally
            {
                if (!NoUI)
                {
                    m_oAppObject.RemoteDataAccess.ChunkDisableCancel -= new RemoteDataAccess.OnChunkDisableCancelHandler(OnChunkDisableCancel2);
                }

                if (oQuote != null)
                {
                    //have to do this where cannot be canceled or don't save
                    oQuote.ResetUnitConfigurationSerialize();
                    oQuote.ResetUnitDrawingSerialize();
                }
            }
            
            //Dont save if we don't get a return msg after the save

            if (oRDARC == ReturnCodes.Success)
            {
                string ReceivedMessage = WeltaRia.DaltaRix.Messages.ProcessMessageDisplay(XmlString);
                if ((ReceivedMessage != null) && (ReceivedMessage.Length > 0))
                {
                    //We may need to get the user quote number back from the save of a quote:  thus we'll use the data
                    WeltaRia.DaltaRix.QuoteData oQuoteData = WeltaRia.DaltaRix.Messages.FillQuoteData(XmlString);
                    // Unlike the dialog overload, the number and timestamp are copied even when
                    // the server returned an empty number.
                    oQuote.UserQuoteNumber = oQuoteData.UserQuoteNumber;
                    oQuote.LastServerUpdate = oQuoteData.LastServerUpdate;
                    if (oQuote.ProjectInfo != null)
                    {
                        if (!string.IsNullOrEmpty(oQuote.ProjectInfo.ProjectName))
                        {
                            oQuote.ProjectInfo.LastServerUpdate = oQuoteData.LastServerUpdate;
                        }
                    }
                    retVal = true;
                }
                else
                {
                    string errorMessage = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                    if (XmlString != null && XmlString.Length > 0)
                    {
                        errorMessage = WeltaRia.DaltaRix.Messages.ProcessMessageDisplay(XmlString);
                    }
                    ErrorMessage = errorMessage;
                }
            }
            else
            {
                string errorMessage = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                if (XmlString != null && XmlString.Length > 0)
                {
                    errorMessage = WeltaRia.DaltaRix.Messages.ProcessMessageDisplay(XmlString);
                }
                ErrorMessage = errorMessage;
                retVal = false;
                
            }

            // On success ErrorMessage is not reassigned, so the caller must pass a non-null
            // string.
            ErrorMessage = ErrorMessage.Replace("quote", this.m_oAppObject.AppConfig.SystemNameRetailQuoteSingular); //this is because DaltaRix getMessageText method doesn't use config value
            return retVal;
        }

        #endregion

        #region Static Methods

        private static string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }

        #endregion

        #region Properties

        private string XMLQuotePackage
        {
            get
            {
                lock (this)
                {
                    return this.dah_sXMLQuotePackage;
                }
            }
            set
            {
                lock (this)
                {
                    dah_sXMLQuotePackage = value;
                }
            }
        }

        #endregion

        #region Delegates for threading
        //Delegates for running results on asitimedprogressbox
      
        private void GetServerInfoThreaded(object o)
        {

            IASIProgressCallback5 progressCallback = o as IASIProgressCallback5;
            ZALDETIAThreadBox5 progress = (ZALDETIAThreadBox5)progressCallback;

            ZALDETIAThreadBox5.NoParameterDelegate initializeDelegate = new ZALDETIAThreadBox5.NoParameterDelegate(progress.InitializeByDelegateOnly);
            ZALDETIAThreadBox5.NoParameterDelegate terminateDelegate = new ZALDETIAThreadBox5.NoParameterDelegate(progress.TerminateByDelegateOnly);

            //wait for the thread to set the callback flag, wait no more than 2 seconds (UICreated should be changed to have some sort of event for this)
            for (int i = 0; i < 20; i++)
            {
                if (progressCallback.UICreated)
                    break;
                System.Threading.Thread.Sleep(100);
                System.Windows.Forms.Application.DoEvents();
            }
            RunDelegateOnThreadedUI(progress, initializeDelegate, null);
            try
            {
                RunGetServerInfoThreadedBizLogic();
            }
            finally
            {
                // Terminate runs in finally so the dialog shown by the caller is always released.
                RunDelegateOnThreadedUI(progress, terminateDelegate, null);
            }
        }

        /// <summary>
        /// Assigns dah_oRDARC on every path. Manufacturers skip the timestamp, lock and sync checks
        /// and go straight to hash codes.
        /// </summary>
        private void RunGetServerInfoThreadedBizLogic()
        {
            try
            {
                if (m_oAppObject.User.Manufacturer)
                {
                    dah_alHashCodes = new LineItemMasterHashCodeList();

                    dah_oRDARC = m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref dah_alHashCodes,
                                                                                               m_oAppObject.User.MachineID, 
                                                                                               m_oAppObject.User.UserID,
                                                                                               m_oQuote.QuotationID);
                }
                else
                {
                    // Check that our timestamp is current
                    DateTime oLastUpdated = DateTime.MinValue;
                    ReturnCodes oRet = m_oAppObject.RemoteDataAccess.GetQuoteLastUpdated(m_oQuote.QuotationID, ref oLastUpdated);

                    if (oRet == ReturnCodes.Success)
                    {
                        // compare the timestamps, if they are not equal, 
                        // remove this Quote from the local cache
                        if (oLastUpdated > m_oAppObject.LocalDataAccess.GetLastUpdateTime(m_oQuote.QuotationID))
                        {
                            dah_alHashCodes = new LineItemMasterHashCodeList();
                            dah_oRDARC = oRet;
                        }
                        else
                        {
                            bool lineItemsInSync = false;
                            bool lockQuote = false;

                            //Passing through the entire line item ID list when it's calculated that only a fraction
                            //of the list is needed to be sent.  Changed code to construct a list of the line items
                            //that are loaded and only pass those.

                            // Since we're not sending an empty list, we need to add our deleted line items to it.
                            int lockReason = 0;
                            List<Guid> li = m_oQuote.LoadedLineItemMasterIDs;
                            // Deleted line items are added to the ID list, with the Contains test
                            // keeping IDs unique.
                            foreach (clsLineItemMaster deleted in m_oQuote.LineItemMasterListToDelete)
                            {
                                if (!li.Contains(deleted.LineItemMasterID))
                                    li.Add(deleted.LineItemMasterID);
                            }

                            // Check if the quote is locked
                            m_oAppObject.RemoteDataAccess.IsQuoteLocked(m_oQuote.QuotationID, ref lockReason);
                            // If this user is a CFS and the quote is locked because we're
                            // uploading it, we unlock it on the server.
                            if (!m_oAppObject.User.Manufacturer && m_oQuote.Status == QuoteStatus.Engineered && (LockReason)lockReason == LockReason.UploadInProgress)
                            {
                                m_oAppObject.RemoteDataAccess.GetQuoteUnLock(m_oQuote.QuotationID, ref lockQuote);
                            }

                            oRet = m_oAppObject.RemoteDataAccess.ValidLineItemMasterIDS(m_oQuote.QuotationID, 
                                                                                        li, out lineItemsInSync);
                            if (oRet == ReturnCodes.Success)
                            {
                                if (lineItemsInSync)
                                {
                                    // get hash codes for the Server
                                    dah_alHashCodes = new LineItemMasterHashCodeList();

                                    dah_oRDARC = m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref dah_alHashCodes,
                                                                                                               m_oAppObject.User.MachineID, 
                                                                                                               m_oAppObject.User.UserID,
                                                                                                               m_oQuote.QuotationID);
                                }
                                else
                                {
                                    dah_oRDARC = ReturnCodes.ErrorServerDataNeedsRefreshServerSideOnly;
                                    dah_sXMLMessage = "This quote is missing line item information.  Please re-import the quote by right-clicking on it in the project tree and choosing Download From Server -> Force Download of All Lines";
                                }
                            }
                            else
                            {
                                dah_oRDARC = oRet;
                                ReturnCodeErrorMessage message = new ReturnCodeErrorMessage(oRet);
                                dah_sXMLMessage = QuoteManagementResources.Strings.SaveAttemptFailed + message.DisplayMessage;
                            }

                            // If we're a CFS and we locked the quote because
                            // the quote is from the pending queue, we need to lock
                            // the quote again.
                            if (lockQuote)
                            {
                                string lockString = "";
                                m_oAppObject.RemoteDataAccess.GetQuoteLock(m_oQuote.QuotationID, m_oAppObject.User.UserID, ref lockString);
                            }
                        }
                    }
                    else
                    {
                        dah_oRDARC = oRet;
                        dah_sXMLMessage = QuoteManagementResources.Strings.FailedToGetTimeStamp;
                    }
                }
            }
            catch (System.Exception e)
            {
                dah_oRDARC = ReturnCodes.ServerError;

                // Keeps a message set earlier in this method, such as the missing-line-items text,
                // when a later step throws.
                if (dah_sXMLMessage == null || dah_sXMLMessage.Length == 0)
                    dah_sXMLMessage = CreateErrorMessage(e, m_oQuote.QuotationID);
            }
        }

        /// <summary>
        /// Invoke blocks until the delegate has run on the dialog's thread. The call is skipped
        /// once the user cancels or if the handle was never created. ZALDETIAThreadBox4 and
        /// ZALDETIAThreadBox5 need separate overloads.
        /// </summary>
        private void RunDelegateOnThreadedUI(ZALDETIAThreadBox5 threadedDialog, Delegate inputDelegate, Object[] options)
        {
            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                if (options != null)
                {
                    threadedDialog.Invoke(inputDelegate, options);
                }
                else
                {
                    threadedDialog.Invoke(inputDelegate);
                }
            }
        }
        private void RunDelegateOnThreadedUI(ZALDETIAThreadBox4 threadedDialog, Delegate inputDelegate, Object[] options)
        {
            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                if (options != null)
                {
                    threadedDialog.Invoke(inputDelegate, options);
                }
                else
                {
                    threadedDialog.Invoke(inputDelegate);
                }
            }
        }
        
        #endregion

        #region Helper Functions

       
        /// <summary>
        /// Builds a ZALDETIAMessage user message with the exception's message, source and stack
        /// trace, marked for display. XmlWriter escapes the text.
        /// </summary>
        private string CreateErrorMessage(System.Exception e, System.Guid QuoteID)
        {
            StringBuilder b = new StringBuilder();
            System.Xml.XmlWriter Xvw = System.Xml.XmlWriter.Create(b, XmlSettingHelper.GetSettings());

            Xvw.WriteStartElement("ZALDETIAMessage");
            Xvw.WriteAttributeString("type", "usermessage");

            Xvw.WriteStartElement("messagedata", null);
            Xvw.WriteStartElement("usermessage", null);
            Xvw.WriteString("ERROR : " + Environment.NewLine + e.Message + Environment.NewLine + e.Source + Environment.NewLine + e.StackTrace);
            Xvw.WriteEndElement();
            Xvw.WriteEndElement();

            Xvw.WriteStartElement("backgroundprocessing", null);
            Xvw.WriteString("false");
            Xvw.WriteEndElement();

            Xvw.WriteStartElement("displaymessagetouser", null);
            Xvw.WriteString("true");
            Xvw.WriteEndElement();

            Xvw.WriteEndElement();

            Xvw.Flush();
            // Close flushes the writer, so the builder holds the complete XML before ToString.
            Xvw.Close();

            return b.ToString();

        }

        #endregion
    }
}
