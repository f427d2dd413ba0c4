// The web services the data access talks to and the versions of those that only it names (the Secure and
// Autoloader services' versions stand in ZALDETIA.AutoloaderLib).
using System;
using System.Linq;

namespace ZALDETIA.RemoteDataAccess
{
	public enum ServiceType
	{
		QuoteService,
		SecureService,
		AutoloaderService,
		UserManagementServices
	}

	/// <summary>
	/// Versions of the QuoteService web service. The calls test the server's version up to 12 for their
	/// newer methods; the encoding change is the last one, above those.
	/// </summary>
	public enum QuoteServicesVersion
	{
		Base = 1,
		UTF8WithBOMInsteadOfDefaultEncoding = 13
	}

	/// <summary>Versions of the UserManagementServices web service.</summary>
	public enum UserManagementServicesVersion
	{
		Base = 1,
		UTF8WithBOMInsteadOfDefaultEncoding = 2
	}

	public static class EnumHelpers
	{
		/// <summary>The member of enum T with the highest value.</summary>
		public static T GetHighestValue<T>() where T : struct
		{
			return Enum.GetValues(typeof(T)).Cast<T>().Max();
		}
	}
}
