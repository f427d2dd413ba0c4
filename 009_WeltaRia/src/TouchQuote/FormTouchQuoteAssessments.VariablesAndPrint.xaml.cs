/*
 * Prints a quote assessment from a touch-mode quote window, and registers the window's styling
 * dependency properties and two small state-holder classes. PrintQuoteAssessment stops early on a
 * quote with no line items. Otherwise it gathers the printable reports and the stored signed
 * documents and picks one, directly when there is a single candidate or through a modal chooser
 * otherwise. A chosen signed document is unzipped, written to a numbered PDF beside the assembly
 * and opened. A chosen report is run in tablet mode, re-running while the viewer asks for a
 * preview; after a preview the resulting PDF and its signatures are attached to the quote and the
 * quote is saved. The temporary PDF is deleted at the end.
 */
using ZALDETIA.CenterpointUI;
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Input;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using System.Windows.Media;
using System.IO;
using ZALDETIA.Reporting;
using System.Windows.Controls;
using System.Windows.Threading;
using System.Windows.Interop;
using System.Diagnostics;
using ZALDETIA.HelperClasses;
using System.Windows.Shapes;
using System.Windows.Media.Animation;
using ZALDETIA.GlobalChanges;
using System.Threading.Tasks;
using System.Xml.Serialization;
using WeltaRia.Common;
using WeltaRia.CenterpointResources;
using System.Windows.Forms;
using WinFormsKeyEventArgs = System.Windows.Forms.KeyEventArgs;
using MessageBoxIcon = System.Windows.Forms.MessageBoxIcon;
using MessageBoxButtons = System.Windows.Forms.MessageBoxButtons;
using DialogResult = System.Windows.Forms.DialogResult;
using Task = System.Threading.Tasks.Task;
using CenterpointResources = WeltaRia.CenterpointResources;

namespace WeltaRia.TouchQuote
{
    using Window = System.Windows.Window;
    public partial class FormTouchQuoteAssessments : WPFWindowWrapper, IAssessmentConfiguratorController, ITouchQuoteForWindowHost
    {
        #region Variables
        /// <summary>
        /// Static, so a single lock object is shared by every instance of this window.
        /// </summary>
        private static object m_oStyleLocker = new object();

        /// <summary>
        /// Registered without metadata, so each of these properties starts at the default of its
        /// type (transparent Color, 0.0 for double) until a style, binding or setter gives it a
        /// value.
        /// </summary>
        public static readonly DependencyProperty ActiveIconColorProperty = DependencyProperty.Register("ActiveIconColor", typeof(Color), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty InactiveIconColorProperty = DependencyProperty.Register("InactiveIconColor", typeof(Color), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty ProjectInformationIconColorProperty = DependencyProperty.Register("ProjectInformationIconColor", typeof(Color), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty SlideOutWidthAbsoluteProperty = DependencyProperty.Register("SlideOutWidthAbsolute", typeof(double), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty SlideOutWidthPercentageProperty = DependencyProperty.Register("SlideOutWidthPercentage", typeof(double), typeof(FormTouchQuoteAssessments));

        #region OptionSpinner properties
        /// <summary>
        /// Option spinner tuning values, exposed as dependency properties so styles or bindings can
        /// set them; the int-typed millisecond settings below default to 0 when nothing sets them.
        /// </summary>
        public static readonly DependencyProperty OptionSpinnerOptionHeightProperty = DependencyProperty.Register("OptionSpinnerOptionHeight", typeof(double), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty OptionSpinnerEdgeTextColorProperty = DependencyProperty.Register("OptionSpinnerEdgeTextColor", typeof(Color), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty OptionSpinnerSelectedFontSizeProperty = DependencyProperty.Register("OptionSpinnerSelectedFontSize", typeof(double), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty OptionSpinnerFontSizeDecreaseMultiplierProperty = DependencyProperty.Register("OptionSpinnerFontSizeDecreaseMultiplier", typeof(double), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty OptionSpinnerUITimerMillisecondsProperty = DependencyProperty.Register("OptionSpinnerUITimerMilliseconds", typeof(int), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty OptionSpinnerWaitUpdateValueFromUIMillisecondsProperty = DependencyProperty.Register("OptionSpinnerWaitUpdateValueFromUIMilliseconds", typeof(int), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty OptionSpinnerOffsetShiftFactorProperty = DependencyProperty.Register("OptionSpinnerOffsetShiftFactor", typeof(double), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty OptionSpinnerHorizontalPaddingProperty = DependencyProperty.Register("OptionSpinnerHorizontalPadding", typeof(double), typeof(FormTouchQuoteAssessments));

        public static readonly DependencyProperty OptionSpinnerHorizontalMarginProperty = DependencyProperty.Register("OptionSpinnerHorizontalMargin", typeof(double), typeof(FormTouchQuoteAssessments));
        #endregion

        #endregion

        #region Presentation Mode variables + functions
        /// <summary>
        /// State for a presentation download: the web request, the bytes received so far, and flags
        /// for abort, finish and success.
        /// </summary>
        private class DownloadPresentationState
        {
            internal System.Net.HttpWebRequest Request;
            internal byte[] PresentationData;
            internal bool IsAborted;
            internal bool IsFinished;
            internal bool DownloadedSuccessfully;
        }
        /// <summary>
        /// Carries the quote to copy from plus two flags about special-order approval and the
        /// special-order bill of materials.
        /// </summary>
        internal class CopyQuoteInfo
        {
            internal bool bRemoveSpecialOrderApproval;
            internal bool bResetSpecialOrderBOM;
            internal ZALDETIA.CommonLibrary.Quotation.clsQuotation CopyFromQuote;

            public CopyQuoteInfo()
            {

            }
        }
        #endregion

        /// <summary>
        /// Must run on the UI thread, because it builds WindowInteropHelper handles from this
        /// window and awaits modal dialogs and message boxes.
        /// </summary>
        public async Task PrintQuoteAssessment(clsQuotation Quote)
        {
            // A quote with no master line items gets a message and the method returns before any
            // report lookup.
            if (Quote.LineItemMasterCount() == 0)
            {
                await ShowMessageBoxAsync(CenterpointResources.Strings.YouMustAddAtLeastOneLineItemToYourQuoteToSeeAPrintedQuote, System.Windows.Forms.MessageBoxButtons.OK);
                return;
            }
            // Holds only this quote's ClientID and is passed to PrintReport as the set of quotes
            // to print.
            List<Guid> listQuoteIds = new List<Guid>();
            listQuoteIds.Add(Quote.ClientID);
            System.Drawing.Icon SelectedIcon = AppObject.AppConfig.ApplicationIconActual;
            List<ActiveReport> oActiveReports = new List<ActiveReport>();
            // Copies the available reports into a list so their count can be combined with the
            // signed documents to choose the selection path.
            foreach (ActiveReport oAvailableReport in CenterpointUI.PrintQuoteReport.GetAvailableCenterpointReports(false, m_oProgrammingPoints, Quote, AppObject, new List<Guid>() { Quote.ClientID }))
            {
                oActiveReports.Add(oAvailableReport);
            }
            List<QuoteAttachmentBase> availableSignedDocuments = this.LoadAvailableSignedDocuments(Quote);
            ReportOptions oReportOptions = null;
            ActiveReport oActiveReport = null;
            QuoteAttachmentBase oSignedDocument = null;
            // With no reports and no signed documents the user only sees a message, and nothing is
            // printed or saved.
            if (oActiveReports.Count == 0 && availableSignedDocuments.Count == 0)
                await ShowMessageBoxAsync(CenterpointResources.Strings.NoAvailableReports, MessageBoxButtons.OK);
            else
            {
                // A single candidate skips the chooser. A lone report still shows its options
                // dialog, and cancelling that ends the method; a lone signed document is used as
                // is.
                if (oActiveReports.Count + availableSignedDocuments.Count == 1)
                {
                    if (oActiveReports.Count == 1)
                    {
                        if (!ucSelectQuoteReport.DisplayReportOptions(oActiveReports[0], SelectedIcon, new WinFormsWindowHandleWrapper(new WindowInteropHelper(this).Handle), AppObject, out oReportOptions))
                            return;
                        oActiveReport = oActiveReports[0];
                    }
                    else
                        oSignedDocument = availableSignedDocuments[0];
                }
                else
                {
                    // The chooser returns one selected object; the two 'as' casts below leave null
                    // whichever of report or signed document was not picked.
                    ucSelectQuoteReport oSelectQuoteReport = new ucSelectQuoteReport(oActiveReports, SelectedIcon, this, AppObject, availableSignedDocuments, FormStyles, InTouchMode);
                    await RunModalDialogControlAsync(oSelectQuoteReport);
                    if (!oSelectQuoteReport.FormWasAccepted)
                        return;
                    oActiveReport = oSelectQuoteReport.SelectedReportObject as ActiveReport;
                    oReportOptions = oSelectQuoteReport.SelectedReportOptions;
                    oSignedDocument = oSelectQuoteReport.SelectedReportObject as QuoteAttachmentBase;
                    oSelectQuoteReport = null;
                }
                if (oSignedDocument != null)
                {
                    // Attachment bytes are fetched from the data layer only when they are not
                    // loaded yet.
                    if (!oSignedDocument.DataLoaded || oSignedDocument.AttachmentData == null)
                        oSignedDocument.AttachmentData = AppObject.DataAccess.FillQuoteAttachmentData(oSignedDocument.AttachmentID, oSignedDocument.QuoteID, oSignedDocument.AttachmentHashCode);
                    if (oSignedDocument.AttachmentData != null)
                    {
                        // Stored attachment data is zipped, so it is unpacked before being written
                        // out as a PDF.
                        byte[] zip = Zip.UnZipDataByte(oSignedDocument.AttachmentData);

                        // Tries Report1.pdf up to Report100.pdf in the assembly's folder. An
                        // existing file is deleted first; if that delete or the write throws, the
                        // next number is tried. For example, if Report1.pdf cannot be deleted,
                        // number becomes 2 and Report2.pdf is written if it does not exist.
                        int number = 1;
                        bool success = false;
                        string attemptFullName = string.Empty;
                        while (!success && number <= 100)  //limit the number of files it can create to 100. 
                        {
                            attemptFullName = System.IO.Path.Combine(new FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)?.Directory.FullName, "Report" + number + ".pdf");
                            if (System.IO.File.Exists(attemptFullName))
                            {
                                try
                                {
                                    System.IO.File.Delete(attemptFullName);
                                    success = true;
                                }
                                catch
                                {
                                    //Ignore
                                }
                            }
                            else //the file doesn't exists therefore there wont be any issue writing it to disk
                                success = true;
                            if (success)
                            {
                                success = false;
                                try
                                {
                                    File.WriteAllBytes(attemptFullName, zip);
                                    success = true;
                                }
                                catch
                                {
                                }
                            }
                            number++;
                        }
                        // After a success attemptFullName still holds the written path; the
                        // number++ that runs after it has no effect on the path.
                        if (success)
                        {
                            Process.Start(attemptFullName);
                        }
                        else
                        {
                            await ShowMessageBoxAsync(CenterpointResources.Strings.UnableToSaveReportLocally, MessageBoxButtons.OK);
                        }
                    }
                }
                else
                {
                    // The using block disposes the report printer after the temporary PDF cleanup
                    // below has run.
                    using (CenterpointUI.PrintQuoteReport oPrintQuoteReport = new CenterpointUI.PrintQuoteReport(AppObject, typeof(FormTouchQuoteAssessments).Assembly.Location, SelectedIcon, this.GetWindowHandle()))
                    {
                        oPrintQuoteReport.InTabletMode = true;
                        // The report is treated as read-only when this window is read-only or the
                        // quote counts as submitted.
                        oPrintQuoteReport.QuoteIsReadOnly = this.IsReadOnly || Quote.ConsiderSubmittedForTouchQuote();

                        //Load the available print headers for this user. 
                        QuotePrintHeaderList qphl = AppObject.LocalDataAccess.GetQuotePrintHeaders(AppObject.User.UserID);
                        QuotePrintHeader qph = null;
                        // Uses the header flagged Default, else the first one; with an empty list
                        // qph stays null and null is passed to PrintReport.
                        if (qphl.Count > 0)
                        {
                            foreach (QuotePrintHeader item in qphl)
                                if (item.Default == true)
                                { qph = item; break; }
                            if (qph == null)
                                qph = qphl[0];
                        }

                        // The same list instance goes to every PrintReport call and is later
                        // stored on the attachment, so whatever it holds after printing becomes
                        // the attachment's signatures.
                        List<SignedDocumentSignature> signedDocumentSignatures = new List<SignedDocumentSignature>();
                        TabletReportViewerAction action = TabletReportViewerAction.CloseWasPressed;

                        bool reportLocationChanged = false;
                        // The first pass presets the action to CloseWasPressed. If the viewer
                        // returns guiShowPrintPreview, the flag is set and the report runs again
                        // with that action preset, repeating until the viewer returns any other
                        // action. Example: preview, then close gives two passes, and
                        // reportLocationChanged ends up true.
                        do
                        {
                            oPrintQuoteReport.TabletModeAction = reportLocationChanged ? TabletReportViewerAction.guiShowPrintPreview : TabletReportViewerAction.CloseWasPressed;
                            oPrintQuoteReport.PrintReport(QuotePrintOptions.guiAssessmentsPrintReports, oActiveReport.Name, oActiveReport.RecordSetPattern, Quote, oReportOptions, listQuoteIds, oActiveReport.Definition, true, m_oProgrammingPoints, qph, oActiveReport.LayoutType, oActiveReport.ScriptReferences, signedDocumentSignatures, new WindowInteropHelper(this).Handle, oActiveReport.ID);
                            action = oPrintQuoteReport.TabletModeAction;
                            if (action == TabletReportViewerAction.guiShowPrintPreview)
                                reportLocationChanged = true;
                        }
                        while (action == TabletReportViewerAction.guiShowPrintPreview);

                        // An attachment is built only if at least one preview pass happened and
                        // PrintReport left an existing PDF at PDFLocation. Otherwise the flag is
                        // cleared so the save below is skipped.
                        if (reportLocationChanged)
                        {
                            if (string.IsNullOrEmpty(oPrintQuoteReport.PDFLocation) || !File.Exists(oPrintQuoteReport.PDFLocation))
                            {
                                await ShowMessageBoxAsync(CenterpointResources.Strings.UnableToAttachTheReportWithSignaturesToTheQuote, MessageBoxButtons.OK);
                                reportLocationChanged = false;
                            }
                            else
                            {
                                DateTime now = DateTime.Now;
                                // The display name uses the current culture's date text, while the
                                // file name uses the yyyy-MM-dd-HHmmss pattern with the invariant
                                // culture so it is the same on every locale.
                                QuoteAttachmentBase oAttachment = ConstructAssessmentAttachment(Quote, AppObject, File.ReadAllBytes(oPrintQuoteReport.PDFLocation), oActiveReport.Name + " - " + now.ToString(), "Report-" + now.ToString("yyyy-MM-dd-HHmmss", System.Globalization.CultureInfo.InvariantCulture) + ".pdf", QuoteAttachmentType.Report, now);
                                Guid reportGuid;
                                // ReportID is left unset when the report ID does not parse as a
                                // Guid.
                                if (Guid.TryParse(oActiveReport.ID, out reportGuid))
                                    oAttachment.ReportID = reportGuid;
                                oAttachment.Signatures = signedDocumentSignatures;
                                Quote.QuoteAttachments.Add(oAttachment);
                            }
                        }
                        // The loop's final action decides whether the PDF is emailed; the cancel
                        // flag from the email entry is not used afterwards.
                        if (action == TabletReportViewerAction.guiElectronicFormsCapture)
                        {
                            bool bCapturedEmailEntryCancel = false;
                            FormEditFax.EmailQuoteReport(oPrintQuoteReport.PDFLocation, string.Empty, Quote.clientinfo.JobEmail, new WinFormsWindowHandleWrapper(new WindowInteropHelper(this).Handle), out bCapturedEmailEntryCancel);
                        }

                        // Saves only when an attachment was added; the save returns a list of
                        // failures, and a non-empty list shows an error.
                        if (reportLocationChanged)
                        {
                            if ((await DoSaveProjectOrQuoteAsync(new List<SaveProjectOrQuoteInfo>() { new SaveProjectOrQuoteInfo(Quote, true) }, false)).Count > 0)
                            {
                                await ShowMessageBoxAsync(CenterpointResources.Strings.FailedToSaveTheQuote, MessageBoxButtons.OK);
                            }
                        }

                        // Deletes the temporary PDF whether or not it was attached or emailed; the
                        // attachment already holds its bytes, and any delete error is ignored.
                        try
                        {
                            //delete the file if it exists. 
                            if (!string.IsNullOrEmpty(oPrintQuoteReport.PDFLocation) && File.Exists(oPrintQuoteReport.PDFLocation))
                                File.Delete(oPrintQuoteReport.PDFLocation);
                        }
                        catch { }
                    }
                }
            }
        }
    }
}
