using System;
using System.Collections.Generic;
using System.Net.Http;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System.Net.Http.Headers;
using System.Net;
using WeltaRia.WebCommon;

namespace ZALDETIA.HelperClasses
{
    /// <summary>
    /// Contains all logic to check WebCP linkage state and to generate claim codes for
    /// unclaimed devices and for users who don't have a device.
    /// </summary>
	public class WcpActivationLogic
    {
        #region Properties

        /// <summary>
        /// Set to true only when both the token request and the base URI lookup succeed; no other
        /// member sets it or clears it.
        /// </summary>
        public Boolean HasWebCPConnection { get; private set; }

        #endregion

        // create a single shared client for all HTTP connections
        private static HttpClient _client;

        /// <summary>
        /// Set only by a successful Initialize; the user methods combine their paths with it, so
        /// they rely on Initialize having got this far.
        /// </summary>
        private String _baseUri;
        private String _accessToken;

        // static constructor to fill in static values
        static WcpActivationLogic()
        {
            // One shared client per process so every instance reuses connections; only the Accept
            // header is fixed here, and the token goes on each request instead.
            _client = new HttpClient();
            _client.DefaultRequestHeaders.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
            // The flag is ORed in, so protocols already enabled stay on, and the setting applies
            // process-wide, not just to this client.
            System.Net.ServicePointManager.SecurityProtocol |= System.Net.SecurityProtocolType.Tls12;
        }

        /// <summary>
        /// Initializes a WebCP instance.
        /// </summary>
        /// <param name="authServer">The auth server host name or IP</param>
        /// <param name="adminUsername">WebCP admin user name</param>
        /// <param name="adminPassword">WebCP admin password</param>
        public void Initialize(String authServer, String adminUsername, String adminPassword)
        {
            // A blank argument skips every call and leaves the instance unconnected without
            // raising an error.
            if (!String.IsNullOrWhiteSpace(authServer) && 
                !String.IsNullOrWhiteSpace(adminUsername) && 
                !String.IsNullOrWhiteSpace(adminPassword))
            {
                // first, get and store the access token
                var formData = new FormUrlEncodedContent(new KeyValuePair<String, String>[]
                {
                    new KeyValuePair<String, String>("grant_type", "password"),
                    new KeyValuePair<String, String>("username", adminUsername),
                    new KeyValuePair<String, String>("password", adminPassword)
                });
                var uri = WeltaRia.WebCommon.WebCommon.CombineBaseAndRequestUris(authServer, "webcp/token");
                var result = _client.PostAsync(uri, formData);
                // Wait blocks the caller, and a network failure surfaces as an AggregateException
                // rather than a status code.
                result.Wait();
                var response = result.Result;
                if (response.IsSuccessStatusCode)
                {
                    var responseBody = response.Content.ReadAsStringAsync();
                    responseBody.Wait();
                    var tokenResponse = JsonConvert.DeserializeObject<TokenResponse>(responseBody.Result);
                    // The token is kept per instance, so two instances signed in with different
                    // admins send different bearer headers through the one shared client.
                    _accessToken = tokenResponse.access_token;

                    // next, get the base URI
                    uri = WeltaRia.WebCommon.WebCommon.CombineBaseAndRequestUris(authServer, "system/globalsystemapi/auth");
                    // The base URI lookup is sent with the new token, so it has to come after the
                    // token request.
                    var request = GenerateRequest(HttpMethod.Get, uri, null);
                    var baseUriTask = _client.SendAsync(request);
                    baseUriTask.Wait();
                    response = baseUriTask.Result;
                    if (response.IsSuccessStatusCode)
                    {
                        var responseBodyTask = response.Content.ReadAsStringAsync();
                        responseBodyTask.Wait();
                        var responseBodyObject = JObject.Parse(responseBodyTask.Result);
                        bool isHttp = System.Convert.ToBoolean(responseBodyObject["IsHTTPS"].ToString());
                        // IsHTTPS picks the scheme and URL is used as host plus path; either key
                        // missing or non-boolean throws here and leaves HasWebCPConnection false.
                        _baseUri = (isHttp ? "https" : "http") + "://" + responseBodyObject["URL"].ToString();
                        HasWebCPConnection = true;
                    }
                }
            }
        }

        /// <summary>
        /// Generates a HttpRequestMessage with the access token added
        /// </summary>
        /// <param name="verb">HTTP method</param>
        /// <param name="uri">Service URL</param>
        /// <param name="content">Request content</param>
        /// <returns></returns>
        private HttpRequestMessage GenerateRequest(HttpMethod verb, Uri uri, HttpContent content)
        {
            var request = new HttpRequestMessage()
            {
                Method = verb,
                RequestUri = uri
            };
            if (content != null)
            {
                request.Content = content;
            }
            // Setting the header per request avoids changing DefaultRequestHeaders on the shared
            // client; before sign-in succeeds the token here is null.
            request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", _accessToken);
            return request;
        }

        /// <summary>
        /// Gets the link status of a user and any unclaimed codes.
        /// </summary>
        /// <param name="userId">User ID of the user to check for</param>
        /// <returns>A JSON string representing the user's status and unclaimed codes</returns>
        public string GetUserAndUnclaimedCode(Guid userId)
        {
            String jsonResult = null;
            var uri = WeltaRia.WebCommon.WebCommon.CombineBaseAndRequestUris(_baseUri, String.Format("webcp/v1/users/{0}", userId.ToString()));
            var request = GenerateRequest(HttpMethod.Get, uri, null);
            var result = _client.SendAsync(request);
            result.Wait();
            var response = result.Result;
            if (response.IsSuccessStatusCode)
            {
                var responseBodyTask = response.Content.ReadAsStringAsync();
                responseBodyTask.Wait();
                jsonResult = responseBodyTask.Result;
            }
            // Null means the service answered with a non-success status; the body is passed on
            // unparsed.
            return jsonResult;
        }

        /// <summary>
        /// Gets a claim code to link a user.
        /// </summary>
        /// <param name="userId">User ID that needs a claim code</param>
        /// <returns>A string representing a WebCP claim code</returns>
        public String GetUserClaimCode(Guid userId)
        {
            var claimCode = String.Empty;
            // The Guid default format holds only hex digits and hyphens, so building this JSON by
            // formatting strings needs no escaping.
            var content = new StringContent(String.Format("{{ \"UserId\" : \"{0}\" }}", userId.ToString()));
            content.Headers.ContentType = new MediaTypeHeaderValue("application/json");
            var uri = WeltaRia.WebCommon.WebCommon.CombineBaseAndRequestUris(_baseUri, "webcp/v1/users");
            var request = GenerateRequest(HttpMethod.Post, uri, content);
            var result = _client.SendAsync(request);
            result.Wait();
            var response = result.Result;
            // A 404 body is read too and parsed as a WcpUser, so the service's 404 reply must
            // still be user JSON or deserialization fails here.
            if (response.IsSuccessStatusCode || response.StatusCode == HttpStatusCode.NotFound)
            {
                var responseBodyTask = response.Content.ReadAsStringAsync();
                responseBodyTask.Wait();
                claimCode = JsonConvert.DeserializeObject<WcpUser>(responseBodyTask.Result).ClaimCode;
            }
            // An empty string comes back for any other status; a parsed body with no claim code
            // gives null.
            return claimCode;
        }

        /// <summary>
        /// Removes a user's WebCP link.
        /// </summary>
        /// <param name="userId">User ID to remove the link for</param>
        /// <returns>A boolean indication whether the operation was successful</returns>
        public Boolean RemoveUserWebCPLink(Guid userId)
        {
            var success = false;
            var uri = WeltaRia.WebCommon.WebCommon.CombineBaseAndRequestUris(_baseUri, String.Format("webcp/v1/users/{0}", userId.ToString()));
            var request = GenerateRequest(HttpMethod.Delete, uri, null);
            var result = _client.SendAsync(request);
            result.Wait();
            var response = result.Result;
            // A 404 counts as success, since the user then has no link left to remove.
            if (response.IsSuccessStatusCode || response.StatusCode == HttpStatusCode.NotFound)
            {
                success = true;
            }
            return success;
        }

        /// <summary>
        /// Represents a WebCP token response
        /// </summary>
        private class TokenResponse
        {
            /// <summary>
            /// The lower-case name matches the access_token field of the token reply, so Json.NET
            /// binds it without an attribute.
            /// </summary>
            public String access_token { get; set; }
        }
    }
}
