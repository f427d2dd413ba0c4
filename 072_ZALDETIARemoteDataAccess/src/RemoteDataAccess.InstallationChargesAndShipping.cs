/*
 * Client-side wrappers over remote web services for record locks, installation categories and
 * charges, custom setup charges, excluded dates, shipping data, user groups, discounts, pay terms,
 * sales reps, print headers, server timestamps and PK version lookups. Most public methods call a
 * private worker and, if it returns PasswordExpired, call LoginUser and, on Success, the worker
 * once more. Workers get a proxy from GetSecureServices, GetQuoteService or GetAutoloaderService,
 * which also report a server version that some calls check before using a feature. Requests go out
 * through GetSerialization, and compressed replies come back through DecompressData followed by
 * LoadSerialization. Many public methods hold lock(this) for the whole call, retry included;
 * Monitor locks are reentrant, so a nested lock(this) on the same thread does not block.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Text;
using System.IO;
using System.Data.SqlClient;
using System.Globalization;
using Ionic.Zip;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.IDataAccess;
using ResourceSchedulingClassLibrary;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccess
{   
	public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
    {
        /// <summary>
        /// Creates a lock record on the server and, on success, writes the new ID back onto the
        /// caller's oLock. It makes no PasswordExpired retry, and it passes null and false as the
        /// extra GetSecureServices arguments, as RemoveLock does.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes AddLock(ZALDETIA.IDataAccess.Lock oLock)
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes ret;
                ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oServices;
                int? version;
                if (GetSecureServices(out oServices, out version, out ret, null, false))
                {
                    // The server must report version 2 or above; an older server gets
                    // FAILURE_DUPLICATE_KEY without any call. A null version makes the lifted
                    // comparison false, so the call still goes ahead, e.g. version null gives null
                    // < 2 == false.
                    if (version < 2)
                        return WeltaRia.WebCommon.ReturnCodes.FAILURE_DUPLICATE_KEY;
                    AddLockInputParams lockParams = new AddLockInputParams { Type = oLock.Type, AcquiredDate = oLock.AcquiredDate, UserID = oLock.UserID, UserName = oLock.UserName, LockToRecords = oLock.LockToRecords };
                    string msg;
                    // The returned code and the reply text are separate: ret comes from the call,
                    // while msg carries the serialized AddLockOutputParams when the server sends
                    // one.
                    ret = oServices.AddLock(lockParams.GetSerialization(), out msg);
                    // oLock.ID is only changed when msg is non-empty, so on an empty reply the
                    // caller's ID keeps whatever value it had before.
                    if (!string.IsNullOrEmpty(msg))
                    {
                        var lockResult = new AddLockOutputParams();
                        lockResult.LoadSerialization(msg);
                        oLock.ID = lockResult.ID;
                    }
                }
                return ret;
            }

        }
        /// <summary>
        /// Uses the same version gate as AddLock, so servers below version 2 get
        /// FAILURE_DUPLICATE_KEY. Like AddLock, it makes no PasswordExpired retry.
        /// </summary>
        public virtual WeltaRia.WebCommon.ReturnCodes RemoveLock(int lockID)
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes ret;
                ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oServices;
                int? version;
                if (GetSecureServices(out oServices, out version, out ret, null, false))
                {
                    if (version < 2)
                        return WeltaRia.WebCommon.ReturnCodes.FAILURE_DUPLICATE_KEY;
                    ret = oServices.RemoveLock(lockID);
                }
                return ret;
            }

        }

        /// <summary>
        /// Unlike the shipping and PK wrappers below, this one takes no lock(this), so concurrent
        /// callers on one instance may overlap, including their LoginUser calls.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes InstallationCategoriesDelete(ZALDETIA.CommonLibrary.InstallationCategoryList deletedCategories)
        {
            WeltaRia.WebCommon.ReturnCodes rc = InstallationCategoriesDeleteP(deletedCategories);
            // Only PasswordExpired triggers the re-login. The second attempt's code is returned
            // even if it is PasswordExpired again, so this never loops.
            if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
            {
                rc = LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = InstallationCategoriesDeleteP(deletedCategories);
            }
            return rc;
        }

        /// <summary>
        /// rc is seeded with FAILURE but GetSecureServices overwrites it through its out parameter,
        /// so when no proxy is available the caller sees that method's code, not FAILURE.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes InstallationCategoriesDeleteP(ZALDETIA.CommonLibrary.InstallationCategoryList deletedCategories)
        {
            WeltaRia.WebCommon.ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureService;
            int? ver;
            if (this.GetSecureServices(out oSecureService, out ver, out rc))
                rc = oSecureService.InstallationCategoriesDelete(deletedCategories.GetSerialization());
            return rc;
        }

        /// <summary>
        /// Same retry pattern as InstallationCategoriesDelete, also without lock(this); the whole
        /// list goes to the server in one serialized call.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes SaveInstallationCategoryList(ZALDETIA.CommonLibrary.InstallationCategoryList installCategories)
        {
            WeltaRia.WebCommon.ReturnCodes rc = SaveInstallationCategoryListP(installCategories);
            if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
            {
                rc = LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = SaveInstallationCategoryListP(installCategories);
            }
            return rc;
        }

        /// <summary>
        /// Worker for SaveInstallationCategoryList; each attempt serializes the list again, so a
        /// retry sends the list as it stands at that moment.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes SaveInstallationCategoryListP(ZALDETIA.CommonLibrary.InstallationCategoryList installCategories)
        {
            WeltaRia.WebCommon.ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureService;
            int? ver;
            if (this.GetSecureServices(out oSecureService, out ver, out rc))
                rc = oSecureService.SaveInstallationCategoryList(installCategories.GetSerialization());
            return rc;
        }

        /// <summary>
        /// Same retry pattern and no lock; deletions are sent as one serialized
        /// InstallationChargeList.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes DeleteInstallationCharges(ZALDETIA.CommonLibrary.InstallationChargeList deletedCharges)
        {
            WeltaRia.WebCommon.ReturnCodes rc = DeleteInstallationChargesP(deletedCharges);
            if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
            {
                rc = LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = DeleteInstallationChargesP(deletedCharges);
            }
            return rc;
        }

        /// <summary>
        /// Worker for DeleteInstallationCharges; returns the proxy-lookup code when no proxy is
        /// available.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes DeleteInstallationChargesP(ZALDETIA.CommonLibrary.InstallationChargeList deletedCharges)
        {
            WeltaRia.WebCommon.ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureService;
            int? ver;
            if (this.GetSecureServices(out oSecureService, out ver, out rc))
                rc = oSecureService.DeleteInstallationCharges(deletedCharges.GetSerialization());
            return rc;
        }

        /// <summary>
        /// Same retry pattern and no lock, for saving installation charges.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes SaveInstallationCharges(ZALDETIA.CommonLibrary.InstallationChargeList installCharges)
        {
            WeltaRia.WebCommon.ReturnCodes rc = SaveInstallationChargesP(installCharges);
            if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
            {
                rc = LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = SaveInstallationChargesP(installCharges);
            }
            return rc;
        }

        /// <summary>
        /// Worker for SaveInstallationCharges; one service call per attempt with the serialized
        /// list.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes SaveInstallationChargesP(ZALDETIA.CommonLibrary.InstallationChargeList installCharges)
        {
            WeltaRia.WebCommon.ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureService;
            int? ver;
            if (this.GetSecureServices(out oSecureService, out ver, out rc))
                rc = oSecureService.SaveInstallationCharges(installCharges.GetSerialization());
            return rc;
        }

        /// <summary>
        /// The list is passed by ref because the worker replaces it with a new instance on every
        /// attempt; no lock is taken.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillCustomSetupCharges(ref ZALDETIA.CommonLibrary.CustomSetupChargeList listCustomSetupCharges)
        {
            WeltaRia.WebCommon.ReturnCodes rc = FillCustomSetupChargesP(ref listCustomSetupCharges);
            if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
            {
                rc = LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = FillCustomSetupChargesP(ref listCustomSetupCharges);
            }
            return rc;
        }

        private WeltaRia.WebCommon.ReturnCodes FillCustomSetupChargesP(ref ZALDETIA.CommonLibrary.CustomSetupChargeList listCustomSetupCharges)
        {
            string strCustomSetupCharges = "";
            // The caller's list is replaced before any call, so on any failure, including no
            // proxy, the caller gets an empty list rather than its old contents.
            listCustomSetupCharges = new ZALDETIA.CommonLibrary.CustomSetupChargeList();
            WeltaRia.WebCommon.ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.FAILURE;

            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureService;
            int? ver;
            if (this.GetSecureServices(out oSecureService, out ver, out rc))
            {
                rc = oSecureService.GetCustomSetupCharges(ref strCustomSetupCharges);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    // The reply is compressed, so it must go through DecompressData before
                    // LoadSerialization can parse it. This only runs on Success.
                    strCustomSetupCharges = DecompressData(strCustomSetupCharges);
                    listCustomSetupCharges.LoadSerialization(strCustomSetupCharges);
                }
            }
            return rc;
        }

        /// <summary>
        /// Same retry pattern as FillCustomSetupCharges, for the excluded-dates list, without
        /// lock(this).
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillExcludedDates(ref ZALDETIA.CommonLibrary.ExcludedDatesList alExcludedDatesList)
        {
            WeltaRia.WebCommon.ReturnCodes rc = FillExcludedDatesP(ref alExcludedDatesList);
            if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
            {
                rc = LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = FillExcludedDatesP(ref alExcludedDatesList);
            }
            return rc;
        }

        private WeltaRia.WebCommon.ReturnCodes FillExcludedDatesP(ref ZALDETIA.CommonLibrary.ExcludedDatesList alExcludedDatesList)
        {
            string strExcludedDates = "";
            // Replaced up front, so a failed call leaves the caller with an empty
            // ExcludedDatesList.
            alExcludedDatesList = new ZALDETIA.CommonLibrary.ExcludedDatesList();
            WeltaRia.WebCommon.ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.FAILURE;

            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureService;
            int? ver;
            if (this.GetSecureServices(out oSecureService, out ver, out rc))
            {
                // The server call is GetExcludeDays; its compressed reply is decompressed and then
                // loaded, as for the other list fetches.
                rc = oSecureService.GetExcludeDays(ref strExcludedDates);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    strExcludedDates = DecompressData(strExcludedDates);
                    alExcludedDatesList.LoadSerialization(strExcludedDates);
                }
            }
            return rc;
        }

        /// <summary>
        /// Retries once after re-login; password is an out value and is assigned on every attempt,
        /// so after a retry it holds the second attempt's result.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetCenterpointPasswordFromServer(out string password)
        {
            WeltaRia.WebCommon.ReturnCodes rc = GetCenterpointPasswordFromServerP(out password);
            if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
            {
                rc = LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = GetCenterpointPasswordFromServerP(out password);
            }
            return rc;
        }

        /// <summary>
        /// Holds lock(this) across both attempts and the LoginUser call, so another locked method
        /// on this instance cannot run between the failed call and the retry.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillShippingBranchesClass(ref ZALDETIA.CommonLibrary.ShippingBranchList alList)
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes rc = FillShippingBranches(ref alList);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        rc = FillShippingBranches(ref alList);
                }
                return rc;
            }
        }

        /// <summary>
        /// Locked pass-through with no PasswordExpired retry; the worker's code is returned as is.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillShippingZonesClass(ref ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList alList)
        {

            lock (this)
            {
                return FillShippingZones(ref alList);
            }

        }

        /// <summary>
        /// The same UserID and Password are passed to both attempts; LoginUser does not change
        /// these arguments, only the session used by the next call.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillGroupsClass(ref ZALDETIA.CommonLibrary.GroupList oA, System.Guid UserID, string Password) 
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes rc = FillGroups(ref oA, UserID, Password);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        rc = FillGroups(ref oA, UserID, Password);
                }
                return rc;
            }
        }

        /// <summary>
        /// Three ref lists are filled by FillUserDiscounts; on a retry all three are passed again,
        /// so the caller sees the second attempt's results.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillUserDiscountsClass(ref ZALDETIA.CommonLibrary.UserDiscountsList ClientDiscounts, ref ZALDETIA.CommonLibrary.ClientShipAddrDiscountsList AddrDiscounts, ref ZALDETIA.CommonLibrary.DiscountBucketList Buckets, System.Guid UserID, string Password, System.Guid ClientID, WeltaRia.WebCommon.PKVendor vendor)
        {

            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes rc = FillUserDiscounts(ref ClientDiscounts, ref AddrDiscounts, ref Buckets, UserID, Password, ClientID, vendor);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        rc = FillUserDiscounts(ref ClientDiscounts, ref AddrDiscounts, ref Buckets, UserID, Password, ClientID, vendor);
                }
                return rc;
            }
        }

        /// <summary>
        /// Locked pass-through with no PasswordExpired retry.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillPayTermsClass(ref ZALDETIA.CommonLibrary.PayTermsList alPayTerms, ZALDETIA.CommonLibrary.ClientsList alClients)
        {

            lock (this)
            {
                return FillPayTerms(ref alPayTerms, alClients);
            }

        }

        /// <summary>
        /// Returns the clients' pay terms as raw XML through the ref string; locked, no retry.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillClientsPayTermsClass(ref string sClientsPayTermsXml, ZALDETIA.CommonLibrary.ClientsList alClients)
        {
            lock (this)
            {
                return FillClientsPayTerms(ref sClientsPayTermsXml, alClients);
            }
        }

        /// <summary>
        /// Locked pass-through with no retry; alClients is input and alClientInstallers is filled.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillClientInstallersClass(ZALDETIA.CommonLibrary.ClientsList alClients, ref ZALDETIA.CommonLibrary.ClientInstallersList alClientInstallers)
        {
            lock (this)
            {
                return FillClientInstallers(alClients, ref alClientInstallers);
            }
        }
        /// <summary>
        /// Locked pass-through with no retry, for PK version info by configurator and user.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillServerPKInfoClass(ref ZALDETIA.CommonLibrary.PKVersionInfoList alPKVersionInfo, System.Guid ConfiguratorID, System.Guid UserID)
        {
            lock (this)
            {
                return FillServerPKInfo(ref alPKVersionInfo, ConfiguratorID, UserID);
            }
        }
        /// <summary>
        /// Locked pass-through with no retry, for sales reps of the given clients.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillSalesRepClass(ref ZALDETIA.CommonLibrary.SalesRepList alSalesRep, ZALDETIA.CommonLibrary.ClientsList alClients)
        {
            lock (this)
            {
                return FillSalesRep(ref alSalesRep, alClients);
            }
        }
        /// <summary>
        /// Returns the clients' sales rep data as raw XML in the ref string; locked, no retry.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes FillClientsSalesRepClass(ref string sClientsSalesRepXml, ZALDETIA.CommonLibrary.ClientsList alClients)
        {

            lock (this)
            {
                return FillClientsSalesRep(ref sClientsSalesRepXml, alClients);
            }
        }

        /// <summary>
        /// Returns the PK type itself and drops the return code, so a caller cannot tell a failure
        /// from a real value of 0. The worker zeroes its ref argument first, so any failed path
        /// yields 0.
        /// </summary>
        public ZALDETIA.CommonLibrary.PKTypes GetPKType(Guid VersionID)
        {
            ZALDETIA.CommonLibrary.PKTypes ret = 0;

            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes rc = this.GetPKTypeP(VersionID, ref ret);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        GetPKTypeP(VersionID, ref ret);
                }
            }

            return ret;
        }

        /// <summary>
        /// Picks a service by version: the quote service when it reports version 13 or above,
        /// otherwise the autoloader service. If that fails, a last try goes to a quote service that
        /// reported no version. The result reaches the caller through the ref pkTypes.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes GetPKTypeP(System.Guid VersionID, ref ZALDETIA.CommonLibrary.PKTypes pkTypes)
        {
            pkTypes = 0;
            WeltaRia.WebCommon.ReturnCodes ret;
            ZALDETIA.RemoteDataAccess.sAutoloader.AutoloaderServices ap;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
            int? version;
            int? pkgervice;
            // tpe starts as General and is passed by ref, so General is also what gets cast back
            // if the service leaves it untouched.
            var tpe = ZALDETIA.CommonLibrary.PKTypes.General;
            // A quote service that reports a null version fails the >= 13 test because the lifted
            // comparison is false, so it falls through to the autoloader branch. For example,
            // pkgervice null gives null >= 13 == false.
            if (this.GetQuoteService(out quoteService, out pkgervice, out ret) && pkgervice >= 13)
            { 
                ret = quoteService.GetPKType(VersionID, ref tpe);
                pkTypes = (ZALDETIA.CommonLibrary.PKTypes)tpe;
            }
            else if (GetAutoloaderService(out ap, out version, out ret))
            {
                ret = WeltaRia.WebCommon.ReturnCodes.FAILURE;
                Guid ProdId = Guid.Empty;
                string ProdDesc = "";
                int RevNum = 0;
                int AvgPages = 0;
                int PKType = 0;
                int UpdateOnly = 0;
                // Only PKType is used from this call; the product ID, description, revision, page
                // count and update flag are fetched and discarded.
                ret = ap.GetPKVersion(ref ProdId, 
                                      ref ProdDesc, 
                                      ref RevNum, 
                                      ref AvgPages, 
                                      VersionID, 
                                      ref UpdateOnly,
                                      ref PKType);


                // pkTypes is only set on Success, so a failed autoloader call leaves the 0 set at
                // the top.
                if (ret == WeltaRia.WebCommon.ReturnCodes.Success)
                    pkTypes = (ZALDETIA.CommonLibrary.PKTypes)PKType;
            }
            // Runs after either branch fails, or when neither proxy was available.
            if (ret != WeltaRia.WebCommon.ReturnCodes.Success)
            {
                // The fallback only applies when a quote proxy exists but reported no version. A
                // quote service at version 13 or above already had its turn above and is not
                // called again.
                if (quoteService != null && pkgervice == null)
                {
                    try
                    {
                        ret = quoteService.GetPKType(VersionID, ref tpe);
                        pkTypes = (ZALDETIA.CommonLibrary.PKTypes)tpe;
                    }
                    catch { }
                }
            }
            
            return ret;
        }

        /// <summary>
        /// Locked wrapper with one re-login retry; pkVersion is by ref, so the value passed in is
        /// also what the worker tests for 0.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetCurrentPKVersion(ref int pkVersion, Guid configuratorID, List<int> brandList)
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes rc = this.GetCurrentPKVersionP(ref pkVersion, configuratorID, brandList);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        rc = this.GetCurrentPKVersionP(ref pkVersion, configuratorID, brandList);
                }
                return rc;
            }
        }

        private WeltaRia.WebCommon.ReturnCodes GetCurrentPKVersionP(ref int pkVersion, Guid configuratorID, List<int> brandList)
        {
            WeltaRia.WebCommon.ReturnCodes ret;
            ZALDETIA.RemoteDataAccess.sAutoloader.AutoloaderServices ap;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService quoteService;
            int? version;
            int? pkgervice;
            string brandsXml = null;
            // An empty brand list sends null instead of serialized XML. A null brandList throws
            // here, because Count is read before any service call.
            if (brandList.Count > 0)
                brandsXml = brandList.GetSerialization();
            // Same routing as GetPKTypeP: the quote service at version 13 or above, otherwise the
            // autoloader. Both receive the current user's ID from oUser.
            if (this.GetQuoteService(out quoteService, out pkgervice, out ret) && pkgervice >= 13)
                ret = quoteService.GetCurrentPKVersionForBrands(ref pkVersion, brandsXml, configuratorID, oUser.UserID);
            else if (this.GetAutoloaderService(out ap, out version, out ret))
                ret = ap.GetCurrentPKVersionForBrands(ref pkVersion, brandsXml, configuratorID, oUser.UserID);

            // The fallback is keyed on pkVersion still being 0, not on ret, so a caller that
            // passes in a non-zero pkVersion skips it even when both calls above failed.
            if (pkVersion == 0)
            {
                if (quoteService != null && pkgervice == null)
                {
                    // Exceptions are swallowed here too; ret and pkVersion then keep their earlier
                    // values.
                    try { ret = quoteService.GetCurrentPKVersionForBrands(ref pkVersion, brandsXml, configuratorID, oUser.UserID); }
                    catch { }
                }
            }
            return ret;
        }

        /// <summary>
        /// password is set to null first, so it is null whenever no proxy is available; otherwise
        /// the service call assigns it.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes GetCenterpointPasswordFromServerP(out string password)
        {
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureServices;
            WeltaRia.WebCommon.ReturnCodes ret;
            ret = WeltaRia.WebCommon.ReturnCodes.FAILURE;
            password = null;
            int? ver;
            if (this.GetSecureServices(out oSecureServices, out ver, out ret))
                ret = oSecureServices.GetCenterpointDBPassword(out password);
            return ret;
        }

        /// <summary>
        /// Worker for FillShippingBranchesClass: replaces the list, fetches the compressed branches
        /// text and loads it only on Success.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes FillShippingBranches(ref ZALDETIA.CommonLibrary.ShippingBranchList alList)
        {
            string strShippingBranches = "";
            alList = new ZALDETIA.CommonLibrary.ShippingBranchList();

            WeltaRia.WebCommon.ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.FAILURE;

            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureService;
            int? ver;
            if (this.GetSecureServices(out oSecureService, out ver, out rc))
            {
                rc = oSecureService.GetShippingBranches(ref strShippingBranches);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    strShippingBranches = DecompressData(strShippingBranches);
                    alList.LoadSerialization(strShippingBranches);
                }
            }
            return rc;
        }

        /// <summary>
        /// Same fetch, decompress and load sequence as FillShippingBranches, for shipping zones;
        /// the caller's list is empty on failure.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes FillShippingZones(ref ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList alList)
        {
            string strShippingZones = "";
            alList = new ZALDETIA.CommonLibrary.Scheduling.ShippingZoneList();

            WeltaRia.WebCommon.ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.FAILURE;

            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureService;
            int? ver;
            if (this.GetSecureServices(out oSecureService, out ver, out rc))
            {
                rc = oSecureService.GetShippingZones(ref strShippingZones);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    strShippingZones = DecompressData(strShippingZones);
                    alList.LoadSerialization(strShippingZones);
                }
            }
            return rc;
        }

        /// <summary>
        /// Same sequence for shipping methods; it has no retry of its own, so a PasswordExpired
        /// code is returned to its caller as is.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes FillShippingMethods(ref ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList alList)
        {
            string strShippingMethods = "";
            alList = new ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList();

            WeltaRia.WebCommon.ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.FAILURE;

            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureService;
            int? ver;
            if (this.GetSecureServices(out oSecureService, out ver, out rc))
            {
                rc = oSecureService.GetShippingMethods(ref strShippingMethods);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    strShippingMethods = DecompressData(strShippingMethods);
                    alList.LoadSerialization(strShippingMethods);
                }
            }
            return rc;
        }

        /// <summary>
        /// Builds an XML user-message document describing an exception and returns it as a string.
        /// </summary>
        private string CreateErrorMessage(Exception e, Guid QuoteID)
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings());

            writer.WriteStartElement("ZALDETIAMessage");
            writer.WriteAttributeString("type", "usermessage");
            writer.WriteStartElement("messagedata");
            writer.WriteStartElement("usermessage");
            // The text is "ERROR :" followed by the exception message, source and stack trace,
            // each on its own line, using the platform's newline.
            writer.WriteString("ERROR : " + System.Environment.NewLine + e.Message + System.Environment.NewLine + e.Source + System.Environment.NewLine + e.StackTrace);
            writer.WriteEndElement();//</usermessage>
            writer.WriteEndElement();//</messagedata>
            writer.WriteStartElement("backgroundprocessing");
            writer.WriteString("false");
            writer.WriteEndElement();//<backgroundprocessing>
            writer.WriteStartElement("displaymessagetouser");
            writer.WriteString("true");
            writer.WriteEndElement();//<displaymessagetouser>
            // Closes the root ZALDETIAMessage element. The resulting shape is
            // ZALDETIAMessage(type="usermessage") > messagedata > usermessage, then
            // backgroundprocessing=false and displaymessagetouser=true as siblings of messagedata.
            writer.WriteEndElement();
            // The writer must be flushed before sb is read, or buffered elements would be missing
            // from the returned string.
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Returns true as soon as one server answers IsAlive. It returns false when server access
        /// is disabled, when arrServers is empty, or when every probe fails or throws.
        /// </summary>
        public bool HaveServerConnection(string sServiceType)
        {
            bool bRet = false;

            if (m_bServerAccessDisabled == false)
            {
                for (int iIndex = 0; iIndex < arrServers.Count; iIndex++)
                {
                    try
                    {
                        if (arrServers[iIndex].ToString().Length > 0)
                        {
                            // The proxy is created only while the field is null, and its Url is
                            // set only then, from the entry being probed plus sServiceType. Once
                            // the field is set, later iterations probe through that same instance.
                            if (this.m_oSecureServices == null)
                            {
                                this.m_oSecureServices = new ZALDETIA.RemoteDataAccess.sQuote.QuoteService();
                                this.m_oSecureServices.Url = arrServers[iIndex].ToString() + sServiceType;
                            }
                            // Each probe waits up to 10000 ms, i.e. 10 seconds, so a list of three
                            // unreachable servers can block for about 30 seconds.
                            this.m_oSecureServices.Timeout = 10000;
                            if (this.m_oSecureServices.IsAlive() == true)
                            {
                                bRet = true;
                                break;
                            }
                        }
                    }
                    catch
                    {
                        // An exception from a probe counts as no connection, and the loop moves on
                        // to the next entry.
                        bRet = false;
                    }
                }
            }
            return bRet;
        }

        /// <summary>
        /// All four out dictionaries are assigned by each call to FillPreferencesGlobalChanges, so
        /// after a retry they hold the second attempt's results.
        /// </summary>
        public ReturnCodes FillPreferencesGlobalChangesClass(ref ArrayList oA, System.Guid UserID, string Password, 
            out Dictionary<Guid, List<int>> prefs, out Dictionary<Guid, List<int>> globalChanges, 
            out Dictionary<Guid, DateTime> prefsLastUpdated, out Dictionary<Guid, DateTime> globalChangesLastUpdated) 
        {
            lock (this)
            {
                ReturnCodes rc = FillPreferencesGlobalChanges(ref oA, UserID, Password, out prefs, out globalChanges, out prefsLastUpdated, out globalChangesLastUpdated);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        rc = FillPreferencesGlobalChanges(ref oA, UserID, Password, out prefs, out globalChanges, out prefsLastUpdated, out globalChangesLastUpdated);
                }
                return rc;
            }
        }

        /// <summary>
        /// Locked wrapper with one re-login retry; the progress callback is passed to both
        /// attempts.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetUserLastUpdate(ref DateTime lastupdate, ZALDETIA.CommonLibrary.IASIProgressCallback2 progress)
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes rc = this.UserLastUpdate(ref  lastupdate, progress);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        rc = this.UserLastUpdate(ref lastupdate, progress);
                }
                return rc;
            }
        }

        /// <summary>
        /// Same retry pattern without lock(this).
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes SavePreferences(ZALDETIA.CommonLibrary.Preferences.clsPreferencesList alPref)
        {
            WeltaRia.WebCommon.ReturnCodes rc = SavePreferencesP(alPref);
            if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
            {
                rc = LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                rc = SavePreferencesP(alPref);
            }
            return rc;
        }

        /// <summary>
        /// Returns DateTime.MinValue when the lookup fails, and the return codes are discarded, so
        /// MinValue is the only failure signal.
        /// </summary>
        public DateTime GetUserQuotePrintHeaderLastUpdate() 
        {
            lock (this)
            {
                DateTime lastupdate = DateTime.MinValue;
                if (this.UserQuotePrintHeaderLastUpdate(ref lastupdate) == ReturnCodes.PasswordExpired)
                {
                    ReturnCodes rc = this.LoginUser();
                    if (rc == ReturnCodes.Success)
                        this.UserQuotePrintHeaderLastUpdate(ref lastupdate);
                }
                return lastupdate;
            }
        }

        public ReturnCodes FillQuotePrintHeaders(ref ZALDETIA.CommonLibrary.QuotePrintHeaderList quotePrintHeaders)
        {
            lock (this)
            {
                var rc = this.FillQuotePrintHeadersP(ref quotePrintHeaders);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        rc = this.FillQuotePrintHeadersP(ref quotePrintHeaders);
                }
                return rc;
            }
        }

        /// <summary>
        /// Requires server version 5 or above; an older server gets FAILURE_DUPLICATE_KEY and an
        /// empty list. As with the other checks, a null version passes.
        /// </summary>
        private ReturnCodes FillQuotePrintHeadersP(ref ZALDETIA.CommonLibrary.QuotePrintHeaderList quotePrintHeaders)
        {
            string data = string.Empty;
            quotePrintHeaders = new ZALDETIA.CommonLibrary.QuotePrintHeaderList();
            WeltaRia.WebCommon.ReturnCodes rc;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureServices;
            int? version;
            if (this.GetSecureServices(out oSecureServices, out version, out rc))
            {
                if (version < 5)
                    return ReturnCodes.FAILURE_DUPLICATE_KEY;
                // Requests the headers for the current user from oUser, with true as the flag
                // argument, and loads the compressed reply only on Success.
                rc = oSecureServices.GetQuotePrintHeaders(oUser.UserID, true, ref data);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    var headers = this.DecompressData(data);
                    quotePrintHeaders.LoadSerialization(headers);
                }
            }
            return rc;
        }

        private WeltaRia.WebCommon.ReturnCodes GetServerTimeStampP(ref DateTime serverTimeStamp)
        {
            WeltaRia.WebCommon.ReturnCodes rc;
            ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices oSecureServices;
            int? version;
            if (this.GetSecureServices(out oSecureServices, out version, out rc))
            {
                string xmlTimeStamp = "";
                rc = oSecureServices.GetServerTimeStamp(ref xmlTimeStamp);
                // The server text must match "yyyy-MM-dd HH:mm:ss" exactly under the invariant
                // culture, or ParseExact throws FormatException. The parsed value carries no time
                // zone.
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    serverTimeStamp = DateTime.ParseExact(xmlTimeStamp, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
            }
            return (rc);
        }

        /// <summary>
        /// Locked wrapper with one re-login retry; serverTimeStamp is only changed on a successful
        /// parse.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetServerTimeStamp(ref DateTime serverTimeStamp)
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes rc = this.GetServerTimeStampP(ref serverTimeStamp);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        rc = this.GetServerTimeStampP(ref serverTimeStamp);
                }

                return rc;
            }
        }

        /// <summary>
        /// Takes lock(this) even though its only caller already holds it; the lock is reentrant on
        /// the same thread, so this does not deadlock. It uses the quote service and the same exact
        /// timestamp format as GetServerTimeStampP.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes GetQuoteLastUpdatedP(Guid QuoteID, ref DateTime LastUpdated)
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes rc;
                ZALDETIA.RemoteDataAccess.sQuote.QuoteService oSecureServices;
                int? version;
                if (this.GetQuoteService(out oSecureServices, out version, out rc))
                {
                    string xmlLastUpdated = "";
                    rc = oSecureServices.GetQuoteLastUpdated(QuoteID, ref xmlLastUpdated);
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        LastUpdated = DateTime.ParseExact(xmlLastUpdated, "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
                }
                return (rc);
            }
        }
        /// <summary>
        /// Locked wrapper with one re-login retry; LastUpdated keeps its incoming value unless a
        /// call succeeds.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetQuoteLastUpdated(Guid QuoteID, ref DateTime LastUpdated)
        {
            lock (this)
            {
                WeltaRia.WebCommon.ReturnCodes rc = this.GetQuoteLastUpdatedP(QuoteID, ref LastUpdated);
                if (rc == WeltaRia.WebCommon.ReturnCodes.PasswordExpired)
                {
                    rc = LoginUser();
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                        rc = this.GetQuoteLastUpdatedP(QuoteID, ref LastUpdated);
                }

                return rc;
            }
        }

        /// <summary>
        /// Delegates to the three-argument overload with false as the last argument.
        /// </summary>
        public ArrayList GetQuotesNotIntegratedForUser(Guid UserID, bool AllQuotes)
        {
            return this.GetQuotesNotIntegratedForUser(UserID, AllQuotes, false);
        }

        /// <summary>
        /// Same query as GetQuotesNotIntegratedForUser, but passes true as the last argument.
        /// </summary>
        public ArrayList GetQuotesNotIntegratedForUserInclCertified(Guid UserID, bool AllQuotes)
        {
            return this.GetQuotesNotIntegratedForUser(UserID, AllQuotes, true);
        }

        /// <summary>
        /// Delegates to the three-argument client overload with false as the last argument.
        /// </summary>
        public ArrayList GetQuotesNotIntegratedForClient(Guid ClientID, bool AllQuotes)
        {
            return this.GetQuotesNotIntegratedForClient(ClientID, AllQuotes, false);
        }

        /// <summary>
        /// Same query as GetQuotesNotIntegratedForClient, but passes true as the last argument.
        /// </summary>
        public ArrayList GetQuotesNotIntegratedForClientInclCertified(Guid ClientID, bool AllQuotes)
        {
            return this.GetQuotesNotIntegratedForClient(ClientID, AllQuotes, true);
        }
    }
}
