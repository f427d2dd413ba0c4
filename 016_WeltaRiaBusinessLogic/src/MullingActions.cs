namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// What actions are available for windows in the mulling gui
    /// </summary>
    public enum MullingActions
    {
        AddUnit,
        RemoveUnit,
        ReplaceUnit,
        AddCopyOfUnit,
        AddCopyOfPartialUnit,
        /// <summary>
        /// A change to the mulling grid both adds and removes units.
        /// </summary>
        ChangeMullingGrid   //Add and Remove go together
    }
}
