/*
 * Implements the non-Version2 side of ActiveReportDocument on the GrapeCity ActiveReports
 * SectionDocument. It mirrors the V2 partial and adds the two HTML exports, which the Version2
 * path rejects. Each member casts DocumentObject to SectionDocument and forwards to it or to a
 * section exporter that is created for one export and then disposed. Both HTML exports go through
 * ApplyOptions and GetPageRange, so the caller's HTMLExportOptions shape the output the same way
 * whether it goes to one stream or to files at a path.
 */
namespace ZALDETIA.ActiveReports
{
	using System;

	using GrapeCity.ActiveReports.Export.Html.Section;
	using GrapeCity.ActiveReports.Export.Image.Tiff.Section;
	using GrapeCity.ActiveReports.Export.Pdf.Section;
	using GrapeCity.ActiveReports.Export.Word.Section;
	using GrapeCity.ActiveReports.Export.Xml.Section;

	using ZALDETIA.CommonLibrary;

	partial class ActiveReportDocument
	{
		#region Support for ActiveReports v9

		private Int32 GetPageCountV9()
		{
			return ((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject).Pages.Count;
		}

		private void SetPrinterNameV9(String PrinterName)
		{
			((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject).Printer.PrinterName = PrinterName;
		}

		private String GetPrinterNameV9()
		{
			return ((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject).Printer.PrinterName;
		}
		
		private void SetDocumentNameV9(String DocumentName)
		{
			((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject).Name = DocumentName;
		}

		private void SetPrinterSettingsV9(System.Drawing.Printing.PrinterSettings PrinterSettings)
		{
			((System.Drawing.Printing.PrintDocument)((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject).Printer).PrinterSettings = PrinterSettings;
		}

		private void ExportPDFToStreamV9(System.IO.Stream Stream)
		{
			using (var exporter = new PdfExport())
			{
				exporter.Export((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject, Stream);
			}
		}

		/// <summary>
		/// Exporter settings come from the options before the export starts. The options' PageRange
		/// string is passed through unchanged, and null options pass a null range and leave every
		/// setting at its default.
		/// </summary>
		private void ExportMHTMLToStreamV9(System.IO.Stream Stream, ZALDETIA.CommonLibrary.ActiveReports.HTMLExportOptions Options)
		{
			using (var exporter = new HtmlExport())
			{
				ApplyOptions(exporter, Options);
				exporter.Export((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject, Stream, GetPageRange(Options));
			}
		}

		/// <summary>
		/// Uses the same settings as the stream export, but the exporter is given FilePath and
		/// writes its output there itself.
		/// </summary>
		private void ExportHTMLToFilesV9(String FilePath, ZALDETIA.CommonLibrary.ActiveReports.HTMLExportOptions Options)
		{
			using (var exporter = new HtmlExport())
			{
				ApplyOptions(exporter, Options);
				exporter.Export((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject, FilePath, GetPageRange(Options));
			}
		}

		/// <summary>
		/// Each option is nullable and is copied only when set, so an unset option keeps the
		/// exporter's own default instead of overwriting it, and null Options changes nothing. For
		/// example, options with only Title set change just the exporter's Title.
		/// </summary>
		private static void ApplyOptions(HtmlExport Exporter, ZALDETIA.CommonLibrary.ActiveReports.HTMLExportOptions Options)
		{
			if (Options != null)
			{
				if (Options.BookmarkStyle != null)
					Exporter.BookmarkStyle = Options.BookmarkStyle.Value;

				if (Options.CharacterSet != null)
					Exporter.CharacterSet = Options.CharacterSet.Value;

				if (Options.CreateFramesetPage != null)
					Exporter.CreateFramesetPage = Options.CreateFramesetPage.Value;
				
				if (Options.IncludeHtmlHeader != null)
					Exporter.IncludeHtmlHeader = Options.IncludeHtmlHeader.Value;

				if (Options.IncludePageMargins != null)
					Exporter.IncludePageMargins = Options.IncludePageMargins.Value;

				if (Options.MultiPage != null)
					Exporter.MultiPage = Options.MultiPage.Value;

				if (Options.OutputType != null)
					Exporter.OutputType = Options.OutputType.Value;

				if (Options.Pagination != null)
					Exporter.Pagination = Options.Pagination.Value;

				if (Options.RemoveVerticalSpace != null)
					Exporter.RemoveVerticalSpace = Options.RemoveVerticalSpace.Value;

				if (Options.Title != null)
					Exporter.Title = Options.Title;
			}
		}

		/// <summary>
		/// Null options give a null page range; otherwise PageRange is returned as given, with no
		/// parsing or checks.
		/// </summary>
		private static String GetPageRange(ZALDETIA.CommonLibrary.ActiveReports.HTMLExportOptions Options)
		{
			if (Options == null)
				return null;

			return Options.PageRange;
		}

		private void ExportTextToStreamV9(System.IO.Stream Stream, ExportTextType Type)
		{
			using (var exporter = new TextExport())
			{
				// Makes the same choice as the V2 text export: CSV sets only a comma delimiter,
				// while plain text adds a newline page delimiter, suppresses empty lines and puts
				// a space between fields.
				if (Type == ExportTextType.CSV)
				{
					exporter.TextDelimiter = ",";
				}
				else
				{
					exporter.PageDelimiter = "\n";
					exporter.SuppressEmptyLines = true;
					exporter.TextDelimiter = " ";
				}

				exporter.Export((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject, Stream);
			}
		}

		private void ExportRTFToStreamV9(System.IO.Stream Stream)
		{
			using (var exporter = new RtfExport())
			{
				exporter.Export((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject, Stream);
			}
		}

		private void ExportTIFFToStreamV9(System.IO.Stream Stream, Boolean Compress)
		{
			using (var exporter = new TiffExport())
			{
				// The enum is fully qualified to the TIFF section exporter's namespace. Compress
				// selects CCITT Group 3, otherwise no compression, and dithering is always
				// enabled.
				exporter.CompressionScheme = Compress ? GrapeCity.ActiveReports.Export.Image.Tiff.Section.CompressionScheme.Ccitt3 : GrapeCity.ActiveReports.Export.Image.Tiff.Section.CompressionScheme.None;
				exporter.Dither = true;
				exporter.Export((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject, Stream);
			}
		}

		private void PrintDocumentV9(Boolean ShowPrintDialog, Boolean ShowPrintProgressDialog, Boolean UsePrintingThread)
		{
			// The section document is printed through PrintExtension's static Print, taking the
			// same three flags as the V2 path.
			GrapeCity.ActiveReports.PrintExtension.Print(((GrapeCity.ActiveReports.Document.SectionDocument)this.DocumentObject), ShowPrintDialog, ShowPrintProgressDialog, UsePrintingThread);
		}
		#endregion
	}
}
