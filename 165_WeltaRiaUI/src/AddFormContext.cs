namespace WeltaRia.UI
{
    /// <summary>
    /// What the product selection form was opened for; it decides the tree the form loads and whether quick codes
    /// are offered.
    /// </summary>
    public enum AddFormContext
    {
        MultipleBrandNewLine,
        SingleBrandNewLine,
        Stacking,
        AddingSideBySide,
        ChangeWindowset
    }
}
