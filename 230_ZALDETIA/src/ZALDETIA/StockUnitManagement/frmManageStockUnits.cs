/*
 * Finds master stock units on the server by number and lets the user delete the checked ones. Each
 * search refills the list view, and every row's Tag keeps the StockUnitIDAndNumber record that the
 * delete handler later reads back. A delete locks, deletes and unlocks each checked unit in turn,
 * then shows a report and searches again. The data access object is set up once in the constructor
 * from the application object's remote connection string, and every later query uses it.
 */
#region

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.StockUnitDataAccess;

#endregion

namespace ZALDETIA.StockUnitManagement
{
    /// <summary>
    /// Manages the stock units kept on the server (manufacturer): finds the master stock units by
    /// number and deletes the checked ones (each is locked for the user first; locked ones are
    /// skipped and reported). The checked list is what frmUpdateSKUs takes once it is built.
    /// </summary>
    public class frmManageStockUnits : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/SKU_Configurator/Options_for_Updating_SKUs_Form.htm";
        // Master (line item master) stock units, as the quick entry lists them.
        private const int MASTER_STOCK_UNIT_LEVEL = 0;
        private readonly SKURemoteDataAccessSQL m_oSKURDASQL;
        private readonly clsApplicationObject m_oAppObject;

        private Label lblSKUNumber;
        private TextBox txtSKUNumber;
        private Button btnSearch;
        private ListView lvStockUnits;
        private ColumnHeader chSKUNumber;
        private ColumnHeader chBrand;
        private Button btnDelete;
        private Button btnClose;

        public frmManageStockUnits(clsApplicationObject AppObject)
        {
            InitializeComponent();

            // With SetShowHelp on, F1 on the form opens HELP_FILE_TOPIC as a topic of
            // HELP_FILE_NAME.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            m_oAppObject = AppObject;
            // Stock units are managed on the server, as the quick entry reads them for manufacturers.
            m_oSKURDASQL = new SKURemoteDataAccessSQL();
            m_oSKURDASQL.Initialize(m_oAppObject.RemoteDataAccessSQL.ConnectionString);
            // This must follow InitializeComponent, which sets the "{0} Management" template that
            // the configured stock unit name fills.
            Text = string.Format(Text, m_oAppObject.AppConfig.SystemNameStockUnit.ToTitleCase());
        }

        private void LoadStockUnits()
        {
            Cursor = Cursors.WaitCursor;
            try
            {
                // EndUpdate and the cursor reset sit in the finally, so a failing query still
                // restores drawing and the cursor, though the list stays cleared.
                lvStockUnits.BeginUpdate();
                lvStockUnits.Items.Clear();
                // The search text is trimmed, so a box holding only spaces sends an empty string
                // as the number filter.
                foreach (StockUnitIDAndNumber oSU in m_oSKURDASQL.GetStockUnitIDsSKUNumbers(MASTER_STOCK_UNIT_LEVEL, null, Guid.Empty, false, false, txtSKUNumber.Text.Trim(), null))
                {
                    ListViewItem item = new ListViewItem(oSU.SKUNumber);
                    item.SubItems.Add(oSU.BrandDisplayName);
                    // The Tag lets GetCheckedStockUnits recover the record, SKUID included,
                    // without another query.
                    item.Tag = oSU;
                    lvStockUnits.Items.Add(item);
                }
            }
            finally
            {
                lvStockUnits.EndUpdate();
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Returns the Tag records of the checked rows in CheckedItems order, or an empty list when
        /// nothing is checked.
        /// </summary>
        private List<StockUnitIDAndNumber> GetCheckedStockUnits()
        {
            List<StockUnitIDAndNumber> lChecked = new List<StockUnitIDAndNumber>();
            foreach (ListViewItem item in lvStockUnits.CheckedItems)
            {
                lChecked.Add((StockUnitIDAndNumber)item.Tag);
            }
            return lChecked;
        }

        private void btnSearch_Click(Object sender, EventArgs e)
        {
            LoadStockUnits();
        }

        private void btnDelete_Click(Object sender, EventArgs e)
        {
            List<StockUnitIDAndNumber> lChecked = GetCheckedStockUnits();
            if (lChecked.Count == 0)
            {
                MessageBox.Show(StockUnitManagementResource.Strings.NoStockUnitIsCurrentlySelected,
                                StockUnitManagementResource.Strings.NoItemsSelected, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            if (MessageBox.Show(StockUnitManagementResource.Strings.AreYouSureYouWantToDeleteAllOfTheCheckedStockUnits,
                                StockUnitManagementResource.Strings.Confirmation, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
            {
                return;
            }

            List<string> lLocked = new List<string>();
            Cursor = Cursors.WaitCursor;
            try
            {
                foreach (StockUnitIDAndNumber oSU in lChecked)
                {
                    // Each unit is locked alone with a one-element array, so a unit held by
                    // someone else doesn't stop the others; the out values about the lock holder
                    // are not used.
                    int[] ids = new int[] { oSU.SKUID };
                    int iFailedStockUnit;
                    string sLockUserName;
                    DateTime dtLockDate;
                    // A unit someone else holds is left as it is.
                    if (!m_oSKURDASQL.LockStockUnits(ids, m_oAppObject.User.UserID, out iFailedStockUnit, out sLockUserName, out dtLockDate))
                    {
                        lLocked.Add(oSU.SKUNumber);
                        continue;
                    }
                    // The unlock runs in a finally, so a failed delete doesn't leave the lock
                    // behind; the exception still escapes and stops the remaining units, the
                    // report and the reload.
                    try
                    {
                        m_oSKURDASQL.DeleteStockUnit(oSU.SKUID);
                    }
                    finally
                    {
                        m_oSKURDASQL.UnlockStockUnits(ids);
                    }
                }
            }
            finally
            {
                Cursor = Cursors.Default;
            }

            if (lLocked.Count > 0)
            {
                // Skipped numbers are joined with ", ", so locked units A1 and B2 appear as "A1,
                // B2" in the message.
                MessageBox.Show(string.Format(StockUnitManagementResource.Strings.TheFollowingStockUnitsWereLockedAndCouldNotBeDeleted, string.Join(", ", lLocked.ToArray())),
                                StockUnitManagementResource.Strings.DeletionReport, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            // The reload drops the deleted rows and clears the checks. It uses whatever the text
            // box holds now, which may differ from the last search.
            LoadStockUnits();
        }

        private void btnClose_Click(Object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Setting AcceptButton to Search lets Enter run a search, and setting CancelButton to
        /// Close lets Escape close the form.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblSKUNumber = new Label();
            this.txtSKUNumber = new TextBox();
            this.btnSearch = new Button();
            this.lvStockUnits = new ListView();
            this.chSKUNumber = new ColumnHeader();
            this.chBrand = new ColumnHeader();
            this.btnDelete = new Button();
            this.btnClose = new Button();
            this.SuspendLayout();
            // 
            // lblSKUNumber
            // 
            this.lblSKUNumber.AutoSize = true;
            this.lblSKUNumber.Location = new Point(12, 15);
            this.lblSKUNumber.Name = "lblSKUNumber";
            this.lblSKUNumber.Text = "Number:";
            // 
            // txtSKUNumber
            // 
            this.txtSKUNumber.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
            this.txtSKUNumber.Location = new Point(70, 12);
            this.txtSKUNumber.Name = "txtSKUNumber";
            this.txtSKUNumber.Size = new Size(321, 20);
            this.txtSKUNumber.TabIndex = 0;
            // 
            // btnSearch
            // 
            this.btnSearch.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            this.btnSearch.Location = new Point(397, 10);
            this.btnSearch.Name = "btnSearch";
            this.btnSearch.Size = new Size(75, 23);
            this.btnSearch.TabIndex = 1;
            this.btnSearch.Text = "Search";
            this.btnSearch.Click += new EventHandler(this.btnSearch_Click);
            // 
            // lvStockUnits
            // 
            this.lvStockUnits.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            this.lvStockUnits.CheckBoxes = true;
            this.lvStockUnits.Columns.AddRange(new ColumnHeader[] { this.chSKUNumber, this.chBrand });
            this.lvStockUnits.FullRowSelect = true;
            this.lvStockUnits.HideSelection = false;
            this.lvStockUnits.Location = new Point(12, 42);
            this.lvStockUnits.Name = "lvStockUnits";
            this.lvStockUnits.Size = new Size(460, 278);
            this.lvStockUnits.TabIndex = 2;
            this.lvStockUnits.View = View.Details;
            // 
            // chSKUNumber
            // 
            this.chSKUNumber.Text = "Number";
            this.chSKUNumber.Width = 280;
            // 
            // chBrand
            // 
            this.chBrand.Text = "Brand";
            this.chBrand.Width = 150;
            // 
            // btnDelete
            // 
            this.btnDelete.Anchor = AnchorStyles.Bottom | AnchorStyles.Left;
            this.btnDelete.Location = new Point(12, 330);
            this.btnDelete.Name = "btnDelete";
            this.btnDelete.Size = new Size(75, 23);
            this.btnDelete.TabIndex = 4;
            this.btnDelete.Text = "Delete";
            this.btnDelete.Click += new EventHandler(this.btnDelete_Click);
            // 
            // btnClose
            // 
            this.btnClose.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            this.btnClose.DialogResult = DialogResult.Cancel;
            this.btnClose.Location = new Point(397, 330);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new Size(75, 23);
            this.btnClose.TabIndex = 5;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new EventHandler(this.btnClose_Click);
            // 
            // frmManageStockUnits
            // 
            this.AcceptButton = this.btnSearch;
            this.CancelButton = this.btnClose;
            this.ClientSize = new Size(484, 365);
            this.Controls.Add(this.lblSKUNumber);
            this.Controls.Add(this.txtSKUNumber);
            this.Controls.Add(this.btnSearch);
            this.Controls.Add(this.lvStockUnits);
            this.Controls.Add(this.btnDelete);
            this.Controls.Add(this.btnClose);
            this.MinimizeBox = false;
            this.Name = "frmManageStockUnits";
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "{0} Management";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
