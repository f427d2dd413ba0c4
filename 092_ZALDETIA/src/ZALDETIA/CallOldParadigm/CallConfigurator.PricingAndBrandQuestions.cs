/*
 * Runs configurator operations for the enclosing partial class: repricing a line item master,
 * warming caches, and looking up brand-specific questions, answers, series and product trees.
 * Every method resolves a ConfiguratorStruct through ObtainConfiguratorStruct, gets a configurator
 * instance, calls SetupConfigurator, makes one call on it, and releases it in a finally block.
 * UpdatePrice can run against either the application-domain interface (IConfigurator) or the
 * in-process IConfiguratorNoDomain. When it uses the application-domain interface, it moves its
 * data across as a serialized string. CreatePKCache stores the loaded cache in the shared
 * clsApplicationObject.ConfiguratorPKCaches. All the brand lookup methods throw if the struct
 * calls for the application-domain interface, and they return an empty or null default when no
 * configurator is retrieved.
 */
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using CallParadigmResources;
using System;
using System.Threading;

namespace ZALDETIA.CallOldParadigm
{
  public partial class CallConfigurator
  {
    /// <summary>
    /// Reprices oIM through a configurator and returns true only when ValidData passes and
    /// UpdateLineItemMasterForCopy reports success. Because oIM is passed by ref, the caller
    /// receives the line item master object read back from the configurator, which may be a
    /// different instance. ErrorMessage is only written on failure.
    /// </summary>
    public bool UpdatePrice(ref clsLineItemMaster oIM, bool KeepPrices, bool KeepCustomerPrices, bool UseLastestPK, ref string ErrorMessage, bool forCopy)
    {
      // Stays false if validation fails or the configurator reports failure, and it is also fed
      // into AfterUpdateLineItemMaster as part of the success argument.
      bool flag = false;
      // Validation gates everything: when it fails, no configurator is created, ErrorMessage gets
      // the missing-unit-config text, and false is returned.
      if (ValidData(oIM, AssessmentModes.No))
      {
        // Picks the version data. With UseLastestPK the current oCS is used as is; otherwise the
        // version the line item asks for is looked up, preferring oLDA when it exists and falling
        // back to oDA.
        ConfiguratorStruct configStruct;
        if (UseLastestPK)
          configStruct = this.oCS;
        else if (this.oLDA != null)
        {
          configStruct = this.oLDA.GetVersionInfo(oIM.GetConfiguratorVersionForUpdates());
        }
        else
        {
          configStruct = this.oDA.GetVersionInfo(oIM.GetConfiguratorVersionForUpdates());
        }
        // Refines the chosen struct using the same UseLastestPK flag and the line item's own
        // ConfiguratorClass, so a non-primary item gets its matching configurator.
        ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(configStruct, UseLastestPK, oIM.ConfiguratorClass);
        AppDomain domain;
        IConfigurator retVal;
        IConfiguratorNoDomain nodomainConfigurator;
        // Fills the out parameters for the application-domain configurator, the in-process one and
        // the AppDomain. The branch below uses retVal whenever it is non-null, otherwise
        // nodomainConfigurator. domain may be null.
        this.RetrieveConfigurator(configuratorStruct, out nodomainConfigurator, out retVal, out domain);
        // Captures oIM and the keep flags before the configurator changes anything; the snapshot
        // is only consumed after cleanup, by AfterUpdateLineItemMaster.
        PreEditLineItemMaster preEditLineItemMaster = new PreEditLineItemMaster(oIM, KeepPrices, KeepCustomerPrices);
        try
        {
          // Bundles the update inputs once for both branches. UseThreadedDialog is always true
          // here, and ForCopy passes the caller's flag through.
          CallConfiguratorCopyParams copyParams = new CallConfiguratorCopyParams()
          {
            LineItemMaster = oIM,
            KeepPrices = KeepPrices,
            KeepCustomerPrices = KeepCustomerPrices,
            UseThreadedDialog = true,
            ForCopy = forCopy
          };
          if (retVal != null)
          {
            // Application-domain path: the brand comes from the line item's update brand, and
            // domain != null tells setup whether a separate AppDomain was actually obtained.
            this.SetupConfigurator(retVal, configuratorStruct, this.GetQuoteClientID(), false, KeepPrices, KeepCustomerPrices, true, oIM.UnitConfigLastModified, oIM.GetBrandIDForUpdates(), oIM.IsDealerQuoteLine, domain != null, new int?(), oIM, false, false);
            // ItemID is saved because oIM is about to be replaced by an object rebuilt from the
            // serialization; it is written back onto the rebuilt object below.
            int itemId = oIM.ItemID;
            // The application-domain interface takes a string by ref rather than the params
            // object. The string is updated in place and then loaded into a fresh
            // CallConfiguratorCopyParams to recover the line item master.
            string serialization = copyParams.GetSerialization();
            // Asks the configurator to preserve existing line numbers during the copy-style
            // update; the in-process branch sets the same property.
            retVal.KeepLineNumbersOnCopy = true;
            flag = retVal.UpdateLineItemMasterForCopy(ref serialization);
            // Failure does not stop the reload below, so oIM is still replaced with whatever
            // serialization came back.
            if (!flag)
              ErrorMessage = retVal.ReturnCodeSupplement;
            copyParams = new CallConfiguratorCopyParams();
            copyParams.LoadSerialization(serialization);
            oIM = copyParams.LineItemMaster;
            oIM.ItemID = itemId;
            // Only for ConfiguratorType 8 (read from oCS, not from the refined struct), the first
            // line item's part number is checked and an error message is attached to that line.
            // This assumes LineItems holds at least one entry.
            if (this.oCS.ConfiguratorType == 8 && !retVal.ValidItemCode(((clsLineItem) oIM.LineItems[0]).PartNumber.ToString()))
              ((clsLineItem) oIM.LineItems[0]).LineItemControlErrorMessage = "This is an invalid catalog item.";
          }
          else
          {
            // In-process path: the same setup arguments as the other branch, except the domain
            // flag is always false.
            this.SetupConfigurator(nodomainConfigurator, configuratorStruct, this.GetQuoteClientID(), false, KeepPrices, KeepCustomerPrices, true, oIM.UnitConfigLastModified, oIM.GetBrandIDForUpdates(), oIM.IsDealerQuoteLine, false, new int?(), oIM, false, false);
            // Same ItemID preservation as the application-domain branch, since oIM is reassigned
            // from copyParams.LineItemMaster below.
            int itemId = oIM.ItemID;
            nodomainConfigurator.KeepLineNumbersOnCopy = true;
            // The in-process configurator receives the params object directly, so the result is
            // read from copyParams.LineItemMaster with no serialization round trip.
            flag = nodomainConfigurator.UpdateLineItemMasterForCopy(copyParams);
            if (!flag)
              ErrorMessage = nodomainConfigurator.ReturnCodeSupplement;
            oIM = copyParams.LineItemMaster;
            oIM.ItemID = itemId;
            // Same catalog-item check as the other branch, made through the in-process
            // configurator's ValidItemCode.
            if (this.oCS.ConfiguratorType == 8 && !nodomainConfigurator.ValidItemCode(((clsLineItem) oIM.LineItems[0]).PartNumber.ToString()))
              ((clsLineItem) oIM.LineItems[0]).LineItemControlErrorMessage = "This is an invalid catalog item.";
          }
          // Runs only if neither branch threw, and receives both references so it can act on
          // whichever configurator was used.
          this.UpdateStateAfterConfigurator(nodomainConfigurator, retVal, false);
        }
        finally
        {
          // Releases the configurator and any AppDomain whether or not the update threw.
          this.CleanupIfNeeded(nodomainConfigurator, retVal, domain);
        }
        // Runs after cleanup even when the update failed. The success argument combines oIM !=
        // null & flag with the non-short-circuit operator, so both operands are evaluated, and it
        // is false if either is false.
        this.AfterUpdateLineItemMaster(oIM, preEditLineItemMaster, oIM != null & flag, this.GetQuoteClientID(), KeepPrices, KeepCustomerPrices, false, true);
      }
      else
        ErrorMessage = Strings.FailedToAddLineItemCauseMissingUnitConfig;
      return flag;
    }

    /// <summary>
    /// Warms the non-PK cache data through an in-process configurator. When the struct requires the
    /// application-domain interface, no configurator is created and the method returns without
    /// doing anything.
    /// </summary>
    public void PreloadData()
    {
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      bool flag = this.UseAppDomainInterface(configuratorStruct);
      IConfiguratorNoDomain configurator = null;
      if (!flag)
        configurator = this.CreateConfigurator(configuratorStruct);
      try
      {
        if (configurator == null)
          return;
        // Setup uses a neutral context: empty client Guid, brand 0, DateTime.MinValue, all keep
        // flags false, and no line item master.
        this.SetupConfigurator(configurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, 0, false, true, new int?(), null);
        // Turns on performance data writing for this load only.
        configurator.AllowPerformanceDataToBeWritten = true;
        string performanceProfile = string.Empty;
        // With no current user, the profile stays an empty string.
        if (this.oUser != null)
          performanceProfile = this.oUser.PerformanceProfile;
        // An empty CancellationToken? is passed, so the initialization cannot be cancelled from
        // here.
        InitializationForNonPKCacheDataParms parms = new InitializationForNonPKCacheDataParms(performanceProfile, new CancellationToken?());
        configurator.RunForLoadInitializationForNonPKCacheData(parms);
      }
      finally
      {
        // Runs even on the early return, so Cleanup can be called with a null configurator.
        this.Cleanup(configurator);
      }
    }

    /// <summary>
    /// Loads the PK data cache in process, publishes it application-wide and runs first-load
    /// initialization with it. Returns true only when a non-null cache was obtained and stored. Any
    /// use of the application-domain interface throws immediately.
    /// </summary>
    public bool CreatePKCache()
    {
      bool flag1 = false;
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("The PK cache cannot be loaded using an application domain");
      IConfiguratorNoDomain nodomainConfigurator = this.CreateConfigurator(configuratorStruct);
      try
      {
        this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, 0, false, true, new int?(), null);
        // The cache is requested using a file path under the preferences directory, named
        // PKCacheMRU.dat.
        object pkDataCache = nodomainConfigurator.GetPKDataCache(ApplicationPrefs.ApplicationPrefs.PreferencesDirectory + "\\PKCacheMRU.dat");
        // The cache is published to the shared application object before first-load initialization
        // runs.
        flag1 = this.SetAppObjectPKCache(pkDataCache);
        // Called even when the cache is null and flag1 is false.
        nodomainConfigurator.RunFirstLoadInitialization(pkDataCache);
      }
      finally
      {
        // Disposes of the configurator even if loading or initialization throws; the published
        // cache stays in clsApplicationObject.
        this.Cleanup(nodomainConfigurator);
      }
      return flag1;
    }

    /// <summary>
    /// Replaces the application-wide cache list with a new list holding a single WindowAndDoor
    /// entry tied to oCS.Version. On a null cache, the existing shared list is left untouched and
    /// false is returned.
    /// </summary>
    private bool SetAppObjectPKCache(object WindowAndDoorCache)
    {
      bool flag = WindowAndDoorCache != null;
      if (WindowAndDoorCache != null)
      {
        ConfiguratorPKCacheList pkCacheList = new ConfiguratorPKCacheList();
        ConfiguratorPKCache configuratorPkCache = new ConfiguratorPKCache();
        configuratorPkCache.ConfiguratorType = ConfiguratorTypes.WindowAndDoor;
        configuratorPkCache.LimitedToVersion = this.oCS.Version;
        configuratorPkCache.PKDataCache = WindowAndDoorCache;
        pkCacheList.Add(ConfiguratorTypes.WindowAndDoor, configuratorPkCache);
        clsApplicationObject.ConfiguratorPKCaches = pkCacheList;
      }
      return flag;
    }

    /// <summary>
    /// Finds the question group that a window question belongs to for a brand. Returns null when no
    /// configurator is retrieved; it also returns whatever the configurator reports, which may
    /// itself be null.
    /// </summary>
    public Guid? GetQuestionGroupForWindowQuestion(Guid QuestionID, int BrandID)
    {
      Guid? nullable = new Guid?();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      // This RetrieveConfigurator overload returns only the in-process configurator and may return
      // null, in which case the default result is returned unchanged.
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          // The brand is the only real context passed to setup, matching the BrandID given to the
          // query. Every brand lookup below uses this same setup call.
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nullable = nodomainConfigurator.GetQuestionGroupForWindowQuestion(QuestionID, BrandID);
        }
      }
      finally
      {
        // Cleanup runs whether or not setup or the query threw, and also when the configurator is
        // null.
        this.Cleanup(nodomainConfigurator);
      }
      return nullable;
    }

    /// <summary>
    /// Lists window question groups for a brand. Returns an empty list, never null from this
    /// method's own code, when no configurator is available.
    /// </summary>
    public NameGuidValueList GetWindowQuestionGroupsForBrand(int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetWindowQuestionGroupsForBrand(BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Lists window questions in the given group for a brand; GroupID is passed to the configurator
    /// unchanged.
    /// </summary>
    public NameGuidValueList GetWindowQuestionsForBrand(Guid GroupID, int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetWindowQuestionsForBrand(GroupID, BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Lists the answers for one window question under a brand, returning an empty list when no
    /// configurator is retrieved.
    /// </summary>
    public NameGuidValueList GetWindowAnswersForBrand(Guid QuestionID, int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetWindowAnswersForBrand(QuestionID, BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Lists series window-set information for a brand, defaulting to an empty
    /// SeriesWindowSetInfoList.
    /// </summary>
    public SeriesWindowSetInfoList GetSeriesForBrand(int BrandID)
    {
      SeriesWindowSetInfoList setInfoList = new SeriesWindowSetInfoList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          setInfoList = nodomainConfigurator.GetSeriesForBrand(BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return setInfoList;
    }

    /// <summary>
    /// Returns the product tree for a brand as an InTreeList, which is empty when no configurator
    /// is available.
    /// </summary>
    public InTreeList GetProductTreeForBrand(int brandID)
    {
      InTreeList inTreeList = new InTreeList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, brandID, false, false, new int?(), null);
          inTreeList = nodomainConfigurator.GetProductTreeForBrand(brandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return inTreeList;
    }

    /// <summary>
    /// Returns a brand's product categories in the same InTreeList shape as the product tree.
    /// </summary>
    public InTreeList GetProductCategoriesForBrand(int brandID)
    {
      InTreeList inTreeList = new InTreeList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, brandID, false, false, new int?(), null);
          inTreeList = nodomainConfigurator.GetProductCategoriesForBrand(brandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return inTreeList;
    }

    /// <summary>
    /// Returns a brand's series families as an InTreeList, following the same retrieve, setup,
    /// query and cleanup order.
    /// </summary>
    public InTreeList GetSeriesFamiliesForBrand(int brandID)
    {
      InTreeList inTreeList = new InTreeList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, brandID, false, false, new int?(), null);
          inTreeList = nodomainConfigurator.GetSeriesFamiliesForBrand(brandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return inTreeList;
    }

    /// <summary>
    /// Lists wrapping question groups for a brand. Exceptions from setup or the query propagate
    /// after cleanup.
    /// </summary>
    public NameGuidValueList GetWrappingQuestionGroupsForBrand(int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetWrappingQuestionGroupsForBrand(BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Lists wrapping questions in a group for a brand.
    /// </summary>
    public NameGuidValueList GetWrappingQuestionsForBrand(Guid GroupID, int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetWrappingQuestionsForBrand(GroupID, BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Lists answers for a wrapping question under a brand, defaulting to an empty list.
    /// </summary>
    public NameGuidValueList GetWrappingAnswersForBrand(Guid WrappingQuestionID, int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetWrappingAnswersForBrand(WrappingQuestionID, BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Wrapping counterpart of GetQuestionGroupForWindowQuestion; returns null when no configurator
    /// is retrieved.
    /// </summary>
    public Guid? GetQuestionGroupForWrappingQuestion(Guid QuestionID, int BrandID)
    {
      Guid? nullable = new Guid?();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nullable = nodomainConfigurator.GetQuestionGroupForWrappingQuestion(QuestionID, BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nullable;
    }

    /// <summary>
    /// Lists window-set questions for a brand; unlike the window and wrapping lookups, it takes no
    /// group ID.
    /// </summary>
    public NameGuidValueList GetWindowsetQuestionsForBrand(int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not Implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetWindowsetQuestionsForBrand(BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Lists the answers for one window-set question under a brand.
    /// </summary>
    public NameGuidValueList GetWindowsetAnswersForBrand(Guid QuestionID, int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not Implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetWindowsetAnswersForBrand(QuestionID, BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Lists grille application questions for a brand, defaulting to an empty list.
    /// </summary>
    public NameGuidValueList GetGrilleAppQuestionsForBrand(int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not Implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetGrilleAppQuestionsForBrand(BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Lists the answers for one grille application question under a brand.
    /// </summary>
    public NameGuidValueList GetGrilleAppAnswersForBrand(Guid QuestionID, int BrandID)
    {
      NameGuidValueList nameGuidValueList = new NameGuidValueList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not Implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameGuidValueList = nodomainConfigurator.GetGrilleAppAnswersForBrand(QuestionID, BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameGuidValueList;
    }

    /// <summary>
    /// Returns a brand's grille applications as a NameIDList rather than a Guid-keyed list, empty
    /// when no configurator is retrieved.
    /// </summary>
    public NameIDList GetGrilleAppsForBrand(int BrandID)
    {
      NameIDList nameIdList = new NameIDList();
      ConfiguratorStruct configuratorStruct = this.ObtainConfiguratorStruct(this.oCS, this.m_bUseLatestPK, ConfiguratorClasses.Primary);
      if (this.UseAppDomainInterface(configuratorStruct))
        throw new Exception("Not Implemented");
      IConfiguratorNoDomain nodomainConfigurator = this.RetrieveConfigurator(configuratorStruct);
      try
      {
        if (nodomainConfigurator != null)
        {
          this.SetupConfigurator(nodomainConfigurator, configuratorStruct, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, new int?(), null);
          nameIdList = nodomainConfigurator.GetGrilleAppsForBrand(BrandID);
        }
      }
      finally
      {
        this.Cleanup(nodomainConfigurator);
      }
      return nameIdList;
    }
  }
}
