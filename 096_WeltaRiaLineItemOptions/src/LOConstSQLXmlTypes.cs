namespace WeltaRia.LineItemOptions
{
    /// <summary>
    /// The XmlType of a line item option row: read from the unit configuration's elements, or from its bill of
    /// materials.
    /// </summary>
    public enum LOConstSQLXmlTypes
    {
        agcXmlElem = 1,
        agcXmlBom = 2
    }
}
