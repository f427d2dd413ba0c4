/*
 * Carries a preload configuration string and an optional cancellation token, both set once by the
 * constructor and read-only afterward.
 */
using System;

namespace WeltaRia
{
    public class InitializationForNonPKCacheDataParms
    {
        public InitializationForNonPKCacheDataParms(string preLoadConfiguration, Nullable<System.Threading.CancellationToken> cancelToken)
        {
            this.PreloadConfiguration = preLoadConfiguration;
            this.CancelToken = cancelToken;
        }

        public string PreloadConfiguration { get; private set; }
        /// <summary>
        /// Null when the caller passes no token.
        /// </summary>
        public Nullable<System.Threading.CancellationToken> CancelToken { get; private set; }
    }
}
