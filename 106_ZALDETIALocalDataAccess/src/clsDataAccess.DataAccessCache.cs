/*
 * Keeps the in-memory caches used by the data access class: per-client data, configurator versions
 * and lists, user security strings and XML, brand lists, PK dependencies, PK working folders and
 * whether each PK version is on the local machine. Most lookups take a read monitor and most
 * changes take a separate write monitor, while every Clear method takes both, the read monitor
 * first and then the write monitor. Brand lists and both kinds of PK dependencies share one entry
 * per "type|version" key, and available and missing PK versions share one entry per configurator
 * ID. Two small helper classes at the end carry quote line items through a locked queue for
 * saving.
 */
using System;
using System.Globalization;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Threading;

using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.WebCommon;
using ConfiguratorStruct = ZALDETIA.CommonLibrary.ConfiguratorStruct;
using PKBrandDependenciesList = ZALDETIA.AutoloaderLib.PKBrandDependenciesList;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : IDataAccess.IDataAccess
    {

        #region class DataAccessCache

        private partial class DataAccessCache
        {
            /// <summary>
            /// Creates the two lock objects before anything else, because the assignments below go
            /// through property setters that lock on the write lock object, and locking on a null
            /// reference would throw. Every dictionary and list then starts empty, so lookups do
            /// not meet a null collection; only ActivePKVendors starts as null.
            /// </summary>
            public DataAccessCache()
            {
                m_oReadLockObject = new object();
                m_oWriteLockObject = new object();

                // These assignments go through the public properties, so each one takes the write
                // lock; the m_al fields further down are assigned directly without locking.
                ClientCache = new Dictionary<Guid, DataCachedByClient>();
                ClientShippingAddressCache = new Dictionary<Guid, DataCachedByClientShippingAddress>();

                m_alConfiguratorVersions = new Dictionary<Guid, ConfiguratorStruct>();
                m_alConfiguratorVersionsLimited = new Dictionary<Guid, ConfiguratorStruct>();

                AllConfigurators = new Dictionary<Guid, ConfiguratorStructList>();
                ExcludedDates = new Dictionary<Guid, ExcludedDatesList>();

                UserSecurity = new Dictionary<Guid, string>();

                Contacts = new ClientsStructList();
                TaxCode = new Dictionary<int, ClientTaxCode>();

                SalesPeople = new Dictionary<Guid?, SalesRepList>();

                CompanyList = new Dictionary<Guid, TwoStepCompanyDataList>();

                ClientIntegrationID = new Dictionary<Guid, string>();
                UserSecurityXmlDocuments = new Dictionary<Guid, XmlDocument>();

                m_alDataCachedByConfiguratorID = new Dictionary<Guid, DataCachedByConfiguratorID>();
                m_alDataCachedByTypeAndVersion = new Dictionary<string, DataCachedByConfiguratorTypeAndPKVersion>();

                m_alPKWorkingPaths = new Dictionary<string, string>();
                m_alAllBrands = new List<string>();
                m_alUserBrands = new Dictionary<Guid, List<int>>();
                m_alUserActiveBrands = new Dictionary<Guid, List<int>>();

                m_lBrandNames = new Dictionary<int, string>();

                m_alPKLastAccessedCache = new Dictionary<Guid, DateTime>();

                // ActivePKVendors starts as null rather than an empty list, and Clear resets it to
                // null again, so code reading it can get null whenever no vendor list has been
                // assigned since the last clear.
                ActivePKVendors = null;
                // The 2 is only an initial capacity hint; the dictionary grows as clients are
                // added.
                ClientToPKVendorClients = new Dictionary<Guid, Dictionary<int, Guid>>(2);
                ClientShipToPKVendorClientShips = new Dictionary<Guid, Dictionary<int, Guid>>(2);

                m_oBrandVersionFilterRules = new Dictionary<VersionType, Dictionary<Guid, VersionFilterRuleList>>();

                // Captures the culture of the thread that builds the cache; later changes to that
                // thread's culture do not reach this value unless CachedCulture is assigned.
                m_CachedCulture = CultureInfo.CurrentCulture;
            }

            /// <summary>
            /// Empties the client, shipping address and vendor mapping caches and the brand version
            /// filter rules, then calls the three narrower clear methods. ExcludedDates, TaxCode,
            /// SalesPeople, CompanyList, ClientIntegrationID, DiscountEffectiveDatesUsed and
            /// CachedCulture are left as they are.
            /// </summary>
            public void Clear()
            {
                // Both monitors are held, read first and then write, so code holding either one is
                // kept out while the caches are emptied. Every method that takes both uses this
                // same order, which keeps two threads from each holding one monitor while waiting
                // for the other. The nested Clear calls re-enter these same monitors, which C#
                // lock allows for the thread that already owns them.
                lock (m_oReadLockObject)
                {
                    lock (m_oWriteLockObject)
                    {
                        ClientCache.Clear();
                        ClientShippingAddressCache.Clear();
                        ActivePKVendors = null;
                        ClientShipToPKVendorClientShips.Clear();
                        ClientToPKVendorClients.Clear();
                        m_oBrandVersionFilterRules.Clear();
                        // ClearPKCache and ClearUserSecurityCache both empty AllConfigurators as
                        // well, so ClearConfiguratorsCache repeats work; the order of these three
                        // calls does not change the result.
                        ClearPKCache();
                        ClearConfiguratorsCache();
                        ClearUserSecurityCache();
                    }
                }
            }

            /// <summary>
            /// Drops all PK related data: configurator versions, the per-ID and
            /// per-type-and-version entries (which carry the available and missing versions, brand
            /// lists and dependencies), working folder paths, the shared brand name strings, user
            /// brand lists, brand names and last access times.
            /// </summary>
            public void ClearPKCache()
            {
                lock (m_oReadLockObject)
                {
                    lock (m_oWriteLockObject)
                    {
                        m_alConfiguratorVersions.Clear();
                        m_alConfiguratorVersionsLimited.Clear();
                        m_alDataCachedByConfiguratorID.Clear();
                        m_alDataCachedByTypeAndVersion.Clear();
                        m_alPKWorkingPaths.Clear();
                        m_alAllBrands.Clear();
                        m_alUserBrands.Clear();
                        m_alUserActiveBrands.Clear();
                        // Clears the dictionary instance currently held, which may be one passed
                        // in through the BrandNames setter, so that caller's instance is emptied
                        // as well.
                        m_lBrandNames.Clear();
                        m_alPKLastAccessedCache.Clear();
                    }
                }
            }

            /// <summary>
            /// Like every property of this class, the getter locks the read monitor and the setter
            /// the write monitor, and only the fetch or replacement of the reference is guarded.
            /// The returned dictionary is the live cached instance, so reads and changes a caller
            /// makes to it afterwards happen outside these locks.
            /// </summary>
            public Dictionary<int, string> BrandNames
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_lBrandNames;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_lBrandNames = value;
                    }
                }
            }

            /// <summary>
            /// Empties only AllConfigurators; user security data and contacts stay cached.
            /// </summary>
            public void ClearConfiguratorsCache()
            {
                lock (m_oReadLockObject)
                {
                    lock (m_oWriteLockObject)
                    {
                        AllConfigurators.Clear();
                    }
                }
            }

            /// <summary>
            /// Besides every user's security string and XML document, this also empties
            /// AllConfigurators and Contacts.
            /// </summary>
            public void ClearUserSecurityCache()
            {
                lock (m_oReadLockObject)
                {
                    lock (m_oWriteLockObject)
                    {
                        UserSecurity.Clear();
                        UserSecurityXmlDocuments.Clear();
                        AllConfigurators.Clear();
                        Contacts.Clear();
                    }
                }
            }

            /// <summary>
            /// Removes this user's security string, XML document and configurator list;
            /// Dictionary.Remove returns false without throwing for an ID that is not cached.
            /// Contacts is emptied completely, not only for this user.
            /// </summary>
            public void ClearUserSecurityCache(Guid gUserID)
            {
                lock (m_oReadLockObject)
                {
                    lock (m_oWriteLockObject)
                    {
                        UserSecurity.Remove(gUserID);
                        UserSecurityXmlDocuments.Remove(gUserID);
                        AllConfigurators.Remove(gUserID);
                        Contacts.Clear();
                    }
                }
            }

            /// <summary>
            /// A nullable bool, so besides true and false it can hold null; the constructor does
            /// not assign it and no Clear method resets it.
            /// </summary>
            public bool? DiscountEffectiveDatesUsed
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_bDiscountEffectiveDatesUsed;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_bDiscountEffectiveDatesUsed = value;
                    }
                }
            }

            /// <summary>
            /// Keyed by Guid; emptied by Clear only.
            /// </summary>
            public Dictionary<Guid, DataCachedByClient> ClientCache
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oClientCache;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oClientCache = value;
                    }
                }
            }

            /// <summary>
            /// Two levels: the version type selects a dictionary from Guid to a filter rule list.
            /// Clear empties only the outer dictionary, which drops every inner one with it.
            /// </summary>
            public Dictionary<VersionType, Dictionary<Guid, VersionFilterRuleList>> BrandVersionFilterRules
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oBrandVersionFilterRules;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oBrandVersionFilterRules = value;
                    }
                }
            }

            /// <summary>
            /// Keyed by Guid; emptied by Clear together with ClientCache.
            /// </summary>
            public Dictionary<Guid, DataCachedByClientShippingAddress>
                ClientShippingAddressCache
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oClientShippingAddressCache;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oClientShippingAddressCache = value;
                    }
                }
            }

            /// <summary>
            /// Null until a vendor list is assigned, and set back to null by Clear.
            /// </summary>
            public PKVendorList ActivePKVendors
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_alActivePKVendors;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_alActivePKVendors = value;
                    }
                }
            }

            /// <summary>
            /// Each Guid maps to a dictionary from an integer to a Guid; Clear empties only the
            /// outer level.
            /// </summary>
            public Dictionary<Guid, Dictionary<int, Guid>> ClientToPKVendorClients
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oClientToPKVendorClients;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oClientToPKVendorClients = value;
                    }
                }
            }

            /// <summary>
            /// Same two-level shape as ClientToPKVendorClients and cleared at the same point in
            /// Clear.
            /// </summary>
            public Dictionary<Guid, Dictionary<int, Guid>> ClientShipToPKVendorClientShips
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oClientShipToPKVendorClientShips;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oClientShipToPKVendorClientShips = value;
                    }
                }
            }

            /// <summary>
            /// Emptied by ClearPKCache together with ConfiguratorVersionsLimited.
            /// </summary>
            public Dictionary<Guid, ConfiguratorStruct> ConfiguratorVersions
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_alConfiguratorVersions;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_alConfiguratorVersions = value;
                    }
                }
            }

            public Dictionary<Guid, ConfiguratorStruct> ConfiguratorVersionsLimited
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_alConfiguratorVersionsLimited;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_alConfiguratorVersionsLimited = value;
                    }
                }
            }

            /// <summary>
            /// Keyed by the same ID that ClearUserSecurityCache(Guid) removes, so a per-user clear
            /// drops that user's configurator list.
            /// </summary>
            public Dictionary<Guid, ConfiguratorStructList> AllConfigurators
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oAllConfigurators;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oAllConfigurators = value;
                    }
                }
            }

            /// <summary>
            /// Not emptied by any Clear method in this class.
            /// </summary>
            public Dictionary<Guid, ExcludedDatesList> ExcludedDates
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oExcludedDates;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oExcludedDates = value;
                    }
                }
            }

            /// <summary>
            /// Paired with UserSecurityXmlDocuments; both use the same Guid key and are removed and
            /// cleared together.
            /// </summary>
            public Dictionary<Guid, string> UserSecurity
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oUserSecurity;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oUserSecurity = value;
                    }
                }
            }

            public Dictionary<Guid, XmlDocument> UserSecurityXmlDocuments
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oUserSecurityXmlDocuments;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oUserSecurityXmlDocuments = value;
                    }
                }
            }

            /// <summary>
            /// A single list rather than a per-key dictionary, which is why the per-user clear has
            /// to empty it completely.
            /// </summary>
            public ClientsStructList Contacts
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_alContacts;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_alContacts = value;
                    }
                }
            }

            /// <summary>
            /// Keyed by an integer; no Clear method in this class empties it.
            /// </summary>
            public Dictionary<int, ClientTaxCode> TaxCode
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oTaxCode;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oTaxCode = value;
                    }
                }
            }

            /// <summary>
            /// The key type is a nullable Guid; no Clear method in this class empties it.
            /// </summary>
            public Dictionary<Guid?, SalesRepList> SalesPeople
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oSalesPeople;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oSalesPeople = value;
                    }
                }
            }

            /// <summary>
            /// Not emptied by any Clear method in this class.
            /// </summary>
            public Dictionary<Guid, TwoStepCompanyDataList> CompanyList
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oCompanyList;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oCompanyList = value;
                    }
                }
            }

            /// <summary>
            /// Not emptied by any Clear method in this class.
            /// </summary>
            public Dictionary<Guid, string> ClientIntegrationID
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_oClientIntegrationID;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_oClientIntegrationID = value;
                    }
                }
            }

            /// <summary>
            /// The same dictionary that CheckConfiguratorForVersion and AddVersionToConfigurator
            /// read and fill through the m_al field.
            /// </summary>
            public Dictionary<Guid, DataCachedByConfiguratorID> DataCachedByConfiguratorID
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_alDataCachedByConfiguratorID;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_alDataCachedByConfiguratorID = value;
                    }
                }
            }

            /// <summary>
            /// Maps a Guid to a DateTime; emptied by ClearPKCache.
            /// </summary>
            public Dictionary<Guid, DateTime> PKLastAccessedCache
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_alPKLastAccessedCache;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_alPKLastAccessedCache = value;
                    }
                }
            }

            /// <summary>
            /// UserBrands and UserActiveBrands both map a Guid to a list of integers and are
            /// emptied by ClearPKCache.
            /// </summary>
            public Dictionary<Guid, List<int>> UserBrands
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_alUserBrands;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_alUserBrands = value;
                    }
                }
            }

            public Dictionary<Guid, List<int>> UserActiveBrands
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_alUserActiveBrands;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_alUserActiveBrands = value;
                    }
                }
            }

            /// <summary>
            /// Never cleared; it keeps the culture from construction until a caller assigns another
            /// one.
            /// </summary>
            public CultureInfo CachedCulture
            {
                get
                {
                    lock (m_oReadLockObject)
                    {
                        return m_CachedCulture;
                    }
                }

                set
                {
                    lock (m_oWriteLockObject)
                    {
                        m_CachedCulture = value;
                    }
                }
            }

            /// <summary>
            /// Retrieves the Working copy folder of a particular PK (oConfiguratorID, iVersion).
            /// </summary>
            public string GetPKFolderWorkingPath(Guid configuratorID, int version)
            {
                // Returns null when no path has been stored for this pair. The lookup checks the
                // key and then reads it in two steps, both under the read lock.
                lock (m_oReadLockObject)
                {
                    // Concatenating a Guid with a string uses the Guid's default 36-character
                    // format, so version 7 gives the Guid text followed directly by "7". Because
                    // the Guid part always has the same length, two different ID and version pairs
                    // cannot build the same key.
                    if (m_alPKWorkingPaths.ContainsKey(configuratorID + version.ToString()))
                    {
                        return m_alPKWorkingPaths[configuratorID + version.ToString()];
                    }
                    return null;
                }
            }

            /// <summary>
            /// Set the Working copy folder for a particular PK (iPKContainerID, iVersion).
            /// </summary>
            public void SetPKFolderWorkingPath(Guid configuratorID, int version, string value)
            {
                // Both monitors are taken, in the same read-then-write order as the Clear methods.
                // The first path stored for a key wins: later calls with the same ID and version
                // are ignored, so a path can only be replaced after ClearPKCache has run.
                lock (m_oReadLockObject)
                {
                    lock (m_oWriteLockObject)
                    {
                        //If not, add it.
                        if (!m_alPKWorkingPaths.ContainsKey(configuratorID + version.ToString()))
                        {
                            m_alPKWorkingPaths.Add(configuratorID + version.ToString(), value);
                        }

                    }
                }
            }

            /// <summary>
            /// Retrieves the PK Dependencies of a particular Configurator Type.
            /// </summary>
            public PKBrandDependenciesList GetPKDependencies(
                int configuratorType,
                int version,
                bool RespectUserBrands,
                bool vendorMode)
            {
                // The read monitor is entered only in vendor mode; otherwise the lookup runs
                // without taking any lock. The finally block exits under the same condition, so
                // entry and exit stay paired even if the body throws.
                if (vendorMode)
                {
                    Monitor.Enter(this.m_oReadLockObject);
                }
                try
                {

                    // Integer plus string concatenation gives keys such as "3|12" for type 3,
                    // version 12. SetPKDependencies, GetCachedBrands and AddToCachedBrands build
                    // the same format, so one entry holds the brand list and both dependency lists
                    // for that pair.
                    string szSearchKey = configuratorType + "|" + version;
                    if (m_alDataCachedByTypeAndVersion.ContainsKey(szSearchKey))
                    {
                        DataCachedByConfiguratorTypeAndPKVersion temp =
                            m_alDataCachedByTypeAndVersion[szSearchKey];

                        // Null comes back when the key is absent, when the entry is null, or when
                        // only the other variant was stored. For example, after
                        // SetPKDependencies(3, 12, list, true), asking for 3 and 12 with
                        // RespectUserBrands false still returns null.
                        return temp == null
                            ? null
                            : (RespectUserBrands
                                ? temp.PKDependenciesRespectUserBrands
                                : temp.PKDependenciesIgnoreUserBrands);
                    }
                    return null;
                }
                finally
                {
                    if (vendorMode)
                    {
                        Monitor.Exit(this.m_oReadLockObject);
                    }
                }

            }

            /// <summary>
            /// Set the PK Dependencies for a particular Configurator Type.
            /// </summary>
            public void SetPKDependencies(
                int configuratorType,
                int version,
                PKBrandDependenciesList value, bool RespectUserBrandAccess)
            {
                // Only the write monitor is taken. If no entry exists for the key, a new one is
                // created; then exactly one of the two dependency slots is set, leaving the other
                // slot and any cached BrandList untouched. Passing a null value empties that slot,
                // and the getter then reports it as not cached.
                lock (m_oWriteLockObject)
                {
                    string szSearchKey = configuratorType + "|" + version;
                    DataCachedByConfiguratorTypeAndPKVersion temp;
                    if (m_alDataCachedByTypeAndVersion.ContainsKey(szSearchKey))
                    {
                        temp = m_alDataCachedByTypeAndVersion[szSearchKey];
                    }
                    else
                    {
                        temp = new DataCachedByConfiguratorTypeAndPKVersion();
                        m_alDataCachedByTypeAndVersion.Add(szSearchKey, temp);
                    }
                    if (RespectUserBrandAccess)
                    {
                        temp.PKDependenciesRespectUserBrands = value;
                    }
                    else
                    {
                        temp.PKDependenciesIgnoreUserBrands = value;
                    }
                }
            }

            // RETURNS THE CACHED BRANDS. The return is null if the brands for these parameters are NOT cached.
            public CPBrandList GetCachedBrands(int configuratorType, int pKVersion)
            {
                // Null comes back both when the key is absent and when the entry exists only
                // because dependencies were stored for it, since its BrandList is then still null.
                lock (m_oReadLockObject)
                {
                    string szSearchKey = configuratorType + "|" + pKVersion;
                    if (m_alDataCachedByTypeAndVersion.ContainsKey(szSearchKey) &&
                        m_alDataCachedByTypeAndVersion[szSearchKey].BrandList != null)
                    {
                        return m_alDataCachedByTypeAndVersion[szSearchKey].BrandList;
                    }
                    return null;
                }
            }

            // ADDS BRANDS TO THE CACHE - Merges with whatever else is cached for these parameters, there can be no duplicates in the list.
            public void AddToCachedBrands(int configuratorType, int pKVersion, CPBrandList brandsCallerWantsToCache)
            {
                // Only the write monitor is taken, and it covers both the update of the shared
                // name list and the replacement of the entry's BrandList. A null
                // brandsCallerWantsToCache throws at the Count read below, before anything is
                // changed.
                lock (m_oWriteLockObject)
                {
                    CPBrandList collatedBrands = new CPBrandList(brandsCallerWantsToCache.Count);

                    // The caller's CPBrand objects are reused as they are: each one's DisplayName
                    // is reassigned in place and the same object goes into the new list, so the
                    // caller's list and the cache share these objects. The name search compares
                    // strings with ==, which is ordinal and case-sensitive, and scans every name
                    // cached so far.
                    foreach (CPBrand oNextBrand in brandsCallerWantsToCache)
                    {
                        // Try to find a cached version of the same brand string
                        int iBrand = m_alAllBrands.FindIndex(m => m == oNextBrand.DisplayName);

                        // If no cached brand was found
                        if (iBrand == -1)
                        {
                            // Add the brand to our master list and take its index
                            m_alAllBrands.Add(oNextBrand.DisplayName);
                            // A name not seen before is appended, so its index is the last
                            // position. Example: with "A" and "B" already stored, incoming "B" is
                            // found at index 1 and takes the stored instance; incoming "C" is not
                            // found, is appended and gets index 2 because Count is now 3.
                            iBrand = m_alAllBrands.Count - 1;
                        }
                        // Replace the reference to this brand with our cached version
                        oNextBrand.DisplayName = m_alAllBrands[iBrand];
                        // Once we know the instance of the string, it's added to the cache list
                        collatedBrands.Add(oNextBrand);
                    }

                    // For an existing key the whole BrandList is replaced by the new collated
                    // list, so brands cached earlier for this pair and missing from this call are
                    // no longer returned; the two dependency slots of the entry are kept.
                    string szSearchKey = configuratorType + "|" + pKVersion;
                    if (m_alDataCachedByTypeAndVersion.ContainsKey(szSearchKey))
                    {
                        // If this PK Type|Version is already cached, replace the list.
                        m_alDataCachedByTypeAndVersion[szSearchKey].BrandList = collatedBrands;
                    }
                    else
                    {
                        // If this PK Type|Version is NOT already cached, add these brands to the cache.
                        DataCachedByConfiguratorTypeAndPKVersion newBrands = new DataCachedByConfiguratorTypeAndPKVersion();
                        newBrands.BrandList = collatedBrands;
                        m_alDataCachedByTypeAndVersion.Add(szSearchKey, newBrands);
                    }
                }
            }

            /// <summary>
            /// Checks the memory cache to see whether it is already known if this PK version of the configurator
            /// is on the local machine or missing from it.
            /// </summary>
            /// <param name="pKOnLocalMachine">True if the cached entry says the PK version is on the local machine</param>
            /// <returns>True if the version is cached, false if it still has to be looked up</returns>
            public bool CheckConfiguratorForVersion(Guid configuratorID, int pKVersion, out bool pKOnLocalMachine)

            {
                // Sets the out value to false first so that every return path has assigned it. The
                // available list is checked before the missing list, so a version recorded in both
                // is reported as being on the local machine.
                lock (m_oReadLockObject)
                {

                    pKOnLocalMachine = false;

                    // Check the AvailablePKVersions dictionary
                    if (m_alDataCachedByConfiguratorID.ContainsKey(configuratorID) &&
                        m_alDataCachedByConfiguratorID[configuratorID].AvailablePKVersions != null &&
                        m_alDataCachedByConfiguratorID[configuratorID].AvailablePKVersions.Contains(pKVersion))
                    {
                        pKOnLocalMachine = true;
                        return true;
                    }

                    // Check the MissingPKVersions dictionary
                    if (m_alDataCachedByConfiguratorID.ContainsKey(configuratorID) &&
                        this.m_alDataCachedByConfiguratorID[configuratorID].MissingPKVersions != null &&
                        this.m_alDataCachedByConfiguratorID[configuratorID].MissingPKVersions.Contains(pKVersion))
                    {
                        pKOnLocalMachine = false;
                        return true;
                    }

                    // False means neither list for this configurator mentions the version, or
                    // nothing is cached for the configurator at all; pKOnLocalMachine is then
                    // false and carries no meaning.
                    return false;
                }
            }

            /// <summary>
            /// Adds a PK version of the configurator into the memory cache, as available or missing on the local machine.
            /// </summary>
            /// <param name="configuratorID"></param>
            /// <param name="pKVersion"></param>
            /// <param name="pKOnLocalMachine"></param>
            public void AddVersionToConfigurator(Guid configuratorID, int pKVersion, bool pKOnLocalMachine)
            {
                // Only the write monitor is taken. There are four cases: the matching list exists
                // and the version is appended; the entry exists but the matching list is null and
                // a new one-item list is set; or no entry exists and one is created with a single
                // one-item list. Versions are not checked for duplicates, so recording the same
                // version twice stores it twice, and one version can end up in both lists.
                lock (m_oWriteLockObject)
                {
                    // AvailablePKVersions check
                    if (m_alDataCachedByConfiguratorID.ContainsKey(configuratorID) && pKOnLocalMachine
                        && m_alDataCachedByConfiguratorID[configuratorID].AvailablePKVersions != null)
                    {
                        m_alDataCachedByConfiguratorID[configuratorID].AvailablePKVersions.Add(pKVersion);
                        return;
                    }

                    // MissingPKVersions check
                    if (m_alDataCachedByConfiguratorID.ContainsKey(configuratorID) && !pKOnLocalMachine
                        && m_alDataCachedByConfiguratorID[configuratorID].MissingPKVersions != null)
                    {
                        m_alDataCachedByConfiguratorID[configuratorID].MissingPKVersions.Add(pKVersion);
                        return;
                    }

                    // If the container is cached, but the version is NOT cached, add the dictionary item and return
                    if (m_alDataCachedByConfiguratorID.ContainsKey(configuratorID))
                    {
                        List<int> alPKVersions = new List<int>();
                        alPKVersions.Add(pKVersion);

                        if (pKOnLocalMachine)
                        {
                            this.m_alDataCachedByConfiguratorID[configuratorID].AvailablePKVersions = alPKVersions;
                        }
                        else
                        {
                            this.m_alDataCachedByConfiguratorID[configuratorID].MissingPKVersions = alPKVersions;
                        }
                        return;
                    }

                    //If the container isn't even mentioned, then create and add it
                    List<int> alnewPKVersions = new List<int>();
                    alnewPKVersions.Add(pKVersion);

                    DataCachedByConfiguratorID newVersionContainer = new DataCachedByConfiguratorID();
                    if (pKOnLocalMachine)
                    {
                        newVersionContainer.AvailablePKVersions = alnewPKVersions;
                    }
                    else
                    {
                        newVersionContainer.MissingPKVersions = alnewPKVersions;
                    }

                    this.m_alDataCachedByConfiguratorID.Add(configuratorID, newVersionContainer);
                }
            }
        }

        /// <summary>
        /// Holds, for one configurator ID, the PK versions found on and missing from the local
        /// machine. Both lists stay null until the first version of that kind is recorded, which is
        /// why every reader checks them for null. ConfiguratorType starts as CPWizard and is not
        /// changed by the methods shown.
        /// </summary>
        private class DataCachedByConfiguratorID
        {
            public DataCachedByConfiguratorID()
            {
                AvailablePKVersions = null;
                MissingPKVersions = null;
                ConfiguratorType = ConfiguratorTypes.CPWizard;
            }

            public List<int> AvailablePKVersions { get; set; }
            public List<int> MissingPKVersions { get; set; }
            public ConfiguratorTypes ConfiguratorType { get; set; }
        }

        /// <summary>
        /// Holds three independent slots for one "type|version" key: dependencies respecting user
        /// brands, dependencies ignoring them, and the brand list. SetPKDependencies fills one
        /// dependency slot per call and AddToCachedBrands fills the brand list, so null in any slot
        /// means that item is not cached yet.
        /// </summary>
        private class DataCachedByConfiguratorTypeAndPKVersion
        {
            public DataCachedByConfiguratorTypeAndPKVersion()
            {
                PKDependenciesRespectUserBrands = null;
                PKDependenciesIgnoreUserBrands = null;
                BrandList = null;
            }

            public PKBrandDependenciesList PKDependenciesRespectUserBrands { get; set; }

            public PKBrandDependenciesList PKDependenciesIgnoreUserBrands { get; set; }

            public CPBrandList BrandList { get; set; }
        }

        #endregion

        #region "Write Data Helper Classes"

        /// <summary>
        /// Carries one item through the QuoteLineThread queue: a line item master file name and its
        /// ID.
        /// </summary>
        private class QuoteLineData
        {
            public string LineItemMasterFileName;
            public Guid LineItemMasterID;
        }

        /// <summary>
        /// This class is used to hold the quoteline information that needs to be saved
        /// </summary>
        private class QuoteLineThread
        {
            /// <summary>
            /// Guards both the queue and bLoadingFromCache, so every enqueue, dequeue and count
            /// check is serialized.
            /// </summary>
            private readonly object listLock = new object();
            /// <summary>
            /// A non-generic queue, so items are stored as object and cast back to QuoteLineData in
            /// GetData.
            /// </summary>
            Queue queue = new Queue();

            private bool bLoadingFromCache;
            public bool LoadingFromCache
            {
                get
                {
                    lock (this.listLock)
                    {
                        return this.bLoadingFromCache;
                    }
                }
                set
                {
                    lock (this.listLock)
                    {
                        this.bLoadingFromCache = value;
                    }
                }
            }

            /// <summary>
            /// True while at least one item is still waiting. It turns false as soon as the last
            /// item is dequeued, so it reports pending items only, not whether work on a taken item
            /// has finished.
            /// </summary>
            public bool Running
            {
                get
                {
                    lock (this.listLock)
                    {
                        if (this.queue.Count > 0)
                            return true;
                        else
                            return false;
                    }
                }
            }

            /// <summary>
            /// Appends to the tail, so items come out in the order they were added. A null item is
            /// accepted and later comes back from GetData as null, the same value GetData returns
            /// for an empty queue.
            /// </summary>
            public void AddData(
                QuoteLineData o
                )
            {
                lock (this.listLock)
                {
                    this.queue.Enqueue(o);
                }
            }

            /// <summary>
            /// The count check and the dequeue run under one lock, so two consumers cannot both see
            /// one remaining item and then both try to take it; an empty queue gives null instead
            /// of the exception Dequeue would throw.
            /// </summary>
            public QuoteLineData GetData()
            {
                lock (this.listLock)
                {
                    if (this.queue.Count > 0)
                        return (QuoteLineData)this.queue.Dequeue();
                    else
                        return null;
                }
            }

            /// <summary>
            /// These auto-properties take no lock, unlike LoadingFromCache.
            /// </summary>
            public string DrawingBaseDirectory { get; set; }
            public List<string> DrawingFileNames { get; set; }

            public bool LoadUnitConfigurationForAllLines { get; set; }

            /// <summary>
            /// Assigns through the property, so even this first write takes listLock.
            /// </summary>
            public QuoteLineThread()
            {
                LoadingFromCache = false;
            }

        }

        #endregion


    }
}
