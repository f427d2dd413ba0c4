/*
 * Runs a dialog where the user picks sub-assembly accessories for a quote and sets a customer ship
 * date, a manufacturer ship date, a package-separate flag and, when the configuration enables it,
 * a lock-out-service flag for each one. Initialize loads every accessory row from local data into
 * a DataTable and binds it to the grid. It then adds the editable columns and overlays the quote's
 * saved accessories, plus the earliest last revision date found for each accessory code in the
 * quote's line item tree. Clicking a grid cell moves one of two shared date pickers or two shared
 * combo boxes over that cell and records the row in m_iRow, and their change handlers write the
 * chosen value back into that row. QuoteManagedAccessories turns the checked rows into a new list
 * and FormDirty reports whether anything was touched; Initialize must run before either, because
 * the table and configuration stay null until then.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using DorroTo.ZALDETIACalendarControl;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.QuoteManagement
{
  /// <summary>
  /// Implements IManagedAccessories; that interface's ShowDialog is routed to this form's own modal
  /// ShowDialog near the end of the class.
  /// </summary>
  public class FormSeparateShipDates : Form, IManagedAccessories
  {
    #region Constants...
    /// <summary>
    /// FORM_NAME is the caption of every warning box; FORM_HEADER is the window title, and
    /// ToggleReadOnly appends " - Read Only" to it.
    /// </summary>
    private const string FORM_NAME = "Separate Ship Dates";
    private const string FORM_HEADER = "Select Sub-Assemblies";

    // The data source columns...
    private DataTable m_oDataSource = null;
    /// <summary>
    /// Raised only around the writes in LoadQuoteSettings; dgvAccessories_CellContentClick ignores
    /// clicks while it is true.
    /// </summary>
    private bool m_bLoading = false;    // flag for checking when data is loading so we don't try to modify it as it loads
    /// <summary>
    /// Raised while dgvAccessories_CellClick presets dpHidden.Value, so that dpHidden_DateChanged
    /// does not write the preset back as if the user had picked it.
    /// </summary>
    private bool m_bChangeDate = false;
    /// <summary>
    /// Same guard for dpManufacturer and dpManufacturer_DateChanged.
    /// </summary>
    private bool m_bChangeMfgDate = false;
    private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote = null;
    private bool m_bIsPOView = false;
    /// <summary>
    /// Set when the quote has line items past their earliest last revision date; it freezes the
    /// check column and makes check clicks do nothing.
    /// </summary>
    private bool m_bLockChecks = false;
    private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
    /// <summary>
    /// Keys are data row indexes and values are "YES" or "NO", filled by LoadQuoteSettings; "NO"
    /// rows cannot open the package-separate or lock-out combos.
    /// </summary>
    private Hashtable m_oSecurityMapping;
    /// <summary>
    /// True for the whole of Initialize, so combo index changes made while setting defaults neither
    /// mark the form dirty nor chain into the lock-out combo.
    /// </summary>
    private bool m_bInitializing = false;

    // Database COLUMN_NAMES.
    const string COLUMN_NAME_ID = "AccessoryManagementID";
    const string COLUMN_NAME_CHECK = "Check";
    const string COLUMN_NAME_CODE = "Code";
    const string COLUMN_NAME_DESC = "Description";
    const string COLUMN_NAME_DATE = "Date";
    const string COLUMN_NAME_MFGDATE = "MfgDate";
    const string COLUMN_NAME_LASTREVISION = "LastRevision";
    const string COLUMN_NAME_ORDERBY = "OrderBy";
    const string COLUMN_NAME_PKGESEP = "PackageSeparate";
    const string COLUMN_NAME_SECURITY = "Security";
    const string COLUMN_NAME_LASTUPD = "LastUpdated";
    const string COLUMN_NAME_DELETED = "Deleted";
    const string COLUMN_NAME_LCKOUTSRVFLG = "LockOutServiceFlag";

    List<ManagedAccessory> m_oCurrent; //lists accessories associated with quote
    /// <summary>
    /// Holds the quote's ShipDate, or today when the quote has none; it is the default date for
    /// newly checked rows and the lower bound for the pickers.
    /// </summary>
    DateTime m_dtMinimumDateTime; //keeps track of the minimum datetime for quote
    /// <summary>
    /// Also the target row for both date pickers and for cboLockOutService, so it must be set
    /// before any of those overlays is shown.
    /// </summary>
    int m_iRow = 0;  // keeps track of row of dgvAccessories to be used in cboPackageSeparate

    /// <summary>
    /// Read through FormDirty; set by every edit and also whenever a combo overlay is opened.
    /// </summary>
    private bool m_bDirty = false;

    /// <summary>
    /// True means the package-separate combo is closed. CellClick sets it false once the combo is
    /// positioned, and StorePackageSeparate writes back only while it is false, then sets it true
    /// again.
    /// </summary>
    private bool m_bChangePckSep = true;

    /// <summary>
    /// Same open/closed rule for cboLockOutService and StoreLockOutServiceFlag.
    /// </summary>
    private bool m_bChangeLckOutSrv = true;

    ApplicationConfiguration.clsApplicationConfiguration m_oConfig;

    /// <summary>
    /// Initialize replaces this with the current culture's short date pattern. Every date in the
    /// grid is stored as a string in this format and read back with ParseExact, so writes and reads
    /// must use the same value.
    /// </summary>
    string DATE_FORMAT = "MM/dd/yyyy";

    #endregion
    #region Initializing code...
    /// <summary>
    /// Builds the controls only; Initialize must be called before the form is shown.
    /// </summary>
    public FormSeparateShipDates()
    {
      InitializeComponent();
    }

    public void Initialize(
      Icon AppIcon,
      clsQuotation Quote,
      bool IsPOView,
      clsApplicationObject appObject)
    {
      // Cleared again at the end, after the combo defaults have been set and their
      // SelectedIndexChanged events have run.
      this.m_bInitializing = true;
      m_oConfig = new ApplicationConfiguration.clsApplicationConfiguration();
      // Must be set before LoadManagedAccessories, because LoadQuoteSettings formats the stored
      // dates with it.
      this.DATE_FORMAT = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern;
      // Fill set screen icon and text
      this.Icon = AppIcon;

      m_oQuote = Quote;
      // move the list to this form
      m_oCurrent = Quote.ManagedAccessories;
      m_bIsPOView = IsPOView;
      m_oAppObject = appObject;
      m_oSecurityMapping = new Hashtable();

      // The boolean result is ignored. On failure the form is left read-only, and the combo
      // defaults below still run.
      LoadManagedAccessories();

      // initialize package separate dropdown to be False as default.
      cboPackageSeparate.SelectedIndex = 0;
      // cboLockOutService only gets a default when the feature is enabled, matching the
      // conditional lock-out column.
      if (m_oConfig.EnableLockOutServiceFlag)
      {
        cboLockOutService.SelectedIndex = 0;
      }
      this.m_bInitializing = false;
    }


    /// <summary>
    /// Loads the Managed Accessories from the configuration into the
    ///   the datasource.
    /// </summary>
    /// <returns></returns>
    private bool LoadManagedAccessories()
    {
      // An empty table or a load exception ends here, before any column is added, so the grid
      // stays unbound and disabled.
      if (!LoadDataBase())
      {
        MessageBox.Show(QuoteManagementResources.Strings.ThereAreNoAccessoryCategoriesToManageDefinedInTheSystem,
          FORM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        ToggleReadOnly(true);
        return false;
      }

      // Only the first matching case applies: read-only quote, then past revision date, then
      // booked quote outside PO view. The past-revision case does not disable the grid; it only
      // locks the check column.
      if (m_oQuote.ReadOnly)
      {
        MessageBox.Show(QuoteManagementResources.Strings.ThisQuoteHasBeenMarkedAsReadOnly,
          FORM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        ToggleReadOnly(true);
      }
      else if (this.m_oQuote.EarliestLastRevisionDate > DateTime.MinValue &&
        this.m_oQuote.EarliestLastRevisionDate < DateTime.Today)
      {

        MessageBox.Show(QuoteManagementResources.Strings.ThisQuoteHasLineItemsThatArePastTheEarliestLastRevisionDate,
          FORM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        m_bLockChecks = true;
      }
      else if (!m_bIsPOView && m_oQuote.WasBooked)
      {
        MessageBox.Show(QuoteManagementResources.Strings.ThisQuoteHasBeenBooked,
          FORM_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        ToggleReadOnly(true);
      }

      this.m_oDataSource.Columns.Add(COLUMN_NAME_CHECK);
      System.Windows.Forms.DataGridViewColumn dgvcCheck = new System.Windows.Forms.DataGridViewCheckBoxColumn();
      // The lock from the revision check is applied when the check column is built, so it cannot
      // change later.
      dgvcCheck.Frozen = this.m_bLockChecks;
      dgvcCheck.ReadOnly = this.m_bLockChecks;
      dgvcCheck.Name = COLUMN_NAME_CHECK;
      dgvcCheck.CellTemplate = new System.Windows.Forms.DataGridViewCheckBoxCell();
      dgvcCheck.HeaderText = "";
      dgvcCheck.DataPropertyName = COLUMN_NAME_CHECK;
      dgvcCheck.Width = 20;
      dgvAccessories.Columns.Add(dgvcCheck);
      dgvAccessories.DataSource = m_oDataSource;
      // These names refer to the grid columns generated from the loaded table by the binding on
      // the previous line, so binding must come first.
      dgvAccessories.Columns[COLUMN_NAME_ID].Visible = false;
      dgvAccessories.Columns[COLUMN_NAME_CODE].Visible = false;
      dgvAccessories.Columns[COLUMN_NAME_ORDERBY].Visible = false;
      dgvAccessories.Columns[COLUMN_NAME_SECURITY].Visible = false;
      dgvAccessories.Columns[COLUMN_NAME_DELETED].Visible = false;
      dgvAccessories.Columns[COLUMN_NAME_LASTUPD].Visible = false;
      dgvAccessories.Columns[COLUMN_NAME_DESC].HeaderText = "Assembly";
      dgvAccessories.Columns[COLUMN_NAME_DESC].Width = 177;
      dgvAccessories.Columns[COLUMN_NAME_DESC].ReadOnly = true;
      // Added after binding; the code relies on the bound grid gaining a matching column at once,
      // which is why it is addressed on the next line.
      this.m_oDataSource.Columns.Add(COLUMN_NAME_DATE);
      dgvAccessories.Columns[COLUMN_NAME_DATE].HeaderText = "Ship Date";
      dgvAccessories.Columns[COLUMN_NAME_DATE].Width = 115;
      // The date, flag and revision columns are read-only in the grid; they are changed only
      // through the overlay pickers and combos.
      dgvAccessories.Columns[COLUMN_NAME_DATE].ReadOnly = true;
      this.m_oDataSource.Columns.Add(COLUMN_NAME_PKGESEP);
      dgvAccessories.Columns[COLUMN_NAME_PKGESEP].HeaderText = "Package Separate";
      dgvAccessories.Columns[COLUMN_NAME_PKGESEP].ReadOnly = true;
      dgvAccessories.Columns[COLUMN_NAME_PKGESEP].Width = 115;
      // set default value to be False.
      for (int i = 0; i < this.m_oDataSource.Rows.Count; i++)
      {
        // Writing through the grid stores the value in the bound row, so checked and unchecked
        // rows both start with a value that bool.Parse accepts.
        dgvAccessories[COLUMN_NAME_PKGESEP, i].Value = "False";
      }
      // Rows whose description has a configured lock-out value start as "False"; the others get
      // "", which QuoteManagedAccessories later reads as false. The form widens by the column
      // width.
      if (m_oConfig.EnableLockOutServiceFlag)
      {
        this.m_oDataSource.Columns.Add(COLUMN_NAME_LCKOUTSRVFLG);
        dgvAccessories.Columns[COLUMN_NAME_LCKOUTSRVFLG].HeaderText = "Lock Out Service";
        dgvAccessories.Columns[COLUMN_NAME_LCKOUTSRVFLG].ReadOnly = true;
        dgvAccessories.Columns[COLUMN_NAME_LCKOUTSRVFLG].Width = 115;
        for (int i = 0; i < this.m_oDataSource.Rows.Count; i++)
        {
          if (m_oConfig.LockOutServiceValues.RetrieveByName(dgvAccessories[COLUMN_NAME_DESC, i].Value.ToString()) != null)
          {
            dgvAccessories[COLUMN_NAME_LCKOUTSRVFLG, i].Value = "False";
          }
          else
          {
            dgvAccessories[COLUMN_NAME_LCKOUTSRVFLG, i].Value = "";
          }
        }
        this.Width += 115;
      }
      // Manufacturer date and last revision are shown only in PO view, but they are always present
      // in the table.
      m_oDataSource.Columns.Add(COLUMN_NAME_MFGDATE);
      dgvAccessories.Columns[COLUMN_NAME_MFGDATE].HeaderText = "Mfg Ship Date";
      dgvAccessories.Columns[COLUMN_NAME_MFGDATE].ReadOnly = true;
      dgvAccessories.Columns[COLUMN_NAME_MFGDATE].Visible = this.m_bIsPOView;
      m_oDataSource.Columns.Add(COLUMN_NAME_LASTREVISION);
      dgvAccessories.Columns[COLUMN_NAME_LASTREVISION].HeaderText = "Last Revision";
      dgvAccessories.Columns[COLUMN_NAME_LASTREVISION].ReadOnly = true;
      dgvAccessories.Columns[COLUMN_NAME_LASTREVISION].Visible = this.m_bIsPOView;
      // PO view uses a fixed window size and lets the last revision column fill the spare width;
      // otherwise the ship date column fills it.
      if (m_bIsPOView)
      {
        this.Size = new Size(660, 345);
        this.dgvAccessories.Columns[COLUMN_NAME_LASTREVISION].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
      }
      else
      {
        this.dgvAccessories.Columns[COLUMN_NAME_DATE].AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
      }

      // DateTime.MinValue marks an unset quote ship date, so such a quote falls back to today.
      if (this.m_oQuote.ShipDate == DateTime.MinValue)
        m_dtMinimumDateTime = DateTime.Today;
      else
        m_dtMinimumDateTime = this.m_oQuote.ShipDate;
      // Runs after the minimum date is known, because PO-view rows without a saved accessory get
      // that date.
      LoadQuoteSettings();

      foreach (DataGridViewColumn dgvcThis in dgvAccessories.Columns)
      {
        // Sorting is turned off because handlers use the grid's row index directly into
        // m_oDataSource.Rows and m_oSecurityMapping; a sorted grid would point them at the wrong
        // data row.
        dgvcThis.SortMode = DataGridViewColumnSortMode.NotSortable;
      }
      dgvAccessories.Refresh();

      // The customer picker is bounded only below, while the manufacturer picker is also capped at
      // one year from today; CellClick later moves the manufacturer lower bound for each row.
      DorroTo.ZALDETIACalendarControl.ExcludedDates edDateC32 = new DorroTo.ZALDETIACalendarControl.ExcludedDates();
      edDateC32.MinDate = m_dtMinimumDateTime;
      dpHidden.ExcludedDays = edDateC32;
      edDateC32 = new DorroTo.ZALDETIACalendarControl.ExcludedDates();
      edDateC32.MinDate = m_dtMinimumDateTime;
      edDateC32.MaxDate = DateTime.Today.AddYears(1);
      dpManufacturer.ExcludedDays = edDateC32;
      return true;
    }

    /// <summary>
    /// Populates the dataSource object with the collection of 
    ///   database records.
    /// </summary>
    /// <returns></returns>
    private bool LoadDataBase()
    {
      DataSet dsMA = new DataSet();

      try
      {
        // Any exception, including a failed cast or a missing table, is caught and reported as
        // false.
        dsMA = (DataSet)m_oAppObject.LocalDataAccess.GetAllAccessoryManagement();
        // Interpret the dataset and return 
        m_oDataSource  = dsMA.Tables[0];

        // The field is assigned even when the table is empty, but the caller then stops before
        // using it.
        if (m_oDataSource.Rows.Count == 0)
          return false;
      }
      catch
      {
        return false;
      }
      return true;
    }

    /// <summary>
    /// Loads the preset data from the quote into the datagridview.
    /// </summary>
    private void LoadQuoteSettings()
    {
      // Maps each accessory code to the earliest LastRevisionDate of any line item, at any depth,
      // that lists that code.
      Dictionary<string, DateTime> EarliestLRD = new Dictionary<string, DateTime>();
      foreach (clsLineItemMaster Master in m_oQuote.LineItemMasters)
        foreach (clsLineItem Item in Master.LineItems)
        {
          this.LineItemRecurse(Item, ref EarliestLRD);
        }
      // Rebuilt from scratch, so calling this again cannot raise a duplicate-key error from
      // Hashtable.Add.
      this.m_oSecurityMapping.Clear();
      for (int iDataRow = 0; iDataRow < this.m_oDataSource.Rows.Count; iDataRow++)
      {
        DataRow drThis = this.m_oDataSource.Rows[iDataRow];
        if (drThis != null)
        {
          string strSecurity = drThis[COLUMN_NAME_SECURITY].ToString();
          if (!this.m_oAppObject.User.ValidateSecurity(strSecurity))
            this.m_oSecurityMapping.Add(iDataRow, "NO");
          else
            this.m_oSecurityMapping.Add(iDataRow, "YES");
          string strCode = drThis[COLUMN_NAME_CODE].ToString();
          // Matches saved accessories to table rows by Code; only the first match in the quote's
          // list is used.
          ManagedAccessory MA = m_oQuote.ManagedAccessories.Find(oThisMA => oThisMA.Code == strCode);
          if (MA != null)
          {
            // Guards the writes so they are not treated as user clicks on the check column.
            this.m_bLoading = true;
            drThis[COLUMN_NAME_CHECK] = true;
            // MinValue dates mean unset and leave the cell blank.
            if (MA.CustomerDate > DateTime.MinValue)
              drThis[COLUMN_NAME_DATE] = MA.CustomerDate.ToString(this.DATE_FORMAT);
            if (MA.ManufacturerDate > DateTime.MinValue)
              drThis[COLUMN_NAME_MFGDATE] = MA.ManufacturerDate.ToString(this.DATE_FORMAT);
            drThis[COLUMN_NAME_PKGESEP] = MA.PackageSeparate.ToString();
            if (m_oConfig.EnableLockOutServiceFlag)
            {
              drThis[COLUMN_NAME_LCKOUTSRVFLG] = MA.LockOutServiceFlag.ToString();
            }
            this.m_bLoading = false;
          }
          else if (m_bIsPOView)
          {
            // In PO view a row with no saved accessory shows the minimum date but stays unchecked.
            drThis[COLUMN_NAME_DATE] = m_dtMinimumDateTime.ToString(this.DATE_FORMAT);
          }
          DateTime dtLastRevisionDate = default(DateTime);
          // A code that is missing leaves the value at default(DateTime), which is MinValue, so
          // the cell stays blank.
          EarliestLRD.TryGetValue(strCode, out dtLastRevisionDate);
          if (dtLastRevisionDate > DateTime.MinValue)
            drThis[COLUMN_NAME_LASTREVISION] = dtLastRevisionDate.ToString(this.DATE_FORMAT);
        }
      }
    }

    private void LineItemRecurse(clsLineItem LineItem, ref Dictionary<string, DateTime> EarliestLRD)
    {
      // Only line items that carry accessory information and have a set revision date add entries,
      // but the recursion below visits every child regardless.
      if (LineItem.ManagedAccessoryInformationList.Count > 0)
      {
        if (LineItem.LastRevisionDate > DateTime.MinValue)
        {
          foreach (LineItemManagedAccessoryInformation MA in LineItem.ManagedAccessoryInformationList)
          {
            string strCode = MA.ManagedAccessoryCode;
            DateTime dtExistingDate = default(DateTime);
            EarliestLRD.TryGetValue(strCode, out dtExistingDate);
            // A missing code reads as MinValue and is inserted. Otherwise an earlier date replaces
            // a later one, so a child dated earlier than its parent wins for that code.
            if (dtExistingDate == DateTime.MinValue || LineItem.LastRevisionDate < dtExistingDate)
              EarliestLRD[strCode] = LineItem.LastRevisionDate;
          }
        }
      }
      // but now recurse to the children 
      foreach (clsLineItem LineItemChild in LineItem.LineItems)
      {
        this.LineItemRecurse(LineItemChild, ref EarliestLRD);
      }
    }
    #endregion
    #region Event handlers...

    /// <summary>
    /// As we click into the control, an edit box appears where the control is.
    ///	We need to add the control where clicked. 
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void dgvAccessories_CellClick(Object sender, DataGridViewCellEventArgs e)
    {
      // Any open combo is committed and hidden first, so clicking anywhere else, the header
      // included, closes the overlay.
      StorePackageSeparate();
      StoreLockOutServiceFlag();
      
      // A RowIndex of -1 is the header row.
      if (e.RowIndex < 0)
        return;
      // Add the requested ship date picker to the cell and fill it with that value.
      if (e.ColumnIndex == m_oDataSource.Columns[COLUMN_NAME_DATE].Ordinal &&  m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK].ToString().ToUpper() == "TRUE" && !m_bIsPOView)
      {
        // Customer ship date branch, used only for checked rows outside PO view; rows flagged for
        // lock-out keep the date that the lock-out choice computed.
        if (m_oConfig.EnableLockOutServiceFlag
          && m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LCKOUTSRVFLG].ToString().ToLower() == "true")
        { 
          return; 
        }
        this.m_bChangeDate = true;
        try
        {
          // A blank or unparseable cell falls back to the minimum date.
          dpHidden.Value = DateTime.ParseExact(m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_DATE].ToString(), this.DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture);
        }
        catch
        {
          dpHidden.Value = m_dtMinimumDateTime;
        }
        this.m_bChangeDate = false;
        m_iRow = e.RowIndex;
        // Assumes every row has the height of row 0 and that the header is one row tall; the X
        // position is fixed.
        int iY = (dgvAccessories.Location.Y) + (dgvAccessories.Rows[0].Height * (e.RowIndex + 1));
        Point oPoint = new Point(269, iY);
        dpHidden.LaunchDatePicker(oPoint);
      }
      else if (e.ColumnIndex == m_oDataSource.Columns[COLUMN_NAME_MFGDATE].Ordinal && m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK].ToString().ToUpper() == "TRUE")
      {
        // Manufacturer date branch, allowed in both views for checked rows that are not flagged
        // for lock-out.
        if (m_oConfig.EnableLockOutServiceFlag
          && m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LCKOUTSRVFLG].ToString().ToLower() == "true")
        {
          return;
        }
        this.m_bChangeMfgDate = true;
        // Stays MinValue when the last revision cell is blank, since the empty catch swallows the
        // parse failure.
        DateTime dtLastRevision = default(DateTime);
        try
        {
          dtLastRevision = DateTime.ParseExact(m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LASTREVISION].ToString(), 
            this.DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture);
        }
        catch
        {
        }
        // if past the last revision then don't let it be changed
        if (dtLastRevision > DateTime.MinValue && dtLastRevision < DateTime.Today)
        {
          return;
        }
        else if (dtLastRevision > DateTime.MinValue)
        {
          dpManufacturer.ExcludedDays.MinDate = dtLastRevision;
        }
        else if ( m_oQuote.ShipDate > DateTime.MinValue)
        {
          dpManufacturer.ExcludedDays.MinDate = m_oQuote.ShipDate;
        }
        else
        {
          dpManufacturer.ExcludedDays.MinDate = DateTime.Today.AddDays(1);
        }
        try
        {
          dpManufacturer.Value = DateTime.ParseExact(m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_MFGDATE].ToString(),
            this.DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture);
        }
        catch
        {
          // A blank or unparseable manufacturer date opens the picker at the new lower bound.
          dpManufacturer.Value = dpManufacturer.ExcludedDays.MinDate;
        }
        
        this.m_bChangeMfgDate = false;
        m_iRow = e.RowIndex;
        int iY = (dgvAccessories.Location.Y) + (dgvAccessories.Rows[0].Height * (e.RowIndex + 1));
        Point oPoint = new Point(350, iY);
        dpManufacturer.LaunchDatePicker(oPoint);
      }
      else if (e.ColumnIndex == m_oDataSource.Columns[COLUMN_NAME_PKGESEP].Ordinal && m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK].ToString().ToUpper() == "TRUE")
      {
        // Marked closed before presetting the index, so the SelectedIndexChanged fired by the
        // preset finds nothing to store. Every early return below leaves the combo closed.
        m_bChangePckSep = true;
        // Rows the user lacks security for cannot change the flag.
        if (m_oSecurityMapping[e.RowIndex].ToString() == "NO") return;
        DateTime dtLastRevision = default(DateTime);
        try
        {
          dtLastRevision = DateTime.ParseExact(m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LASTREVISION].ToString(),
            this.DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture);
        }
        catch
        {
        }
        // if past the last revision then don't let it be changed
        if (dtLastRevision > DateTime.MinValue && dtLastRevision < DateTime.Today)
          return;

        // Index 1 stands for true and 0 for false; StorePackageSeparate writes
        // SelectedItem.ToString() back, so the items must be strings that bool.Parse accepts.
        if (m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_PKGESEP].ToString().ToLower() == "true")
        {
          cboPackageSeparate.SelectedIndex = 1;
        }
        else
        {
          cboPackageSeparate.SelectedIndex = 0;
        }

        // For Sub-Assemblies form to know which row in dgvAccessories corresponds with
        //	the _cboPackageSeparate.
        m_bChangePckSep = false;
        m_iRow = e.RowIndex;
        // Y starts below the column headers and adds the height and divider of each visible row
        // above the clicked one.
        int iY = (dgvAccessories.Location.Y + dgvAccessories.ColumnHeadersHeight);
        for (int i = 0; i < m_iRow; i++)
        {
          if(dgvAccessories.Rows[i].Visible)
            iY += dgvAccessories.Rows[i].Height + dgvAccessories.Rows[i].DividerHeight;
        }
        // X adds the width and divider of each visible column to the left, plus one divider and a
        // pixel, so the combo lines up with the cell.
        int iX = dgvAccessories.Location.X;
        for (int i = 0; i < dgvAccessories.Columns[COLUMN_NAME_PKGESEP].Index; i++)
        {
          if (dgvAccessories.Columns[i].Visible)
            iX += dgvAccessories.Columns[i].Width + dgvAccessories.Columns[i].DividerWidth;
        }
        iX += (dgvAccessories.Columns[COLUMN_NAME_PKGESEP].DividerWidth + 1);
        cboPackageSeparate.Width = dgvAccessories.Columns[COLUMN_NAME_PKGESEP].Width;
        cboPackageSeparate.Height = dgvAccessories.Rows[m_iRow].Height;
        Point oPoint = new Point(iX, iY);
        cboPackageSeparate.Location = oPoint;
        cboPackageSeparate.Visible = true;
        cboPackageSeparate.BringToFront();
        // Opening the combo counts as a change even if the user keeps the current value.
        m_bDirty = true;
      }
      else if (m_oConfig.EnableLockOutServiceFlag && e.ColumnIndex == m_oDataSource.Columns[COLUMN_NAME_LCKOUTSRVFLG].Ordinal && m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK].ToString().ToUpper() == "TRUE")
      {
        // Same pattern as the package-separate branch: the combo stays marked closed until it has
        // been positioned.
        m_bChangeLckOutSrv = true;
        if (m_oSecurityMapping[e.RowIndex].ToString() == "NO") return;
        // only allow selecting the lock out service flag for accessories that have a lock out service value
        if (m_oConfig.LockOutServiceValues.RetrieveByName(dgvAccessories[COLUMN_NAME_DESC, e.RowIndex].Value.ToString()) == null)
        {
          // Rows whose description has no configured lock-out value never open this combo.
          return;
        }
        DateTime dtLastRevision = default(DateTime);
        try
        {
          dtLastRevision = DateTime.ParseExact(m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LASTREVISION].ToString(),
            this.DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture);
        }
        catch
        {
        }
        // if past the last revision then don't let it be changed
        if (dtLastRevision > DateTime.MinValue && dtLastRevision < DateTime.Today)
          return;

        if (m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LCKOUTSRVFLG].ToString().ToLower() == "true")
        {
          cboLockOutService.SelectedIndex = 1;
        }
        else
        {
          cboLockOutService.SelectedIndex = 0;
        }

        // For Sub-Assemblies form to know which row in dgvAccessories corresponds with
        //	the _cboLockOutService.
        m_bChangeLckOutSrv = false;
        m_iRow = e.RowIndex;
        int iY = (dgvAccessories.Location.Y + dgvAccessories.ColumnHeadersHeight);
        for (int i = 0; i < m_iRow; i++)
        {
          if (dgvAccessories.Rows[i].Visible)
            iY += dgvAccessories.Rows[i].Height + dgvAccessories.Rows[i].DividerHeight;
        }
        int iX = dgvAccessories.Location.X;
        for (int i = 0; i < dgvAccessories.Columns[COLUMN_NAME_LCKOUTSRVFLG].Index; i++)
        {
          if (dgvAccessories.Columns[i].Visible)
            iX += dgvAccessories.Columns[i].Width + dgvAccessories.Columns[i].DividerWidth;
        }
        iX += (dgvAccessories.Columns[COLUMN_NAME_LCKOUTSRVFLG].DividerWidth + 1);
        Point oPoint = new Point(iX, iY);
        cboLockOutService.Width = dgvAccessories.Columns[COLUMN_NAME_LCKOUTSRVFLG].Width;
        cboLockOutService.Height = dgvAccessories.Rows[m_iRow].Height;
        cboLockOutService.Location = oPoint;
        cboLockOutService.Visible = true;
        cboLockOutService.BringToFront();
        m_bDirty = true;
      }
    }


    /// <summary>
    /// Sets both the customer and manufacturer dates of m_iRow from one pick; picks made by code
    /// while m_bChangeDate is true are ignored.
    /// </summary>
    private void dpHidden_DateChanged(Object sender, EventArgs e)
    {
      if (!this.m_bChangeDate)
      {
        this.m_oDataSource.Rows[m_iRow][COLUMN_NAME_DATE] = dpHidden.Value.ToString(this.DATE_FORMAT);
        this.m_oDataSource.Rows[m_iRow][COLUMN_NAME_MFGDATE] = dpHidden.Value.ToString(this.DATE_FORMAT);
        this.m_bDirty = true;
      }
    }

    /// <summary>
    /// Changes only the manufacturer date of m_iRow.
    /// </summary>
    private void dpManufacturer_DateChanged(Object sender, EventArgs e)
    {
      if (!this.m_bChangeMfgDate)
      {
        this.m_oDataSource.Rows[m_iRow][COLUMN_NAME_MFGDATE] = dpManufacturer.Value.ToString(this.DATE_FORMAT);
        this.m_bDirty = true;
      }
    }
    /// <summary>
    /// Toggles the Check cell by hand on a click, and on a double-click through the designer
    /// wiring; the rules differ between the normal view and PO view.
    /// </summary>
    private void dgvAccessories_CellContentClick(Object sender, DataGridViewCellEventArgs e)
    {
      if (!m_bLoading)
      {
        if (e.ColumnIndex == dgvAccessories.Columns[COLUMN_NAME_CHECK].Index &&
          this.m_bLockChecks)
        {
          return;
        }
        else if (e.ColumnIndex == dgvAccessories.Columns[COLUMN_NAME_CHECK].Index && !this.m_bIsPOView)
        {
          this.m_bDirty = true;

          // A blank cell counts as unchecked, because the added Check column starts with no value.
          if (m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK].ToString() == "" || m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK].ToString().ToUpper() == "FALSE")
          {
            // Checking a row sets both dates to the minimum date and resets the flags; unchecking
            // clears both dates.
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_DATE] = m_dtMinimumDateTime.ToString(this.DATE_FORMAT);
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK] = true;
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_MFGDATE] = m_dtMinimumDateTime.ToString(this.DATE_FORMAT);
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_PKGESEP] = "False";
            if (m_oConfig.EnableLockOutServiceFlag
              && m_oConfig.LockOutServiceValues.RetrieveByName(dgvAccessories[COLUMN_NAME_DESC, e.RowIndex].Value.ToString()) != null)
            {
              m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LCKOUTSRVFLG] = "False";
            }
          }
          else
          {
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_DATE] = "";
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK] = false;
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_MFGDATE] = "";
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_PKGESEP] = "False";
            if (m_oConfig.EnableLockOutServiceFlag
              && m_oConfig.LockOutServiceValues.RetrieveByName(dgvAccessories[COLUMN_NAME_DESC, e.RowIndex].Value.ToString()) != null)
            {
              m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LCKOUTSRVFLG] = "False";
            }
          }
        }
        else if (e.ColumnIndex == dgvAccessories.Columns[COLUMN_NAME_CHECK].Index && this.m_bIsPOView)
        {
          this.m_bDirty = true;

          // In PO view only the manufacturer date is touched and the customer date is kept.
          if (m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK].ToString() == "" || m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK].ToString().ToUpper() == "FALSE")
          {
            DateTime dtLastRevision = default(DateTime);
            try
            {
              dtLastRevision = DateTime.ParseExact(m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LASTREVISION].ToString(),
                this.DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture);
            }
            catch
            {
            }
            // The manufacturer date becomes the last revision date, or else the quote's ship date;
            // if neither is set it is left as it was.
            if (dtLastRevision > DateTime.MinValue)
            {
              m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_MFGDATE] = (dtLastRevision).ToString(this.DATE_FORMAT);
            }
            else
            {
              if (m_oQuote.ShipDate > DateTime.MinValue)
              {
                m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_MFGDATE] = (m_oQuote.ShipDate).ToString(this.DATE_FORMAT);
              }
            }
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK] = true;
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_PKGESEP] = "False";
            if (m_oConfig.EnableLockOutServiceFlag
              && m_oConfig.LockOutServiceValues.RetrieveByName(dgvAccessories[COLUMN_NAME_DESC, e.RowIndex].Value.ToString()) != null)
            {
              m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LCKOUTSRVFLG] = "False";
            }
          }
          else
          {
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_MFGDATE] = "";
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_CHECK] = false;
            m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_PKGESEP] = "False";
            if (m_oConfig.EnableLockOutServiceFlag
              && m_oConfig.LockOutServiceValues.RetrieveByName(dgvAccessories[COLUMN_NAME_DESC, e.RowIndex].Value.ToString()) != null)
            {
              m_oDataSource.Rows[e.RowIndex][COLUMN_NAME_LCKOUTSRVFLG] = "False";
            }
          }
        }
      }
    }

    /// <summary>
    /// Builds the Quote's MA list from the checked rows.
    /// </summary>
    /// <returns></returns>
    public List<ManagedAccessory> QuoteManagedAccessories()
    {
      // Builds a new list on each call from the checked rows only, reading the values back from
      // the table.
      string strFormat = "";
      List<ManagedAccessory> listMA = new List<ManagedAccessory>();

      foreach (DataRow dr in m_oDataSource.Rows)
      {
        // if the ManagedAccessory id is in the list and the Check... then add it...
        if (dr[COLUMN_NAME_CHECK].ToString().ToUpper() == "TRUE")
        {
          // foreach row that is true, add that row to the list ...
          ManagedAccessory ma = new ManagedAccessory();
          // ID must parse as an int, or int.Parse throws.
          ma.ID = int.Parse(dr[COLUMN_NAME_ID].ToString());
          ma.Code = dr[COLUMN_NAME_CODE].ToString();
          strFormat = dr[COLUMN_NAME_DATE].ToString();
          // Blank dates are skipped and stay at the ManagedAccessory default, while a non-blank
          // value must match DATE_FORMAT or ParseExact throws.
          if (strFormat.Length > 0)
          {
            ma.CustomerDate = DateTime.ParseExact(strFormat, 
              this.DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture); // convert string to datetime
          }
          strFormat = dr[COLUMN_NAME_MFGDATE].ToString();
          if (strFormat.Length > 0)
          {
            ma.ManufacturerDate = DateTime.ParseExact(strFormat,
              this.DATE_FORMAT, System.Globalization.CultureInfo.CurrentCulture); // convert string to datetime
          }
          ma.Description = dr[COLUMN_NAME_DESC].ToString();
          // bool.Parse throws unless the cell holds a boolean string; the rules above keep "True"
          // or "False" in it.
          ma.PackageSeparate = bool.Parse(dr[COLUMN_NAME_PKGESEP].ToString());
          if (m_oConfig.EnableLockOutServiceFlag)
          {
            bool bIsLockedOutService = false;
            // A blank lock-out cell, used for rows with no lock-out value, becomes false.
            if (!bool.TryParse(dr[COLUMN_NAME_LCKOUTSRVFLG].ToString(), out bIsLockedOutService))
            {
              bIsLockedOutService = false;
            }
            ma.LockOutServiceFlag = bIsLockedOutService;
          }
          listMA.Add(ma);
        }


      }

      return listMA;
    }

    public void DisposeResources()
    {
      // Disposes the form and its designer components directly, without closing it first.
      Dispose(true);
    }

    /// <summary>
    /// True after any edit, or after a combo was opened, since Initialize finished.
    /// </summary>
    public bool FormDirty
    {
      get
      {
        return m_bDirty;
      }
    }

    private void StorePackageSeparate()
    {
      // Does nothing unless the combo is open; this lets CellClick call it on every click.
      if (!m_bChangePckSep)
      {
        if (cboPackageSeparate.SelectedItem != null)
        {
          // With no selection the row gets "False", so the cell always holds a value that
          // bool.Parse accepts.
          m_oDataSource.Rows[m_iRow][COLUMN_NAME_PKGESEP] = cboPackageSeparate.SelectedItem.ToString();
        }
        else
        {
          m_oDataSource.Rows[m_iRow][COLUMN_NAME_PKGESEP] = "False";
        }
        cboPackageSeparate.Visible = false;
        cboPackageSeparate.SendToBack();
        m_bChangePckSep = true;
      }
    }

    private void StoreLockOutServiceFlag()
    {
      // Returns first when the feature is off, because the lock-out column does not exist then.
      if (!m_oConfig.EnableLockOutServiceFlag)
      {
        return;
      }
      if (!m_bChangeLckOutSrv)
      {
        if (cboLockOutService.SelectedItem != null)
        {
          m_oDataSource.Rows[m_iRow][COLUMN_NAME_LCKOUTSRVFLG] = cboLockOutService.SelectedItem.ToString();
        }
        else
        {
          m_oDataSource.Rows[m_iRow][COLUMN_NAME_LCKOUTSRVFLG] = "False";
        }
        cboLockOutService.Visible = false;
        cboLockOutService.SendToBack();
        m_bChangeLckOutSrv = true;
      }
    }

    private void ToggleReadOnly(bool ReadOnly)
    {
      // Disabling the whole grid and the accept button blocks all edits; cancel stays usable.
      dgvAccessories.Enabled = !ReadOnly;
      this.btnAccept.Enabled = !ReadOnly;
      if (ReadOnly)
      {
        this.Text = FORM_HEADER + " - Read Only";
      }
      else
      {
        this.Text = FORM_HEADER;
      }
    }
    #endregion

    /// <summary>
    /// cboPackageSeparate's SelectedIndexChanged Event handler, 
    /// stores the Selected data into the dgvAccessories cell and Hides the drop-down menu.
    /// </summary>
    private void cboPackageSeparate_SelectedIndexChanged(object sender, EventArgs e)
    {
      // Read before StorePackageSeparate resets the flag, so the handler can tell a user pick from
      // a preset.
      bool bWasOpen = !m_bChangePckSep;
      StorePackageSeparate();
      if (!m_bInitializing)
      {
        m_bDirty = true;
        // A user pick with the feature on simulates a click on the same row's lock-out cell, then
        // copies this index to it. That fires the lock-out handler, which commits the flag and
        // recomputes the dates, so choosing package separate also sets lock-out the same way.
        if (m_oConfig.EnableLockOutServiceFlag && bWasOpen)
        {
          DataGridViewCellEventArgs de = new DataGridViewCellEventArgs(m_oDataSource.Columns[COLUMN_NAME_LCKOUTSRVFLG].Ordinal, m_iRow);
          this.dgvAccessories_CellClick(this.cboLockOutService, de);
          this.cboLockOutService.SelectedIndex = cboPackageSeparate.SelectedIndex;
        }
      }
    }

    /// <summary>
    /// cboLockOutService's SelectedIndexChanged Event handler, 
    /// stores the Selected data into the dgvAccessories cell and Hides the drop-down menu.
    /// </summary>
    private void cboLockOutService_SelectedIndexChanged(object sender, EventArgs e)
    {
      // Read before StoreLockOutServiceFlag clears the open state.
      bool bWasOpen = !m_bChangeLckOutSrv;
      StoreLockOutServiceFlag();
      if (!m_oConfig.EnableLockOutServiceFlag)
      {
        return;
      }
      if (!m_bInitializing)
      {
        m_bDirty = true;
      }
      // Presets made while the combo was closed stop here, so the dates change only on a user
      // pick.
      if (!bWasOpen)
      {
        return;
      }
      // Compares the combo index to SetLockOutServiceEnum values, so the item order in the combo
      // must match the enum.
      if (cboLockOutService.SelectedIndex == (int)(SetLockOutServiceEnum.LockOutService))
      {
        LockOutServiceValue lsv = m_oConfig.LockOutServiceValues.RetrieveByName(dgvAccessories[COLUMN_NAME_DESC, m_iRow].Value.ToString());
        if (lsv != null)
        {
          // Both dates of the row are set to the date that the configured lock-out value computes
          // from the quote's ship date.
          DateTime serviceShipDate = lsv.DetermineFutureLockOutServiceShipDate(m_oQuote.ShipDate);
          m_oDataSource.Rows[m_iRow][COLUMN_NAME_DATE] = serviceShipDate.ToString(this.DATE_FORMAT);
          m_oDataSource.Rows[m_iRow][COLUMN_NAME_MFGDATE] = serviceShipDate.ToString(this.DATE_FORMAT);
        }
      }
      else if (cboLockOutService.SelectedIndex == (int)(SetLockOutServiceEnum.NotLockOutService))
      {
        DateTime quoteShipDate = m_oQuote.ShipDate;
        // An unset quote ship date falls back to the current date and time, which is formatted to
        // a date only.
        if (quoteShipDate == DateTime.MinValue)
        {
          quoteShipDate = System.DateTime.Now;
        }
        m_oDataSource.Rows[m_iRow][COLUMN_NAME_DATE] = quoteShipDate.ToString(this.DATE_FORMAT);
        m_oDataSource.Rows[m_iRow][COLUMN_NAME_MFGDATE] = quoteShipDate.ToString(this.DATE_FORMAT);
      }
    }

    System.Windows.Forms.DialogResult IManagedAccessories.ShowDialog()
    {
      // Shows the form modally; the result comes from the accept or cancel button's DialogResult.
      return this.ShowDialog();

    }

    #region Windows Form Designer generated code

    private System.ComponentModel.IContainer components = null;
    private System.Windows.Forms.DataGridView dgvAccessories;
    private System.Windows.Forms.Button btnAccept;
    private System.Windows.Forms.Button btnCancel;
    private DatePicker dpHidden;
    private DatePicker dpManufacturer;
    private System.Windows.Forms.ComboBox cboPackageSeparate;
    private System.Windows.Forms.ComboBox cboLockOutService;

    /// <summary>
    /// Disposes the designer components container when disposing, then the base form.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Both single and double clicks on cells and cell content are routed to the same two handlers.
    /// The two combos are added to Controls first, which puts them above the grid in z-order. The
    /// combos use DropDownList, so only their resource items can be chosen.
    /// </summary>
    private void InitializeComponent()
    {
      System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormSeparateShipDates));
      this.dgvAccessories = new System.Windows.Forms.DataGridView();
      this.btnAccept = new System.Windows.Forms.Button();
      this.btnCancel = new System.Windows.Forms.Button();
      this.dpHidden = new DatePicker();
      this.dpManufacturer = new DatePicker();
      this.cboPackageSeparate = new System.Windows.Forms.ComboBox();
      this.cboLockOutService = new System.Windows.Forms.ComboBox();
      ((System.ComponentModel.ISupportInitialize)(this.dgvAccessories)).BeginInit();
      this.SuspendLayout();
      // 
      // dgvAccessories
      // 
      this.dgvAccessories.AllowUserToAddRows = false;
      this.dgvAccessories.AllowUserToDeleteRows = false;
      this.dgvAccessories.AllowUserToResizeColumns = false;
      this.dgvAccessories.AllowUserToResizeRows = false;
      dataGridViewCellStyle1.BackColor = System.Drawing.Color.PaleGreen;
      this.dgvAccessories.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
      resources.ApplyResources(this.dgvAccessories, "dgvAccessories");
      this.dgvAccessories.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.dgvAccessories.MultiSelect = false;
      this.dgvAccessories.Name = "dgvAccessories";
      this.dgvAccessories.RowHeadersVisible = false;
      this.dgvAccessories.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect;
      this.dgvAccessories.CellDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvAccessories_CellClick);
      this.dgvAccessories.CellContentDoubleClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvAccessories_CellContentClick);
      this.dgvAccessories.CellClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvAccessories_CellClick);
      this.dgvAccessories.CellContentClick += new System.Windows.Forms.DataGridViewCellEventHandler(this.dgvAccessories_CellContentClick);
      // 
      // btnAccept
      // 
      resources.ApplyResources(this.btnAccept, "btnAccept");
      this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
      this.btnAccept.Name = "btnAccept";
      this.btnAccept.UseVisualStyleBackColor = true;
      // 
      // btnCancel
      // 
      resources.ApplyResources(this.btnCancel, "btnCancel");
      this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
      this.btnCancel.Name = "btnCancel";
      this.btnCancel.UseVisualStyleBackColor = true;
      // 
      // dpHidden
      // 
      resources.ApplyResources(this.dpHidden, "dpHidden");
      this.dpHidden.LockExcludedDays = true;
      ((System.Windows.Forms.Control)this.dpHidden).Name = "dpHidden";
      ((System.Windows.Forms.Control)this.dpHidden).TabStop = false;
      ((System.Windows.Forms.Control)this.dpHidden).UseWaitCursor = true;
      this.dpHidden.Value = new System.DateTime(((long)(0)));
      this.dpHidden.DateChanged += new System.EventHandler(this.dpHidden_DateChanged);
      // 
      // dpManufacturer
      // 
      resources.ApplyResources(this.dpManufacturer, "dpManufacturer");
      this.dpManufacturer.LockExcludedDays = true;
      ((System.Windows.Forms.Control)this.dpManufacturer).Name = "dpManufacturer";
      ((System.Windows.Forms.Control)this.dpManufacturer).TabStop = false;
      ((System.Windows.Forms.Control)this.dpManufacturer).UseWaitCursor = true;
      this.dpManufacturer.Value = new System.DateTime(((long)(0)));
      this.dpManufacturer.DateChanged += new System.EventHandler(this.dpManufacturer_DateChanged);
      // 
      // cboPackageSeparate
      // 
      this.cboPackageSeparate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.cboPackageSeparate.FormattingEnabled = true;
      this.cboPackageSeparate.Items.AddRange(new object[] {
            resources.GetString("cboPackageSeparate.Items"),
            resources.GetString("cboPackageSeparate.Items1")});
      resources.ApplyResources(this.cboPackageSeparate, "cboPackageSeparate");
      this.cboPackageSeparate.Name = "cboPackageSeparate";
      this.cboPackageSeparate.SelectedIndexChanged += new System.EventHandler(this.cboPackageSeparate_SelectedIndexChanged);
      // 
      // cboLockOutService
      // 
      this.cboLockOutService.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.cboLockOutService.FormattingEnabled = true;
      this.cboLockOutService.Items.AddRange(new object[] {
            resources.GetString("cboLockOutService.Items"),
            resources.GetString("cboLockOutService.Items1")});
      resources.ApplyResources(this.cboLockOutService, "cboLockOutService");
      this.cboLockOutService.Name = "cboLockOutService";
      this.cboLockOutService.SelectedIndexChanged += new System.EventHandler(this.cboLockOutService_SelectedIndexChanged);
      // 
      // FormSeparateShipDates
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.cboLockOutService);
      this.Controls.Add(this.cboPackageSeparate);
      this.Controls.Add(this.dgvAccessories);
      this.Controls.Add(this.btnAccept);
      this.Controls.Add(this.btnCancel);
      this.Controls.Add(this.dpHidden);
      this.Controls.Add(this.dpManufacturer);
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.Name = "FormSeparateShipDates";
      ((System.ComponentModel.ISupportInitialize)(this.dgvAccessories)).EndInit();
      this.ResumeLayout(false);
    }

    #endregion

  }

}
