/*
 * Builds the configurator PK cache for the version named by the application object. LoadCache
 * reads that version's configurator info, checks that the PK version files are present, then
 * creates a CallConfigurator with no programming points or quote and asks it to create the cache.
 * It throws when the version check fails or when cache creation reports false.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.CallOldParadigm
{
    public class LoadConfiguratorPKCache
    {
        private clsApplicationObject m_oAppObject;

        public LoadConfiguratorPKCache(clsApplicationObject AppObject)
        {
            this.m_oAppObject = AppObject;
        }

        public void LoadCache()
        {
            ConfiguratorPKCacheList oReturnedConfiguratorPKCacheList = new ConfiguratorPKCacheList();

            // The version comes from VersionIDNoAppDomain, the same source the translation and
            // preload loaders use.
            ConfiguratorStruct oCS = this.m_oAppObject.LocalDataAccess.GetVersionInfo(this.m_oAppObject.VersionIDNoAppDomain);
            if (this.m_oAppObject.LocalDataAccess.CheckForPKVersion(oCS.ConfiguratorID, oCS.PKVersion, false, true, null))
            {

                //This is a hack to pass in the additional data needed.
                CallConfigurator oCallConfigurator = new CallConfigurator(oCS, this.m_oAppObject, null, null, null);

                // A false result is turned into an exception, so callers see success only when the
                // cache was created.
                bool cRet = oCallConfigurator.CreatePKCache();
                if (cRet==false) {
                    throw new System.Exception("The cache could not be loaded. The cache cannot be used if each run of the configurator uses its own app domain.");
                }
            }
            else
            {
                throw new System.Exception("The cache could not be loaded because the current PK version is missing required files.");
            }
        }
    }
}
