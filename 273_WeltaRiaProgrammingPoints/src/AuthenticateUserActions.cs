namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// The first member is the default value, zero.
    /// </summary>
    public enum AuthenticateUserActions
    {
        ContinueWithBuiltInAuthentication,
        SkipBuiltInAuthentication,
        // The main program's name for the value above: it then takes the login state the programming point set.
        DontAuthenticateUserAndUseState = SkipBuiltInAuthentication
    }
}
