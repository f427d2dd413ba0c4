using System;

namespace AutoloaderRemoting
{
    //remoting client (server calls this code and acts on it)
    public class AutoloaderWarningAlert : MarshalByRefObject
    {
        //event to indicate that a warning alert was received
        public delegate void OnAlertRecieved(DateTime ShutdownTime);
        /// <summary>
        /// Static, so handlers are shared by every instance, whichever instance the server calls.
        /// </summary>
        public static event OnAlertRecieved AlertRecieved;

        /// <summary>
        /// Handlers run synchronously on the thread that delivered the remote call.
        /// </summary>
        public void AlertWatcher(DateTime ShutdownTime)
        {
            //check whether or not the main program subscribed to the event
            if (AlertRecieved != null)
            {
                //provide a shutdown time to do something on
                AlertRecieved(ShutdownTime);
            }
        }
    }
}
