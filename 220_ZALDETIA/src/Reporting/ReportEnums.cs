namespace ZALDETIA.Reporting {

    /// <summary>
    /// The numeric values may be stored or exchanged, so keep them fixed.
    /// </summary>
    public enum Actions {
        Display = 0,
        Print = 1,
        Export = 2
    }

    /// <summary>
    /// These numbers are written as integers into the export XML, so renumbering breaks stored
    /// jobs.
    /// </summary>
    public enum ReportExportTypes {
        Pdf = 0,
        CompressedTiff = 1,
        UncompressedTiff = 2,
        MHtml = 3,
        Html = 4,
        Tiff = 5
    }

    public enum TabletReportViewerAction {
        None = 0,
        AddSignature = 1,
        Email = 2,
        EmailSignature = 3,
        // Named by 009 (WeltaRia.ClientApplication).
        CloseWasPressed = 8, guiElectronicFormsCapture = 9, guiShowPrintPreview = 10,
        // Named by 009 (Form1).
        ManageSignatures = 11,
        // Named by 133 (ReportViewer's Invoice: signatures captured, the PDF goes to the signature capture app).
        ExportToSignatureCaptureApp = 12
    }
}
