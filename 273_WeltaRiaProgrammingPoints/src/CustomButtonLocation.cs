namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Used by the "UIGetCustomButtons" programming point. Specifies where the provided custom button should be shown in the UI
    /// </summary>
    public enum CustomButtonLocation
    {
        /// <summary>
        /// NotSpecified is member zero, the value an unset location takes.
        /// </summary>
        NotSpecified,
        LineItemMasterContainerExpanderPanel
    }
}
