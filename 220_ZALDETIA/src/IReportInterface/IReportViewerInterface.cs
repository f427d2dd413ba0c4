/*
 * Defines the contract a report viewer component meets: Initialize hands it the application
 * object, quote and programming points, and DisplayReport takes the report path, name, XML
 * definition, record set pattern, report list, layout and script references and returns a bool.
 * Many of the same values also appear as properties, alongside window placement, tablet-mode and
 * signature settings. Get-only flags and PageCount expose results, and the InvoiceClosing,
 * FaxInvoice and SaveQuote events let the viewer call back into its host.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.Reporting;

namespace ZALDETIA.IReportInterface {
   public interface IReportViewerInterface {
      bool DisplayReport( string Path, string ReportName, string XMLDefinition, string RecordSetPattern,
         ActiveReportList AllActiveReports, ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences );
      void Initialize( clsApplicationObject AppObject, clsQuotation Quote, AProgrammingPoints ProgrammingPoints );

      Point FormLocation { get; set; }
      Size FormSize { get; set; }
      bool AllowFax { set; }
      bool ReportPrinted { get; }
      bool ReportExported { get; }
      bool ReportViewed { get; }
      int PageCount { get; }
      string DataPath { get; set; }
      string ReportName { get; set; }
      string XMLDefinition { get; set; }
      string RecordSetPattern { get; set; }
      ActiveReportLayoutType LayoutType { get; set; }
      List<ScriptReference> ScriptReferences { get; set; }
      ActiveReportList AllActiveReports { get; set; }
      Guid ID { get; set; }
      string QuoteNumber { get; set; }
      clsQuotation Quote { get; set; }
      bool FaxReportOnly { set; }

      event EventHandler InvoiceClosing;
      event EventHandler FaxInvoice;
      event SaveQuoteHandler SaveQuote;

      bool InTabletMode { get; set; }
      TabletReportViewerAction TabletModeAction { get; set; }
      string PDFLocation { get; set; }
      List<SignedDocumentSignature> Signatures { get; set; }
      bool QuoteIsReadOnly { get; set; }
   }

   /// <summary>
   /// A save handler receives the quote and answers with a bool.
   /// </summary>
   public delegate bool SaveQuoteHandler( clsQuotation oQuote );
}
