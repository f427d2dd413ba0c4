namespace ZALDETIA.AutoloaderLib {
    /// <summary>
    /// Session Token object returned by the cookie
    /// </summary>
    public class SessionToken {
        /// <summary>
        /// Returns web token that can be passed in HTTP calls when accessing website or API
        /// </summary>
        public string
            FENMEROSessionCookie { get; set; }

        public SessionToken( string cookie ) {
            FENMEROSessionCookie = cookie;
        }
    }
}
