using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Shared;
using System.Linq;


namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Notes:  
	/// (1)  You CANNOT inherit from ApplicationClient.  This will result in an infinite loop when the current user has not been set 
	/// because the ApplicationClient constructor creates the object ApplicationAssistant.NonAppDataProcessingUser on which user get ends up
	/// being called.  Inside that method, the ApplicationClient object is (accessed) or (created depending on where you are in loop).
	/// </summary>
	public class PKVendorAutoloaderInformation
	{
		/// <summary>
		/// The pkvendor info according to the webservices that talk to the pk server.
		/// </summary>
		public PKVendor PKVendorInfoFromWebServices;

		/// <summary>
		/// Holds whether this local pk vendor clients db needs to be deleted.
		/// </summary>
		public bool DeleteLocalPKVendorClientsDB;

		/// <summary>
		/// Holds a list of versions installed locally on the user's machine for each db on this pk vendor.
		/// </summary>
		public VersionsSetList LocalDBVersionInformation;

		/// <summary>
		/// Holds whether this pk vendor needs an autoloaderupdate, be it application-related or content-related.
		/// </summary>
		public bool NeedsAnyKindOfUpdate;

		/// <summary>
		/// Holds the autolooader structure for a PKVendor
		/// </summary>
		public PKVendorAutoloaderInformation(PKVendor PKVendorInfoFromWebServices)
		{
			this.PKVendorInfoFromWebServices = PKVendorInfoFromWebServices;
		}
	}//Class.
}
