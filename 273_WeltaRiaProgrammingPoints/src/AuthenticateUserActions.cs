namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// The first member is the default value, zero.
    /// </summary>
    public enum AuthenticateUserActions
    {
        ContinueWithBuiltInAuthentication,
        SkipBuiltInAuthentication
    }
}
