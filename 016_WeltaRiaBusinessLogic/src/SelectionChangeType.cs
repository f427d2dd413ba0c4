namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Selection change type.
    /// Toggle = toggles selection state of an ADC question answer.
    /// Replace = replaces the selected answer with the specified answer object.
    /// Add = inserts the supplied answer object into the answer object collection.
    /// Remove = removes the supplied answer object from the answer object collection.
    /// RemoveAll = removes all answer objects from the answer object collection.
    /// </summary>
    public enum SelectionChangeType
    {
        /// <summary>
        /// Toggle is 0 and so is the default.
        /// </summary>
        Toggle,
        Replace,
        Add,
        Remove,
        RemoveAll
    }
}
