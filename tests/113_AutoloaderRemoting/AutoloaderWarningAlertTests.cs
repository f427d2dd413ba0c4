/*
 * The test loads AutoloaderWarningAlert.dll by path from the test output folder and calls its
 * AlertWatcher through reflection. It then checks that the shutdown time reaches a handler on the
 * static AlertRecieved event.
 */
using System;
using System.IO;
using System.Reflection;
using Xunit;

namespace Suite.Tests
{
    public class AutoloaderWarningAlertTests
    {
        [Fact]
        public void AlertReachesTheSubscriberOfTheLoadedAssembly()
        {
            // The Autoloader loads AutoloaderWarningAlert.dll by name and calls AlertWatcher on it.
            string sPath = Path.Combine(Path.GetDirectoryName(typeof(AutoloaderRemoting.AutoloaderWarningAlert).Assembly.Location), "AutoloaderWarningAlert.dll");
            // The type is resolved with throwOnError and ignoreCase both true.
            Type oType = Assembly.LoadFrom(sPath).GetType("AutoloaderRemoting.AutoloaderWarningAlert", true, true);
            DateTime oReceived = DateTime.MinValue, oShutdown = new DateTime(2030, 1, 2, 3, 4, 5);
            AutoloaderRemoting.AutoloaderWarningAlert.OnAlertRecieved oHandler = t => oReceived = t;
            AutoloaderRemoting.AutoloaderWarningAlert.AlertRecieved += oHandler;
            // The handler fires only if LoadFrom resolves to the same loaded assembly as the
            // compile-time reference, because static events belong to one loaded type. The finally
            // block unsubscribes so the handler does not linger.
            try { oType.GetMethod("AlertWatcher").Invoke(Activator.CreateInstance(oType), new object[] { oShutdown }); }
            finally { AutoloaderRemoting.AutoloaderWarningAlert.AlertRecieved -= oHandler; }
            Assert.Equal(oShutdown, oReceived);
        }
    }
}
