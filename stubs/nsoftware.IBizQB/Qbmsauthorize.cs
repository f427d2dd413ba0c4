// Stand-in for the outside payment component nsoftware.IBizQB.Qbmsauthorize (not served by NuGet), written from its
// callers in 054_ZALDETIA. A billing service can't be had here: it reaches no gateway and declines every transaction.
using System;
using System.Security;

namespace nsoftware.IBizQB
{
    public class Qbmsauthorize : IDisposable
    {
        /// <summary>The code the gateway gives a declined card.</summary>
        public const string DeclinedCode = "10400";

        public string ApplicationLogin { get; set; }
        public string ApplicationId { get; set; }
        public string ConnectionTicket { get; set; }
        public string CardNumber { get; set; }
        public string CardExpMonth { get; set; }
        public string CardExpYear { get; set; }
        public string CardSecurityCode { get; set; }
        public string NameOnCard { get; set; }
        public string StreetAddress { get; set; }
        public string PostalCode { get; set; }
        public string TransactionAmount { get; set; }
        public string ResponseCode { get; private set; }
        public string ResponseMessage { get; private set; }
        public string ResponseTransactionId { get; private set; }

        /// <summary>Takes a "name=value" setting (the gateway's address); returns the value.</summary>
        public string Config(string setting)
        {
            int i = setting.IndexOf('=');
            return i < 0 ? string.Empty : setting.Substring(i + 1);
        }

        public void ChargeCard() { Decline("charge"); }
        public void VoiceAuthorization(string authorizationCode) { Decline("voice authorization"); }
        public void VoidTransaction(string transactionId) { Decline("void"); }
        public void RefundTransaction() { Decline("refund"); }

        /// <summary>The response as the gateway's XML aggregate.</summary>
        public string GetXMLAggregate()
        {
            return "<CustomerCreditCardTxnRs statusCode=\"" + ResponseCode + "\" statusMessage=\"" + SecurityElement.Escape(ResponseMessage) + "\" />";
        }

        private void Decline(string transaction)
        {
            ResponseCode = DeclinedCode;
            ResponseMessage = "The " + transaction + " of " + TransactionAmount + " was declined: no payment gateway is reachable.";
            ResponseTransactionId = string.Empty;
        }

        public void Dispose() { }
    }
}
