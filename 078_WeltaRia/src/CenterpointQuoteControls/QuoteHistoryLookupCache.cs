/*
 * Turns IDs for machines, clients, shipping methods, shipping zones and two-step companies into
 * display names. Each successful answer is kept in a dictionary for its category, so later lookups
 * of the same ID do not go back to the data source. Whichever constructor ran sets one of two data
 * sources. Every lookup checks the SQL object first and the remote interface second. Cached names
 * never expire, so a name changed at the source after its first lookup stays as first read for the
 * life of the instance.
 */
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.User;
using ZALDETIA.AutoloaderLib.Shared;
using CommonLibraryResources;

using System;
using System.Collections.Generic;


namespace WeltaRia.CenterpointQuoteControls
{
    public class QuoteHistoryLookupCache
    {
        //IRemoteDataAccess and ARemoteDataAccessSQL implement most of the same methods, so this class will use one or the other depending upon which constructor is called
        IRemoteDataAccess m_oDataAccess = null;
        /// <summary>
        /// Each constructor sets only its own field, so the other one stays null; the Get methods
        /// branch on which one is set.
        /// </summary>
        ARemoteDataAccessSQL m_oDataAccessSQL = null;

        /// <summary>
        /// Keys are IDs and values are the names as returned, which may be empty or null; such
        /// values are cached like any other and never fetched again.
        /// </summary>
        private Dictionary<Guid, string> m_alMachineNames;
        private Dictionary<Guid, string> m_alClientNames;        
        private Dictionary<Guid, string> m_alShippingMethodNames;
        private Dictionary<Guid, string> m_alShippingZoneNames;
        private Dictionary<Guid, string> m_alTwoStepCompanyNames;

        /// <summary>
        /// //Constructor for the RemoteDataAccess (remote quoting) case
        /// </summary>
        public QuoteHistoryLookupCache(IRemoteDataAccess dataAccess)
        {
            m_oDataAccess = dataAccess;

            // The dictionaries exist only after this call. A Get method called on a null
            // dictionary would throw a NullReferenceException.
            InitCaches();
        }

        /// <summary>
        /// //Constructor for the ARemoteDataAccessSQL (Direct to DB) case
        /// </summary>
        public QuoteHistoryLookupCache(ARemoteDataAccessSQL dataAccess)
        {
            m_oDataAccessSQL = dataAccess;

            InitCaches();
        }

        
        /// <summary>
        /// Init all "cache" dictionaries
        /// </summary>
        private void InitCaches()
        {
            m_alMachineNames = new Dictionary<Guid, string>();
            m_alClientNames = new Dictionary<Guid, string>();            
            m_alShippingMethodNames = new Dictionary<Guid, string>();
            m_alShippingZoneNames = new Dictionary<Guid, string>();
            m_alTwoStepCompanyNames = new Dictionary<Guid, string>();
        }

        /// <summary>
        /// Given a machine ID, returns the machine name
        /// </summary>
        /// <param name="machineID"></param>
        public string GetMachineName(Guid machineID)
        {
            string sMachineName;

            //Remote quotes are the "machine" Guid.Empty
            if (machineID == Guid.Empty)
            {
                // Guid.Empty and the web machine constant are answered from resource strings
                // without touching the cache or the data source.
                sMachineName = Strings.ServerMachineName;
                return sMachineName;
            }
            //Web Centerpoint quotes are id'ed with a specific "machine" that only exists as a constant in ZALDETIA.User.clsMachine
            else if (machineID == clsMachine.WEB_CENTERPOINT_MACHINE_ID)
            {
                sMachineName = Strings.WebCenterpointMachineName;
                return sMachineName;
            }
            else
            {
                // On a miss, TryGetValue sets sMachineName to null, so every branch below must
                // assign it before it is cached.
                if (!m_alMachineNames.TryGetValue(machineID, out sMachineName))
                {
                    if (m_oDataAccessSQL != null)
                    {
                        sMachineName = m_oDataAccessSQL.GetMachineName(machineID);
                    }
                    else if (m_oDataAccess != null)
                    {
                        // The remote interface hands the name back through the out parameter, and
                        // any return value of the call is ignored.
                        m_oDataAccess.GetMachineName(machineID, out sMachineName);
                    }
                    else
                    {
                        // Reached only when the constructor was given null. The empty name is then
                        // cached, so later calls return it without retrying.
                        sMachineName = string.Empty;
                    }

                    // Add throws on an existing key. The miss just above means the key is absent
                    // here, as long as nothing adds it in between.
                    m_alMachineNames.Add(machineID, sMachineName);
                }                

                return sMachineName;
            }
        }

        /// <summary>
        /// Follows the machine-name pattern with ContainsKey plus the indexer and no special IDs,
        /// so Guid.Empty is looked up at the source like any other ID.
        /// </summary>
        public string GetClientName(Guid clientID)
        {
            if (m_alClientNames.ContainsKey(clientID))
            {
                return m_alClientNames[clientID];
            }
            else
            {
                // The empty default survives only when both sources are null. The remote branch
                // overwrites it through the out parameter.
                string sClientName = string.Empty;

                if (m_oDataAccessSQL != null)
                {
                    sClientName = m_oDataAccessSQL.GetClientName(clientID);
                }
                else if (m_oDataAccess != null)
                {
                    m_oDataAccess.GetClientName(clientID, out sClientName);
                } 
                
                m_alClientNames.Add(clientID, sClientName);
                return sClientName;
            }
        }

        public string GetShippingMethodName(Guid shippingMethodID)
        {
            if (m_alShippingMethodNames.ContainsKey(shippingMethodID))
            {
                return m_alShippingMethodNames[shippingMethodID];
            }
            else
            {
                string sShippingMethodName = string.Empty;

                if (m_oDataAccessSQL != null)
                {
                    sShippingMethodName = m_oDataAccessSQL.GetShippingMethodName(shippingMethodID);
                }
                else if (m_oDataAccess != null)
                {
                    m_oDataAccess.GetShippingMethodName(shippingMethodID, out sShippingMethodName);
                }

                // A failed lookup that throws leaves nothing cached, so the next call for that ID
                // tries the source again.
                m_alShippingMethodNames.Add(shippingMethodID, sShippingMethodName);

                return sShippingMethodName;
            }
        }

        public string GetShippingZoneName(Guid shippingZoneID)
        {
            if (m_alShippingZoneNames.ContainsKey(shippingZoneID))
            {
                return m_alShippingZoneNames[shippingZoneID];
            }
            else
            {
                string sShippingZoneName = string.Empty;

                if (m_oDataAccessSQL != null)
                {
                    sShippingZoneName = m_oDataAccessSQL.GetShippingZoneName(shippingZoneID);
                }
                else if (m_oDataAccess != null)
                {
                    m_oDataAccess.GetShippingZoneName(shippingZoneID, out sShippingZoneName);
                }

                m_alShippingZoneNames.Add(shippingZoneID, sShippingZoneName);

                return sShippingZoneName;
            }
        }

        

        /// <summary>
        /// Same memoize-then-fetch steps as the other name lookups, keyed by company ID in its own
        /// dictionary.
        /// </summary>
        public string GetTwoStepCompanyName(Guid companyID)
        {
            if (m_alTwoStepCompanyNames.ContainsKey(companyID))
            {
                return m_alTwoStepCompanyNames[companyID];
            }
            else
            {
                string sTwoStepCompanyName = string.Empty;

                if (m_oDataAccessSQL != null)
                {
                    sTwoStepCompanyName = m_oDataAccessSQL.GetTwoStepCompanyName(companyID);
                }
                else if (m_oDataAccess != null)
                {
                    m_oDataAccess.GetTwoStepCompanyName(companyID, out sTwoStepCompanyName);
                }

                m_alTwoStepCompanyNames.Add(companyID, sTwoStepCompanyName);

                return sTwoStepCompanyName;
            }
        }
    }

    
}
