/*
 * Loads a configurator assembly, configures it for a brand and version, runs one operation on it,
 * and then releases it. ObtainConfiguratorStruct picks the version struct and RetrieveConfigurator
 * or RetrieveConfiguratorWithWrapper creates the instance, either in a new AppDomain or in the
 * current one. SetupConfigurator and SetupBrandPKVersionsAndDLLList copy version data onto it, the
 * public operation runs, UpdateStateAfterConfigurator copies results back, and CleanupIfNeeded or
 * Cleanup disposes it and unloads the domain. The instance methods share
 * m_oConfiguratorsToVersions, m_oAppConfig, oLDA, m_oQuote and sPerformanceData, so these must be
 * set before the operations run.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Reflection;

namespace ZALDETIA.CallOldParadigm
{
    public partial class CallConfigurator
    {
        /// <summary>
        /// Chooses between two ways of giving IConfig its per-brand versions: the brand version
        /// filtering rules, or the plain brand PK version list. Either way it then sets the common
        /// version and path properties. The PK version XML is assigned only on the plain path.
        /// </summary>
        public static void SetupBrandPKVersionsAndDLLList(
            WeltaRia.IConfigurator IConfig,
            WeltaRia.IConfiguratorNoDomain IConfigND,
            ZALDETIA.CommonLibrary.ConfiguratorStruct versioninfo,
            Guid gClientID,
            int iBrandID,
            ZALDETIA.IDataAccess.IDataAccess da,
            ZALDETIA.ApplicationObject.clsApplicationObject appObject,
            bool respectBrandVersionFilteringRule,
            Hashtable configuratorsToVersions,
            List<VersionFilterRule> brandVersionFilteringRules = null,
            bool? catalogVersionFilteringRulesEnabled = null)
        {
            // Stays false unless every gate below passes and the rules are not later disabled;
            // when false, the plain path at the end runs instead.
            var useBrandVersionFilteringRule = false;
            // The rules are considered only for a non-empty client, a WindowAndDoor configurator,
            // a PKVersion of zero or more, a non-null appObject and a caller that asks for it.
            if (gClientID != System.Guid.Empty &&
                versioninfo.ConfiguratorType == (int)ConfiguratorTypes.WindowAndDoor &&
                versioninfo.PKVersion >= 0 &&
                appObject != null && 
                respectBrandVersionFilteringRule)
            {
                // A caller that already knows the setting can pass it in to skip the read from da.
                if (!catalogVersionFilteringRulesEnabled.HasValue)
                {
                    catalogVersionFilteringRulesEnabled = da.CatalogVersionFilteringRulesEnabled;
                }

                if (catalogVersionFilteringRulesEnabled.Value)
                {
                    // Rules passed in by the caller are used as they are. Otherwise the rules
                    // cached on appObject are searched, and da is queried only when that cache is
                    // null or empty.
                    if (brandVersionFilteringRules == null)
                    {
                        brandVersionFilteringRules = new List<VersionFilterRule>();
                        // If the cache has entries but none for gClientID, the list stays empty
                        // and da is not queried. With an empty list, brandPKMatch stays false and
                        // the loop at the end adds nothing.
                        if (appObject != null && appObject.CurrentBrandVersionFilterRules != null && appObject.CurrentBrandVersionFilterRules.Count > 0)
                        {
                            foreach (Guid lclientID in appObject.CurrentBrandVersionFilterRules.Keys)
                            {
                                if (gClientID == lclientID)
                                {
                                    brandVersionFilteringRules = appObject.CurrentBrandVersionFilterRules[lclientID];
                                    break;
                                }
                            }
                        }
                        else
                        {
                            // Reached only when appObject holds no cached rules at all.
                            brandVersionFilteringRules = da.GetBrandVersionFilteringRules(gClientID, VersionType.Catalog);
                        }
                    }

                    //the create appconfigurator might be suppressed for better performance
                    //lookup the configurator
                    ZALDETIA.CommonLibrary.ConfiguratorStruct currentConfigurator = null;
                    // The hashtable is keyed by ConfiguratorID. On a miss, every configurator from
                    // da is scanned, and currentConfigurator stays null if none has the same ID.
                    if (configuratorsToVersions != null && configuratorsToVersions.ContainsKey(versioninfo.ConfiguratorID))
                    {
                        currentConfigurator = (ZALDETIA.CommonLibrary.ConfiguratorStruct)configuratorsToVersions[versioninfo.ConfiguratorID];
                    }
                    else
                    {
                        foreach (ZALDETIA.CommonLibrary.ConfiguratorStruct iconfig in (List<ZALDETIA.CommonLibrary.ConfiguratorStruct>)da.GetAllConfigurators(false))
                        {
                            if (iconfig.ConfiguratorID == versioninfo.ConfiguratorID)
                            {
                                currentConfigurator = iconfig;
                                break;
                            }
                        }
                    }

                    //determine if the PK versions of current loaded configurator matches the global PK version
                    bool currentLoadedPKMatch = (currentConfigurator == null || currentConfigurator.PKVersion == versioninfo.PKVersion);

                    //determine if the PK version of the current brand matches the loaded PK version
                    bool brandPKMatch = false;
                    // currentLoadedPKMatch is true when no configurator was found or its PKVersion
                    // equals versioninfo.PKVersion. brandPKMatch looks only at the first rule for
                    // iBrandID, and a negative iBrandID skips the check entirely.
                    if (iBrandID >= 0)
                    {
                        foreach (VersionFilterRule vfr in brandVersionFilteringRules)
                        {
                            if (vfr.BrandID == iBrandID)
                            {
                                brandPKMatch = (vfr.BrandVersion == versioninfo.PKVersion);
                                break;
                            }
                        }
                    }


                    // Example: loaded PK 5, versioninfo PK 7, and the rule for brand 3 has
                    // BrandVersion 7; brandPKMatch is true and the rules are used. If that rule
                    // says 6 instead and brand 3 has no DLL list file for PK 7, the rules are
                    // dropped.
                    useBrandVersionFilteringRule = true;
                    //if neither version matches, a brand PK file list is required.
                    if (!(currentLoadedPKMatch || brandPKMatch))
                    {
                        // A negative brand ID means no brand is selected, so a mismatch cannot be
                        // covered by a brand file list.
                        if (iBrandID < 0)
                        {
                            //if in global PK, disable the version filtering rule
                            useBrandVersionFilteringRule = false;
                        }
                        else if (!da.PKBrandHasDLLListFile(versioninfo.ConfiguratorID, versioninfo.PKVersion, iBrandID))
                        {
                            //if we are in a brand and the brand does not have a PK file list, disable the version filtering rule
                            useBrandVersionFilteringRule = false;
                        }
                    }

                    // Each rule adds one brand PK version and one configurator version to IConfig.
                    if (useBrandVersionFilteringRule)
                    {
                        //add all brand version file filtering rules to configurator instance
                        foreach (VersionFilterRule vfr in brandVersionFilteringRules)
                        {
                            //add brands to the IConfigurator, if there is a filtering rule for that brand.
                            //backwards compatability is used for the IConfigurator property
                            //must be done first, so there is a list of brands for the fallback to work.
                            if (vfr.BrandID == iBrandID && !currentLoadedPKMatch)
                            {
                                //backwards compatability to original behavior when the current loaded configurator is a brand
                                IConfig.AddBrandPKVersion(vfr.BrandID, versioninfo.PKVersion);
                                // Only the current brand, and only when the loaded PK differs,
                                // gets versioninfo's PK and Version. When the loaded PK matches,
                                // even the current brand takes the version numbers from its rule.
                                IConfig.AddBrandConfiguraotrVersion(vfr.BrandID, versioninfo.Version);
                            }
                            else
                            {
                                //for all brands that don't match the loaded configurator, use the version specified for the brand.
                                IConfig.AddBrandPKVersion(vfr.BrandID, vfr.BrandVersion);
                                // Other brands, and the current brand when the loaded PK matches,
                                // get BrandVersion and VersionID from their rule.
                                IConfig.AddBrandConfiguraotrVersion(vfr.BrandID, vfr.VersionID);
                            }
                        }
                    }
                }
            }

            // Also runs when the filtering gates failed or the rules were disabled.
            if (!useBrandVersionFilteringRule)
            {
                //if the version filtering rules are not setup, add the brands as usual.

                //Setup Brand Configurator PK versions.
                if (versioninfo.BrandPKVersionInformation != null)
                {
                    // Brand PK versions already carried in versioninfo are preferred; da is
                    // queried by configurator type and PK version only when they are absent.
                    foreach (int key in versioninfo.BrandPKVersionInformation.Keys)
                    {
                        IConfig.AddBrandPKVersion(key, versioninfo.BrandPKVersionInformation[key]);
                    }
                }
                else
                {
                    foreach (KeyValuePair<int, int> kvpair in da.GetBrandPKVersions(versioninfo.ConfiguratorType, versioninfo.PKVersion))
                    {
                        IConfig.AddBrandPKVersion(kvpair.Key, kvpair.Value);
                    }
                }

                // A non-null IConfigND receives PKDLLInfo through its own property; otherwise
                // IConfig receives PKVersionXML.
                if (IConfigND != null)
                {
                    IConfigND.PKVersionXMLNoDomain = versioninfo.PKDLLInfo;
                }
                else
                {
                    IConfig.PKVersionXML = versioninfo.PKVersionXML;
                }
            }

            // These assignments run on both paths, so IConfig must never be null.
            IConfig.CompiledPKDLLType = versioninfo.CompiledPKDLLType;
            IConfig.ConfiguratorType = versioninfo.ConfiguratorType;
            IConfig.CurrentVersion = versioninfo.Version;
            IConfig.CurrentVersionNumber = versioninfo.VersionNumber;
            IConfig.ConfiguratorID = versioninfo.ConfiguratorID;
            IConfig.PrivatePath = versioninfo.WorkingPath;
            IConfig.PKVersionNumber = versioninfo.PKVersion;
            // The brand ID is stored even when negative.
            IConfig.CurrentBrandID = iBrandID;
            // The stored numeric value is cast straight to the WeltaRia enum, so both enums must
            // use the same numbers.
            IConfig.LocalDataAccessType = (WeltaRia.LocalDataAccessTypes)versioninfo.LocalDataAccessType;
        }

        /// <summary>
        /// Collects the promotion IDs the configurator must load. The quote's promotion comes first
        /// when it is positive, followed by all applied promotions on the line, but these are added
        /// only for a manufacturer user on a quote that has a FirstOrderDate. No duplicates are
        /// removed, and the list is empty when neither case applies.
        /// </summary>
        public static List<int> PreloadForcedPromotions(ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster)
        {
            var forcedPromotionIDs = new List<int>();

            // always preload the quote promo
            if (quote != null && quote.PromotionID > 0)
            {
                forcedPromotionIDs.Add(quote.PromotionID);
            }

            // FirstOrderDate greater than DateTime.MinValue is used as the test that the quote has
            // been ordered.
            if (lineItemMaster != null && appObject != null && appObject.User != null && appObject.User.Manufacturer && quote != null && quote.FirstOrderDate > DateTime.MinValue)
            {
                var appliedPromotions = lineItemMaster.GetAllAppliedPromotions();
                if (appliedPromotions != null)
                {
                    forcedPromotionIDs.AddRange(appliedPromotions.GetPromotionIDs());
                }
            }
            return forcedPromotionIDs;
        }

        /// <summary>
        /// Records that a PK version was used. In a terminal session with the shared app folder
        /// enabled, it writes a file next to the PK. Otherwise it updates the local data record
        /// through oLDA, and it does nothing when oLDA is null.
        /// </summary>
        private void UpdatePKLastAccessed(Guid versionID, string configuratorPath, int pkVersion)
        {
            if (m_oAppConfig != null && m_oAppConfig.UseSharedAppFolderForTerminalServices && TerminalServer.IsTerminalSession())
            {
                //Try to create the file using the configurator path and the PK version number
                var fileName = configuratorPath + "\\PK" + pkVersion + "\\pk_access.txt";
                // Example: configuratorPath "cfg" and pkVersion 12 give "cfg\PK12\pk_access.txt".
                // The content is today's date in invariant yyyy-MM-dd form, replacing whatever was
                // in the file.
                TryWriteFile(fileName, DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
            }
            else if (oLDA != null)
            {
                //Try to update the record in the DB.
                oLDA.UpdatePKLastAccessed(versionID);
            }
        }

        /// <summary>
        /// Writes one line to the file and swallows every exception from opening, writing or
        /// closing, so a missing folder or a locked file leaves no trace.
        /// </summary>
        private void TryWriteFile(string fileName, string data)
        {
            StreamWriter writer = null;
            try
            {
                // false means the file is overwritten, not appended to.
                writer = new StreamWriter(fileName, false);
                writer.WriteLine(data);
            }
            catch
            { }
            finally
            {
                try
                {
                    if (writer != null)
                    {
                        writer.Close();
                    }
                }
                catch
                { }
            }
        }

        /// <summary>
        /// UseAppDomain decides where the instance is created. dom is non-null only on the
        /// AppDomain path, and the caller must pass it to Cleanup so the domain gets unloaded.
        /// </summary>
        private WeltaRia.IConfigurator CreateConfigurator(CommonLibrary.ConfiguratorStruct versioninfo, out AppDomain dom)
        {
            dom = null;
            bool useBoxedAssemblyPath = false;

            if (UseAppDomain((ConfiguratorTypes)versioninfo.ConfiguratorType, versioninfo.Version, (IncrementalPKTypes)versioninfo.IncrementalPKType, ref useBoxedAssemblyPath))
            {
                return CreateConfiguratorInAppDomain(versioninfo, out dom);
            }
            else
            {
                return CreateConfiguratorWithoutAppDomain<IConfigurator>(versioninfo);
            }
        }

        /// <summary>
        /// Always creates the instance in the current domain, so no AppDomain is returned.
        /// </summary>
        private WeltaRia.IConfiguratorNoDomain CreateConfigurator(CommonLibrary.ConfiguratorStruct versioninfo)
        {
            //AppDomains can not be used here. Object creation requires us to use binary serialization and components require UI elements such as C1FlexGrid.
            return CreateConfiguratorWithoutAppDomain<IConfiguratorNoDomain>(versioninfo);
        }

        /// <summary>
        /// Creates a new AppDomain rooted at the configurator's DLL folder and first constructs the
        /// "&lt;type&gt;AssemblyResolver" class from the same assembly. It then creates the
        /// configurator and unwraps it to a proxy. On any failure it picks a message for the stage
        /// that failed, unloads the domain and throws.
        /// </summary>
        private ParadigmPlus.IConfigurator CreateConfiguratorInAppDomain(CommonLibrary.ConfiguratorStruct versioninfo, out AppDomain dom)
        {
            AppDomainSetup setup;
            string path;
            string dllPath;
            bool brokePath;
            bool overrideConfigFilePath;
            GetPaths(versioninfo, out dllPath, out path, out brokePath, out overrideConfigFilePath);

            var testPath = Path.Combine(dllPath, versioninfo.AssemblyName);
            dom = null;
            // ConfiguratorClasses.Secondary selects SecondaryClassName; any other value uses
            // ClassName.
            var sTypeName = (versioninfo.ClassToLoad == CommonLibrary.ConfiguratorClasses.Secondary) ? versioninfo.SecondaryClassName : versioninfo.ClassName;

            var executingAssemblyPath = new FileInfo(Assembly.GetExecutingAssembly().Location).Directory.FullName;

            object oInstance = null;
            Exception exception = null;
            try
            {
                // Create the AppDomain
                setup = new AppDomainSetup();
                setup.ApplicationBase = dllPath;
                // A new GUID in the name makes each domain name unique, even for the same
                // configurator.
                dom = AppDomain.CreateDomain("Configurator" + Guid.NewGuid().ToString(), null, setup);

                // The resolver is built in the new domain with the host's directory and the
                // working paths of the other configurators, before the configurator type is
                // created; its handle is not kept.
                dom.CreateInstanceFrom(testPath, sTypeName + "AssemblyResolver", false, System.Reflection.BindingFlags.Default, null, new object[] {
                    executingAssemblyPath,
                    GetWorkingPathsFromAllConfigurators(versioninfo.WorkingPath)
                }, null, null);

                // Instantiate the configurator into the new app domain
                oInstance = dom.CreateInstanceFrom(testPath, sTypeName).Unwrap();

                // A null from Unwrap falls through to the error path with the class-creation
                // message.
                if (oInstance != null)
                {
                    // A proxy that does not implement IConfigurator throws here. oInstance is
                    // already set, so the catch leads to the cast message.
                    WeltaRia.IConfigurator iConfig = (WeltaRia.IConfigurator)oInstance;
                    iConfig.DestoryControlsInDispose = true;// we should always have this on when we call dispose to make sure the controlls created by Configurator are destoryed and their memory released.
                    return iConfig;
                }
            }
            catch (Exception ex)
            {
                exception = ex;
            }

            //not sure what happened, error out.
            string exceptionMessage;
            // Stage example: CreateDomain throws, so dom is null and the domain message is used. A
            // null instance gives the class message, and a failed cast gives the cast message.
            if (dom == null)
            {
                exceptionMessage = CallParadigmResources.Strings.LoadFailedMessageForAppDomain;
            }
            else if (oInstance == null)
            {
                exceptionMessage = CallParadigmResources.Strings.LoadFailedMessageForClassInAppDomain;
            }
            else
            {
                exceptionMessage = CallParadigmResources.Strings.LoadFailedMessageForCastInAppDomain;
            }

            // Format arguments are {0} DLL folder, {1} host folder, {2} type name and {3}
            // interface name.
            exceptionMessage = string.Format(exceptionMessage, dllPath, executingAssemblyPath, sTypeName, typeof(IConfigurator).Name);

            // Unload errors are ignored so that the ApplicationException below is still thrown.
            // Setting dom to null leaves the caller's out value null.
            if (dom != null)
            {
                try
                {
                    AppDomain.Unload(dom);
                }
                catch
                { }
                dom = null;
            }

            // The inner exception is null when nothing threw, such as when Unwrap returned null.
            throw new ApplicationException(exceptionMessage, exception);
        }

        /// <summary>
        /// If GetPaths reports an override path, the assembly is loaded from its full file path.
        /// Otherwise the working path is handed to PrivateBinPathManager and the assembly is loaded
        /// by name. The type is created with a case-insensitive name match and cast to T; any
        /// failure becomes an ApplicationException with a message for the stage that failed.
        /// </summary>
        private T CreateConfiguratorWithoutAppDomain<T>(CommonLibrary.ConfiguratorStruct versioninfo) where T : class
        {
            //dynamically create instance
            bool fileReferenced;
            string assemblyName;
            bool brokePath;
            bool overrideConfigFilePath;
            string path;
            string dllPath;
            GetPaths(versioninfo, out dllPath, out path, out brokePath, out overrideConfigFilePath);
            if (brokePath)
            {
                // Combined with the override folder, the file can be loaded even outside the
                // host's probing paths.
                assemblyName = Path.Combine(dllPath, versioninfo.AssemblyName);
                fileReferenced = true;
            }
            else
            {
                fileReferenced = false;
                // Called before Assembly.Load, which is given only a name and no folder.
                PrivateBinPathManager.AddPrivateBinPath(versioninfo.WorkingPath);
                assemblyName = versioninfo.AssemblyName;
                // Example: "Windows.dll" becomes "Windows", because Assembly.Load expects a name,
                // not a file name.
                if (assemblyName.EndsWith(".dll", StringComparison.InvariantCultureIgnoreCase))
                {
                    assemblyName = assemblyName.Substring(0, assemblyName.Length - 4);
                }
            }

            var sTypeName = (versioninfo.ClassToLoad == CommonLibrary.ConfiguratorClasses.Secondary) ? versioninfo.SecondaryClassName : versioninfo.ClassName;

            Exception exception = null;
            Assembly assembly = null;
            object oInstance = null;
            try
            {
                // Create the Assembly
                assembly = fileReferenced ? Assembly.LoadFrom(assemblyName) : Assembly.Load(assemblyName);
                if (assembly != null)
                {
                    // true makes the type name match ignore case.
                    oInstance = assembly.CreateInstance(sTypeName, true);
                    if (oInstance != null)
                    {
                        // A wrong type throws InvalidCastException here; the catch then leads to
                        // the cast message, because both assembly and oInstance are set.
                        return (T)oInstance;
                    }
                }
            }
            catch (Exception ex)
            {
                exception = ex;
            }

            //not sure what happened, error out.
            string exceptionMessage;
            // Six messages in all: the failed stage (load, create or cast) crossed with whether a
            // file path or a name was used.
            if (assembly == null)
            {
                if (fileReferenced)
                {
                    exceptionMessage = CallParadigmResources.Strings.LoadFailedMessageForAssemblyPath;
                }
                else
                {
                    exceptionMessage = CallParadigmResources.Strings.LoadFailedMessageForAssemblyName;
                }
            }
            else if (oInstance == null)
            {
                if (fileReferenced)
                {
                    exceptionMessage = CallParadigmResources.Strings.LoadFailedMessageForClassInAssemblyPath;
                }
                else
                {
                    exceptionMessage = CallParadigmResources.Strings.LoadFailedMessageForClassInAssemblyName;
                }
            }
            else
            {
                if (fileReferenced)
                {
                    exceptionMessage = CallParadigmResources.Strings.LoadFailedMessageForCastInAssemblyPath;
                }
                else
                {
                    exceptionMessage = CallParadigmResources.Strings.LoadFailedMessageForCastInAssemblyName;
                }
            }

            // Format arguments are {0} assembly name or path, {1} working path, {2} type name, {3}
            // loaded location or null, and {4} the target type name.
            exceptionMessage = string.Format(exceptionMessage, assemblyName, versioninfo.WorkingPath, sTypeName, assembly != null ? assembly.Location : null, typeof(T).Name);

            throw new ApplicationException(exceptionMessage, exception);
        }

        /// <summary>
        /// Sets exactly one of configurator and configuratorNoDomain on return; domain can be
        /// non-null only with configurator. ThrowIfUnableToUseAppDomain runs before anything is
        /// created.
        /// </summary>
        private void RetrieveConfigurator(ConfiguratorStruct versioninfo, out WeltaRia.IConfiguratorNoDomain configuratorNoDomain, out WeltaRia.IConfigurator configurator, out AppDomain domain)
        {
            bool useConfiguratorWithAppDomainInt = UseAppDomainInterface(versioninfo);
            ThrowIfUnableToUseAppDomain(useConfiguratorWithAppDomainInt);
            if (useConfiguratorWithAppDomainInt)
            {
                configuratorNoDomain = null;
                domain = null;
                configurator = RetrieveConfigurator(versioninfo, ref domain);
            }
            else
            {
                configurator = null;
                domain = null;
                configuratorNoDomain = RetrieveConfigurator(versioninfo);
            }
        }

        /// <summary>
        /// When the IConfigurator path was taken, the instance is wrapped so that callers can
        /// always use configuratorNoDomain. The flag lets SetupConfigurator know a wrapper is in
        /// use, and CleanupIfNeeded then disposes the inner configurator instead of the wrapper.
        /// </summary>
        private void RetrieveConfiguratorWithWrapper(ConfiguratorStruct versioninfo, out WeltaRia.IConfiguratorNoDomain configuratorNoDomain, out WeltaRia.IConfigurator configurator, out AppDomain domain, out bool useSeparateAppDomainInterface)
        {
            useSeparateAppDomainInterface = false;
            RetrieveConfigurator(versioninfo, out configuratorNoDomain, out configurator, out domain);
            if (configuratorNoDomain == null && configurator != null)
            {
                useSeparateAppDomainInterface = true;
                configuratorNoDomain = new WrapConfiguratorInterface(configurator);
            }
        }

        /// <summary>
        /// Whatever dom held before is replaced by the out value from CreateConfigurator.
        /// </summary>
        private WeltaRia.IConfigurator RetrieveConfigurator(ConfiguratorStruct versioninfo, ref AppDomain dom)
        {
            return CreateConfigurator(versioninfo, out dom);
        }

        private WeltaRia.IConfiguratorNoDomain RetrieveConfigurator(ConfiguratorStruct versioninfo)
        {
            return CreateConfigurator(versioninfo);
        }

        /// <summary>
        /// The base folder comes from CenterPointOverridePath first, then the debug app path, then
        /// the folder of the executing assembly. Both override flags are true only for the first
        /// two. Example: base "C:\app" and WorkingPath "Cfg\V1" give "C:\app\Cfg\V1"; Path.Combine
        /// ignores the base when WorkingPath is rooted.
        /// </summary>
        private void GetPaths(ConfiguratorStruct versioninfo, out string dllPath, out string pkPath, out bool overrideDllPath, out bool overrideConfigFilePath)
        {
            string exeLocation;
            if (!string.IsNullOrEmpty(CenterPointOverridePath))
            {
                overrideDllPath = true;
                overrideConfigFilePath = true;
                exeLocation = CenterPointOverridePath;
            }
            else if (m_oAppConfig != null && !string.IsNullOrEmpty(m_oAppConfig.DebugAppPath))
            {
                overrideDllPath = true;
                overrideConfigFilePath = true;
                exeLocation = m_oAppConfig.DebugAppPath;
            }
            else
            {
                overrideDllPath = false;
                overrideConfigFilePath = false;
                exeLocation = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            }

            dllPath = Path.Combine(exeLocation, versioninfo.WorkingPath);
            // The PK path is always the same folder as the DLL path.
            pkPath = dllPath;
        }

        /// <summary>
        /// Returns the working path of every cached configurator except the excluded one, for the
        /// AppDomain assembly resolver. Duplicates are kept, and the list is empty when the cache
        /// is null.
        /// </summary>
        private List<string> GetWorkingPathsFromAllConfigurators(string excludedPath)
        {
            List<string> workingPaths = new List<string>();
            if (m_oConfiguratorsToVersions != null)
            {
                foreach (ConfiguratorStruct version in m_oConfiguratorsToVersions.Values)
                {
                    // Exact, case-sensitive string comparison, so "Cfg" and "cfg" count as
                    // different paths.
                    if (excludedPath != version.WorkingPath)
                    {
                        workingPaths.Add(version.WorkingPath);
                    }
                }
            }
            return workingPaths;
        }

        /// <summary>
        /// Runs UpdateLI on every line item. Lines flagged UpdateLine are taken out of the list and
        /// put back at the same index, so the possibly replaced object keeps its place. Does
        /// nothing for a null master.
        /// </summary>
        private void UpdateLIs(clsLineItemMaster oIM, Guid gClientID, bool KeepPrices, bool KeepCustomerPrices = false)
        {
            if (oIM == null)
            {
                return;
            }

            // The list is the same length after each pass, because every Remove is followed by an
            // Insert, so index i stays in step.
            for (int i = 0; i < oIM.LineItemCount(); ++i)
            {
                var lineitem = (clsLineItem)oIM.LineItems[i];

                if (lineitem.UpdateLine)
                {
                    oIM.LineItems.Remove(lineitem);
                    UpdateLI(ref lineitem, gClientID, KeepPrices, KeepCustomerPrices, oIM.BrandID, null);
                    // Customer assessment lines keep the flag set and are updated again on later
                    // calls.
                    if (lineitem.ConfiguratorType != ConfiguratorTypes.CustomerAssessment)
                    {
                        //Keep Updating Line bit until assessment exp is finalized.
                        lineitem.UpdateLine = false;
                    }
                    oIM.LineItems.Insert(i, lineitem);
                }
                else
                {
                    UpdateLI(ref lineitem, gClientID, KeepPrices, KeepCustomerPrices, oIM.BrandID, null);
                }
            }
        }

        /// <summary>
        /// When a wrapped IConfigurator exists, only the inner configurator and its domain are
        /// cleaned up, so the wrapper is not disposed a second time. A plain no-domain instance is
        /// disposed on its own.
        /// </summary>
        private void CleanupIfNeeded(WeltaRia.IConfiguratorNoDomain configuratorNoDomain, WeltaRia.IConfigurator configurator, AppDomain domain)
        {
            if (configurator != null || domain != null)
            {
                Cleanup(configurator, domain);
            }
            if (configuratorNoDomain != null && configurator == null)
            {
                Cleanup(configuratorNoDomain);
            }
        }

        /// <summary>
        /// Disposes the configurator, then the query broker field, then unloads the domain. Unlike
        /// CreateConfiguratorInAppDomain, an exception from Unload is not caught here.
        /// </summary>
        private void Cleanup(WeltaRia.IConfigurator IConfig, AppDomain dom)
        {
            if (IConfig != null)
            {
                IConfig.Dispose();
            }
            if (m_oAppDomainQueryBroker != null)
            {
                // The broker is disposed but the field keeps its reference.
                m_oAppDomainQueryBroker.Dispose();
            }
            if (dom != null)
            {
                AppDomain.Unload(dom);
            }
        }

        private void Cleanup(WeltaRia.IConfiguratorNoDomain IConfig)
        {
            if (IConfig != null)
            {
                IConfig.Dispose();
            }
        }

        /// <summary>
        /// When both are set, as in the wrapper case, the IConfigurator overload is chosen.
        /// </summary>
        private void UpdateStateAfterConfigurator(WeltaRia.IConfiguratorNoDomain configuratorNoDomain, WeltaRia.IConfigurator configurator, bool checkForceQuoteSpecialOrderApproval = false)
        {
            if (configurator != null)
            {
                UpdateStateAfterConfigurator(configurator, checkForceQuoteSpecialOrderApproval);
            }
            else if (configuratorNoDomain != null)
            {
                UpdateStateAfterConfigurator(configuratorNoDomain, checkForceQuoteSpecialOrderApproval);
            }
        }

        /// <summary>
        /// Copies the performance data, test codes and the quote's special order approval back from
        /// a no-domain configurator.
        /// </summary>
        private void UpdateStateAfterConfigurator(WeltaRia.IConfiguratorNoDomain configurator, bool checkForceQuoteSpecialOrderApproval)
        {
            // When no performance info is available, sPerformanceData keeps its earlier value.
            if (configurator.PerformanceInfoNoDomain != null)
            {
                sPerformanceData = configurator.PerformanceInfoNoDomain.GetSerialization();
            }

            MergeTestCodes(configurator);

            // Tri-state: No clears approval, Yes sets it, and any other value leaves the quote
            // unchanged.
            if (checkForceQuoteSpecialOrderApproval && m_oQuote != null)
            {
                if (configurator.ForceQuoteSpecialOrderApproval == ZALDETIA.CommonLibrary.QuoteSpecialOrderApprovalChanges.No)
                {
                    m_oQuote.SpecialOrderApproval = false;
                }
                else if (configurator.ForceQuoteSpecialOrderApproval == ZALDETIA.CommonLibrary.QuoteSpecialOrderApprovalChanges.Yes)
                {
                    m_oQuote.SpecialOrderApproval = true;
                }
            }
        }

        /// <summary>
        /// Same as the no-domain overload, except that PerformanceInfo is assigned directly, so
        /// sPerformanceData is overwritten even when it is null.
        /// </summary>
        private void UpdateStateAfterConfigurator(WeltaRia.IConfigurator configurator, bool checkForceQuoteSpecialOrderApproval = false)
        {
            sPerformanceData = configurator.PerformanceInfo;
            MergeTestCodes(configurator);

            if (checkForceQuoteSpecialOrderApproval && m_oQuote != null)
            {
                if (configurator.ForceQuoteSpecialOrderApproval == ZALDETIA.CommonLibrary.QuoteSpecialOrderApprovalChanges.No)
                {
                    m_oQuote.SpecialOrderApproval = false;
                }
                else if (configurator.ForceQuoteSpecialOrderApproval == ZALDETIA.CommonLibrary.QuoteSpecialOrderApprovalChanges.Yes)
                {
                    m_oQuote.SpecialOrderApproval = true;
                }
            }
        }

        /// <summary>
        /// Returns the struct for the current version, or, when useLatestPK is set and the cache
        /// has this configurator ID, the cached latest version instead. The requested class is then
        /// set on the result of Clone, not on currentVersion or the cache entry.
        /// </summary>
        private CommonLibrary.ConfiguratorStruct ObtainConfiguratorStruct(CommonLibrary.ConfiguratorStruct currentVersion, bool useLatestPK, CommonLibrary.ConfiguratorClasses configuratorClassToLoad = CommonLibrary.ConfiguratorClasses.Primary)
        {
            ZALDETIA.CommonLibrary.ConfiguratorStruct versioninfo = currentVersion.Clone();

            //Respect latest PK if a hashtable of latest PK versions is present.
            if (m_oConfiguratorsToVersions != null & useLatestPK)
            {
                Guid gConfiguratorID = versioninfo.ConfiguratorID;
                if (m_oConfiguratorsToVersions.ContainsKey(gConfiguratorID))
                {
                    versioninfo = ((ZALDETIA.CommonLibrary.ConfiguratorStruct)m_oConfiguratorsToVersions[gConfiguratorID]).Clone();
                }
            }

            versioninfo.ClassToLoad = configuratorClassToLoad;
            return versioninfo;
        }

        /// <summary>
        /// Checks the line for the normal, non-assessment mode.
        /// </summary>
        private bool ValidData(CommonLibrary.Quotation.clsLineItemMaster oLIM)
        {
            return ValidData(oLIM, ParadigmPlus.AssessmentModes.No);
        }

        /// <summary>
        /// Returns false for a null line. It also returns false for a WindowAndDoor configurator
        /// whose needed unit configuration is missing. Any other type, or version info that is not
        /// found, counts as valid.
        /// </summary>
        private bool ValidData(CommonLibrary.Quotation.clsLineItemMaster oLIM, WeltaRia.AssessmentModes ForAssessment)
        {
            if (oLIM == null)
            {
                return false;
            }

            // If there is an assessment and no configuration (regular or assessment), switch to pre configure
            if (oLIM.HasAssessmentWithoutConfiguration() && ForAssessment == ParadigmPlus.AssessmentModes.No)
            {
                ForAssessment = ParadigmPlus.AssessmentModes.PreConfigure;
            }

            bool ValidData = true;

            // In an assessment mode, the version comes from the touch quote's assessment
            // configurator, not from the line.
            Guid gConfigurator = ForAssessment.IsTrue() ? oLIM.TouchQuote.AssessmentConfiguratorVersion : oLIM.ConfiguratorVersion;

            CommonLibrary.ConfiguratorStruct configurator;
            // Local data access is used when present; oDA is used only without it.
            if (oLDA != null)
            {
                configurator = oLDA.GetVersionInfo(gConfigurator);
            }
            else
            {
                configurator = oDA.GetVersionInfo(gConfigurator);
            }

            if (configurator != null && configurator.ConfiguratorType == (int)CommonLibrary.ConfiguratorTypes.WindowAndDoor)
            {
                bool hasNoConfigInfo;
                if (ForAssessment.IsTrue())
                {
                    hasNoConfigInfo = !oLIM.TouchQuote.HasAssessmentUnitConfiguration();
                }
                else
                {
                    // A null or zero-length native unit configuration both mean the data was not
                    // retrieved.
                    hasNoConfigInfo = oLIM.UnitConfigurationNative == null || oLIM.UnitConfigurationNative.Length == 0;
                }

                if (hasNoConfigInfo)
                {
                    ValidData = false;    // Data not yet retrieved.
                }
            }

            return ValidData;
        }

        /// <summary>
        /// Returns the window group report XML for a line, or an empty string when ValidData fails.
        /// It always uses the IConfigurator path with a possible AppDomain and cleans up after the
        /// call.
        /// </summary>
        public string GetWindowGroupReportXML(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM)
        {
            if (!ValidData(oLIM))
            {
                return string.Empty;
            }

            string htmlInfo = string.Empty;
            string lineItemMasterBinaryString = null;
            // Service lines are removed only while the line is serialized. They are restored
            // before the configurator runs, so oLIM keeps them.
            var lineItemService = oLIM.RemoveServiceLines();
            lineItemMasterBinaryString = oLIM.GetSerialization();
            oLIM.RestoreServiceLines(lineItemService);

            ZALDETIA.CommonLibrary.ConfiguratorStruct versionInfo = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, oLIM.ConfiguratorClass);

            WeltaRia.IConfigurator IConfig;
            AppDomain dom = null;
            IConfig = RetrieveConfigurator(versionInfo, ref dom);

            // Called with Guid.Empty for the client and a flag for whether a domain was created.
            SetupConfigurator(IConfig, versionInfo, Guid.Empty, false, false, false, false, DateTime.MinValue, oLIM.BrandID, false, dom != null, null, null, false, false, null, null, null, null);

            htmlInfo = IConfig.GetWindowGroupReportingXML(lineItemMasterBinaryString);
            UpdateStateAfterConfigurator(IConfig, false);

            Cleanup(IConfig, dom);
            return htmlInfo;
        }
        /// <summary>
        /// Gets the latest unit configuration into the quote when the service a line was not upgraded with a PK.
        /// </summary>
        /// <param name="oLIM">The line to retrieve.</param>
        /// <param name="KeepPrices">True if the current prices should be kept, otherwise false.</param>
        /// <param name="KeepCustomerPices">True if the current customer prices should be kept, otherwise false.</param>
        /// <returns>True if the configuration and prices were retrieved, otherwise false.</returns>
        private bool AcquireDataFromLatestPK(ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, bool KeepPrices, bool KeepCustomerPices)
        {
            // Stays true when the gate below fails or the line already has the latest version, so
            // only a failed price update returns false. The gate requires a service order child
            // quote with EditServiceLinesWithOriginalPK enabled.
            var success = true;
            //If we're creating a service quote and the config setting is not set, do not get the latest unit configuration into the quote.
            if (oLIM != null && m_oQuote != null && m_oQuote.ChildType == ChildQuoteTypes.ServiceOrder && m_oAppConfig != null && m_oAppConfig.EditServiceLinesWithOriginalPK)
            {
                // Always asks for the latest PK and the Primary class, whatever m_bUseLatestPK
                // holds.
                ZALDETIA.CommonLibrary.ConfiguratorStruct versionInfoForLatestPK = ObtainConfiguratorStruct(oCS, true, ConfiguratorClasses.Primary);
                if (oLIM.ConfiguratorVersion != versionInfoForLatestPK.Version)
                {
                    // The price update runs on a copy rebuilt from the line's serialization, so
                    // oLIM itself changes only through SyncServiceData.
                    clsLineItemMaster LatestPKItem = new clsLineItemMaster();
                    LatestPKItem.LoadSerialization(oLIM.GetSerialization());
                    LatestPKItem.SetOriginalID();

                    string ChangesXML = null;  //Not Needed.
                    // The changes XML is thrown away; only the success flag is used.
                    success = UpdatePrice(ref LatestPKItem, KeepPrices, KeepCustomerPices, true, ref ChangesXML, false);
                    
                    if (success)
                    {
                        oLIM.SyncServiceData(LatestPKItem);
                    }
                }
            }

            return success;
        }

        /// <summary>
        /// Returns false without creating a configurator when ValidData fails. Otherwise it creates
        /// the configurator, sets it up for the quote's client, runs the operation, copies state
        /// back and always cleans up.
        /// </summary>
        public bool NewLineItemMasterFromStockUnit(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, bool UseLocalSKUDataAccess, string SKUDataAccessSetupString)
        {
            bool success = false;
            if (ValidData(oIM))
            {
                ZALDETIA.CommonLibrary.ConfiguratorStruct versionInfo = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, oIM.ConfiguratorClass);

                WeltaRia.IConfiguratorNoDomain IConfigNoDom;
                WeltaRia.IConfigurator IConfig;
                AppDomain dom;
                bool useSeparateAppDomainInterface;
                RetrieveConfiguratorWithWrapper(versionInfo, out IConfigNoDom, out IConfig, out dom, out useSeparateAppDomainInterface);
                try
                {
                    // This overload also receives the wrapper flag, so it knows whether
                    // IConfigNoDom wraps an IConfigurator.
                    SetupConfigurator(IConfigNoDom, IConfig, useSeparateAppDomainInterface, versionInfo, GetQuoteClientID(), false, false, false, true, oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, false, dom != null, null, null, false, false, null, null, null, null);

                    success = IConfigNoDom.NewLineItemMasterFromStockUnit(ref oIM);
                    UpdateStateAfterConfigurator(IConfigNoDom, IConfig, false);
                }
                finally
                {
                    // Runs even if setup or the operation throws, so the configurator is disposed
                    // and any AppDomain unloaded.
                    CleanupIfNeeded(IConfigNoDom, IConfig, dom);
                }

                //Only update if config was successful and lineitem is non-null.
                if (oIM != null & success)
                {
                    // Checked after the call because the ref parameter may have been replaced or
                    // set to null.
                    oIM.LastPKModification = GetCurrentTime();
                }
            }
            return success;
        }

        /// <summary>
        /// Unlike NewLineItemMasterFromStockUnit there is no ValidData check, and oIM must be
        /// non-null because its ConfiguratorClass is read first. HashCodes stays null unless the
        /// configurator sets it.
        /// </summary>
        public bool NewStockUnitLineItemMaster(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, out ZALDETIA.CommonLibrary.StockUnits.StockUnitHashCodeList HashCodes)
        {
            bool success = false;
            HashCodes = null;


            ZALDETIA.CommonLibrary.ConfiguratorStruct versionInfo = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, oIM.ConfiguratorClass);

            WeltaRia.IConfiguratorNoDomain IConfigNoDom;
            WeltaRia.IConfigurator IConfig;
            AppDomain dom;
            bool useSeparateAppDomainInterface;
            RetrieveConfiguratorWithWrapper(versionInfo, out IConfigNoDom, out IConfig, out dom, out useSeparateAppDomainInterface);
            try
            {
                SetupConfigurator(IConfigNoDom, IConfig, useSeparateAppDomainInterface, versionInfo, GetQuoteClientID(), false, false, false, true, oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, false, dom != null, null, null, false, false, null, null, null, null);

                success = IConfigNoDom.NewStockUnitLineItemMaster(ref oIM, out HashCodes);
                UpdateStateAfterConfigurator(IConfigNoDom, IConfig, false);
            }
            finally
            {
                CleanupIfNeeded(IConfigNoDom, IConfig, dom);
            }
            return success;
        }

        /// <summary>
        /// Same flow as NewStockUnitLineItemMaster, except that PKVendorID and the line itself are
        /// also passed to SetupConfigurator.
        /// </summary>
        public bool EditStockUnitLineItemMaster(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, out ZALDETIA.CommonLibrary.StockUnits.StockUnitHashCodeList HashCodes, int? PKVendorID)
        {
            bool success = false;
            HashCodes = null;


            ZALDETIA.CommonLibrary.ConfiguratorStruct versionInfo = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, oIM.ConfiguratorClass);

            WeltaRia.IConfiguratorNoDomain IConfigNoDom;
            WeltaRia.IConfigurator IConfig;
            AppDomain dom;
            bool useSeparateAppDomainInterface;
            RetrieveConfiguratorWithWrapper(versionInfo, out IConfigNoDom, out IConfig, out dom, out useSeparateAppDomainInterface);
            try
            {
                SetupConfigurator(IConfigNoDom, IConfig, useSeparateAppDomainInterface, versionInfo, GetQuoteClientID(), false, false, false, true, oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, false, dom != null, PKVendorID, oIM, false, false, null, null, null, null);

                success = IConfigNoDom.EditStockUnitLineItemMaster(ref oIM, out HashCodes);
                UpdateStateAfterConfigurator(IConfigNoDom, IConfig, false);
            }
            finally
            {
                CleanupIfNeeded(IConfigNoDom, IConfig, dom);
            }
            return success;
        }

        /// <summary>
        /// Packs the ref and out arguments into a parameter object, calls the overload that takes
        /// it, and copies the results back.
        /// </summary>
        public bool UpdateStockUnitProductKnowledge(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oIM, ref string ChangesXML, out ZALDETIA.CommonLibrary.StockUnits.StockUnitHashCodeList HashCodes, out ZALDETIA.CommonLibrary.NameValue.clsNameValueVisibleList[] OverridePriceModsPerLine, bool ForceSaveSKUs, int? PKVendorID)
        {
            var param = new CallConfiguratorUpdateStockUnitPKParams();
            param.LineItemMaster = oIM;
            param.ChangesXml = ChangesXML;
            param.PKVendorID = PKVendorID;

            bool success = UpdateStockUnitProductKnowledge(param, ForceSaveSKUs);

            // Copied back whether or not the call succeeded, so oIM and ChangesXML take whatever
            // values the parameter object holds.
            oIM = param.LineItemMaster;
            ChangesXML = param.ChangesXml;
            HashCodes = param.HashCodes;
            OverridePriceModsPerLine = param.OverridePriceModsPerLine;

            return success;
        }
    }
}
