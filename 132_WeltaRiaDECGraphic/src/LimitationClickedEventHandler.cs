namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Represents the method that handles a LimitationClicked event.
    /// </summary>
    public delegate void LimitationClickedEventHandler(object sender, LimitationClickedEventArgs e);
}
