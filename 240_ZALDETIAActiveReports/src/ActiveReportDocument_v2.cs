/*
 * Implements the Version2 side of ActiveReportDocument on the DataDynamics ActiveReports document.
 * Each member casts DocumentObject to DataDynamics.ActiveReports.Document.Document and forwards to
 * it. Exports use one of that library's exporters, created for a single export and disposed right
 * after.
 */
namespace ZALDETIA.ActiveReports
{
	using System;
	using System.IO;

	using DataDynamics.ActiveReports.Export.Pdf;
	using DataDynamics.ActiveReports.Export.Rtf;
	using DataDynamics.ActiveReports.Export.Tiff;
	using DataDynamics.ActiveReports.Export.Text;

	using ZALDETIA.CommonLibrary;

	public partial class ActiveReportDocument
	{
		#region Support for ActiveReports v2

		private Int32 GetPageCountV2()
		{
			return ((DataDynamics.ActiveReports.Document.Document)this.DocumentObject).Pages.Count;
		}

		private void SetPrinterNameV2(String PrinterName)
		{
			((DataDynamics.ActiveReports.Document.Document)this.DocumentObject).Printer.PrinterName = PrinterName;
		}

		private String GetPrinterNameV2()
		{
			return ((DataDynamics.ActiveReports.Document.Document)this.DocumentObject).Printer.PrinterName;
		}
		
		private void SetDocumentNameV2(String DocumentName)
		{
			((DataDynamics.ActiveReports.Document.Document)this.DocumentObject).Name = DocumentName;
		}

		/// <summary>
		/// The document's Printer is cast to System.Drawing.Printing.PrintDocument so its whole
		/// PrinterSettings can be replaced; the cast throws if Printer is not a PrintDocument.
		/// </summary>
		private void SetPrinterSettingsV2(System.Drawing.Printing.PrinterSettings PrinterSettings)
		{
			((System.Drawing.Printing.PrintDocument)((DataDynamics.ActiveReports.Document.Document)this.DocumentObject).Printer).PrinterSettings = PrinterSettings;
		}

		private void ExportPDFToStreamV2(System.IO.Stream Stream)
		{
			using (var exporter = new PdfExport())
			{
				exporter.Export((DataDynamics.ActiveReports.Document.Document)this.DocumentObject, Stream);
			}
		}

		private void ExportTextToStreamV2(System.IO.Stream Stream, ExportTextType Type)
		{
			using (var exporter = new TextExport())
			{
				// CSV output only changes the field delimiter to a comma and keeps the exporter's
				// other defaults. Plain text also puts a newline between pages, drops empty lines
				// and separates fields with a space.
				if (Type == ExportTextType.CSV)
					exporter.TextDelimiter = ",";
				else
				{
					exporter.PageDelimiter = "\n";
					exporter.SupressEmptyLines = true;
					exporter.TextDelimiter = " ";
				}

				exporter.Export((DataDynamics.ActiveReports.Document.Document)this.DocumentObject, Stream);
			}
		}

		private void ExportRTFToStreamV2(System.IO.Stream Stream)
		{
			using (var exporter = new RtfExport())
			{
				exporter.Export((DataDynamics.ActiveReports.Document.Document)this.DocumentObject, Stream);
			}
		}

		private void ExportTIFFToStreamV2(System.IO.Stream Stream, Boolean Compress)
		{
			using (var exporter = new TiffExport())
			{
				// Compress selects CCITT Group 3 compression and otherwise none; dithering is
				// switched on in both cases.
				exporter.CompressionScheme = Compress ? CompressionScheme.Ccitt3 : CompressionScheme.None;
				exporter.Dither = true;
				exporter.Export((DataDynamics.ActiveReports.Document.Document)this.DocumentObject, Stream);
			}
		}

		/// <summary>
		/// All three flags go unchanged to the document's own Print method.
		/// </summary>
		private void PrintDocumentV2(Boolean ShowPrintDialog, Boolean ShowPrintProgressDialog, Boolean UsePrintingThread)
		{
			((DataDynamics.ActiveReports.Document.Document)this.DocumentObject).Print(ShowPrintDialog, ShowPrintProgressDialog, UsePrintingThread);
		}
		#endregion
	}
}
