/*
 * Client for a remote shipping web API. Initialize must run first to store the base address and
 * the user whose credentials are used to sign in. ShipOrder then creates a new HttpClient, gets a
 * bearer token by posting a password grant to webmp/token, and posts the quote and user IDs as
 * JSON to webmp/shipping/shipquote. All calls block on their tasks. Failures are not thrown: they
 * are written to CalnoVioApiAccess.log in the current directory, and ShipOrder returns false.
 */
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using Newtonsoft.Json;

namespace WeltaRia
{
    public class CalnoVioApi
    {
        private const string ErrorLogFileName = "CalnoVioApiAccess.log";

        private string CalnoVioApiPath { get; set; }
        private User.clsUser User { get; set; }

        public void Initialize(string apiPath, User.clsUser user)
        {
            CalnoVioApiPath = apiPath;
            User = user;
        }

        /// <summary>
        /// Returns true only when the shipping request gets a success status code.
        /// </summary>
        public bool ShipOrder(Guid quoteID, Guid userID)
        {
            try
            {
                using (var httpClient = CreateHttpClient(CalnoVioApiPath))
                {
                    // LogIn throws when sign-in is rejected; the catch below logs that and returns
                    // false.
                    httpClient.DefaultRequestHeaders.Authorization = LogIn(httpClient, User);

                    var body = new { QuoteID = quoteID, UserID = userID };

                    var response = Post(httpClient, "webmp/shipping/shipquote", body);

                    if (response.IsSuccessStatusCode)
                        return true;
                    else
                    {
                        var logger = new Log.LogUtility(System.IO.Directory.GetCurrentDirectory(), ErrorLogFileName);
                        // The error body is read synchronously for the log; when it is empty, the
                        // status code is logged instead.
                        var message = response.Content.ReadAsStringAsync().Result;

                        logger.PostMessage("Error occured in ShipOrder(quoteID = " + quoteID + ", userID = " + userID + ")");
                        if (!String.IsNullOrEmpty(message))
                            logger.PostMessage(message);
                        else
                            logger.PostMessage("No response text. Status code : " + response.StatusCode);

                    }
                }
            }
            catch (Exception e)
            {
                // This also covers network errors and an invalid base address. e.ToString() writes
                // the stack trace too.
                var logger = new Log.LogUtility(System.IO.Directory.GetCurrentDirectory(), ErrorLogFileName);
                logger.PostMessage("Error occured in ShipOrder(quoteID = " + quoteID + ", userID = " + userID + ")");
                logger.PostMessage(e.ToString());
            }

            // Reached after a non-success response or any caught exception.
            return false;
        }

        private static HttpResponseMessage Post(HttpClient client, string path, object body)
        {
            var bodyJson = new StringContent(
                    JsonConvert.SerializeObject(body),
                    Encoding.UTF8,
                    "application/json");

            var uri = new Uri(client.BaseAddress, path);
            var task = client.PostAsync(uri, bodyJson);
            return task.Result;
        }

        private static HttpClient CreateHttpClient(string baseAddress)
        {
            // Every request sent by this client asks for a JSON response.
            return new HttpClient
            {
                BaseAddress = new Uri(baseAddress),
                DefaultRequestHeaders = { Accept = { new MediaTypeWithQualityHeaderValue("application/json") } }
            };
        }

        private static AuthenticationHeaderValue LogIn(HttpClient client, User.clsUser user)
        {
            var postData = new FormUrlEncodedContent(new Dictionary<string, string>
            {
                { "grant_type", "password" },
                { "username" , user.UserName },
                { "password" , user.Password }
            });

            // The relative path resolves against BaseAddress in the same way as in Post.
            var post = client.PostAsync("webmp/token", postData);
            post.Wait();

            var response = post.Result;

            if (response.IsSuccessStatusCode)
            {
                var readTokenResult = response.Content.ReadAsStringAsync();
                readTokenResult.Wait();
                var tokenJson = readTokenResult.Result;

                // Only the access_token field of the token response is read; any other fields are
                // ignored.
                string token = Newtonsoft.Json.JsonConvert.DeserializeAnonymousType(tokenJson, new { access_token = "" }).access_token;
                return new AuthenticationHeaderValue("Bearer", token);
            }
            else
            {
                var readErrorResult = response.Content.ReadAsStringAsync();
                readErrorResult.Wait();
                // The server's error text is included in the exception message.
                throw new Exception("Error logging in: " + readErrorResult.Result);
            }
        }
    }
}
