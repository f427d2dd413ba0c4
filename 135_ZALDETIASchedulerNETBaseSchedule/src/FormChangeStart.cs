/*
 * Shows a modal dialog where the user picks a new start date and shift for the selected scheduled
 * assemblies or work orders, and chooses how far the change reaches. The caller constructs the
 * form and then calls Initialize with the shift list, the current start date and shift, the
 * configuration, data access objects and the selected view items. Initialize fills both combos,
 * shows the plan ship date and draws the assemblies chart once for the default scope. Changing the
 * scope combo redraws the chart. On OK the handler checks the moved dates against each work
 * order's plan ship date less a buffer, warns or blocks, and stores the results that the public
 * properties return after DialogResult.OK.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.TrackingShared;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET.BaseSchedulesModuleRevised
{
    /// <summary>
    /// Only the selected scope, the picked date and the shift leave this form. Applying the change
    /// to the schedule is left to whoever reads the properties after the dialog closes.
    /// </summary>
    public class FormChangeStart : System.Windows.Forms.Form
    {
        // The name of the help file associated with this form
        private const string HELP_FILE_NAME = "CalnoVio.chm";

        // The Help Topic for this form
        private const string HELP_FILE_TOPIC = "CalnoVio/Schedules_Module/Change_Start_Date_and_Shift_Form.htm";

        //Help Provider object
        private HelpProvider hpHelpProvider;

        private System.Windows.Forms.Label lblStartDate;
        private System.Windows.Forms.Label lblShiftNum;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.DateTimePicker dtStartDate;
        private System.Windows.Forms.ComboBox cbxShift;

        /// <summary>
        /// Only one list and selection pair is used, chosen by UseFENMEROSchema. The NameGUID pair
        /// is used when the flag is false, and the NameInt pair (m_alIntAllShifts and m_oIntShift)
        /// when it is true.
        /// </summary>
        private NameGUIDList m_alAllShifts;
        private NameGUID m_oShift;

        private NameIntList m_alIntAllShifts;
        private NameInt m_oIntShift;

        private SchedulerConfiguration m_oSchedConfig;
        private System.DateTime m_dtStartDate;
        private BaseDataAccess m_oBaseDataAccess;
        private ZALDETIA.TrackingShared.TrackingDataAccess m_oTrackDataAccess;
        private ZALDETIA.InventoryManager.IBusinessLogic m_InvAppObject;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_clsAppObject;
        private ZALDETIA.CommonLibrary.Scheduling.WorkOrder m_oWorkOrder;
        private System.Windows.Forms.Label lblWOPlanShipDate;
        private System.Windows.Forms.Label lblWOPlanShipDateValue;
        private MasterSchedule m_oCurrentMasterSchedule;
        private System.Collections.ArrayList alViewItems;
        private List<int> alAssmSeqIDs = new List<int>();
        private List<string> alWorkOrderIDs;
        /// <summary>
        /// Slot 0 is never filled, so option numbers 1 to 3 from the configuration index the labels
        /// directly.
        /// </summary>
        private string[] m_sStartReadable = new string[4];
        /// <summary>
        /// Maps each label shown in cbxStartDateOption to its SchedulerChangeStartDateOption value,
        /// which StartDateOption reads.
        /// </summary>
        private Hashtable htStartEnums = new Hashtable();
        /// <summary>
        /// Baseline that btnOK_Click subtracts from the picked date to get the shift (tsStart) that
        /// is applied to existing assembly starts.
        /// </summary>
        private DateTime dtInitialStartDate;
        Label lblChangeStartDate;
        ComboBox cbxStartDateOption;
        /// <summary>
        /// Whole days from tsStart.Days, truncated toward zero. A baseline of 1 Mar 08:00 and a
        /// pick of 3 Mar 07:00 differ by 1 day 23 hours, which gives 1.
        /// </summary>
        private int m_iNumDaysChanged;
        private AssemblySequencesList m_oChildAssemblies;
        /// <summary>
        /// Keyed by work order ID. Filled only by UpdateNumDaysChangedByWO, and only when the All
        /// Assemblies option is accepted.
        /// </summary>
        private Dictionary<string, int> dcNumDaysChangedByWO = new Dictionary<string, int>();
        bool m_bOverrideStartDateCheck;
        private ZALDETIA.TrackingShared.CtlWorkOrderAssembliesChart ctlWorkOrderAssembliesChart1;
        /// <summary>
        /// False while Initialize fills the option combo. Setting SelectedItem raises
        /// SelectedIndexChanged, and this flag stops that event from drawing the chart before setup
        /// is complete.
        /// </summary>
        private bool m_bUpdateChart;
        /// <summary>
        /// Set when the first view item is a WorkOrderViewTag. UpdateNumDaysChangedByWO then adds
        /// nothing.
        /// </summary>
        private bool m_bIsWorkOrderTagView;
        bool m_bEnableChangeStartWarning;
        /// <summary>
        /// Days subtracted from a plan ship date to get the last allowed start date.
        /// </summary>
        int m_iShipDateBufferDays;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Builds the controls and then ties F1 and the caption help button to one topic in the
        /// help file. Windows Forms shows the help button only when MaximizeBox and MinimizeBox are
        /// both false, and the designer code sets both to false.
        /// </summary>
        public FormChangeStart()
        {
            InitializeComponent( );

            // Create the help provider
            hpHelpProvider = new HelpProvider( );

            HelpButton = true;

            // Set up the help provider
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword( this, HELP_FILE_TOPIC );
            hpHelpProvider.SetHelpNavigator( this, HelpNavigator.Topic );
            hpHelpProvider.SetShowHelp( this, true );
        }

        /// <summary>
        /// Must run before the form is shown. items must hold at least one entry, because element 0
        /// is read at once. allShifts must be a NameIntList when UseFENMEROSchema is set and a
        /// NameGUIDList otherwise, or the cast throws InvalidCastException.
        /// </summary>
        public void Initialize(
            object allShifts,
            System.DateTime startDate,
            string shiftID,
            SchedulerConfiguration oConfig,
            BaseDataAccess oDataAccess,
            System.Drawing.Icon icon,
            clsApplicationObject clsAppObject,
            ZALDETIA.InventoryManager.ApplicationObject InvAppObject,
            MasterSchedule currentMasterSchedule,
            ArrayList items,
            List<string> workOrderIDs)
        {
            m_oSchedConfig = oConfig;
            m_oBaseDataAccess = oDataAccess;
            m_InvAppObject = InvAppObject.BusinessLogic;
            m_clsAppObject = clsAppObject;
            m_oCurrentMasterSchedule = currentMasterSchedule;
            alViewItems = items;
            alWorkOrderIDs = workOrderIDs;

            Icon = icon;

            // If Work Order View was clicked, set the Gantt WO_ID
            ZALDETIA.View.IViewTag tag = (ZALDETIA.View.IViewTag)alViewItems[0];
            // A work order tag disables the option combo. StartDateOption then falls back to
            // CurrentSchedule, the chart is not built, and OK checks plan ship dates per work order
            // instead.
            if (tag is ZALDETIA.View.WorkOrderViewTag)
            {
                m_bIsWorkOrderTagView = true;
                // In work order view, the tag's SequenceID is looked up as the work order ID.
                m_oWorkOrder = m_oBaseDataAccess.GetWorkOrderByWorkOrderID(tag.SequenceID);
                cbxStartDateOption.Enabled = false;
                cbxStartDateOption.Visible = false;
                lblChangeStartDate.Visible = false;
            }
            else
            {
                // Assembly view reads the plan ship date from the first ID in workOrderIDs.
                m_oWorkOrder = m_oBaseDataAccess.GetWorkOrderByWorkOrderID(alWorkOrderIDs[0]);
            }

            // The plan ship date is shown only when exactly one work order is involved.
            // DateTime.MinValue means the work order has no plan ship date, so the label shows
            // "NOT FOUND".
            if (alWorkOrderIDs.Count == 1)
            {
                if (m_oWorkOrder.PlanShipDate != DateTime.MinValue)
                {
                    lblWOPlanShipDateValue.Text = m_oWorkOrder.PlanShipDate.ToShortDateString();
                }
                else
                {
                    lblWOPlanShipDateValue.Text = "NOT FOUND";
                }
            }
            else
            {
                lblWOPlanShipDate.Visible = false;
                lblWOPlanShipDateValue.Visible = false;
            }

            m_iShipDateBufferDays = m_oSchedConfig.ShipDateBufferDays;
            m_bEnableChangeStartWarning = m_oSchedConfig.EnableChangeStartWarning;

            // The tracking data access built here feeds the chart queries and the exclusion dates
            // in InitWorkOrderCalendar.
            m_oTrackDataAccess = new TrackingDataAccess(m_oBaseDataAccess.FENMEROConnectionString, m_oSchedConfig.ResolutionHeight, m_oSchedConfig.ResolutionWidth, m_oSchedConfig.CommandTimeOut, clsAppObject.User, m_oSchedConfig.DealerSystem);

            // This right turns each blocking ship date error in btnOK_Click into a Yes/No question
            // that the user can accept.
            m_bOverrideStartDateCheck = BaseDataAccess.GetUserSecurity(m_clsAppObject.User, "MPScheduleCanOverrideStartDateCheck");

            // Populate the shift combo box.  If the scheduling record has a valid shift,
            // set the combo box to the correct shift.
            if (m_oSchedConfig.UseFENMEROSchema)
            {
                m_alIntAllShifts = (NameIntList)allShifts;
                cbxShift.Items.Clear();

                for (int i = 0; i < m_alIntAllShifts.Count; i++)
                {
                    NameInt Shift = (NameInt)(m_alIntAllShifts[i]);
                    cbxShift.Items.Add(Shift.Name);
                }

                // The list is filled in order, so a combo index is also the list index that
                // btnOK_Click uses. An index of -1 leaves Shift null unless a match is found
                // below.
                cbxShift.SelectedIndex = -1;

                // Both "0" (FENMERO shift IDs) and the empty GUID mean no shift, so the combo is left
                // with nothing selected.
                if (shiftID != Guid.Empty.ToString() && shiftID != "0")
                {
                    for (int i = 0; i < m_alIntAllShifts.Count; i++)
                    {
                        NameInt oShift = (NameInt)(m_alIntAllShifts[i]);
                        // Matching is by string. For the GUID list the incoming shiftID must use
                        // the same text form that Guid.ToString gives, which is lowercase with
                        // hyphens.
                        if (oShift.ID.ToString() == shiftID)
                        {
                            cbxShift.SelectedIndex = i;
                            break;
                        }
                    }
                }
            }
            else
            {
                m_alAllShifts = (NameGUIDList)allShifts;
                cbxShift.Items.Clear();

                for (int i = 0; i < m_alAllShifts.Count; i++)
                {
                    NameGUID Shift = (NameGUID)(m_alAllShifts[i]);
                    cbxShift.Items.Add(Shift.Name);
                }

                cbxShift.SelectedIndex = -1;

                if (shiftID != Guid.Empty.ToString() && shiftID != "0")
                {
                    for (int i = 0; i < m_alAllShifts.Count; i++)
                    {
                        NameGUID oShift = (NameGUID)(m_alAllShifts[i]);
                        if (oShift.ID.ToString() == shiftID)
                        {
                            cbxShift.SelectedIndex = i;
                            break;
                        }
                    }
                }
            }
            // Populate the start date portion of the form.  Use the date that was supplied or the
            // current date if no date was supplied.
            if (startDate != DateTime.MinValue)
            {
                // With no supplied date the picker keeps its own default value and the baseline
                // becomes the current time, so tsStart is measured from now.
                dtStartDate.Text = startDate.ToString( );
                dtInitialStartDate = startDate;
            }
            else
            {
                dtInitialStartDate = DateTime.Now;
            }

            // The scheduler may be configured NOT to have all of these options externally -- 
            // only build our combobox with what we need.
            char[] achSplit = new char[] { ',' };
            // Example: "1,3" adds "Current Schedule(s)" and "All Assemblies in Work Order(s)",
            // selects the first, and maps them to CurrentSchedule and AllAssembliesInWorkOrder.
            // Each entry must parse as 1, 2 or 3. A repeated number makes Hashtable.Add throw
            // ArgumentException.
            string[] sEnums = m_oSchedConfig.SchedulerChangeStartDateOptions.Split(achSplit);
            m_sStartReadable[1] = "Current Schedule(s)";
            m_sStartReadable[2] = "Current Schedule(s) and Child Assemblies";
            m_sStartReadable[3] = "All Assemblies in Work Order(s)";
            foreach (string sEnum in sEnums)
            {
                SchedulerChangeStartDateOption chgStartDateEnum = 0;
                int iOpt = Convert.ToInt32(sEnum);
                
                switch (iOpt)
                {
                    case 1:             // iOpt = 1 --> 0
                        chgStartDateEnum = SchedulerChangeStartDateOption.CurrentSchedule;
                        break;
                    case 2:             // iOpt = 2 --> 1
                        chgStartDateEnum = SchedulerChangeStartDateOption.CurrentScheduleAndChildSchedules;
                        break;
                    case 3:             // iOpt = 3 --> 2
                        chgStartDateEnum = SchedulerChangeStartDateOption.AllAssembliesInWorkOrder;
                        break;
                }
                htStartEnums.Add(m_sStartReadable[iOpt], chgStartDateEnum);
                cbxStartDateOption.Items.Add(m_sStartReadable[iOpt]);

                // Compares text, so the entry equal to the first configured option is the one
                // selected.
                if (sEnum == sEnums[0]) //default to first item
                {
                    cbxStartDateOption.SelectedItem=m_sStartReadable[iOpt];
                }
            }

            //if only one of these type options, disable and don't show the combo
            if (sEnums.Length <= 1)
            {
                // With a single option the combo is only hidden and still enabled. StartDateOption
                // therefore still reads it, and the chart and OK checks still run for that option.
                cbxStartDateOption.Visible = false;
                lblChangeStartDate.Visible = false;
            }

            //From now on, changing the option updates the chart
            m_bUpdateChart = true;

            //Populate Graphic
            PopulateAssembliesChart();


        }

        /// <summary>
        /// Maps the displayed label back to its enum through htStartEnums. A disabled combo means
        /// work order tag view, which defaults to CurrentSchedule.
        /// </summary>
        public SchedulerChangeStartDateOption StartDateOption
        {
            // With the combo enabled, the selected label is looked up in htStartEnums. With it
            // disabled, which happens only in work order view, CurrentSchedule is returned.
            get
            {
                if (cbxStartDateOption.Enabled)
                    return (SchedulerChangeStartDateOption)htStartEnums[cbxStartDateOption.SelectedItem];
                else   //default
                    return SchedulerChangeStartDateOption.CurrentSchedule;
            }
        }

        public DateTime StartDate
        {
            get
            {
                // Set only when OK passes every check. Otherwise it stays at default(DateTime).
                return m_dtStartDate;
            }
        }

        public int DaysChanged
        {
            get
            {
                // Computed from the picker value minus the initial start date.
                return m_iNumDaysChanged;
            }
        }

        public AssemblySequencesList ChildAssemblies
        {
            get
            {
                // Set by PopulateAssembliesChart for the child option, and set again by
                // btnOK_Click when it runs the child ship date check.
                return m_oChildAssemblies;
            }
        }

        public Dictionary<string, int> DaysChangedByWO
        {
            get
            {
                // Returns the live dictionary, not a copy. It stays empty unless All Assemblies
                // was accepted in assembly view.
                return dcNumDaysChangedByWO;
            }
        }

        /// <summary>
        /// Returns a NameInt under the FENMERO schema and a NameGUID otherwise. The value is null when
        /// no shift was chosen or OK was not accepted.
        /// </summary>
        public object Shift
        {
            get
            {
                // Reads the field for the active schema, so the caller must cast to NameInt or
                // NameGUID to match UseFENMEROSchema.
                if (m_oSchedConfig.UseFENMEROSchema)
                    return m_oIntShift;
                else
                    return m_oShift;
            }
        }


        /// <summary>
        /// Does nothing in work order view because the combo is disabled there. Otherwise every
        /// view item must be an AssemblyToScheduleViewTag. alAssmSeqIDs and alScheds are kept as
        /// parallel lists: the entry at each index pairs an assembly sequence ID with its master
        /// schedule ID.
        /// </summary>
        private void PopulateAssembliesChart()
        {
            if (cbxStartDateOption.Enabled)
            {                
                ZALDETIA.TrackingShared.WorkOrder wo = null;    //Restricting the chart will not work if primary selection was WO level.  Can Currently change Start from View dialog

                this.Cursor = Cursors.WaitCursor;
                List<int> alScheds = new List<int>();


                //The list of assemblies is populated  on three different variations. Get it once
                for (int i = 0; i < alViewItems.Count; i++)
                {
                    ZALDETIA.View.AssemblyToScheduleViewTag tag = (ZALDETIA.View.AssemblyToScheduleViewTag)alViewItems[i];
                    alAssmSeqIDs.Add(Convert.ToInt32(tag.SequenceID));
                    // Every selected item is paired with the current master schedule.
                    alScheds.Add(m_oCurrentMasterSchedule.ScheduleID);
                }

                if (StartDateOption == SchedulerChangeStartDateOption.CurrentSchedule)
                {
                    InitWorkOrderCalendar(wo, m_oTrackDataAccess.GetAssemblyStartDateDetails(alAssmSeqIDs, alScheds));
                }
                else if (StartDateOption == SchedulerChangeStartDateOption.CurrentScheduleAndChildSchedules)
                {
                    // Finds the schedules related to the current one for this user. Their active
                    // assemblies that relate to the selected items are then loaded into
                    // m_oChildAssemblies.
                    MasterScheduleList _scheds = m_oBaseDataAccess.GetRelatedSchedulesCount(m_oCurrentMasterSchedule.ScheduleID, this.m_clsAppObject.User.UserID.ToString());
                    m_oChildAssemblies = m_oBaseDataAccess.GetAssemblySequenceForRelatedSchedule(AssemblyStatus.Active, _scheds, alViewItems);


                    // Now go through the "child" assemblies and make the list complete.  We want ONLY
                    // the unique assemblies, but we don't want to reset the startdate if there's already
                    // an assembly there and the child is the same.  
                    foreach (AssemblySequenceArray oAssemblyArray in m_oChildAssemblies)
                    {
                        // Skipping IDs already present keeps one pair per assembly. A selected
                        // assembly that also appears as a child is kept with the current
                        // schedule's ID.
                        if (!alAssmSeqIDs.Contains(oAssemblyArray.AssemblySequenceID)) //this may be the same item as the WorkOrderView above
                        {
                            alAssmSeqIDs.Add(oAssemblyArray.AssemblySequenceID);
                            alScheds.Add(oAssemblyArray.MasterScheduleID);
                        }
                    }

                    InitWorkOrderCalendar(wo, m_oTrackDataAccess.GetAssemblyStartDateDetails(alAssmSeqIDs, alScheds));
                }
                else
                {
                    // Scope is the whole work orders, so the selected assemblies are not used
                    // here. Each work order ID must parse as an integer, or ConvertAll throws
                    // FormatException.
                    InitWorkOrderCalendar(wo, m_oTrackDataAccess.GetAssemblyStartDateDetailsForMultipleWorkOrders(alWorkOrderIDs.ConvertAll(Convert.ToInt32)));
                }

                this.Cursor = Cursors.Default;

                // alAssmSeqIDs is a field. Without this clear, the next option change would append
                // to the previous selection and chart stale assemblies.
                alAssmSeqIDs.Clear(); //done
            }
        }


        /// <summary>
        /// With a work calendar, every exclusion date between DateTime.MinValue and
        /// DateTime.MaxValue is handed to the chart together with the start date details.
        /// </summary>
        private void InitWorkOrderCalendar(ZALDETIA.TrackingShared.WorkOrder wo, DataSet StartDateDetails)
        {
            if (m_oSchedConfig.UseWorkCalendar)
            {
                ctlWorkOrderAssembliesChart1.Initialize(StartDateDetails, m_oTrackDataAccess.GetExclusionDates(DateTime.MinValue,DateTime.MaxValue), null, true, false);
            }
            else
            {
                ctlWorkOrderAssembliesChart1.Initialize(StartDateDetails, true, false);
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            // components is still null when the designer code adds no components.
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblStartDate = new System.Windows.Forms.Label( );
            this.dtStartDate = new System.Windows.Forms.DateTimePicker( );
            this.lblShiftNum = new System.Windows.Forms.Label( );
            this.cbxShift = new System.Windows.Forms.ComboBox( );
            this.btnOK = new System.Windows.Forms.Button( );
            this.btnCancel = new System.Windows.Forms.Button( );
            this.lblWOPlanShipDate = new System.Windows.Forms.Label();
            this.lblWOPlanShipDateValue = new System.Windows.Forms.Label();
            this.lblChangeStartDate = new System.Windows.Forms.Label();
            this.cbxStartDateOption = new System.Windows.Forms.ComboBox();
            this.ctlWorkOrderAssembliesChart1 = new ZALDETIA.TrackingShared.CtlWorkOrderAssembliesChart();
            this.SuspendLayout();
            // 
            // lblStartDate
            // 
            this.lblStartDate.Location = new System.Drawing.Point(8, 12);
            this.lblStartDate.Name = "lblStartDate";
            this.lblStartDate.Size = new System.Drawing.Size( 100, 16 );
            this.lblStartDate.TabIndex = 0;
            this.lblStartDate.Text = "Start Date:";
            // 
            // dtStartDate
            // 
            this.dtStartDate.Location = new System.Drawing.Point(128, 9);
            this.dtStartDate.Name = "dtStartDate";
            this.dtStartDate.Size = new System.Drawing.Size( 200, 20 );
            this.dtStartDate.TabIndex = 1;
            // 
            // lblShiftNum
            // 
            this.lblShiftNum.Location = new System.Drawing.Point(340, 12);
            this.lblShiftNum.Name = "lblShiftNum";
            this.lblShiftNum.Size = new System.Drawing.Size( 48, 16 );
            this.lblShiftNum.TabIndex = 2;
            this.lblShiftNum.Text = "Shift #:";
            // 
            // cbxShift
            // 
            this.cbxShift.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxShift.Items.AddRange( new object[] {
                                "1",
                                "2",
                                "3"} );
            this.cbxShift.Location = new System.Drawing.Point(428, 9);
            this.cbxShift.Name = "cbxShift";
            this.cbxShift.Size = new System.Drawing.Size( 200, 21 );
            this.cbxShift.TabIndex = 2;
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(780, 468);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size( 75, 23 );
            this.btnOK.TabIndex = 5;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler( this.btnOK_Click );
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(857, 468);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size( 75, 23 );
            this.btnCancel.TabIndex = 6;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler( this.btnCancel_Click );
            // 
            // lblWOPlanShipDate
            // 
            this.lblWOPlanShipDate.AutoSize = true;
            this.lblWOPlanShipDate.Location = new System.Drawing.Point(340, 36);
            this.lblWOPlanShipDate.Name = "lblWOPlanShipDate";
            this.lblWOPlanShipDate.Size = new System.Drawing.Size(81, 13);
            this.lblWOPlanShipDate.TabIndex = 7;
            this.lblWOPlanShipDate.Text = "Plan Ship Date:";
            // 
            // lblWOPlanShipDateValue
            // 
            this.lblWOPlanShipDateValue.AutoSize = true;
            this.lblWOPlanShipDateValue.Location = new System.Drawing.Point(428, 36);
            this.lblWOPlanShipDateValue.Name = "lblWOPlanShipDateValue";
            this.lblWOPlanShipDateValue.Size = new System.Drawing.Size(0, 13);
            this.lblWOPlanShipDateValue.TabIndex = 8;
            // 
            // lblChangeStartDate
            // 
            this.lblChangeStartDate.AutoSize = true;
            this.lblChangeStartDate.Location = new System.Drawing.Point(8, 36);
            this.lblChangeStartDate.Name = "lblChangeStartDate";
            this.lblChangeStartDate.Size = new System.Drawing.Size(113, 13);
            this.lblChangeStartDate.TabIndex = 9;
            this.lblChangeStartDate.Text = "Change Start Date for:";
            // 
            // cbxStartDateOption
            // 
            this.cbxStartDateOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxStartDateOption.FormattingEnabled = true;
            this.cbxStartDateOption.Location = new System.Drawing.Point(128, 32);
            this.cbxStartDateOption.Name = "cbxStartDateOption";
            this.cbxStartDateOption.Size = new System.Drawing.Size(200, 21);
            this.cbxStartDateOption.TabIndex = 3;
            this.cbxStartDateOption.SelectedIndexChanged += new System.EventHandler(this.cbxStartDateOption_SelectedIndexChanged);
            // 
            // ctlWorkOrderAssembliesChart1
            // 
            this.ctlWorkOrderAssembliesChart1.AutoScroll = true;
            this.ctlWorkOrderAssembliesChart1.Location = new System.Drawing.Point(8, 76);
            this.ctlWorkOrderAssembliesChart1.Name = "ctlWorkOrderAssembliesChart1";
            this.ctlWorkOrderAssembliesChart1.Size = new System.Drawing.Size(924, 384);
            this.ctlWorkOrderAssembliesChart1.TabIndex = 4;
            // 
            // FormChangeStart
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size( 5, 13 );
            this.ClientSize = new System.Drawing.Size( 940, 497 );
            this.Controls.Add(this.ctlWorkOrderAssembliesChart1);
            this.Controls.Add(this.cbxStartDateOption);
            this.Controls.Add(this.lblChangeStartDate);
            this.Controls.Add(this.lblWOPlanShipDateValue);
            this.Controls.Add(this.lblWOPlanShipDate);
            this.Controls.Add( this.btnCancel );
            this.Controls.Add( this.btnOK );
            this.Controls.Add( this.cbxShift );
            this.Controls.Add( this.lblShiftNum );
            this.Controls.Add( this.dtStartDate );
            this.Controls.Add( this.lblStartDate );
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormChangeStart";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Change Start Date and Shift #";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// Runs one ship date check picked by scope: the picked date (CurrentSchedule), shifted
        /// child starts (child option), shifted work order starts (All Assemblies), or, in work
        /// order view, the picked date against each work order. Every return before the end leaves
        /// DialogResult unset, so the dialog stays open. Without EnableChangeStartWarning only the
        /// results are stored.
        /// </summary>
        private void btnOK_Click( object sender, System.EventArgs e )
        {
            //Check that, for Active types,  the change in the start date would not effect the start date
            //past the plan ship date for the work order.  Prompt to user if option set, and this is an
            //admin user.
            TimeSpan tsStart = this.dtStartDate.Value.Subtract(dtInitialStartDate);
            // Set at the first offending assembly or work order. Later items are not examined once
            // it is set.
            bool bIssueWarning = false;

            if (cbxStartDateOption.Enabled) //only active status can do this
            {
                // Compares the picked date itself with each selected item's limit. Example: plan
                // ship 20 Jun with a buffer of 5 gives a limit of 15 Jun. Picking 15 Jun warns
                // because the test is on or after, while 14 Jun passes.
                if (StartDateOption == SchedulerChangeStartDateOption.CurrentSchedule)
                {

                    if (this.m_bEnableChangeStartWarning)
                    {
                        for (int i = 0; i < alViewItems.Count; i++)
                        {
                            ZALDETIA.View.AssemblyToScheduleViewTag tag = (ZALDETIA.View.AssemblyToScheduleViewTag)alViewItems[i];

                            ZALDETIA.CommonLibrary.Scheduling.WorkOrder wo = this.m_oBaseDataAccess.GetWorkOrderByWorkOrderID(tag.WorkOrderID);
                            DateTime dtPlanShip = wo.PlanShipDate;
                            // MinValue and MaxValue both mean the work order has no usable plan
                            // ship date, so it is skipped.
                            if (wo.PlanShipDate != DateTime.MinValue && wo.PlanShipDate != DateTime.MaxValue)
                            {
                                dtPlanShip = wo.PlanShipDate.AddDays(-this.m_iShipDateBufferDays);
                                if (dtStartDate.Value.Date >= dtPlanShip.Date)
                                {
                                    bIssueWarning = true;
                                    break;
                                }
                            }
                        }

                        // With the override right the user may continue. Without it the error is
                        // shown and OK is refused.
                        if (bIssueWarning && this.m_bOverrideStartDateCheck)
                        {
                            if (ZALDETIABox.Show("This adjustment will cause one or more assembly start dates to occur on or after their work order plan ship date. Are you sure you want to continue?", "Start Date Warning", MessageBoxButtons.YesNo, SystemIcons.Exclamation) == DialogResult.No)
                                return;
                        }
                        else if (bIssueWarning)
                        {
                            ZALDETIABox.Show("This adjustment would cause one or more assembly start dates to occur on or after their work order plan ship date.", "Start Date Warning", MessageBoxButtons.OK, SystemIcons.Error);
                            return;
                        }
                    }

                }
                else if (StartDateOption == SchedulerChangeStartDateOption.CurrentScheduleAndChildSchedules)
                {

                    if (this.m_bEnableChangeStartWarning)
                    {
                        //For active apms and children, insure that the change in start dates would not cause one or more assemblies to
                        //cross the plan ship date.  Prompt the user if security is set, or abort if they cannot do it.
                        MasterScheduleList _scheds = this.m_oBaseDataAccess.GetRelatedSchedulesCount(this.m_oCurrentMasterSchedule.ScheduleID, this.m_clsAppObject.User.UserID.ToString());
                        // Loads the child assemblies again here, overwriting the list built for
                        // the chart. ChildAssemblies returns this list after OK.
                        this.m_oChildAssemblies = this.m_oBaseDataAccess.GetAssemblySequenceForRelatedSchedule(AssemblyStatus.Active, _scheds, this.alViewItems);

                        DateTime dtAssmStart = DateTime.Now;
                        DateTime dt2 = DateTime.Now;
                        // Seeds the "no shift" marker each schema uses ("0" for FENMERO, the empty
                        // GUID otherwise) before the by-ref call.
                        string strShiftId = "0"; if (!m_oSchedConfig.UseFENMEROSchema) strShiftId = Guid.Empty.ToString();

                        foreach (AssemblySequenceArray array in m_oChildAssemblies)
                        {
                            ZALDETIA.CommonLibrary.Scheduling.WorkOrder wo = this.m_oBaseDataAccess.GetWorkOrderByWorkOrderID(array.WorkOrderID.ToString());
                            DateTime dtPlanShip = wo.PlanShipDate;
                            if (wo.PlanShipDate != DateTime.MinValue && wo.PlanShipDate != DateTime.MaxValue)
                            {
                                dtPlanShip = wo.PlanShipDate.AddDays(-this.m_iShipDateBufferDays);

                                // Reads the assembly's stored start into dtAssmStart. The shift
                                // and second date outputs are not used by the check.
                                this.m_oBaseDataAccess.GetAssemblyToScheduleStartInfo(array.AssemblySequenceID, array.MasterScheduleID, ref dtAssmStart, ref strShiftId, ref dt2);
                                DateTime dtAssmNewStart = DateTime.MinValue;

                                // Each child keeps its own start and moves by the same tsStart.
                                // Example: a start of 10 Jun moved by +3 days gives 13 Jun, which
                                // passes a limit of 15 Jun.
                                if (dtAssmStart != DateTime.MinValue && dtAssmStart != DateTime.MaxValue)
                                {
                                    dtAssmNewStart = dtAssmStart.Add(tsStart);
                                }

                                // An assembly with no usable start keeps DateTime.MinValue here.
                                // That value falls below any valid limit, so it never triggers the
                                // warning.
                                if (dtAssmNewStart.Date >= dtPlanShip.Date)
                                {
                                    bIssueWarning = true;
                                    break;
                                }
                            }
                        }

                        if (bIssueWarning && this.m_bOverrideStartDateCheck)
                        {
                            if (ZALDETIABox.Show("This adjustment will cause one or more assembly start dates to occur on or after their work order plan ship date. Are you sure you want to continue?", "Start Date Warning", MessageBoxButtons.YesNo, SystemIcons.Exclamation) == DialogResult.No)
                                return;
                        }
                        else if (bIssueWarning)
                        {
                            ZALDETIABox.Show("This adjustment would cause one or more assembly start dates to occur on or after their work order plan ship date.", "Start Date Warning", MessageBoxButtons.OK, SystemIcons.Error);
                            return;
                        }
                    }
                }
                else
                {
                    // Runs before the warning test, and also when warnings are off. The loop below
                    // reads these offsets, and the caller reads DaysChangedByWO.
                    UpdateNumDaysChangedByWO();

                    if (this.m_bEnableChangeStartWarning)
                    {

                        //go through the assemblies for each work order and see if this calculation causes the assembly start date to move
                        //past the plan ship date.  Handle the warning/cancel behavior.

                        for (int i = 0; i < alViewItems.Count; i++)
                        {
                            ZALDETIA.View.AssemblyToScheduleViewTag tag = (ZALDETIA.View.AssemblyToScheduleViewTag)alViewItems[i];

                            // Every assembly start of the work order is moved by that work order's
                            // own offset. Example: a start of 1 Jun with an offset of 4 becomes 5
                            // Jun.
                            List<DateTime> startDates = this.m_oBaseDataAccess.GetAssemblyStartDatesByWorkOrderID(tag.WorkOrderID);

                            ZALDETIA.CommonLibrary.Scheduling.WorkOrder wo = this.m_oBaseDataAccess.GetWorkOrderByWorkOrderID(tag.WorkOrderID);
                            DateTime dtPlanShip = wo.PlanShipDate;
                            if (wo.PlanShipDate != DateTime.MinValue && wo.PlanShipDate != DateTime.MaxValue)
                            {
                                dtPlanShip = wo.PlanShipDate.AddDays(-this.m_iShipDateBufferDays);

                                foreach (DateTime dt in startDates)
                                {
                                    DateTime dtNewStart = DateTime.MinValue;
                                    if (dt != DateTime.MinValue)
                                    {
                                        // This lookup is by tag.WorkOrderID, the same key
                                        // UpdateNumDaysChangedByWO uses for each view item.
                                        dtNewStart = dt.AddDays(Convert.ToDouble(this.dcNumDaysChangedByWO[tag.WorkOrderID].ToString()));
                                    }

                                    if (dtNewStart.Date >= dtPlanShip.Date)
                                    {
                                        bIssueWarning = true;
                                        // Setting i to Count ends the outer loop as well, once the
                                        // inner break leaves the date loop.
                                        i = this.alViewItems.Count;
                                        break;
                                    }
                                }
                            }
                        }

                        if (bIssueWarning && this.m_bOverrideStartDateCheck)
                        {
                            if (ZALDETIABox.Show("Adjusting the start dates will cause one or more of the assembly start dates to occur on or after the work order plan ship date. Do you want to continue?", "Start Date Warning", MessageBoxButtons.YesNo, SystemIcons.Exclamation) == DialogResult.No)
                                return;
                        }
                        else if (bIssueWarning)
                        {
                            ZALDETIABox.Show("Adjusting the start dates would cause one or more of the assembly start dates to occur on or after the work order plan ship date.", "Start Date Warning", MessageBoxButtons.OK, SystemIcons.Error);
                            return;
                        }
                    }

                }


            }
            else if (this.m_bEnableChangeStartWarning)
            {

                // Work order view has no scope choice, so the picked date is compared directly
                // with the limit for every work order in alWorkOrderIDs.
                foreach (string workOrderID in alWorkOrderIDs)
                {
                    ZALDETIA.CommonLibrary.Scheduling.WorkOrder wo = this.m_oBaseDataAccess.GetWorkOrderByWorkOrderID(workOrderID);
                    DateTime dtPlanShip = wo.PlanShipDate;
                    if (wo.PlanShipDate != DateTime.MinValue && wo.PlanShipDate != DateTime.MaxValue)
                    {
                        dtPlanShip = wo.PlanShipDate.AddDays(-this.m_iShipDateBufferDays);
                        if (dtStartDate.Value.Date >= dtPlanShip.Date)
                        {
                            bIssueWarning = true;
                            break;
                        }
                    }
                }

                if (bIssueWarning && this.m_bOverrideStartDateCheck)
                {
                    if (ZALDETIABox.Show("Adjusting the start dates will cause one or more of the work order schedule start dates to occur on or after the work order plan ship date. Do you want to continue?", "Start Date Warning", MessageBoxButtons.YesNo, SystemIcons.Exclamation) == DialogResult.No)
                        return;
                }
                else if (bIssueWarning)
                {
                    ZALDETIABox.Show("Adjusting the start dates would cause one or more of the work order schedule start dates to occur on or after the work order plan ship date.", "Start Date Warning", MessageBoxButtons.OK, SystemIcons.Error);
                    return;
                }
            }

            //Done with shipdate check.

            this.m_iNumDaysChanged = tsStart.Days;

            // Results are stored only after every check has passed or the user has accepted the
            // warning.
            m_dtStartDate = dtStartDate.Value;

            //Allow for multiple start/shift to be set.
            if (m_oSchedConfig.UseFENMEROSchema)
            {
                // A combo index of -1 means no shift was chosen, and the Shift property then
                // returns null.
                if (cbxShift.SelectedIndex != -1)
                    m_oIntShift = (NameInt)m_alIntAllShifts[cbxShift.SelectedIndex];
                else
                    m_oIntShift = null;
            }
            else
            {
                if (cbxShift.SelectedIndex != -1)
                    m_oShift = (NameGUID)m_alAllShifts[cbxShift.SelectedIndex];
                else
                    m_oShift = null;
            }

            // btnOK has no preset DialogResult, so the form closes only here. A return above keeps
            // it open.
            this.DialogResult = DialogResult.OK;
        }

        private void btnCancel_Click( object sender, System.EventArgs e )
        {
            // Matches the DialogResult that the designer code already gives btnCancel.
            this.DialogResult = DialogResult.Cancel;
        }

        private void cbxStartDateOption_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Ignores the change events raised while Initialize is still filling the combo.
            if (m_bUpdateChart)
                PopulateAssembliesChart();
        }

        /// <summary>
        /// Returns the latest start date that is not MinValue, or MinValue when there is none.
        /// Example: [MinValue, 2 Jun, 9 Jun] gives 9 Jun.
        /// </summary>
        private DateTime GetLatestStartDate(string workOrderID)
        {
            List<DateTime> assemblyStartDates = this.m_oBaseDataAccess.GetAssemblyStartDatesByWorkOrderID(workOrderID);
            DateTime latest = DateTime.MinValue;

            foreach (DateTime dt in assemblyStartDates)
            {
                if (dt != DateTime.MinValue && dt > latest)
                    latest = dt;
            }

            return latest;
        }

        /// <summary>
        /// For each selected assembly, the reference date is the tag's StartDate. If that is unset,
        /// the latest assembly start of its work order is used instead. The offset is the picked
        /// date minus the reference, in whole days. Example: a pick of 12 Jun against a reference
        /// of 9 Jun stores 3.
        /// </summary>
        private void UpdateNumDaysChangedByWO()
        {
            // Cleared first so that a second OK press, after a refused warning, does not keep the
            // offsets from the earlier attempt.
            dcNumDaysChangedByWO.Clear();

            for (int i = 0; i < alViewItems.Count; i++)
            {
                if (!m_bIsWorkOrderTagView)
                {
                    ZALDETIA.View.AssemblyToScheduleViewTag tag = (ZALDETIA.View.AssemblyToScheduleViewTag)alViewItems[i];

                    DateTime dt = DateTime.MinValue;
                    if (tag.StartDate != DateTime.MinValue)
                        dt = tag.StartDate;
                    else
                    {
                        dt = GetLatestStartDate(tag.WorkOrderID);                     
                    }

                    TimeSpan tsDaysChanged = dtStartDate.Value.Subtract(dt);
                    // When several selected items belong to one work order, the first item's
                    // offset is kept and the later ones are ignored.
                    if (!dcNumDaysChangedByWO.ContainsKey(tag.WorkOrderID))
                        dcNumDaysChangedByWO.Add(tag.WorkOrderID, tsDaysChanged.Days);
                }
            }
        }
    }
}
