using System;
using System.Diagnostics;

namespace ZALDETIA.PKError
{
    /// <summary>
    /// The shared handler that the model's catch blocks hand an error from the product logic to. The
    /// pop-up of such errors belongs to the client layer, so here the error is traced and reported as
    /// not handled: the caller rethrows it.
    /// </summary>
    public static class clsPKError
    {
        public static bool HandleError(System.Exception ex)
        {
            Trace.TraceError("PK error: {0}", ex);
            return false;
        }
    }
}
