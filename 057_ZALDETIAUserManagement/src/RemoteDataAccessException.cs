using System;
using System.Data.SqlClient;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.User;

namespace ZALDETIA.UserManagement
{
  /// <summary>
  /// Implements exceptions for remote data access.
  /// </summary>
  public class RemoteDataAccessException : Exception
  {
    /// <summary>
    /// Return code carried with the exception. It is left at its default unless the thrower sets
    /// it.
    /// </summary>
    public WeltaRia.WebCommon.ReturnCodes errorcode;

    public RemoteDataAccessException()
    {
    }
  }
}
