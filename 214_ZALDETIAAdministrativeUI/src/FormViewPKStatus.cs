using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.ApplicationObject;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.AdministrativeUI
{
    public partial class FormViewPKStatus : Form
    {
        private ARemoteDataAccessSQL m_RDASQL;
        /// <summary>
        /// These values index into aStatuses, so the two lists must stay in the same order.
        /// </summary>
        private const int STATUS_ACTIVEALL = 0;
        private const int STATUS_ACTIVESOME = 1;
        private const int STATUS_READYTOARCHIVE = 2;
        private const int STATUS_INACTIVE = 3;
        private const int STATUS_ARCHIVED = 4;
        private const int STATUS_PURGED = 5;
        
        private string[] aStatuses = {   AdministrativeUIresources.Strings.StatusActiveAllClients,
                                         AdministrativeUIresources.Strings.StatusActiveSomeClients,                                         
                                         AdministrativeUIresources.Strings.StatusReadyToArchive,
                                         AdministrativeUIresources.Strings.StatusInactive,
                                         AdministrativeUIresources.Strings.StatusArchived,
                                         AdministrativeUIresources.Strings.StatusPurged
                                     };

        public FormViewPKStatus()
        {
            InitializeComponent();
        }

        public FormViewPKStatus(Icon icon, string text, ComboBox.ObjectCollection pkBrandItems, int selectedIndex, clsApplicationObject appObject)
        {
            InitializeComponent();           
            Icon = icon;
            Text = text;

            //Set Client vs. Client naming
            string sClientName = "clients";
            if (!string.IsNullOrEmpty(appObject.AppConfig.SystemNameClientPlural))
            {
                sClientName = appObject.AppConfig.SystemNameClientPlural.ToLower();
            }
            // Only the two "active" entries hold a client-name placeholder. This must run before
            // any status is computed, because statuses are compared by string equality against
            // aStatuses.
            aStatuses[0] = string.Format(aStatuses[0], sClientName);
            aStatuses[1] = string.Format(aStatuses[1], sClientName);                        

            // This must be set before SelectedIndex is assigned below, because that raises
            // SelectedIndexChanged, which queries through m_RDASQL.
            m_RDASQL = appObject.RemoteDataAccessSQL;

            foreach (object item in pkBrandItems)
            {
                this.cbPKBrand.Items.Add(item);
            }
            if (selectedIndex < this.cbPKBrand.Items.Count)
            {
                this.cbPKBrand.SelectedIndex = selectedIndex;
            }
        }

        #region /*Methods*/

        public void RefreshGrid()
        {
            dgvPKStatus.Rows.Clear();
            if (cbPKBrand.SelectedItem != null && cbPKBrand.SelectedItem is CPBrand)
            {
                DataSet ds = GetPKStatusForBrand(((CPBrand)cbPKBrand.SelectedItem).BrandID);
                if (ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
                {
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        dgvPKStatus.Rows.Add();
                        DataGridViewRow newRow = dgvPKStatus.Rows[dgvPKStatus.Rows.Count - 1];
                        newRow.Cells["dgvColumnPKVersion"].Value = dr["PKVersion"];
                        newRow.Cells["dgvColumnPublishVersion"].Value = dr["PublishVersion"];
                        newRow.Cells["dgvColumnReleaseDate"].Value = Convert.ToDateTime(dr["ReleaseDate"]);
                        newRow.Cells["dgvColumnStatus"].Value = dr["Status"];
                        // Rows with no scheduled change show an empty cell instead of DBNull.
                        newRow.Cells["dgvColumnNextStatusChange"].Value = (dr["NextStatusChange"] != DBNull.Value ? dr["NextStatusChange"] : string.Empty);
                    }

                    // Columns are only re-fitted when rows were added.
                    ResizeGrid();
                }                
            }
        }

        private void ResizeGrid()
        {
            if (dgvPKStatus.Columns.Count > 0)
            {
                int preferredWidth = 0;
                //Fit the largest that could still be an issue
                int maxWidth;

                for (int i = 0; i < dgvPKStatus.Columns.Count; i++)
                {
                    preferredWidth += dgvPKStatus.Columns[i].GetPreferredWidth(DataGridViewAutoSizeColumnMode.AllCells, true);
                }

                //Account for whether there is a scroll bar, and it's width.
                if (dgvPKStatus.Controls.OfType<VScrollBar>().First().Visible)
                {
                    // Without the scroll bar width, the last column would be pushed under the
                    // visible scroll bar.
                    preferredWidth += SystemInformation.VerticalScrollBarWidth;
                }

                // Leftover width is shared equally after subtracting one pixel per column
                // boundary. For example, a width of 600 with 5 columns and a preferred total of
                // 480 gives (600 - 4 - 480) / 5 = 23 extra per column.
                maxWidth = (dgvPKStatus.Width - (dgvPKStatus.Columns.Count - 1) - preferredWidth) / dgvPKStatus.Columns.Count;
                //Don't allow columns to shrink below their preferred width
                if (maxWidth < 0)
                {
                    // A negative share is clamped, so columns never shrink below their preferred
                    // width.
                    maxWidth = 0;
                }

                for (int i = 0; i < dgvPKStatus.Columns.Count; i++)
                {
                    dgvPKStatus.Columns[i].Width = dgvPKStatus.Columns[i].GetPreferredWidth(DataGridViewAutoSizeColumnMode.AllCells, true) + maxWidth;
                }
            }
        }

        private DataSet GetPKStatusForBrand(int BrandID)
        {
            DataSet newDSPKStatus = new DataSet();
            newDSPKStatus.Tables.Add(new DataTable("PKStatus"));
            newDSPKStatus.Tables[0].Columns.Add(new DataColumn("PKVersion", typeof(int)));
            newDSPKStatus.Tables[0].Columns.Add(new DataColumn("PublishVersion", typeof(int)));
            newDSPKStatus.Tables[0].Columns.Add(new DataColumn("ReleaseDate", typeof(DateTime)));
            newDSPKStatus.Tables[0].Columns.Add(new DataColumn("Status", typeof(string)));
            newDSPKStatus.Tables[0].Columns.Add(new DataColumn("NextStatusChange", typeof(string)));

            //Will be left null if the feature is disabled.
            List<VersionFilterRuleForAdmin> Rules = null;

            //Calulation date limit used to determine if a filter is an all clients filter.
            DateTime dtSmallDateTimeMax = new DateTime(2079, 6, 6);
            List<KeyValuePair<int, string>> StatusesToEvaluate = new List<KeyValuePair<int, string>>();

            DataSet dsPKInfo = m_RDASQL.GetPKArchiveInfoForBrand(BrandID);

            // When there are no catalogs, the table is returned with its columns but no rows, and
            // the rules are never loaded.
            if (dsPKInfo.Tables.Count == 0 || dsPKInfo.Tables[0].Rows.Count == 0)
            {
                //Just return the empty DataSet, no need to waste time processing the rules if there are no catalogs to evaluate.
                return newDSPKStatus;
            }

            if (m_RDASQL.CatalogVersionFilteringRulesEnabled)
            {
                Rules = m_RDASQL.LoadBrandVersionFilterRulesForBrand(BrandID, VersionType.Catalog);
            }

            bool bActiveAllClientsFound = false;

            foreach (DataRow dr in dsPKInfo.Tables[0].Rows)
            {
                DataRow ndr = newDSPKStatus.Tables[0].NewRow();

                int BrandPKVersion = Convert.ToInt32(dr["BrandPKVersion"]);
                ndr["PKVersion"] = dr["BrandPKVersion"];
                ndr["PublishVersion"] = dr["PublishVersion"];
                ndr["ReleaseDate"] = dr["ReleaseDate"];

                // A null Archive is treated as 0 (not archived). A value of 1 means archived, and
                // any other non-zero value is shown as purged.
                int archiveState = (dr["Archive"] != DBNull.Value ? Convert.ToInt32(dr["Archive"]) : 0);

                if (archiveState != 0)
                {
                    if (archiveState == 1)
                    {
                        ndr["Status"] = aStatuses[STATUS_ARCHIVED];
                    }
                    else
                    {
                        ndr["Status"] = aStatuses[STATUS_PURGED];
                    }
                }
                else if (m_RDASQL.CatalogVersionFilteringRulesEnabled)
                {
                    string PKStatus = GetPKStatusOnDate(BrandPKVersion, Rules, DateTime.Now);
                    // Releases with a permanent all-clients rule (open end, or an end at or past
                    // the smalldatetime limit) cannot change, so they are not evaluated for a next
                    // status change. All other releases keep their current status for comparison
                    // against future dates.
                    ndr["Status"] = PKStatus;

                    //In the rare situation where someone will have created a "permanent" filter in the past, but then edited that filter to have an end date
                    //while leaving that in place AND creating a new permanent filter, we have to filter out the additional conditions to determine
                    //what exactly are permanent filters.
                    //
                    //The status of this release is a permanent "Active for all Clients" if there is a permanent filter in place
                    if (PKStatus != aStatuses[STATUS_ACTIVEALL] ||
                        !Rules.Where(rule => rule.AllClients && rule.BrandVersion == BrandPKVersion &&
                                (rule.EndDate >= dtSmallDateTimeMax || rule.EndDate == DateTime.MinValue)).Any())
                    {
                        //We don't have a given status, so we need to check for higher releases on a per release basis.
                        StatusesToEvaluate.Add(new KeyValuePair<int, string>(BrandPKVersion, PKStatus));
                    }
                }
                else
                {
                    //Only allow one brand to be active for all clients at a time. The other "all client" releases are not available.
                    if (!bActiveAllClientsFound)
                    {
                        ndr["Status"] = aStatuses[STATUS_ACTIVEALL];
                        bActiveAllClientsFound = true;
                    }
                    else
                    {
                        ndr["Status"] = aStatuses[STATUS_READYTOARCHIVE];
                    }
                }

                newDSPKStatus.Tables[0].Rows.Add(ndr);
            }

            if (m_RDASQL.CatalogVersionFilteringRulesEnabled && StatusesToEvaluate.Count > 0)
            {
                List<DateTime> Dates = new List<DateTime>();
                foreach (VersionFilterRuleForAdmin rule in Rules)
                {
                    if (rule.StartDate > DateTime.Now)
                    {
                        Dates.Add(rule.StartDate);
                    }

                    // Ends at or beyond the smalldatetime limit are treated as permanent and never
                    // count as a change date.
                    if (rule.EndDate > DateTime.Now && rule.EndDate < dtSmallDateTimeMax)
                    {
                        Dates.Add(rule.EndDate);
                    }
                }

                Dates.Sort();

                //We cycle through all the dates that a status change will happen based on the rule, ignoring duplicates (Multiple status changes on the same day are not enough info for this display)
                foreach (DateTime dt in Dates.Distinct())
                {
                    for (int i = 0; i < StatusesToEvaluate.Count; i++)
                    {
                        //PKVersion of the item being evaluated
                        int iPKVersion = StatusesToEvaluate[i].Key;
                        //Status of the item being evaluated
                        string sOriginalStatus = StatusesToEvaluate[i].Value;

                        //Comparison status
                        string sComparisonStatus = GetPKStatusOnDate(iPKVersion, Rules, dt);
                        // The dates are sorted ascending, so the first date whose status differs
                        // from the current one is the next change. RemoveAt(i--) steps the index
                        // back so the following entry is not skipped.
                        if (sComparisonStatus != sOriginalStatus)
                        {
                            EnumerableRowCollection<DataRow> foundItems = newDSPKStatus.Tables[0].AsEnumerable().Where(row => row.Field<int>("PKVersion") == iPKVersion);
                            if (foundItems.Any())
                            {
                                // This is the first and only row for this version, since each
                                // catalog row adds one row to the table.
                                foundItems.First()["NextStatusChange"] = sComparisonStatus + " on " + dt.ToShortDateString();
                            }

                            //We remove the item as a future status was found
                            StatusesToEvaluate.RemoveAt(i--);
                        }
                    }

                    //If there are no longer any statuses to evaluate, no need to run through the rest of the dates (if there are any)
                    if (StatusesToEvaluate.Count == 0)
                    {
                        // Later dates cannot alter entries that are already resolved.
                        break;
                    }
                }
            }

            return newDSPKStatus;
        }

        private string GetPKStatusOnDate(int PKVersion, IEnumerable<VersionFilterRuleForAdmin> Rules, DateTime CompareDate)
        {
            // A rule is in force on CompareDate when StartDate <= CompareDate < EndDate; an
            // EndDate of DateTime.MinValue means the rule has no end. The end is exclusive, so a
            // rule ending on a date no longer counts on that date.
            IEnumerable<VersionFilterRuleForAdmin> rulesAtDate = Rules.Where(rule => (rule.EndDate > CompareDate || rule.EndDate == DateTime.MinValue) && rule.StartDate <= CompareDate);
            IEnumerable<VersionFilterRuleForAdmin> rulesForSelectedVersionAtDate = rulesAtDate.Where(rule => rule.BrandVersion == PKVersion);
            // Precedence is: an all-clients rule for this version, then any rule for it, then
            // ready to archive, then inactive. For example, with one all-clients rule on version 4
            // only, version 3 is ready to archive and version 5 is inactive. Adding an all-clients
            // rule on version 1 makes version 3 inactive.
            if (rulesForSelectedVersionAtDate.Where(rule => rule.AllClients).Any())
            {
                return aStatuses[STATUS_ACTIVEALL];
            }
            else if (rulesForSelectedVersionAtDate.Any())
            {
                return aStatuses[STATUS_ACTIVESOME];
            }
            else if (rulesAtDate.Where(rule => rule.BrandVersion > PKVersion && rule.AllClients).Any() && !rulesAtDate.Where(rule => rule.BrandVersion < PKVersion && rule.AllClients).Any())
            {
                return aStatuses[STATUS_READYTOARCHIVE];
            }

            return aStatuses[STATUS_INACTIVE];
        }

        #endregion

        #region EventHandlingMethods

        private void cbPKBrand_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cbPKBrand.SelectedItem != null && cbPKBrand.SelectedItem is CPBrand)
            {
                // A leading string item acts as a placeholder and is removed once a real brand is
                // picked.
                if (cbPKBrand.Items[0] is string)
                {
                    cbPKBrand.Items.RemoveAt(0);
                }
                RefreshGrid();
            }
        }

        /// <summary>
        /// Re-spreads the spare width whenever the grid changes size.
        /// </summary>
        private void dgvPKStatus_Resize(object sender, EventArgs e)
        {
            ResizeGrid();
        }
        #endregion
    }
}
