/*
 * Preloads configurator data for the version named by the application object. Preload checks the
 * PK version files, then builds a CallConfigurator with a placeholder quote from GetDummyQuote and
 * calls PreloadData, throwing if the check fails.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CallOldParadigm
{
    public class PreloadConfiguratorData
    {
        private clsApplicationObject m_oAppObject;

        public PreloadConfiguratorData(clsApplicationObject AppObject)
        {
            this.m_oAppObject = AppObject;
        }

        public void Preload()
        {
            ConfiguratorStruct oCS = this.m_oAppObject.LocalDataAccess.GetVersionInfo(this.m_oAppObject.VersionIDNoAppDomain);
            if (this.m_oAppObject.LocalDataAccess.CheckForPKVersion(oCS.ConfiguratorID, oCS.PKVersion, false, true, null))
            {
                //This is a hack to pass in the additional data needed.
                CallConfigurator oCallConfigurator = new CallConfigurator(oCS, this.m_oAppObject, null, GetDummyQuote(), null);

                oCallConfigurator.PreloadData();
            }
            else
            {
                throw new System.Exception("The preload could not be performed because the current PK version is missing required files.");
            }
        }

        /// <summary>
        /// Creates an unsaved quote with a new GUID and the current user and machine IDs, whose
        /// client is the user's default client or else the client the data layer returns for the
        /// user.
        /// </summary>
        private clsQuotation GetDummyQuote()
        {
            Quotation.PersonalInfoTag oPersonalInfo;
            oPersonalInfo.gUserID = this.m_oAppObject.User.UserID;
            oPersonalInfo.gMachineID = this.m_oAppObject.User.MachineID;

            clsQuotation oQuote = new clsQuotation(oPersonalInfo);
            oQuote.QuotationID = Guid.NewGuid();

            // An empty default client ID triggers a database lookup instead.
            if (this.m_oAppObject.User.ClientDefaultID != Guid.Empty)
            {
                oQuote.ClientID = this.m_oAppObject.User.ClientDefaultID;
            }
            else
            {
                oQuote.ClientID = this.m_oAppObject.DataAccess.GetClientForUser(this.m_oAppObject.User.UserID);
            }

            return oQuote;
        }
    }
}
