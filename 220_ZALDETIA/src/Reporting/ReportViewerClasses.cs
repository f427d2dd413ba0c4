/*
 * Defines two data holders for a report viewer and persists each to and from an XML file with
 * XmlSerializer. ReportViewerArgs carries what to show and how: report and quote paths, the
 * action, export options, window placement, tablet-mode details and a result path.
 * ReportViewerResults carries a dialog result, printed, exported and viewed flags, window
 * placement, a PDF location, signature arrays and a page count. Each class's SaveXml writes the
 * file at a path, and its static LoadXml reads one back into a new instance.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.Reporting {

    /// <summary>
    /// XmlSerializer uses this name for the root element, so files written by SaveXml and read by
    /// LoadXml share it.
    /// </summary>
    [XmlRoot( ElementName = "ReportViewerResults" )]
    public class ReportViewerResults {
        public DialogResult Result { get; set; }
        public bool ReportIsPrinted  { get; set; }
        public bool ReportIsExported { get; set; }
        public bool ReportIsViewed { get; set; }
        public int LocationX { get; set; }
        public int LocationY { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }
        public string PDFLocation { get; set; }
        /// <summary>
        /// XmlSerializer writes public fields just like the properties, so these arrays appear in
        /// the file as well.
        /// </summary>
        public string[] SignatureNames;
        public int[] SignatureTypes;
        public DateTime[] SignatureDates;
        public double[] SignatureWidths;
        public double[] SignatureHeights;
        /// <summary>
        /// XmlSerializer writes each inner byte array as base64 text.
        /// </summary>
        public byte[][] SignatureData;
        /// <summary>
        /// Held as a plain int rather than the TabletReportViewerAction enum used in
        /// ReportViewerArgs, so it is written as a number. For example, a stored 12 cast back to
        /// the enum gives ExportToSignatureCaptureApp.
        /// </summary>
        public int TabletModeAction { get; set; }
        public int PageCount { get; set; }

        /// <summary>
        /// StreamWriter creates the file or overwrites an existing one at path, and the using block
        /// disposes the writer even if Serialize throws.
        /// </summary>
        public void SaveXml( string path ) {
            XmlSerializer x = new XmlSerializer( typeof( ReportViewerResults ) );
            using ( TextWriter writer = ( TextWriter )new StreamWriter( path ) ) {
                x.Serialize( writer, this );
                writer.Flush();
                writer.Close();
            }
        }

        /// <summary>
        /// Returns a new instance; it throws if the file cannot be opened or its contents do not
        /// deserialize into this class.
        /// </summary>
        public static ReportViewerResults LoadXml( string path ) {
            ReportViewerResults results = null;
            XmlSerializer x = new XmlSerializer( typeof( ReportViewerResults ) );
            using ( TextReader reader = ( TextReader )new StreamReader( path ) ) {
                results = ( ReportViewerResults )x.Deserialize( reader );
                reader.Close();
            }
            return results;
        }
    }  // end class ReportViewerResults

    /// <summary>
    /// A bag of settings held only in properties; XmlSerializer needs the public parameterless
    /// constructor below to rebuild it in LoadXml.
    /// </summary>
    public class ReportViewerArgs {
        public string ReportPath { get; set; }
        public Actions Action { get; set; }
        public string QuoteXmlPath { get; set; }
        public string AllReportsPath { get; set; }
        public string RecordsetPattern { get; set; }
        public bool AllowPdfExportForReports { get; set; }
        public bool AllowRtfExportForReports { get; set; }
        public bool AllowTextExportForReports { get; set; }
        public bool AllowTiffExportForReports { get; set; }
        public bool ReportingExternalApp { get; set; }
        public string ReportingExternalAppLaunchButtonCaption { get; set; }
        public bool UseEmailQueueForReports { get; set; }
        public string ReportName { get; set; }
        public bool ShowPrintDialog { get; set; }
        public bool PrintReportOnly { get; set; }
        public byte[] IconData { get; set; }
        public string ReportingExternalAppLaunchPath { get; set; }
        public string ReportingExternalAppLaunchParameter1 { get; set; }
        public string ReportingExternalAppLaunchParameter2 { get; set; }
        public bool DisplaySpecialReportButtons { get; set; }
        public string SystemNameRetailQuoteSingularCaps { get; set; }
        public int LocationX { get; set; }
        public int LocationY { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }
        public bool ReportSourceIsFile { get; set; }
        public string DestinationFileName { get; set; }
        public ReportExportTypes ExportType { get; set; }
        public bool EmailButtonEnabled { get; set; }
        public bool PrintSocButtonEnabled { get; set; }
        public string ResultPath { get; set; }
        public long CenterpointWindow { get; set; }
        public int? ActiveReportsTimeOut { get; set; }
        public int InterfaceCulture { get; set; }
        public ActiveReportLayoutType LayoutType { get; set; }
        public bool InTabletMode { get; set; }
        public string CustomerName { get; set; }
        public string UserName { get; set; }
        public string QuoteNumber { get; set; }
        public string QuoteName { get; set; }
        public int SignatureWidth { get; set; }
        public int SignatureHeight { get; set; }
        public TabletReportViewerAction TabletModeAction { get; set; }
        public List<ScriptReference> ScriptReferences { get; set; }
        public bool QuoteIsReadOnly { get; set; }

        /// <summary>
        /// Sets the starting action to Display, which XmlSerializer keeps when a file has no Action
        /// element.
        /// </summary>
        public ReportViewerArgs() {
            Action = Actions.Display;
        }

        /// <summary>
        /// Copies each property from other, and a null other gives a fresh instance with Action set
        /// to Display. A property added to the class needs a line here too, because SaveXml picks
        /// it up automatically but this copy does not.
        /// </summary>
        public ReportViewerArgs( ReportViewerArgs other ) : this() {
            if ( other != null ) {
                ReportPath = other.ReportPath;
                Action = other.Action;
                QuoteXmlPath = other.QuoteXmlPath;
                AllReportsPath = other.AllReportsPath;
                RecordsetPattern = other.RecordsetPattern;
                AllowPdfExportForReports = other.AllowPdfExportForReports;
                AllowRtfExportForReports = other.AllowRtfExportForReports;
                AllowTextExportForReports = other.AllowTextExportForReports;
                AllowTiffExportForReports = other.AllowTiffExportForReports;
                ReportingExternalApp = other.ReportingExternalApp;
                ReportingExternalAppLaunchButtonCaption = other.ReportingExternalAppLaunchButtonCaption;
                UseEmailQueueForReports = other.UseEmailQueueForReports;
                ReportName = other.ReportName;
                ShowPrintDialog = other.ShowPrintDialog;
                PrintReportOnly = other.PrintReportOnly;
                // Reference copy: the icon bytes are shared with other, not duplicated.
                IconData = other.IconData;
                ReportingExternalAppLaunchPath = other.ReportingExternalAppLaunchPath;
                ReportingExternalAppLaunchParameter1 = other.ReportingExternalAppLaunchParameter1;
                ReportingExternalAppLaunchParameter2 = other.ReportingExternalAppLaunchParameter2;
                DisplaySpecialReportButtons = other.DisplaySpecialReportButtons;
                SystemNameRetailQuoteSingularCaps = other.SystemNameRetailQuoteSingularCaps;
                LocationX = other.LocationX;
                LocationY = other.LocationY;
                Width = other.Width;
                Height = other.Height;
                ReportSourceIsFile = other.ReportSourceIsFile;
                DestinationFileName = other.DestinationFileName;
                ExportType = other.ExportType;
                EmailButtonEnabled = other.EmailButtonEnabled;
                PrintSocButtonEnabled = other.PrintSocButtonEnabled;
                ResultPath = other.ResultPath;
                CenterpointWindow = other.CenterpointWindow;
                InterfaceCulture = other.InterfaceCulture;
                LayoutType = other.LayoutType;
                ActiveReportsTimeOut = other.ActiveReportsTimeOut;
                InTabletMode = other.InTabletMode;
                CustomerName = other.CustomerName;
                UserName = other.UserName;
                QuoteNumber = other.QuoteNumber;
                QuoteName = other.QuoteName;
                SignatureWidth = other.SignatureWidth;
                SignatureHeight = other.SignatureHeight;
                TabletModeAction = other.TabletModeAction;
                // The list itself is shared, so adding to or removing from it affects both
                // instances.
                ScriptReferences = other.ScriptReferences;
                QuoteIsReadOnly = other.QuoteIsReadOnly;
            }
        }

        /// <summary>
        /// Writes every public property, overwriting any file already at path.
        /// </summary>
        public void SaveXml( string path ) {
            XmlSerializer x = new XmlSerializer( typeof( ReportViewerArgs ) );
            using ( TextWriter writer = new StreamWriter( path ) ) {
                x.Serialize( writer, this );
                writer.Flush();
                writer.Close();
            }
        }

        /// <summary>
        /// XmlSerializer first runs the parameterless constructor and then sets the properties
        /// found in the file, so any property absent from the file keeps its constructor default.
        /// </summary>
        public static ReportViewerArgs LoadXml( string path ) {
            ReportViewerArgs args = null;
            XmlSerializer x = new XmlSerializer( typeof( ReportViewerArgs ) );
            using ( TextReader reader = new StreamReader( path ) ) {
                args = ( ReportViewerArgs )x.Deserialize( reader );
                reader.Close();
            }
            return args;
        }
    }  // end class ReportViewerArgs
}  // end namespace ZALDETIA.Reporting
