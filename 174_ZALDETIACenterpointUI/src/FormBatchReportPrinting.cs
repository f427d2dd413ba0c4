using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.PelneLor;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.CenterpointUI {

	/// <summary>
	/// Choose one or more quotes and report to print using list views like.  Then kick the Print Button, the quotes
	/// with the first report are printed, then the next quote, report, etc.
	/// </summary>
	public class FormBatchReportPrinting : Form {
		#region -- Variables --

		#region -- Private Constants --

		private const string HELP_FILE_NAME = @"CenterPoint.chm";
		private const string HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/Batch_Report_Printing_Form.htm";

		private const string QUOTE_NUM_TEXT = "{0} Number";

		private const string PRINT_ACTION_TEXT = "printing";
		private const string FAX_ACTION_TEXT = "faxing";

		private const string PRINTED_TEXT = "{0} sent to printer";
		private const string BATCH_PRINT_TEXT = "Batch Report Printing";
		private const string WARN_TEXT = "Warning";

		#endregion -- Private Constants --

		#region -- Private Variables --

		private HelpProvider hpHelpProvider;

		private clsApplicationObject m_oAppObject;
		private clsApplicationConfiguration m_oAppConfig;

		private AProgrammingPoints m_oProgrammingPoints;
		private List<Guid> m_lstClients;

		private string m_sAppPath;
		private bool m_bolManufacturer;

		private Icon m_oFormIcon;
		private Form m_oFormParent;

		private PrintQuoteReport m_oPrintQuoteReport;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Button cmdFax;
		private System.Windows.Forms.Button cmdPrint;
		private System.Windows.Forms.Button cmdClose;
		private System.Windows.Forms.ListView lsvReports;
		private System.Windows.Forms.ColumnHeader colhdrReportName;
		private System.Windows.Forms.ListView lsvQuotes;
		private System.Windows.Forms.Button cmdAddQuote;
		private System.Windows.Forms.Button cmdRemoveQuote;
		private System.Windows.Forms.GroupBox gbQuotes;
		private System.Windows.Forms.GroupBox gbReports;
		private System.Windows.Forms.ColumnHeader colHdrQuoteNumber;
		private System.Windows.Forms.ColumnHeader colhdrQuoteClient;
		private System.Windows.Forms.Button cmdRemoveReport;
		private System.Windows.Forms.Button cmdAddReport;

		/// <summary>
		/// This delegate is used to define the signature
		///  of the OnImportQuotes callback function.
		/// </summary>
		/// <param name="alQuoteID">Array list containing the QuoteID's to import</param>
		/// <param name="ImportQuoteInfoOnly">When true only the Quotes general information is imported, not line item data</param>
		/// <param name="UseQuoteCache">Used to indicate if the DataAccess object should use the QUOTECACHE table(s) when and flags that are not considered</param>
		/// <returns></returns>
		public delegate bool OnImportQuotesHandler( ArrayList alQuoteID, bool ImportQuoteInfoOnly, bool UseQuoteCache, ref int importMode );
		/// <summary>
		/// This event is raised when the user requests to add one or more quotes that
		///  do not exist on the local machine. It is up to the person or persons
		///  that will be firing up an instance of this form to provide this callback.
		///  
		/// If this callback is not provided, then the form will not allow quotes that
		///  do not exist on the local machine to be added.  This is a mechanism
		///  to allow compatiability with CenterpointUI.exe.
		/// </summary>
		public event OnImportQuotesHandler ImportQuotes;

		#endregion -- Private Variables --

		#endregion -- Variables --

		#region -- Public Methods --

		public FormBatchReportPrinting( clsApplicationObject AppObj, string AppPath, Icon FormIcon, Form FormParent, AProgrammingPoints ProgPts ) : base() {
			InitializeComponent();

			hpHelpProvider = new HelpProvider();

			HelpButton = true;

			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

			hpHelpProvider.SetHelpKeyword( this, HELP_FILE_TOPIC );
			hpHelpProvider.SetHelpNavigator( this, HelpNavigator.Topic );
			hpHelpProvider.SetShowHelp( this, true );

			m_oAppObject = AppObj;
			m_oAppConfig = AppObj.AppConfig;
			m_oProgrammingPoints = ProgPts;
			
			m_bolManufacturer = AppObj.User.Manufacturer;
			m_sAppPath = AppPath;

			m_oFormIcon = FormIcon;
			m_oFormParent = FormParent;

			m_lstClients = new List<Guid>();

			// This instance is built with the form's own icon and owner and is disposed with the
			// form. Print and fax each create a separate instance.
			m_oPrintQuoteReport = new PrintQuoteReport( m_oAppObject, typeof( FormBatchReportPrinting ).Assembly.Location, Icon, this );

			// The client list is fixed when the form is built. Report selection is scoped to these
			// clients.
			foreach( NameGUID ngiClient in ( ArrayList ) m_oAppObject.DataAccess.GetClientsForUser( m_oAppObject.User.UserID, m_bolManufacturer, false ) ) {
				m_lstClients.Add( ngiClient.ID );
			}

			this.InitializeQuotesListView();
			// The group box caption from resources must contain a {0} placeholder, which gets the
			// plural quote name.
			this.gbQuotes.Text = string.Format( this.gbQuotes.Text, this.m_oAppConfig.SystemNameRetailQuotePluralCaps );
		}

		#endregion -- Public Methods --

		#region -- Private Methods --

		#region -- UI Event Handlers --

		/// <summary>
		/// A "dialog box" strictly to Add QUOTES to the ListView Control
		/// that acts as the source of the Quotes to Faxeted or Printed
		/// with the Report(s) that are attached to the list view contorl
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void cmdAddQuote_Click( object sender, EventArgs e )
		{
			FormQuoteSearch foqsQuotes = new FormQuoteSearch(m_oAppObject.DataAccess, m_oAppObject, m_bolManufacturer,
				true, false, false, false, false, false);

			if (foqsQuotes.ShowDialog(this) == DialogResult.OK)
			{
				QuoteArchiveBaseList alQuoteIDs = foqsQuotes.QuoteGuids;
				if (alQuoteIDs != null && alQuoteIDs.Count > 0)
				{
					// the user only gets this option from the Retail Client App
					if (m_bolManufacturer == false)
					{
						// call this method, if we don't have a local copy of the order
						if (foqsQuotes.ImportQuote)
						{
							// Without a handler, quotes needing import are still passed on to the
							// list. The partly present ones are then kept out only by the later
							// check in UpdateQuotesListView, which is skipped on this path.
							if (ImportQuotes != null)
							{
								int importMode = 0;
								ImportQuotes(foqsQuotes.QuoteGuids.GetNonArchivedGuidsArrayList(), false, true, ref importMode);
							}
						}
						else
						{
							foreach (QuoteArchiveBase item in alQuoteIDs)
							{
								// add to recent quote table, but only if not archived
								if (item.IsArchived == false)
								{
									m_oAppObject.DataAccess.UpdateUserRecentQuotesTable(item.QuoteID, m_oAppObject.User.UserID);
								}
							}
						}
					}
					// regardless, update the list view.  we want to show exactly what was selected.
					UpdateQuotesListView(alQuoteIDs.GetNonArchivedGuidsArrayList(), foqsQuotes.ImportQuote == false);
				}
			}
		}

		/// <summary>
		/// This sucker adds quotes to the LSV using the [in] param ArrayList of GUID's
		/// to retreive them.  Checks for duplicates during the add
		/// </summary>
		/// <param name="alQuoteIDs"></param>
		private void UpdateQuotesListView( ArrayList alQuoteIDs, bool CheckForMissingLocalData )
		{
			ArrayList alMissingData = new ArrayList();
			PelneLor.QuoteManager qm = new QuoteManager( m_oAppObject.DataAccess );

			string sWarning = CenterpointUIResources.Strings.TheFollowingQuotesNeedToBeFullyDownloadedToTheLocalMachineBeforeTheyCanBeAddedToTheList;

			lsvQuotes.BeginUpdate();
			foreach( Guid guiQuoteID in alQuoteIDs ) {
				// if not already in list, add it
				if( QuoteInList( guiQuoteID ) == false ) {
					clsQuotation qvwQuote = m_oAppObject.DataAccess.LoadQuote( guiQuoteID );

					// A quote that fails to load is skipped silently and is not reported in the
					// warning.
					if( qvwQuote != null ) {
						if ( m_oAppObject.User.Manufacturer ) {
							qm.LoadAllLineItemMasters(ref qvwQuote);
						}

						// Check Local Data
						if (( m_oAppObject.User.Manufacturer == false & CheckForMissingLocalData == true ) && m_oAppObject.DataAccess.QuoteHasMissingData( guiQuoteID )) {
							// Local database does not contain all data for the quote: Import quote.
							alMissingData.Add( guiQuoteID );
							// Quote numbers are appended as " n1, n2," and the trailing comma is
							// trimmed before the warning is shown.
							sWarning += " " + qvwQuote.UserQuoteNumber + ",";
							continue;
						}else {
							ListViewItem lviItem = new ListViewItem();

							lviItem.Text = qvwQuote.UserQuoteNumber;
							lviItem.SubItems.Add( m_oAppObject.DataAccess.GetClientName( qvwQuote.ClientID ) );
							lviItem.Tag = qvwQuote;

							lsvQuotes.Items.Add( lviItem );
						}
					}
				}
			}
			lsvQuotes.EndUpdate();

			// When no import callback is attached, quotes with missing local data are dropped
			// without any warning. When the user cancels, they are dropped too.
			if( alMissingData.Count > 0 && ImportQuotes != null) {
				sWarning = sWarning.TrimEnd( ',' );
				if( ZALDETIABox.Show( sWarning,
					CenterpointUIResources.Strings.PartialQuoteData, MessageBoxButtons.OKCancel ) == DialogResult.OK ) {
					int importMode = 0;
					// The recursive call passes false, so the missing-data check is skipped. This
					// means a second import is never offered and the recursion stops after one
					// level.
					ImportQuotes( alMissingData, false, true, ref importMode );
					// Call recursively to add quotes after import (will not import again).
					UpdateQuotesListView( alMissingData, false );
				}
			}
		}

		private void cmdRemoveQuote_Click( object sender, EventArgs e ) {
			this.RemoveSelectedListViewItems( this.lsvQuotes );
		}

		private void cmdAddReport_Click( object sender, EventArgs e ) {
			SelectReport oSelReport;
			DialogResult drDialogResult = DialogResult.None;

			oSelReport = new SelectReport( m_lstClients, false, m_oAppObject, m_oProgrammingPoints, null, true, false, true );

			// The selector may already hold OK after construction, and in that case the dialog is
			// not shown. Its selections are still used.
			if( oSelReport.DialogResult != DialogResult.OK ) {
				drDialogResult = oSelReport.ShowDialog();
			}

			// Either result path leads here. When the selector was shown and closed with anything
			// but OK, nothing is added.
			if( drDialogResult == DialogResult.OK || oSelReport.DialogResult == DialogResult.OK ) {
				lsvReports.BeginUpdate();

				foreach (ActiveReport arSelectedReport in oSelReport.SelectedReports)
				{
					// Reports are unique by ID. A report that is picked again keeps the settings
					// it first got, including PrintHeader.
					if ( ReportInList( arSelectedReport.ID ) == false ) {
						BatchPrintingReportInfo bpriReportInfo = new BatchPrintingReportInfo();

						bpriReportInfo.ReportID = arSelectedReport.ID;
						bpriReportInfo.ReportName = arSelectedReport.Name;
						bpriReportInfo.ReportDefinition = arSelectedReport.Definition;
						bpriReportInfo.RecordSetPattern = arSelectedReport.RecordSetPattern;
						bpriReportInfo.ScheduleID = arSelectedReport.ScheduleID;	// will be 0 if generic util
						bpriReportInfo.AvailableReportOptions = arSelectedReport.AvailableReportOptions;
						// PrintHeader comes from the selector as a whole, so every report added in
						// one pick shares the same header.
						bpriReportInfo.PrintHeader = oSelReport.CurrentPrintHeader;
						bpriReportInfo.LayoutType = arSelectedReport.LayoutType;
						bpriReportInfo.ScriptReferences = arSelectedReport.ScriptReferences;

						lsvReports.Items.Add( arSelectedReport.Name ).Tag = bpriReportInfo;
					}
				}

				lsvReports.AutoResizeColumns( ColumnHeaderAutoResizeStyle.ColumnContent );
				lsvReports.EndUpdate();
			}
		}

		private void cmdRemoveReport_Click( object sender, EventArgs e ) {
			this.RemoveSelectedListViewItems( this.lsvReports );
		}

		/// <summary>
		/// Reports go out quote by quote, with every listed report for one quote before the next
		/// quote, both in list order. Print calls are made on the UI thread, so the form stays busy
		/// until the last one returns.
		/// </summary>
		private void cmdPrint_Click( object sender, EventArgs e ) {
			if( this.ValidateData( BatchReportActions.Printing ) ) {
				// singleton Cursor object to restore back to default cursor, as needed
				Cursor curDefaultCursor = this.Cursor;

				this.Cursor = Cursors.WaitCursor;

				clsQuotation oQuote;
				PrintQuoteReport oPrintQuote;
				List<Guid> oClients;
				BatchPrintingReportInfo oBatchPrintingReportInfo;

				oPrintQuote = new PrintQuoteReport( m_oAppObject, m_sAppPath, m_oFormIcon, m_oFormParent );
				oClients = new List<Guid>( 1 );

				foreach( ListViewItem lviQuoteItem in lsvQuotes.Items ) {

					oQuote = (clsQuotation) lviQuoteItem.Tag;

					// Holds at most one client here, because it is cleared after each quote. Each
					// generic report call therefore gets only the current quote's client, so that
					// client's co-op details print again for every quote, even when two quotes
					// share a client.
					if( !oClients.Contains( oQuote.clientinfo.ClientID ) ) {
						oClients.Add( oQuote.clientinfo.ClientID );
					}

					// cycle through all remaining selected reports in list view
					foreach( ListViewItem lviReportItem in lsvReports.Items ) {
						// all the info we need to print or fax a report
						oBatchPrintingReportInfo = (BatchPrintingReportInfo) lviReportItem.Tag;
						// check for production definition

						if( oBatchPrintingReportInfo.ScheduleID != 0 ) {
							// queue up production report to print
							oBatchPrintingReportInfo.ActiveReport = PrintQuoteReport.GetProductionReport(oQuote, oBatchPrintingReportInfo, m_oAppObject);
							// When no production report is built for this quote, nothing is
							// printed and no performance records are written for that pair.
							if (oBatchPrintingReportInfo.ActiveReport != null)
							{
								oPrintQuote.PrintReport(QuotePrintOptions.Print, oBatchPrintingReportInfo.ActiveReport, oBatchPrintingReportInfo.ReportName, oQuote, false, m_oProgrammingPoints, oBatchPrintingReportInfo.ReportID);
								if(oBatchPrintingReportInfo.AvailableReportOptions != null)
								{
									// One performance record is added per report option that is
									// both enabled and true, once for each quote and production
									// report pair.
									foreach(string sReportOption in PrintQuoteReport.GetReportOptionsEnabledAndTrue(oBatchPrintingReportInfo.AvailableReportOptions.ReportOptionsXml))
										AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.Add, true, ConfiguratorTypes.RetailConfigurator,1, false,null,sReportOption);
								}
							}
						}else {
							// queue up Generic Utility report to print
							oPrintQuote.PrintReport( QuotePrintOptions.Print, oBatchPrintingReportInfo.ReportName,
								oBatchPrintingReportInfo.RecordSetPattern, oQuote, oBatchPrintingReportInfo.AvailableReportOptions,
								oClients, oBatchPrintingReportInfo.ReportDefinition, false, m_oProgrammingPoints,
								oBatchPrintingReportInfo.PrintHeader, oBatchPrintingReportInfo.LayoutType, oBatchPrintingReportInfo.ScriptReferences, null, this.Handle, oBatchPrintingReportInfo.ReportID );
						}
					}
					// One set of report(s) has been fired to printer for Client of this printing job for one quote.
					// So, right at this point we clear the list of Printed Clients(i.e. the above 'clients' object).
					// This is done to ensure that client co-op details are printed for each new client.
					// Print co-op header and trailer for the next quote and its report.
					oClients.Clear();
				}

				this.Cursor = curDefaultCursor;
				// completion message
				ZALDETIABox.Show( string.Format( PRINTED_TEXT, m_oAppConfig.SystemNameRetailQuotePluralCaps ), BATCH_PRINT_TEXT );
			}
		}

		/// <summary>
		/// Faxing hands every quote, every report and the distinct clients to one FaxBatch call.
		/// Client IDs are collected once across all quotes, for the cover page.
		/// </summary>
		private void cmdFax_Click( object sender, EventArgs e ) {
			if( this.ValidateData( BatchReportActions.Faxing ) ) {
				List<clsQuotation> oQuotes = new List<clsQuotation>();
				List<Guid> oClients = new List<Guid>();
				List<BatchPrintingReportInfo> oBatchPrintingReportInfo = new List<BatchPrintingReportInfo>();

				clsQuotation oQuote;
				foreach( ListViewItem lviQuoteItem in lsvQuotes.Items ) {
					oQuote = (clsQuotation) lviQuoteItem.Tag;

					// queue to fax
					oQuotes.Add( oQuote );

					// for the fax-on-demand cover page
					if( !oClients.Contains( oQuote.clientinfo.ClientID ) ) {
						oClients.Add( oQuote.clientinfo.ClientID );
					}
				}

				foreach( ListViewItem lviReportItem in lsvReports.Items ) {
					oBatchPrintingReportInfo.Add( (BatchPrintingReportInfo) lviReportItem.Tag );
				}

				PrintQuoteReport oPrintQuote = new PrintQuoteReport( m_oAppObject, m_sAppPath, m_oFormIcon, m_oFormParent );
				oPrintQuote.FaxBatch( oQuotes, oBatchPrintingReportInfo, oClients, m_oProgrammingPoints );
			}
		}

		#endregion -- UI Event Handlers --

		#region -- Helper Methods --

		/// <summary>
		/// Every report item's Tag must hold a BatchPrintingReportInfo, or the cast fails.
		/// </summary>
		private bool ReportInList( string ReportID ) {
			// used to check if LSV contains the report in question, in lieu of doing
			// this with Tags or other methods.  slighlty ineffecient, but we don't expect
			// to be choosing more than 25 or so, so I don't see it being a problem

			bool bolFound = false;
			foreach( ListViewItem lviItem in lsvReports.Items ) {
				if( ( ( BatchPrintingReportInfo ) lviItem.Tag ).ReportID == ReportID ) {
					bolFound = true;
					break;
				}
			}
			return bolFound;
		}

		/// <summary>
		/// Matches on QuotationID of the clsQuotation stored in each item's Tag, so every quote
		/// item must carry one.
		/// </summary>
		private bool QuoteInList( Guid QuoteID ) {
			bool bolFound = false;
			foreach( ListViewItem lviItem in lsvQuotes.Items ) {
				if( ( ( clsQuotation ) lviItem.Tag ).QuotationID == QuoteID ) {
					bolFound = true;
					break;
				}
			}
			return bolFound;
		}

		/// <summary>
		/// Removes only the selected rows. Nothing happens when no row is selected.
		/// </summary>
		private void RemoveSelectedListViewItems( ListView LSV ) {
			// simple remove helper function
			if( LSV.SelectedItems.Count > 0 ) {
				foreach( ListViewItem lviItem in LSV.SelectedItems ) {
					LSV.Items.Remove( lviItem );
				}
			}
		}

		/// <summary>
		/// Column 0 gets the singular quote name through QUOTE_NUM_TEXT, for example "{0} Number"
		/// becomes "Quote Number". Column 1 gets the singular client name.
		/// </summary>
		private void InitializeQuotesListView() {
			// format the headers accoring to TAF settings

			lsvQuotes.Columns[0].Text = string.Format( FormBatchReportPrinting.QUOTE_NUM_TEXT, this.m_oAppConfig.SystemNameRetailQuoteSingularCaps );
			lsvQuotes.Columns[1].Text = this.m_oAppObject.AppConfig.SystemNameClientSingular;
		}

		/// <summary>
		/// Quotes are checked before reports, and focus moves to the first empty list. Returning
		/// false stops both print and fax before any work begins.
		/// </summary>
		private bool ValidateData( BatchReportActions Action ) {
			// validate if any quotes are in the quotes LSV
			if( this.lsvQuotes.Items.Count == 0 ) {
				ZALDETIABox.Show(
					string.Format( ( Action == BatchReportActions.Printing ) ? 
						CenterpointUIResources.Strings.AtLeastOneQuoteIsRequiredBeforePrinting : 
						CenterpointUIResources.Strings.AtLeastOneQuoteIsRequiredBeforeFaxing, 
						this.m_oAppConfig.SystemNameRetailQuoteSingular ), 
						FormBatchReportPrinting.WARN_TEXT );
				this.lsvQuotes.Focus();
				return false;
			}

			// validate if any reports are in the reports LSV
			if( this.lsvReports.Items.Count == 0 ) {
				ZALDETIABox.Show(
					( Action == BatchReportActions.Printing ) ?
						CenterpointUIResources.Strings.AtLeastOneReportIsRequiredBeforePrinting :
						CenterpointUIResources.Strings.AtLeastOneReportIsRequiredBeforeFaxing, 
						FormBatchReportPrinting.WARN_TEXT );
				this.lsvReports.Focus();
				return false;
			}

			return true;
		}

		/// <summary>
		/// An extremely simple private enum to help out with the ValidateData method.
		/// </summary>
		private enum BatchReportActions {
			/// <summary>
			/// Pring action.
			/// </summary>
			Printing,
			/// <summary>
			/// Fax action.
			/// </summary>
			Faxing
		}

		#endregion -- Helper Methods --

		#endregion -- Private Methods --

		#region -- Form Interface --

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing ) {
			// The shared print helper is disposed only on an explicit dispose, along with the
			// designer components.
			if( disposing ) {
				if( this.m_oPrintQuoteReport != null ) {
					this.m_oPrintQuoteReport.Dispose();
				}

				if( components != null ) {
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region -- WindowsDesigner --

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormBatchReportPrinting));
			this.cmdFax = new System.Windows.Forms.Button();
			this.cmdPrint = new System.Windows.Forms.Button();
			this.cmdClose = new System.Windows.Forms.Button();
			this.lsvReports = new System.Windows.Forms.ListView();
			this.colhdrReportName = new System.Windows.Forms.ColumnHeader();
			this.lsvQuotes = new System.Windows.Forms.ListView();
			this.colHdrQuoteNumber = new System.Windows.Forms.ColumnHeader();
			this.colhdrQuoteClient = new System.Windows.Forms.ColumnHeader();
			this.cmdAddQuote = new System.Windows.Forms.Button();
			this.cmdRemoveQuote = new System.Windows.Forms.Button();
			this.gbQuotes = new System.Windows.Forms.GroupBox();
			this.gbReports = new System.Windows.Forms.GroupBox();
			this.cmdRemoveReport = new System.Windows.Forms.Button();
			this.cmdAddReport = new System.Windows.Forms.Button();
			this.gbQuotes.SuspendLayout();
			this.gbReports.SuspendLayout();
			this.SuspendLayout();
			// 
			// cmdFax
			// 
			resources.ApplyResources(this.cmdFax, "cmdFax");
			this.cmdFax.Name = "cmdFax";
			this.cmdFax.UseVisualStyleBackColor = true;
			this.cmdFax.Click += new System.EventHandler(this.cmdFax_Click);
			// 
			// cmdPrint
			// 
			resources.ApplyResources(this.cmdPrint, "cmdPrint");
			this.cmdPrint.Name = "cmdPrint";
			this.cmdPrint.UseVisualStyleBackColor = true;
			this.cmdPrint.Click += new System.EventHandler(this.cmdPrint_Click);
			// 
			// cmdClose
			// 
			this.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			resources.ApplyResources(this.cmdClose, "cmdClose");
			this.cmdClose.Name = "cmdClose";
			this.cmdClose.UseVisualStyleBackColor = true;
			// 
			// lsvReports
			// 
			this.lsvReports.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colhdrReportName});
			this.lsvReports.FullRowSelect = true;
			resources.ApplyResources(this.lsvReports, "lsvReports");
			this.lsvReports.Name = "lsvReports";
			this.lsvReports.UseCompatibleStateImageBehavior = false;
			this.lsvReports.View = System.Windows.Forms.View.Details;
			// 
			// colhdrReportName
			// 
			resources.ApplyResources(this.colhdrReportName, "colhdrReportName");
			// 
			// lsvQuotes
			// 
			this.lsvQuotes.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colHdrQuoteNumber,
            this.colhdrQuoteClient});
			this.lsvQuotes.FullRowSelect = true;
			resources.ApplyResources(this.lsvQuotes, "lsvQuotes");
			this.lsvQuotes.Name = "lsvQuotes";
			this.lsvQuotes.UseCompatibleStateImageBehavior = false;
			this.lsvQuotes.View = System.Windows.Forms.View.Details;
			// 
			// colHdrQuoteNumber
			// 
			resources.ApplyResources(this.colHdrQuoteNumber, "colHdrQuoteNumber");
			// 
			// colhdrQuoteClient
			// 
			resources.ApplyResources(this.colhdrQuoteClient, "colhdrQuoteClient");
			// 
			// cmdAddQuote
			// 
			resources.ApplyResources(this.cmdAddQuote, "cmdAddQuote");
			this.cmdAddQuote.Name = "cmdAddQuote";
			this.cmdAddQuote.UseVisualStyleBackColor = true;
			this.cmdAddQuote.Click += new System.EventHandler(this.cmdAddQuote_Click);
			// 
			// cmdRemoveQuote
			// 
			resources.ApplyResources(this.cmdRemoveQuote, "cmdRemoveQuote");
			this.cmdRemoveQuote.Name = "cmdRemoveQuote";
			this.cmdRemoveQuote.UseVisualStyleBackColor = true;
			this.cmdRemoveQuote.Click += new System.EventHandler(this.cmdRemoveQuote_Click);
			// 
			// gbQuotes
			// 
			this.gbQuotes.Controls.Add(this.lsvQuotes);
			this.gbQuotes.Controls.Add(this.cmdRemoveQuote);
			this.gbQuotes.Controls.Add(this.cmdAddQuote);
			resources.ApplyResources(this.gbQuotes, "gbQuotes");
			this.gbQuotes.Name = "gbQuotes";
			this.gbQuotes.TabStop = false;
			// 
			// gbReports
			// 
			this.gbReports.Controls.Add(this.cmdRemoveReport);
			this.gbReports.Controls.Add(this.cmdAddReport);
			this.gbReports.Controls.Add(this.lsvReports);
			resources.ApplyResources(this.gbReports, "gbReports");
			this.gbReports.Name = "gbReports";
			this.gbReports.TabStop = false;
			// 
			// cmdRemoveReport
			// 
			resources.ApplyResources(this.cmdRemoveReport, "cmdRemoveReport");
			this.cmdRemoveReport.Name = "cmdRemoveReport";
			this.cmdRemoveReport.UseVisualStyleBackColor = true;
			this.cmdRemoveReport.Click += new System.EventHandler(this.cmdRemoveReport_Click);
			// 
			// cmdAddReport
			// 
			resources.ApplyResources(this.cmdAddReport, "cmdAddReport");
			this.cmdAddReport.Name = "cmdAddReport";
			this.cmdAddReport.UseVisualStyleBackColor = true;
			this.cmdAddReport.Click += new System.EventHandler(this.cmdAddReport_Click);
			// 
			// FormBatchReportPrinting
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.gbReports);
			this.Controls.Add(this.gbQuotes);
			this.Controls.Add(this.cmdClose);
			this.Controls.Add(this.cmdPrint);
			this.Controls.Add(this.cmdFax);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormBatchReportPrinting";
			this.ShowInTaskbar = false;
			this.gbQuotes.ResumeLayout(false);
			this.gbReports.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion -- WindowsDesigner --

		#endregion -- Form Interface --
	}
}
