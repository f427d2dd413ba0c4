/*
 * Builds the product group editor dialog. The constructor copies the handed-in group into the
 * controls. It also keeps the client IDs and business segment codes in lists that share indices
 * with the two checked lists. On OK, btnOK_Click reads the controls back into a new
 * clsProductGroup with the same ID. SaveProductGroup then writes its row and passes the old and
 * new client and segment lists to SaveLinks, which runs one ExecuteLink statement per added or
 * removed link. The handed-in group keeps its old values until every save step has returned, so it
 * supplies the old side of that comparison and the old XML.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.ProductGroups;

namespace WeltaRiaEditor.ProductGroups
{
    /// <summary>
    /// Adds or edits one product group: its name, type, the six date windows (an unchecked date is
    /// no date), the clients it includes or excludes and the business segments it applies to (none
    /// checked: all). OK saves the group to the ParadigmPlus database (a new group gets its ID
    /// there), updates the copies that the preferences and global changes keep of an edited group,
    /// and only then writes the changes into the group that was handed in.
    /// </summary>
    public class FormModifyProductGroup : System.Windows.Forms.Form
    {
        /// <summary>
        /// Serves as the caption of every message box here and as the form's title.
        /// </summary>
        private const string MBOX_CAPTION = "Modify Product Group";

        /// <summary>
        /// Until OK succeeds this still holds the values from before the edit; SaveProductGroup and
        /// the preference update read them as the old state.
        /// </summary>
        private clsProductGroup m_oPG;
        /// <summary>
        /// Held but never opened or closed here; ExecuteNonQuery and ExecuteScalar in the save path
        /// need it open already.
        /// </summary>
        private SqlConnection m_oParadigmPlusSQLConnection;
        /// <summary>
        /// Read in the constructor for the business segments and passed to the preference update.
        /// </summary>
        private SqlConnection m_oCenterPointSQLConnection;
        private WeltaRia.PKToolsConfig m_oPKConfig;
        // The IDs and codes behind the checked lists' items, in the lists' order.
        private List<Guid> m_oClientIDs = new List<Guid>();
        private List<string> m_oBusinessSegmentCodes = new List<string>();

        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Label lblType;
        private System.Windows.Forms.ComboBox cboType;
        private System.Windows.Forms.Label lblStartQuote;
        private System.Windows.Forms.DateTimePicker dtpStartQuote;
        private System.Windows.Forms.Label lblStopQuote;
        private System.Windows.Forms.DateTimePicker dtpStopQuote;
        private System.Windows.Forms.Label lblStartOrder;
        private System.Windows.Forms.DateTimePicker dtpStartOrder;
        private System.Windows.Forms.Label lblStopOrder;
        private System.Windows.Forms.DateTimePicker dtpStopOrder;
        private System.Windows.Forms.Label lblStartShip;
        private System.Windows.Forms.DateTimePicker dtpStartShip;
        private System.Windows.Forms.Label lblStopShip;
        private System.Windows.Forms.DateTimePicker dtpStopShip;
        private System.Windows.Forms.CheckBox chkIsInclude;
        private System.Windows.Forms.Label lblClients;
        private System.Windows.Forms.CheckedListBox clbClients;
        private System.Windows.Forms.Label lblBusinessSegments;
        private System.Windows.Forms.CheckedListBox clbBusinessSegments;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;

        /// <summary>
        /// FullClientList holds one item per client: its name as the text, its ID as the tag. The
        /// business segments are read from the CenterPoint database.
        /// </summary>
        public FormModifyProductGroup(clsProductGroup ProductGroup, List<ListViewItem> FullClientList, string PPlusConnString, string CPConnString, string ClientNamePlural, SqlConnection PPlusConnection, SqlConnection CPConnection, WeltaRia.PKToolsConfig pKToolsConfig)
        {
            // Must run first, because every following line fills a control it creates.
            InitializeComponent();
            m_oPG = ProductGroup;
            m_oParadigmPlusSQLConnection = PPlusConnection;
            m_oCenterPointSQLConnection = CPConnection;
            m_oPKConfig = pKToolsConfig;

            this.txtName.Text = m_oPG.Name;
            // Offers every enum member in declaration order.
            foreach (ProductGroupTypes eType in Enum.GetValues(typeof(ProductGroupTypes)))
                this.cboType.Items.Add(eType);
            // A type number that no member names (as the list loads it) is offered as it is.
            if (!this.cboType.Items.Contains(m_oPG.ProductGroupType))
                this.cboType.Items.Add(m_oPG.ProductGroupType);
            // Matching goes through the boxed value's Equals, so the item added above keeps the
            // selection from staying empty, which would make the cast in btnOK_Click fail.
            this.cboType.SelectedItem = m_oPG.ProductGroupType;
            ShowDate(this.dtpStartQuote, m_oPG.StartQuoteDate);
            ShowDate(this.dtpStopQuote, m_oPG.StopQuoteDate);
            ShowDate(this.dtpStartOrder, m_oPG.StartOrderDate);
            ShowDate(this.dtpStopOrder, m_oPG.StopOrderDate);
            ShowDate(this.dtpStartShip, m_oPG.StartShipDate);
            ShowDate(this.dtpStopShip, m_oPG.StopShipDate);

            this.chkIsInclude.Text = "Only the checked " + ClientNamePlural + " (unchecked: all but the checked " + ClientNamePlural + ")";
            this.chkIsInclude.Checked = m_oPG.IsInclude;
            this.lblClients.Text = ClientNamePlural + ":";
            // Items are added in the same order as m_oClientIDs, so item index i is client
            // m_oClientIDs[i]; a tag that is not a Guid throws here.
            foreach (ListViewItem oLVI in FullClientList)
            {
                m_oClientIDs.Add((Guid)oLVI.Tag);
                this.clbClients.Items.Add(oLVI.Text, m_oPG.ClientList.Contains((Guid)oLVI.Tag));
            }

            // Segments are sorted by name, and each code is stored at the same index as its item.
            SqlCommand oCMD = new SqlCommand("select Code, Name from BusinessSegments order by Name", m_oCenterPointSQLConnection);
            oCMD.CommandType = CommandType.Text;
            DataSet oDS = new DataSet();
            new SqlDataAdapter(oCMD).Fill(oDS, "BusinessSegments");
            // Tables[0] is the BusinessSegments table just filled; a code is checked when the
            // group's list holds it with the same case.
            foreach (DataRow oDR in oDS.Tables[0].Rows)
            {
                string sCode = oDR["Code"].ToString();
                m_oBusinessSegmentCodes.Add(sCode);
                this.clbBusinessSegments.Items.Add(oDR["Name"].ToString(), m_oPG.BusinessSegmentsThisAppliesTo.Contains(sCode));
            }
        }

        /// <summary>DateTime.MinValue (no date) shows as an unchecked picker on today.</summary>
        private static void ShowDate(DateTimePicker oPicker, DateTime dDate)
        {
            oPicker.Value = dDate > DateTime.MinValue ? dDate : DateTime.Today;
            oPicker.Checked = dDate > DateTime.MinValue;
        }

        /// <summary>
        /// Reverses ShowDate: unchecked gives MinValue, checked gives the date with its time
        /// dropped, so an untouched unchecked picker on today still saves as no date.
        /// </summary>
        private static DateTime ReadDate(DateTimePicker oPicker)
        {
            return oPicker.Checked ? oPicker.Value.Date : DateTime.MinValue;
        }

        /// <summary>
        /// Turns the no-date marker into a database NULL, so MinValue itself is never written.
        /// </summary>
        private static object DateParameter(DateTime dDate)
        {
            return dDate > DateTime.MinValue ? (object)dDate : DBNull.Value;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // A blank or whitespace-only name stops here, before any database work; the saved name
            // is trimmed.
            if (this.txtName.Text.Trim().Length == 0)
            {
                MessageBox.Show("You must enter a name for the product group.", MBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            // Checked indices go through the parallel lists, e.g. checked items 0 and 3 give
            // m_oClientIDs[0] and m_oClientIDs[3].
            List<Guid> oClients = new List<Guid>();
            foreach (int i in this.clbClients.CheckedIndices)
                oClients.Add(m_oClientIDs[i]);
            List<string> oSegments = new List<string>();
            foreach (int i in this.clbBusinessSegments.CheckedIndices)
                oSegments.Add(m_oBusinessSegmentCodes[i]);
            // Keeps m_oPG's ID, so an ID of 0 or less makes SaveProductGroup insert. The
            // constructor takes the three start dates before the three stop dates.
            clsProductGroup oNew = new clsProductGroup(m_oPG.ID, this.txtName.Text.Trim(), ReadDate(this.dtpStartQuote), ReadDate(this.dtpStartOrder), ReadDate(this.dtpStartShip),
                ReadDate(this.dtpStopQuote), ReadDate(this.dtpStopOrder), ReadDate(this.dtpStopShip), this.chkIsInclude.Checked, (ProductGroupTypes)this.cboType.SelectedItem, oClients, oSegments);

            try
            {
                // For a new group this sets oNew.ID to the inserted row's identity.
                SaveProductGroup(oNew);
                // A group that was saved before may have copies in the preferences and global
                // changes; a new one has none yet.
                if (m_oPG.ID > 0)
                {
                    clsProductGroupsHelper oHelper = new clsProductGroupsHelper(DateTime.Today);
                    // The old XML comes from m_oPG, which still has its pre-edit values here
                    // because the copy below runs only after this returns.
                    oHelper.UpdatePrefGlobalChangesXML(oNew, m_oCenterPointSQLConnection, m_oParadigmPlusSQLConnection, oHelper.SerializeProductGroup(m_oPG), oHelper.SerializeProductGroup(oNew), false);
                }
            }
            catch (Exception expt)
            {
                // On failure m_oPG is left as it was and the dialog stays open, so the user can
                // retry or cancel.
                MessageBox.Show("There was an error saving the product group:\n" + expt.Message + "\n\nIf the problem persists please contact your system administrator.", MBOX_CAPTION, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // Copied field by field into the caller's own object; the two lists are assigned by
            // reference, so m_oPG and oNew share them afterwards.
            m_oPG.ID = oNew.ID;
            m_oPG.Name = oNew.Name;
            m_oPG.ProductGroupType = oNew.ProductGroupType;
            m_oPG.StartQuoteDate = oNew.StartQuoteDate;
            m_oPG.StartOrderDate = oNew.StartOrderDate;
            m_oPG.StartShipDate = oNew.StartShipDate;
            m_oPG.StopQuoteDate = oNew.StopQuoteDate;
            m_oPG.StopOrderDate = oNew.StopOrderDate;
            m_oPG.StopShipDate = oNew.StopShipDate;
            m_oPG.IsInclude = oNew.IsInclude;
            m_oPG.ClientList = oNew.ClientList;
            m_oPG.BusinessSegmentsThisAppliesTo = oNew.BusinessSegmentsThisAppliesTo;
            // Setting DialogResult on a modal form already ends it; Close follows.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Inserts a new group (ID below 1) or updates the row, then soft-deletes the client links
        /// that were unchecked and adds the ones that were checked; the business segment links the
        /// same way. oPG gets the new group's ID.
        /// </summary>
        private void SaveProductGroup(clsProductGroup oPG)
        {
            // All columns share one parameter set; only the update adds @ID.
            SqlCommand oCMD = new SqlCommand("", m_oParadigmPlusSQLConnection);
            oCMD.CommandType = CommandType.Text;
            oCMD.Parameters.AddWithValue("@Name", oPG.Name);
            oCMD.Parameters.AddWithValue("@StartQuoteDate", DateParameter(oPG.StartQuoteDate));
            oCMD.Parameters.AddWithValue("@StartOrderDate", DateParameter(oPG.StartOrderDate));
            oCMD.Parameters.AddWithValue("@StartShipDate", DateParameter(oPG.StartShipDate));
            oCMD.Parameters.AddWithValue("@StopQuoteDate", DateParameter(oPG.StopQuoteDate));
            oCMD.Parameters.AddWithValue("@StopOrderDate", DateParameter(oPG.StopOrderDate));
            oCMD.Parameters.AddWithValue("@StopShipDate", DateParameter(oPG.StopShipDate));
            oCMD.Parameters.AddWithValue("@IsInclude", oPG.IsInclude);
            oCMD.Parameters.AddWithValue("@Type", (int)oPG.ProductGroupType);
            // Any ID of 0 or less counts as not yet saved.
            if (oPG.ID > 0)
            {
                oCMD.CommandText = "update ProductGroups set Name = @Name, StartQuoteDate = @StartQuoteDate, StartOrderDate = @StartOrderDate, StartShipDate = @StartShipDate, StopQuoteDate = @StopQuoteDate, StopOrderDate = @StopOrderDate, StopShipDate = @StopShipDate, IsInclude = @IsInclude, Type = @Type where ID = @ID";
                oCMD.Parameters.AddWithValue("@ID", oPG.ID);
                oCMD.ExecuteNonQuery();
            }
            else
            {
                // scope_identity returns numeric, which ExecuteScalar would hand back as a
                // decimal; the cast in SQL makes the unboxing to int work.
                oCMD.CommandText = "insert into ProductGroups (Name, StartQuoteDate, StartOrderDate, StartShipDate, StopQuoteDate, StopOrderDate, StopShipDate, IsInclude, Type, Deleted) values (@Name, @StartQuoteDate, @StartOrderDate, @StartShipDate, @StopQuoteDate, @StopOrderDate, @StopShipDate, @IsInclude, @Type, 0); select cast(scope_identity() as int)";
                oPG.ID = (int)oCMD.ExecuteScalar();
            }

            // The old lists come from m_oPG, which is still unchanged, and the new ones from oPG;
            // segments are compared the same way below.
            SaveLinks("ProductGroupsToClients", "ClientID", oPG.ID, m_oPG.ClientList, oPG.ClientList);
            SaveLinks("ProductGroupsToBusinessSegments", "BusinessSegment", oPG.ID, m_oPG.BusinessSegmentsThisAppliesTo, oPG.BusinessSegmentsThisAppliesTo);
        }

        /// <summary>
        /// Compares by Equals. Old {A, B} and new {B, C} soft-delete A, insert C and leave B
        /// untouched. A link checked again after being unchecked gets a new row rather than an
        /// undelete.
        /// </summary>
        private void SaveLinks<T>(string sTable, string sColumn, int iProductGroupID, List<T> oOld, List<T> oNew)
        {
            foreach (T oValue in oOld)
            {
                if (!oNew.Contains(oValue))
                    ExecuteLink("update " + sTable + " set deleted = 1 where ProductGroupID = @ProductGroupID and " + sColumn + " = @Value", iProductGroupID, oValue);
            }
            foreach (T oValue in oNew)
            {
                if (!oOld.Contains(oValue))
                    ExecuteLink("insert into " + sTable + " (ProductGroupID, " + sColumn + ", Deleted) values (@ProductGroupID, @Value, 0)", iProductGroupID, oValue);
            }
        }

        /// <summary>
        /// Runs one statement per changed link; AddWithValue infers the SQL type from the value, a
        /// Guid for clients and a string for segments.
        /// </summary>
        private void ExecuteLink(string sSQL, int iProductGroupID, object oValue)
        {
            SqlCommand oCMD = new SqlCommand(sSQL, m_oParadigmPlusSQLConnection);
            oCMD.CommandType = CommandType.Text;
            oCMD.Parameters.AddWithValue("@ProductGroupID", iProductGroupID);
            oCMD.Parameters.AddWithValue("@Value", oValue);
            oCMD.ExecuteNonQuery();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Leaves both m_oPG and the database untouched.
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// The six date pickers are placed by a loop into two columns of three rows. Even i goes
        /// left at x 8, odd i goes right at x 280, and y is 40 + (i / 2) * 28; e.g. i = 3 (Stop
        /// Order) lands at x 280, y 68 with TabIndex 5.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblName = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblType = new System.Windows.Forms.Label();
            this.cboType = new System.Windows.Forms.ComboBox();
            this.lblStartQuote = new System.Windows.Forms.Label();
            this.dtpStartQuote = new System.Windows.Forms.DateTimePicker();
            this.lblStopQuote = new System.Windows.Forms.Label();
            this.dtpStopQuote = new System.Windows.Forms.DateTimePicker();
            this.lblStartOrder = new System.Windows.Forms.Label();
            this.dtpStartOrder = new System.Windows.Forms.DateTimePicker();
            this.lblStopOrder = new System.Windows.Forms.Label();
            this.dtpStopOrder = new System.Windows.Forms.DateTimePicker();
            this.lblStartShip = new System.Windows.Forms.Label();
            this.dtpStartShip = new System.Windows.Forms.DateTimePicker();
            this.lblStopShip = new System.Windows.Forms.Label();
            this.dtpStopShip = new System.Windows.Forms.DateTimePicker();
            this.chkIsInclude = new System.Windows.Forms.CheckBox();
            this.lblClients = new System.Windows.Forms.Label();
            this.clbClients = new System.Windows.Forms.CheckedListBox();
            this.lblBusinessSegments = new System.Windows.Forms.Label();
            this.clbBusinessSegments = new System.Windows.Forms.CheckedListBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            this.lblName.Location = new System.Drawing.Point(8, 11);
            this.lblName.Size = new System.Drawing.Size(100, 18);
            this.lblName.Text = "&Name:";
            this.txtName.Location = new System.Drawing.Point(112, 8);
            this.txtName.Size = new System.Drawing.Size(250, 20);
            this.txtName.TabIndex = 0;
            this.lblType.Location = new System.Drawing.Point(372, 11);
            this.lblType.Size = new System.Drawing.Size(40, 18);
            this.lblType.Text = "&Type:";
            this.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboType.Location = new System.Drawing.Point(414, 8);
            this.cboType.Size = new System.Drawing.Size(120, 21);
            this.cboType.TabIndex = 1;
            Label[] oLabels = { this.lblStartQuote, this.lblStopQuote, this.lblStartOrder, this.lblStopOrder, this.lblStartShip, this.lblStopShip };
            DateTimePicker[] oPickers = { this.dtpStartQuote, this.dtpStopQuote, this.dtpStartOrder, this.dtpStopOrder, this.dtpStartShip, this.dtpStopShip };
            string[] sTexts = { "Start Quote Date:", "Stop Quote Date:", "Start Order Date:", "Stop Order Date:", "Start Ship Date:", "Stop Ship Date:" };
            for (int i = 0; i < oPickers.Length; i++)
            {
                int iX = (i % 2 == 0) ? 8 : 280;
                int iY = 40 + (i / 2) * 28;
                oLabels[i].Location = new System.Drawing.Point(iX, iY + 3);
                oLabels[i].Size = new System.Drawing.Size(100, 18);
                oLabels[i].Text = sTexts[i];
                oPickers[i].Format = System.Windows.Forms.DateTimePickerFormat.Short;
                oPickers[i].ShowCheckBox = true;
                oPickers[i].Location = new System.Drawing.Point(iX + 104, iY);
                oPickers[i].Size = new System.Drawing.Size(150, 20);
                oPickers[i].TabIndex = 2 + i;
            }
            this.chkIsInclude.Location = new System.Drawing.Point(8, 124);
            this.chkIsInclude.Size = new System.Drawing.Size(526, 20);
            this.chkIsInclude.TabIndex = 8;
            this.lblClients.Location = new System.Drawing.Point(8, 150);
            this.lblClients.Size = new System.Drawing.Size(260, 18);
            this.clbClients.CheckOnClick = true;
            this.clbClients.Location = new System.Drawing.Point(8, 170);
            this.clbClients.Size = new System.Drawing.Size(260, 184);
            this.clbClients.TabIndex = 9;
            this.lblBusinessSegments.Location = new System.Drawing.Point(280, 150);
            this.lblBusinessSegments.Size = new System.Drawing.Size(254, 18);
            this.lblBusinessSegments.Text = "Business segments (none checked: all):";
            this.clbBusinessSegments.CheckOnClick = true;
            this.clbBusinessSegments.Location = new System.Drawing.Point(280, 170);
            this.clbBusinessSegments.Size = new System.Drawing.Size(254, 184);
            this.clbBusinessSegments.TabIndex = 10;
            this.btnOK.Location = new System.Drawing.Point(378, 364);
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 11;
            this.btnOK.Text = "&OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            this.btnCancel.Location = new System.Drawing.Point(459, 364);
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 12;
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(542, 395);
            this.Controls.AddRange(new System.Windows.Forms.Control[] { this.lblName, this.txtName, this.lblType, this.cboType, this.chkIsInclude, this.lblClients, this.clbClients, this.lblBusinessSegments, this.clbBusinessSegments, this.btnOK, this.btnCancel });
            this.Controls.AddRange(oLabels);
            this.Controls.AddRange(oPickers);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormModifyProductGroup";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = MBOX_CAPTION;
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
