/*
 * Maps four service names to version numbers and looks up per-service version overrides. Each
 * number comes from the highest member of its matching enum. GetVersionMapping gathers the name
 * and number pairs into a new dictionary. GetServiceVersion translates a ServiceType into the same
 * name and asks ApplicationVersioning for an override, but only when versioning is enabled.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Versioning;
using ZALDETIA.AutoloaderLib;

namespace ZALDETIA.RemoteDataAccess
{
	public static class VersioningHelper
	{
		public const string QuoteServiceVersioningName = "QuoteService";
		public const string SecureServicesVersioningName = "SecureServices";
		public const string AutoloaderServicesVersioningName = "AutoloaderServices";
		public const string UserManagementServicesVersioningName = "UserManagementServices";

		/// <summary>
		/// Each of these four properties converts the highest member of its enum to int. A new,
		/// higher enum member therefore raises the reported number with no change here.
		/// </summary>
		public static int QuoteServiceVersionNumber
		{
			get { return Convert.ToInt32(EnumHelpers.GetHighestValue<QuoteServicesVersion>()); }
		}

		public static int SecureServicesVersionNumber
		{
			get { return Convert.ToInt32(EnumHelpers.GetHighestValue<SecureServicesVersion>()); }
		}

		public static int AutoloaderServicesVersionNumber
		{
			get { return Convert.ToInt32(EnumHelpers.GetHighestValue<AutoloaderServicesVersion>()); }
		}

		public static int UserManagementServicesVersionNumber
		{
			get { return Convert.ToInt32(EnumHelpers.GetHighestValue<UserManagementServicesVersion>()); }
		}


		/// <summary>
		/// Builds a fresh dictionary on every call, adding the web-service entries first and then
		/// the application entries.
		/// </summary>
		public static Dictionary<string, int> GetVersionMapping()
		{
			var versions = new Dictionary<string, int>();
			GetWebServiceVersionMapping(versions);
			GetApplicationVersionMapping(versions);
			return versions;
		}

		/// <summary>
		/// Dictionary.Add throws ArgumentException on an existing key, so the dictionary passed in
		/// must not already hold any of these four names. Calling this twice on one dictionary
		/// throws.
		/// </summary>
		public static void GetWebServiceVersionMapping(Dictionary<string, int> versions)
		{
			versions.Add(AutoloaderServicesVersioningName, AutoloaderServicesVersionNumber);
			versions.Add(QuoteServiceVersioningName, QuoteServiceVersionNumber);
			versions.Add(SecureServicesVersioningName, SecureServicesVersionNumber);
			versions.Add(UserManagementServicesVersioningName, UserManagementServicesVersionNumber);
		}

		/// <summary>
		/// Adds nothing, so GetVersionMapping ends up with exactly the four web-service entries.
		/// </summary>
		public static void GetApplicationVersionMapping(Dictionary<string, int> versions)
		{
		}

		/// <summary>
		/// Returns null when ApplicationVersioning is disabled. Otherwise it returns whatever
		/// CheckForVersionOverride gives for the service's name, which is separate from the
		/// enum-based numbers above.
		/// </summary>
		public static int? GetServiceVersion(ServiceType serviceType)
		{
			var versionNumber = default(int?);

			if (ApplicationVersioning.Enabled)
			{
				var versionOperationName = string.Empty;

				switch (serviceType)
				{
					case ServiceType.QuoteService:
						{
							versionOperationName = QuoteServiceVersioningName;
							break;
						}

					case ServiceType.SecureService:
						{
							versionOperationName = SecureServicesVersioningName;
							break;
						}
					case ServiceType.AutoloaderService:
						{
							versionOperationName = AutoloaderServicesVersioningName;
							break;
						}
					case ServiceType.UserManagementServices:
						{
							versionOperationName = UserManagementServicesVersioningName;
							break;
						}
				}

				// A service type with no case in the switch leaves the name empty and still
				// reaches this lookup.
				versionNumber = ApplicationVersioning.CheckForVersionOverride(versionOperationName);
			}

			return versionNumber;
		}
	}
}
