/*
 * Shows the vendor quotes attached to one quotation in a read-only grid, and runs per-vendor
 * actions on them from a toolbar. Initialize must be called first: it stores the application
 * object and the quotation that every other method reads, then fills one grid row per vendor quote
 * and keeps that vendor quote in the row's Tag. A toolbar click sends each selected row to an
 * action method. That method builds input parameters, runs the vendor's remote function through
 * the vendor process list and, when a serialized quotation comes back, merges it into the
 * quotation. After a merge the control raises RefreshSetupCharges, RefreshQuote and QuoteSetDirty
 * so the host can redraw. Remote errors are collected and shown in a dialog.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;

namespace ZALDETIA.CenterpointUI
{
	/// <summary>
	/// A toolbar-and-grid control whose rows mirror the quotation's DealerVendors collection. Its
	/// public methods let the host add lines, edit a vendor quote, copy lines across quotes, and
	/// push pricing or header changes to every vendor quote.
	/// </summary>
	public class QuoteDealerVendorDisplay : UserControl
	{
		/// <summary>
		/// Signature for QuoteSetDirty. fHeavy is true after book, engineer, order, certify, edit
		/// and new-quote merges. It is false after lead-time, download, contract and cross-quote
		/// copy merges.
		/// </summary>
		public delegate void OnQuoteSetDirtyHandler(bool fHeavy);

		/// <summary>
		/// Signature for RefreshQuote. This control always passes false.
		/// </summary>
		public delegate void OnRefreshQuoteHandler(bool RefreshQuoteHeader);

		/// <summary>
		/// Raised second in RefreshAllQuoteData, after setup charges and before the dirty flag.
		/// </summary>
		public event OnRefreshQuoteHandler RefreshQuote;

		/// <summary>
		/// Raised last in RefreshAllQuoteData, carrying the heavy or light edit flag.
		/// </summary>
		public event OnQuoteSetDirtyHandler QuoteSetDirty;

		/// <summary>
		/// Optional callback raised first in RefreshAllQuoteData. When it is null, that step is
		/// skipped.
		/// </summary>
		public OnRefreshSetupCharges RefreshSetupCharges { get; set; }

		/// <summary>
		/// Gives access to configuration, data access, the user and the vendor process list. It is
		/// set by Initialize and cleared in Dispose.
		/// </summary>
		private clsApplicationObject m_oAppObject;
		/// <summary>
		/// The quotation whose DealerVendors list fills the grid and receives merged vendor
		/// results.
		/// </summary>
		private clsQuotation m_oQuote;
		/// <summary>
		/// Computed once in Initialize from the quotation's client, then passed to
		/// UpdateMarginFromQuote when independently priced lines are recomputed after an edit.
		/// </summary>
		private bool m_bUseCustomerListPriceCodes;

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel panelToolbar;
		private System.Windows.Forms.ToolStrip toolStrip1;
		private System.Windows.Forms.Panel panelMain;
		private System.Windows.Forms.DataGridView dataGridViewVendorQuotes;
		private System.Windows.Forms.ToolStripButton toolStripButtonAddQuote;
		private System.Windows.Forms.ToolStripButton toolStripButtonEditQuote;
		private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
		private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
		private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
		private System.Windows.Forms.ToolStripButton toolStripButtonCertifyQuote;
		private System.Windows.Forms.ToolStripButton toolStripButtonLeadTime;
		private System.Windows.Forms.ToolStripButton toolStripButtonEngineering;
		private System.Windows.Forms.ToolStripButton toolStripButtonOrder;
		private System.Windows.Forms.ToolStripButton toolStripButtonContract;
		private System.Windows.Forms.ToolStripButton toolStripButtonBook;
		private System.Windows.Forms.ToolStripButton toolStripButtonDownloadQuote;
		private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
		private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
		private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
		private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn7;
		/// <summary>
		/// Shows a small warning image for vendor quotes that carry an ErrorMessage. It stays blank
		/// otherwise.
		/// </summary>
		private System.Windows.Forms.DataGridViewImageColumn ColumnImage;
		private System.Windows.Forms.DataGridViewTextBoxColumn ColumnName;
		private System.Windows.Forms.DataGridViewTextBoxColumn ColumnQuoteNumber;
		private System.Windows.Forms.DataGridViewTextBoxColumn ColumnProjectName;
		private System.Windows.Forms.DataGridViewTextBoxColumn ColumnQuoteName;
		private System.Windows.Forms.DataGridViewTextBoxColumn ColumnStatus;
		private System.Windows.Forms.DataGridViewTextBoxColumn ColumnLineItems;
		private System.Windows.Forms.DataGridViewTextBoxColumn ColumnPONumber;
		/// <summary>
		/// Enabled only when exactly one row is selected and that row's vendor quote has an error
		/// message.
		/// </summary>
		private System.Windows.Forms.ToolStripButton toolStripButtonViewError;

		#region Standard Form Functions

		#region Constructors

		/// <summary>
		/// Create a new instance of this control
		/// </summary>
		public QuoteDealerVendorDisplay()
		{
			// Builds the toolbar, grid and columns. The control holds no quote data until
			// Initialize is called.
			InitializeComponent();
		}

		#endregion

		#region Core Members
		/// <summary>
		/// Initialize the control
		/// </summary>
		/// <param name="AppObject"></param>
		/// <param name="Quote"></param>
		public void Initialize(clsApplicationObject AppObject, clsQuotation Quote)
		{
			// Both references must be set before LoadVendorQuotes runs, because it reads
			// DealerVendors and the data access layer.
			this.m_oAppObject = AppObject;
			this.m_oQuote = Quote;
			// Book and Contract share one configuration switch, so they are shown or hidden
			// together.
			this.toolStripButtonBook.Visible = m_oAppObject.AppConfig.ShowContractingBookingButton;
			this.toolStripButtonContract.Visible = m_oAppObject.AppConfig.ShowContractingBookingButton;
			m_bUseCustomerListPriceCodes = m_oAppObject.UseCustomerListPriceCodes(m_oQuote.ClientID);
			// Rebuilds the grid now that the quotation and the application object are in place.
			LoadVendorQuotes();
		}

		/// <summary>
		/// Clean up event wire-ups
		/// </summary>
		/// <param name="disposing"></param>
		protected override void
		  Dispose(bool disposing)
		{
			// Event handlers are detached only on the disposing path, where managed objects may
			// still be used.
			if (disposing)
			{
  this.toolStrip1.ItemClicked -= new System.Windows.Forms.ToolStripItemClickedEventHandler(this.toolStrip1_ItemClicked);
  this.dataGridViewVendorQuotes.RowEnter -= new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewVendorQuotes_RowEnter);
  this.dataGridViewVendorQuotes.RowLeave -= new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewVendorQuotes_RowLeave);
				if (components != null)
				{
					components.Dispose();
				}
			}
			// The references are dropped on both paths, so a disposed control no longer holds the
			// quotation or the application object.
			m_oQuote = null;
			m_oAppObject = null;
			base.Dispose(disposing);
		}

		#endregion Core Members
		#endregion Standard Form Functions

		/// <summary>
		/// Entering a row and leaving a row both re-evaluate the toolbar from the current
		/// selection.
		/// </summary>
		private void dataGridViewVendorQuotes_RowEnter(object sender, DataGridViewCellEventArgs e)
		{
			EnableToolbarButtons(e.RowIndex);
		}

		private void dataGridViewVendorQuotes_RowLeave(object sender, DataGridViewCellEventArgs e)
		{
			EnableToolbarButtons(e.RowIndex);
		}

		/// <summary>
		/// Sets which buttons can be used. Every action button starts disabled. One selected row
		/// enables all of them, with View Error only if that row's vendor quote has an error
		/// message. Several selected rows enable all actions except Edit and View Error. Add Quote
		/// is never changed here.
		/// </summary>
		private void EnableToolbarButtons(int RowIndex)
		{
			toolStripButtonEditQuote.Enabled = false;
			toolStripButtonCertifyQuote.Enabled = false;
			toolStripButtonEngineering.Enabled = false;
			toolStripButtonLeadTime.Enabled = false;
			toolStripButtonOrder.Enabled = false;
			toolStripButtonContract.Enabled = false;
			toolStripButtonBook.Enabled = false;
			toolStripButtonDownloadQuote.Enabled = false;
			toolStripButtonViewError.Enabled = false;

			// When nothing is selected yet and RowIndex names an existing row, that row is
			// selected so the buttons below reflect it. For example, RowIndex 2 with 5 rows
			// selects row 2, while -1 or 5 leaves the selection empty and every button disabled.
			if (dataGridViewVendorQuotes.SelectedRows.Count == 0 && dataGridViewVendorQuotes.RowCount > RowIndex && RowIndex >= 0)
			{
				dataGridViewVendorQuotes.Rows[RowIndex].Selected = true;
			}

			if (dataGridViewVendorQuotes.SelectedRows.Count == 1)
			{
				toolStripButtonEditQuote.Enabled = true;
				toolStripButtonCertifyQuote.Enabled = true;
				toolStripButtonEngineering.Enabled = true;
				toolStripButtonLeadTime.Enabled = true;
				toolStripButtonOrder.Enabled = true;
				toolStripButtonContract.Enabled = true;
				toolStripButtonBook.Enabled = true;
				toolStripButtonDownloadQuote.Enabled = true;

				// Create a flag for use to indicate whether or whether not an error has occured with this
				//  vendor quote.  This flag it used to provide additional options to the user for manaing this
				//  stale vendor quote
				//
                if(dataGridViewVendorQuotes.SelectedRows[0].Tag is DealerVendorQuote dvq && !string.IsNullOrEmpty(dvq.ErrorMessage))
				{
					toolStripButtonViewError.Enabled = true;
				}
			}
			else if (dataGridViewVendorQuotes.SelectedRows.Count > 1)
			{
				toolStripButtonCertifyQuote.Enabled = true;
				toolStripButtonEngineering.Enabled = true;
				toolStripButtonLeadTime.Enabled = true;
				toolStripButtonOrder.Enabled = true;
				toolStripButtonContract.Enabled = true;
				toolStripButtonBook.Enabled = true;
				toolStripButtonDownloadQuote.Enabled = true;
			}
		}

		/// <summary>
		/// Clears and refills the grid with one row per vendor quote, in DealerVendors order. With
		/// no quotation the grid is left empty.
		/// </summary>
		private void LoadVendorQuotes()
		{
			dataGridViewVendorQuotes.Rows.Clear();
			if (m_oQuote != null)
			{
				foreach (DealerVendorQuote dealerVendorQuote in m_oQuote.DealerVendors)
				{
					// Rows.Add returns the new row's index. Cells are then filled by column index,
					// so the designer's column order does not matter here.
					int iRow = dataGridViewVendorQuotes.Rows.Add();
					var activeRow = dataGridViewVendorQuotes.Rows[iRow];
                    // The vendor name comes from a data access lookup by VendorID for each row,
                    // not from the vendor quote.
                    activeRow.Cells[ColumnName.Index].Value = m_oAppObject.DataAccess.GetDealerVendorName(dealerVendorQuote.VendorID);
					activeRow.Cells[ColumnQuoteNumber.Index].Value = dealerVendorQuote.Quote.UserQuoteNumber;
					activeRow.Cells[ColumnProjectName.Index].Value = dealerVendorQuote.Quote.ProjectName;
					activeRow.Cells[ColumnQuoteName.Index].Value = dealerVendorQuote.Quote.QuotationName;
					activeRow.Cells[ColumnStatus.Index].Value = dealerVendorQuote.Quote.Status.ToString();
                    activeRow.Cells[ColumnLineItems.Index].Value = dealerVendorQuote.LineItemCount.ToString();
                    activeRow.Cells[ColumnPONumber.Index].Value = dealerVendorQuote.Quote.PONumber;
					// A null NullValue makes rows without an error show an empty image cell
					// instead of the image column's default placeholder.
					ColumnImage.DefaultCellStyle.NullValue = null;

					// Determine whether or not the vendor quote is stale due to an error.  If it is
					//  stale, then set the visual indicator.
					//
					if (dealerVendorQuote != null && !string.IsNullOrEmpty(dealerVendorQuote.ErrorMessage))
					{
						// The warning resource is scaled to a 15 by 15 thumbnail to fit the row
						// height.
						Image imgIndicator = Properties.Resources.XPWarning.GetThumbnailImage(15, 15, null, IntPtr.Zero);
						activeRow.Cells[ColumnImage.Index].Value = imgIndicator;
					}

					// Add the vendor quote to the row tag so it can be properly handled by the various events below.
					activeRow.Tag = dealerVendorQuote;
				}
			}
		}


		/// <summary>
		/// returns the information about the PO
		/// </summary>
		/// <param name="VendorID"></param>
		/// <returns></returns>
		private DealerVendorPO GetVendorPOInfo(int VendorID)
		{
			// Fetches PO data for one vendor by wrapping its ID in a one-item list. It first asks
			// without generating POs. If that returns nothing, it asks again with generation
			// turned on, using a clone made before the first call. If both calls return empty
			// lists, the result carries only the ID.
			DealerVendorPOList DVPList = new DealerVendorPOList();
			DealerVendorPOList DVPListOriginal = new DealerVendorPOList();
			DealerVendorPOList DVPListReturned = new DealerVendorPOList();
			DealerVendorPO DVP = new DealerVendorPO();

			DVP.ID = VendorID;
			DVPList.Add(DVP);  //Used to build a list of one for get functions that require the list
			DVPListOriginal = DVPList.Clone(); //Used to build a list of one for get functions that require the list second time

			//Get the PO Data First
            DVPListReturned = GetDealerVendorPOData(false, m_oQuote.QuotationID, DVPList);

			// A non-empty first result means PO data already exists, so its first entry is used
			// and generation is skipped.
			if (DVPListReturned.Count > 0)
			{
				DVP = DVPListReturned[0];
			}
			else
			{
				//Moved On into generate PO.  Use the secondary list incase get failed.
                DVPListReturned = GetDealerVendorPOData(true, m_oQuote.QuotationID, DVPListOriginal);

				// A non-empty second result supplies the generated PO. Otherwise DVP still holds
				// only the vendor ID.
				if (DVPListReturned.Count > 0)
				{
					DVP = DVPListReturned[0];
				}
			}
			return DVP;
		}

		/// <summary>
		/// Logic for getting the DealerVendorPOData
		/// </summary>
		/// <param name="GenPOs"></param>
		/// <param name="QuoteID"></param>
		/// <param name="DVP"></param>
		/// <returns></returns>
		private DealerVendorPOList GetDealerVendorPOData(bool GenPOs, Guid QuoteID, DealerVendorPOList DVP)
		{
			//If Converging go through ConvergeDA, no Vendor Remoting Needed.
			if (m_oAppObject.User.Manufacturer)
			{
				// Manufacturer users go through the SQL remote access, which takes plain vendor
				// IDs, so the list is reduced to its IDs. No message box is shown on this path.
				List<int> VendorGetList = new List<int>(DVP.Count);

				foreach (var item in DVP)
				{
					VendorGetList.Add(item.ID);
				}
				return m_oAppObject.RemoteDataAccessSQL.GetDealerVendorPOData(GenPOs, QuoteID, VendorGetList);
			}

			// Success and NoPOGenerated are both accepted silently. Any other return code shows a
			// purchasing-information message, and DVP is returned in either case.
			if (m_oAppObject.RemoteDataAccess.GetDealerVendorPOData(GenPOs, QuoteID, ref DVP) == ReturnCodes.Success
				|| m_oAppObject.RemoteDataAccess.GetDealerVendorPOData(GenPOs, QuoteID, ref DVP) == ReturnCodes.NoPOGenerated)
			{
				//Pass
			}
			else
			{
				ZALDETIABox.Show(CenterpointUIResources.Strings.UnableToObtainThePOData, CenterpointUIResources.Strings.PurchasingInformation);
			}
			return DVP;
		}

		/// <summary>
		/// Set the focus back to our application
		/// </summary>
		private void SetFocusToOurProcess()
		{
			// Brings the current process's main window to the front after a vendor action.
			UIHelper.SetForegroundWindow(System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle);
		}

		#region Quote Processing

		/// <summary>
		/// Runs the lead-time function for one row's vendor quote, with no status check. When the
		/// call completes and usePuppyDealer is false, the vendor process's error messages become
		/// dialog messages. When it is true, any returned serialized quotation is merged into the
		/// quotation and the host gets a light refresh.
		/// </summary>
		private void LeadTimeQuote(DataGridViewRow dvr)
		{
			DealerVendorMessageList dealerVendorMessageList = new DealerVendorMessageList();
			var dealerVendorQuote = (DealerVendorQuote)dvr.Tag;
			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(dealerVendorQuote.VendorID);
			var usePuppyDealer = false;

			// wait forever!
			var bWaitForAction = true;

			var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
			// The same action value goes into the input data and into the run call below.
			oInputParams.QuoteInputData = new QuoteInputData(ParadigmPlus.RunFunctionAction.LEADTIMEGRAB);
			oInputParams.QuoteInputData.QuoteID = dealerVendorQuote.QuoteID;

			DealerVendorRemoteDataAccessOutputParameter oOutput;
			// The run call sets both usePuppyDealer and bWaitForAction. If bWaitForAction comes
			// back false, all result handling is skipped and only the empty message list reaches
			// the display step.
			usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.LEADTIMEGRAB, oInputParams, out oOutput, out bWaitForAction);

			// check completion 
			if (bWaitForAction)
			{
				if (!usePuppyDealer)
				{
                    dealerVendorMessageList.AddRange(CreateDealerVendorMessages(dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages, dealerVendorProcess.Name, dealerVendorQuote.Quote));
				}
				else
				{
					// A null payload means there is nothing to merge, but focus is still returned.
					if (oOutput.SerializedQuoteXML != null)
					{
                        DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(dealerVendorProcess.ID);
						// The returned quotation is deserialized into a fresh object and then
						// merged into the existing vendor quote within m_oQuote.
						var vendorReturnedQuote = new clsQuotation();
						vendorReturnedQuote.LoadSerialization(oOutput.SerializedQuoteXML);

						alHelper.MergeQuoteExistingVendorQuote(m_oQuote, vendorReturnedQuote, dealerVendorQuote, m_oAppObject.User.UserContext);

						RefreshAllQuoteData(false);
					}
					SetFocusToOurProcess();
				}
			}

			// Shows a dialog only when the list has entries.
			DisplayRemoteSystemErrorMessages(dealerVendorMessageList);
		}

		/// <summary>
		/// Same flow as LeadTimeQuote but with the download action: no status check, and a light
		/// refresh after a merge.
		/// </summary>
		private void DownloadQuote(DataGridViewRow dvr)
		{
			DealerVendorMessageList dealerVendorMessageList = new DealerVendorMessageList();
			var dealerVendorQuote = (DealerVendorQuote)dvr.Tag;
			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(dealerVendorQuote.VendorID);
			var usePuppyDealer = false;

			// wait forever!
			var bWaitForAction = true;

			var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
			oInputParams.QuoteInputData = new QuoteInputData(ParadigmPlus.RunFunctionAction.DownloadQuote);
			oInputParams.QuoteInputData.QuoteID = dealerVendorQuote.QuoteID;

			DealerVendorRemoteDataAccessOutputParameter oOutput;
			usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.DownloadQuote, oInputParams, out oOutput, out bWaitForAction);

			// check completion 
			if (bWaitForAction)
			{
				if (!usePuppyDealer)
				{
                    dealerVendorMessageList.AddRange(CreateDealerVendorMessages(dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages, dealerVendorProcess.Name, dealerVendorQuote.Quote));
				}
				else
				{
					if (oOutput.SerializedQuoteXML != null)
					{
                        DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(dealerVendorProcess.ID);
						var vendorReturnedQuote = new clsQuotation();
						vendorReturnedQuote.LoadSerialization(oOutput.SerializedQuoteXML);

						alHelper.MergeQuoteExistingVendorQuote(m_oQuote, vendorReturnedQuote, dealerVendorQuote, m_oAppObject.User.UserContext);

						RefreshAllQuoteData(false);
					}
					SetFocusToOurProcess();
				}
			}
			DisplayRemoteSystemErrorMessages(dealerVendorMessageList);
		}

		/// <summary>
		/// Contract flow. CanQuoteActionBePerformed with Contracted gates the remote call. If the
		/// gate refuses, a failed-status message is queued instead of calling the vendor. A merge
		/// leads to a light refresh.
		/// </summary>
		private void ContractQuote(DataGridViewRow dvr)
		{
			DealerVendorMessageList dealerVendorMessageList = new DealerVendorMessageList();
			var dealerVendorQuote = (DealerVendorQuote)dvr.Tag;
			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(dealerVendorQuote.VendorID);

			if (CanQuoteActionBePerformed(dealerVendorQuote.Quote, QuoteStatus.Contracted))
			{
				var usePuppyDealer = false;

				// wait forever!
				var bWaitForAction = true;

				var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
				oInputParams.QuoteInputData = new QuoteInputData(ParadigmPlus.RunFunctionAction.ContractQuote);
				oInputParams.QuoteInputData.QuoteID = dealerVendorQuote.QuoteID;

				DealerVendorRemoteDataAccessOutputParameter oOutput;
				usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.ContractQuote, oInputParams, out oOutput, out bWaitForAction);

				// check completion 
				if (bWaitForAction)
				{
					if (!usePuppyDealer)
					{
						dealerVendorMessageList.AddRange(CreateDealerVendorMessages(dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages, dealerVendorProcess.Name, dealerVendorQuote.Quote));
					}
					else
					{
						if (oOutput.SerializedQuoteXML != null)
						{
                            DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(dealerVendorProcess.ID);
							var vendorReturnedQuote = new clsQuotation();
							vendorReturnedQuote.LoadSerialization(oOutput.SerializedQuoteXML);

							alHelper.MergeQuoteExistingVendorQuote(m_oQuote, vendorReturnedQuote, dealerVendorQuote, m_oAppObject.User.UserContext);

							RefreshAllQuoteData(false);
						}
						SetFocusToOurProcess();
					}
				}
			}
			else
			{
				// not allowed to do this action
				dealerVendorMessageList.Add(CreateDealerVendorMessage("Unable to contract quote - failed status checks", dealerVendorProcess.Name, dealerVendorQuote.Quote));
			}

			DisplayRemoteSystemErrorMessages(dealerVendorMessageList);
		}

		/// <summary>
		/// Book flow. It is allowed when the vendor quote's current status is PendingApproval,
		/// Contracted or Booked. A merge leads to a heavy refresh.
		/// </summary>
		private void BookQuote(DataGridViewRow dvr)
		{
			DealerVendorMessageList dealerVendorMessageList = new DealerVendorMessageList();
			var dealerVendorQuote = (DealerVendorQuote)dvr.Tag;
			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(dealerVendorQuote.VendorID);

			if (CanQuoteActionBePerformed(dealerVendorQuote.Quote, QuoteStatus.Booked))
			{
				var usePuppyDealer = false;

				// wait forever!
				var bWaitForAction = true;

				var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
				oInputParams.QuoteInputData = new QuoteInputData(ParadigmPlus.RunFunctionAction.BookQuote);
				oInputParams.QuoteInputData.QuoteID = dealerVendorQuote.QuoteID;

				DealerVendorRemoteDataAccessOutputParameter oOutput;
				usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.BookQuote, oInputParams, out oOutput, out bWaitForAction);

				// check completion 
				if (bWaitForAction)
				{
					if (!usePuppyDealer)
					{
						dealerVendorMessageList.AddRange(CreateDealerVendorMessages(dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages, dealerVendorProcess.Name, dealerVendorQuote.Quote));
					}
					else
					{
						if (oOutput.SerializedQuoteXML != null)
						{
                            DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(dealerVendorProcess.ID);
							var vendorReturnedQuote = new clsQuotation();
							vendorReturnedQuote.LoadSerialization(oOutput.SerializedQuoteXML);

							alHelper.MergeQuoteExistingVendorQuote(m_oQuote, vendorReturnedQuote, dealerVendorQuote, m_oAppObject.User.UserContext);

							RefreshAllQuoteData(true);
						}
						SetFocusToOurProcess();
					}
				}
			}
			else
			{
				// not allowed to do this action
				dealerVendorMessageList.Add(CreateDealerVendorMessage("Unable to book quote - failed status checks", dealerVendorProcess.Name, dealerVendorQuote.Quote));
			}

			DisplayRemoteSystemErrorMessages(dealerVendorMessageList);
		}

		/// <summary>
		/// Engineer flow. It is allowed from PendingApproval, Ordered, Contracted or Booked. A
		/// merge leads to a heavy refresh.
		/// </summary>
		private void EngineerQuote(DataGridViewRow dvr)
		{
			DealerVendorMessageList dealerVendorMessageList = new DealerVendorMessageList();
			var dealerVendorQuote = (DealerVendorQuote)dvr.Tag;
			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(dealerVendorQuote.VendorID);

			if (CanQuoteActionBePerformed(dealerVendorQuote.Quote, QuoteStatus.Engineered))
			{
				var usePuppyDealer = false;

				// wait forever!
				var bWaitForAction = true;

				var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
				oInputParams.QuoteInputData = new QuoteInputData(ParadigmPlus.RunFunctionAction.EngineerQuote);
				oInputParams.QuoteInputData.QuoteID = dealerVendorQuote.QuoteID;

				DealerVendorRemoteDataAccessOutputParameter oOutput;
				usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.EngineerQuote, oInputParams, out oOutput, out bWaitForAction);

				// check completion 
				if (bWaitForAction)
				{
					if (!usePuppyDealer)
					{
						dealerVendorMessageList.AddRange(CreateDealerVendorMessages(dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages, dealerVendorProcess.Name, dealerVendorQuote.Quote));
					}
					else
					{
                        if (oOutput.SerializedQuoteXML != null)
						{
                            DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(dealerVendorProcess.ID);
							var vendorReturnedQuote = new clsQuotation();
							vendorReturnedQuote.LoadSerialization(oOutput.SerializedQuoteXML);

							alHelper.MergeQuoteExistingVendorQuote(m_oQuote, vendorReturnedQuote, dealerVendorQuote, m_oAppObject.User.UserContext);

							RefreshAllQuoteData(true);
						}
						SetFocusToOurProcess();
					}
				}
			}
			else
			{
				// not allowed to do this action
				dealerVendorMessageList.Add(CreateDealerVendorMessage("Unable to engineer quote - failed status checks", dealerVendorProcess.Name, dealerVendorQuote.Quote));
			}

			DisplayRemoteSystemErrorMessages(dealerVendorMessageList);
		}

		/// <summary>
		/// Order flow. It is allowed from PendingApproval, Certified, Ordered or Booked. A merge
		/// leads to a heavy refresh.
		/// </summary>
		private void OrderQuote(DataGridViewRow dvr)
		{
			DealerVendorMessageList dealerVendorMessageList = new DealerVendorMessageList();
			var dealerVendorQuote = (DealerVendorQuote)dvr.Tag;
			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(dealerVendorQuote.VendorID);

			if (CanQuoteActionBePerformed(dealerVendorQuote.Quote, QuoteStatus.Ordered))
			{
				var usePuppyDealer = false;

				// wait forever!
				var bWaitForAction = true;

				var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
				oInputParams.QuoteInputData = new QuoteInputData(ParadigmPlus.RunFunctionAction.OrderQuote);
				oInputParams.QuoteInputData.QuoteID = dealerVendorQuote.QuoteID;

				DealerVendorRemoteDataAccessOutputParameter oOutput;
				usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.OrderQuote, oInputParams, out oOutput, out bWaitForAction);

				// check completion 
				if (bWaitForAction)
				{
					if (!usePuppyDealer)
					{
						dealerVendorMessageList.AddRange(CreateDealerVendorMessages(dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages, dealerVendorProcess.Name, dealerVendorQuote.Quote));
					}
					else
					{
						if (oOutput.SerializedQuoteXML != null)
						{
                            DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(dealerVendorProcess.ID);
							var vendorReturnedQuote = new clsQuotation();
							vendorReturnedQuote.LoadSerialization(oOutput.SerializedQuoteXML);

							alHelper.MergeQuoteExistingVendorQuote(m_oQuote, vendorReturnedQuote, dealerVendorQuote, m_oAppObject.User.UserContext);

							RefreshAllQuoteData(true);
						}
						SetFocusToOurProcess();
					}
				}
			}
			else
			{
				// not allowed to do this action
				dealerVendorMessageList.Add(CreateDealerVendorMessage("Unable to order quote - failed status checks", dealerVendorProcess.Name, dealerVendorQuote.Quote));
			}

			DisplayRemoteSystemErrorMessages(dealerVendorMessageList);
		}

		/// <summary>
		/// Certify flow. It is allowed only from PendingApproval or Certified. A merge leads to a
		/// heavy refresh.
		/// </summary>
		private void CertifyQuote(DataGridViewRow dvr)
		{
			DealerVendorMessageList dealerVendorMessageList = new DealerVendorMessageList();
			var dealerVendorQuote = (DealerVendorQuote)dvr.Tag;
			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(dealerVendorQuote.VendorID);

			if (CanQuoteActionBePerformed(dealerVendorQuote.Quote, QuoteStatus.Certified))
			{
				var usePuppyDealer = false;

				// wait forever!
				var bWaitForAction = true;

				var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
				oInputParams.QuoteInputData = new QuoteInputData(ParadigmPlus.RunFunctionAction.CertifyQuote);
				oInputParams.QuoteInputData.QuoteID = dealerVendorQuote.QuoteID;

				DealerVendorRemoteDataAccessOutputParameter oOutput;
				usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.CertifyQuote, oInputParams, out oOutput, out bWaitForAction);

				// check completion 
				if (bWaitForAction)
				{
					if (!usePuppyDealer)
					{
						dealerVendorMessageList.AddRange(CreateDealerVendorMessages(dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages, dealerVendorProcess.Name, dealerVendorQuote.Quote));
					}
					else
					{
						if (oOutput.SerializedQuoteXML != null)
						{
                            DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(dealerVendorProcess.ID);
							var vendorReturnedQuote = new clsQuotation();
							vendorReturnedQuote.LoadSerialization(oOutput.SerializedQuoteXML);

							alHelper.MergeQuoteExistingVendorQuote(m_oQuote, vendorReturnedQuote, dealerVendorQuote, m_oAppObject.User.UserContext);

							RefreshAllQuoteData(true);
						}
						SetFocusToOurProcess();
					}
				}
			}
			else
			{
				// not allowed to do this action
				dealerVendorMessageList.Add(CreateDealerVendorMessage("Unable to certify quote - failed status checks", dealerVendorProcess.Name, dealerVendorQuote.Quote));
			}

			DisplayRemoteSystemErrorMessages(dealerVendorMessageList);
		}

		/// <summary>
		/// Adds a line for a vendor. An existing vendor quote is opened in edit mode with a
		/// NewLine request. Otherwise a new vendor quote is created, seeded with the quote's
		/// project and quotation names and the vendor's PO number.
		/// </summary>
		public void AddLine(int VendorID)
		{
			DealerVendorQuote oDealerVendorQuote;

			// An existing vendor quote for this vendor is edited with a NewLine request instead of
			// a second vendor quote being created.
			if (m_oQuote.DealerVendors.HasVendor(VendorID))
			{
                oDealerVendorQuote = m_oQuote.DealerVendors.GetVendorQuote(VendorID);
				var oInputData = new QuoteInputData();
				oInputData.LineEditRequest = LineEditRequestType.NewLine;
				EditQuote(oDealerVendorQuote, oInputData);
			}
			else
			{
				// A fresh GUID becomes the new vendor quote's QuoteID. The entry is added before
				// the remote call, and CreateNewQuote removes it again if no quotation comes back.
				oDealerVendorQuote = m_oQuote.DealerVendors.AddVendor(VendorID, Guid.NewGuid());

				QuoteInputData alNewInputData = new QuoteInputData();
				alNewInputData.LineEditRequest = LineEditRequestType.NewLine;

				// The PO lookup can generate a PO when none exists yet, as GetVendorPOInfo shows.
				alNewInputData.PONumber = GetVendorPOInfo(VendorID).PONumber;
				alNewInputData.ProjectName = m_oQuote.ProjectName;
				alNewInputData.QuoteName = m_oQuote.QuotationName;

				CreateNewQuote(oDealerVendorQuote, alNewInputData);
			}
		}

		/// <summary>
		/// Public edit entry. It finds the grid row whose vendor quote matches InputData.QuoteID
		/// and edits it with the retain-originating-pricing option. If no row matches, the vendor
		/// quote stays null, and the three-argument overload reports it as vendor not found.
		/// </summary>
		public void EditQuote(QuoteInputData InputData)
		{
			if (InputData == null)
			{
				MessageBox.Show(this, CenterpointUIResources.Strings.ThereWasNoInformationSuppliedToPerformTheRequestedEdit, CenterpointUIResources.Strings.Error);
				return;
			}

			DealerVendorQuote oDealerVendorQuote = null;

			foreach (DataGridViewRow dgvr in dataGridViewVendorQuotes.Rows)
			{
				var rowDealerVendorQuote = (DealerVendorQuote)dgvr.Tag;

				if (rowDealerVendorQuote.QuoteID == InputData.QuoteID)
				{
					oDealerVendorQuote = rowDealerVendorQuote;
					break;
				}
			}

			EditQuote(oDealerVendorQuote, InputData);
		}

		/// <summary>
		/// Toolbar edit. Before calling the vendor, it decides what to do with lines that carry
		/// vendor-independent pricing, asking the user if needed, and applies that choice to the
		/// vendor's line masters.
		/// </summary>
		private void EditQuote(DealerVendorQuote dvq)
		{
			// use default IndependentPricingOptions.ResetPricing so
			// the pricing reset form will only be displayed in the
			// event that the user has selected not to remember the preference
			// and a line level price is altered. 
			IndependentPricingOptions resetVendorIndependentPricing = IndependentPricingOptions.ResetPricing;
			var LineItemMasterChanged = false;

            // When the feature is disabled, the check is skipped and the default ResetPricing
            // option is passed on unchanged.
            if (m_oAppObject.AppConfig.AllowVendorIndependentPricingChanges != AllowVendorIndependentPricingChanges.Disabled) 
			{
				// One line master with VendorIndependentPricing is enough to require a choice.
				var oAffectedLIMList = m_oQuote.GetVendorLinesForQuote(dvq);
				foreach (var oLIM in oAffectedLIMList)
				{
					if (oLIM.VendorIndependentPricing) 
					{
						LineItemMasterChanged = true;
						break;
					}
				}

				if (LineItemMasterChanged)
				{
					// A remembered preference wins over the dialog.
					if (m_oAppObject.User.ApplicationPreferences.ResetVendorPricingPref.HasValue) 
					{
						resetVendorIndependentPricing = m_oAppObject.User.ApplicationPreferences.ResetVendorPricingPref.Value;
					} 
					else 
					{
						// The dialog is initialized with the configured singular name for customer
						// price.
						var FormPuppyDealerReset = new FormVendorIndependentPricingReset();
						FormPuppyDealerReset.Initialize(m_oAppObject.AppConfig.SystemNameCustomerPriceSingular);
						if (FormPuppyDealerReset.ShowDialog() == DialogResult.OK) 
						{
							resetVendorIndependentPricing = FormPuppyDealerReset.SelectedOption;
						}
						else 
						{
							// user clicked cancel, so ignore reset.
							return;
						}
					}
					// The choice is applied to every line master of this vendor quote, including
					// those without independent pricing, and only to their top-level lines.
					foreach (var oLIM in oAffectedLIMList)
					{
						// Only a full ResetPricing clears the line master flag. The other two
						// options keep it.
						if (resetVendorIndependentPricing == IndependentPricingOptions.ResetPricing) 
						{
							oLIM.VendorIndependentPricing = false;
						} 
						foreach (clsLineItem oLine in oLIM.LineItems) 
						{
							switch (resetVendorIndependentPricing) 
							{
								// Both reset options clear the independent-price and locked flags
								// on each line.
								case IndependentPricingOptions.ResetPricing:
								case IndependentPricingOptions.ResetModifiedPricingOnly:
									oLine.IndependentCustomerPrice = false;
									oLine.CustomerListPriceLocked = false;
									break;

								// Retaining originating pricing locks each line and copies a base
								// price into CustomerListPrice: DealerPrice under cost markup,
								// ListPrice under list markup, and nothing under any other markup
								// type. For example, a line with DealerPrice 80 and ListPrice 100
								// on a cost-markup quote gets CustomerListPrice 80.
								case IndependentPricingOptions.ResetModifiedPricingRetainOriginatingVendorPricing:
									oLine.IndependentCustomerPrice = true;
									oLine.CustomerListPriceLocked = true;
									if (m_oQuote.MarkupType == MarkupTypes.Cost) 
									{
										oLine.CustomerListPrice = oLine.DealerPrice;
									} 
									else if (m_oQuote.MarkupType == MarkupTypes.List) 
									{
										oLine.CustomerListPrice = oLine.ListPrice;
									}
									break;
							}
						}
					}
				}
			}

            // A fresh QuoteInputData is sent together with the chosen pricing option.
            EditQuote(dvq, new QuoteInputData(), resetVendorIndependentPricing);
		}

		/// <summary>
		/// Edits with ResetModifiedPricingRetainOriginatingVendorPricing as the pricing option.
		/// AddLine, the public edit entry and the bulk change requests all use this overload.
		/// </summary>
		private void EditQuote(DealerVendorQuote dv, QuoteInputData InputData)
		{
			EditQuote(dv, InputData, IndependentPricingOptions.ResetModifiedPricingRetainOriginatingVendorPricing);
		}

		/// <summary>
		/// Core edit. It validates its inputs, starts the vendor processes, sends the edit to the
		/// vendor, merges the returned quotation, and recomputes prices on independently priced
		/// lines.
		/// </summary>
		private void EditQuote(DealerVendorQuote dv, QuoteInputData InputData, IndependentPricingOptions resetVendorIndependentPricing)
		{
			// A null dv, for example when no row matched in the public overload, is reported as
			// vendor not found.
			if (dv == null)
			{
				MessageBox.Show(this, CenterpointUIResources.Strings.TheVendorCouldNotBeFoundCheckVendorUserSettingsForMoreDetails, CenterpointUIResources.Strings.Error);
				return;
			}

			if (InputData == null || m_oAppObject == null || m_oAppObject.AppConfig == null || m_oQuote == null || dv.Quote == null)
			{
				MessageBox.Show(this, CenterpointUIResources.Strings.ThereWasNoInformationSuppliedToPerformTheRequestedEdit, CenterpointUIResources.Strings.Error);
				return;
			}

			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(dv.VendorID);

			// A vendor ID with no entry in the process list gets the same not-found message.
			if (dealerVendorProcess == null)
			{
				MessageBox.Show(this, CenterpointUIResources.Strings.TheVendorCouldNotBeFoundCheckVendorUserSettingsForMoreDetails, CenterpointUIResources.Strings.Error);
				return;
			}

			// Only valid vendors with a login and path are called. Others get a configuration
			// message.
			if (dealerVendorProcess.IsValid && dealerVendorProcess.HasLoginAndPath)
			{
				// start the vendor process
				dealerVendorProcessList.StartNeededVendors(m_oQuote, true, m_oAppObject.NetworkIsAvailable);

				// check and set security
				m_oAppObject.User.SetUserSecurity(dealerVendorProcessList.GetVendorSecurity(m_oAppObject.AppConfig));

				// build input data 
				InputData.QuoteID = dv.QuoteID;
				// Pricing preferences are read from the quotation on every edit, and the markup
				// type is copied in separately.
				InputData.PricingPreferences = m_oQuote.GetPricingPreferences();
                InputData.PricingPreferences.MarkupTypeFromDealerPoint = m_oQuote.MarkupType;

				var usePuppyDealer = false;

				// wait forever!
				var bWaitForAction = true;

				var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
				oInputParams.QuoteInputData = InputData;
				// The caller's own InputData object is sent, with its Action overwritten to
				// EditQuote.
				oInputParams.QuoteInputData.Action = RunFunctionAction.EditQuote;

				DealerVendorRemoteDataAccessOutputParameter oOutput;
				usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.EditQuote, oInputParams, out oOutput, out bWaitForAction);

				// check completion 
				if (bWaitForAction)
				{
					if (usePuppyDealer)
					{
                        DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(dv.VendorID);
						// Both a null and an empty payload skip the merge and refresh. The vendor
						// quote is kept either way.
						if (oOutput.SerializedQuoteXML != null
							&& oOutput.SerializedQuoteXML.Length > 0)
						{
							// if output data then we need to merge the front and back
							clsQuotation oOutputQuote = new clsQuotation();
							oOutputQuote.LoadSerialization(oOutput.SerializedQuoteXML);
							// The client's default retention percentage and the chosen pricing
							// option are passed into the merge.
							var retention = m_oAppObject.DataAccess.GetDefaultRetentionPct(m_oQuote.ClientID);
							var keepCustomizedPricingForLineItemMasterID = Guid.Empty;
							// The line master ID is passed to the merge only when
							// KeepCustomPricingOnlyForLIM is true.
							if (InputData.KeepCustomPricingOnlyForLIM == true) {
								keepCustomizedPricingForLineItemMasterID = InputData.LineItemMasterID;
							}
							alHelper.MergeQuoteExistingVendorQuote(m_oQuote, oOutputQuote, dv, m_oAppObject.User.UserContext, retention, resetVendorIndependentPricing, keepCustomizedPricingForLineItemMasterID);

							// For a copy-and-edit request, the copied line master is merged with
							// dealer data after the main merge. Imported prices are preserved only
							// under the EnabledStyleCodeAndLine setting.
							if (InputData.LineEditRequest == LineEditRequestType.CopyAndEditLine)
							{
								var copyOfLIM = m_oQuote.GetLineItemMaster(InputData.LineItemMasterID);
                                var preserveImportedPriceIfLegacy = m_oAppObject.AppConfig.AllowVendorIndependentPricingChanges == AllowVendorIndependentPricingChanges.EnabledStyleCodeAndLine;
								alHelper.MergeDealerDataToCopiedLine(m_oQuote, copyOfLIM, m_oAppObject.User.UserContext, false, preserveImportedPriceIfLegacy);
							}

							// After merging, each independently priced line master of this vendor
							// has its margin recomputed and the customer extended prices of its
							// lines reset.
							if (m_oAppObject.AppConfig.AllowVendorIndependentPricingChanges != AllowVendorIndependentPricingChanges.Disabled)
							{
								List<clsLineItemMaster> oChangedLIMList = m_oQuote.GetVendorLinesForQuote(dv);
								for (int index = 0; index < oChangedLIMList.Count; index++)
								{
									clsLineItemMaster oChangedLIM = oChangedLIMList[index];
									if (oChangedLIM.VendorIndependentPricing) 
									{
										m_oAppObject.UpdateMarginFromQuote(oChangedLIM, m_oQuote, true, m_bUseCustomerListPriceCodes);


										foreach (clsLineItem item in oChangedLIM.LineItems)
										{
											SetCustomerExtendedPrices(item, m_oAppObject.User.UserContext, m_oQuote.MarkupType);
										}
									}
								}
							}

							// A completed edit merge counts as a heavy edit.
							RefreshAllQuoteData(true);
						}
						SetFocusToOurProcess();
					}
					else
					{
						// Focus is restored before any error dialog opens.
						SetFocusToOurProcess();
						if (dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages.Count > 0)
						{
							DisplayRemoteSystemErrorMessages displayRemoteSystemErrorMessages = new DisplayRemoteSystemErrorMessages(this.ParentForm.Icon, dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages);
							displayRemoteSystemErrorMessages.ShowDialog(this);
						}
					}
				}
			}
			else
			{
				MessageBox.Show(this, CenterpointUIResources.Strings.ThisVendorIsNotConfiguredCorrectlyOrHasAnErrorCheckVendorUserSettingsForMoreDetails, CenterpointUIResources.Strings.Error);
			}
		}

		/// <summary>
		/// Recursively sets the customer extended price from quantity and customer price for a line
		/// and all its sub-lines. It also reprices installation charges on any line that has them.
		/// </summary>
		private void SetCustomerExtendedPrices(clsLineItem item, UserContexts userContext, MarkupTypes markupType) 
		{
			item.CustomerExtendedPrice = Pricing.ComputeExtendedPrice(item.Quantity, item.CustomerPrice);
			if (item.InstallationCharges != null && item.InstallationCharges.HasCharges()) 
			{		
				item.InstallationCharges.ComputePricing(item, false, markupType, false, m_oAppObject.User.UserContext);
			}
			foreach (clsLineItem oSubItem in item.LineItems) 
			{
				SetCustomerExtendedPrices(oSubItem, userContext, markupType);
			}
		}

		/// <summary>
		/// Lets the user pick a vendor, adds a vendor quote with a new GUID, fills in the project
		/// name, quote name and PO number, then creates the vendor quote remotely. Cancelling the
		/// dialog changes nothing.
		/// </summary>
		private void AddQuote()
		{
			var addVendorToQuote = new AddVendorToQuote(this.ParentForm.Icon, m_oAppObject, m_oQuote);
			if (addVendorToQuote.ShowDialog() == DialogResult.OK)
			{
				var oNewDealerVendorQuote = m_oQuote.DealerVendors.AddVendor(addVendorToQuote.SelectedVendor.ID, Guid.NewGuid());

				QuoteInputData alNewInputData = new QuoteInputData();
				alNewInputData.PONumber = GetVendorPOInfo(oNewDealerVendorQuote.VendorID).PONumber;
				alNewInputData.ProjectName = m_oQuote.ProjectName;
				alNewInputData.QuoteName = m_oQuote.QuotationName;

				CreateNewQuote(oNewDealerVendorQuote, alNewInputData);
			}
		}

		/// <summary>
		/// Creates the vendor-side quote for a vendor quote already added to DealerVendors. A
		/// returned quotation is merged as new with the client's retention percentage, followed by
		/// a heavy refresh.
		/// </summary>
		private void CreateNewQuote(DealerVendorQuote dv, QuoteInputData InputData)
		{
			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(dv.VendorID);

			// start the vendor process
			dealerVendorProcessList.StartNeededVendors(m_oQuote, true, m_oAppObject.NetworkIsAvailable);

			// check and set security
			m_oAppObject.User.SetUserSecurity(dealerVendorProcessList.GetVendorSecurity(m_oAppObject.AppConfig));

			// build input data 
			InputData.QuoteID = dv.QuoteID;
			InputData.PricingPreferences = m_oQuote.GetPricingPreferences();
			InputData.PricingPreferences.MarkupTypeFromDealerPoint = m_oQuote.MarkupType;

			var usePuppyDealer = false;

			// wait forever!
			var bWaitForAction = true;

			var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
			oInputParams.QuoteInputData = new QuoteInputData(ParadigmPlus.RunFunctionAction.NewQuote);
			oInputParams.QuoteInputData.QuoteID = dv.QuoteID;

			DealerVendorRemoteDataAccessOutputParameter oOutput;
			usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.NewQuote, oInputParams, out oOutput, out bWaitForAction);

			// check completion 
			if (bWaitForAction)
			{
				if (usePuppyDealer)
				{
					// Both a null and an empty payload count as failure. The vendor quote added by
					// the caller is removed so no entry is left without a vendor quotation.
					if (oOutput.SerializedQuoteXML != null
						&& oOutput.SerializedQuoteXML.Length > 0)
					{
                        DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(dealerVendorProcess.ID);
						// if output data then we need to merge the front and back
						var oOutputQuote = new clsQuotation();
						oOutputQuote.LoadSerialization(oOutput.SerializedQuoteXML);
						var retention = m_oAppObject.DataAccess.GetDefaultRetentionPct(m_oQuote.ClientID);
						alHelper.MergeQuoteNewVendorQuote(m_oQuote, oOutputQuote, dv, retention);

						RefreshAllQuoteData(true);

						SetFocusToOurProcess();
					}
					else
					{
						m_oQuote.DealerVendors.Remove(dv);
						SetFocusToOurProcess();
					}
				}
				else
				{
					// When usePuppyDealer is false, the vendor quote is also removed, and the
					// process's errors are shown if there are any.
					m_oQuote.DealerVendors.Remove(dv);
					SetFocusToOurProcess();
					if (dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages.Count > 0)
					{
						DisplayRemoteSystemErrorMessages displayRemoteSystemErrorMessages = new DisplayRemoteSystemErrorMessages(this.ParentForm.Icon, dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages);
						displayRemoteSystemErrorMessages.ShowDialog(this);
					}
				}
			}
		}

		/// <summary>
		/// Copies lines from another quote into this vendor's quote. It returns true when the call
		/// completes with usePuppyDealer true, including when no payload comes back. Otherwise it
		/// shows the process's errors and returns false. A vendor that is not valid or lacks a
		/// login and path gets a configuration message and false.
		/// </summary>
		public bool CopyLineAcrossQuotes(Guid originQuoteID, QuoteCopyOptions options, int vendorID)
		{
			bool actionFailed = false;
			var dealerVendorProcessList = (DealerVendorProcessList)m_oAppObject.VendorProcessList;
			var dealerVendorProcess = dealerVendorProcessList.GetVendor(vendorID);

			if (dealerVendorProcess.IsValid && dealerVendorProcess.HasLoginAndPath)
			{
                DealerVendorHelperFunctions alHelper = new DealerVendorHelperFunctions(vendorID);
				DealerVendorQuote oDealerVendorQuote = m_oQuote.DealerVendors.GetVendorQuote(vendorID);
				Guid destinationQuoteID = Guid.Empty;

				// With no vendor quote for this vendor, a temporary one is added so
				// StartNeededVendors sees the vendor, then removed again. destinationQuoteID stays
				// Guid.Empty, which later decides that a vendor quote must be added.
				if (oDealerVendorQuote == null)
				{
					oDealerVendorQuote = m_oQuote.DealerVendors.AddVendor(vendorID, System.Guid.NewGuid());
					dealerVendorProcessList.StartNeededVendors(m_oQuote, false, m_oAppObject.NetworkIsAvailable); // Need to start Vendor Process to see if vendor quote is valid
					m_oAppObject.User.SetUserSecurity(dealerVendorProcessList.GetVendorSecurity(m_oAppObject.AppConfig));
					m_oQuote.DealerVendors.Remove(oDealerVendorQuote);
				}
				else
				{
					// start the vendor process
					dealerVendorProcessList.StartNeededVendors(m_oQuote, true, m_oAppObject.NetworkIsAvailable);

					// check and set security
					m_oAppObject.User.SetUserSecurity(dealerVendorProcessList.GetVendorSecurity(m_oAppObject.AppConfig));
					destinationQuoteID = oDealerVendorQuote.QuoteID;
				}

				// setup the parameters
				var oInputParams = new DealerVendorRemoteDataAccessInputParameter();
				oInputParams.QuoteInputData = new QuoteInputData(ParadigmPlus.RunFunctionAction.EDITLINECOPYACROSSQUOTE);
				oInputParams.QuoteInputData.OriginQuoteID = originQuoteID;
				oInputParams.QuoteInputData.QuoteID = destinationQuoteID;
				oInputParams.QuoteInputData.QuoteCopyOptions = options;

				// run the remote call
				var usePuppyDealer = false;
				bool waitForAction = true;

				DealerVendorRemoteDataAccessOutputParameter oOutput;
				usePuppyDealer = dealerVendorProcessList.RunDealerVendorRemoteDataAccessFunction(m_oAppObject.AppConfig, dealerVendorProcess, ParadigmPlus.RunFunctionAction.EDITLINECOPYACROSSQUOTE, oInputParams, out oOutput, out waitForAction);

				// check completion 
				if (waitForAction)
				{
					if (usePuppyDealer)
					{
						if (oOutput.SerializedQuoteXML != null
							&& oOutput.SerializedQuoteXML.Length > 0)
						{
							// if output data then we need to merge the front and back
							clsQuotation oMergeQuote = new clsQuotation();
							oMergeQuote.LoadSerialization(oOutput.SerializedQuoteXML);

							// The new destination vendor quote takes its ID from the returned
							// quotation rather than from a fresh GUID.
							if (destinationQuoteID.Equals(Guid.Empty))
							{
								//New Destination Vendor Quote
								oDealerVendorQuote = m_oQuote.DealerVendors.AddVendor(vendorID, oMergeQuote.QuotationID);
							}

							var retention = m_oAppObject.DataAccess.GetDefaultRetentionPct(m_oQuote.ClientID);
							// The merge goes into the existing or newly added vendor quote, with
							// the client's retention percentage.
							alHelper.MergeQuoteExistingVendorQuote(m_oQuote, oMergeQuote, oDealerVendorQuote, m_oAppObject.User.UserContext, retention);
						}
					}
					else
					{
						actionFailed = true;
					}
				}
				else
				{
					actionFailed = true;
				}

				// Focus returns in every outcome, before success or errors are handled.
				SetFocusToOurProcess();

				if (!actionFailed)
				{
					// A successful copy gets a light refresh.
					RefreshAllQuoteData(false);
					return true;
				}
				else
				{
					if (dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages.Count > 0)
					{
						DisplayRemoteSystemErrorMessages displayRemoteSystemErrorMessages = new DisplayRemoteSystemErrorMessages(this.ParentForm.Icon, dealerVendorProcess.DealerVendorRemoteDataAccess.ErrorMessages);
						displayRemoteSystemErrorMessages.ShowDialog(this);
					}
				}
				return false;
			}
			else
			{
				MessageBox.Show(this, CenterpointUIResources.Strings.ThisVendorIsNotConfiguredCorrectlyOrHasAnErrorCheckVendorUserSettingsForMoreDetails, CenterpointUIResources.Strings.Error);
				return false;
			}
		}

		/// <summary>
		/// Sends a ChangePricingPreferences edit to every vendor quote in the grid, one remote edit
		/// per row in row order.
		/// </summary>
		public void VendorQuotePricingPreferencesChangedRequest()
		{
			foreach (DataGridViewRow dgvr in dataGridViewVendorQuotes.Rows)
			{
				var oInputData = new QuoteInputData();
				oInputData.LineEditRequest = LineEditRequestType.ChangePricingPreferences;
				EditQuote((DealerVendorQuote)dgvr.Tag, oInputData);
			}
		}

		/// <summary>
		/// Sends the same global pricing changes object to every vendor quote as a
		/// GlobalPricingChange edit.
		/// </summary>
		public void VendorGlobalChangesPricingRequest(PricingGlobalChangesParam globalChanges)
		{
			foreach (DataGridViewRow dgvr in dataGridViewVendorQuotes.Rows)
			{
				var oInputData = new QuoteInputData();
				oInputData.PricingGlobalChanges = globalChanges;
				oInputData.LineEditRequest = LineEditRequestType.GlobalPricingChange;
				EditQuote((DealerVendorQuote)dgvr.Tag, oInputData);
			}
		}

		/// <summary>
		/// Pushes a changed header field to each vendor quote, along with the list of its line
		/// masters that the change affects.
		/// </summary>
		public void QuoteHeaderFieldChanged(QuoteHeaderFieldTypes fieldType, string serializedData) 
		{
			foreach (DataGridViewRow row in dataGridViewVendorQuotes.Rows) 
			{
				var oInputData = new QuoteInputData();
				oInputData.ModifiedQuoteHeaderField = new ModifiedQuoteHeaderField();
				// Each row deserializes its own ModifiedQuoteHeaderField from serializedData, so
				// rows never share one object.
				oInputData.ModifiedQuoteHeaderField.LoadSerialization(serializedData);
				oInputData.ModifiedQuoteHeaderFieldType = fieldType;
				oInputData.LineEditRequest = LineEditRequestType.QuoteHeaderFieldChange;
				DealerVendorQuote oDv = (DealerVendorQuote)row.Tag;
				List<Guid> affectedLIMs = new List<Guid>();
				foreach (clsLineItemMaster oLIM in m_oQuote.GetVendorLinesForQuote(oDv)) 
				{
					// An Instructions change skips independently priced line masters, while any
					// other field type affects all of them. For example, with three line masters
					// of which one is independently priced, Instructions lists two and any other
					// field lists three.
					if (oInputData.ModifiedQuoteHeaderFieldType != QuoteHeaderFieldTypes.Instructions
						|| oLIM.VendorIndependentPricing == false) 
					{
						affectedLIMs.Add(oLIM.LineItemMasterID);
					}
				}
				// A vendor quote with no affected line masters gets no edit call.
				if (affectedLIMs.Count > 0) {
					oInputData.ModifiedQuoteHeaderField.AffectedLIMs = affectedLIMs;
					EditQuote(oDv, oInputData);
				}
			}
		}

		/// <summary>
		/// Copies each remote error into a message tagged with the vendor name and quotation. An
		/// empty error list gives an empty result.
		/// </summary>
		private DealerVendorMessageList CreateDealerVendorMessages(RemoteErrorMessageList alErrorList, string VendorName, clsQuotation quote)
		{
			var dealerVendorMessageList = new DealerVendorMessageList();
			foreach (RemoteErrorMessage Item in alErrorList)
			{
				DealerVendorMessage temp = new DealerVendorMessage();
				temp.Message = Item.Message;
				temp.DealerVendorName = VendorName;
				temp.Quote = quote;
				dealerVendorMessageList.Add(temp);
			}
			return dealerVendorMessageList;
		}

		private DealerVendorMessage CreateDealerVendorMessage(string Message, string VendorName, clsQuotation quote)
		{
			return new DealerVendorMessage() { Message = Message, DealerVendorName = VendorName, Quote = quote };
		}

		/// <summary>
		/// Overload for raw remote error lists. It shows nothing when the list is empty.
		/// </summary>
		private void DisplayRemoteSystemErrorMessages(RemoteErrorMessageList alErrorList)
		{
			if (alErrorList.Count > 0)
			{
				DisplayRemoteSystemErrorMessages displayRemoteSystemErrorMessages = new DisplayRemoteSystemErrorMessages(this.ParentForm.Icon, alErrorList);
				displayRemoteSystemErrorMessages.ShowDialog(this);
			}
		}

		private void DisplayRemoteSystemErrorMessages(DealerVendorMessageList alErrorList)
		{
			if (alErrorList.Count > 0)
			{
				DisplayRemoteSystemErrorMessages displayRemoteSystemErrorMessages = new DisplayRemoteSystemErrorMessages(this.ParentForm.Icon, alErrorList);
				displayRemoteSystemErrorMessages.ShowDialog(this);
			}
		}

		/// <summary>
		/// Gate for status actions. The requested status selects which current vendor quote
		/// statuses allow the action, and any requested status without its own case returns false.
		/// </summary>
		private bool CanQuoteActionBePerformed(clsQuotation Quote, QuoteStatus status)
		{
			switch (status)
			{
				// For example, a quote that is already Certified may be certified again or
				// ordered, but not booked or engineered.
				case QuoteStatus.Certified:
					switch (Quote.Status)
					{
						case QuoteStatus.PendingApproval:
						case QuoteStatus.Certified:
							return true;

						default:
							return false;
					}
				case QuoteStatus.Booked:
					switch (Quote.Status)
					{
						case QuoteStatus.PendingApproval:
						case QuoteStatus.Contracted:
						case QuoteStatus.Booked:
							return true;

						default:
							return false;
					}

				case QuoteStatus.Engineered:
					switch (Quote.Status)
					{
						case QuoteStatus.PendingApproval:
						case QuoteStatus.Ordered:
						case QuoteStatus.Contracted:
						case QuoteStatus.Booked:
							return true;

						default:
							return false;
					}

				case QuoteStatus.Ordered:
					switch (Quote.Status)
					{
						case QuoteStatus.PendingApproval:
						case QuoteStatus.Certified:
						case QuoteStatus.Ordered:
						case QuoteStatus.Booked:
							return true;

						default:
							return false;
					}

				default:
					return false;
			}
		}

		/// <summary>
		/// Shows the vendor quote's error with the vendor name and asks whether to open the quote.
		/// Yes runs the toolbar edit path, including the pricing-reset choice.
		/// </summary>
		private void DisplayVendorQuoteError(DealerVendorQuote dvq, string errorMessage, string VendorName) 
		{
			StringBuilder sb = new StringBuilder();
			sb.AppendLine(string.Format(CenterpointUIResources.Strings.VendorQuoteErrorMessage, VendorName));
			sb.AppendLine(errorMessage);
			sb.AppendLine();
			sb.AppendLine(CenterpointUIResources.Strings.OpenVendorQuoteMessage);

			if (ZALDETIABox.Show(sb.ToString(), CenterpointUIResources.Strings.VendorQuoteError, MessageBoxButtons.YesNo) == DialogResult.Yes)
			{
				EditQuote(dvq);
			}
		}

		/// <summary>
		/// Notifies the host in a fixed order: setup charges, then the quote refresh without a
		/// header refresh, then dirty marking with heavyEdit. Each step is skipped when nothing is
		/// subscribed.
		/// </summary>
		private void RefreshAllQuoteData(bool heavyEdit)
		{
			// refresh the quote physically
            if (RefreshSetupCharges != null)
            {
                RefreshSetupCharges();
            }
            if (RefreshQuote != null)
			{
				RefreshQuote(false);
			}

			// mark the quote as dirty since the data has changed
			if (QuoteSetDirty != null)
			{
				QuoteSetDirty(heavyEdit);
			}
		}

		#endregion

		#region Event Handlers

		/// <summary>
		/// Routes a toolbar click. Status actions run once per selected row, and each row can open
		/// its own dialogs. Edit runs only with exactly one row selected. Add ignores the
		/// selection.
		/// </summary>
		private void toolStrip1_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
		{
			if (e.ClickedItem.Equals(toolStripButtonCertifyQuote))
			{
				foreach (DataGridViewRow dvr in dataGridViewVendorQuotes.SelectedRows)
				{
					CertifyQuote(dvr);
				}
			}
			else if (e.ClickedItem.Equals(toolStripButtonEngineering))
			{
				foreach (DataGridViewRow dvr in dataGridViewVendorQuotes.SelectedRows)
				{
					EngineerQuote(dvr);
				}
			}
			else if (e.ClickedItem.Equals(toolStripButtonLeadTime))
			{
				foreach (DataGridViewRow dvr in dataGridViewVendorQuotes.SelectedRows)
				{
					LeadTimeQuote(dvr);
				}
			}
			else if (e.ClickedItem.Equals(toolStripButtonOrder))
			{
				foreach (DataGridViewRow dvr in dataGridViewVendorQuotes.SelectedRows)
				{
					OrderQuote(dvr);
				}
			}
			else if (e.ClickedItem.Equals(toolStripButtonContract))
			{
				foreach (DataGridViewRow dvr in dataGridViewVendorQuotes.SelectedRows)
				{
					ContractQuote(dvr);
				}
			}
			else if (e.ClickedItem.Equals(toolStripButtonBook))
			{
				foreach (DataGridViewRow dvr in dataGridViewVendorQuotes.SelectedRows)
				{
					BookQuote(dvr);
				}
			}
			else if (e.ClickedItem.Equals(toolStripButtonAddQuote))
			{
				AddQuote();
			}
			else if (e.ClickedItem.Equals(toolStripButtonEditQuote))
			{
				if (dataGridViewVendorQuotes.SelectedRows.Count == 1)
				{
					foreach (DataGridViewRow dvr in dataGridViewVendorQuotes.SelectedRows)
					{
						DealerVendorQuote oQuote = (DealerVendorQuote)dvr.Tag;
						EditQuote(oQuote);
					}
				}
			}
			else if (e.ClickedItem.Equals(toolStripButtonDownloadQuote))
			{
				foreach (DataGridViewRow dvr in dataGridViewVendorQuotes.SelectedRows)
				{
					DownloadQuote(dvr);
				}
			}
			else if (e.ClickedItem.Equals(toolStripButtonViewError))
			{
				foreach (DataGridViewRow dvr in dataGridViewVendorQuotes.SelectedRows)
				{
					DealerVendorQuote vendorQuote = (DealerVendorQuote)dvr.Tag;
					// The vendor name is read back from the grid cell that LoadVendorQuotes
					// filled.
					DisplayVendorQuoteError(vendorQuote, vendorQuote.ErrorMessage, dvr.Cells["ColumnName"].Value.ToString());
				}
			}
		}

		#endregion Event Handlers

		#region Component Designer generated code

		/// <summary>
		/// Designer layout. It builds the toolbar and the read-only, full-row-select grid, and
		/// wires ItemClicked, RowEnter and RowLeave, which Dispose detaches.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteDealerVendorDisplay));
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
			this.panelToolbar = new System.Windows.Forms.Panel();
			this.toolStrip1 = new System.Windows.Forms.ToolStrip();
			this.toolStripButtonAddQuote = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonEditQuote = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonLeadTime = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonEngineering = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonContract = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonBook = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonCertifyQuote = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonOrder = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonDownloadQuote = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonViewError = new System.Windows.Forms.ToolStripButton();
			this.panelMain = new System.Windows.Forms.Panel();
			this.dataGridViewVendorQuotes = new System.Windows.Forms.DataGridView();
			this.ColumnImage = new System.Windows.Forms.DataGridViewImageColumn();
			this.ColumnName = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnQuoteNumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnProjectName = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnQuoteName = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnStatus = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnLineItems = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.ColumnPONumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.dataGridViewTextBoxColumn7 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.panelToolbar.SuspendLayout();
			this.toolStrip1.SuspendLayout();
			this.panelMain.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewVendorQuotes)).BeginInit();
			this.SuspendLayout();
			// 
			// panelToolbar
			// 
			this.panelToolbar.Controls.Add(this.toolStrip1);
			resources.ApplyResources(this.panelToolbar, "panelToolbar");
			this.panelToolbar.Name = "panelToolbar";
			// 
			// toolStrip1
			// 
			resources.ApplyResources(this.toolStrip1, "toolStrip1");
			this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
			this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
				this.toolStripButtonAddQuote,
				this.toolStripButtonEditQuote,
				this.toolStripButtonLeadTime,
				this.toolStripButtonEngineering,
				this.toolStripButtonContract,
				this.toolStripButtonBook,
				this.toolStripButtonCertifyQuote,
				this.toolStripButtonOrder,
				this.toolStripButtonDownloadQuote,
				this.toolStripButtonViewError});
			this.toolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
			this.toolStrip1.Name = "toolStrip1";
			this.toolStrip1.ItemClicked += new System.Windows.Forms.ToolStripItemClickedEventHandler(this.toolStrip1_ItemClicked);
			// 
			// toolStripButtonAddQuote
			// 
			resources.ApplyResources(this.toolStripButtonAddQuote, "toolStripButtonAddQuote");
			this.toolStripButtonAddQuote.Name = "toolStripButtonAddQuote";
			// 
			// toolStripButtonEditQuote
			// 
			resources.ApplyResources(this.toolStripButtonEditQuote, "toolStripButtonEditQuote");
			this.toolStripButtonEditQuote.Name = "toolStripButtonEditQuote";
			// 
			// toolStripButtonLeadTime
			// 
			resources.ApplyResources(this.toolStripButtonLeadTime, "toolStripButtonLeadTime");
			this.toolStripButtonLeadTime.Name = "toolStripButtonLeadTime";
			// 
			// toolStripButtonEngineering
			// 
			resources.ApplyResources(this.toolStripButtonEngineering, "toolStripButtonEngineering");
			this.toolStripButtonEngineering.Name = "toolStripButtonEngineering";
			// 
			// toolStripButtonContract
			// 
			resources.ApplyResources(this.toolStripButtonContract, "toolStripButtonContract");
			this.toolStripButtonContract.Name = "toolStripButtonContract";
			// 
			// toolStripButtonBook
			// 
			resources.ApplyResources(this.toolStripButtonBook, "toolStripButtonBook");
			this.toolStripButtonBook.Name = "toolStripButtonBook";
			// 
			// toolStripButtonCertifyQuote
			// 
			resources.ApplyResources(this.toolStripButtonCertifyQuote, "toolStripButtonCertifyQuote");
			this.toolStripButtonCertifyQuote.Name = "toolStripButtonCertifyQuote";
			// 
			// toolStripButtonOrder
			// 
			resources.ApplyResources(this.toolStripButtonOrder, "toolStripButtonOrder");
			this.toolStripButtonOrder.Name = "toolStripButtonOrder";
			// 
			// toolStripButtonDownloadQuote
			// 
			resources.ApplyResources(this.toolStripButtonDownloadQuote, "toolStripButtonDownloadQuote");
			this.toolStripButtonDownloadQuote.Name = "toolStripButtonDownloadQuote";
			// 
			// toolStripButtonViewError
			// 
			this.toolStripButtonViewError.Image = global::ZALDETIA.CenterpointUI.Properties.Resources.XPWarning;
			resources.ApplyResources(this.toolStripButtonViewError, "toolStripButtonViewError");
			this.toolStripButtonViewError.Name = "toolStripButtonViewError";
			// 
			// panelMain
			// 
			this.panelMain.Controls.Add(this.dataGridViewVendorQuotes);
			resources.ApplyResources(this.panelMain, "panelMain");
			this.panelMain.Name = "panelMain";
			// 
			// dataGridViewVendorQuotes
			// 
			this.dataGridViewVendorQuotes.AllowUserToAddRows = false;
			this.dataGridViewVendorQuotes.AllowUserToDeleteRows = false;
			dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridViewVendorQuotes.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
			this.dataGridViewVendorQuotes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridViewVendorQuotes.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
				this.ColumnImage,
				this.ColumnName,
				this.ColumnQuoteNumber,
				this.ColumnProjectName,
				this.ColumnQuoteName,
				this.ColumnStatus,
				this.ColumnLineItems,
				this.ColumnPONumber});
			dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window;
			dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText;
			dataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
			this.dataGridViewVendorQuotes.DefaultCellStyle = dataGridViewCellStyle2;
			resources.ApplyResources(this.dataGridViewVendorQuotes, "dataGridViewVendorQuotes");
			this.dataGridViewVendorQuotes.Name = "dataGridViewVendorQuotes";
			this.dataGridViewVendorQuotes.ReadOnly = true;
			dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
			dataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control;
			dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			dataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText;
			dataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight;
			dataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText;
			dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
			this.dataGridViewVendorQuotes.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
			this.dataGridViewVendorQuotes.RowHeadersVisible = false;
			this.dataGridViewVendorQuotes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			this.dataGridViewVendorQuotes.RowEnter += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewVendorQuotes_RowEnter);
			this.dataGridViewVendorQuotes.RowLeave += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewVendorQuotes_RowLeave);
			// 
			// ColumnImage
			// 
			resources.ApplyResources(this.ColumnImage, "ColumnImage");
			this.ColumnImage.Name = "ColumnImage";
			this.ColumnImage.ReadOnly = true;
			// 
			// ColumnName
			// 
			resources.ApplyResources(this.ColumnName, "ColumnName");
			this.ColumnName.Name = "ColumnName";
			this.ColumnName.ReadOnly = true;
			// 
			// ColumnQuoteNumber
			// 
			resources.ApplyResources(this.ColumnQuoteNumber, "ColumnQuoteNumber");
			this.ColumnQuoteNumber.Name = "ColumnQuoteNumber";
			this.ColumnQuoteNumber.ReadOnly = true;
			// 
			// ColumnProjectName
			// 
			resources.ApplyResources(this.ColumnProjectName, "ColumnProjectName");
			this.ColumnProjectName.Name = "ColumnProjectName";
			this.ColumnProjectName.ReadOnly = true;
			// 
			// ColumnQuoteName
			// 
			resources.ApplyResources(this.ColumnQuoteName, "ColumnQuoteName");
			this.ColumnQuoteName.Name = "ColumnQuoteName";
			this.ColumnQuoteName.ReadOnly = true;
			// 
			// ColumnStatus
			// 
			resources.ApplyResources(this.ColumnStatus, "ColumnStatus");
			this.ColumnStatus.Name = "ColumnStatus";
			this.ColumnStatus.ReadOnly = true;
			// 
			// ColumnLineItems
			// 
			resources.ApplyResources(this.ColumnLineItems, "ColumnLineItems");
			this.ColumnLineItems.Name = "ColumnLineItems";
			this.ColumnLineItems.ReadOnly = true;
			// 
			// ColumnPONumber
			// 
			resources.ApplyResources(this.ColumnPONumber, "ColumnPONumber");
			this.ColumnPONumber.Name = "ColumnPONumber";
			this.ColumnPONumber.ReadOnly = true;
			// 
			// dataGridViewTextBoxColumn1
			// 
			resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
			this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
			this.dataGridViewTextBoxColumn1.ReadOnly = true;
			// 
			// dataGridViewTextBoxColumn2
			// 
			resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
			this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
			this.dataGridViewTextBoxColumn2.ReadOnly = true;
			// 
			// dataGridViewTextBoxColumn3
			// 
			resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
			this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
			this.dataGridViewTextBoxColumn3.ReadOnly = true;
			// 
			// dataGridViewTextBoxColumn4
			// 
			resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
			this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
			// 
			// dataGridViewTextBoxColumn5
			// 
			resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
			this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
			// 
			// dataGridViewTextBoxColumn6
			// 
			resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
			this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
			// 
			// dataGridViewTextBoxColumn7
			// 
			resources.ApplyResources(this.dataGridViewTextBoxColumn7, "dataGridViewTextBoxColumn7");
			this.dataGridViewTextBoxColumn7.Name = "dataGridViewTextBoxColumn7";
			// 
			// QuoteDealerVendorDisplay
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.panelMain);
			this.Controls.Add(this.panelToolbar);
			this.Name = "QuoteDealerVendorDisplay";
			this.panelToolbar.ResumeLayout(false);
			this.panelToolbar.PerformLayout();
			this.toolStrip1.ResumeLayout(false);
			this.toolStrip1.PerformLayout();
			this.panelMain.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewVendorQuotes)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion
	}
}
