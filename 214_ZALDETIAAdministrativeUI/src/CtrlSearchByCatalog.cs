/*
 * A user control for picking a catalog (brand) and one of its publish versions, showing that
 * version's dates, listing the linked clients in a grid of up to three columns, and exporting the
 * list to CSV. Initialize must run first: it stores the remote data access and fills the catalog
 * box. Choosing a catalog refills the version box. Choosing a version fetches publish info and
 * stores the brand and package version in fields that the search then reads. The search stores the
 * sorted client list, which resizing and export reuse. Selection handlers are detached while their
 * lists are refilled, so the refill does not trigger selection logic.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.AdministrativeUI
{
    public partial class CtrlSearchByCatalog : UserControl
    {
        /// <summary>
        /// Null until Initialize runs; the catalog-loading and catalog-selection paths return early
        /// while it is null.
        /// </summary>
        private ARemoteDataAccessSQL m_RDASQL;
        private int m_SelectedBrandID;
        private int m_SelectedPublishVersion;
        /// <summary>
        /// Set by version selection and used by the client query; -1 when the remote call reports
        /// no publish info for the chosen brand and version.
        /// </summary>
        private int m_SelectedPKVersion;
        /// <summary>
        /// Starts as the resource string and is replaced only by a non-empty configured name; it is
        /// used in the count label and the CSV.
        /// </summary>
        private string m_ClientStringPlural = AdministrativeUIresources.Strings.Clients;
        /// <summary>
        /// Null after every ResetSelections and set only by a search, so resize and export work on
        /// the last searched list.
        /// </summary>
        private List<Clients> m_SelectedClients;
        
        public CtrlSearchByCatalog()
        {
            InitializeComponent();
        }
        
        /// <summary>
        /// Rejects null arguments before changing any state; it clears the grid and labels before
        /// loading catalogs, so it can also be called again to reload.
        /// </summary>
        public void Initialize(ARemoteDataAccessSQL remoteDataAccess, clsApplicationConfiguration config)
        {
            if (remoteDataAccess == null)
            {
                throw new ArgumentNullException("remoteDataAccess");
            }
            if (config == null)
            {
                throw new ArgumentNullException("config");
            }
            
            m_RDASQL = remoteDataAccess;
            if (!string.IsNullOrEmpty(config.SystemNameClientPlural))
                m_ClientStringPlural = config.SystemNameClientPlural;
            
            ResetSelections();
            LoadCatalogData();
        }

        private void LoadCatalogData()
        {
            if (m_RDASQL == null)
                return;
            
            // Sorting is skipped for a null or empty list; a null list becomes a null data source,
            // which leaves the box empty.
            CPBrandList brands = m_RDASQL.GetAllBrands(true);
            if (brands != null && brands.Any())
                brands.SortByDisplayName();

            // Binding a data source selects the first item, so the handler is detached to keep
            // that and the reset to -1 from loading versions; the control starts with no catalog
            // chosen.
            cbCatalog.SelectedIndexChanged -= cbCatalog_SelectedIndexChanged;
            cbCatalog.DataSource = brands;
            cbCatalog.SelectedIndex = -1;
            cbCatalog.SelectedIndexChanged += cbCatalog_SelectedIndexChanged;
        }
        
        private void cbCatalog_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_RDASQL == null)
                return;

            // Clearing the text raises cbVersion_TextChanged, which also resets the grid; the
            // versions of the previous catalog are dropped before any early return.
            cbVersion.Items.Clear();
            cbVersion.Text = string.Empty;
            ResetSelections();

            CPBrand currentCatalog = cbCatalog.SelectedValue as CPBrand;
            if (currentCatalog == null)
                return;

            int currentCatalogId = currentCatalog.BrandID;
           
            // get the publish version for this catalog
            List<int> publishVersions = m_RDASQL.GetPublishVersionsForBrand(currentCatalogId);
            // Both version handlers are detached while items are added, so filling the list and
            // setting the index to -1 neither fetch publish info nor clear state.
            cbVersion.SelectedIndexChanged -= cbVersion_SelectedIndexChanged;
            cbVersion.KeyDown -= cbVersion_KeyDown;
            publishVersions.ForEach(data =>{cbVersion.Items.Add(data); return; });
            cbVersion.SelectedIndex = -1;
            cbVersion.SelectedIndexChanged += cbVersion_SelectedIndexChanged;
            cbVersion.KeyDown += cbVersion_KeyDown;
        }
        
        /// <summary>
        /// True only when the trimmed catalog text equals a brand's display name and the trimmed
        /// version text equals a version's decimal form, e.g. " 12 " matches version 12; an empty
        /// item list gives false.
        /// </summary>
        private bool EnableSearchButton()
        {
            return cbCatalog.Items.Cast<CPBrand>().Any(brand => brand.DisplayName.Equals(cbCatalog.Text.Trim())) && cbVersion.Items.Cast<int>().Any(id => id.ToString().Equals(cbVersion.Text.Trim()));
        }
 
        private bool EnableExportButton()
        {
            // Reads the grid and not the stored list, so it is false right after ResetSelections
            // clears the rows.
            return dgvClients.RowCount > 0;
        }
        
        /// <summary>
        /// Every selection or text change comes through here, so any edit discards the shown
        /// clients and dates, and the export button stays disabled until a new search.
        /// </summary>
        private void ResetSelections()
        {
            lblNumberOfClients.Visible = false;
            lblDateDownloaded.Text = string.Empty;
            lblDatePublished.Text = string.Empty;
            dgvClients.Rows.Clear();
            dgvClients.Columns.Clear();
            m_SelectedClients = null;
            btnSearch.Enabled = EnableSearchButton();
            btnExport.Enabled = EnableExportButton();
        }

        private void cbVersion_SelectedIndexChanged(object sender, EventArgs e)
        {
            ResetSelections();

            if (cbVersion.SelectedItem == null)
                return;

            CPBrand currentCatalog = cbCatalog.SelectedValue as CPBrand;
            if (currentCatalog == null)
                return;
 
            // The brand ID is stored before the negative-value check, so an early return can still
            // leave it updated.
            m_SelectedBrandID = currentCatalog.BrandID;
            m_SelectedPublishVersion = (int)cbVersion.SelectedItem;
            
            if (m_SelectedBrandID < 0 || m_SelectedPublishVersion < 0)
                return;
            
            // The search button is disabled during the remote call; the finally block sets it back
            // to enabled whatever EnableSearchButton returned in ResetSelections.
            btnSearch.Enabled = false;
            Cursor.Current = Cursors.WaitCursor;
            try
            {
                DateTime datePublished;
                DateTime dateDownloaded;
                int pkVersion;
                bool bDatesAvailable;
                
                // go get the publish dates for this version.
                bDatesAvailable = m_RDASQL.GetPublishInfoForBrandAndVersion(m_SelectedBrandID, m_SelectedPublishVersion, out datePublished, out dateDownloaded, out pkVersion);
                
                if (bDatesAvailable)
                {
                    // When no publish info is returned, the date labels keep the empty text set by
                    // ResetSelections.
                    m_SelectedPKVersion = pkVersion;
                    
                    // set the dates
                    // The call's third out parameter is the download date and its fourth the
                    // publish date, so datePublished holds the download date here.
                    if (datePublished == DateTime.MinValue)
                    {
                        // DateTime.MinValue is treated as "no date" and shown as the resource's
                        // not-available text.
                        lblDateDownloaded.Text = AdministrativeUIresources.Strings.DateNotAvailable;
                    }
                    else
                    {
                        lblDateDownloaded.Text = string.Format("{0} {1}", datePublished.ToShortDateString(), datePublished.ToShortTimeString(), CultureInfo.CurrentCulture);
                    }

                    if (dateDownloaded == DateTime.MinValue)
                    {
                        lblDatePublished.Text = AdministrativeUIresources.Strings.DateNotAvailable;
                    }
                    else
                    {
                        lblDatePublished.Text = string.Format("{0} {1}", dateDownloaded.ToShortDateString(), dateDownloaded.ToShortTimeString(), CultureInfo.CurrentCulture);
                    }
                    
                }
                else
                {
                    m_SelectedPKVersion = -1;
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
                btnSearch.Enabled = true;
            }
        }

        /// <summary>
        /// The query uses m_SelectedPKVersion and m_SelectedBrandID, so a version must be selected
        /// first; with no publish info it runs with package version -1.
        /// </summary>
        private void LoadClientData(int brandID, int publishVersionNumber)
        {
            // get the clients with the selected project data
            m_SelectedClients = m_RDASQL.GetClientsForPKVersionAndBrand(m_SelectedPKVersion, m_SelectedBrandID);
            // Sorts in place by client name with culture-aware string comparison, so the grid and
            // the CSV list clients in the same order.
            m_SelectedClients.Sort((x, y) => x.ClientName.CompareTo(y.ClientName));
            
            // reset the display
            dgvClients.Rows.Clear();
            dgvClients.Columns.Clear();

            // add the clients to the grid
            AddClientsToGrid(m_SelectedClients);

            lblNumberOfClients.Visible = true;
            // The count label uses the lower-cased plural name, e.g. "Clients" and 3 become
            // "clients" and 3 in the resource format.
            lblNumberOfClients.Text = string.Format(AdministrativeUIresources.Strings.NumberOfClientsWithNumber, m_ClientStringPlural.ToLower(), m_SelectedClients.Count);
            // With zero clients the export button keeps its earlier state, which a selection
            // change leaves disabled.
            if (m_SelectedClients.Count > 0)
            {
                btnExport.Enabled = true;
            }
        }

        /// <summary>
        /// Expects the grid to have no columns, because it adds columns and rows by index starting
        /// at zero.
        /// </summary>
        private void AddClientsToGrid(List<Clients> clients)
        {
            // get the number of display lines
            int rowHeight = this.dgvClients.RowTemplate.Height;
            int gridHeight = this.dgvClients.Size.Height - 3;
            int gridWidth = this.dgvClients.Size.Width - 3;
            // The 3 pixels are removed before dividing; e.g. a grid 303 high with rows 22 high
            // gives 300 / 22 = 13 visible lines.
            int maxDisplayLines = gridHeight / rowHeight;

            // get how many columns to use
            int columnCount = 1;
            int lineCount;
            // Up to 13 clients use one column, 14 to 26 use two, and more than 26 use three; the
            // column count never exceeds three, so longer lists add rows.
            if (clients.Count > maxDisplayLines * 2)
            {
                columnCount = 3;
            }
            else if (clients.Count > maxDisplayLines)
            {
                columnCount = 2;
            }

            // create the columns
            lineCount = (int)Math.Ceiling((double)clients.Count / (double)columnCount);
            if (lineCount > maxDisplayLines)
            {
                // When the rows exceed the visible lines, the scrollbar width is taken out before
                // the column widths are set.
                gridWidth = gridWidth - SystemInformation.VerticalScrollBarWidth;
            }
            for (int i = 0; i < columnCount; i++)
            {
                this.dgvClients.Columns.Add(new DataGridViewTextBoxColumn());
                // Each column gets a third of the width whatever the column count, so one or two
                // columns leave the rest of the grid empty.
                this.dgvClients.Columns[i].Width = (gridWidth / 3) - 1;
            }

            // add the rows
            for (int i = 0; i < lineCount; i++)
            {
                this.dgvClients.Rows.Add();
                this.dgvClients.Rows[i].Cells[0].Value = clients[i].ClientName;
            }
            
            // add the other clients
            if (columnCount > 1)
            {
                // The bound on i + lineCount stops at the list end, so with 25 clients in 9 rows
                // the third column holds only 7 names.
                for (int i = 0; i < lineCount && i + lineCount < clients.Count; i++)
                {
                    dgvClients.Rows[i].Cells[1].Value = clients[i + lineCount].ClientName;
                }
                
                if (columnCount > 2)
                {
                    for (int i = 0; i < lineCount && i + lineCount * 2 < clients.Count; i++)
                    {
                        dgvClients.Rows[i].Cells[2].Value = clients[i + (lineCount * 2)].ClientName;
                    }
                }
            }
        }

        private void btnExport_Click(object sender, EventArgs e)
        {
            // first get the comments for this file
            FormCommentsDialog dlg = new FormCommentsDialog();
            dlg.Text = AdministrativeUIresources.Strings.ExportComments;
            dlg.StartPosition = FormStartPosition.CenterParent;
            dlg.Icon = ParentForm.Icon;
            // Cancelling either the comments dialog or the file dialog writes nothing.
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                string comments = dlg.Comments;
                
                SaveFileDialog fileSaveDialog = new SaveFileDialog();
                fileSaveDialog.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";
                fileSaveDialog.RestoreDirectory = true;

                if (fileSaveDialog.ShowDialog() == DialogResult.OK)
                {
                    // Build the array.
                    BuildCSV(cbCatalog.SelectedItem.ToString(), m_SelectedPublishVersion, lblDatePublished.Text, comments, m_SelectedClients.Count, m_SelectedClients, fileSaveDialog.FileName);
                }
            }
        }

        /// <summary>
        /// Writes header rows of label and value, then one row per client, with the first client's
        /// row also holding the plural label.
        /// </summary>
        private void BuildCSV(string catalogName, int publishVersion, string publishDateString, string comments, int numberOfClients, List<Clients> clients, string savefileName)
        {
            List<string> csvStrings = new List<string>();

            // Doubling quotes keeps a quoted CSV field intact, e.g. say "hi" becomes "say ""hi""".
            comments = comments.Replace("\"", "\"\"");

            csvStrings.Add(AdministrativeUIresources.Strings.Catalog + ",\"" + catalogName + "\"");
            csvStrings.Add(AdministrativeUIresources.Strings.PublishVersion + "," + publishVersion.ToString());
            csvStrings.Add(AdministrativeUIresources.Strings.PublishDate + ",\"" + publishDateString + "\"");
            csvStrings.Add(AdministrativeUIresources.Strings.Comments + ",\"" + comments + "\"");
            // The plural name, a comma and the count go into the format as one argument, e.g.
            // "Clients,3".
            csvStrings.Add(string.Format(AdministrativeUIresources.Strings.NumberOfClients, m_ClientStringPlural + "," + numberOfClients.ToString()));

            if (clients.Count > 0)
            {
                // need this separate so we can separate the comma list across the field
                string sNextClient = clients[0].ClientName;
                sNextClient = sNextClient.Replace("\"", "\"\"");
                csvStrings.Add(m_ClientStringPlural + ",\"" + sNextClient + "\"");
                
                // get the rest of them
                IEnumerator<Clients> enumerator = clients.GetEnumerator();
                // This first MoveNext skips the client already written above, so each client
                // appears once.
                enumerator.MoveNext();
                
                while (enumerator.MoveNext())
                {
                    sNextClient = enumerator.Current.ClientName;
                    sNextClient = sNextClient.Replace("\"", "\"\"");
                    csvStrings.Add("," + "\"" + sNextClient + "\"");
                }
            }

            try
            {
                // Write the file.
                File.WriteAllLines(savefileName, csvStrings.ToArray());
            }
            catch (Exception ex)
            {
                MessageBox.Show(AdministrativeUIresources.Strings.ErrorSavingFile + Environment.NewLine + Environment.NewLine + ex.ToString(), AdministrativeUIresources.Strings.CatalogManagementTool);
            }
        }
        
        /// <summary>
        /// Rebuilds the grid from the stored list, so the column count and widths fit the new size.
        /// The data source is not queried again. Nothing is drawn until a search is run for the
        /// current selection, while the list is null.
        /// </summary>
        private void dgvClients_Resize(object sender, EventArgs e)
        {
            if (cbCatalog.SelectedValue == null || cbVersion.SelectedItem == null)
                return;
            
            int brandId = ((CPBrand)cbCatalog.SelectedValue).BrandID;
            int publishVersionNumber = (int)cbVersion.SelectedItem;
            
            // Rows and columns are cleared first because AddClientsToGrid adds to whatever columns
            // exist.
            dgvClients.Rows.Clear();
            dgvClients.Columns.Clear();
            if (m_SelectedClients != null && m_SelectedClients.Count > 0)
            {
                AddClientsToGrid(m_SelectedClients);
            }
        }

        /// <summary>
        /// The search runs only when both boxes hold a selection; the button and cursor are
        /// restored in finally even if loading throws.
        /// </summary>
        private void btnSearch_Click(object sender, EventArgs e)
        {
            try
            {
                if (cbCatalog.SelectedValue == null || cbVersion.SelectedItem == null)
                    return;

                btnSearch.Enabled = false;
                Cursor.Current = Cursors.WaitCursor;
                
                int brandId = ((CPBrand)cbCatalog.SelectedValue).BrandID;
                int publishVersionNumber = (int)cbVersion.SelectedItem;

                LoadClientData(brandId, publishVersionNumber);
            }
            finally
            {
                btnSearch.Enabled = true;
                Cursor.Current = Cursors.Default;
            }
        }

        private void cbCatalog_KeyDown(object sender, KeyEventArgs e)
        {
            // Any key closes the open drop-down list, so typing goes to the text box.
            cbCatalog.DroppedDown = false;
        }

        private void cbVersion_KeyDown(object sender, KeyEventArgs e)
        {
            cbVersion.DroppedDown = false;
        }
        
        private void cbVersion_TextChanged(object sender, EventArgs e)
        {
            // Any edit of the version text, including one made by selecting an item, clears the
            // shown results first.
            ResetSelections();
            
            // empty text means no selected index
            if (cbVersion.Text.Trim().Length == 0)
            {
                cbVersion.SelectedIndex = -1;
            }

            // find a match
            for (int i = 0; i < cbVersion.Items.Count; i++)
            {
                // The match is exact and untrimmed, while EnableSearchButton trims, so "12 "
                // enables nothing here and selects no item.
                if (cbVersion.Items[i].ToString() == cbVersion.Text)
                {
                    if (cbVersion.SelectedIndex != i)
                    {
                        cbVersion.SelectedIndex = i;
                    }
                    
                    break;
                }
            }
        }

        private void cbCatalog_TextChanged(object sender, EventArgs e)
        {
            // TFS Bug #30522
            // Automatically update the version dropdown with the selected Catalog's version.

            // find a match
            for (int i = 0; i < cbCatalog.Items.Count; i++)
            {
                // Typed text equal to a display name selects that catalog, which raises the
                // selection handler if the index changes.
                if (((CPBrand)cbCatalog.Items[i]).DisplayName == cbCatalog.Text)
                {
                    if (cbCatalog.SelectedIndex != i)
                    {
                        cbCatalog.SelectedIndex = i;
                    }

                    break;
                }
            }
            // The handler is called on every text change as well, so the version list is refilled
            // even without a match, and twice when the index just changed.
            cbCatalog_SelectedIndexChanged(this, null);
        }
    }
}
