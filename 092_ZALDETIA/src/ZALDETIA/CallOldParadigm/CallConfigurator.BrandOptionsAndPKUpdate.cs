/*
 * Wraps calls to a configurator for brand-level lookups, brand lists, assessment grid settings,
 * new window groups and product-knowledge (PK) updates of a line item. Every lookup follows one
 * sequence: build a configurator struct, retrieve a configurator, set it up, query it, then
 * release it in a finally block. The PK update overloads all funnel, through a parameter object,
 * into one method. That method loops: it can step a line item through intermediate transformation
 * releases one pass at a time before reaching the target version. The messages XML from each pass
 * is merged into one document.
 */
using System;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using System.Xml;
using System.Linq;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using WeltaRia.WebCommon;

using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;

namespace ZALDETIA.CallOldParadigm
{
	public partial class CallConfigurator
    {
        /// <summary>
        /// Builds a Primary-class configurator struct, with the PK version choice taken from
        /// m_bUseLatestPK, and retrieves a configurator that runs without an app domain. It sets
        /// that configurator up for the brand, asks it for the brand's grille patterns, and
        /// releases it in the finally block. The other brand lookups down to GetMullTypes repeat
        /// this sequence and differ only in the final query.
        /// </summary>
        public NameIDList GetGrillePatternsForBrand(int BrandID)
        {
            // Stays the returned value when no configurator is retrieved, so callers get an empty
            // list rather than null in that case.
            NameIDList oGrillePatterns = new NameIDList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain config = null;

            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                config = RetrieveConfigurator(oCSNew);
            }

            try
            {
                if (config != null)
                {
                    // Of all the setup arguments, only the brand ID comes from the caller. The
                    // client ID is Guid.Empty, the date is DateTime.MinValue and the flags are
                    // fixed, so the result depends only on the brand and the configurator struct.
                    SetupConfigurator(config, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);
                    oGrillePatterns = config.GetGrillePatternsForBrand(BrandID);
                }
            }
            finally
            {
                // Runs even when setup or the query throws, and receives whatever
                // RetrieveConfigurator returned, including null.
                Cleanup(config);
            }
            return oGrillePatterns;
        }

        /// <summary>
        /// The orientation is not used in setup; it is passed only to the mull query, so one setup
        /// serves any orientation.
        /// </summary>
        public NameIDList GetMullsForBrand(int BrandID, int Orientation)
        {
            NameIDList oMulls = new NameIDList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain oConfig = null;

            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                oConfig = RetrieveConfigurator(oCSNew);
            }
            try
            {
                if (oConfig != null)
                {
                    SetupConfigurator(oConfig, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);

                    oMulls = oConfig.GetMullsForBrand(BrandID, Orientation);
                }
            }
            finally
            {
                Cleanup(oConfig);
            }

            return oMulls;
        }

        /// <summary>
        /// Returns name/Guid/value entries rather than name/ID pairs, so it starts from an empty
        /// NameGuidValueList.
        /// </summary>
        public NameGuidValueList GetMullValuesForBrand(int BrandID)
        {
            NameGuidValueList oMullValues = new NameGuidValueList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain oConfig = null;

            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                oConfig = RetrieveConfigurator(oCSNew);
            }
            try
            {
                if (oConfig != null)
                {
                    SetupConfigurator(oConfig, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);

                    oMullValues = oConfig.GetMullValuesForBrand(BrandID);
                }
            }
            finally
            {
                Cleanup(oConfig);
            }

            return oMullValues;
        }

        /// <summary>
        /// The questions returned here supply the question IDs that
        /// GetMullExtensibleAnswersForBrand takes as its first argument.
        /// </summary>
        public NameIDList GetMullExtensibleQuestionsForBrand(int BrandID)
        {
            NameIDList oMullExtensibleQuestions = new NameIDList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain config = null;

            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                config = RetrieveConfigurator(oCSNew);
            }
            try
            {
                if (config != null)
                {
                    SetupConfigurator(config, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);
                    oMullExtensibleQuestions = config.GetMullExtensibleQuestionsForBrand(BrandID);
                }
            }
            finally
            {
                Cleanup(config);
            }
            return oMullExtensibleQuestions;

        }

        /// <summary>
        /// Takes the question ID first and the brand ID second, and forwards them in that order to
        /// the configurator.
        /// </summary>
        public NameIDList GetMullExtensibleAnswersForBrand(int QuestionID, int BrandID)
        {
            NameIDList oMullExtensibleAnswers = new NameIDList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain config = null;

            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                config = RetrieveConfigurator(oCSNew);
            }

            try
            {
                if (config != null)
                {
                    SetupConfigurator(config, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);

                    oMullExtensibleAnswers = config.GetMullExtensibleAnswersForBrand(QuestionID, BrandID);
                }
            }
            finally
            {
                Cleanup(config);
            }

            return oMullExtensibleAnswers;
        }

        /// <summary>
        /// The dimension IDs in the returned entries are the Guids that
        /// GetWindowDimensionAnswersForBrand expects.
        /// </summary>
        public NameGuidValueList GetWindowDimensionsForBrand(int BrandID)
        {
            NameGuidValueList oDimensions = new NameGuidValueList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain config = null;

            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                config = RetrieveConfigurator(oCSNew);
            }
            try
            {
                if (config != null)
                {
                    SetupConfigurator(config, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);
                    oDimensions = config.GetWindowDimensionsForBrand(BrandID);
                }
            }
            finally
            {
                Cleanup(config);
            }
            return oDimensions;

        }

        /// <summary>
        /// Setup still depends only on the brand; the dimension Guid is used only in the final
        /// query.
        /// </summary>
        public NameGuidValueList GetWindowDimensionAnswersForBrand(Guid WindowDimensionID, int BrandID)
        {
            NameGuidValueList oDimensionAnswers = new NameGuidValueList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain config = null;
            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                config = RetrieveConfigurator(oCSNew);
            }
            try
            {
                if (config != null)
                {
                    SetupConfigurator(config, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);
                    oDimensionAnswers = config.GetWindowDimensionAnswersForBrand(WindowDimensionID, BrandID);
                }
            }
            finally
            {
                Cleanup(config);
            }

            return oDimensionAnswers;
        }

        /// <summary>
        /// Same lookup as GetWindowDimensionsForBrand, but it asks for dimensions at the window-set
        /// level.
        /// </summary>
        public NameGuidValueList GetWindowsetDimensionsForBrand(int BrandID)
        {
            NameGuidValueList oDimensions = new NameGuidValueList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain config = null;

            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                config = RetrieveConfigurator(oCSNew);
            }
            try
            {
                if (config != null)
                {
                    SetupConfigurator(config, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);
                    oDimensions = config.GetWindowsetDimensionsForBrand(BrandID);
                }
            }
            finally
            {
                Cleanup(config);
            }
            return oDimensions;
        }

        /// <summary>
        /// Dimension Guids come from GetWindowsetDimensionsForBrand; the brand ID is used both for
        /// setup and for the query.
        /// </summary>
        public NameGuidValueList GetWindowsetDimensionAnswersForBrand(Guid DimensionID, int BrandID)
        {
            NameGuidValueList oDimensionAnswers = new NameGuidValueList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain config = null;

            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                config = RetrieveConfigurator(oCSNew);
            }
            try
            {
                if (config != null)
                {
                    SetupConfigurator(config, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);
                    oDimensionAnswers = config.GetWindowsetDimensionAnswersForBrand(DimensionID, BrandID);
                }
            }
            finally
            {
                Cleanup(config);
            }

            return oDimensionAnswers;
        }

        /// <summary>
        /// The brand ID is used only for setup; GetMullTypes itself takes no arguments, so the
        /// brand affects the result only through the configured state.
        /// </summary>
        public NameIDList GetMullTypes(int BrandID)
        {
            NameIDList oMullTypes = new NameIDList();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            bool bDomain = UseAppDomainInterface(oCSNew);
            IConfiguratorNoDomain config = null;

            if (bDomain)
            {
                throw new Exception("Not Implemented");
            }
            else
            {
                config = RetrieveConfigurator(oCSNew);
            }
            try
            {
                if (config != null)
                {
                    SetupConfigurator(config, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, BrandID, false, false, null, null, false, false);
                    oMullTypes = config.GetMullTypes();
                }
            }
            finally
            {
                Cleanup(config);
            }
            return oMullTypes;
        }

        /// <summary>
        /// Unlike the lookups above, this uses the RetrieveConfigurator overload that can return
        /// either an app-domain configurator or one without a domain. It branches on which one came
        /// back.
        /// </summary>
        public List<AssessmentTQGridConfiguration> GetAssessmentGridConfiguration(List<int> brands)
        {
            // Only the branch without a domain assigns this, so the method returns the list that
            // branch produces.
            List<AssessmentTQGridConfiguration> oGridConfigurations = null;

            // Fetched once, so both setup branches get the same quote client ID.
            Guid quoteClientID = GetQuoteClientID();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            
            IConfiguratorNoDomain configNoDomain;
            IConfigurator config;
            AppDomain oADomain;

            // Fills all three out values; the code below treats a non-null config as the
            // app-domain case and otherwise uses configNoDomain.
            this.RetrieveConfigurator(oCSNew, out configNoDomain, out config, out oADomain);

            try
            {
                if (config != null)
                {
                    SetupConfigurator(
                        config, 
                        oCSNew, 
                        quoteClientID, 
                        false, 
                        false, 
                        false, 
                        false, 
                        DateTime.MinValue, 
                        -1, 
                        false, 
                        oADomain != null, 
                        null, 
                        null, 
                        false, 
                        false);

                    config.GetAssessmentGridConfigurationSerialized(brands.ToArray());

                    throw new NotImplementedException("Touchquote for windows does not support app domains");
                }
                else
                {
                    // Set before setup, so the configurator already permits brand changes when it
                    // is initialised for the grid query.
                    configNoDomain.AllowChangeBrandOnEdit = true;

                    // Brand -1 is passed because the brands of interest go to the query as a list
                    // rather than to setup.
                    SetupConfigurator(
                        configNoDomain,
                        oCSNew,
                        quoteClientID,
                        false,
                        false,
                        false,
                        false,
                        DateTime.MinValue,
                        -1,
                        false,
                        false,
                        null,
                        null,
                        false,
                        false);

                    oGridConfigurations = configNoDomain.GetAssessmentGridConfiguration(brands);
                }
            }
            finally
            {
                // Receives all three retrieved values, so it can release whichever configurator
                // and app domain were used.
                CleanupIfNeeded(configNoDomain, config, oADomain);
            }

            return oGridConfigurations;
        }

        /// <summary>
        /// Asks the configurator to fill or filter the given brand list, then optionally drops
        /// brands that define nomenclature. With an app domain, the caller's list object is
        /// refilled in place. Without one, the returned reference may be a different object, so
        /// callers should use the return value.
        /// </summary>
        public BrandList GetBrands(BrandList brands, bool allowPKModifications, bool allowNomenclatureBrands)
        {
            Guid quoteClientID = GetQuoteClientID();
            ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);
            AppDomain oADomain;
            IConfigurator oConfig;
            IConfiguratorNoDomain configNoDomain;

            this.RetrieveConfigurator(oCSNew, out configNoDomain, out oConfig, out oADomain);

            try
            {
                if (oConfig != null)
                {
                    // Brand 0 is passed because the method works on a whole brand list rather than
                    // one brand. The domain flag reflects whether an app domain was created.
                    SetupConfigurator(oConfig, oCSNew, quoteClientID, false, false, false, false, DateTime.MinValue, 0, false, oADomain != null, null, null, false, false);

                    // The list crosses the app-domain boundary as a serialized string.
                    string serializedBrands = oConfig.GetBrandsSerialized(brands.GetSerialization(), allowPKModifications);
                    // Clears the caller's own list and reloads it from the configurator's output,
                    // so the input object itself ends up holding the result.
                    brands.Clear();
                    brands.LoadSerialization(serializedBrands);
                }
                else
                {
                    SetupConfigurator(configNoDomain, oCSNew, quoteClientID, false, false, false, false, DateTime.MinValue, 0, false, false, null, null, false, false);
                    // Replaces the local reference with the configurator's list, which is what the
                    // method then filters and returns.
                    brands = configNoDomain.GetBrands(brands, allowPKModifications);
                }

                // Runs on both paths before cleanup, while the configurator is still available.
                this.UpdateStateAfterConfigurator(configNoDomain, oConfig, false);
            }
            finally
            {
                CleanupIfNeeded(configNoDomain, oConfig, oADomain);
            }

            // Filtering happens after cleanup, on the final list. It is skipped for a null list,
            // and all nomenclature brands are kept when allowNomenclatureBrands is true.
            if (brands != null && !allowNomenclatureBrands)
            {
                brands.RemoveAll(x => x.DefinesNomenclature);
            }

            return brands;
        }

        /// <summary>The same update with no overridden minor line number (-1).</summary>
        public bool UpdatePKToLatest(ref clsLineItemMaster oIM, ref string ChangesXML, bool KeepPrices, bool KeepCustomerPrices, bool IgnoreChangedPKData, bool bIgnoreOtherConfigTypes)
        {
            return this.UpdatePKToLatest(ref oIM, ref ChangesXML, KeepPrices, KeepCustomerPrices, IgnoreChangedPKData, bIgnoreOtherConfigTypes, -1);
        }

        /// <summary>The same update, other configurator types not ignored.</summary>
        public bool UpdatePKToLatest(ref clsLineItemMaster oIM, ref string ChangesXML, bool KeepPrices, bool KeepCustomerPrices, bool IgnoreChangedPKData)
        {
            return this.UpdatePKToLatest(ref oIM, ref ChangesXML, KeepPrices, KeepCustomerPrices, IgnoreChangedPKData, false, -1);
        }

        public bool UpdatePKToLatest(
            ref clsLineItemMaster oIM,
            ref string ChangesXML,
            bool KeepPrices,
            bool KeepCustomerPrices,
            bool IgnoreChangedPKData,
            bool bIgnoreOtherConfigTypes,
            int overriddenMinorLineNumber)
        {
            // Receives the conformance results, which this overload discards.
            PKConformanceRuleList prop;

            // A null transformation list makes the main update load the list from data access. An
            // empty rule list means no conformance rules are sent to the configurator. forCopy is
            // passed as false.
            return this.UpdatePKToLatest(
                ref oIM,
                ref ChangesXML,
                KeepPrices,
                KeepCustomerPrices,
                IgnoreChangedPKData,
                bIgnoreOtherConfigTypes,
                overriddenMinorLineNumber,
                null,
                new PKConformanceRuleList(),
                out prop,
                false);
        }

        public bool UpdatePKToLatest(
            ref clsLineItemMaster oIM,
            ref string ChangesXML,
            bool KeepPrices, 
            bool KeepCustomerPrices, 
            bool IgnoreChangedPKData,
            bool bIgnoreOtherConfigTypes,
            int overriddenMinorLineNumber,
            TransformationPKInfoList transformationPKInfoList,
            PKConformanceRuleList conformanceRulesToRun,
            out PKConformanceRuleList conformanceRuleResults,
            bool forCopy)
        { 
            // The nomenclature PK test is off and its serialized output is discarded. The target
            // version follows m_bUseLatestPK.
            return UpdatePKToLatest(
                ref oIM,
                ref ChangesXML,
                KeepPrices,
                KeepCustomerPrices,
                IgnoreChangedPKData,
                bIgnoreOtherConfigTypes,
                overriddenMinorLineNumber,
                transformationPKInfoList,
                conformanceRulesToRun,
                out conformanceRuleResults,
                forCopy,
                false,
                out _,
                m_bUseLatestPK);
        }

        /// <summary>
        /// This method is the same as UpdatePKToLatest, except it does not request the latest product knowledge version
        /// in the actual call to the configurator.
        /// </summary>
        public bool UpdatePKToCurrent(
            ref clsLineItemMaster oIM,
            ref string ChangesXML,
            bool KeepPrices,
            bool KeepCustomerPrices,
            bool IgnoreChangedPKData,
            bool bIgnoreOtherConfigTypes,
            int overriddenMinorLineNumber,
            TransformationPKInfoList transformationPKInfoList,
            PKConformanceRuleList conformanceRulesToRun,
            out PKConformanceRuleList conformanceRuleResults,
            bool forCopy)
        {

            // Identical to the call above except that the last argument is false rather than
            // m_bUseLatestPK.
            return UpdatePKToLatest(
               ref oIM,
               ref ChangesXML, 
               KeepPrices, 
               KeepCustomerPrices, 
               IgnoreChangedPKData, 
               bIgnoreOtherConfigTypes, 
               overriddenMinorLineNumber,
               transformationPKInfoList, 
               conformanceRulesToRun, 
               out conformanceRuleResults,
               forCopy,
               false,
               out _,
               false);
        }

        /// <summary>
        /// Adapts the ref/out parameters to CallConfiguratorUpdatePKToLatestParams and back.
        /// Callers of the positional overloads therefore see the same line item, changes XML and
        /// results that the parameter object carries after the update.
        /// </summary>
        private bool UpdatePKToLatest(
            ref clsLineItemMaster oIM,
            ref string ChangesXML,
            bool KeepPrices, 
            bool KeepCustomerPrices, 
            bool IgnoreChangedPKData,
            bool bIgnoreOtherConfigTypes,
            int overriddenMinorLineNumber,
            TransformationPKInfoList transformationPKInfoList,
            PKConformanceRuleList conformanceRulesToRun,
            out PKConformanceRuleList conformanceRuleResults,
            bool forCopy,
            bool runNomenclaturePKTest,
            out string serializedNomenclaturePKTestData,
            bool useLatestPK)
        {
            // convert main params to new structure.
            var pkUpdateParams = new CallConfiguratorUpdatePKToLatestParams()
            {
                LineItemMaster = oIM,
                ChangesXml = ChangesXML,
                KeepPrices = KeepPrices,
                KeepCustomerPrices = KeepCustomerPrices,
                IgnoreChangedPKData = IgnoreChangedPKData,
                IgnoreOtherConfigTypes = bIgnoreOtherConfigTypes,
                OverriddenMinorLineNumber = overriddenMinorLineNumber,
                TransformationPKInfoList = transformationPKInfoList,
                ConformanceRulesToRun = conformanceRulesToRun,
                ForCopy = forCopy,
                RunNomenclaturePKTest = runNomenclaturePKTest
            };

            // call new method with params.
            bool result = UpdatePKToLatest(
                pkUpdateParams,
                useLatestPK);

            // map back to original out and ref params.
            oIM = pkUpdateParams.LineItemMaster;
            // The parameter object holds the merged messages XML, so the caller's ref string
            // receives every pass's messages, not just the first.
            ChangesXML = pkUpdateParams.ChangesXml;
            conformanceRuleResults = pkUpdateParams.ConformanceRuleResults;
            serializedNomenclaturePKTestData = pkUpdateParams.SerializedNomenclaturePKTestData;

            return result;
        }

        /// <summary>
        /// Do PK update on line item.
        /// </summary>
        public bool UpdatePKToLatest(
            CallConfiguratorUpdatePKToLatestParams mainParams)
        {
            // Uses the instance's m_bUseLatestPK as the target version choice; UpdatePKToCurrent
            // reaches the same core method with false instead.
            return this.UpdatePKToLatest(
                mainParams,
                this.m_bUseLatestPK);
        }

        /// <summary>
        /// Do PK update on line item.
        /// </summary>
        public bool UpdatePKToLatest(
            CallConfiguratorUpdatePKToLatestParams mainParams,
            bool useLatestPK)
        {
            // must do these first, since i'm pulling so many variables out of this from this point on.
            clsLineItemMaster oIM = mainParams.LineItemMaster;
            // Normalizing null to empty lets the first pass send an empty changes string to the
            // configurator.
            string ChangesXML = mainParams.ChangesXml ?? string.Empty;
            // Starts empty and is returned in mainParams even when no rules were run or no results
            // came back.
            PKConformanceRuleList conformanceRuleResults = new PKConformanceRuleList();

            bool result = false;

            // Forces both keep flags on the caller's own parameter object, so the caller can see
            // them set after the call. oIM must be non-null here, because this runs before the
            // ValidData check.
            if (oIM.HasManufacturerPriceLock())
            {
                mainParams.KeepPrices = true;
                mainParams.KeepCustomerPrices = true;
            }

            var pkInfoList = mainParams.TransformationPKInfoList;

            if (pkInfoList == null)
            {
                // Loaded once before the loop; every pass searches the same list.
                pkInfoList = this.oDA.GetTransformationPKInfo();
            }
            
            // Starts true so the loop runs at least once. A pass sets it true again only when it
            // has chosen an intermediate transformation release.
            bool updateAgain = true;

            XmlDocument finalDoc = null;

            while(updateAgain)
            {
                // Cleared at the start of each pass, so the loop ends unless the transformation
                // step below sets it again.
                updateAgain = false         
                              ;
                // When the data is not valid, no configurator is called. The current ChangesXML is
                // still merged below and the loop ends, with result still false.
                if (ValidData(oIM))
                {
                    /**********************************************************
                     * Get latest product knowledge version to update to
                     *********************************************************/

                    ConfiguratorStruct oCSNew = ObtainConfiguratorStruct(oCS, useLatestPK, oIM.ConfiguratorClass);

                    // if performing a repeated update skip transformation release step
                    if (!oIM.HasAssessmentWithoutConfiguration())
                    {
                        // Takes the first qualifying release in list order, not the lowest
                        // version. With releases listed as 7 then 5, the pass updates to 7.
                        foreach (TransformationPKInfo pkInfo in
                            pkInfoList)
                        {
                            // Bounds are strict on both sides. For a line at version 3 and a
                            // target of 9, releases 5 or 7 qualify but 3 and 9 do not. Releases
                            // for other brands are ignored.
                            if ((pkInfo.BrandID == oIM.BrandID) &&
                                (pkInfo.PKVersion > oIM.ProductKnowledgeVer) &&
                                (pkInfo.PKVersion < oCSNew.PKVersion))
                            {
                                // if using local data make sure that the relevant data release is available
                                // if it is unavailable a partial desere will occur resulting in an error on the configurator side.
                                if ((this.DataAccessMode == ConfiguratorDataAccessModes.Local) &&
                                    (!this.VerifyPKIsAvailable(pkInfo.PKVersion, pkInfo.BrandID, oCS.ConfiguratorID, oCS.VersionNumber)))
                                {
                                    // Puts a fatal-error message into mainParams.ChangesXml and
                                    // returns false at once. LineItemMaster and
                                    // ConformanceRuleResults in mainParams are not reassigned on
                                    // this path.
                                    string underlyingMessage = string.Format(CallParadigmResources.Strings.MissingTransformationReleaseMessage, pkInfo.PKVersion);
                                    mainParams.ChangesXml = ConfiguratorUtilities.GenerateErrorXml(
                                        underlyingMessage,
                                        ZALDETIA.CommonLibrary.ConfiguratorAndEditor.
                                            PKConversionErrorLevelsCommonLibrary.FatalError,
                                        underlyingMessage);
                                    return false;
                                }

                                // fetch the ID for the intermediate version.
                                Guid versionID = oDA.GetVersionID(
                                    pkInfo.PKVersion,
                                    ((ConfiguratorTypes)oCS.ConfiguratorType));
                                // Replaces the target struct, so this pass updates only to the
                                // intermediate release. The next pass then compares against the
                                // line item the configurator returns.
                                oCSNew = oDA.GetVersionInfo(
                                    versionID,
                                    oIM.ConfiguratorClass);

                                updateAgain = true;
                                break;
                            }
                        }
                    }

                    // Captured before the configurator runs, because oIM is replaced below by the
                    // deserialized result; AfterUpdateLineItemMaster receives this copy.
                    PreEditLineItemMaster oPreEditLineItemMaster = new PreEditLineItemMaster(
                        oIM,
                        mainParams.KeepPrices,
                        mainParams.KeepCustomerPrices);

                    /**********************************************************
                     * Run the configurator to generate new serialization
                     *********************************************************/

                    WeltaRia.UpdateProductKnowledgeParams p = new WeltaRia.UpdateProductKnowledgeParams(oIM,
                        ChangesXML,
                        mainParams.IgnoreChangedPKData,
                        mainParams.RunNomenclaturePKTest,
                        mainParams.ForCopy,
                        mainParams.CalculateQASnapshot,
                        mainParams.InputQASnapshotSerialized,
                        mainParams.AnswerUnansweredQuestions);

                    IConfiguratorNoDomain configNoDomain;
                    IConfigurator config;
                    AppDomain oADomain;
                    bool bDomain;
                    // Also reports through bDomain which kind of configurator is in use; the setup
                    // call below receives that flag.
                    this.RetrieveConfiguratorWithWrapper(oCSNew, out configNoDomain, out config, out oADomain, out bDomain);

                    try
                    {
                        SetupConfigurator(
                            configNoDomain,
                            config, 
                            bDomain, 
                            oCSNew, 
                            GetQuoteClientID(), 
                            false, 
                            mainParams.KeepPrices, 
                            mainParams.KeepCustomerPrices, 
                            true, 
                            oIM.UnitConfigLastModified, 
                            oIM.GetBrandIDForUpdates(), 
                            oIM.IsDealerQuoteLine, 
                            false, 
                            oADomain != null, 
                            null, 
                            oIM,
                            mainParams.RunNomenclaturePKTest,
                            false,
                            mainParams.AvailableBrands,
                            mainParams.ClientInfoPassedToConfigurator,
                            mainParams.ActivePKVendors,
                            mainParams.PKVendorClientMapping);

                        // This and the following settings are applied to configNoDomain after
                        // setup, and the update itself is called on configNoDomain.
                        configNoDomain.ParentConfiguratorType = mainParams.ParentConfiguratorType;

                        if (mainParams.OverriddenMinorLineNumber > -1)
                        {
                            // A value of -1 leaves the configurator's own minor line numbering; 0
                            // or higher sets the next minor line number explicitly.
                            configNoDomain.NextMinorLineNumber = mainParams.OverriddenMinorLineNumber;
                        }
                        configNoDomain.AllowPerformanceDataToBeWritten = true;                    
                        
						// Specify which conformance rules should run for this call.
						if (mainParams.ConformanceRulesToRun?.Count > 0)
						{
							// A null or empty rule list leaves this property unset, so no rules
							// are requested for the call.
							configNoDomain.PKConformanceRulesSerialized = mainParams.ConformanceRulesToRun.GetSerialization();
						}

                        // On later passes ChangesXML is the previous pass's output, so each call
                        // receives the messages accumulated so far as input.
                        result = configNoDomain.UpdateProductKnowledge(p);
                        // A failed update, or one that returns no line item, stops the loop even
                        // if an intermediate release set updateAgain.
                        if (!result || string.IsNullOrEmpty(p.SerializedLineItemMaster))
                        {
                            updateAgain = false;
                        }

                        // Copies state back from the configurator and reads the outputs in p while
                        // it is still alive, before the finally block releases it.
                        UpdateStateAfterConfigurator(configNoDomain, config, false);
                        mainParams.SerializedNomenclaturePKTestData = p.SerializedNomenclaturePKTestData;
                        mainParams.OutputQASnapshotSerialized = p.OutputQASnapshotSerialized;
                        mainParams.OutputQADifferences = p.OutputQADifferences;

                        // Unserialize conformance rules.  Note that even if conflicts are detected, these are still returned as output.
                        if (!String.IsNullOrEmpty(p.SerializedConformanceRuleResults))
                        {
                            // Each pass loads into the same results list, so rule results from
                            // several passes end up in one list.
                            conformanceRuleResults.LoadSerialization(p.SerializedConformanceRuleResults);
                        }
                        if (!string.IsNullOrEmpty(p.SerializedLineItemMaster))
                        {
                            // A fresh object is built, so the caller's original instance is not
                            // changed. The next pass and AfterUpdateLineItemMaster work on this
                            // new line item.
                            oIM = new clsLineItemMaster();
                            oIM.LoadSerialization(p.SerializedLineItemMaster);
                        }
                        if (!string.IsNullOrEmpty(p.ChangesXML))
                        {
                            // An empty result keeps the previous ChangesXML instead of wiping out
                            // earlier messages.
                            ChangesXML = p.ChangesXML;
                        }

                    }
                    finally
                    {
                        CleanupIfNeeded(configNoDomain, config, oADomain);
                    }
         
                    bool fileIsValid = true;

                    /**********************************************************
                     * Transform the line items with the new serialization
                     *********************************************************/
                    if (oIM != null && !result)
                    {
                        // Checked only after a failed update. A failed update counts as valid only
                        // when there is a non-empty messages string with no fatal error; a string
                        // with only warnings still passes. After a successful update fileIsValid
                        // stays true.
                        fileIsValid = (ChangesXML != null) &&
                            (ChangesXML.Length > 0) &&
                                    !ConfiguratorUtilities.HasMessage(
                                ChangesXML,
                                ZALDETIA.CommonLibrary.ConfiguratorAndEditor.PKConversionErrorLevelsCommonLibrary.FatalError);
                    }

                    // Called on every valid-data pass, including intermediate ones. The third
                    // argument is false when the line item is null or the failure produced no
                    // usable messages.
                    this.AfterUpdateLineItemMaster(
                        oIM, 
                        oPreEditLineItemMaster, 
                        (oIM != null) && (fileIsValid),
                        GetQuoteClientID(), 
                        mainParams.KeepPrices,
                        mainParams.KeepCustomerPrices, 
                        mainParams.IgnoreOtherConfigTypes,
                        false);
                }

                // Ensures there is always a document with a messages root to load, even when no
                // configurator ran.
                if (string.IsNullOrEmpty(ChangesXML))
                {
                    ChangesXML = "<messages></messages>";
                }

                if (finalDoc == null)
                {
                    // setup initial one.
                    XmlDocument doc = new XmlDocument();
                    // LoadXml throws on malformed XML, so every pass's ChangesXML must be
                    // well-formed.
                    doc.LoadXml(ChangesXML);
                    finalDoc = doc;
                }
                else
                {
                    // append subsequent ones to final.
                    XmlDocument doc = new XmlDocument();
                    doc.LoadXml(ChangesXML);
                    // Both documents are expected to have a root element named messages. If either
                    // root is missing, SelectSingleNode returns null and the loop below throws.
                    XmlNode finalListing = finalDoc.SelectSingleNode("messages");
                    var resultsListing = doc.SelectSingleNode("messages");
                    foreach (XmlNode node in 
                        resultsListing.ChildNodes)
                    {
                        // ImportNode with deep copy is needed because nodes from one XmlDocument
                        // cannot be appended to another directly.
                        XmlNode newNode = finalDoc.ImportNode(node, true);
                        finalListing.AppendChild(newNode);
                    }
                }
            }

            // The caller receives the merged messages of all passes. result reflects only the
            // final pass's UpdateProductKnowledge call.
            mainParams.ChangesXml = finalDoc.OuterXml;
            mainParams.ConformanceRuleResults = conformanceRuleResults;
            mainParams.LineItemMaster = oIM;
            return result;
        }
        
        /// <summary>
        /// Update the configurator with data for a new window group, built from the given WSID and its layout.
        /// </summary>
        /// <param name="WSID"></param>
        /// <param name="brandID"></param>
        /// <returns></returns>
        public bool NewWindowGroupForWSIDAndLayout(int WSID, int brandID)
        {
            // Uses oCS as it stands, with no ObtainConfiguratorStruct call, so no latest-PK or
            // class adjustment is applied.
            ConfiguratorStruct oCSNew = oCS;
            AppDomain oADomain;
            IConfigurator config;
            IConfiguratorNoDomain configNoDomain;
            this.RetrieveConfigurator(oCSNew, out configNoDomain, out config, out oADomain);

            try
            {
                if (config != null)
                {
                    SetupConfigurator(config, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, brandID, false, false, null, null, false, false);

                    config.NewWindowGroupFromWSIDAndLayout(WSID);
                }
                else
                {
                    SetupConfigurator(configNoDomain, oCSNew, Guid.Empty, false, false, false, false, DateTime.MinValue, brandID, false, false, null, null, false, false);
                    configNoDomain.NewWindowGroupFromWSIDAndLayout(WSID);
                }
            }
            finally
            {
                CleanupIfNeeded(configNoDomain, config, oADomain);
            }
            
            // Returns true unconditionally; failures surface only as exceptions from the calls
            // above.
            return true;
        }
    }
}
