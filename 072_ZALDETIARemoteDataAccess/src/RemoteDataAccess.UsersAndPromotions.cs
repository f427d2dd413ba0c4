namespace ZALDETIA.RemoteDataAccess
{
  using System;
  using System.Collections;
  using System.Collections.Generic;
  using System.Web.Services;
  using System.Xml;
  using ZALDETIA.CommonLibrary;
  using ZALDETIA.IDataAccess;
  using WeltaRia.WebCommon;
  using WeltaRia.WebCommon.Encryption;
  using ZALDETIA.RemoteDataAccess.sParadigmPlus;
  using ZALDETIA.RemoteDataAccess.sQuote;
  using ZALDETIA.User;
  using ReturnCodes = WeltaRia.WebCommon.ReturnCodes;

  /// <summary>
  /// Implementation of the remote data access interface
  /// </summary>
  public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
  {
    #region Discounts

    /// <summary>
    /// Load all user discount bucket information
    /// </summary>
    /// <param name="ClientDiscounts">Client level discount data</param>
    /// <param name="AddrDiscounts">Client shipping address level discount data</param>
    /// <param name="Buckets">Discount buckets</param>
    /// <param name="UserID">User ID to retrieve this info for</param>
    /// <param name="Password">pass it in for old web services</param>
    /// <param name="ClientID">Client ID to retrieve shipping address data for</param>
    /// <param name="vendor">Vendor Id to retrieve the discounts for.</param>
    /// <returns>valid object pointer</returns>
    private ReturnCodes FillUserDiscounts(
        ref UserDiscountsList ClientDiscounts,
        ref ClientShipAddrDiscountsList AddrDiscounts, ref DiscountBucketList Buckets,
        Guid UserID, string Password, Guid ClientID, PKVendor vendor)
    {
      XmlNode objNode;
      string sReturn = "";
      ReturnCodes eRet;
      // Get the instance
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eRet))
      {
        // A null vendor maps to ID 0, so every vendor-filtered call below receives 0 rather than
        // failing; the int? is always non-null here, so the (int) casts cannot throw.
        int? vendorID = vendor == null ? 0 : vendor.ID;

        // NOTE: This code is being kept in for backward compatability for the new client on an old environment.  Once the
        // backward compatability is added to web services, then this code will be removed.
        // The version associated to this web service change is 7.  This is because the version bumped fromm 6 to 7 in a mid-stream
        // release.  During the PKTest 3.0 SP1 release cycle, we created a pkdsfix072108 branch that would have the web services version at 6 and the 
        // new web service API GetLastProductsDataModifiedVersion2 would have been created and a fixed web services would v 6.  However
        // the master continued on as if version 6 was never used and bumped the version to 7 without adding the new API to the release
        // branch.  So, the master code is always 1 version behind the actual release.
        if (currentWebServiceVersion < 8)
        {
          //Access the remote object to load the user discount information(the old way that does not load by vendor)
          eRet = oSecureServices.GetUserDiscounts2(ref sReturn, UserID, Password, ClientID, (int)vendorID);
        }
        else
        {
          // New implementation of the discount services, all instance logic and decompression
          // on Database Service side of things
          var input = new GetDiscountsInputParams(ClientID, (int)vendorID);
          string serializedOutput;
          eRet = oSecureServices.GetUserDiscountsVersioned(input.GetSerialization(), out serializedOutput);
          // Only the versioned path retries here because only it depends on the session; the retry
          // re-serializes the same input, and a second InvalidSessionID is returned to the
          // caller as is.
          if (eRet == ReturnCodes.InvalidSessionID)
          {
            eRet = this.LoginUser();
            // hit the WS with the user session
            if (eRet == ReturnCodes.Success)
            {
              eRet = oSecureServices.GetUserDiscountsVersioned(input.GetSerialization(), out serializedOutput);
            }
          }
          if (eRet == ReturnCodes.Success)
          {
            var output = new GetDiscountsOutput(serializedOutput);
            sReturn = output.DiscountsXML;
          }
        }

        // Both branches leave compressed XML in sReturn on success, so decompression and parsing
        // are shared; any other return code skips parsing and leaves the ref lists untouched.
        if (eRet == ReturnCodes.Success)
        {
          // Decompress and convert the return data to XML
          sReturn = this.DecompressData(sReturn);
          XmlDocument XMLDoc = new XmlDocument();
          XMLDoc.LoadXml(sReturn);
          objNode = XMLDoc.DocumentElement;

          // Load the client user discount level information
          if (ClientDiscounts == null)
          {
            ClientDiscounts = new UserDiscountsList();
          }
          // SelectSingleNode returns null when the element is missing; each LoadSerialization then
          // receives null, and what happens depends on that list's implementation.
          ClientDiscounts.LoadSerialization(objNode.SelectSingleNode("ClientDiscounts"));

          // Load the client shipping address discount level information
          if (AddrDiscounts == null)
          {
            AddrDiscounts = new ClientShipAddrDiscountsList();
          }
          AddrDiscounts.LoadSerialization(objNode.SelectSingleNode("ClientShipAddrDiscounts"));

          // Load the discount bucket information
          if (Buckets == null)
          {
            Buckets = new DiscountBucketList();
          }
          Buckets.LoadSerialization(objNode.SelectSingleNode("DiscountBuckets"));
        }
      }
      return eRet;
    }

    #endregion
    #region User

    /// <summary>
    /// Used to retrieve user information from the database associated to the user session
    /// </summary>
    /// <param name="clsUser">Instanciated clsUser object.</param>
    /// <returns>Return codes from the services</returns>
    public ReturnCodes GetUser(ref clsUser clsUser)
    {
      // A session that expired between calls is renewed once by logging in again, then the request
      // is repeated; any other failure, or a failed login, is returned directly.
      ReturnCodes eReturn = this.GetUserP(ref clsUser);

      // If our user's session is invalid then try and log in.
      if (eReturn == ReturnCodes.InvalidSessionID)
      {
        // Attempt to Logon the user
        eReturn = this.LoginUser();

        // If we logged in OK then retrieve the user
        if (eReturn == ReturnCodes.Success)
        {
          // Retrieve the user again
          eReturn = this.GetUserP(ref clsUser);
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Obtains the user data from the server
    /// </summary>
    /// <param name="clsUser"></param>
    /// <returns></returns>
    private ReturnCodes GetUserP(ref clsUser clsUser)
    {
      // UserData is built here but only GetUserOld sends it; the versioned path sends UserID and
      // Manufacturer through UserSimpleInputParams instead.
      sQuote.UserData UserData = new sQuote.UserData();
      UserData.UserID = clsUser.UserID;

      ReturnCodes eReturn;
      QuoteService oQuoteService;
      if (this.GetQuoteService(out oQuoteService, out int? currentWebServiceVersion, out eReturn))          //Get Instance of the Quote Service.
      {
        // Services below version 9 lack GetUserVersioned, so the old call is used; GetUserOld
        // fetches the quote service again itself, and any session retry is still handled by
        // GetUser.
        if (currentWebServiceVersion < 9)
        {
          return this.GetUserOld(ref clsUser);
        }
        else
        {
          string serializedOutput;
          var simpleUserInputParams = new UserSimpleInputParams(clsUser.UserID, clsUser.Manufacturer);
          eReturn = oQuoteService.GetUserVersioned(simpleUserInputParams.GetSerialization(), out serializedOutput);
          // An empty or null serialized output with a Success code is treated as success with
          // nothing copied, so clsUser keeps its previous values.
          if (eReturn == ReturnCodes.Success && !string.IsNullOrEmpty(serializedOutput))
          {
            GetUserOutput output = new GetUserOutput();
            System.Text.Encoding outputEncoding;
            // Services before version 14 serialize the user output in code page 1252 and later
            // ones in UTF-8; decoding with the wrong encoding corrupts any non-ASCII text, so this
            // threshold must track the service version exactly.
            if (currentWebServiceVersion < 14)
            {
              outputEncoding = Data.CODE_PAGE_1252;
            }
            else
            {
              outputEncoding = System.Text.Encoding.UTF8;
            }

            // The output is decrypted with the current session's key, so this must run after a
            // successful login; a key from a previous session cannot read it.
            output.LoadSerialization(serializedOutput, this.oUser.SessionCookie.EncryptionKey, outputEncoding);
            clsUser.QuoteHeaderConfigXML = output.QuoteHeaderConfigXML;
            clsUser.SecurityXML = output.SecurityXML;
            // Set the last update date back 1 year for anything included in the user data, so that get/set UserLastUpdate will bring us one year back to today, which is needed for getclientslist
            // Other things in the UserData table modified after the users last update should get copied as well.
            clsUser.LastUpdate = output.LastUpdate.AddYears(-1);
            clsUser.UserID = output.UserID;
            // Intentionally not setting the clsUser.Password, because that is now a SaltedHashKey and may no longer be valid.
            // See comment in clsUser.Password for more details.
            clsUser.Manufacturer = output.Manufacturer;
            clsUser.GroupID = output.GroupID;
            // Intentionally not setting the clsUser.UserName, because that is now a HashkedKey and may no longer be valid.
            // See comment in clsUser.UserName for more details.
            clsUser.SyncProperties.HashedUserName = output.HashedUserName;
            clsUser.SyncProperties.Salt = output.Salt;
            clsUser.MinMarkupPct = output.MinMarkupPct;
            clsUser.MaxMarkupPct = output.MaxMarkupPct;
            clsUser.MinMarkupAmt = output.MinMarkupAmt;
            clsUser.MaxMarkupAmt = output.MaxMarkupAmt;
          }
        }

      }

      return eReturn;
    }

    /// <summary>
    /// Old interface for loading the user
    /// </summary>
    /// <param name="clsUser"></param>
    /// <returns></returns>
    public ReturnCodes GetUserOld(ref clsUser clsUser)
    {
      ReturnCodes eReturn;
      sQuote.UserData UserData = new sQuote.UserData();
      UserData.UserID = clsUser.UserID;

      QuoteService oQuoteService;
      if (this.GetQuoteService(out oQuoteService, out int? currentWebServiceVersion, out eReturn))          //Get Instance of the Quote Service.
      {
        // The old service returns the plain UserName and Password, so they are copied here, unlike
        // the versioned path which stores only the hashed name and salt.
        eReturn = oQuoteService.GetUser(ref UserData);
        if (eReturn == ReturnCodes.Success)
        {
          clsUser.QuoteHeaderConfigXML = UserData.QuoteHeaderConfigXML;
          clsUser.SecurityXML = UserData.SecurityXML;
          clsUser.LastUpdate = UserData.LastUpdate;
          clsUser.UserID = UserData.UserID;
          clsUser.Password = UserData.Password;
          clsUser.Manufacturer = UserData.Manufacturer;
          clsUser.GroupID = UserData.GroupID;
          clsUser.UserName = UserData.UserName;
          clsUser.MinMarkupPct = UserData.MinMarkupPct;
          clsUser.MaxMarkupPct = UserData.MaxMarkupPct;
          clsUser.MinMarkupAmt = UserData.MinMarkupAmt;
          clsUser.MaxMarkupAmt = UserData.MaxMarkupAmt;
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Actual remoting calls for getting the user data
    /// </summary>
    /// <returns>Return codes from the services</returns>
    private ReturnCodes FillUser()
    {
      sParadigmPlus.UserData UserData = new sParadigmPlus.UserData();
      UserData.Password = this.oUser.Password;
      UserData.UserName = this.oUser.UserName;
      UserData.UserID = this.oUser.UserID;

      ReturnCodes eReturn;
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eReturn)) //Get Instance of the Secure Services.
      {
        // Version 8 is the split between FillUserData, which sends user name and password, and the
        // versioned call, which relies on the session and returns data encrypted with its key.
        if (currentWebServiceVersion < 8)
        {
          eReturn = oSecureServices.FillUserData(ref UserData);
          if (eReturn == ReturnCodes.Success)
          {
            this.PopulateUserFromGeneratedUserData(UserData, oSecureServices);
          }
        }
        else
        {
          var inputParams = new FillUserInputParam();
          var output = new FillUserOutput();
          string serializedOutput;
          eReturn = oSecureServices.FillUserDataVersioned(inputParams.GetSerialization(), out serializedOutput);
          if (eReturn == ReturnCodes.Success)
          {
            // Same encoding rule as GetUserP but the switch happens at version 12 for this call,
            // not 14; the two thresholds are independent and must not be merged.
            var outputEncoding = currentWebServiceVersion < 12 ? Data.CODE_PAGE_1252 : System.Text.Encoding.UTF8;
            output.LoadSerialization(serializedOutput, this.oUser.SessionCookie.EncryptionKey, outputEncoding);
            this.PopulateUserFromUserData(output.User, oSecureServices);
          }
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Populate the user from the Generated.UserData returned by old-style service call
    /// </summary>
    /// <param name="userData"></param>
    /// <param name="secureservices"></param>
    private void PopulateUserFromGeneratedUserData(sParadigmPlus.UserData userData, SecureServices secureservices)
    {
      this.oUser.QuoteHeaderConfigXML = userData.QuoteHeaderConfigXML;
      this.oUser.SecurityXML = userData.SecurityXML;
      this.oUser.LastUpdate = userData.LastUpdate;
      this.oUser.UserID = userData.UserID;
      this.oUser.Password = userData.Password;
      this.oUser.PasswordExpirationDate = userData.PasswordExpirationDate;
      this.oUser.Manufacturer = userData.Manufacturer;
      this.oUser.GroupID = userData.GroupID;
      this.oUser.Email = userData.Email;
      this.oUser.UserContext = (UserContexts)userData.UserContext;
      // LicenseIDs is cleared first so a reload replaces the licences rather than appending
      // duplicates; keys and values are parallel arrays and must have equal length or indexing
      // throws.
      this.oUser.LicenseIDs.Clear();
      // LicenseKeys is indexed without a null check here, unlike the versioned path, so the old
      // service must always return an array, possibly empty.
      for (int i = 0; i < userData.LicenseKeys.Length; i++)
      {
        this.oUser.LicenseIDs.Add(new CommonLibrary.NameValue.clsNameValue(userData.LicenseKeys[i], userData.LicenseValues[i]));
      }
      this.oUser.MinMarkupPct = userData.MinMarkupPct;
      this.oUser.MaxMarkupPct = userData.MaxMarkupPct;
      this.oUser.MinMarkupAmt = userData.MinMarkupAmt;
      this.oUser.MaxMarkupAmt = userData.MaxMarkupAmt;
      this.oUser.SalesRepID = userData.SalesRepID;
      this.oUser.IntegrationID = userData.IntegrationID;
      this.oUser.WindowStoreDefaultID = userData.WindowStoreDefaultID;
      this.oUser.BusinessSegmentDefaultID = userData.BusinessSegmentDefaultID;
      this.oUser.ClientDefaultID = userData.m_gClientDefaultID;
      this.oUser.TwoStepMarkupAmt = userData.TwoStepMarkupAmt;
      this.oUser.TwoStepMarkupPct = userData.TwoStepMarkupPct;
      this.oUser.MarkupDisplayType = (MarkupDisplayTypes)userData.MarkupDisplayType;
      this.oUser.CompanyAddress1 = userData.CompanyAddress1;
      this.oUser.CompanyAddress2 = userData.CompanyAddress2;
      this.oUser.CompanyAddress3 = userData.CompanyAddress3;
      this.oUser.CompanyCity = userData.CompanyCity;
      this.oUser.CompanyEmail = userData.CompanyEmail;
      this.oUser.CompanyFax = userData.CompanyFax;
      this.oUser.CompanyName = userData.CompanyName;
      this.oUser.CompanyPhone = userData.CompanyPhone;
      this.oUser.CompanyState = userData.CompanyState;
      this.oUser.CompanyZip = userData.CompanyZip;
      this.oUser.UserFullName = userData.UserFullName;
      this.oUser.UserFirstName = userData.UserFirstName;
      this.oUser.UserLastName = userData.UserLastName;
      this.oUser.UserAddress1 = userData.UserAddress1;
      this.oUser.UserAddress2 = userData.UserAddress2;
      this.oUser.UserCity = userData.UserCity;
      this.oUser.UserState = userData.UserState;
      this.oUser.UserZip = userData.UserZip;
      this.oUser.UserPhone = userData.UserPhone;
      this.oUser.UserFax = userData.UserFax;
      this.oUser.CellPhoneNumber = userData.CellPhoneNumber;
      this.oUser.ManufacturerRestrictedClients = userData.ManufacturerRestrictedClients;
      this.oUser.RemoteSQLServerID = userData.RemoteSQLServerID;
      // When the service sends null IDs the user keeps its previous SalesRepIDs and BrandIDs
      // rather than being cleared.
      if (userData.SalesRepIDs != null)
      {
        this.oUser.SalesRepIDs = new List<Guid>(userData.SalesRepIDs);
      }

      if (userData.BrandIDs != null)
      {
        this.oUser.BrandIDs = new List<int>(userData.BrandIDs);
      }
      string tempCacheOptions = string.Empty;
      // Cache options are a separate call; failure or an empty string leaves the existing
      // CacheOptions unchanged and does not affect the return code of FillUser.
      if (secureservices.GetUserCacheOptions(ref tempCacheOptions, this.oUser.UserID, this.oUser.MachineID) == WeltaRia.WebCommon.ReturnCodes.Success
        && tempCacheOptions != null && tempCacheOptions.Length != 0)
      {
        this.oUser.CacheOptions.LoadSerialization(tempCacheOptions);
      }
    }

    /// <summary>
    /// Populate the user from the outputted UserData object from the new WS
    /// </summary>
    /// <param name="userData"></param>
    /// <param name="secureservices"></param>
    private void PopulateUserFromUserData(WeltaRia.WebCommon.UserData userData, SecureServices secureservices)
    {
      this.oUser.QuoteHeaderConfigXML = userData.QuoteHeaderConfigXML;
      this.oUser.SecurityXML = userData.SecurityXML;
      this.oUser.LastUpdate = userData.LastUpdate;
      this.oUser.UserID = userData.UserID;
      // The new service provides only the salt, not the password, so oUser.Password is left as it
      // was.
      this.oUser.SyncProperties.Salt = userData.Salt;
      this.oUser.PasswordExpirationDate = userData.PasswordExpirationDate;
      this.oUser.Manufacturer = userData.Manufacturer;
      this.oUser.GroupID = userData.GroupID;
      this.oUser.Email = userData.Email;
      this.oUser.UserContext = (UserContexts)userData.UserContext;
      this.oUser.LicenseIDs.Clear();
      // The versioned output may return null or empty LicenseKeys; in that case the user ends with
      // no licences because the list was just cleared.
      if (userData.LicenseKeys != null && userData.LicenseKeys.Count > 0)
      {
        for (int i = 0; i < userData.LicenseKeys.Count; i++)
        {
          this.oUser.LicenseIDs.Add(new CommonLibrary.NameValue.clsNameValue(userData.LicenseKeys[i], userData.LicenseValues[i]));
        }
      }
      this.oUser.MinMarkupPct = userData.MinMarkupPct;
      this.oUser.MaxMarkupPct = userData.MaxMarkupPct;
      this.oUser.MinMarkupAmt = userData.MinMarkupAmt;
      this.oUser.MaxMarkupAmt = userData.MaxMarkupAmt;
      this.oUser.SalesRepID = userData.SalesRepID;
      this.oUser.IntegrationID = userData.IntegrationID;
      this.oUser.WindowStoreDefaultID = userData.WindowStoreDefaultID;
      this.oUser.BusinessSegmentDefaultID = userData.BusinessSegmentDefaultID;
      this.oUser.ClientDefaultID = userData.m_gClientDefaultID;
      this.oUser.TwoStepMarkupAmt = userData.TwoStepMarkupAmt;
      this.oUser.TwoStepMarkupPct = userData.TwoStepMarkupPct;
      this.oUser.MarkupDisplayType = (MarkupDisplayTypes)userData.MarkupDisplayType;
      this.oUser.PerformanceProfile = userData.PerformanceProfile;
      this.oUser.CompanyAddress1 = userData.CompanyAddress1;
      this.oUser.CompanyAddress2 = userData.CompanyAddress2;
      this.oUser.CompanyAddress3 = userData.CompanyAddress3;
      this.oUser.CompanyCity = userData.CompanyCity;
      this.oUser.CompanyEmail = userData.CompanyEmail;
      this.oUser.CompanyFax = userData.CompanyFax;
      this.oUser.CompanyName = userData.CompanyName;
      this.oUser.CompanyPhone = userData.CompanyPhone;
      this.oUser.CompanyState = userData.CompanyState;
      this.oUser.CompanyZip = userData.CompanyZip;
      this.oUser.UserFullName = userData.UserFullName;
      this.oUser.UserFirstName = userData.UserFirstName;
      this.oUser.UserLastName = userData.UserLastName;
      this.oUser.UserAddress1 = userData.UserAddress1;
      this.oUser.UserAddress2 = userData.UserAddress2;
      this.oUser.UserCity = userData.UserCity;
      this.oUser.UserState = userData.UserState;
      this.oUser.UserZip = userData.UserZip;
      this.oUser.UserPhone = userData.UserPhone;
      this.oUser.UserFax = userData.UserFax;
      this.oUser.CellPhoneNumber = userData.CellPhoneNumber;
      this.oUser.ManufacturerRestrictedClients = userData.ManufacturerRestrictedClients;
      this.oUser.RemoteSQLServerID = userData.RemoteSQLServerID;
      if (userData.SalesRepIDs != null)
      {
        this.oUser.SalesRepIDs = new List<Guid>(userData.SalesRepIDs);
      }

      if (userData.BrandIDs != null)
      {
        this.oUser.BrandIDs = new List<int>(userData.BrandIDs);
      }
      string tempCacheOptions = string.Empty;
      // Same cache option rule as the old path: only a successful, non-empty result is loaded.
      if (secureservices.GetUserCacheOptions(ref tempCacheOptions, this.oUser.UserID, this.oUser.MachineID) == WeltaRia.WebCommon.ReturnCodes.Success
        && tempCacheOptions != null && tempCacheOptions.Length != 0)
      {
        this.oUser.CacheOptions.LoadSerialization(tempCacheOptions);
      }
    }

    #endregion
    #region Misc

    /// <summary>
    /// Get the user's min/max markups
    /// </summary>
    /// <param name="UserID">User to load for</param>
    /// <param name="MinMarkupPct">Return for min pct</param>
    /// <param name="MaxMarkupPct">Return for max pct</param>
    /// <param name="MinMarkupAmt">Return for min amount</param>
    /// <param name="MaxMarkupAmt">Return for max amount</param>
    /// <returns>return status</returns>
    private ReturnCodes GetUserMinMaxMarkups(Guid UserID, ref float MinMarkupPct, ref float MaxMarkupPct, ref float MinMarkupAmt, ref float MaxMarkupAmt)
    {
      ReturnCodes eReturn;
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eReturn))
      {
        eReturn = oSecureServices.GetUserMinMaxMargins(UserID, ref MinMarkupPct, ref MaxMarkupPct, ref MinMarkupAmt, ref MaxMarkupAmt);
      }
      return eReturn;
    }

    /// <summary>
    /// Get the email address for the user
    /// </summary>
    /// <param name="UserID">user</param>
    /// <param name="Email">email to return</param>
    /// <returns>return status</returns>
    public ReturnCodes GetUserEmail(Guid UserID, ref string Email)
    {
      // Retrieve the user email
      ReturnCodes eReturn = this.GetUserEmailP(UserID, ref Email);

      // If our user's session is invalid then try and log in.
      if (eReturn == ReturnCodes.InvalidSessionID)
      {
        // Attempt to Logon the user
        eReturn = this.LoginUser();

        // If we logged in OK then retrieve the email
        if (eReturn == ReturnCodes.Success)
        {
          // Retrieve the user email again
          eReturn = this.GetUserEmailP(UserID, ref Email);
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Get the email address for the user
    /// </summary>
    /// <param name="UserID">user</param>
    /// <param name="Email">email to return</param>
    /// <returns>return status</returns>
    private ReturnCodes GetUserEmailP(Guid UserID, ref string Email)
    {
      ReturnCodes eReturn;
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eReturn))
      {
        eReturn = oSecureServices.GetUserEmail(UserID, ref Email);
      }
      return eReturn;
    }

    /// <summary>
    /// Get a user's first and last name
    /// </summary>
    /// <param name="UserID">user</param>
    /// <param name="UserName">Return for username</param>
    /// <returns>return status</returns>
    public ReturnCodes GetUserName(Guid UserID, ref string UserName)
    {
      // Get the username
      ReturnCodes eReturn = this.GetUserNameP(UserID, ref UserName);

      // If our user's session is invalid then try and log in.
      if (eReturn == ReturnCodes.InvalidSessionID)
      {
        // Attempt to Logon the user
        eReturn = this.LoginUser();

        // If we logged in OK then retrieve the username
        if (eReturn == ReturnCodes.Success)
        {
          // Retrieve the username again
          eReturn = this.GetUserNameP(UserID, ref UserName);
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Get a user's first and last name
    /// </summary>
    /// <param name="UserID">user</param>
    /// <param name="UserName">Return for username</param>
    /// <returns>return status</returns>
    private ReturnCodes GetUserNameP(Guid UserID, ref string UserName)
    {
      ReturnCodes eReturn;
      if (this.GetQuoteService(out QuoteService oQuoteService, out int? currentWebServiceVersion, out eReturn))
      {
        eReturn = oQuoteService.GetUserName(UserID, ref UserName);
      }
      return eReturn;
    }

    /// <summary>
    /// Get two step companies
    /// </summary>
    /// <param name="alTwoStep">ArrayList of TwoStepCompanyData to be filled</param>
    /// <param name="alClients">ArrayList or Client ID's to restrict the returned codes by</param>
    /// <returns>return status</returns>
    private ReturnCodes FillTwoStepCompany(ref WeltaRia.WebCommon.TwoStepCompanyDataList alTwoStep, ClientsList alClients)
    {
      string sReturn = "";
      // The output list is replaced before the call, so on any failure the caller receives an
      // empty list rather than stale data.
      alTwoStep = new TwoStepCompanyDataList();
      ReturnCodes eRet;
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eRet))
      {
        // Build our array of client ID's
        Guid[] oClientIDs = new Guid[alClients.Count];
        for (int nIndex = 0; nIndex < alClients.Count; nIndex++)
        {
          oClientIDs[nIndex] = alClients[nIndex].ClientID;
        }

        //Call the method
        eRet = oSecureServices.GetTwoStepCompaniesForClients(oClientIDs, ref sReturn);
        if (eRet == ReturnCodes.Success)
        {
          //Decompress and convert the return data to XML
          sReturn = this.DecompressData(sReturn);
          alTwoStep.LoadSerialization(sReturn);
        }
      }
      return eRet;
    }

    /// <summary>
    /// Get pay terms
    /// </summary>
    /// <param name="alPayTerms">ArrayList of PayTerms to be filled</param>
    /// <param name="alClients">ArrayList or Client ID's to restrict the returned codes by</param>
    /// <returns>return status</returns>
    public ReturnCodes FillPayTerms(ref ZALDETIA.CommonLibrary.PayTermsList alPayTerms, ClientsList alClients)
    {
      // Get the pay terms
      ReturnCodes eReturn = this.FillPayTermsP(ref alPayTerms, alClients);

      // If our user's session is invalid then try and log in.
      if (eReturn == ReturnCodes.InvalidSessionID)
      {
        // Attempt to Logon the user
        eReturn = this.LoginUser();

        // If we logged in OK then retrieve the pay terms
        if (eReturn == ReturnCodes.Success)
        {
          // Retrieve the pay terms
          eReturn = this.FillPayTermsP(ref alPayTerms, alClients);
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Get pay terms
    /// </summary>
    /// <param name="alPayTerms">ArrayList of PayTerms to be filled</param>
    /// <param name="alClients">ArrayList or Client ID's to restrict the returned codes by</param>
    /// <returns>return status</returns>
    private ReturnCodes FillPayTermsP(ref ZALDETIA.CommonLibrary.PayTermsList alPayTerms, ClientsList alClients)
    {
      string sReturn = "";
      // Like the two-step companies, a failed call leaves the caller with a new empty list, and
      // the retry in FillPayTerms builds another fresh one.
      alPayTerms = new PayTermsList();
      ReturnCodes eRet;
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eRet))
      {
        // Build our array of client ID's
        Guid[] oClientIDs = new Guid[alClients.Count];
        for (int nIndex = 0; nIndex < alClients.Count; nIndex++)
        {
          oClientIDs[nIndex] = alClients[nIndex].ClientID;
        }

        //Call the method
        eRet = oSecureServices.GetPayTerms(oClientIDs, ref sReturn);
        if (eRet == ReturnCodes.Success)
        {
          //Decompress and convert the return data to XML
          sReturn = this.DecompressData(sReturn);
          alPayTerms.LoadSerialization(sReturn);
        }
      }
      return eRet;
    }

    #endregion

    #region Corporate Promotions

    /// <summary>
    /// Get the corporate promotions
    /// </summary>
    /// <param name="oP">promo list to load with data</param>
    /// <param name="vendor">The vendor that the promotion must be assigned to.</param>
    /// <returns>return status</returns>
    public ReturnCodes FillPromotionsClass(ref ZALDETIA.CommonLibrary.PromotionList oP, PKVendor vendor)
    {
      // Get the promotions
      ReturnCodes eReturn = this.FillPromotionsClassP(ref oP, vendor);

      // If our user's session is invalid then try and log in.
      if (eReturn == ReturnCodes.InvalidSessionID)
      {
        // Attempt to Logon the user
        eReturn = this.LoginUser();

        // If we logged in OK then retrieve the promotions
        if (eReturn == ReturnCodes.Success)
        {
          // Retrieve the promotions
          eReturn = this.FillPromotionsClassP(ref oP, vendor);
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Get the corporate promotions
    /// </summary>
    /// <param name="oP">promo list to load with data</param>
    /// <param name="vendor">The vendor that the promotion must be assigned to.</param>
    /// <returns>return status</returns>
    private ReturnCodes FillPromotionsClassP(ref ZALDETIA.CommonLibrary.PromotionList oP, PKVendor vendor)
    {
      string sReturn = "";
      // Replacing the list here means a failed first attempt leaves no partial data behind before
      // the login retry.
      oP = new PromotionList();

      ReturnCodes eRet;
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eRet))
      {
        int? vendorID = vendor == null ? 0 : vendor.ID;

        //Call the method
        eRet = oSecureServices.GetPromotions2(ref sReturn, (int)vendorID);
        if (eRet == ReturnCodes.Success)
        {
          //Decompress and convert the return data to XML
          sReturn = this.DecompressData(sReturn);
          oP.LoadSerialization(sReturn);
        }
      }
      return eRet;
    }

    /// <summary>
    /// Get the corporate promotion discount settings
    /// </summary>
    /// <param name="oPD">list to load data into</param>
    /// <param name="vendor">The vendor that the promotion must be assigned to.</param>
    /// <returns>return status</returns>
    public ReturnCodes FillPromotionDiscountsClass(ref ZALDETIA.CommonLibrary.PromotionDiscountList oPD, PKVendor vendor)
    {
      // Get the promotion discounts
      ReturnCodes eReturn = this.FillPromotionDiscountsClassP(ref oPD, vendor);

      // If our user's session is invalid then try and log in.
      if (eReturn == ReturnCodes.InvalidSessionID)
      {
        // Attempt to Logon the user
        eReturn = this.LoginUser();

        // If we logged in OK then retrieve the promotions
        if (eReturn == ReturnCodes.Success)
        {
          // Retrieve the promotions
          eReturn = this.FillPromotionDiscountsClassP(ref oPD, vendor);
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Get the corporate promotion discount settings
    /// </summary>
    /// <param name="oPD">list to load data into</param>
    /// <param name="vendor">The vendor that the promotion must be assigned to.</param>
    /// <returns>return status</returns>
    private ReturnCodes FillPromotionDiscountsClassP(ref ZALDETIA.CommonLibrary.PromotionDiscountList oPD, PKVendor vendor)
    {
      string sReturn = "";
      oPD = new PromotionDiscountList();

      ReturnCodes eRet;
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eRet))
      {
        int? vendorID = vendor == null ? 0 : vendor.ID;

        //Call the method
        eRet = oSecureServices.GetPromotionDiscounts2(ref sReturn, (int)vendorID);
        if (eRet == ReturnCodes.Success)
        {
          //Decompress and convert the return data to XML
          sReturn = this.DecompressData(sReturn);
          oPD.LoadSerialization(sReturn);
        }
      }
      return eRet;
    }

    /// <summary>
    /// Get the corporate promotion wired to Clients
    /// </summary>
    /// <param name="oPC">list to load data into</param>
    /// <param name="oClients">Restrict the returned codes by the ones we want.</param>
    /// <param name="vendor">The vendor that the promotion must be assigned to.</param>
    /// <returns>return status</returns>
    public ReturnCodes FillPromotionsForClients(ref ZALDETIA.CommonLibrary.PromotionClientList oPC, ClientsList oClients, PKVendor vendor)
    {
      // Get the promotion for these clients
      ReturnCodes eReturn = this.FillPromotionsForClientsP(ref oPC, oClients, vendor);

      // If our user's session is invalid then try and log in.
      if (eReturn == ReturnCodes.InvalidSessionID)
      {
        // Attempt to Logon the user
        eReturn = this.LoginUser();

        // If we logged in OK then retrieve the promotion for these clients
        if (eReturn == ReturnCodes.Success)
        {
          // Retrieve the promotion for these clients
          eReturn = this.FillPromotionsForClientsP(ref oPC, oClients, vendor);
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Get the corporate promotion wired to Clients
    /// </summary>
    /// <param name="oPC">list to load data into</param>
    /// <param name="oClients">Restrict the returned codes by the ones we want.</param>
    /// <param name="vendor">The vendor that the promotion must be assigned to.</param>
    /// <returns>return status</returns>
    private ReturnCodes FillPromotionsForClientsP(ref ZALDETIA.CommonLibrary.PromotionClientList oPC, ClientsList oClients, PKVendor vendor)
    {
      string sReturn = "";
      oPC = new PromotionClientList();
      ReturnCodes eRet;
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eRet))
      {
        // Build our array of client ID's
        Guid[] oClientIDs = new Guid[oClients.Count];
        for (int nIndex = 0; nIndex < oClients.Count; nIndex++)
        {
          oClientIDs[nIndex] = oClients[nIndex].ClientID;
        }

        int? vendorID = vendor == null ? 0 : vendor.ID;

        //Call the method
        eRet = oSecureServices.GetPromotionsForClients2(oClientIDs, ref sReturn, (int)vendorID);
        if (eRet == ReturnCodes.Success)
        {
          //Decompress and convert the return data to XML
          sReturn = this.DecompressData(sReturn);
          oPC.LoadSerialization(sReturn);
        }
      }
      return eRet;
    }

    /// <summary>
    /// Get the corporate promotion Overrides for Clients
    /// </summary>
    /// <param name="oPCDO">list to load data into</param>
    /// <param name="oClients">Restrict the returned codes by the ones we want.</param>
    /// <param name="vendor">The vendor that the promotion must be assigned to.</param>
    /// <returns>return status</returns>
    public ReturnCodes FillPromotionDiscountOverridesForClients(ref ZALDETIA.CommonLibrary.PromotionClientDiscountOverrideList oPCDO, ClientsList oClients, PKVendor vendor)
    {
      // Get the promotion discount overrides for these clients
      ReturnCodes eReturn = this.FillPromotionDiscountOverridesForClientsP(ref oPCDO, oClients, vendor);

      // If our user's session is invalid then try and log in.
      if (eReturn == ReturnCodes.InvalidSessionID)
      {
        // Attempt to Logon the user
        eReturn = this.LoginUser();

        // If we logged in OK then retrieve the promotion discount overrides for these clients
        if (eReturn == ReturnCodes.Success)
        {
          // Retrieve the promotion discount overrides for these clients
          eReturn = this.FillPromotionDiscountOverridesForClientsP(ref oPCDO, oClients, vendor);
        }
      }

      return eReturn;
    }

    /// <summary>
    /// Get the corporate promotion Overrides for Clients
    /// </summary>
    /// <param name="oPCDO">list to load data into</param>
    /// <param name="oClients">Restrict the returned codes by the ones we want.</param>
    /// <param name="vendor">The vendor that the promotion must be assigned to.</param>
    /// <returns>return status</returns>
    private ReturnCodes FillPromotionDiscountOverridesForClientsP(ref ZALDETIA.CommonLibrary.PromotionClientDiscountOverrideList oPCDO, ClientsList oClients, PKVendor vendor)
    {
      string sReturn = "";
      oPCDO = new PromotionClientDiscountOverrideList();

      ReturnCodes eRet;
      if (this.GetSecureServices(out SecureServices oSecureServices, out int? currentWebServiceVersion, out eRet))
      {
        // Build our array of client ID's
        Guid[] oClientIDs = new Guid[oClients.Count];
        for (int nIndex = 0; nIndex < oClients.Count; nIndex++)
        {
          oClientIDs[nIndex] = oClients[nIndex].ClientID;
        }

        int? vendorID = vendor == null ? 0 : vendor.ID;

        //Call the method
        eRet = oSecureServices.GetPromotionsDiscountOverridesForClients2(oClientIDs, ref sReturn, (int)vendorID);
        if (eRet == ReturnCodes.Success)
        {
          //Decompress and convert the return data to XML
          sReturn = this.DecompressData(sReturn);
          oPCDO.LoadSerialization(sReturn);
        }
      }
      return eRet;
    }

    #endregion
    #region Client Installers

    /// <summary>
    /// Fills the installers by client
    /// </summary>
    /// <param name="alClients">array list of clients to get installers for</param>
    /// <param name="alClientInstallers">list to load up</param>
    /// <returns>return status</returns>
    public ReturnCodes FillClientInstallers(ClientsList alClients, ref ClientInstallersList alClientInstallers)
    {
      // Get the client installers
      ReturnCodes eReturn = this.FillClientInstallersP(alClients, ref alClientInstallers);

      // If our user's session is invalid then try and log in.
      if (eReturn == ReturnCodes.InvalidSessionID)
      {
        // Attempt to Logon the user
        eReturn = this.LoginUser();

        // If we logged in OK then retrieve the client installers
        if (eReturn == ReturnCodes.Success)
        {
          // Retrieve the client installers
          eReturn = this.FillClientInstallersP(alClients, ref alClientInstallers);
        }
      }

      return eReturn;
    }
    #endregion

  }
}
