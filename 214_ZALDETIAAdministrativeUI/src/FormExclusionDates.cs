/*
 * Shows a two-month calendar with the stored exclusion dates shaded, plus a panel for adding dates
 * either one at a time or over a range limited to chosen weekdays. The constructor only builds the
 * controls. Initialize must be called before the form is used, because it creates the
 * BusinessLogic_FormExclusionDates object, gives it the application object and loads the dates.
 * The Add button passes the panel's values to that object. LoadExclusionDates then re-reads all
 * dates, gives the fresh list to the business object and rebuilds the calendar's day styles.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using MindFusion.Scheduling.WinForms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.AdministrativeUI
{
  /// <summary>
  /// Summary description for FormExclusionDates.
  /// </summary>
  public class FormExclusionDates : System.Windows.Forms.Form
  {
    #region Constants
    /// <summary>
    /// Created in the constructor and tied to one help page in the help file, the same way as the
    /// list form.
    /// </summary>
    private System.Windows.Forms.HelpProvider hpHelpProvider;
    private const string HELP_FILE_NAME = "CenterPoint.chm";
    private const string HELP_FILE_TOPIC = @"CenterPoint/The_Tools_Menu/Setup_Exclusion_Dates.htm";
    #endregion

    #region Private Members
    /// <summary>
    /// Source of RemoteDataAccessSQL; it stays null until Initialize runs.
    /// </summary>
    private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
    /// <summary>
    /// Latest result of GetAllExcludedDates, shared with m_oBL so that both use the same list.
    /// </summary>
    private ExcludedDatesList m_oExclusionDatesList;
    private System.ComponentModel.IContainer components;
    private MindFusion.Scheduling.WinForms.Calendar mfMonth;
    private System.Windows.Forms.DateTimePicker dtpTo;
    private System.Windows.Forms.GroupBox grpDays;
    private System.Windows.Forms.CheckBox chkSaturday;
    private System.Windows.Forms.CheckBox chkFriday;
    private System.Windows.Forms.CheckBox chkThursday;
    private System.Windows.Forms.CheckBox chkWednesday;
    private System.Windows.Forms.CheckBox chkTuesday;
    private System.Windows.Forms.CheckBox chkMonday;
    private System.Windows.Forms.CheckBox chkSunday;
    private System.Windows.Forms.Label lblTo;
    private System.Windows.Forms.Label lblDateType;
    private System.Windows.Forms.RadioButton optInclude;
    private System.Windows.Forms.ComboBox cboDateType;
    private System.Windows.Forms.DateTimePicker dtpFrom;
    private System.Windows.Forms.RadioButton optExclude;
    private System.Windows.Forms.Label lblFrom;
    private System.Windows.Forms.Button btnAdd;
    /// <summary>
    /// Does the actual adding from the panel's values; it is created in Initialize, not in the
    /// constructor.
    /// </summary>
    private BusinessLogic_FormExclusionDates m_oBL;


    #endregion

    #region Constructor

    /// <summary>
    /// Builds the controls and the help wiring only; no data is loaded until Initialize.
    /// </summary>
    public FormExclusionDates()
    {
      //
      // Required for Windows Form Designer support
      //
      this.InitializeComponent();
      this.hpHelpProvider = new HelpProvider();
      this.HelpButton = true;
      this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
      this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
      this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
      this.hpHelpProvider.SetShowHelp(this, true);
    }
    #endregion
    #region Public Methods
    /// <summary>
    /// Call once before showing the form: LoadExclusionDates and btnAdd_Click both use m_oBL and
    /// m_oAppObject, which are set only here.
    /// </summary>
    public void Initialize(clsApplicationObject AppObject, Icon AppIcon)
    {
      this.m_oBL = new BusinessLogic_FormExclusionDates();
      this.m_oBL.AppObject = AppObject;
      this.m_oAppObject = AppObject;
      this.Icon = AppIcon;

      // Between BeginInit and EndInit the calendar moves to today, selects today, turns off user
      // selection and mutes its tooltip. Invalidate then forces a redraw with these settings.
      this.mfMonth.BeginInit();
      this.mfMonth.Date = System.DateTime.Today;
      this.mfMonth.Selection.Set(System.DateTime.Today);
      this.mfMonth.Selection.Enabled = MindFusion.Scheduling.WinForms.State.No;
      this.mfMonth.ToolTip.Active = false;
      this.mfMonth.EndInit();
      this.mfMonth.Invalidate();

      LoadExclusionDates();
      // The combo starts at -1, so setting index 0 raises SelectedIndexChanged, which hides the
      // range controls for single-date mode.
      cboDateType.SelectedIndex = 0;
    }
    #endregion
    #region Private Methods
    /// <summary>
    /// Rebuilds the calendar's day styles from every stored exclusion date, not just the visible
    /// month, and makes today's header bold whether or not today is excluded.
    /// </summary>
    private void LoadExclusionDates()
    {
      DateTime dtStart = DateTime.MinValue;
      DateTime dtEnd = DateTime.MinValue;
      dtStart = this.mfMonth.Date;

      dtStart = new DateTime(dtStart.Year, dtStart.Month, 1);
      dtEnd = new DateTime(dtStart.Year, dtStart.Month, DateTime.DaysInMonth(dtStart.Year, dtStart.Month));
      // The fresh list is also handed to m_oBL, so its next add works from current data.
      m_oExclusionDatesList = m_oAppObject.RemoteDataAccessSQL.GetAllExcludedDates();
      m_oBL.ExcludedDatesList = m_oExclusionDatesList;
      this.mfMonth.BeginInit();
      // Clearing first drops the styles of dates deleted since the last load.
      this.mfMonth.DayStyles.Clear();
      this.mfMonth.Culture = System.Globalization.CultureInfo.CurrentCulture;
      bool foundToday = false;
      foreach (ExcludedDates exDate in m_oExclusionDatesList)
      {
        MindFusion.Scheduling.WinForms.DateStyle dateStyle = new DateStyle();
        // Each excluded day gets its own style covering just that day (From equals To), filled
        // with a brush built from a serialized string.
        dateStyle.Style.Brush = MindFusion.Drawing.GraphicObject.Deserialize("l:270;#FFF08080;#FFFFFFFF;0;0;0;0;") as MindFusion.Drawing.Brush;
        dateStyle.From = exDate.ExcludedDay;
        dateStyle.To = exDate.ExcludedDay;
        // Only an ExcludedDay exactly equal to DateTime.Today, time part included, counts as
        // today.
        if (dateStyle.From.CompareTo(DateTime.Today) == 0)
        {
          dateStyle.Style.HeaderFont = new Font(this.mfMonth.ItemSettings.Style.HeaderFont, FontStyle.Bold);
          foundToday = true;
        }
        mfMonth.DayStyles.Add(dateStyle);
      }
      // If today is not in the list, a separate style is added for today with a bold header and no
      // brush. If today is excluded, the bold font was already put on its shaded style above, so
      // today ends up with one style, not two.
      if (!foundToday)
      {
        MindFusion.Scheduling.WinForms.DateStyle dateStyle = new DateStyle();
        dateStyle.From = System.DateTime.Today;
        dateStyle.To = System.DateTime.Today;
        dateStyle.Style.HeaderFont = new Font(this.mfMonth.ItemSettings.Style.HeaderFont, FontStyle.Bold);
        mfMonth.DayStyles.Add(dateStyle);
      }
      this.mfMonth.EndInit();
    }
    #endregion

    #region Event Handlers
    /// <summary>
    /// Shows a wait cursor while m_oBL adds the dates and the calendar is rebuilt.
    /// </summary>
    private void btnAdd_Click(object sender, System.EventArgs e)
    {
      this.Cursor = Cursors.WaitCursor;

      // Passes the mode index, both picker dates with their time removed by .Date, whether Exclude
      // is chosen, and the seven weekday boxes starting with Sunday.
      m_oBL.AddClickEvent(this.cboDateType.SelectedIndex, dtpFrom.Value.Date, dtpTo.Value.Date, optExclude.Checked, chkSunday.Checked, chkMonday.Checked, chkTuesday.Checked,
                          chkWednesday.Checked, chkThursday.Checked, chkFriday.Checked, chkSaturday.Checked);

      this.LoadExclusionDates();
      this.Cursor = Cursors.Default;
    }

    /// <summary>
    /// Index 0 shows a single date picker labelled "Date:". Index 1 shows the To picker and the
    /// weekday boxes for a range.
    /// </summary>
    private void cboDateType_SelectedIndexChanged(object sender, System.EventArgs e)
    {
      if (this.cboDateType.SelectedIndex == 0)
      {
        this.grpDays.Visible = false;
        this.lblTo.Visible = false;
        this.dtpTo.Visible = false;
        this.lblFrom.Text = "Date:";
      }
      else if (this.cboDateType.SelectedIndex == 1)
      {
        this.grpDays.Visible = true;
        this.lblTo.Visible = true;
        this.dtpTo.Visible = true;
        this.lblFrom.Text = "From:";
        // Starts the range as a single day rather than keeping whatever To held before.
        this.dtpTo.Value = this.dtpFrom.Value;
      }
    }

    #region Calendar Events

    /// <summary>
    /// A left click on a day outside the calendar's current month moves the calendar to that day;
    /// other clicks change nothing.
    /// </summary>
    private void mfMonth_DateClick(object sender, ResourceDateEventArgs e)
    {
      if (e.Button == System.Windows.Forms.MouseButtons.Left)
      {
        if (this.mfMonth.Date.Month != e.Date.Month)
        {
          this.mfMonth.Date = e.Date;
        }
      }
    }
    #endregion
    #endregion



    #region Windows Form Designer generated code
    /// <summary> 
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
      // components is disposed only on an explicit Dispose; the base call runs in both cases.
      if (disposing)
      {
        if (this.components != null)
        {
          this.components.Dispose();
        }
      }
      base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormExclusionDates));
            this.mfMonth = new MindFusion.Scheduling.WinForms.Calendar();
            this.dtpTo = new System.Windows.Forms.DateTimePicker();
            this.grpDays = new System.Windows.Forms.GroupBox();
            this.chkSaturday = new System.Windows.Forms.CheckBox();
            this.chkFriday = new System.Windows.Forms.CheckBox();
            this.chkThursday = new System.Windows.Forms.CheckBox();
            this.chkWednesday = new System.Windows.Forms.CheckBox();
            this.chkTuesday = new System.Windows.Forms.CheckBox();
            this.chkMonday = new System.Windows.Forms.CheckBox();
            this.chkSunday = new System.Windows.Forms.CheckBox();
            this.lblTo = new System.Windows.Forms.Label();
            this.lblDateType = new System.Windows.Forms.Label();
            this.optInclude = new System.Windows.Forms.RadioButton();
            this.cboDateType = new System.Windows.Forms.ComboBox();
            this.dtpFrom = new System.Windows.Forms.DateTimePicker();
            this.optExclude = new System.Windows.Forms.RadioButton();
            this.lblFrom = new System.Windows.Forms.Label();
            this.btnAdd = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.mfMonth)).BeginInit();
            this.grpDays.SuspendLayout();
            this.SuspendLayout();
            // 
            // mfMonth
            // 
            this.mfMonth.CurrentTime = new System.DateTime(2008, 4, 13, 0, 0, 0, 0);
            this.mfMonth.Date = new System.DateTime(2008, 4, 17, 0, 0, 0, 0);
            this.mfMonth.DateTimeFormat = ((System.Globalization.DateTimeFormatInfo)(resources.GetObject("mfMonth.DateTimeFormat")));
            this.mfMonth.EndDate = new System.DateTime(2008, 8, 27, 0, 0, 0, 0);
            resources.ApplyResources(this.mfMonth, "mfMonth");
            this.mfMonth.MonthRangeSettings.MonthsPerRow = 1;
            this.mfMonth.MonthRangeSettings.NumberOfMonths = 2;
            this.mfMonth.MonthRangeSettings.ScrollInterval = 1;
            this.mfMonth.MonthRangeSettings.VisibleRows = 2;
            this.mfMonth.Name = "mfMonth";
            this.mfMonth.Selection.AllowMultiple = MindFusion.Scheduling.WinForms.State.No;
            this.mfMonth.ShowToolTips = true;
            this.mfMonth.Theme = MindFusion.Scheduling.WinForms.ThemeType.Office;
            this.mfMonth.DateClick += new MindFusion.Scheduling.WinForms.ResourceDateEventHandler(this.mfMonth_DateClick);
            // 
            // dtpTo
            // 
            this.dtpTo.Checked = false;
            this.dtpTo.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtpTo, "dtpTo");
            this.dtpTo.Name = "dtpTo";
            // 
            // grpDays
            // 
            this.grpDays.Controls.Add(this.chkSaturday);
            this.grpDays.Controls.Add(this.chkFriday);
            this.grpDays.Controls.Add(this.chkThursday);
            this.grpDays.Controls.Add(this.chkWednesday);
            this.grpDays.Controls.Add(this.chkTuesday);
            this.grpDays.Controls.Add(this.chkMonday);
            this.grpDays.Controls.Add(this.chkSunday);
            resources.ApplyResources(this.grpDays, "grpDays");
            this.grpDays.Name = "grpDays";
            this.grpDays.TabStop = false;
            // 
            // chkSaturday
            // 
            resources.ApplyResources(this.chkSaturday, "chkSaturday");
            this.chkSaturday.Name = "chkSaturday";
            this.chkSaturday.UseVisualStyleBackColor = true;
            // 
            // chkFriday
            // 
            resources.ApplyResources(this.chkFriday, "chkFriday");
            this.chkFriday.Name = "chkFriday";
            this.chkFriday.UseVisualStyleBackColor = true;
            // 
            // chkThursday
            // 
            resources.ApplyResources(this.chkThursday, "chkThursday");
            this.chkThursday.Name = "chkThursday";
            this.chkThursday.UseVisualStyleBackColor = true;
            // 
            // chkWednesday
            // 
            resources.ApplyResources(this.chkWednesday, "chkWednesday");
            this.chkWednesday.Name = "chkWednesday";
            this.chkWednesday.UseVisualStyleBackColor = true;
            // 
            // chkTuesday
            // 
            resources.ApplyResources(this.chkTuesday, "chkTuesday");
            this.chkTuesday.Name = "chkTuesday";
            this.chkTuesday.UseVisualStyleBackColor = true;
            // 
            // chkMonday
            // 
            resources.ApplyResources(this.chkMonday, "chkMonday");
            this.chkMonday.Name = "chkMonday";
            this.chkMonday.UseVisualStyleBackColor = true;
            // 
            // chkSunday
            // 
            resources.ApplyResources(this.chkSunday, "chkSunday");
            this.chkSunday.Name = "chkSunday";
            this.chkSunday.UseVisualStyleBackColor = true;
            // 
            // lblTo
            // 
            resources.ApplyResources(this.lblTo, "lblTo");
            this.lblTo.Name = "lblTo";
            // 
            // lblDateType
            // 
            resources.ApplyResources(this.lblDateType, "lblDateType");
            this.lblDateType.Name = "lblDateType";
            // 
            // optInclude
            // 
            resources.ApplyResources(this.optInclude, "optInclude");
            this.optInclude.Checked = true;
            this.optInclude.Name = "optInclude";
            this.optInclude.TabStop = true;
            this.optInclude.UseVisualStyleBackColor = true;
            // 
            // cboDateType
            // 
            this.cboDateType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboDateType.FormattingEnabled = true;
            this.cboDateType.Items.AddRange(new object[] {
            resources.GetString("cboDateType.Items"),
            resources.GetString("cboDateType.Items1")});
            resources.ApplyResources(this.cboDateType, "cboDateType");
            this.cboDateType.Name = "cboDateType";
            this.cboDateType.SelectedIndexChanged += new System.EventHandler(this.cboDateType_SelectedIndexChanged);
            // 
            // dtpFrom
            // 
            this.dtpFrom.Checked = false;
            this.dtpFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            resources.ApplyResources(this.dtpFrom, "dtpFrom");
            this.dtpFrom.Name = "dtpFrom";
            // 
            // optExclude
            // 
            resources.ApplyResources(this.optExclude, "optExclude");
            this.optExclude.Name = "optExclude";
            this.optExclude.UseVisualStyleBackColor = true;
            // 
            // lblFrom
            // 
            resources.ApplyResources(this.lblFrom, "lblFrom");
            this.lblFrom.Name = "lblFrom";
            // 
            // btnAdd
            // 
            resources.ApplyResources(this.btnAdd, "btnAdd");
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.UseVisualStyleBackColor = true;
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            // 
            // FormExclusionDates
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.dtpTo);
            this.Controls.Add(this.btnAdd);
            this.Controls.Add(this.lblFrom);
            this.Controls.Add(this.mfMonth);
            this.Controls.Add(this.grpDays);
            this.Controls.Add(this.lblDateType);
            this.Controls.Add(this.optInclude);
            this.Controls.Add(this.cboDateType);
            this.Controls.Add(this.dtpFrom);
            this.Controls.Add(this.optExclude);
            this.Controls.Add(this.lblTo);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormExclusionDates";
            ((System.ComponentModel.ISupportInitialize)(this.mfMonth)).EndInit();
            this.grpDays.ResumeLayout(false);
            this.grpDays.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

    }
    #endregion
  }
}
