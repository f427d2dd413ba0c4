namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// One broken-out line of a line item's description.
    /// </summary>
    public class clsBrokenOutDescription
    {
    }
}
