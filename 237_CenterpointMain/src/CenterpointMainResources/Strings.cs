// CenterpointMainResources.Strings: the main program's messages, the texts its names say, read from Strings.resx beside
// this file.
namespace CenterpointMain.CenterpointMainResources
{
    using System.Globalization;
    using System.Resources;

    /// <summary>
    /// Exposes each message as a static property that looks up its resource on every read; no
    /// string is cached here.
    /// </summary>
    internal class Strings
    {
        /// <summary>
        /// Stays null until the first read of ResourceManager, which creates it; later reads reuse
        /// that instance.
        /// </summary>
        private static ResourceManager resourceMan;

        /// <summary>
        /// The base name must match the embedded resource's manifest name in this assembly, or
        /// GetString throws MissingManifestResourceException.
        /// </summary>
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new ResourceManager("CenterpointMain.CenterpointMainResources.Strings", typeof(Strings).Assembly);
                return resourceMan;
            }
        }

        /// <summary>
        /// Null by default, in which case ResourceManager.GetString uses the thread's current UI
        /// culture. Setting it changes the language of every later read. A key that is missing for
        /// a culture falls back to the neutral resources.
        /// </summary>
        internal static CultureInfo Culture { get; set; }
        /// <summary>
        /// Each key is a string literal, so renaming the property leaves the lookup unchanged,
        /// while renaming the key in the resources needs the literal changed too. GetString returns
        /// null when no resource has that key.
        /// </summary>
        internal static string AccessDenied { get { return ResourceManager.GetString("AccessDenied", Culture); } }
        internal static string Alert { get { return ResourceManager.GetString("Alert", Culture); } }
        internal static string AnApplicationFileCouldNotBeFoundRunAutoloaderToEnsureTheFilesAreUpToDate { get { return ResourceManager.GetString("AnApplicationFileCouldNotBeFoundRunAutoloaderToEnsureTheFilesAreUpToDate", Culture); } }
        internal static string AnUnexpectedErrorHasOccurred { get { return ResourceManager.GetString("AnUnexpectedErrorHasOccurred", Culture); } }
        internal static string AnUnexpectedErrorHasOccurredTheStandardErrorFormCouldNotDisplay { get { return ResourceManager.GetString("AnUnexpectedErrorHasOccurredTheStandardErrorFormCouldNotDisplay", Culture); } }
        internal static string AutoloaderProcess { get { return ResourceManager.GetString("AutoloaderProcess", Culture); } }
        internal static string ExceptionOccur { get { return ResourceManager.GetString("ExceptionOccur", Culture); } }
        internal static string FailedToLogInToServerRemoteConnectionCouldNotBeEstablishedIfThisProblemPersistsContactYourSystemAdministrator { get { return ResourceManager.GetString("FailedToLogInToServerRemoteConnectionCouldNotBeEstablishedIfThisProblemPersistsContactYourSystemAdministrator", Culture); } }
        internal static string IsCurrentlyRunningPleaseWaitForItToFinish { get { return ResourceManager.GetString("IsCurrentlyRunningPleaseWaitForItToFinish", Culture); } }
        internal static string IsStillCleaningUpAfter { get { return ResourceManager.GetString("IsStillCleaningUpAfter", Culture); } }
        internal static string Login { get { return ResourceManager.GetString("Login", Culture); } }
        internal static string PleaseTryToRunSeldaVexExeAgain { get { return ResourceManager.GetString("PleaseTryToRunSeldaVexExeAgain", Culture); } }
        /// <summary>
        /// Read for the start-up status text around the terminal services processing.
        /// </summary>
        internal static string RunningTerminalServicesStartupProcessing { get { return ResourceManager.GetString("RunningTerminalServicesStartupProcessing", Culture); } }
        internal static string TerminalServicesLoginCaption { get { return ResourceManager.GetString("TerminalServicesLoginCaption", Culture); } }
        /// <summary>
        /// Read when the terminal services start-up processing reports failure.
        /// </summary>
        internal static string TerminalServicesStartupFailureMessage { get { return ResourceManager.GetString("TerminalServicesStartupFailureMessage", Culture); } }
        internal static string TheUsernameAndPasswordEnteredAreInvalid { get { return ResourceManager.GetString("TheUsernameAndPasswordEnteredAreInvalid", Culture); } }
        internal static string ThereWasAnErrorLoadingApplicationFilesRunAutoloaderToEnsureTheFilesAreUpToDate { get { return ResourceManager.GetString("ThereWasAnErrorLoadingApplicationFilesRunAutoloaderToEnsureTheFilesAreUpToDate", Culture); } }
        internal static string ThisApplicationIsCurrentlyBeingUpdatedPleaseAttemptToExecuteTheApplicationAgainInAFewMinutes { get { return ResourceManager.GetString("ThisApplicationIsCurrentlyBeingUpdatedPleaseAttemptToExecuteTheApplicationAgainInAFewMinutes", Culture); } }
        internal static string UnableToLogInVerifyThatTheClientIDHas16DigitsAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator { get { return ResourceManager.GetString("UnableToLogInVerifyThatTheClientIDHas16DigitsAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator", Culture); } }
        internal static string UnableToLogInVerifyThatTheUsernameAndPasswordAreCorrectAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator { get { return ResourceManager.GetString("UnableToLogInVerifyThatTheUsernameAndPasswordAreCorrectAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator", Culture); } }
        internal static string UnableToLogInVerifyThatTheUsernameAndPasswordAreInTheCorrectFormatAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator { get { return ResourceManager.GetString("UnableToLogInVerifyThatTheUsernameAndPasswordAreInTheCorrectFormatAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator", Culture); } }
        internal static string UnableToLoginCouldNotFindAutoLoginInformationIfThisProblemPersistsContactYourSystemAdministrator { get { return ResourceManager.GetString("UnableToLoginCouldNotFindAutoLoginInformationIfThisProblemPersistsContactYourSystemAdministrator", Culture); } }
        internal static string Warning { get { return ResourceManager.GetString("Warning", Culture); } }
        /// <summary>
        /// Like every accessor here, this one reads the current Culture at each call, so a culture
        /// change takes effect without reloading anything.
        /// </summary>
        internal static string YouMayOnlyHaveASingleSessionOpenAtATime { get { return ResourceManager.GetString("YouMayOnlyHaveASingleSessionOpenAtATime", Culture); } }
    }
}
