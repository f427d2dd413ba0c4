/*
 * Loads translation data for the configurator version named by the application object.
 * LoadTranslations checks the PK version files, then has a CallConfigurator built with no
 * programming points or quote load the translations. It throws only when the version check fails.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.CallOldParadigm
{
    public class LoadTranslationsData
    {
        private clsApplicationObject m_oAppObject;

        public LoadTranslationsData(clsApplicationObject AppObject)
        {
            this.m_oAppObject = AppObject;
        }

        public void LoadTranslations()
        {
            ConfiguratorStruct oCS = this.m_oAppObject.LocalDataAccess.GetVersionInfo(this.m_oAppObject.VersionIDNoAppDomain);
            if (this.m_oAppObject.LocalDataAccess.CheckForPKVersion(oCS.ConfiguratorID, oCS.PKVersion, false, true, null))
            {
                //This is a hack to pass in the additional data needed.
                CallConfigurator oCallConfigurator = new CallConfigurator(oCS, this.m_oAppObject, null, null, null);

                // No result is checked here, so failures inside this call surface only as
                // exceptions from it.
                oCallConfigurator.LoadTranslationsData();
            }
            else
            {
                throw new System.Exception("Translation loading could not be performed because the current PK version is missing required files.");
            }
        }
    }
}
