/*
 * Outcome codes returned by the autoloader data access calls; values are implicit, so inserting a
 * member anywhere but the end shifts every later number.
 */
using System;

namespace ZALDETIA.Autoloader
{
  public enum AutoloaderReturnCode
  {
    BadUserNameOrPassword,//0
    NetworkProblems,//1
    InvalidSessionID,//2
    BadUserID,//3
    Success,//4
    SystemClosed,//5
    UserLocked,//6
    SystemError,//7
    QuoteExpired,//8
    QuoteInvalid,//9
    ServerError,//10
    DataConcurrencyError,//11
    DBNull,//12
    AccessServerDatabaseError,//13
    InvalidDirectory,//14
    InvalidFile,//15
    QuoteLocked, //16
    UserNotFound,//17
    Canceled,//18
    SupportIssue,//19
    SuccessButPasswordAboutToExpire,//20
    PasswordExpired,//21
    DataNotFoundInDatabase,//22
    NotFinished,//23
    InvalidUserForApplication,//24
    /// <summary>
    /// Implicitly 25, following InvalidUserForApplication at 24.
    /// </summary>
    InvalidAuthenticationKey,
    InactiveUser, //26
    QuoteHasBeenArchived,//27
    InvalidDeviceForUser,//28
    ServerUpdating, //29
    /// <summary>
    /// Implicitly 30; FileNotFound is 31.
    /// </summary>
    IncompatibleVersion,
    FileNotFound
  };
}
