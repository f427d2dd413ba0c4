namespace WeltaRia.TouchQuote
{
    /// <summary>
    /// Quote header fields the touch quote's order step looks up in the base quote header configuration; a
    /// value's name is the field's element name there (ConfigValues key), e.g. "PurchaseOrder".
    /// </summary>
    internal enum TextDeliveryMethodsEnum
    {
        PurchaseOrder
    }
}
