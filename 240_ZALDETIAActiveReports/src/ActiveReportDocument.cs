/*
 * Wraps a rendered report document from either of two report engines behind one API. It reads the
 * page count and printer name, sets document and printer details, exports to files and prints.
 * LayoutType, fixed at construction, picks the engine: Version2 sends every call to the V2
 * partial, and any other value sends it to the V9 partial. Each partial casts DocumentObject to
 * its own engine's document type. File exports open the target with FileMode.Create, so an
 * existing file is overwritten, and hand the stream to an engine-specific exporter. The prompted
 * exports show a save dialog first and then reuse those same file exports.
 */
namespace ZALDETIA.ActiveReports
{
	using System;
	using System.IO;
	using System.Threading;
	using System.Threading.Tasks;
	using System.Windows.Forms;

	using ZALDETIA.CommonLibrary;

	public partial class ActiveReportDocument
	{
		/// <summary>
		/// Selects which file export PromptUserForFileAndExport runs once the user has chosen a
		/// path.
		/// </summary>
		private enum ExportType
		{
			PDF,
			RTF,
			TIFF,
			Text,
			CSV
		}

		#region Public properties

		public ZALDETIA.CommonLibrary.ActiveReportLayoutType LayoutType
		{
			get;
			private set;
		}

		/// <summary>
		/// Holds the engine's document as an untyped object. Its runtime type must match
		/// LayoutType, or the first V2 or V9 member that casts it throws an InvalidCastException.
		/// </summary>
		internal Object DocumentObject
		{
			get;
			set;
		}

		public Int32 PageCount
		{
			get
			{
				// Only Version2 is tested, so any other layout value, including one added later,
				// goes to the V9 code; every dispatching member below follows the same rule.
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetPageCountV9();
				else
					return this.GetPageCountV2();
			}
		}

		public String PrinterName
		{
			get
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					return this.GetPrinterNameV9();
				else
					return this.GetPrinterNameV2();
			}

			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetPrinterNameV9(value);
				else
					this.SetPrinterNameV2(value);
			}
		}

		public String DocumentName
		{
			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetDocumentNameV9(value);
				else
					this.SetDocumentNameV2(value);
			}
		}

		public System.Drawing.Printing.PrinterSettings PrinterSettings
		{
			set
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.SetPrinterSettingsV9(value);
				else
					this.SetPrinterSettingsV2(value);
			}
		}

		#endregion

		#region Constructor

		/// <summary>
		/// Nothing is validated here, so a null or mismatched document is only noticed when a
		/// member first casts it.
		/// </summary>
		public ActiveReportDocument(Object DocumentObject, ZALDETIA.CommonLibrary.ActiveReportLayoutType LayoutType)
		{
			this.LayoutType = LayoutType;
			this.DocumentObject = DocumentObject;
		}
		#endregion

		#region Public methods

		/// <summary>
		/// The four prompted exports differ only in default extension, filter text and export type;
		/// the dialog title is always Strings.SaveFileAs.
		/// </summary>
		public void ExportRTFToUserSpecifiedFile(IWin32Window Parent)
		{
			this.PromptUserForFileAndExport(Parent, "rtf", Strings.RTFSaveFilter, Strings.SaveFileAs, null, ExportType.RTF);
		}

		public void ExportPDFToUserSpecifiedFile(IWin32Window Parent)
		{
			this.PromptUserForFileAndExport(Parent, "pdf", Strings.PDFSaveFilter, Strings.SaveFileAs, null, ExportType.PDF);
		}

		public void ExportTextToUserSpecifiedFile(IWin32Window Parent)
		{
			this.PromptUserForFileAndExport(Parent, "txt", Strings.TXTSaveFilter, Strings.SaveFileAs, null, ExportType.Text);
		}

		/// <summary>
		/// Compress travels to the export as the untyped AdditionalState and is turned back into a
		/// Boolean in the TIFF branch.
		/// </summary>
		public void ExportTIFFToUserSpecifiedFile(IWin32Window Parent, Boolean Compress)
		{
			this.PromptUserForFileAndExport(Parent, "tif", Strings.TIFSaveFilter, Strings.SaveFileAs, Compress, ExportType.TIFF);
		}

		public void ExportTextToFile(String FilePath)
		{
			// Both text exports share one internal method; the ExportTextType value decides which
			// delimiters the engine-specific exporter gets.
			this.ExportTextToFile(FilePath, ExportTextType.Text);
		}

		public void ExportCSVToFile(String FilePath)
		{
			this.ExportTextToFile(FilePath, ExportTextType.CSV);
		}

		public void ExportPDFToFile(String FilePath)
		{
			// FileMode.Create creates the file or truncates an existing one, and the using block
			// closes the stream even when the export throws.
			using (System.IO.Stream Stream = new System.IO.FileStream(FilePath, System.IO.FileMode.Create))
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.ExportPDFToStreamV9(Stream);
				else
					this.ExportPDFToStreamV2(Stream);
			}
		}

		public void ExportMHTMLToFile(String FilePath, ZALDETIA.CommonLibrary.ActiveReports.HTMLExportOptions Options)
		{
			using (System.IO.Stream Stream = new System.IO.FileStream(FilePath, System.IO.FileMode.Create))
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.ExportMHTMLToStreamV9(Stream, Options);
				else
					throw new NotSupportedException("MHTML export is not supported when using Active Reports version 2. Upgrade your report to version 9 or higher.");
			}
		}

		public void ExportHTMLToFiles(String FilePath, ZALDETIA.CommonLibrary.ActiveReports.HTMLExportOptions Options)
		{
			// Unlike the stream exports, no file is opened here; the path goes straight to the V9
			// HTML exporter, which writes its output at FilePath itself.
			if (this.LayoutType != ActiveReportLayoutType.Version2)
				this.ExportHTMLToFilesV9(FilePath, Options);
			else
				throw new NotSupportedException("HTML export is not supported when using Active Reports version 2. Upgrade your report to version 9 or higher.");
		}

		public void ExportTIFFToFile(String FilePath, Boolean Compress)
		{
			using (System.IO.Stream Stream = new System.IO.FileStream(FilePath, System.IO.FileMode.Create))
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.ExportTIFFToStreamV9(Stream, Compress);
				else
					this.ExportTIFFToStreamV2(Stream, Compress);
			}
		}

		public void ExportRTFToFile(String FilePath)
		{
			using (System.IO.Stream Stream = new System.IO.FileStream(FilePath, System.IO.FileMode.Create))
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.ExportRTFToStreamV9(Stream);
				else
					this.ExportRTFToStreamV2(Stream);
			}
		}
		#endregion

		#region Private methods

		private void PromptUserForFileAndExport(IWin32Window Parent, String DefaultExtension, String FilterText, String TitleText, Object AdditionalState, ExportType ExportType)
		{
			// The working directory is captured before the dialog and set back afterwards, whether
			// or not the user confirmed, so browsing in the dialog does not change relative paths
			// used elsewhere in the process.
			String CurrentDir = Directory.GetCurrentDirectory();

			using (var sfd = new SaveFileDialog())
			{
				sfd.DefaultExt = DefaultExtension;
				sfd.Filter = FilterText;
				sfd.Title = TitleText;
				sfd.AddExtension = true;
				sfd.CreatePrompt = false;
				sfd.RestoreDirectory = true;

				// Cancelling the dialog skips the export entirely, and nothing is written.
				if (sfd.ShowDialog(Parent) == DialogResult.OK)
				{
					var outputFile = sfd.FileName;

					switch (ExportType)
					{
					case ActiveReportDocument.ExportType.CSV:
						this.ExportCSVToFile(outputFile);
						break;

					case ActiveReportDocument.ExportType.PDF:
						this.ExportPDFToFile(outputFile);
						break;

					case ActiveReportDocument.ExportType.RTF:
						this.ExportRTFToFile(outputFile);
						break;

					case ActiveReportDocument.ExportType.Text:
						this.ExportTextToFile(outputFile);
						break;

					case ActiveReportDocument.ExportType.TIFF:
						// Convert.ToBoolean unboxes the Compress flag; for a null state it would
						// yield false.
						this.ExportTIFFToFile(outputFile, Convert.ToBoolean(AdditionalState));
						break;
					}
				}
			}

			Directory.SetCurrentDirectory(CurrentDir);
		}

		public void PrintDocument(Boolean ShowPrintDialog, Boolean ShowPrintProgressDialog, Boolean UsePrintingThread)
		{
			if (this.LayoutType != ActiveReportLayoutType.Version2)
				this.PrintDocumentV9(ShowPrintDialog, ShowPrintProgressDialog, UsePrintingThread);
			else
				this.PrintDocumentV2(ShowPrintDialog, ShowPrintProgressDialog, UsePrintingThread);
		}

		/// <summary>
		/// Prints the document with the specified timeout (in milliseconds).  Specify 0 to allow infinite time.
		/// </summary>
		public void PrintDocument(Boolean ShowPrintDialog, Boolean ShowPrintProgressDialog, Boolean UsePrintingThread, Int32 printTimeout)
		{
			// A zero or negative timeout means no limit, so printing simply runs synchronously on
			// the calling thread.
			if (printTimeout <= 0)
			{
				this.PrintDocument(ShowPrintDialog, ShowPrintProgressDialog, UsePrintingThread);
				return;
			}

			var cancellationTokenSource = new CancellationTokenSource();

			// Printing runs on a task so the caller can stop waiting after printTimeout
			// milliseconds.
			var printTask = System.Threading.Tasks.Task.Factory.StartNew(() =>
			{
				// Both the abort caused by a timeout and any printing error end the task quietly,
				// so the caller gets no exception and cannot tell a finished print from a failed
				// one.
				try
				{
					// Thread.CurrentThread is read inside the task, so cancelling the token aborts
					// the task's own worker thread. The registration is disposed once printing
					// returns, so a later Cancel no longer reaches the thread.
					var cancellationReg = cancellationTokenSource.Token.Register(Thread.CurrentThread.Abort);

					try
					{
						this.PrintDocument(ShowPrintDialog, ShowPrintProgressDialog, UsePrintingThread);
					}
					finally
					{
						cancellationReg.Dispose();
					}
				}
				catch (ThreadAbortException)
				{
					// Do nothing, exit
				}
				catch (Exception)
				{
					// Do nothing, exit
				}
			}, cancellationTokenSource.Token);

			// Wait returns false when printTimeout elapses first, because nothing cancels the
			// token before this point. Cancel then runs the registered abort, or, if the task has
			// not started yet, keeps it from running at all. For example, with a timeout of 30000
			// and a print taking 45 seconds, the wait gives up at 30 seconds and the worker is
			// aborted.
			if (!printTask.Wait(printTimeout, cancellationTokenSource.Token))
			{
				cancellationTokenSource.Cancel();
			}
		}

		#endregion

		#region Internal methods

		/// <summary>
		/// Internal entry for the text exports; Type chooses plain-text or CSV formatting.
		/// </summary>
		internal void ExportTextToFile(String FilePath, ExportTextType Type)
		{
			using (System.IO.Stream Stream = new System.IO.FileStream(FilePath, System.IO.FileMode.Create))
			{
				if (this.LayoutType != ActiveReportLayoutType.Version2)
					this.ExportTextToStreamV9(Stream, Type);
				else
					this.ExportTextToStreamV2(Stream, Type);
			}
		}

		#endregion
	}
}
