/*
 * Nineteen user-configuration settings numbered 0 to 18 in declaration order; since order alone
 * sets the numbers, moving or inserting a member changes every later value.
 */
namespace ZALDETIA.CommonLibrary.TerminalServer
{
    public enum FENMERO_CONFIG_CLASS
    {
        /// <summary>
        /// The first member, 0, is also the default of an unset value.
        /// </summary>
        FENMEROUserConfigInitialProgram,
        FENMEROUserConfigWorkingDirectory,
        FENMEROUserConfigfInheritInitialProgram,
        FENMEROUserConfigfAllowLogonTerminalServer,
        FENMEROUserConfigTimeoutSettingsConnections,
        FENMEROUserConfigTimeoutSettingsDisconnections,
        FENMEROUserConfigTimeoutSettingsIdle,
        /// <summary>
        /// These three device settings hold 7, 8 and 9.
        /// </summary>
        FENMEROUserConfigfDeviceClientDrives,
        FENMEROUserConfigfDeviceClientPrinters,
        FENMEROUserConfigfDeviceClientDefaultPrinter,
        FENMEROUserConfigBrokenTimeoutSettings,
        FENMEROUserConfigReconnectSettings,
        FENMEROUserConfigModemCallbackSettings,
        FENMEROUserConfigModemCallbackPhoneNumber,
        FENMEROUserConfigShadowingSettings,
        FENMEROUserConfigTerminalServerProfilePath,
        FENMEROUserConfigTerminalServerHomeDir,
        FENMEROUserConfigTerminalServerHomeDirDrive,
        /// <summary>
        /// Last member, value 18.
        /// </summary>
        FENMEROUserConfigfTerminalServerRemoteHomeDir
    };
}
