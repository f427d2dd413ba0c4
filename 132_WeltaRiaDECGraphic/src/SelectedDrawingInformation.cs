namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Which of the line's drawings was on show (the fields that DrawingContainer matches a drawing
    /// section by), kept across a subconfigurator so the same drawing is shown again.
    /// </summary>
    public class SelectedDrawingInformation
    {
        public int DetailDrawingID { get; set; }
        public string DisplayName { get; set; }
        public int DrawMeNumber { get; set; }
        public string WindowDisplayString { get; set; }
    }
}
