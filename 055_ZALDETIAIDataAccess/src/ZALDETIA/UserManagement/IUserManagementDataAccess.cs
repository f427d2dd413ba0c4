/*
 * Declares the data-access contract for user management: users and clients, companies, sales reps,
 * groups, reports, stores and business segments, cache and remoting options, print headers,
 * pricing profiles, two-step companies and client locks. It returns typed list objects from
 * CommonLibrary and related namespaces rather than raw tables.
 */
using System;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using WeltaRia.WebCommon;
using ZALDETIA.User;

namespace ZALDETIA.UserManagement
{
	public interface IUserManagementDataAccess
	{
		ClientDataList GetClientInfo(Guid ClientID);
		UserDataMgtList GetUserInfo(Guid userID);
		ZALDETIA.AutoloaderLib.Shared.clsMachineList GetMachinesCorrespondingTo(Guid userID);
		void InsertNewUser(UserDataMgt user, UserClientDataList ClientList);
		void DeleteClient(Guid ClientID);
		void DeleteUser(Guid userID);
		ReturnCodes UpdateClient(ClientData client);
		/// <summary>
		/// Takes the old user data and the client list along with the new data, while the overload
		/// below takes only the updated user. Both report their outcome through ReturnCodes.
		/// </summary>
		ReturnCodes UpdateUser(UserDataMgt user, UserDataMgt oldInfoUser, UserClientDataList ClientList);
		ReturnCodes UpdateUser(UserDataMgt user);
		ReturnCodes UpdateUserCacheOptions(Guid UserID, Guid MachineID, DataCacheOptions CacheOptions);
		DataCacheOptions GetUserCacheOptions(Guid UserID, Guid MachineID);
		UserClientDataList GetClientList(Guid userID, bool isManufacturer);
		ReturnCodes UpdateUserRemotingOptions(Guid UserID, int RemoteServerID);
		/// <summary>
		/// This overload filters by three name patterns, a group and ActiveOnly. The overload below
		/// takes only the user and isManufacturer.
		/// </summary>
		UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer, string UserNamePattern, string FullNamePattern, string CompanyNamePattern, Guid groupID, bool ActiveOnly);
		UserDataMgtList GetUsersCorrespondingTo(Guid userID, bool isManufacturer);
		TwoStepCompanyDataList GetCompanyCorrespondingTo(Guid ClientID, bool isManufacturer);
		TwoStepCompanyData GetCompany(Guid companyID);
		SalesRepList GetSalesRepCorrespondingTo(List<Guid> clients, bool isManufacturer);
		ClientDataList GetClientCorrespondingTo(Guid clientID, bool skipUserToClientsFiltering);
		ReturnCodes UpdateSelf(UserDataMgt user);
		/// <summary>
		/// Adds client name and number patterns to the overload above. Here the first parameter is
		/// named UserID; above, it is named clientID.
		/// </summary>
		ClientDataList GetClientCorrespondingTo(Guid UserID, bool skipUserToClientsFiltering, string ClientNamePattern, string ClientNumberPattern);
		GroupDataList GetPossibleGroupsOf(Guid userID);
		bool IsUserNameExist(String userName);
		bool IsUserManager(UserDataMgt user);
		bool IsUserClientManager(UserDataMgt user);
		/// <summary>
		/// The salt comes back through an out parameter and not as a return value.
		/// </summary>
		void UpdatePassword(UserDataMgt user, Int32 iUpdateExpirationDays, out Byte[] salt);
		Boolean GetAccessLock(UserDataMgt user);
		void ReleaseAccessLock(UserDataMgt user);
		ReportList GetAllReports();
		ReportList GetReportsForClient(Guid ClientID);
		void SetReportsForClient(Guid ClientID, ReportList reports);
		// The following methods returns store and or business segment options that the user have pattern access to
		WindowStoreDataList GetWindowStoreOptions(Guid userID);
		BusinessSegmentDataList GetBusinessSegmentOptions(Guid userID);
		/// <summary>
		/// The six Boolean flags are positional, so only argument order ties each value to its
		/// application.
		/// </summary>
		void UpdateUsersToApps(Guid UserID, Boolean CenterPoint, Boolean CalnoVio, Boolean PKTools, Boolean CreateNewPK, Boolean EMU, Boolean CacheManager);
		DiscountInfoList GetDiscountsForClientLimitedInfo(Guid clientID);
		UserDataMgtList GetSupportedUsersForUser(Guid userID, bool manufacturer);
		void SaveSupportedUsersForUser(List<Guid> supportedUsers, Guid userID);
		int GetEULAAcceptedVersion(Guid userID);
		void UpdateEULAVersion(Guid userID, int acceptedVersion);
		QuotePrintHeaderList GetQuotePrintHeaders(Guid UserID, Boolean IncludeAssignedHeader);
		void SaveQuotePrintHeaders(QuotePrintHeaderList QuotePrintHeaders);
		Boolean IsQuotePrintHeaderExist(string HeaderName);
		// Pricing Profile functions
		int AddPricingProfile(PricingProfile pricingProfile);
		bool UpdatePricingProfile(PricingProfile pricingProfile);
		bool DeletePricingProfile(int ProfileID);
		PricingProfiles GetUserPricingProfiles(Guid userID, bool activeOnly);
		PricingProfile GetPricingProfile(int ProfileID);

		// Two Step Company functions
		bool SaveUserTwoStepCompany(Guid userId, Guid twoStepCompanyId, bool setDefault);
		bool UserIntegrationIdIsUnique(Guid userId, string userIntegrationId);
		bool UserEmailAddressIsUnique(Guid userId, string userEmail);
		Guid GetDefaultTwoStepCompanyID(Guid userId, Guid clientId);
		/// <summary>
		/// clientId is nullable here, unlike in GetDefaultTwoStepCompanyID.
		/// </summary>
		UserToTwoStepCompanyList GetTwoStepCompaniesForUser(Guid userId, Guid? clientId);
		bool RemoveTwoStepCompanyForUser(Guid userId, Guid companyId);

		// Client Locking
		bool GetClientLock(Guid ClientID, Guid UserID, out string LockedByUserName, out DateTime LockedTime);
		Boolean ReleaseClientLock(Guid ClientID, Guid UserID);
		Boolean CheckClientLock(Guid ClientID, Guid UserID);
	}
}
