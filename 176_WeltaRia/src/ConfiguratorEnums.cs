namespace WeltaRia
{
    /// <summary>
    /// RemoteOrMixed is explicitly 4, so values are not consecutive; Mixed is 2.
    /// </summary>
    public enum ConfiguratorDataAccessModes { Local, Remote, Mixed, RemoteOrMixed = 4,
        // Named by 006 (generating a BOM in a manufacturer environment).
        Generation = 5,
        // Named by 269 (PK test case generation).
        PKTesting = 6,
        // Named by 214 (centralized product filter rules: the rules list and the rule editor).
        WCFLocking = 7,
        Constraints = 8,
        // Named by 091 (the XML EDI import) (appended).
        LocalConfigurationPackage = 9,
        // Named by 107 (NonConfiguredParts).
        TestMode = 10,
        // Named by the parts configurator (099): its catalogue in the extended repository.
        ExtendedRepository = 11,
        // Named by 059's window and door configurator (appended).
        None = 12
 }

    /// <summary>
    /// Normal is 0 and is the default when no code has been set.
    /// </summary>
    public enum ConfiguratorReturnCode { Normal, Cancel, Error, SwitchConfigurators, SwitchConfiguratorsForEdit,
        // Named by the configurator call: the user took the current lines over, and the line's configuration was not found or is of another version.
        ChoiceUseCurrentRead = 5, ConfigurationNotFound, ConfigurationVersionWrong,
        // Members the business logic names (appended).
        CompletedNormally = 8,
        EndedAfterException = 9,
        UserCanceledSession = 10,
        // Named by the parts configurator (099): a configurable part was chosen (its unit configuration is edited next), and the line's part is gone.
        EditStockUnitConfig = 11,
        EditPackageUnitConfig = 12,
        UnknownPartMismatch = 13,
        // Named by the configurator's screens (132).
        FinishAndConfigure = 14,
        FinishedConfigurator = 15,
        // Named by 059's window and door configurator (appended).
        SwitchConfiguratorType = 16,
        // A session that ended normally (the form's OK, a line saved) or that the user cancelled: the session's own codes.
        ReturnComplete = CompletedNormally,
        Save = CompletedNormally,
        Complete = CompletedNormally,
        OkButtonPressed = CompletedNormally,
        CancelButtonPressed = UserCanceledSession
}
}
