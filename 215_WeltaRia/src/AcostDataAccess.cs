/*
 * Abstract price lookup, set up from a connection string, that can be called across application
 * domains.
 */
using System;

namespace WeltaRia
{
    public abstract class ACostDataAccess : MarshalByRefObject, IDisposable
    {
        public override object InitializeLifetimeService()
        {
            // A null lease means remoted instances never expire.
            return null;
        }
        public void Dispose()
        {
        }
        public abstract void Initialize(string ItemMasterConnectionString);
        public abstract float LookupPrice(string ItemCode);
    }
}
