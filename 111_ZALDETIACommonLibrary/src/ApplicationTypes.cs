namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// The kind of program a shared screen runs in: Remote works on the server's data, Local on the local
    /// database (the client, Centerpoint); ePMPlusUI is the management program's own name.
    /// </summary>
    public enum ApplicationTypes
    {
        Remote,
        Local,
        ePMPlusUI,
        Centerpoint = Local
    }
}
