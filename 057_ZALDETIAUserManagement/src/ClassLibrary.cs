using System.Data.SqlClient;


using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;
using WeltaRia.WebCommon;

namespace ZALDETIA.UserManagement
{
  public class ClassLibrary
  {
    /// <summary>
    /// Factory method that allows for the creation of either a User Management Data access object or
    /// User Management Data Access SQL object.
    /// </summary>
    public static IUserManagementDataAccess CreateDataAccess( clsApplicationConfiguration configObject, clsUser user )
    {
      // Local Variable(s).
      IUserManagementDataAccess iUMDA = null;

      // Create the correct object based on our current user.
      if ( user.Manufacturer )
        iUMDA = new UserManagementDataAccessSQL( configObject, user );
      else
        iUMDA = new UserManagementDataAccess( configObject, user );
      // Return our newly created User Management Data Access object.
      return iUMDA;
    }

    /// <summary>
    /// Unlike CreateDataAccess, this never checks the Manufacturer flag, so web callers always get
    /// the UserManagementDataAccess implementation.
    /// </summary>
    public static IUserManagementDataAccess CreateWebDataAccess( clsApplicationConfiguration configObject, clsUser user )
    {
      return new UserManagementDataAccess( configObject, user );
    }

    /// <summary>
    /// Returns true if at least one character is not '*'. Empty input gives false; null input
    /// throws.
    /// </summary>
    public static bool ContainsNonWildCardChars( string Input )
    {
      bool Result = false;

      foreach ( char c in Input.ToCharArray() )
      {
	if ( c != '*' )
	  Result = true;
      }

      return Result;
    }

    /// <summary>
    /// Returns true if any character is '*'. Empty input gives false.
    /// </summary>
    public static bool ContainsWildCardChars( string Input )
    {
      bool Result = false;

      foreach ( char c in Input.ToCharArray() )
      {
	if ( c == '*' )
	  Result = true;
      }

      return Result;
    }

    /// <summary>
    /// Counts the characters that are not '*'; for example "ab*c*" gives 3.
    /// </summary>
    public static int NumberOfNonWildCardChars( string Input )
    {
      int Count = 0;

      foreach ( char c in Input.ToCharArray() )
      {
	if ( c != '*' )
	  Count++;
      }

      return Count;
    }

    /// <summary>
    /// Returns the first row for the user's own ID, or null when the lookup returns null or an
    /// empty list. The data source follows the Manufacturer flag, as in CreateDataAccess.
    /// </summary>
    public static UserDataMgt GetUserInfo(clsApplicationConfiguration configObject, clsUser user)
    {
      IUserManagementDataAccess iUMDA = CreateDataAccess(configObject, user);

      UserDataMgt tempUDM = null;

      UserDataMgtList tempList = iUMDA.GetUserInfo(user.UserID);

      if (tempList != null && tempList.Count > 0)
      {
	tempUDM = tempList[0];
      }

      return tempUDM;
    }
  }
}
