namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Hanldes the UpdateDrawing event.
    /// </summary>
    public delegate void UpdateDrawingClickedEventHandler(
        object sender, UpdateDrawingClickedEventArgs e);
}
