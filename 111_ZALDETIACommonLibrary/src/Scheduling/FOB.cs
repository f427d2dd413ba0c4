namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Free on board: where the goods pass to the buyer. NONE is 0, so an unset value reads as none;
    /// the values are stored as int.
    /// </summary>
    public enum FOB
    {
        NONE = 0,
        Origin = 1,
        Destination = 2
    }
}
