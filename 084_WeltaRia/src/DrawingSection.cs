namespace WeltaRia
{
    /// <summary>
    /// One section of a drawing: which DrawMe number draws it, and whether it draws into the
    /// object's primary prime container.
    /// </summary>
    public class DrawingSection
    {
        public int DrawMeNumber { get; set; }
        public bool DrawsIntoPrimaryPC { get; set; }
    }
}
