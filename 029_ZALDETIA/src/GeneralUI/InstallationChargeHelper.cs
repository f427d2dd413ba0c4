/*
 * Shared static helpers for the installation-charge screens, covering record locks, client lists,
 * charge categories and charges. Each call picks a data path from the user: manufacturers go to
 * RemoteDataAccessSQL and everyone else to RemoteDataAccess. Category loading also falls back to
 * LocalDataAccess when the network is down or loadFromLocal is set. Category and charge loads
 * branch on the configured line-level charge method, DealerCharges or ClientCharges, and filter by
 * the user's Install license only when filtering is enabled. Callers keep the lock returned by
 * AddClientLock or AddFormLock and hand it back to RemoveLock.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.IDataAccess;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.GeneralUI
{
    public static class InstallationChargeHelper
    {
        /// <summary>
        /// Add client level lock
        /// </summary>
        /// <param name="type"></param>
        /// <param name="appObject"></param>
        /// <param name="recordGuid"></param>
        /// <returns></returns>
        public static ZALDETIA.IDataAccess.Lock AddClientLock(LockTypes type, clsApplicationObject appObject, Guid recordGuid)
        {
            // The lock is tagged with the current user's ID and name.
            ZALDETIA.IDataAccess.Lock lockObj = LockHelper.CreateInstallationLock(type, recordGuid, appObject.User.UserID,
                appObject.User.UserName);

            if (appObject.User.Manufacturer)
            {
                // A failed lock turns into a null return, so callers test for null rather than
                // catching an error.
                if (!lockObj.ProcessLock(appObject.RemoteDataAccessSQL, null, null, false))
                {
                    lockObj = null;
                }
            }
            else
            {
                // Any return code other than Success also yields null.
                if (appObject.RemoteDataAccess.AddLock(lockObj) != ParadigmPlus.WebCommon.ReturnCodes.Success)
                {
                    lockObj = null;
                }
            }

            return lockObj;
        }

        /// <summary>
        /// Add form level lock
        /// </summary>
        /// <param name="type"></param>
        /// <param name="appObject"></param>
        /// <returns></returns>
        public static ZALDETIA.IDataAccess.Lock AddFormLock(LockTypes type, clsApplicationObject appObject)
        {
            // Passes Guid.Empty instead of a record ID.
            return AddClientLock(type, appObject, Guid.Empty);
        }

        /// <summary>
        /// Remove existing lock from Web Data Accesse
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="lockObject"></param>
        public static void RemoveLock(clsApplicationObject appObject, ZALDETIA.IDataAccess.Lock lockObject)
        {
            // Must use the same path as the lock's creation; a null lock, as returned from a
            // failed add, is ignored on both paths.
            if (appObject.User.Manufacturer)
            {
                if (lockObject != null)
                {
                    lockObject.ProcessUnLock(appObject.RemoteDataAccessSQL);
                }
            }
            else
            {
                if (lockObject != null)
                {
                    // The remote path removes the lock by its ID alone.
                    appObject.RemoteDataAccess.RemoveLock(lockObject.ID);
                }
            }
        }



        /// <summary>
        /// Load Clients list
        /// </summary>
        /// <param name="appObject"></param>
        /// <returns></returns>
        public static NameGUIDList GetClients(clsApplicationObject appObject)
        {
            NameGUIDList clients = new NameGUIDList();
            if (appObject.User.Manufacturer)
            {
                // Manufacturers always get every client (ClientFilter.None).
                clients = appObject.RemoteDataAccessSQL.GetClientsForUser(appObject.User.UserID,
                    appObject.User.Manufacturer, true, ClientFilter.None);
            }
            else
            {
                // The out parameter replaces the list created above, and the call's return value
                // is not checked.
                appObject.RemoteDataAccess.GetClientsForUser(appObject.User.UserID, 
                    appObject.User.Manufacturer, true, out clients);
            }

            return clients;
        }

        /// <summary>
        /// Load Installation Charge Categories
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="clientID"></param>
        /// <param>
        /// <name>loadFromLocal</name>
        /// <description>
        /// Use this flag to load the charge only from local since ReadOLEDB is not working from server.
        /// </description>
        /// </param>
        /// <returns></returns>
        public static ZALDETIA.CommonLibrary.InstallationCategoryList GetInstallationCategories(clsApplicationObject appObject,
            Guid? clientID, string categoryName, bool loadFromLocal = false)
        {
            string LicenseModule = CommonLibrary.LicensedModules.Install.ToString();
            // Stays -1 when filtering is off; it is passed along with the filtering flag either
            // way.
            int userLicense = -1;
            if (appObject.AppConfig.EnableInstallChargeFiltering)
            {
                userLicense = appObject.GetUserLicense(LicenseModule);
            }

            // Stays empty when the charge method is neither DealerCharges nor ClientCharges.
            InstallationCategoryList categories = new InstallationCategoryList();
            if (appObject.AppConfig.LineLevelInstallChargeMethod == CommonLibrary.InstallationChargeMethod.DealerCharges)
            {
                //load from leader DB for all dealers at the dealer master level
                if (appObject.User.Manufacturer)
                {
                    // A null client ID here loads the dealer-level categories rather than those of
                    // one client.
                    categories = appObject.RemoteDataAccessSQL.GetInstallationCategories(false, userLicense,
                        appObject.AppConfig.EnableInstallChargeFiltering, null, categoryName);
                }
                else if (appObject.NetworkIsAvailable && !loadFromLocal)
                {
                    appObject.RemoteDataAccess.GetInstallationCategories(ref categories, false, userLicense,
                        appObject.AppConfig.EnableInstallChargeFiltering, null, categoryName);
                }
                else
                {
                    // categoryName is not passed to the local call, so this path is not narrowed
                    // by name.
                    categories = appObject.LocalDataAccess.GetInstallationCategories(userLicense,
                        appObject.AppConfig.EnableInstallChargeFiltering, null);
                }
            }
            else if (appObject.AppConfig.LineLevelInstallChargeMethod == CommonLibrary.InstallationChargeMethod.ClientCharges)
            {
                //load from client DB
                if (appObject.User.Manufacturer)
                {
                    categories = appObject.RemoteDataAccessSQL.GetInstallationCategories(false, userLicense, appObject.AppConfig.EnableInstallChargeFiltering, clientID, categoryName);
                }
                else if (appObject.NetworkIsAvailable && !loadFromLocal)
                {
                    // clientID must have a value on this path, since casting a null Guid? throws
                    // InvalidOperationException.
                    appObject.RemoteDataAccess.GetInstallationCategories(ref categories, false, userLicense,
                        appObject.AppConfig.EnableInstallChargeFiltering, new List<Guid>() { (Guid)clientID }, categoryName);
                }
                else
                {
                    // As with the dealer local path, categoryName is not used here.
                    categories = appObject.LocalDataAccess.GetInstallationCategories(userLicense, appObject.AppConfig.EnableInstallChargeFiltering, clientID);
                }
            }

            return categories;
        }

        /// <summary>
        /// Load all installation charges
        /// </summary>
        /// <param name="appObject"></param>
        /// <returns></returns>
        public static CommonLibrary.InstallationChargeList GetInstallationChargesAll(clsApplicationObject appObject,
            Guid? clientID, string chargeName)
        {
            string LicenseModule = CommonLibrary.LicensedModules.Install.ToString();
            int userLicense = -1;
            if (appObject.AppConfig.EnableInstallChargeFiltering)
            {
                userLicense = appObject.GetUserLicense(LicenseModule);
            }

            InstallationChargeList charges = new InstallationChargeList();
            // Unlike category loading, this has no network check or local fallback for
            // non-manufacturers.
            if (appObject.AppConfig.LineLevelInstallChargeMethod == CommonLibrary.InstallationChargeMethod.DealerCharges)
            {
                if (appObject.User.Manufacturer)
                {
                    charges = appObject.RemoteDataAccessSQL.GetInstallationChargesAll(userLicense,
                        appObject.AppConfig.EnableInstallChargeFiltering, null, chargeName);
                }
                else
                {
                    // Fills the list through ref, and any return value is not checked.
                    appObject.RemoteDataAccess.GetInstallationChargesAll(ref charges, userLicense,
                        appObject.AppConfig.EnableInstallChargeFiltering, null, chargeName);
                }
            }
            else if (appObject.AppConfig.LineLevelInstallChargeMethod == CommonLibrary.InstallationChargeMethod.ClientCharges)
            {
                if (appObject.User.Manufacturer)
                {
                    charges = appObject.RemoteDataAccessSQL.GetInstallationChargesAll(userLicense,
                        appObject.AppConfig.EnableInstallChargeFiltering, clientID, chargeName);
                }
                else
                {
                    appObject.RemoteDataAccess.GetInstallationChargesAll(ref charges, userLicense,
                        appObject.AppConfig.EnableInstallChargeFiltering, clientID, chargeName);
                }
            }

            // Empty when the charge method matches neither branch.
            return charges;
        }

        /// <summary>
        /// Save updated installation charge
        /// </summary>
        /// <param name="appObject"></param>
        /// <param name="charge"></param>
        public static void SaveInstallationCharge(clsApplicationObject appObject, InstallationCharge charge)
        {
            // The data-access save calls take a list, so the single charge is wrapped in a
            // one-item list.
            InstallationChargeList charges = new InstallationChargeList();
            charges.Add(charge);

            if (appObject.User.Manufacturer)
            {
                appObject.RemoteDataAccessSQL.SaveInstallationCharges(charges);
            }
            else
            {
                // Results from both save paths are not checked, so failures are not reported here.
                appObject.RemoteDataAccess.SaveInstallationCharges(charges);
            }
        }
    }
}
