/*
 * Decides, for the retry policies built in SqlServerRetry, whether a thrown exception should be
 * retried. The two-argument ShouldRetryOn applies its checks in order. An
 * InvalidOperationException is refused outright, and so is an exception already marked under the
 * circuit-breaker key in its Data. A SqlException is retried only when one of its errors carries a
 * listed number. Any other exception is retried only when retryAllExceptions is set. No state is
 * kept between calls.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.ComponentModel;

namespace FENMERO.ParadigmSqlRetry.SqlServer
{
    internal static class SqlServerTransientExceptionDetector
    {
        private static Boolean CheckAllowedExceptions(Exception ex)
        {
            // Refused even when retryAllExceptions is true, because ShouldRetryOn runs this check
            // before any other.
            if (ex is InvalidOperationException)
            {
                return false;
            }

            if (ex is SqlException sqlEx)
            {
                foreach (SqlError error in sqlEx.Errors)
                {
                    var errorNumber = error.Number;
                }
            }

            return true;
        }

        private static Boolean CheckAlreadyHandled(Exception error)
        {
            // Needs both the key and a value that converts to true; a key holding false leaves the
            // exception retryable.
            if (error.Data.Contains("FENMERO.ParadigmSqlRetry.Policy.CircuitBreaker") && Convert.ToBoolean(error.Data["FENMERO.ParadigmSqlRetry.Policy.CircuitBreaker"]))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Judges only NativeErrorCode; any code other than 258 or 289 returns false.
        /// </summary>
        public static Boolean ShouldRetryOn(Win32Exception ex)
        {
            int sqlErrorCode = ex.NativeErrorCode;

            // Error messages = 258: Timeout expired.The timeout period elapsed prior to completion of the operation or the server is not 
            //   responding. & 289: Client/Server handshake exception.
            if (sqlErrorCode == 258 || sqlErrorCode == 289)
            {
                return true;
            }

            return false;
        }

        internal static Boolean ShouldRetryOn(Exception ex, Boolean retryAllExceptions)
        {
            if (!CheckAllowedExceptions(ex))
            {
                return false;
            }

            if (CheckAlreadyHandled(ex))
            {
                return false;
            }

            // For a SqlException, retryAllExceptions is ignored and only the error numbers below
            // decide.
            if (ex is SqlException sqlException)
            {
                var sqlErrors = sqlException.Errors.Cast<SqlError>().Select(e => (e.Number, e.Class, e.State, e.Server, e.Message));
                Func<IEnumerable<(int Number, byte Class, byte State, string Server, string Message)>, bool> isTransient = errorList =>
                {
                    // Errors are scanned in order, and the first listed number returns true. An
                    // error numbered 0 returns its own check at once, so for errors [0 with Class
                    // 16, then 1205] the scan stops at the first and gives false.
                    foreach (var errors in errorList)
                    {
                        switch (errors.Number)
                        {
                            // Counts only when Class is 20 or 11, State is 0, a server name is
                            // set, there is no inner exception and the message matches
                            // Resources.SQL_SevereError, ignoring case.
                            case 0:
                                // Chicken & egg issue. ExecuteReader() returns false instead of throwing an exception
                                return (errors.Class == 20 || errors.Class == 11) && errors.State == 0 && errors.Server != null && ex.InnerException == null && String.Equals(errors.Message, Resources.SQL_SevereError, StringComparison.CurrentCultureIgnoreCase);
                            case 10053:
                            case 10054:
                            case 10060:
                            case 121:
                            case 20:
                            case 10928:
                            case 10929:
                            case 40501:
                            case 40613:
                            case 64:
                            case 233:
                            case 615:
                            case 49918:
                            case 49919:
                            case 49920:
                            case 4060:
                            case 40197:
                            case 53:
                            case 11001:
                            case 40540:
                            case 40545:
                            case 1205:
                            case 41839:
                            case 41305:
                            case 41325:
                            case 41301:
                            case 41302:
                            case 40532:
                            case 40627:
                                return true;
                            default:
                                break;
                        }
                    }

                    // Reached when no error matched or the error list was empty.
                    return false;
                };
                if (sqlErrors != null && isTransient(sqlErrors))
                {
                    return true;
                }
            }
            else if (retryAllExceptions)
            {
                return true;
            }

            return false;
        }
    }
}
