namespace WeltaRia
{
    /// <summary>
    /// Selection state of a stacking point.
    /// </summary>
    public enum StackingPointStatus
    {
        Filtered,
        Selected,
        NotSelected,
        Selectable = NotSelected,
        Disabled = Filtered,
        // 165's name for a point that can be selected.
        Normal = NotSelected
    }
}
