/*
 * Builds a command line for the separate autoloader or autoloader-updater program, starts it
 * through FENMEROProcess.Launch, and reports problems in message boxes. RunAutoLoader does nothing
 * unless both the user name and the password are non-empty. It fills a parameter object with the
 * startup folder, the credentials, the target program and an ordered list of extra arguments, then
 * launches. A ProcessNotFound result produces a fatal-error box that names the missing executable.
 * Any exception is caught and shown as a warning, including one raised by a null name or password.
 */
using ZALDETIA.AutoloaderLib;
using ZALDETIA.CommonLibrary;
using System;
using WeltaRia.CenterpointResources;
using FENMEROProcess = ZALDETIA.AutoloaderLib.FENMEROProcess;
using FENMEROLaunchProcessParams = ZALDETIA.AutoloaderLib.FENMEROLaunchProcessParams;
using FENMEROLaunchProcessResult = ZALDETIA.AutoloaderLib.FENMEROLaunchProcessResult;

namespace WeltaRia.ClientApplication
{
    public static class CenterpointStatic
    {
        /// <summary>
        /// Always the first extra argument passed to either launched program.
        /// </summary>
        internal const string APPLICATION_NAME = "Centerpoint";

        /// <summary>
        /// Launches either the autoloader or the autoloader updater for the given user, passing the
        /// parameters that tell it which quoting application to run afterwards. The user is told when
        /// the program to launch could not be found.
        /// </summary>
        /// <param name="runAutoLoader">True to launch the autoloader, false to launch the autoloader updater.</param>
        /// <param name="bUpdateCustomDB">True to have the autoloader update the custom database.</param>
        public static void RunAutoLoader(bool runAutoLoader, bool bUpdateCustomDB, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, string UserName, string Password,
        QuotingApplicationUI QuotingAppUI)
        {
            try
            {
                // Empty credentials skip the launch silently; a null string throws here and ends
                // in the catch below.
                if (UserName.Length > 0 && Password.Length > 0)
                {
                    var oFENMEROLaunchProcessParams = new FENMEROLaunchProcessParams();
                    oFENMEROLaunchProcessParams.LocationOfExecutable = System.Windows.Forms.Application.StartupPath;
                    oFENMEROLaunchProcessParams.UserName = UserName;
                    oFENMEROLaunchProcessParams.Password = Password;

                    // These are the defaults when vendor mode is off; when AppObject.VendorMode is
                    // set, both change together, parm1 to " 1" and parm5 to " vendormode".
                    var parm1 = " 0"; //termserv
                    var parm5 = " 0"; //vendormode

                    if (AppObject.VendorMode)
                    {
                        parm1 = " 1";
                        parm5 = " vendormode";
                    }

                    if (runAutoLoader)
                    {
                        oFENMEROLaunchProcessParams.TargetApp = FENMEROProcess.Application.Autoloader;

                        var parm2 = bUpdateCustomDB ? " 1" : " 0";  //updatecustomdb 
                        var parm3 = " 0";                           //callclient
                        var parm4 = " 0";                           //changeTS

                        // Argument order is positional: name, parm1, parm2, parm5, parm3, parm4.
                        // With vendor mode off and bUpdateCustomDB true, the list is Centerpoint,
                        // " 0", " 1", " 0", " 0", " 0".
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add(APPLICATION_NAME);
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add(parm1);
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add(parm2);
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add(parm5);
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add(parm3);
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add(parm4);
                    }
                    else
                    {
                        oFENMEROLaunchProcessParams.TargetApp = FENMEROProcess.Application.AutoloaderUpdater;

                        // The updater gets four arguments instead of six, with no custom-database
                        // flag and a fixed "1" last.
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add(APPLICATION_NAME);
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add(parm1);
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add(parm5);
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add("1"); //callclient
                    }

                    // Appended after either list; any other QuotingAppUI value adds nothing.
                    if (QuotingAppUI == QuotingApplicationUI.CenterPoint)
                    {
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add("runcenterpoint");
                    }
                    else if (QuotingAppUI == QuotingApplicationUI.TouchQuoteForWindows)
                    {
                        oFENMEROLaunchProcessParams.AdditionalParamaters.Add("runtouchquote");
                    }

                    var result = FENMEROProcess.Launch(oFENMEROLaunchProcessParams);

                    // Only ProcessNotFound is reported; other launch results pass without a
                    // message.
                    if (result.Result == FENMEROLaunchProcessResult.FENMEROLaunchProcessResults.ProcessNotFound)
                    {
                        string message = null;

                        if (runAutoLoader)
                        {
                            message = Strings.KeyFilesRequiredToUpdateThisApplicationWereNotFound + @"(Autoloader.exe)";
                        }
                        else
                        {
                            message = Strings.KeyFilesRequiredToUpdateThisApplicationWereNotFound + @"(AutoloaderUpdater.exe)";
                        }
                        message += "\n" + Strings.PleaseContactSupportOrReinstallTheApplication;
                        ZALDETIABox.Show(message, Strings.FatalException, System.Windows.Forms.MessageBoxButtons.OK);
                    }
                }
            }
            catch (Exception oEx)
            {
                // Exceptions never escape; the user sees the message text and the method returns
                // normally.
                ZALDETIABox.Show(Strings.ExceptionOccur + oEx.Message, Strings.Warning, System.Windows.Forms.MessageBoxButtons.OK);
            }
        }
    }
}
