using System;
using System.IO;
using System.Net;
using ZALDETIA.LocalDataAccess;
using WeltaRia.WebCommon;
using ZALDETIA.UserManagement;

namespace ZALDETIA.ApplicationObject
{
	public static class EULA
	{
		#region Constants
		private const string EULA_REQUIRED_FILENAME = "CenterpointEULA.ver";
		#endregion

		#region Constructor

		/// <summary>
		/// Determines if the user accepting a new version of the agreement is required.
		/// </summary>
		/// <param name="appObject"></param>
		public static bool UserAcceptanceRequired( clsApplicationObject appObject )
		{
			bool bUserAcceptanceRequired = false;

			// Manufacturer users are never asked to accept the agreement.
			if( ! appObject.User.Manufacturer )
			{
				int iAcceptedVersion = 0;
				IUserManagementDataAccess oUMDA = ClassLibrary.CreateWebDataAccess( appObject.AppConfig, appObject.User );

				// In local mode, or when the server call throws WebException, the server version
				// stays 0, so acceptance is only skipped if the local copy already matches.
				bool bServerConnected = !appObject.User.LocalMode;
				if( bServerConnected )
				{
					try
					{
						iAcceptedVersion = oUMDA.GetEULAAcceptedVersion( appObject.User.UserID );
					}
					catch( WebException )
					{
						bServerConnected = false;
					}
				}

				int iLocalAcceptedVersion = clsDataAccessStatic.GetEULAAcceptedVersion( appObject.AppConfig.LocalUserDatabase, appObject.User.UserID );

				int iCurrentVersion = GetCurrentVersionNumber( appObject );
				// Acceptance is required only when neither the server nor the local copy matches
				// the current version; if one matches, the other is updated from it.
				if( ( iAcceptedVersion != iCurrentVersion ) || ( iLocalAcceptedVersion != iCurrentVersion ) )
				{
					if( ( iAcceptedVersion == iCurrentVersion ) && ( iLocalAcceptedVersion != iCurrentVersion ) )
					{
						// If the local version is wrong, but the data access version is right, fix the local one.
						clsDataAccessStatic.UpdateEULAAcceptance( appObject.AppConfig.LocalUserDatabase, appObject.User.UserID, iCurrentVersion );
					}
					else if( ( iAcceptedVersion != iCurrentVersion ) && ( iLocalAcceptedVersion == iCurrentVersion ) )
					{
						// Perform a Sync Here.
						if( bServerConnected )
						{
							try
							{
								// Updating the server is best effort; a WebException leaves it to
								// be retried at the next check.
								oUMDA.UpdateEULAVersion( appObject.User.UserID, iCurrentVersion );
							}
							catch( WebException )
							{
							}
						}
					}
					else
					{
						// Neither up to date.
						bUserAcceptanceRequired = true;
					}
				}
			}
			return bUserAcceptanceRequired;
		}

		/// <summary>
		/// Places any EULA Accepted Version updates in the database so that it doesn't need to be asked again unless the file indicates that it needs to be acceped again.
		/// </summary>
		/// <param name="appObject"></param>
		public static void UpdateEULAAcceptance( clsApplicationObject appObject )
		{
			// The local copy is written first, so acceptance holds offline even if the server
			// update fails.
			int iCurrentVersion = GetCurrentVersionNumber( appObject );

			// Update the local data.
			clsDataAccessStatic.UpdateEULAAcceptance(appObject.AppConfig.LocalUserDatabase, appObject.User.UserID, iCurrentVersion);
			IUserManagementDataAccess oUMDA = ClassLibrary.CreateWebDataAccess( appObject.AppConfig, appObject.User );

			// Update the Server Data.  It will be sync'ed in the next login if the update fails.
			try
			{
				oUMDA.UpdateEULAVersion(appObject.User.UserID, iCurrentVersion);
			}
			catch( WebException )
			{
				// Not a problem, will sync in next login.
			}
		}

		/// <summary>
		/// Determines if Centerpoint requires a EULA or not.
		/// </summary>
		/// <param name="appObject">The current application object.</param>
		public static bool CustomerRequiresEULA( clsApplicationObject appObject )
		{
			bool bCustomerRequiresEULA = false;


			// The agreement is required when the marker file is absent; its presence turns the
			// agreement off.
			if (!new FileInfo(appObject.AppPath + @"\" + EULA_REQUIRED_FILENAME).Exists)
			{
				bCustomerRequiresEULA = true;
			}

			return bCustomerRequiresEULA;
		}

		/// <summary>
		/// Determines if a user should be allowed to click the menu item to view the EULA.
		/// </summary>
		/// <param name="appObject">The current application object.</param>
		public static bool AllowUserToViewEULA( clsApplicationObject appObject )
		{
			bool bAllowUserToViewEULA = false;

			if( CustomerRequiresEULA( appObject ) && ( ! appObject.User.Manufacturer ) )
			{
				bAllowUserToViewEULA = true;
			}

			return bAllowUserToViewEULA;
		}

		public static void SetCustomEULA(int versionNumber, string text)
		{
			if (versionNumber < 0)
				throw new ArgumentException("Version numbers must be greater than or equal to zero.", "versionNumber");

			// Custom may have problems if the version numbers are the same as the standard version, so always go negative.
			versionNumber *= -1;
			CustomEULAText = text;
			CustomVersionNumber = versionNumber;
		}

		public static string GetCurrentEULAText(clsApplicationObject appObject)
		{
			if (appObject.AppConfig.AllowCustomEULA && HasCustomEULA)
				return CustomEULAText;

			return(ApplicationObjectResources.Strings.EULACurrent);
		}

		private static bool HasCustomEULA
		{
			get
			{
				// Only a negative version with non-empty text counts, so SetCustomEULA(0, ...)
				// leaves the standard agreement in use.
				return (CustomVersionNumber < 0 && !string.IsNullOrEmpty(CustomEULAText));
			}
		}

		private static int CustomVersionNumber
		{
			get;
			set;
		}

		private static string CustomEULAText
		{
			get;
			set;
		}

		#endregion

		#region Private Methods
		private static int GetCurrentVersionNumber( clsApplicationObject appObject )
		{
			int iCurrentVersion;
			// Must agree with GetCurrentEULAText so the version recorded as accepted belongs to
			// the text that was shown.
			if (appObject.AppConfig.AllowCustomEULA && HasCustomEULA)
				iCurrentVersion = CustomVersionNumber;
			else
				iCurrentVersion = System.Convert.ToInt32(ApplicationObjectResources.Strings.EULAVersion);

			return (iCurrentVersion);
		}
		#endregion
	}
}
