namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// The order of the values matters if stored numbers rely on it.
    /// </summary>
    public enum AnswerPriceDifferenceType
    {
        NoChange,
        PriceIncrease,
        PriceDecrease,     
        InvalidPrice //Not used in calculations, but used for warning image display (same as NoChange but displays)
    }
}
