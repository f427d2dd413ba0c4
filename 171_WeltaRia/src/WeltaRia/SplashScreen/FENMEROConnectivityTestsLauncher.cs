/*
 * Loads a connectivity-test assembly at run time, starts its prompt through reflection, and turns
 * each error code that the tests report back into a performance record.
 */
using System;
using System.Reflection;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace WeltaRia.SplashScreen
{
	public static class FENMEROConnectivityTestsLauncher
	{
		/// <summary>
		/// Loads FENMEROConnectivityTests.dll from the calling assembly's folder and calls its
		/// static TryPromptToRunTests by reflection. Every failure, including a missing DLL, is
		/// swallowed.
		/// </summary>
		public static void TryPromptToRunTests(string applicationName, string fenmeroUsername, string fenmeroPassword, bool defaultYes)
		{
			try
			{
				string currentExecutingAssemblyPath = System.Reflection.Assembly.GetCallingAssembly().Location;
				string assemblyBasePath = System.IO.Path.GetDirectoryName(currentExecutingAssemblyPath);
				string assemblyLocation = assemblyBasePath + "\\FENMEROConnectivityTests.dll";
				Assembly connectivityTestsAssembly = Assembly.LoadFile(assemblyLocation);
				Type connectivityTestsType = connectivityTestsAssembly.GetType("ZALDETIA.FENMEROConnectivityTests.FENMEROConnectivityTests");
				// The argument array must match the target's parameters in order: three strings,
				// an Action<int[]> callback, then the bool. The method is invoked as a static
				// member on the type. If GetType finds no such type, the resulting
				// NullReferenceException is swallowed by the catch below.
				connectivityTestsType.InvokeMember("TryPromptToRunTests", BindingFlags.InvokeMethod, null, connectivityTestsType, new object[] { applicationName, fenmeroUsername, fenmeroPassword , new Action<int[]>(errorCodes => 
				{
					if (AddPerformanceDataStatic.AddPerformanceDataObject != null && errorCodes != null)
					{
						for (int errCodeIndex = 0; errCodeIndex < errorCodes.Length; errCodeIndex++)
						{
							int errorCode = errorCodes[errCodeIndex];
							// Each reported int is cast straight to OperationType, so the tests'
							// codes must use that enum's numbering. An int with no named member
							// still casts without error.
							OperationType currentErrorOperation = (OperationType)errorCode;
							AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(currentErrorOperation, true, unchecked((ZALDETIA.CommonLibrary.ConfiguratorTypes)(-1)), null, false, string.Empty);
						}
					}
				}), defaultYes});
			}
			catch
			{ }
		}
	}
}
