/*
 * Sends credit card charges, voids and refunds through the IBizQB Qbmsauthorize component and
 * records the outcome on the QuotePayment. Each public Process method packs the payment and the
 * application object into an array and runs the matching worker, either on a thread handed to
 * ASITBox.Show or directly on the caller's thread. A worker fetches the client's connection
 * ticket, builds a configured transaction and loops over attempts, mapping each response code
 * through ErrorCheck to finish, retry, ask for a voice code or switch from void to refund. Results
 * come back only through the static g_eReturnCode and g_sErrorMessage fields, which the public
 * method reads after the worker returns.
 */
using System;
using System.Net;
using System.Xml;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using System.Threading;
using System.IO;
using System.Globalization;
using ZALDETIA.ApplicationObject;
using Resources = QuickBooksMerchantServicesIntegrationResources.Strings;

namespace ZALDETIA.QuickBooksMerchantServicesIntegration
{
    /// <summary>
    /// Contains the logic to make calls to the QuickBooks Merchant Account Service
    /// </summary>
    public class QuickBooksMerchantServicesIntegration
    {
        /// <summary>
        /// Written only by GetSessionTicket, which stores the text that follows the three-character
        /// status code.
        /// </summary>
        private static string g_sSessionTicket = null;
        /// <summary>
        /// Detail text for the last failure, set by the workers on each non-success path and
        /// appended by the public methods to their own heading.
        /// </summary>
        private static string g_sErrorMessage = null;
        /// <summary>
        /// Outcome of the most recent worker. Each worker resets it to eProcessingFailure first, so
        /// an early return reads as a failure.
        /// </summary>
        private static ReturnCodes g_eReturnCode;

        /// <summary>
        /// Process a credit card payment to QuickBooks Merchant Account Service
        /// </summary>
        /// <param name="oPayment">Payment record with filled information</param>
        /// <param name="AppObject">Application Object</param>
        /// <returns>Return code of result of transaction</returns>
        public static ReturnCodes ProcessCreditCardPayment(QuotePayment oPayment, bool bUseThreadedDialogBox, ref string sErrorMessage, clsApplicationObject AppObject)
        {
            // Workers take a single object so that they can serve as a thread start. Element 0
            // must be the payment and element 1 the application object.
            object[] oParameters = new object[] { oPayment, AppObject };
            if (bUseThreadedDialogBox)
            {
                ASITBox.Show(new Thread(ProcessCreditCardPaymentThread), Resources.ProcessingCreditCardPayment, AppObject.AppConfig.CashDepositsDisplayNamePlural, oParameters);
            }
            else
            {
                // On either path, the worker's result is read from the shared fields below once
                // this call returns.
                ProcessCreditCardPaymentThread(oParameters);
            }
            // On failure, the caller's message becomes a heading naming the payment's description,
            // then a newline and the worker's detail. On success, sErrorMessage is left as it was
            // passed in.
            if (g_eReturnCode != ReturnCodes.Success)
            {
                sErrorMessage = "Cannot complete " + AppObject.AppConfig.CashDepositsDisplayNameSingular + " \"" + oPayment.Description + "\".\n";
                sErrorMessage += g_sErrorMessage;
            }
            return g_eReturnCode;
        }

        /// <summary>
        /// Void a credit card charge through QuickBooks Merchant Account Service. Will automatically determine
        /// if a refund should be processed instead of a void
        /// </summary>
        /// <param name="oPayment">QuotePayment to void</param>
        /// <param name="AppObject">Application Object</param>
        /// <returns>Result of transaction</returns>
        public static ReturnCodes ProcessCreditCardVoid(QuotePayment oPayment, bool bUseThreadedDialogBox, ref string sErrorMessage, clsApplicationObject AppObject)
        {
            object[] oParameters = new object[] { oPayment, AppObject };
            if (bUseThreadedDialogBox)
            {
                ASITBox.Show(new Thread(ProcessCreditCardVoidThread), Resources.ProcessingCreditCardVoid, AppObject.AppConfig.CashDepositsDisplayNamePlural, oParameters);
            }
            else
            {
                ProcessCreditCardVoidThread(oParameters);
            }
            // Same pattern as the payment method, with "void of" in the heading.
            if (g_eReturnCode != ReturnCodes.Success)
            {
                sErrorMessage = "Cannot complete void of " + AppObject.AppConfig.CashDepositsDisplayNameSingular + " \"" + oPayment.Description + "\".\n";
                sErrorMessage += g_sErrorMessage;
            }
            return g_eReturnCode;
        }

        public static ReturnCodes ProcessCreditCardRefund(QuotePayment payment, bool useThreadedDialogBox, ref string errorMessage, clsApplicationObject appObject)
        {
            object[] parameters = new object[] { payment, appObject };
            if (useThreadedDialogBox)
            {
                ASITBox.Show(new Thread(ProcessCreditCardRefundThread), Resources.ProcessingCreditCardRefund, appObject.AppConfig.CashDepositsDisplayNamePlural, parameters);
            }
            else
            {
                ProcessCreditCardRefundThread(parameters);
            }
            if (g_eReturnCode != ReturnCodes.Success)
            {
                // Unlike the other two methods, the heading and the detail are joined with
                // Environment.NewLine rather than "\n".
                errorMessage = "Cannot complete refund of " + appObject.AppConfig.CashDepositsDisplayNameSingular + " \"" + payment.Description + "\"." + Environment.NewLine + g_sErrorMessage;
            }
            return g_eReturnCode;  
        }

        /// <summary>
        /// Obtains a valid temporary session ticket that can be used in subsequent transactions. 
        /// The user must have already extracted the intermediate ticket from the response headers of the
        /// web authentication process.
        /// </summary>
        /// <param name="gClientID">ClientID of client file being used.</param>
        /// <param name="sIntermediateTicket">Ticket gained directly from web authorization process</param>
        /// <param name="sErrorMessage">Error message that is returned if there is a problem</param>
        /// <param name="AppObject">Application Object</param>
        public static bool GetSessionTicket(Guid gClientID, string sIntermediateTicket, ref string sErrorMessage, clsApplicationObject AppObject)
        {
            bool bSuccess = false;
            string sResponseLine = null;
            // The transform URL carries the client's connection ticket from GetConnectionTicket,
            // the caller's intermediate ticket and the app ID for the configured mode.
            string sUrl = Constants.GetTransformURL(GetConnectionTicket(gClientID, AppObject), sIntermediateTicket, AppObject.AppConfig.QBMSBetaMode);

            HttpWebRequest oWebReq = (HttpWebRequest)WebRequest.Create(sUrl);   // create web request 
            oWebReq.Method = "GET";                                             // set to GET 

            // GetResponse throws a WebException for HTTP error statuses, so such failures
            // propagate out of this method instead of returning false.
            HttpWebResponse oWebResponse = (HttpWebResponse)oWebReq.GetResponse();

            // create reader to read web response
            StreamReader oWebResponseReader = new StreamReader(oWebResponse.GetResponseStream());

            sResponseLine = oWebResponseReader.ReadToEnd();     // read result    

            string strCode = sResponseLine.Substring(0, 3);    // Get QBMS status code. The code is the 1st 3 char. and the ticket follows imediatly, if status code is 0. 


            // For a body of "000" followed by ticket text, everything after the third character
            // becomes the stored session ticket. Any other three-character prefix returns false
            // with a fixed message.
            if (strCode != "000")   // not successful 
            {
                sErrorMessage = "Error updating session ticket";
                bSuccess = false;
            }
            else
            {
                g_sSessionTicket = sResponseLine.Substring(3);
                bSuccess = true;
            }
           
            return bSuccess;
        }

        /// <summary>
        /// Payment processing thread for the primary function. This function should not be called
        /// directly. 
        /// </summary>
        /// <param name="obj">Required parameters for thread: QuotePayment and clsApplicationObject</param>
        private static void ProcessCreditCardPaymentThread(object obj)
        {
            // Unpacks the array built by ProcessCreditCardPayment, so the casts depend on that
            // element order.
            object[] parameterArray = (object[])obj;
            QuotePayment oPayment = (QuotePayment)parameterArray[0];
            clsApplicationObject AppObject = (clsApplicationObject)parameterArray[1];

            // new error checking method for QBMS - logic based on ResponseCode
            g_eReturnCode = ReturnCodes.eProcessingFailure;

            // Null results when the network is unavailable or when the data access layer returns
            // no ticket, and then no request is sent.
            string strConnectionTicket = GetConnectionTicket(oPayment.ClientID, AppObject);

            if (strConnectionTicket == null)
            {
                g_sErrorMessage = "No connection ticket found.  Please go to Tools > QuickBook Merchant Services to " +
                    "register the QBMS account for this client.";
                return;
            }

            if (!oPayment.CreditCardInfo.DataExists())
            {
                g_sErrorMessage = "Please enter credit card details.";
                return;
            }
            // The using block disposes the component whichever way the loop ends, including a
            // break or an exception.
            using (nsoftware.IBizQB.Qbmsauthorize oTransaction = CreateQuickBooksTransaction(strConnectionTicket, AppObject.AppConfig.QBMSBetaMode))
            {
                bool bTransactionComplete = false;
                // Once a voice code has been entered, bCallCharge switches later attempts from
                // ChargeCard to VoiceAuthorization, and sAuthCode holds that code.
                bool bCallCharge = false;
                int iTries = 0;
                string sAuthCode = String.Empty;

                // The expiration string is expected as two month characters, one separator
                // character, then the year. A string shorter than three characters makes Substring
                // throw before any request is sent.
                oTransaction.CardExpMonth = oPayment.CreditCardExpirationDate.Substring(0, 2);
                oTransaction.CardExpYear = oPayment.CreditCardExpirationDate.Substring(3);
                oTransaction.CardNumber = oPayment.CreditCardNumber;
                // An empty name, street or postal code is sent as a single space rather than left
                // unset, while the security code is set only when present.
                if (!String.IsNullOrEmpty(oPayment.NameOnCard))
                {
                    oTransaction.NameOnCard = oPayment.NameOnCard;
                }
                else
                {
                    oTransaction.NameOnCard = " ";
                }
                if (!String.IsNullOrEmpty(oPayment.CreditCardStreetAddress))
                {
                    oTransaction.StreetAddress = oPayment.CreditCardStreetAddress;
                }
                else
                {
                    oTransaction.StreetAddress = " ";
                }
                if (!String.IsNullOrEmpty(oPayment.CreditCardZipCode))
                {
                    oTransaction.PostalCode = oPayment.CreditCardZipCode;
                }
                else
                {
                    oTransaction.PostalCode = " ";
                }
                if (!String.IsNullOrEmpty(oPayment.CreditCardVerificationNumber))
                {
                    oTransaction.CardSecurityCode = oPayment.CreditCardVerificationNumber;
                }
                // Two decimals with a period separator, e.g. 125.5 becomes "125.50".
                oTransaction.TransactionAmount = oPayment.Amount.ToString("F2", CultureInfo.InvariantCulture);

                // Only the eFailure case increments iTries, so with Retries at 3 a charge is sent
                // at most three times for connection-type failures. Voice authorization rounds do
                // not use up a try.
                while (!bTransactionComplete && iTries < Constants.Retries)
                {
                    bool bInternalErrorOccurred = false;
                    string sResponseCode = string.Empty;
                    string sResponseMessage = string.Empty;

                    try
                    {
                        if (!bCallCharge)
                        {
                            oTransaction.ChargeCard();
                        }
                        else
                        {
                            oTransaction.VoiceAuthorization(sAuthCode);
                        }
                    }
                    catch (Exception e)
                    {
                        // Component errors are read as "code:message". For example,
                        // "10100:Connection failed" gives code "10100" and message "Connection
                        // failed", which ErrorCheck then maps to a retry. Without a colon the code
                        // stays empty, and the attempt ends below as unparseable.
                        int iColon = e.Message.IndexOf(':');
                        if (iColon >= 0)
                        {
                            sResponseCode = e.Message.Substring(0, iColon);
                            sResponseMessage = e.Message.Substring(iColon + 1);
                        }
                        else
                        {
                            sResponseMessage = e.Message;
                        }
                        bInternalErrorOccurred = true;
                    }

                    if (!bInternalErrorOccurred)
                    {
                        // When no exception was thrown, the code and the message come from the
                        // component's response properties.
                        sResponseCode = oTransaction.ResponseCode;
                        sResponseMessage = oTransaction.ResponseMessage;
                    }

                    int iResponseCode = -1;
                    // A code that isn't an integer, including the empty code, stops the loop.
                    // g_eReturnCode then still holds a non-success value, because Success always
                    // ends the loop before another attempt.
                    if (Int32.TryParse(sResponseCode, out iResponseCode))
                    {
                        // convert response to error code
                        g_eReturnCode = ErrorCheck(iResponseCode);
                    }
                    else
                    {
                        g_sErrorMessage = "Error during transaction:" + sResponseMessage;
                        break;
                    }

                    // Actions based on error code
                    switch (g_eReturnCode)
                    {
                        case ReturnCodes.Success:
                        {
                            // Stores the service's transaction ID, which the void worker later
                            // passes to VoidTransaction, along with the full XML response, today's
                            // date and a complete status.
                            oPayment.PaymentTransactionID = oTransaction.ResponseTransactionId;
                            oPayment.PaymentXMLData = oTransaction.GetXMLAggregate();
                            oPayment.Date = DateTime.Today;
                            oPayment.PaymentStatus = TransactionStatuses.eComplete;
                            bTransactionComplete = true;
                            break;
                        }
                        case ReturnCodes.eFailure:
                        {
                            // Try Again - Maybe internet connection wasn't available
                            iTries++;
                            g_sErrorMessage = sResponseMessage;
                            break;
                        }
                        case ReturnCodes.eVoiceAuthorizationError:
                        {
                            // A 10404 response opens the dialog modally on whichever thread runs
                            // this worker. OK retries with VoiceAuthorization and the entered
                            // code. Cancel ends the loop with g_eReturnCode still set to
                            // eVoiceAuthorizationError, so the caller reports a failure.
                            FormVoiceAuthorization voiceAuth = new FormVoiceAuthorization();
                            if (voiceAuth.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                            {
                                sAuthCode = voiceAuth.AuthorizationCode;
                                bCallCharge = true;
                            }
                            else
                            {
                                g_sErrorMessage = "Voice authentication required to complete transaction";
                                bTransactionComplete = true;
                            }
                            break;
                        }
                        default:
                            // Any other mapped code ends the loop and passes the service message
                            // through. In this worker that includes 10405, whose refund handling
                            // exists only in the void worker.
                            bTransactionComplete = true;
                            g_sErrorMessage = sResponseMessage;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Voids the transaction ID recorded at charge time, switching to a refund of the same card
        /// details when the service answers 10405. Otherwise it follows the same ticket, component
        /// and retry pattern as the payment worker.
        /// </summary>
        private static void ProcessCreditCardVoidThread(object obj)
        {
            object[] parameterArray = (object[])obj;
            QuotePayment oPayment = (QuotePayment)parameterArray[0];
            clsApplicationObject AppObject = (clsApplicationObject)parameterArray[1];

            g_eReturnCode = ReturnCodes.eProcessingFailure;

            string strConnectionTicket = GetConnectionTicket(oPayment.ClientID, AppObject);
            if (strConnectionTicket == null)
            {
                g_sErrorMessage = "No connection ticket found. Please go to Tools > QuickBook Merchant Services to " +
                    "setup to register the QBMS account for this client.";
                return;
            }

            using (nsoftware.IBizQB.Qbmsauthorize oTransaction = CreateQuickBooksTransaction(strConnectionTicket, AppObject.AppConfig.QBMSBetaMode))
            {
                bool bTransactionComplete = false;
                // Set by the 10405 case, so the next loop pass sends a refund instead of a void,
                // without counting as a try.
                bool bCallRefund = false;
                int iTries = 0;

                while (!bTransactionComplete && iTries < Constants.Retries)
                {
                    bool bInternalErrorOccurred = false;
                    string sResponseCode = string.Empty;
                    string sResponseMessage = string.Empty;

                    try
                    {
                        // The refund is sent only for a payment that is not itself a refund. For a
                        // refund payment, the 10405 case has already ended the loop.
                        if (bCallRefund)
                        {
                            if (!oPayment.IsRefund)
                            {
                                ProcessCreditCardRefundTransaction(oTransaction, oPayment);
                            }
                        }
                        else
                        {
                            oTransaction.VoidTransaction(oPayment.PaymentTransactionID);
                        }
                    }
                    catch (Exception e)
                    {
                        int iColon = e.Message.IndexOf(':');
                        if (iColon >= 0)
                        {
                            sResponseCode = e.Message.Substring(0, iColon);
                            sResponseMessage = e.Message.Substring(iColon + 1);
                        }
                        else
                        {
                            sResponseMessage = e.Message;
                        }
                        bInternalErrorOccurred = true;
                    }

                    if (!bInternalErrorOccurred)
                    {
                        sResponseCode = oTransaction.ResponseCode;
                        sResponseMessage = oTransaction.ResponseMessage;
                    }

                    int iResponseCode = -1;
                    if (Int32.TryParse(sResponseCode, out iResponseCode))
                    {
                        // convert response to error code
                        g_eReturnCode = ErrorCheck(iResponseCode);
                    }
                    else
                    {
                        g_sErrorMessage = "Error during transaction:" + sResponseMessage;
                        break;
                    }

                    // Actions based on error code
                    switch (g_eReturnCode)
                    {
                        case ReturnCodes.Success:
                        {
                            // Success after a refund copies the refund details onto the payment
                            // and points RefundedPaymentID at the payment's own PaymentID.
                            // VoidStatus is marked complete on both the void and the refund path.
                            bTransactionComplete = true;
                            if (bCallRefund)
                            {
                                FillPaymentFromSuccessfulRefundTransaction(oTransaction, oPayment);
                                oPayment.RefundedPaymentID = oPayment.PaymentID;
                            }
                            oPayment.VoidStatus = TransactionStatuses.eComplete;
                            break;
                        }
                        case ReturnCodes.eFailure:
                        {
                            // Try Again - Maybe internet connection wasn't available
                            iTries++;
                            g_sErrorMessage = oTransaction.ResponseMessage;
                            break;
                        }
                        case ReturnCodes.eTransactionNotFoundProcessRefund:
                        {
                            // 10405 switches the next attempt from void to refund without using a
                            // try. A payment that is itself a refund is not refunded again, so its
                            // void ends here.
                            if (oPayment.IsRefund)
                            {
                                bTransactionComplete = true;
                                g_sErrorMessage = oTransaction.ResponseMessage;
                            }
                            bCallRefund = true;
                            break;
                        }
                        default:
                        {
                            // Here 10404 also lands in this case, so a voice authorization request
                            // ends a void.
                            bTransactionComplete = true;
                            g_sErrorMessage = oTransaction.ResponseMessage;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Refunds the payment's amount to its card, retrying on connection-type failures, then
        /// records the refund details and marks the payment complete. Neither 10404 nor 10405 has
        /// its own case here, so both end the loop through the default case.
        /// </summary>
        private static void ProcessCreditCardRefundThread(object obj)
        {
            object[] parameterArray = (object[])obj;
            QuotePayment payment = (QuotePayment)parameterArray[0];
            clsApplicationObject appObject = (clsApplicationObject)parameterArray[1];

            g_eReturnCode = ReturnCodes.eProcessingFailure;

            string connectionTicket = GetConnectionTicket(payment.ClientID, appObject);
            if (connectionTicket == null)
            {
                g_sErrorMessage = "No connection ticket found. Please go to Tools > QuickBook Merchant Services to " +
                    "setup to register the QBMS account for this client.";
                return;
            }

            using (nsoftware.IBizQB.Qbmsauthorize transaction = CreateQuickBooksTransaction(connectionTicket, appObject.AppConfig.QBMSBetaMode))
            {
                bool bTransactionComplete = false;
                int iTries = 0;

                while (!bTransactionComplete && iTries < Constants.Retries)
                {
                    bool iErrorOccurred = false;
                    string sResponseCode = string.Empty;
                    string sResponseMessage = string.Empty;

                    try
                    {
                        // Each attempt reassigns every field before calling RefundTransaction, so
                        // a retry resends the same request.
                        ProcessCreditCardRefundTransaction(transaction, payment);
                        
                    }

                    catch (Exception e)
                    {
                        int iColon = e.Message.IndexOf(':');
                        if (iColon >= 0)
                        {
                            sResponseCode = e.Message.Substring(0, iColon);
                            sResponseMessage = e.Message.Substring(iColon + 1);
                        }
                        else
                        {
                            sResponseMessage = e.Message;
                        }
                        iErrorOccurred = true;
                    }

                    if (!iErrorOccurred)
                    {
                        sResponseCode = transaction.ResponseCode;
                        sResponseMessage = transaction.ResponseMessage;
                    }

                    int iResponseCode = -1;
                    if (Int32.TryParse(sResponseCode, out iResponseCode))
                    {
                        // convert response to error code
                        g_eReturnCode = ErrorCheck(iResponseCode);
                    }
                    else
                    {
                        g_sErrorMessage = "Error during transaction:" + sResponseMessage;
                        break;
                    }

                    // Actions based on error code
                    switch (g_eReturnCode)
                    {
                        case ReturnCodes.Success:
                        {
                            bTransactionComplete = true;
                            // This overwrites PaymentTransactionID with the refund's transaction
                            // ID before the status is set.
                            FillPaymentFromSuccessfulRefundTransaction(transaction, payment);
                            payment.PaymentStatus = TransactionStatuses.eComplete;
                            break;
                        }
                        case ReturnCodes.eFailure:
                        {
                            //Try Again 
                            iTries++;
                            g_sErrorMessage = transaction.ResponseMessage;
                            break;
                        }
                        default:
                        {
                            bTransactionComplete = true;
                            g_sErrorMessage = transaction.ResponseMessage;
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Copies the amount, expiry, card number and address fields onto the given component and
        /// sends the refund. Both the refund worker and the void worker's 10405 path use it. Unlike
        /// the charge, it sets no security code, and empty text fields become a single space.
        /// </summary>
        private static void ProcessCreditCardRefundTransaction(nsoftware.IBizQB.Qbmsauthorize transaction, QuotePayment payment)
        {
            transaction.TransactionAmount = payment.Amount.ToString("F2", CultureInfo.InvariantCulture);
            transaction.CardExpMonth = payment.CreditCardExpirationDate.Substring(0, 2);
            transaction.CardExpYear = payment.CreditCardExpirationDate.Substring(3);
            transaction.CardNumber = payment.CreditCardNumber;
            if (!String.IsNullOrEmpty(payment.NameOnCard))
            {
                transaction.NameOnCard = payment.NameOnCard;
            }
            else
            {
                transaction.NameOnCard = " ";
            }
            if (!String.IsNullOrEmpty(payment.CreditCardStreetAddress))
            {
                transaction.StreetAddress = payment.CreditCardStreetAddress;
            }
            else
            {
                transaction.StreetAddress = " ";
            }
            if (!String.IsNullOrEmpty(payment.CreditCardZipCode))
            {
                transaction.PostalCode = payment.CreditCardZipCode;
            }
            else
            {
                transaction.PostalCode = " ";
            }
            transaction.RefundTransaction();
        }

        /// <summary>
        /// Stores the refund's XML response, today's date and the refund's transaction ID on the
        /// payment. Callers invoke it only after a Success result.
        /// </summary>
        private static void FillPaymentFromSuccessfulRefundTransaction(nsoftware.IBizQB.Qbmsauthorize transaction, QuotePayment payment)
        {
            string strAggregate = transaction.GetXMLAggregate();

            // QBMS XML Response data includes illegal store number for usage of partial AVS checks. For correct
            // collection of commission, this data must be removed.  This parses the aggregate xml data and removes it
            XmlDocument xmlAggregate = new XmlDocument();
            xmlAggregate.LoadXml(strAggregate);
            // The root element must have a CreditCardTxnResultInfo child that contains both
            // AVSStreet and AVSZip. If any of them is missing, SelectSingleNode returns null and
            // the following call throws.
            XmlNode xmlCreditCardResultInfo = xmlAggregate.DocumentElement.SelectSingleNode("CreditCardTxnResultInfo");
            xmlCreditCardResultInfo.RemoveChild(xmlCreditCardResultInfo.SelectSingleNode("AVSStreet"));
            xmlCreditCardResultInfo.RemoveChild(xmlCreditCardResultInfo.SelectSingleNode("AVSZip"));
            // End parsing

            strAggregate = xmlAggregate.OuterXml;
            // The trimmed document, serialized by OuterXml, replaces the raw aggregate.
            payment.RefundXMLData = strAggregate;
            payment.RefundDate = System.DateTime.Today;
            payment.PaymentTransactionID = transaction.ResponseTransactionId;
        }

        /// <summary>
        /// Builds a component configured for the given mode, which the caller owns and disposes
        /// through using. The endpoint goes in as a Config string: "QBMSServer=" followed by the
        /// merchant prefix and "/j/AppGateway".
        /// </summary>
        private static nsoftware.IBizQB.Qbmsauthorize CreateQuickBooksTransaction(string connectionTicket, bool useBetaMode)
        {
            nsoftware.IBizQB.Qbmsauthorize transaction = new nsoftware.IBizQB.Qbmsauthorize();

            transaction.ApplicationLogin = Constants.GetAppLogin(useBetaMode);
            transaction.ApplicationId = Constants.GetAppID(useBetaMode);
            transaction.ConnectionTicket = connectionTicket;
            transaction.Config("QBMSServer=" + Constants.GetTransactionURL(useBetaMode));

            return transaction;
        }

        /// <summary>
        /// Returns null without any lookup when the network is unavailable. Otherwise it reads the
        /// ticket from one of two remote data sources, chosen by the user's Manufacturer flag.
        /// </summary>
        private static string GetConnectionTicket(Guid gClientID, clsApplicationObject AppObject)
        {
            string strConnectionTicket = null;
            if (AppObject.NetworkIsAvailable)
            {
                if (AppObject.User.Manufacturer)
                {
                    strConnectionTicket = AppObject.RemoteDataAccessSQL.GetQBMSConnectionTicketForClient(gClientID);
                }
                else
                {
                    AppObject.RemoteDataAccess.GetQBMSConnectionTicketForClient(gClientID, out strConnectionTicket);
                }
            }
            return strConnectionTicket;
        }

        /// <summary>
        /// Maps a QBMS response code to the action to take:
        ///     0                                                       -> success
        ///     10100-10101, 10200-10202, 10500-10501 (connection)      -> retry
        ///     10404                                                   -> voice authorization required
        ///     10405                                                   -> transaction not found, process a refund
        ///     anything else                                           -> fail
        /// </summary>
        /// <param name="iResponseCode">Response Code from the QBMS Service</param>
        /// <returns>Action of the error code (go ahead, try again, fail)</returns>
        private static ReturnCodes ErrorCheck(int iResponseCode)
        {
            // Every case overwrites this initial value. Unlisted codes become eProcessingFailure,
            // which each worker's default case treats as a final failure.
            ReturnCodes oReturn = ReturnCodes.eProcessingFailure;
            switch (iResponseCode)
            {
                case 0:
                {
                    oReturn = ReturnCodes.Success;
                    break;
                }
                case 10404:
                {
                    oReturn = ReturnCodes.eVoiceAuthorizationError;
                    break;
                }
                case 10405:
                {
                    oReturn = ReturnCodes.eTransactionNotFoundProcessRefund;
                    break;
                }
                case 10100:                                         //  These are errors that are related to connection failures
                case 10101:
                case 10200:
                case 10201:
                case 10202:
                case 10500:
                case 10501:
                {
                    oReturn = ReturnCodes.eFailure;
                    break;
                }
                default:                                            //  All Other important errors
                {
                    oReturn = ReturnCodes.eProcessingFailure;
                    break;
                }
            }
            return oReturn;
        }
    }
}
