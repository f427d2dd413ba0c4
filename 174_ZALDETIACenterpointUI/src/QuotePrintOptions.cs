namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// What PrintQuoteReport does with a report: fax it, send it to the printer or show it in the viewer.
    /// Printer and Preview are the names the main window uses for Print and Display.
    /// </summary>
    public enum QuotePrintOptions
    {
        Print,
        Display,
        Fax,
        guiAssessmentsPrintReports,
        Printer = Print,
        Preview = Display
    }
}
