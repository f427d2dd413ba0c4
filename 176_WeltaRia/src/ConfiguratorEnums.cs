namespace WeltaRia
{
    /// <summary>
    /// RemoteOrMixed is explicitly 4, so values are not consecutive; Mixed is 2.
    /// </summary>
    public enum ConfiguratorDataAccessModes { Local, Remote, Mixed, RemoteOrMixed = 4 }

    /// <summary>
    /// Normal is 0 and is the default when no code has been set.
    /// </summary>
    public enum ConfiguratorReturnCode { Normal, Cancel, Error, SwitchConfigurators, SwitchConfiguratorsForEdit, Default = Normal }
}
