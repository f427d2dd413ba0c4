namespace ZALDETIA.CommonLibrary.DifferenceEngine
{
    /// <summary>
    /// What the engine has learnt about one destination index; DiffStateList makes one per index on
    /// first request.
    /// </summary>
    internal class DiffState
    {
    }
}
