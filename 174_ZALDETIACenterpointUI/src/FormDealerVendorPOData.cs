/*
 * Shows each distinct dealer vendor on one quotation's line items with the purchase order number
 * the remote data service reports, and lets the user ask that service to generate missing POs.
 * PopulateGrid drives the work. GeneratePOList reduces the line items' vendors to a unique list
 * and zeroes their entries in POs, and GetDealerVendorPOData fills in PO numbers through the SQL
 * or the web remote access, depending on the user. The results are then written back into POs and
 * the grid. For WorkTalk-type vendors, a fetched PO number that differs from the one stored on the
 * quote is recorded in WTSPOs, which callers read through FENMEROVendorListWithPOChange.
 * m_alDVPOList keeps the last fetched list so that a later Generate click can tell which vendors
 * were already listed.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CenterpointUI
{
	public class FormDealerVendorPOData : Form
	{
		private HelpProvider hpHelpProvider;

		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

		private clsApplicationObject m_oAppObject = null;
		/// <summary>
		/// Vendor ID to PO number; GeneratePOList sets an entry to 0 before each fetch, and
		/// PopulateGrid then overwrites it with the fetched number.
		/// </summary>
		private Dictionary<int, int> POs = new Dictionary<int, int>();
        /// <summary>
        /// Vendor ID to the latest fetched PO number, kept only for WorkTalk vendors whose number
        /// differs from the quote's; entries are overwritten but never removed here, so they
        /// accumulate across refreshes.
        /// </summary>
        private Dictionary<int, int> WTSPOs = new Dictionary<int, int>();
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        /// <summary>
        /// Result of the most recent non-generating fetch; VendorHasPO searches it, so it is empty
        /// until the constructor's first PopulateGrid finishes.
        /// </summary>
        private DealerVendorPOList m_alDVPOList = new DealerVendorPOList();

        private System.ComponentModel.IContainer components = null;
        private DataGridView dataGridViewPOData;
        private ToolStrip toolStrip1;
        private ToolStripButton toolStripButtonGeneratePO;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private Button btnClose;
        private Panel pnlButtons;
        private Panel pnlMain;
        private DataGridViewCheckBoxColumn dgvIsChecked;
        private DataGridViewTextBoxColumn dgvName;
        private DataGridViewTextBoxColumn dgvPONumber;

        public Dictionary<int, int> FENMEROVendorListWithPOChange { get { return WTSPOs; } }

        public FormDealerVendorPOData(clsApplicationObject AppObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote)
        {
            InitializeComponent();

			hpHelpProvider = new System.Windows.Forms.HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			m_oAppObject = AppObject;
			m_oQuote = Quote;
            try
            {
                // Prefer the already loaded icon, else load it from the file if that exists; any
                // failure is swallowed and the form keeps its default icon.
                if (m_oAppObject.AppConfig.ApplicationIconActual != null)
                    Icon = m_oAppObject.AppConfig.ApplicationIconActual;
                else if (System.IO.File.Exists(m_oAppObject.AppConfig.ApplicationIcon))
                    Icon = new System.Drawing.Icon(m_oAppObject.AppConfig.ApplicationIcon);
            }
            catch
            {
            }

            PopulateGrid(false);
        }

        /// <summary>
        /// GenPOs is false when the form opens and true from the Generate PO button.
        /// </summary>
        private void PopulateGrid(bool GenPOs)
        {
            dataGridViewPOData.Rows.Clear();
            List<DealerVendorBase> DVList = new List<DealerVendorBase>();
            List<DealerVendorBase> SkippedDVList = new List<DealerVendorBase>();
            DealerVendorPOList SkipDVPOList = new DealerVendorPOList();
            DealerVendorPOList DVPOList = new DealerVendorPOList();
            foreach (clsLineItemMaster LIM in m_oQuote.LineItemMasters)
            {
                if (LIM != null)
                {
                    DVList.Add(LIM.DealerVendor);
                    // Only vendors absent from the previous fetch are sent for generation;
                    // presence is judged by ID alone, whatever PONumber that entry holds.
                    if (!VendorHasPO(LIM.DealerVendor) && GenPOs)
                    {
                        SkippedDVList.Add(LIM.DealerVendor);
                    }
                }
            }
            // Keep an ID-only copy from before the fetch so the grid still gets rows if the fetch
            // returns an empty list.
            DVPOList = GeneratePOList(DVList);
            SkipDVPOList = DVPOList.Clone();
            if (GenPOs)
            {
                DealerVendorPOList CheckPO_POList = GeneratePOList(SkippedDVList);
                CheckPO_POList = GetDealerVendorPOData(true, m_oQuote.QuotationID, CheckPO_POList);
            }
            // The non-generating fetch runs after any generation request, so the grid and
            // m_alDVPOList show the numbers that exist afterwards.
            m_alDVPOList = DVPOList = GetDealerVendorPOData(false, m_oQuote.QuotationID, DVPOList);
            foreach (DealerVendorPO DVPO in DVPOList)
            {
                // this quote has been queried, so find a match in the POs, compare it, and
                // if mismatched, mark the item as new
                if (POs.ContainsKey(DVPO.ID))
                {
                    Boolean POChanged = false;
                    // Only WorkTalk vendors are compared: any DealerVendors entry on the quote
                    // with this vendor ID whose Quote.PONumber text differs from the fetched
                    // number, e.g. "1001" against 1002, marks it changed.
                    if (IsFENMEROVendor(DVPO.ID))
                    {
                        foreach (DealerVendorQuote DVQ in m_oQuote.DealerVendors)
                        {
                            if (DVQ.VendorID == DVPO.ID)
                                if (DVQ.Quote.PONumber != DVPO.PONumber.ToString())
                                    POChanged = true;

                        }
                    }
                    if (POChanged)
                    {
                        // Remove-then-add overwrites an existing entry, since Dictionary.Add
                        // throws on a duplicate key.
                        if (WTSPOs.ContainsKey(DVPO.ID))
                        {
                            WTSPOs.Remove(DVPO.ID);
                            WTSPOs.Add(DVPO.ID, DVPO.PONumber);
                        }
                        else
                            WTSPOs.Add(DVPO.ID, DVPO.PONumber);
                    }
                    POs.Remove(DVPO.ID);
                    POs.Add(DVPO.ID, DVPO.PONumber);
                }
                else
                    POs.Add(DVPO.ID, DVPO.PONumber);
            }

            DealerVendorPOList AllDVPOList = SkipDVPOList;
            if (DVPOList.Count > 0)
                AllDVPOList = DVPOList;
            foreach (DealerVendorPO POL in AllDVPOList)
            {
                int nRowNum = dataGridViewPOData.Rows.Add();
                DataGridViewRow row = dataGridViewPOData.Rows[nRowNum];
                // A PO number of 0 means none is assigned, and such rows are ticked.
                if (POL.PONumber == 0)
                    row.Cells[dgvIsChecked.Index].Value = 1;
                else
                    row.Cells[dgvIsChecked.Index].Value = 0;
                row.Cells[dgvName.Index].Value = m_oAppObject.DataAccess.GetDealerVendorName(POL.ID);
                row.Cells[dgvPONumber.Index].Value = POL.PONumber;
                // Tag holds the DealerVendorPO behind the row.
                row.Tag = POL;
            }
        }

        /// <summary>
        /// Linear search of m_alDVPOList by vendor ID.
        /// </summary>
        private bool VendorHasPO(DealerVendorBase DealerVendor)
        { 
            bool VendorFound = false;
            foreach (DealerVendorPO DVPO in m_alDVPOList)
            {
                if (DVPO.ID == DealerVendor.VendorID)
                {
                    VendorFound = true;
                    break;
                }
            }
            return VendorFound;
        }

        /// <summary>
        /// Manufacturer users go through RemoteDataAccessSQL, which takes only the vendor IDs and
        /// returns a new list. Others go through RemoteDataAccess, which fills DVP by ref; a return
        /// code other than Success or Warning shows an error box but still returns DVP as it
        /// stands.
        /// </summary>
        private DealerVendorPOList GetDealerVendorPOData(Boolean GenPOs, Guid QuoteID, DealerVendorPOList DVP)
        {
            if (m_oAppObject.User.Manufacturer)
            {
                List<int> DVIDs = new List<int>(DVP.Count);
                foreach (DealerVendorPO POSItem in DVP)
                {
                    DVIDs.Add(POSItem.ID);
                }
                return m_oAppObject.RemoteDataAccessSQL.GetDealerVendorPOData(GenPOs, QuoteID, DVIDs);
            }

			WeltaRia.WebCommon.ReturnCodes retCode = m_oAppObject.RemoteDataAccess.GetDealerVendorPOData(GenPOs, QuoteID, ref DVP);
			if (retCode != WeltaRia.WebCommon.ReturnCodes.Success && retCode != WeltaRia.WebCommon.ReturnCodes.Warning)
				ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointUIResources.Strings.UnableToObtainThePOData, CenterpointUIResources.Strings.PurchasingInformation);
            return DVP;
        }

        /// <summary>
        /// Builds ID-only DealerVendorPO entries, one per distinct vendor in first-seen order, and
        /// sets each vendor's POs entry to 0; e.g. vendors 5, 7, 5 give the list [5, 7] and POs {5:
        /// 0, 7: 0}.
        /// </summary>
        private DealerVendorPOList GeneratePOList(List<DealerVendorBase> DVList)
        {   
            DealerVendorPOList DVPOList = new DealerVendorPOList();
            List<int> DVUnique = new List<int>();
            foreach (DealerVendorBase DV in DVList)
            { 
                DealerVendorPO DVPO = new DealerVendorPO();
                DVPO.ID = DV.VendorID;
                if (!DVUnique.Contains(DVPO.ID))
                {
                    DVPOList.Add(DVPO);
                    DVUnique.Add(DVPO.ID);
                }
                
                if (POs.ContainsKey(DV.VendorID))
                {
                    POs.Remove(DV.VendorID);
                    POs.Add(DV.VendorID, 0);
                }
                else
                    POs.Add(DV.VendorID, 0);
            }

            return DVPOList;
        }

        /// <summary>
        /// Scans every vendor definition without stopping early; the result is true if any entry
        /// with this ID has type WorkTalk.
        /// </summary>
        private bool IsFENMEROVendor(int VendorID)
        {
            bool FENMEROVendorFound = false;
            foreach (DealerVendorDefinition DVD in m_oAppObject.VendorDefinitionList)
            {
                if (DVD.ID == VendorID)
                {
                    if (DVD.Type == ZALDETIA.CommonLibrary.DealerVendor.DealerVendorType.WorkTalk)
                        FENMEROVendorFound = true;
                }
            }
            return FENMEROVendorFound;
        }

        private void toolStripButtonGeneratePO_Click(object sender, EventArgs e)
        {
            PopulateGrid(true);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            // Setting DialogResult closes a modal form.
            DialogResult = DialogResult.Cancel;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The grid is read-only with no user-added, deleted or resized rows, and the toolbar
        /// button and Close button are wired to their click handlers.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormDealerVendorPOData));
            this.dataGridViewPOData = new System.Windows.Forms.DataGridView();
            this.dgvIsChecked = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.dgvName = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dgvPONumber = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonGeneratePO = new System.Windows.Forms.ToolStripButton();
            this.btnClose = new System.Windows.Forms.Button();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlMain = new System.Windows.Forms.Panel();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewPOData)).BeginInit();
            this.toolStrip1.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // dataGridViewPOData
            // 
            this.dataGridViewPOData.AllowUserToAddRows = false;
            this.dataGridViewPOData.AllowUserToDeleteRows = false;
            this.dataGridViewPOData.AllowUserToResizeRows = false;
            this.dataGridViewPOData.BackgroundColor = System.Drawing.SystemColors.Window;
            this.dataGridViewPOData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewPOData.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dgvIsChecked,
            this.dgvName,
            this.dgvPONumber});
            resources.ApplyResources(this.dataGridViewPOData, "dataGridViewPOData");
            this.dataGridViewPOData.Name = "dataGridViewPOData";
            this.dataGridViewPOData.ReadOnly = true;
            this.dataGridViewPOData.RowHeadersVisible = false;
            this.dataGridViewPOData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            // 
            // dgvIsChecked
            // 
            resources.ApplyResources(this.dgvIsChecked, "dgvIsChecked");
            this.dgvIsChecked.Name = "dgvIsChecked";
            this.dgvIsChecked.ReadOnly = true;
            // 
            // dgvName
            // 
            resources.ApplyResources(this.dgvName, "dgvName");
            this.dgvName.Name = "dgvName";
            this.dgvName.ReadOnly = true;
            // 
            // dgvPONumber
            // 
            this.dgvPONumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.dgvPONumber, "dgvPONumber");
            this.dgvPONumber.Name = "dgvPONumber";
            this.dgvPONumber.ReadOnly = true;
            // 
            // toolStrip1
            // 
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonGeneratePO});
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.Name = "toolStrip1";
            // 
            // toolStripButtonGeneratePO
            // 
            resources.ApplyResources(this.toolStripButtonGeneratePO, "toolStripButtonGeneratePO");
            this.toolStripButtonGeneratePO.Name = "toolStripButtonGeneratePO";
            this.toolStripButtonGeneratePO.Click += new System.EventHandler(this.toolStripButtonGeneratePO_Click);
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.btnClose);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlMain
            // 
            this.pnlMain.Controls.Add(this.dataGridViewPOData);
            resources.ApplyResources(this.pnlMain, "pnlMain");
            this.pnlMain.Name = "pnlMain";
            // 
            // dataGridViewTextBoxColumn1
            // 
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            // 
            // FormDealerVendorPOData
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlMain);
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.toolStrip1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Name = "FormDealerVendorPOData";
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewPOData)).EndInit();
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            this.pnlMain.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
