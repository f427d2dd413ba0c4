/*
 * A dialog that lets the user pick a new work order completion date, or a load date in its second
 * mode, and choose how start dates are recalculated. The full constructor stores data access,
 * configuration, work order IDs and the current master schedule. The short constructor only sets
 * up the picker and can hide the radio buttons and show a notes box. On Accept in completion-date
 * mode, btnOK_Click first fills a per-work-order day-shift dictionary. If the warning is enabled,
 * it then tests shifted assembly start dates against the buffered plan ship date, and only after
 * that records the overall shift and closes with OK.
 */
using System;
using System.Drawing;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.SchedulerNET;
using ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised;
using ZALDETIA.ApplicationObject;


namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
	/// <summary>
	/// Summary description for FormChangeCompletion.
	/// </summary>
	public class FormChangeCompletion : System.Windows.Forms.Form
	{
        /// <summary>
        /// The help file and topic are attached to the form in both constructors, so F1 and the
        /// caption help button open this topic.
        /// </summary>
        private string HELP_FILE_NAME = "CalnoVio.chm";
        private string HELP_FILE_TOPIC = "CalnoVio/Schedules_Module/Work_Order_Completion_Date_Form.htm";

        /// <summary>
        /// Holds the last value given to SetText, which also sets the label and the caption.
        /// </summary>
        private string mSetText = string.Empty;
        private System.Windows.Forms.HelpProvider hpHelpProvider;
		private System.Windows.Forms.Button btnCancel;
		private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Label lblMain;
        private System.Windows.Forms.RadioButton radioNone;
        private System.Windows.Forms.RadioButton radioPending;
        private System.Windows.Forms.RadioButton radioAll;
		private System.Windows.Forms.DateTimePicker dtCompletionDate;


        private System.DateTime m_dtInitialCompleteDate;
        private SchedulerConfiguration m_oSchedConfig;
        private BaseDataAccess m_oDataAccess;
        private List<string> m_alWorkOrderIDs;
        /// <summary>
        /// Maps each work order ID to its own whole-day shift. It is cleared and rebuilt on every
        /// Accept in completion-date mode, and DaysChangedByWO hands it to callers.
        /// </summary>
        private Dictionary<string, int> dcNumDaysChangedByWO = new Dictionary<string, int>();
        private MasterSchedule m_oCurrentMasterSchedule;
        /// <summary>
        /// Stays zero unless Accept passes the start-date checks in completion-date mode.
        /// </summary>
        private int m_iNumDaysChanged;
        private clsApplicationObject m_clsAppObject;
        private bool m_bIsWorkOrderViewTag;
        /// <summary>
        /// When true, a start-date conflict only asks for confirmation. When false, the conflict
        /// blocks Accept.
        /// </summary>
        private bool m_bOverrideStartDateCheck = false;
        private System.Windows.Forms.TextBox txtCommunicationNotes;
        private System.Windows.Forms.Label lblCommunicationNotes;
        private System.Windows.Forms.ToolTip ttTooltip;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;
        
        /// <summary>
        /// Completion-date mode: the collaborators stored here are needed by btnOK_Click and
        /// UpdateNumDaysChangedByWO.
        /// </summary>
        public FormChangeCompletion(System.Drawing.Icon icon, System.DateTime completionDate, BaseDataAccess oDataAccess, SchedulerConfiguration oConfig, clsApplicationObject clsAppObject, List<string> alWorkOrderIDs, ArrayList items, MasterSchedule currentMasterSchedule, bool isWorkOrderViewTag)
		{
			InitializeComponent();

            // Sets the help file topic
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

			m_oDataAccess = oDataAccess;
			m_oSchedConfig = oConfig;
			m_dtInitialCompleteDate = completionDate;
            m_alWorkOrderIDs = alWorkOrderIDs;
            m_clsAppObject = clsAppObject;
            m_oCurrentMasterSchedule = currentMasterSchedule;
            m_bIsWorkOrderViewTag = isWorkOrderViewTag;
            // The override permission is read once, when the form is built, not when Accept is
            // pressed.
            m_bOverrideStartDateCheck = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPScheduleCanOverrideStartDateCheck");

			this.Icon = icon;

            // set the start date radio buttons
            radioNone.Checked = true;

			// Set the default date to 
			// 1. If the form is opened from a Work Order, show the current completion date in the date picker
			// 2. Show today's date as default
			if (completionDate != System.DateTime.MinValue)
			{
				// DateTime.MinValue means "no date given", so the picker falls back to today.
				dtCompletionDate.Value = completionDate;
			}
			else
			{
				dtCompletionDate.Value = System.DateTime.Today;
			}
            // The designer client height is 227. Shrinking the form cuts off the hidden notes
            // area, and the bottom-anchored buttons move up with the bottom edge.
            this.Height = 165;
		}

        /// <summary>
        /// Sets the label to "value: " and the caption to "Work Order value". Because btnOK_Click
        /// compares the caption with the default completion-date text, calling this skips the shift
        /// calculation and the start-date checks.
        /// </summary>
        public string SetText
        {
            set{
                this.mSetText = value;
                this.lblMain.Text = "{0}: ";
                lblMain.Text = String.Format(lblMain.Text, this.mSetText);
                this.Text = "Work Order {0}";
                this.Text = String.Format(this.Text, this.mSetText);
            }
        }

        public string CommunicationNotes
        {
            get { return txtCommunicationNotes.Text; }
        }

        /// <summary>
        /// This constructor stores no data access, configuration or work order list. With
        /// bCallLoadDate it becomes a load-date dialog whose caption also makes btnOK_Click skip
        /// the completion-date branch.
        /// </summary>
        public FormChangeCompletion(System.Drawing.Icon icon, System.DateTime completionDate, bool bCallLoadDate, bool ShowCommunicationNotes)
        {
            InitializeComponent();

            // Sets the help file topic
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;

            // set the start date radio buttons
            radioNone.Checked = true;

            // Set the default date to 
            // 1. If the form is opened from a Work Order, show the current completion date in the date picker
            // 2. Show today's date as default
            if (completionDate != System.DateTime.MinValue)
            {
                dtCompletionDate.Value = completionDate;
            }
            else
            {
                dtCompletionDate.Value = System.DateTime.Today;
            }

            if (bCallLoadDate)
            {
                radioNone.Visible = false;
                radioAll.Visible = false;
                radioPending.Visible = false;
                lblMain.Text = "Load Date:";
                this.Text = "Work Order Load Date";
                if (ShowCommunicationNotes)
                {
                    // Height 173 is tall enough to show the notes label and box under the date
                    // picker.
                    this.Height = 173;
                    lblCommunicationNotes.Visible = true;
                    txtCommunicationNotes.Visible = true;
                }
                else
                {
                    // With no notes, the form shrinks to 100. The buttons are then placed at Top
                    // 40 directly, just below the picker.
                    this.Height = 100;
                    btnOK.Top = 40;
                    btnCancel.Top = 40;
                }
            }
        }

        /// <summary>
        /// Hooked to both the notes label and the notes box, so hovering either shows the same
        /// hint.
        /// </summary>
        private void CommunicationNotes_MouseHover(object sender, System.EventArgs e)
        {
            ttTooltip.SetToolTip((Control)sender, "Enter notes that may be shown in the report sent to the customer notifying them of the ship date change.");
        }

		// Returns the value of the radio button that was checked
        public StartDateRecalculation startDateRecalculation
        {
            get
            {
                // Any state other than All or None, including nothing checked, reads as
                // Pending.
                if (radioAll.Checked) { return StartDateRecalculation.All; }
                if (radioNone.Checked) { return StartDateRecalculation.None; }
                return StartDateRecalculation.Pending;
            }
        }

        // Returns the value selected in the date picker
        public System.DateTime CompletionDate
		{
            get { return dtCompletionDate.Value; }
		}

		// Returns the number of days completion date was shifted by
        public int DaysChanged
		{
            // Set from the picker against the initial date, not per work order. See
            // DaysChangedByWO for the per-order shifts.
            get { return m_iNumDaysChanged; }
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null ) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.dtCompletionDate = new System.Windows.Forms.DateTimePicker();
            this.lblMain = new System.Windows.Forms.Label();
            this.radioNone = new System.Windows.Forms.RadioButton();
            this.radioPending = new System.Windows.Forms.RadioButton();
            this.radioAll = new System.Windows.Forms.RadioButton();
            this.txtCommunicationNotes = new System.Windows.Forms.TextBox();
            this.lblCommunicationNotes = new System.Windows.Forms.Label();
            this.ttTooltip = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(255, 198);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 23);
            this.btnCancel.TabIndex = 11;
            this.btnCancel.Text = "Cancel";
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.Location = new System.Drawing.Point(174, 198);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(75, 23);
            this.btnOK.TabIndex = 10;
            this.btnOK.Text = "Accept";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // dtCompletionDate
            // 
            this.dtCompletionDate.Location = new System.Drawing.Point(130, 9);
            this.dtCompletionDate.Name = "dtCompletionDate";
            this.dtCompletionDate.Size = new System.Drawing.Size(200, 20);
            this.dtCompletionDate.TabIndex = 7;
            // 
            // lblMain
            // 
            this.lblMain.AutoSize = true;
            this.lblMain.Location = new System.Drawing.Point(8, 9);
            this.lblMain.Name = "lblMain";
            this.lblMain.Size = new System.Drawing.Size(88, 13);
            this.lblMain.TabIndex = 6;
            this.lblMain.Text = "Completion Date:";
            // 
            // radioNone
            // 
            this.radioNone.AutoSize = true;
            this.radioNone.Location = new System.Drawing.Point(130, 35);
            this.radioNone.Name = "radioNone";
            this.radioNone.Size = new System.Drawing.Size(151, 17);
            this.radioNone.TabIndex = 12;
            this.radioNone.Text = "Don\'t recalulate start dates";
            // 
            // radioPending
            // 
            this.radioPending.AutoSize = true;
            this.radioPending.Location = new System.Drawing.Point(130, 59);
            this.radioPending.Name = "radioPending";
            this.radioPending.Size = new System.Drawing.Size(175, 17);
            this.radioPending.TabIndex = 13;
            this.radioPending.Text = "Recalculate pending start dates";
            // 
            // radioAll
            // 
            this.radioAll.AutoSize = true;
            this.radioAll.Location = new System.Drawing.Point(130, 83);
            this.radioAll.Name = "radioAll";
            this.radioAll.Size = new System.Drawing.Size(147, 17);
            this.radioAll.TabIndex = 14;
            this.radioAll.Text = "Recalculate all start dates";
            // 
            // txtCommunicationNotes
            // 
            this.txtCommunicationNotes.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.txtCommunicationNotes.Location = new System.Drawing.Point(130, 114);
            this.txtCommunicationNotes.MaxLength = 150;
            this.txtCommunicationNotes.Multiline = true;
            this.txtCommunicationNotes.Name = "txtCommunicationNotes";
            this.txtCommunicationNotes.Size = new System.Drawing.Size(200, 76);
            this.txtCommunicationNotes.TabIndex = 16;
            this.txtCommunicationNotes.Visible = false;
            this.txtCommunicationNotes.MouseHover += new System.EventHandler(this.CommunicationNotes_MouseHover);
            // 
            // lblCommunicationNotes
            // 
            this.lblCommunicationNotes.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.lblCommunicationNotes.AutoSize = true;
            this.lblCommunicationNotes.Location = new System.Drawing.Point(8, 117);
            this.lblCommunicationNotes.Name = "lblCommunicationNotes";
            this.lblCommunicationNotes.Size = new System.Drawing.Size(111, 13);
            this.lblCommunicationNotes.TabIndex = 15;
            this.lblCommunicationNotes.Text = "Communication notes:";
            this.lblCommunicationNotes.Visible = false;
            this.lblCommunicationNotes.MouseHover += new System.EventHandler(this.CommunicationNotes_MouseHover);
            // 
            // FormChangeCompletion
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(342, 227);
            this.Controls.Add(this.txtCommunicationNotes);
            this.Controls.Add(this.lblCommunicationNotes);
            this.Controls.Add(this.radioAll);
            this.Controls.Add(this.radioPending);
            this.Controls.Add(this.radioNone);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.dtCompletionDate);
            this.Controls.Add(this.lblMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormChangeCompletion";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Work Order Completion Date";
            this.ResumeLayout(false);
            this.PerformLayout();

		}
		#endregion

        #region Event Handlers

        /// <summary>
        /// The Accept button has no DialogResult of its own, so each early return here leaves the
        /// dialog open for the user to change the date.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            // The completion-date branch runs only while the caption is the designer default.
            // Load-date mode and SetText change the caption, so in those cases the handler just
            // closes with OK.
            if (this.Text == "Work Order Completion Date")
            {
                // This must run first, because the checks below look up each work order's shift in
                // dcNumDaysChangedByWO.
                UpdateNumDaysChangedByWO();

                // TimeSpan.Days truncates toward zero. For example, a picked 12 Mar 15:00 minus an
                // initial 10 Mar 00:00 is 2.625 days, which gives 2.
                TimeSpan oDifferenceInDays = dtCompletionDate.Value.Subtract(m_dtInitialCompleteDate);
                bool boolErrorTriggered = false;

                if (m_oSchedConfig.EnableChangeStartWarning)
                {
                    foreach (string strWorkOrderID in m_alWorkOrderIDs)
                    {
                        WorkOrder oWorkOrder = m_oDataAccess.GetWorkOrderByWorkOrderID(strWorkOrderID);

                        DateTime dateShipDateWithBuffer = oWorkOrder.PlanShipDate;

                        // A ship date of MinValue or MaxValue counts as unplanned, so that work
                        // order is never flagged.
                        if (oWorkOrder.PlanShipDate != DateTime.MinValue && oWorkOrder.PlanShipDate != DateTime.MaxValue)
                        {
                            // For example, a ship date of 20 Mar with a 2-day buffer gives 18 Mar.
                            // A shifted start on 18 Mar or later triggers the warning, because the
                            // test is >=.
                            dateShipDateWithBuffer = oWorkOrder.PlanShipDate.AddDays(-m_oSchedConfig.ShipDateBufferDays);
                            // Here a single assembly start date for the current schedule is
                            // tested. The other path tests every assembly start date of the work
                            // order.
                            if (m_bIsWorkOrderViewTag)
                            {
                                DateTime dateOriginalStartDate = DateTime.MinValue;
                                DateTime dateAssemblyStartDate = DateTime.MinValue;
                                // The ref assembly ID is seeded according to the schema flag
                                // before the lookup fills the start information.
                                string strThisScheduleAssemblyID = "0";
                                if (!m_oSchedConfig.UseFENMEROSchema)
                                {
                                    Guid blankGuid = new Guid();
                                    strThisScheduleAssemblyID = blankGuid.ToString();
                                }

                                m_oDataAccess.GetWorkOrderToScheduleStartInfo(strWorkOrderID, m_oCurrentMasterSchedule.ScheduleID, ref dateAssemblyStartDate, ref strThisScheduleAssemblyID, ref dateOriginalStartDate);

                                DateTime curAssemblyDate = DateTime.MinValue;
                                // With no assembly start date, curAssemblyDate stays MinValue,
                                // which is below any real buffered ship date, so no warning is
                                // raised.
                                if (dateAssemblyStartDate != DateTime.MinValue)
                                {
                                    int iNumDaysChanged = dcNumDaysChangedByWO[strWorkOrderID];
                                    curAssemblyDate = dateAssemblyStartDate.AddDays(Convert.ToDouble(iNumDaysChanged.ToString()));
                                }

                                if (curAssemblyDate.Date >= dateShipDateWithBuffer.Date)
                                {
                                    boolErrorTriggered = true;
                                    // This break leaves the work order loop at the first conflict,
                                    // since the flag alone decides the outcome.
                                    break;
                                }
                            }
                            else
                            {
                                List<DateTime> alOriginalStartDates = m_oDataAccess.GetAssemblyStartDatesByWorkOrderID(strWorkOrderID);
                                foreach (DateTime dateAssemblyStartDate in alOriginalStartDates)
                                {
                                    DateTime curStartDate = DateTime.MinValue;
                                    if (dateAssemblyStartDate != DateTime.MinValue)
                                    {
                                        curStartDate = dateAssemblyStartDate.AddDays(Convert.ToDouble(dcNumDaysChangedByWO[strWorkOrderID].ToString()));
                                    }

                                    if (curStartDate.Date >= dateShipDateWithBuffer.Date)
                                    {
                                        boolErrorTriggered = true;
                                        // This break leaves only the inner start-date loop. The
                                        // outer loop goes on to the next work order, but the flag
                                        // stays set.
                                        break;
                                    }
                                }
                            }

                        }
                    }

                    // With override permission, answering Yes falls through to record the shift
                    // and close. No keeps the dialog open.
                    if (boolErrorTriggered && m_bOverrideStartDateCheck)
                    {
                        if (ZALDETIABox.Show("Recalculating the start dates will cause one or more of the assembly start dates to occur on or after the plan ship date. Do you want to continue?",
                            "Start Date Warning", System.Windows.Forms.MessageBoxButtons.YesNo, SystemIcons.Exclamation) == DialogResult.No)
                        {
                            return;
                        }
                    }
                    else if (boolErrorTriggered)
                    {
                        // Without the permission, the conflict is reported and Accept is refused.
                        ZALDETIABox.Show("Recalculating the start dates would cause one or more of the assembly start dates to occur on or after the plan ship date.",
                            "Start Date Warning", System.Windows.Forms.MessageBoxButtons.OK, SystemIcons.Error);

                        return;
                    }

                }

                // This is reached only when no conflict was found, the warning is disabled, or the
                // user confirmed the override.
                m_iNumDaysChanged = oDifferenceInDays.Days;
            }
            this.DialogResult = DialogResult.OK;
        }
        #endregion Event Handlers

        #region Public Properties and Methods

        /// <summary>
        /// Returns the live dictionary, not a copy. It holds values only after an Accept in
        /// completion-date mode.
        /// </summary>
        public Dictionary<string, int> DaysChangedByWO
        {
            get { return dcNumDaysChangedByWO; }
        }

        #endregion Public Properties and Methods

        /// <summary>  
        /// This method is used when
        /// there are multiple shipped and unshipped work orders selected or when there
        /// are multiple unshipped work orders selected.  Sets the dates
        /// the work orders should be changed by.
        /// </summary>
        private void UpdateNumDaysChangedByWO()
        {
            // Clearing matters because Accept can run again after the user answers No. Without it,
            // shifts from the earlier date would remain.
            dcNumDaysChangedByWO.Clear();

            foreach (string strWorkOrderID in m_alWorkOrderIDs)
            {
                WorkOrder oWorkOrder = m_oDataAccess.GetWorkOrderByWorkOrderID(strWorkOrderID);

                TimeSpan oDifferenceInDays = new TimeSpan();
                // A recorded completed date takes precedence, so each work order shifts from its
                // own date. For example, a completed date of 5 Mar and a picked date of 8 Mar give
                // +3.
                if (oWorkOrder.CompletedDate != DateTime.MinValue)
                {
                    oDifferenceInDays = dtCompletionDate.Value.Subtract(oWorkOrder.CompletedDate);
                }
                else
                {
                    // With no completed date, the shift runs from the initial date to the picked
                    // one, e.g. initial 10 Mar and picked 7 Mar gives -3.
                    oDifferenceInDays = dtCompletionDate.Value.Subtract(m_dtInitialCompleteDate);
                }

                // If the same ID is listed twice, the first entry is kept and later ones are
                // skipped instead of throwing.
                if (!dcNumDaysChangedByWO.ContainsKey(strWorkOrderID))
                {
                    dcNumDaysChangedByWO.Add(strWorkOrderID, oDifferenceInDays.Days);
                }
            }
        }
	}
}
