using System;
using System.Reflection;
using System.Windows.Forms;
using System.Net.Sockets;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Runs optional connectivity tests from a separate assembly loaded by reflection.
    /// </summary>
    public static class FENMEROConnectivityTestsLauncher
    {
        public static void TryPromptToRunTests(string applicationName, string fenmeroUsername, string fenmeroPassword, bool defaultYes)
        {
            try
            {
                // capture the parameters from this method, as well as the current assembly, for use in lamdas later
                var applicationNameCached = applicationName;
                var fenmeroUsernameCached = fenmeroUsername;
                var fenmeroPasswordCached = fenmeroPassword;
                var defaultYesCached = defaultYes;

                // create a lambda to handle problems while running the tests
                // whey will come in the form of bit-flagged FENMERO Connectivity test error codes
                Action<int[]> onErrorCallback = (errorCodes) =>
                {
                    if (AddPerformanceDataStatic.AddPerformanceDataObject != null && errorCodes != null)
                    {
                        for (int i = 0; i < errorCodes.Length; ++i)
                        {
                            var errorCode = (OperationType)errorCodes[i];
                            AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(errorCode, true, ConfiguratorTypes.ErrorCode, null, false, string.Empty);
                        }
                    }
                };

                // load the FENMEROConnectivityTests DLL
                var dllLocation = Assembly.GetCallingAssembly().Location;
                var assemblyFolder = System.IO.Path.GetDirectoryName(dllLocation);
                var myAssembly = Assembly.LoadFile(assemblyFolder + "\\" + "FENMEROConnectivityTests.dll");

                // call the TryPromptToRunTests method in the CenterPoint FENMERO Connectivity tests
                var myType = myAssembly.GetType("ZALDETIA.FENMEROConnectivityTests.FENMEROConnectivityTests");
                // This order must match the target method's parameters: name, user, password,
                // callback, defaultYes.
                var parameters = new object[] { applicationNameCached, fenmeroUsernameCached, fenmeroPasswordCached, onErrorCallback, defaultYesCached };
                myType.InvokeMember("TryPromptToRunTests", BindingFlags.InvokeMethod, null, myType, parameters);
            }
            catch
            {
                // if it's not there, we silently fail
            }
        }
    }
}
