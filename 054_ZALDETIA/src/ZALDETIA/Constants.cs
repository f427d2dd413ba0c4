/*
 * Supplies the app ID, app login and service URLs for either the beta or the release environment,
 * chosen by the BetaMode flag that each public getter takes. The getters join a prefix and a
 * suffix, and the session and transform URLs then have their placeholder tokens replaced with the
 * app ID and ticket values. The class also exposes the retry cap used by the worker loops and a
 * date format pattern.
 */
using System;

namespace ZALDETIA
{
    namespace QuickBooksMerchantServicesIntegration
    {
        public class Constants
        {
            private const string BetaAppID = "YOUR_BETA_APP_ID";
            private const string ReleaseAppID = "YOUR_RELEASE_APP_ID";
            private const string BetaAppLogin = "appdev.merchantapp.example";
            private const string ReleaseAppLogin = "app.merchantapp.example";
            /// <summary>
            /// Merchant prefixes are used for the connection-list and transaction URLs, and login
            /// prefixes for the session and transform URLs.
            /// </summary>
            private const string BetaQBMSPrefix = "https://merchantaccount.ptc.quickbooks.com";
            private const string ReleaseQBMSPrefix = "https://merchantaccount.quickbooks.com";
            private const string BetaLoginPrefix = "https://login.ptc.quickbooks.com";
            private const string ReleaseLoginPrefix = "https://login.quickbooks.com";
            private const string ConnectionTicketSuffix = "/j/sdkconnection/connectionList?appid=";
            /// <summary>
            /// MyAppID, MyConnTicket and SessTicketFromUser are literal tokens that the getters
            /// below replace, and String.Replace swaps every occurrence of each.
            /// </summary>
            private const string SessionTicketSuffix = "/j/qbn/sdkapp/sessionauth2?serviceid=1002&appid=MyAppID&service_flags=qbmssdk%3dtrue";
            private const string TransformSuffix = "/j/qbn/sdkapp/connauth?serviceid=1002&appid=MyAppID&conntkt=MyConnTicket&sessiontkt=SessTicketFromUser";
            private const string TransactionSuffix = "/j/AppGateway";
            /// <summary>
            /// T is not a format specifier in .NET custom patterns, so it is copied literally
            /// between the date and the time.
            /// </summary>
            private const string DatePatternConst = "yyyy-MM-ddTHH:mm:ss";
            private const int NumberOfRetries = 3; //How many times we should try to transact before giving up.

            public static string GetAppID(bool BetaMode)
            {
                return BetaMode ? BetaAppID : ReleaseAppID;
            }

            public static string GetAppLogin(bool BetaMode)
            {
                return BetaMode ? BetaAppLogin : ReleaseAppLogin;
            }

            private static string GetQBMSPrefix(bool BetaMode)
            {
                return BetaMode ? BetaQBMSPrefix : ReleaseQBMSPrefix;
            }

            private static string GetLoginPrefix(bool BetaMode)
            {
                return BetaMode ? BetaLoginPrefix : ReleaseLoginPrefix;
            }

            public static string GetConnectionTicketURL(bool BetaMode)
            {
                // The app ID is appended directly after "appid=".
                return GetQBMSPrefix(BetaMode) + ConnectionTicketSuffix + GetAppID(BetaMode);
            }

            public static string GetSessionTicketURL(bool BetaMode)
            {
                return (GetLoginPrefix(BetaMode) + SessionTicketSuffix).Replace("MyAppID", GetAppID(BetaMode));
            }

            public static string GetTransformURL(string sConnectionTicket, string sSessionTicket, bool BetaMode)
            {
                // Replacements run in order: app ID, then connection ticket, then session ticket.
                return (GetLoginPrefix(BetaMode) + TransformSuffix).Replace("MyAppID", GetAppID(BetaMode))
                         .Replace("MyConnTicket", sConnectionTicket).Replace("SessTicketFromUser", sSessionTicket);
            }

            public static string GetTransactionURL(bool BetaMode)
            {
                // Becomes the QBMSServer setting when a transaction component is created.
                return GetQBMSPrefix(BetaMode) + TransactionSuffix;
            }

            public static string DatePattern
            {
                get { return DatePatternConst; }
            }

            public static int Retries
            {
                get { return NumberOfRetries; } 
            }
        }
    }
}
