namespace WeltaRia
{
    /// <summary>
    /// Position of an attribute in a saved element, as GetAttrValue reads it: the value first, then the
    /// alternate (such as the name beside an ID).
    /// </summary>
    public enum DBAttributeIndexer
    {
        Value = 0,
        Alternate = 1
    }
}
