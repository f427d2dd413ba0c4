using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.SeparationMode;
using WeltaRia.Log;
using Newtonsoft.Json;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Net.Http;
using System.Net.Http.Headers;

namespace ZALDETIA.HelperClasses
{
  public static class SeparationsHelper
  {
    /// <summary>
    /// Pages are numbered from zero; the loop in GetCalnoVioStatusUpdatesForQuote asks for pages
    /// until one comes back empty.
    /// </summary>
    private const string QUOTE_ENDPOINT = "fenmero/v1/lineitems/quoteid/{0}?page={1}";
    private const string LINE_ITEM_ENDPOINT = "fenmero/v1/lineitem/{0}";

    /// <summary>
    /// Returns a response representing the status of the quote and whether the local data is out of sync with the CalnoVio data.
    /// If UpdateLineItemInfo is true, a sync posting will be done to ensure that the local data and CalnoVio data is in sync.
    /// </summary>
    /// <param name="Quote">The quote with line items that may have CalnoVio manufacturing and/or production status statuses.</param>
    /// <param name="AppObject">The app object that contains the user and the app config. Used to access the endpoints for CalnoVio Manager.</param>
    /// <param name="UpdateLineItemInfo">Whether or not to do a sync posting to make sure the local data matches the CalnoVio data.</param>
    public static MPStatusCheckResult UpdateCalnoVioStatusInformationForQuote(clsQuotation Quote, clsApplicationObject AppObject, bool UpdateLineItemInfo)
    {
      // Any exception, including a failed login, is logged and turns into an empty result, so
      // Success is false and CheckNotNeeded is false.
      try
      {
        MPStatusCheckResult responseObj = new MPStatusCheckResult();
        // When the quote does not qualify, no request is made and CheckNotNeeded alone makes
        // Success true.
        if (ShouldCheckCalnoVioForStatusUpdates(Quote, AppObject))
        {
          responseObj = GetCalnoVioStatusUpdatesForQuote(Quote.QuotationID, AppObject);
          // Line items are only compared when login, the MD API call and at least one returned
          // line item all succeeded.
          if (responseObj.Success)
          {
            foreach (clsLineItemMaster lim in (ArrayList)Quote.LineItemMasters)
            {
              foreach (clsLineItem li in lim.LineItems)
              {
                // Local line items with no CalnoVio match are skipped and never counted as out
                // of sync.
                MPLineItemInfo querriedLineItem = responseObj.LineItemInfos.Find(x => x.LineItemID == li.LineItemID);
                if (querriedLineItem != null)
                {
                  bool dataOutOfSyncForCurrentLine = CheckMPLineItemInfoForLineItem(li, querriedLineItem, UpdateLineItemInfo);
                  // Entries take the form "master number-line number", for example "3-2".
                  if (dataOutOfSyncForCurrentLine)
                    responseObj.OutOfSyncLines.Add($"{lim.Number}-{li.Number}");
                  // One out-of-sync line is enough to mark the whole result out of sync.
                  responseObj.DataOutOfSync = responseObj.DataOutOfSync || dataOutOfSyncForCurrentLine;
                }
              }
            }
          }
        }
        else
        {
          responseObj.CheckNotNeeded = true;
        }
        return responseObj;
      }
      catch (Exception ex)
      {
        WriteErrorToLog(ex);
        return new MPStatusCheckResult();
      }
    }

    /// <summary>
    /// Returns a response representing the status of the lineitemmaster and whether the local data is out of sync with the CalnoVio data.
    /// If UpdateLineItemInfo is true, a sync posting will be done to ensure that the local data and CalnoVio data is in sync.
    /// </summary>
    /// <param name="Quote">The quote that contains the relevant lineitemmaster. This is used to determine if we should get status updates for separations.</param>
    /// <param name="LIM">The line item master that may contain the relevant line items.</param>
    /// <param name="AppObject">The app object that contains the user and the app config. Used to access the endpoints for CalnoVio Manager.</param>
    /// <param name="UpdateLineItemInfo">Whether or not to do a sync posting to make sure the local data matches the CalnoVio data.</param>
    public static MPStatusCheckResult UpdateCalnoVioStatusInformationForLineItemMaster(clsQuotation Quote, clsLineItemMaster LIM, clsApplicationObject AppObject, bool UpdateLineItemInfo)
    {
      try
      {
        MPStatusCheckResult responseObj = new MPStatusCheckResult();
        List<MPLineItemInfo> allLineItemInfos = new List<MPLineItemInfo>();
        List<string> allOutOfSyncLines = new List<string>();
        bool anyDataOutOfSync = false;
        MPStatusCheckResult failedResult = null;
        // Each saved line is queried on its own, which means one login and one request per line.
        if (ShouldCheckCalnoVioForStatusUpdates(Quote, AppObject))
        {
          foreach (clsLineItem li in LIM.LineItems)
          {
            // A LastModified of DateTime.MinValue marks a line that has never been saved.
            if (li.LastModified != DateTime.MinValue)
            {
              // responseObj is replaced for every line, so LineItemInfos, OutOfSyncLines and
              // DataOutOfSync are gathered across all lines, and the first failed result is kept.
              responseObj = GetCalnoVioStatusUpdatesForLineItem(li.LineItemID, AppObject);
              if (responseObj.Success)
              {
                // Index 0 exists here because Success requires LineItemsExist, and that is set
                // only after one info is added.
                bool dataOutOfSyncForCurrentLine = CheckMPLineItemInfoForLineItem(li, responseObj.LineItemInfos[0], UpdateLineItemInfo);
                if (dataOutOfSyncForCurrentLine)
                  allOutOfSyncLines.Add($"{LIM.Number}-{li.Number}");
                anyDataOutOfSync = anyDataOutOfSync || dataOutOfSyncForCurrentLine;
                allLineItemInfos.AddRange(responseObj.LineItemInfos);
              }
              else if (failedResult == null)
              {
                failedResult = responseObj;
              }
            }
            else
            {
              //line is newly created/added manually without being saved - don't bother checking master point for this line or adding it to out of sync list
              responseObj = new MPStatusCheckResult()
              {
                DataOutOfSync = false,
                CanAccessMpAuth = true,
                CanAccessMpMdi = true,
                LineItemsExist = true
              };
            }
          }
        }
        else
        {
          responseObj.CheckNotNeeded = true;
        }
        if (failedResult != null)
          responseObj = failedResult;
        responseObj.OutOfSyncLines = allOutOfSyncLines;
        responseObj.DataOutOfSync = anyDataOutOfSync;
        // The per-line result holds just one line's infos, so the list gathered from all lines
        // replaces it.
        responseObj.LineItemInfos = allLineItemInfos;
        return responseObj;
      }
      catch (Exception ex)
      {
        WriteErrorToLog(ex);
        return new MPStatusCheckResult();
      }
    }

    /// <summary>
    /// Queries master point for all line item master production status and manufacturing status for a quote.
    /// </summary>
    /// <param name="QuoteID">The ID of the quote that contains the line item masters we want to checkf or updates</param>
    /// <param name="AppObject">The app object so we can get the app config which has the url for making the query and the user so we can log in</param>
    public static MPStatusCheckResult GetCalnoVioStatusUpdatesForQuote(Guid QuoteID, clsApplicationObject AppObject)
    {
      try
      {
        MPStatusCheckResult responseObj = new MPStatusCheckResult();
        List<MPLineItemInfo> lineItemInfos = new List<MPLineItemInfo>();
        // LogInToMasterDataAPI throws on a failed login instead of returning null, so in practice
        // a login failure ends up in the catch.
        AuthenticationHeaderValue authHeaderValue = LogInToMasterDataAPI(AppObject);
        if (authHeaderValue == null)
        {
          responseObj.CanAccessMpAuth = false;
          return responseObj;
        }
        else
        {
          responseObj.CanAccessMpAuth = true;
        }
        //logging in succeeded - create a client and set bearer token header
        using (HttpClient mdHttpClient = CreateHttpClient(AppObject.AppConfig.CalnoVioMdApiPath))
        {
          mdHttpClient.DefaultRequestHeaders.Authorization = authHeaderValue;
          int page = 0;
          bool keepGoing = true;
          while (keepGoing)
          {
            //get all line items
            string endpoint = String.Format(QUOTE_ENDPOINT, QuoteID, page);
            var getLineItemMPInfoTask = mdHttpClient.GetAsync(endpoint);
            getLineItemMPInfoTask.Wait();
            // A failure on any page sets CanAccessMpMdi to false and Success to false, even if
            // earlier pages have already been added.
            if (getLineItemMPInfoTask.Result.IsSuccessStatusCode)
            {
              responseObj.CanAccessMpMdi = true;
              var getLineItemMPInfoContentTask = getLineItemMPInfoTask.Result.Content.ReadAsStringAsync();
              getLineItemMPInfoContentTask.Wait();
              // An empty JSON array is how the end of paging is detected.
              List<MPLineItemInfo> lineItemInfoObjCandidate = JsonConvert.DeserializeObject<List<MPLineItemInfo>>(getLineItemMPInfoContentTask.Result);
              if (lineItemInfoObjCandidate.Count > 0)
              {
                lineItemInfos.AddRange(lineItemInfoObjCandidate);
                responseObj.LineItemInfos.AddRange(lineItemInfoObjCandidate);
                responseObj.LineItemsExist = true;
                // The page only advances after a non-empty page, so a quote with no line items
                // leaves LineItemsExist false.
                page++;
              }
              else
              {
                //no more line items - stop querrying master point
                keepGoing = false;
              }
            }
            else
            {
              responseObj.CanAccessMpMdi = false;
              keepGoing = false;
            }
          }
        }
        return responseObj;
      }
      catch (Exception ex)
      {
        WriteErrorToLog(ex);
        return new MPStatusCheckResult();
      }
    }


    /// <summary>
    /// Queries master point for the production status and manufacturing status of a line item.
    /// </summary>
    /// <param name="LineItemID">The ID of the line item for which we want to get status information</param>
    /// <param name="AppObject">The app object so we can get the app config which has the url for making the query and the user so we can log in</param>
    public static MPStatusCheckResult GetCalnoVioStatusUpdatesForLineItem(Guid LineItemID, clsApplicationObject AppObject)
    {
      try
      {
        MPStatusCheckResult responseObj = new MPStatusCheckResult();
        MPLineItemInfo lineItemInfo = null;
        AuthenticationHeaderValue authHeaderValue = LogInToMasterDataAPI(AppObject);
        if (authHeaderValue != null)
        {
          responseObj.CanAccessMpAuth = true;
        }
        //logging in succeeded - create a client and set bearer token header
        using (HttpClient mdHttpClient = CreateHttpClient(AppObject.AppConfig.CalnoVioMdApiPath))
        {
          // If no token was obtained, the header is cleared and the request is sent without
          // authorization.
          mdHttpClient.DefaultRequestHeaders.Authorization = authHeaderValue;
          string endpoint = String.Format(LINE_ITEM_ENDPOINT, LineItemID);
          var getLineItemMPInfoTask = mdHttpClient.GetAsync(endpoint);
          getLineItemMPInfoTask.Wait();
          if (getLineItemMPInfoTask.Result.IsSuccessStatusCode)
          {
            responseObj.CanAccessMpMdi = true;
            var getLineItemMPInfoContentTask = getLineItemMPInfoTask.Result.Content.ReadAsStringAsync();
            getLineItemMPInfoContentTask.Wait();
            lineItemInfo = JsonConvert.DeserializeObject<MPLineItemInfo>(getLineItemMPInfoContentTask.Result);
            // A body that deserializes to null, such as "null", leaves LineItemsExist false, so
            // Success stays false.
            if (lineItemInfo != null)
            {
              responseObj.LineItemsExist = true;
              responseObj.LineItemInfos.Add(lineItemInfo);
            }
          }
          else
          {
            //if we cant get the line item, the query must be bad. Or, there's an auth issue
            responseObj.CanAccessMpMdi = false;
          }
        }
        return responseObj;
      }
      catch (Exception ex)
      {
        WriteErrorToLog(ex);
        return new MPStatusCheckResult();
      }
    }

    /// <summary>
    /// Returns true when either status differs. Local values are overwritten only when UpdateLIData
    /// is true, and any change also clears IsLocked.
    /// </summary>
    private static bool CheckMPLineItemInfoForLineItem(clsLineItem LineItem, MPLineItemInfo LineItemInfo, bool UpdateLIData)
    {
      bool outOfSynch = false;
      if (LineItem.ManufacturingStatus != LineItemInfo.ManufacturingStatus)
      {
        if (UpdateLIData)
        {
          LineItem.ManufacturingStatus = LineItemInfo.ManufacturingStatus;
          LineItem.IsLocked = false;
        }
        outOfSynch = true;
      }
      // The production status is stored locally as an enum and remotely as an int, so the two are
      // compared as ints.
      if ((int)LineItem.productionStatus != LineItemInfo.ProductionStatus)
      {
        if (UpdateLIData)
        {
          LineItem.productionStatus = (ProductionStatus)LineItemInfo.ProductionStatus;
          LineItem.IsLocked = false;
        }
        outOfSynch = true;
      }
      return outOfSynch;
    }

    public class MPLineItemInfo
    {
      public Guid LineItemID { get; set; }
      public string IntegrationID { get; set; }
      public int LineItemOrder { get; set; }
      public decimal ListPrice { get; set; }
      public double Quantity { get; set; }
      public int LineNumber { get; set; }
      public int ManufacturingStatus { get; set; }
      public int ProductionStatus { get; set; }
    }

    /// <summary>
    /// This function gets a token from the MD API service and returns an AuthenticationHeaderValue Object to use in future MD API calls.
    /// </summary>
    /// <param name="AppObject">The ApplicationObject that contains the user and the app config.</param>
    private static AuthenticationHeaderValue LogInToMasterDataAPI(clsApplicationObject AppObject)
    {
      // Uses the OAuth password grant against the auth API base path. The returned token_type
      // becomes the header scheme, for example "Bearer".
      AuthenticationHeaderValue authHeaderVal;
      FormUrlEncodedContent formContent;
      HttpResponseMessage loginResponse;
      using (HttpClient mdHttpClient = CreateHttpClient(AppObject.AppConfig.CalnoVioAuthApiPath))
      {
        formContent = new FormUrlEncodedContent(new[]
        {
          new KeyValuePair<string, string>( "grant_type", "password"),
          new KeyValuePair<string, string>("username", AppObject.User.UserName),
          new KeyValuePair<string, string>("password", AppObject.User.Password),
        });
        var loginTask = mdHttpClient.PostAsync("fenmero/token", formContent);
        loginTask.Wait();
        loginResponse = loginTask.Result;

        if (loginResponse.IsSuccessStatusCode)
        {
          var tokenTask = loginResponse.Content.ReadAsStringAsync();
          tokenTask.Wait();
          string resultString = tokenTask.Result;
          var tokenDef = new
          {
            access_token = "",
            token_type = ""
          };
          var tokenResult = JsonConvert.DeserializeAnonymousType(resultString, tokenDef);

          string authToken = tokenResult.access_token;
          authHeaderVal = new AuthenticationHeaderValue(tokenResult.token_type, authToken);
        }
        else
        {
          var errorTask = loginResponse.Content.ReadAsStringAsync();
          errorTask.Wait();
          // A non-success response throws with the server's response body attached.
          throw new Exception("Error logging in: " + errorTask.Result);
        }
      }
      return authHeaderVal;
    }

    /// <summary>
    /// Every client asks for JSON responses. Relative endpoints are resolved against baseAddress,
    /// which must be an absolute URI or the constructor throws.
    /// </summary>
    private static HttpClient CreateHttpClient(string baseAddress)
    {
      HttpClient tempClient = new HttpClient()
      {
        BaseAddress = new Uri(baseAddress),
        DefaultRequestHeaders = {
          Accept = { new MediaTypeWithQualityHeaderValue("application/json") }
        }
      };

      return tempClient;
    }

    private static bool ShouldCheckCalnoVioForStatusUpdates(clsQuotation Quote, clsApplicationObject AppObject)
    {
      // Only reordered quotes are checked, and only for users holding the ReOrderQuote right, in
      // CalnoVio separation mode, with both API paths configured.
      return (Quote != null
             && Quote.Status == QuoteStatus.Reordered
             && AppObject.User.ValidateSecurity("ReOrderQuote")
             && AppObject.AppConfig.SeparationMode == SeparationMode.CalnoVio
             && !string.IsNullOrEmpty(AppObject.AppConfig.CalnoVioAuthApiPath)
             && !string.IsNullOrEmpty(AppObject.AppConfig.CalnoVioMdApiPath));
    }

    private static void WriteErrorToLog(Exception ex)
    {
        // Errors are appended to SeparationsErrors.log in the current working directory.
        LogUtility lutil = new LogUtility(Directory.GetCurrentDirectory(), "SeparationsErrors.log", false, 14);
        lutil.PostMessage(ex);
    }

    /// <summary>
    /// Class to hold information pertaining to the status of the separations part of the program by checking out
    /// the status of CalnoVio.
    /// </summary>
    public class MPStatusCheckResult
    {
      public MPStatusCheckResult()
      {
        LineItemInfos = new List<MPLineItemInfo>();
        OutOfSyncLines = new List<string>();
      }

      /// <summary>
      /// Whether or not we could access the authentication server with the creds the user supplied.
      /// </summary>
      public bool CanAccessMpAuth;

      /// <summary>
      /// Whether or not we could access CalnoVio Manager.
      /// </summary>
      public bool CanAccessMpMdi;

      /// <summary>
      /// Whether or not we were able to find the line items we were searching for.
      /// </summary>
      public bool LineItemsExist;

      /// <summary>
      /// Whether or not the local data is out of sync with the CalnoVio data.
      /// </summary>
      public bool DataOutOfSync;

      /// <summary>
      /// Whether or not we didnt need to check because this quote is not eligible for production status of statuses pulled in
      /// </summary>
      public bool CheckNotNeeded;

      /// <summary>
      /// Line items that were found.
      /// </summary>
      public List<MPLineItemInfo> LineItemInfos;

      /// <summary>
      /// Line items that were out of synch as line-number qualified IDs.
      /// </summary>
      public List<String> OutOfSyncLines;

      public bool Success
      {
        get
        {
          // A skipped check counts as success. Otherwise auth, MD API access and found line items
          // are all required.
          return CheckNotNeeded || (CanAccessMpAuth && CanAccessMpMdi && LineItemsExist);
        }
      }
    }
  }
}
